' Lets the user edit the input text of one conversion step, run that step, and watch its state
' through an icon and tooltip on lblRes. The caller must set ConverterIn and ConversionStep before
' the form loads, because init reads both. Each edit in rtfControl1 is written straight into the
' step's TextIN. Execute also copies the text into the converter before running the step by its
' number. Detail and diff windows are opened from the current step.
Imports com.sap.bi.et.wad.wadservices
Imports com.sap.bi.et.wad.generated
Imports com.sap.bi.et.wad.wadconst
Imports Microsoft.mshtml

Imports com.sap.bi.et.common.BExDiffViewer
Imports com.sap.bi.et.common.BExTextServices

Imports com.sap.bi.et.common

Friend Class WADdlgConversionEdit
    Inherits com.sap.bi.et.wad.ui.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The converter that runs the steps; Execute, init and the diff viewer all read or write it.
    ''' </summary>
    Protected oConverterIn As IWADConversionDetails

    ''' <summary>
    ''' WithEvents wires StateChanged to the icon update, and assigning a new step through the
    ''' property moves the handler to that step.
    ''' </summary>
    Private WithEvents mConversionStep As IWADConversionStep
    ''' <summary>
    ''' Holds only the most recently opened detail window; earlier ones stay open but are no longer
    ''' referenced here.
    ''' </summary>
    Private mfrmConvStepDetail As FrmConversionStepDetail

    Public Property ConversionStep() As IWADConversionStep
        Get
            Return mConversionStep
        End Get
        Set(ByVal Value As IWADConversionStep)
            mConversionStep = Value
            ' Assigning the text raises TextChanged, which writes the same text back into the
            ' step, since mConversionStep is already set.
            rtfControl1.Text = mConversionStep.TextIN
        End Set
    End Property

    Public Property ConverterIn() As IWADConversionDetails
        Get
            Return oConverterIn
        End Get
        Set(ByVal Value As IWADConversionDetails)
            oConverterIn = Value
        End Set
    End Property

    Private Sub btnExec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExec.Click
        ' The progress icon is set and repainted synchronously before ExecuteStep runs, so it is
        ' visible while the step executes.
        lblRes.ImageList = BExSharedImageList.SmallImageList
        lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.IntermediateOrLoadingProgess
        lblRes.Refresh()
        Refresh()
        ' The text is stored both as this step's input and as the converter's overall input before
        ' the step runs.
        oConverterIn.TextInStep(ConversionStep.StepNO) = rtfControl1.Text
        oConverterIn.TextIN = rtfControl1.Text
        oConverterIn.ExecuteStep(mConversionStep.StepNO)
        ' The tooltip is refreshed after execution so it shows the state the step ended in.
        ToolTip1.SetToolTip(lblRes, mConversionStep.State.ToString)
    End Sub

    ''' <summary>
    ''' ByRef lets the caller's field receive the new window; every call creates another non-modal
    ''' window.
    ''' </summary>
    Private Sub MakeDetailedForm(ByRef iFrm As FrmConversionStepDetail, ByVal iConversion As IWADConversionStep)
        iFrm = New FrmConversionStepDetail
        ' The detail window becomes owned by this dialog; a dialog has no ParentForm.
        Me.AddOwnedForm(iFrm)
        iFrm.TheStep = iConversion
        iFrm.Show()
    End Sub

    Private Sub btnDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetail.Click
        MakeDetailedForm(mfrmConvStepDetail, mConversionStep)
    End Sub

    Private Sub FrmWadConversionVerbose_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        init()
    End Sub

    Private Sub init()
        ' Verbose makes the converter's trace switch pass every trace level.
        oConverterIn.TraceSW.Level = TraceLevel.Verbose
        ' Step number 3, ID "S1", text "a" and long text "b" give "3 S1 a b".
        lblText.Text = mConversionStep.StepNO & " " & mConversionStep.StepID & " " & mConversionStep.StepText & " " & _
                       mConversionStep.StepTextLong
    End Sub

    Private Sub btnShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An empty RowFilter removes filtering, so the step list view shows all rows.
        oConverterIn.DtvStepList.RowFilter = ""
    End Sub


    Private Sub btnDiffOutInStage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDiffOutInStage.Click
        ShowDiffViewer(mConversionStep)
    End Sub

    Private Sub ShowDiffViewer(ByVal imSTE As IWADConversionStep)
        If imSTE Is Nothing Then Return

        ' The diff compares the converter's overall input with this step's output and its edited
        ' input, and is shown modally.
        Dim oDiff As New frmDiff
        With oDiff
            .Text = imSTE.StepID
            .TextOrig = oConverterIn.TextIN
            .TextParse = imSTE.TextOut
            .TextEdit = imSTE.TextIN
            .Diff()
        End With
        WADDialogStarter.ShowDialog(CType(oDiff, Form), Nothing, Nothing, Nothing)
    End Sub

    Private Sub mConversionStep_StateChanged() Handles mConversionStep.StateChanged
        ToolTip1.SetToolTip(lblRes, mConversionStep.State.ToString)
        lblRes.ImageList = BExSharedImageList.SmallImageList
        ' Each known state maps to its own icon; any other state gets the UnknownCommand icon.
        Select Case mConversionStep.State
            Case IWADConversion.enumState.Aborted
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.Error_
            Case IWADConversion.enumState.Initial
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.NoOp
            Case IWADConversion.enumState.Rewound
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.Source_Rewind
            Case IWADConversion.enumState.Executed
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.RunToCursor
            Case IWADConversion.enumState.Executing
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.IntermediateOrLoadingProgess
            Case Else
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.UnknownCommand
        End Select
    End Sub

    Private Sub rtfControl1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfControl1.TextChanged
        ' Every edit goes straight into the step's input, even without Execute. The designer's
        ' text arrives before any step is set (Mono raises TextChanged without a window handle).
        If mConversionStep Is Nothing Then Return
        mConversionStep.TextIN = rtfControl1.Text
    End Sub

    Private Sub rtfControl1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfControl1.SelectionChanged
        Dim lineNo As Integer
        Dim colNo As Integer
        ' Keeps the selection highlighted even when the editor loses focus.
        rtfControl1.HideSelection = False
        Index2LinePos(rtfControl1.Text, rtfControl1.SelectionStart, lineNo, colNo)
        ' The format is "(index/line/column)".
        txtPos.Text = "(" & rtfControl1.SelectionStart.ToString & "/" & lineNo.ToString & "/" & colNo.ToString & ")"
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closing this form also closes the detail windows it owns.
        Me.Close()
    End Sub

End Class
