Imports System.IO
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExSB
Imports com.sap.bi.et.wad.conv.T32T

''' <summary>
''' Drives the 3.x template conversion controls on real forms: the compact run control, the per-step
''' rows, the edit dialog and the step detail window. Each window these controls open while a test
''' waits is handed to a Modal handler as a Form, and the handler answers it.
''' </summary>
Public Class ConversionControlsTests

    ''' <summary>
    ''' A small 3.x template whose text at the parse step already loads as XML, so the manual
    ''' assistance's Continue gets enabled without XML-Convert.
    ''' </summary>
    Private Const cSmall As String = _
        "<html><head><title>Sample</title></head><body>" & vbCrLf & _
        "<object><param name=""OWNER"" value=""SAP_BW""/><param name=""CMD"" value=""SET_DATA_PROVIDER""/>" & _
        "<param name=""NAME"" value=""DP_1""/><param name=""QUERY"" value=""ZQUERY""/></object>" & vbCrLf & _
        "<p><a href=""<SAP_BW_URL DATA_PROVIDER='DP_1' CMD='RESET'>"">Reset</a></p>" & vbCrLf & _
        "</body></html>"

    Public Sub New()
        ' xUnit builds a new instance for each test, so every test here starts with tracing off;
        ' the detail test without log rows raises it to Error for itself.
        BExTrace.TrcBatch.Level = TraceLevel.Off
    End Sub

    ''' <summary>
    ''' Answers the manual assistance of the parse step: Continue, once the text has loaded as
    ''' XML. Any other window is closed with OK.
    ''' </summary>
    Private Shared Sub ContinueTheParse(ByVal iForm As Form)
        ' Only the parse step's manual assistance is waited on. Any other window is closed with OK
        ' so the run can go on.
        Dim lParse As frmConversionParse = TryCast(iForm, frmConversionParse)
        If lParse Is Nothing Then
            iForm.DialogResult = DialogResult.OK
            Return
        End If
        ' The wait is capped at 30 seconds so a Continue button that never becomes enabled ends
        ' the loop instead of hanging the test; after the cap the click is tried anyway.
        Dim lUntil As DateTime = DateTime.Now.AddSeconds(30)
        While Not lParse.btnOK.Enabled AndAlso DateTime.Now < lUntil
            ' DoEvents lets the dialog handle the messages that enable Continue while this handler
            ' holds the UI thread. The 10 ms sleep keeps the loop from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        lParse.btnOK.PerformClick()
    End Sub

    ''' <summary>
    ''' Aborts the manual assistance of the parse step; any other window is answered with iResult.
    ''' </summary>
    Private Shared Function AbortTheParse(ByVal iResult As DialogResult) As Modal
        ' Cancel on the parse dialog is what makes the step abort. Other windows, such as the
        ' out-of-order question or the failure message, are answered with iResult.
        Return New Modal(Sub(f)
                             If TypeOf f Is frmConversionParse Then
                                 CType(f, frmConversionParse).btnCancel.PerformClick()
                             Else
                                 f.DialogResult = iResult
                             End If
                         End Sub)
    End Function

    ''' <summary>
    ''' Hosts a CtlConversionShort on iForm with a new T32TConverterIn10 and iTemplate as its input.
    ''' The form is shown before the control is returned.
    ''' </summary>
    Private Shared Function ShortOn(ByVal iForm As Form, ByVal iTemplate As String) As CtlConversionShort
        Dim lShort As New CtlConversionShort()
        iForm.Controls.Add(lShort)
        lShort.Converter = New T32TConverterIn10()
        lShort.TextIn = iTemplate
        iForm.Show()
        Return lShort
    End Function

    ''' <summary>
    ''' Unlike ShortOn, the input goes to the converter before the verbose control is given it. The
    ''' rows are read from Panel1 after Show, one WADctlConversionLineVerbose per step.
    ''' </summary>
    Private Shared Function RowsOn(ByVal iForm As Form, ByVal iTemplate As String) As List(Of WADctlConversionLineVerbose)
        Dim lConverter As New T32TConverterIn10()
        lConverter.TextIN = iTemplate
        Dim lVerbose As New WADctlConversionVerbose()
        lVerbose.Converter = lConverter
        iForm.Controls.Add(lVerbose)
        iForm.Show()
        Return lVerbose.Panel1.Controls.OfType(Of WADctlConversionLineVerbose)().ToList()
    End Function

    <Fact>
    Public Sub ExecuteRunsAllStepsAndReportsSuccess()
        Using lForm As New Form()
            Dim lShort As CtlConversionShort = ShortOn(lForm, cSmall)
            Dim lSucceeded As Boolean = False
            AddHandler lShort.Success, Sub() lSucceeded = True
            ' ContinueTheParse answers the parse step, so Execute runs every step and returns
            ' True.
            Using lModal As New Modal(AddressOf ContinueTheParse)
                Assert.True(lShort.Execute())
            End Using

            Assert.True(lSucceeded)
            Assert.Equal("Template Conversion successfull", lShort.lblStep.Text)
            ' An empty RowFilter means the step list shows all of its rows once the run has
            ' succeeded.
            Assert.Equal("", lShort.Converter.DtvStepList.RowFilter)
            ' The object in cSmall with CMD SET_DATA_PROVIDER and NAME DP_1 comes out as a
            ' bi:data_provider named DP_1.
            Assert.Contains("<bi:data_provider name=""DP_1""", lShort.TextOut)
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteNamesTheFailingStepAndItsLogFolder()
        Using lForm As New Form()
            Dim lShort As CtlConversionShort = ShortOn(lForm, cSmall)
            Dim lSucceeded As Boolean = False
            AddHandler lShort.Success, Sub() lSucceeded = True
            ' Cancelling the parse dialog makes step 6 fail. The failure is shown in a window,
            ' whose text the Modal records in Seen. It is also left as the status bar's last
            ' message, which ends with the log folder.
            Using lModal As Modal = AbortTheParse(DialogResult.OK)
                Assert.False(lShort.Execute())
                Assert.Contains(lModal.Seen, Function(s) s.Contains("Template conversion failed at Step 6 of 13"))
            End Using

            Assert.False(lSucceeded)
            Dim lText As String = BExSBMgr.LastMessage.Text
            Assert.StartsWith("Template conversion failed at Step 6 of 13", lText)
            ' Everything after "Log in " is taken as the folder path, so the message must end with
            ' it. The failing step's output is expected there, named by step id and number.
            Dim lFolder As String = lText.Substring(lText.IndexOf("Log in ") + "Log in ".Length)
            Assert.True(File.Exists(Path.Combine(lFolder, "out_PARSEJSPDOC_6.txt")), lFolder)
        End Using
    End Sub

    <Fact>
    Public Sub EachStepHasARowWhoseExecRunsIt()
        Using lForm As New Form()
            Dim lRows As List(Of WADctlConversionLineVerbose) = RowsOn(lForm, cSmall)
            ' The row for MASKURLTEXT is picked by its step number, not by its position in the
            ' panel.
            Assert.Equal(14, lRows.Count)

            Dim lRow As WADctlConversionLineVerbose = lRows.Single(Function(r) r.ConversionStep.StepNO = T32TConverterIn10.EnumSteps.MASKURLTEXT)
            ' MASKURLTEXT is step 1, so it runs without the out-of-order question that PARSEJSPDOC
            ' asks below.
            lRow.btnExec.PerformClick()
            Assert.Equal("Executed", lRow.ToolTip1.GetToolTip(lRow.lblRes))
            ' Masking rewrites the SAP_BW_URL tag into a bracketed [SAP_BW_URL: form; the
            ' edit-dialog test shows the full result.
            Assert.Contains("[SAP_BW_URL:", lRow.ConversionStep.TextOut)
        End Using
    End Sub

    <Fact>
    Public Sub ARowShowsThatItsStepAborted()
        Using lForm As New Form()
            ' PARSEJSPDOC runs before its earlier steps, so the confirmation comes first and is
            ' answered Yes. The parse dialog then opens and is cancelled.
            Dim lRow As WADctlConversionLineVerbose = RowsOn(lForm, cSmall).Single(Function(r) r.ConversionStep.StepNO = T32TConverterIn10.EnumSteps.PARSEJSPDOC)
            ' Running a step out of order asks first: Yes.
            Using lModal As Modal = AbortTheParse(DialogResult.Yes)
                lRow.btnExec.PerformClick()
            End Using
            ' The result label's tooltip reports the step's state: Executed on success, Aborted
            ' here.
            Assert.Equal("Aborted", lRow.ToolTip1.GetToolTip(lRow.lblRes))
        End Using
    End Sub

    <Fact>
    Public Sub TheEditDialogRunsTheStepOnTheEditedInput()
        ' The edited input has no DATA_PROVIDER attribute, so the expected output below differs
        ' from what cSmall would give.
        Const cEdited As String = "<p><a href=""<SAP_BW_URL CMD='RESET'>"">Reset</a></p>"
        Using lForm As New Form()
            Dim lRow As WADctlConversionLineVerbose = RowsOn(lForm, cSmall).Single(Function(r) r.ConversionStep.StepNO = T32TConverterIn10.EnumSteps.MASKURLTEXT)
            Dim lInput As String = Nothing
            Dim lTip As String = Nothing
            Using lModal As New Modal(Sub(f)
                                          Dim lEdit As WADdlgConversionEdit = CType(f, WADdlgConversionEdit)
                                          lEdit.rtfControl1.Text = cEdited
                                          ' TextIN is read after the text box changes but before
                                          ' Exec is clicked. The assertion therefore shows that
                                          ' the edit reaches the step as soon as the text changes.
                                          lInput = lRow.ConversionStep.TextIN
                                          lEdit.btnExec.PerformClick()
                                          lTip = lEdit.ToolTip1.GetToolTip(lEdit.lblRes)
                                          lEdit.btnClose.PerformClick()
                                      End Sub)
                lRow.btnEdit.PerformClick()
            End Using

            Assert.Equal(cEdited, lInput)
            Assert.Equal("Executed", lTip)
            ' Worked example: in the masked tag the space becomes _x0020_, = becomes _x003D_ and
            ' each ' becomes _x0027_. The whole tag is wrapped as [SAP_BW_URL:...:SAP_BW_URL].
            Assert.Equal("<p><a href=""[SAP_BW_URL:_x0020_CMD_x003D__x0027_RESET_x0027_:SAP_BW_URL]"">Reset</a></p>", lRow.ConversionStep.TextOut)
        End Using
    End Sub

    <Fact>
    Public Sub TheEditDialogsDetailMarksTheMatchOfALogRow()
        Using lForm As New Form()
            Dim lRow As WADctlConversionLineVerbose = RowsOn(lForm, cSmall).Single(Function(r) r.ConversionStep.StepNO = T32TConverterIn10.EnumSteps.MASKURLTEXT)
            ' The step is run first so that the detail window has log rows to show.
            lRow.btnExec.PerformClick()
            Dim lDetail As FrmConversionStepDetail = Nothing
            Using lModal As New Modal(Sub(f)
                                          CType(f, WADdlgConversionEdit).btnDetail.PerformClick()
                                          ' The detail window stays open after the edit dialog
                                          ' closes, so it is found among Application.OpenForms and
                                          ' is checked after the Using block.
                                          lDetail = Application.OpenForms.OfType(Of FrmConversionStepDetail)().Single()
                                          f.Close()
                                      End Sub)
                lRow.btnEdit.PerformClick()
            End Using

            Assert.Equal("Step 1 STEP1SAPBWMASKURLTEXT", lDetail.Text)
            ' Selecting log row 1 marks its match. The original SAP_BW_URL tag is selected in
            ' rtfPRIOR, and the input shows its selection in red.
            lDetail.dtgSteps.CurrentRowIndex = 1
            Assert.Equal("<SAP_BW_URL DATA_PROVIDER='DP_1' CMD='RESET'>", lDetail.rtfPRIOR.SelectedText)
            Assert.Equal(Drawing.Color.Red, lDetail.rtfINPUT.SelectionColor)
            lDetail.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TheDetailOfAStepWithoutLogRowsShowsItsTexts()
        BExTrace.TrcBatch.Level = TraceLevel.Error
        ' Here the converter runs Convert directly, with no control hosting it and no Modal
        ' answering windows.
        Dim lConverter As New T32TConverterIn10()
        lConverter.TextIN = cSmall
        lConverter.Convert()
        Using lDetail As New FrmConversionStepDetail()
            ' PREFIXMIMES, step 2, is expected to have written no log rows. The grid's DataView is
            ' empty, while the input and output boxes still show the step's texts.
            lDetail.TheStep = lConverter.ConvStep(T32TConverterIn10.EnumSteps.PREFIXMIMES)
            lDetail.Show()
            ' DoEvents lets the newly shown window finish loading before its controls are read.
            Application.DoEvents()
            Assert.Equal(0, CType(lDetail.dtgSteps.DataSource, Data.DataView).Count)
            Assert.StartsWith("Step 2 ", lDetail.Text)
            Assert.Equal(lConverter.ConvStep(T32TConverterIn10.EnumSteps.PREFIXMIMES).TextOut, lDetail.rtfOUTPUT.Text)
            Assert.NotEqual("", lDetail.rtfINPUT.Text)
        End Using
    End Sub

End Class
