Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.conv.J2T

Public Class ManualAssistanceTests

    ''' <summary>
    ''' Not well-formed XML, because neither p nor br is ever closed. The first test expects the
    ''' parse step's form to open showing exactly this text.
    ''' </summary>
    Private Const cBroken As String = "<html><body><p>one<br>two</body></html>"

    Public Sub New()
        ' Keeps the shared batch trace at error level for every test in this class.
        BExTrace.TrcBatch.Level = TraceLevel.Error
    End Sub

    ''' <summary>
    ''' Runs the J2T parse step with info tracing on iText; iAnswer works in the manual-assistance
    ''' form that it opens.
    ''' </summary>
    Private Shared Function RunParseStep(ByVal iText As String, ByVal iAnswer As Action(Of Form)) As J2TConverterIn10
        Dim lConverter As New J2TConverterIn10()
        lConverter.Silent = False
        lConverter.TextIN = iText
        ' The Modal watcher has to be running before ExecuteStep. It only answers modal forms, and
        ' a modal form holds up the step until it is closed. The Using stops the watcher's timer
        ' once the step has returned.
        Using lModal As New Modal(iAnswer)
            CType(lConverter, IWADConversionDetails).ExecuteStep(J2TConverterIn10.EnumSteps.PARSEJSPDOC)
        End Using
        Return lConverter
    End Function

    ''' <summary>
    ''' Polls the condition every 20 ms and calls Application.DoEvents on each pass, so form events
    ''' and timers still run while the test waits. It gives up silently after 10 seconds and leaves
    ''' the caller's asserts to fail.
    ''' </summary>
    Friend Shared Sub WaitFor(ByVal iCondition As Func(Of Boolean))
        Dim lEnd As DateTime = DateTime.Now.AddSeconds(10)
        While Not iCondition() AndAlso DateTime.Now < lEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub XmlConvertThenContinueMakesTheTemplate()
        Dim lOpenedWith As String = Nothing
        Dim lConverter As J2TConverterIn10 = RunParseStep(cBroken, _
            Sub(f)
                Dim lEditor As RichTextBox = JspWizardTests.Find(Of RichTextBox)(f, "ocxRTFHTML")
                lOpenedWith = lEditor.Text
                JspWizardTests.Find(Of Button)(f, "btnXMLConvert").PerformClick()
                Dim lOK As Button = JspWizardTests.Find(Of Button)(f, "btnOK")
                ' OK is clicked only once it is enabled. If it never becomes enabled, WaitFor
                ' returns after 10 seconds and the click is still attempted.
                WaitFor(Function() lOK.Enabled)
                lOK.PerformClick()
            End Sub)

        Assert.Equal(cBroken, lOpenedWith)
        Dim lStep As IWADConversionStep = CType(lConverter, IWADConversionDetails).ConvStep(J2TConverterIn10.EnumSteps.PARSEJSPDOC)
        Assert.Equal(IWADConversion.EnumState.Executed, lStep.State)
        Assert.Equal("html", lConverter.XDocOut.DocumentElement.Name)
        Assert.NotNull(lConverter.XDocOut.SelectSingleNode("//br"))
        ' The text output has to be exactly the indented serialisation of the output document.
        Assert.Equal(lConverter.XDocOut.ToIndentString, lConverter.TextOut)
    End Sub

    <Fact>
    Public Sub AbortLeavesTheStepAborted()
        Dim lConverter As J2TConverterIn10 = RunParseStep(cBroken, _
            Sub(f) JspWizardTests.Find(Of Button)(f, "btnCancel").PerformClick())
        Dim lStep As IWADConversionStep = CType(lConverter, IWADConversionDetails).ConvStep(J2TConverterIn10.EnumSteps.PARSEJSPDOC)
        Assert.Equal(IWADConversion.EnumState.Aborted, lStep.State)
        ' A step that was cancelled must leave no output document behind.
        Assert.Null(lConverter.XDocOut)
    End Sub

    <Fact>
    Public Sub XmlTestPutsTheCaretOnTheError()
        Dim lMessage As String = Nothing
        Dim lCaret As Integer = -1
        Dim lText As String = "<a>" & vbLf & "<b>x</c>" & vbLf & "</a>"
        RunParseStep(lText, _
            Sub(f)
                JspWizardTests.Find(Of Button)(f, "btnXMLCheck").PerformClick()
                lMessage = JspWizardTests.Find(Of Label)(f, "lblError").Text
                lCaret = JspWizardTests.Find(Of RichTextBox)(f, "ocxRTFHTML").SelectionStart
                JspWizardTests.Find(Of Button)(f, "btnCancel").PerformClick()
            End Sub)

        ' The reader names line 2, position 7 (the end tag c), which lies at index 4 + 6.
        Assert.Contains("Line 2, position 7", lMessage)
        Assert.Equal(10, lCaret)
    End Sub

End Class
