Imports System.IO
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExSB

Public Class OutputConversionTests

    ''' <summary>
    ''' A bi-namespace root whose paragraph holds a no-break space written as the numeric reference
    ''' &amp;#160;. The T2JSP11 tests expect it to come out as the named entity &amp;nbsp;.
    ''' </summary>
    Private Const cTemplate As String = "<bi:bisp xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp""><p>a&#160;b</p></bi:bisp>"

    Public Sub New()
        BExTrace.TrcBatch.Level = TraceLevel.Error
    End Sub

    <Fact>
    Public Sub NoopHandsTheTextBack()
        Dim lOut As String = Nothing
        ' Even NOOP turns CRLF line ends into LF, as the expected text shows.
        Assert.True(WADConverterFactory.OutputConvert(WADConverterFactory.EnumWADOutputConversions.NOOP, "<x>a" & vbCrLf & "</x>", lOut))
        Assert.Equal("<x>a" & vbLf & "</x>", lOut)
    End Sub

    <Fact>
    Public Sub T2JSP11WritesNoBreakSpacesAsEntity()
        Dim lOut As String = Nothing
        ' Modal.Closing answers every modal window opened during the conversion with OK, so no
        ' dialog can hold the test up.
        Using lModal As Modal = Modal.Closing(DialogResult.OK)
            Assert.True(WADConverterFactory.OutputConvert(WADConverterFactory.EnumWADOutputConversions.T2JSP11, cTemplate, lOut))
        End Using
        Assert.Contains("<p>a&nbsp;b</p>", lOut)
        Assert.DoesNotContain("&#160;", lOut)
    End Sub

    ''' <summary>
    ''' A converter numbering its one step from 1, with the step arrays sized to that number.
    ''' </summary>
    Private Class EntityMapFromOne
        Inherits Converter
        Public Sub New()
            MyBase.New("Entity map", "ENTITYMAPFROMONE")
            ' oTypes has two step types, at indexes 0 and 1, and oSteps has upper bound 1, so the
            ' index 1 in oOrderSteps is in range. The XSLT step at index 0 is never listed, so
            ' only the entity-map step is run.
            oOrderSteps = New Integer() {1}
            oTypes = New Type() {GetType(T2JSP11.ConversionStepXSLT), GetType(T2JSP11.ConversionStepEntityMap)}
            oSteps = New IWADConversionStep(1) {}
            oTraceSW = New TraceSwitch("ENTITYMAPFROMONE", "")
        End Sub
    End Class

    <Fact>
    Public Sub AStepOrderWithoutStepZeroRunsItsSteps()
        Dim lConverter As New EntityMapFromOne()
        lConverter.TextIN = "<p>a&#160;b</p>"
        Assert.Equal(IWADConversion.EnumConversionResult.Success, lConverter.Convert())
        ' Only the entity-map step ran here, and it alone replaces &#160; with &nbsp;.
        Assert.Equal("<p>a&nbsp;b</p>", lConverter.TextOut)
    End Sub

    <Fact>
    Public Sub T2JSP11RefusesTextThatIsNotXml()
        Dim lOut As String = "before"
        Using lModal As Modal = Modal.Closing(DialogResult.OK)
            ' "<p>open" is not well-formed XML. The call must return False and leave lOut holding
            ' "before".
            Assert.False(WADConverterFactory.OutputConvert(WADConverterFactory.EnumWADOutputConversions.T2JSP11, "<p>open", lOut))
        End Using
        Assert.Equal("before", lOut)
    End Sub

    <Fact>
    Public Sub T2JSP11EntityMapStepReportsItsSuccess()
        Dim lDetails As IWADConversionDetails = New T2JSP11.T2JSP11ConverterOut10()
        Dim lStep As IWADConversionStep = lDetails.ConvStep(T2JSP11.T2JSP11ConverterOut10.EnumSteps.ENTITYMAP)
        lStep.TextIN = cTemplate
        Assert.True(lStep.Execute())
    End Sub

    <Fact>
    Public Sub NotImplementedConversionFailsAfterItsMessage()
        Dim lOut As String = "before"
        Using lModal As Modal = Modal.Closing(DialogResult.OK)
            Assert.False(WADConverterFactory.OutputConvert(WADConverterFactory.EnumWADOutputConversions.NIY, cTemplate, lOut))
            ' Exactly one modal window, the not-implemented message, must have been seen by the
            ' time OutputConvert returns False.
            Assert.Single(lModal.Seen)
            Assert.Contains("not Implemented", lModal.Seen(0))
        End Using
        Assert.Equal("before", lOut)
    End Sub

    <Fact>
    Public Sub SavingWritesUtf8WithByteOrderMark()
        Dim lFile As String = Path.GetTempFileName()
        Assert.True(WADOutputFormat.ConvertToFile(WADOutputFormat.EnumFormats.BISPUTF8, "<x>ä</x>", lFile))
        Dim lBytes As Byte() = File.ReadAllBytes(lFile)
        ' EF BB BF is the UTF-8 byte order mark. The remaining bytes must decode as UTF-8 back to
        ' the original text, ä included.
        Assert.Equal(New Byte() {&HEF, &HBB, &HBF}, lBytes.Take(3).ToArray())
        Assert.Equal("<x>ä</x>", Text.Encoding.UTF8.GetString(lBytes, 3, lBytes.Length - 3))
    End Sub

    <Fact>
    Public Sub TheUtf8FormatsFileNameEndsInBisp()
        Assert.Equal("t.bisp", "t" & WADOutputFormat.FileExtension(WADOutputFormat.EnumFormats.BISPUTF8))
    End Sub

    <Fact>
    Public Sub SavingIntoAMissingFolderFailsWithAMessage()
        BExSBMgr.LastMessage = Nothing
        ' A new GUID folder name, so the file's directory does not exist.
        Dim lFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "t.bisp")
        Assert.False(WADOutputFormat.ConvertToFile(WADOutputFormat.EnumFormats.BISPUTF8, "<x/>", lFile))
        ' LastMessage is cleared first so that an earlier test's message cannot satisfy these
        ' asserts. The failure must be reported as an error whose text names the file.
        Assert.Equal(BExSB.BExSBMsg.EnumBEXSBState.Error, BExSBMgr.LastMessage.State)
        Assert.Contains("t.bisp", BExSBMgr.LastMessage.Text)
    End Sub

End Class
