' A user control that shows one conversion step as a single row with a status icon, a text label
' and buttons to run, inspect, compare or edit the step. The host must assign ConverterIn and
' ConversionStep before the control loads, because init reads both to set the converter's trace
' level and build the label. Running a step goes through the converter by step number. The step's
' StateChanged event then drives the icon and tooltip.
#Region " Imports "

Option Explicit On 
Option Strict On

Imports System.Windows.Forms
Imports System.Diagnostics

Imports com.sap.bi.et.common

#End Region 'Imports

Friend Class WADctlConversionLineVerbose

    Protected oConverterIn As IWADConversionDetails

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Declared WithEvents so that mConversionStep_StateChanged follows whichever step is currently
    ''' assigned; assigning another step moves the handler to it.
    ''' </summary>
    Private WithEvents mConversionStep As IWADConversionStep
    ''' <summary>
    ''' the step to display
    ''' </summary>
    Public Property ConversionStep() As IWADConversionStep
        Set(ByVal Value As IWADConversionStep)
            mConversionStep = Value
        End Set
        Get
            Return mConversionStep
        End Get
    End Property

    Public Property ConverterIn() As IWADConversionDetails
        Set(ByVal Value As IWADConversionDetails)
            oConverterIn = Value
        End Set
        Get
            Return oConverterIn
        End Get
    End Property

#End Region 'Properties

#Region "Eventhandlers"
    ''' <summary>
    ''' The in-progress icon is set and the control repainted first, so that it shows while
    ''' ExecuteStep runs on this thread.
    ''' </summary>
    Private Sub btnExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExec.Click
        lblRes.ImageList = BExSharedImageList.SmallImageList
        lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.IntermediateOrLoadingProgess
        lblRes.Refresh()
        Refresh()
        oConverterIn.ExecuteStep(mConversionStep.StepNO)
        ' Read after ExecuteStep returns, so the tooltip shows the state the step ended in.
        Me.ToolTip1.SetToolTip(Me.lblRes, mConversionStep.State.ToString)

    End Sub

#Region ""

    Private mfrmConvStepDetail As FrmConversionStepDetail
    ''' <summary>
    ''' ByRef lets the caller's field hold the new form. Each call creates another form, which is
    ''' owned by the parent form, so the control must already be sited on a form.
    ''' </summary>
    Private Sub MakeDetailedForm(ByRef iFrm As FrmConversionStepDetail, ByVal iConversion As IWADConversionStep)
        iFrm = New FrmConversionStepDetail()
        Me.ParentForm.AddOwnedForm(iFrm)
        iFrm.TheStep = iConversion
        iFrm.Show()
    End Sub

#End Region

    Private Sub btnDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetail.Click
        MakeDetailedForm(mfrmConvStepDetail, mConversionStep)
    End Sub

    Private Sub FrmWadConversionVerbose_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        init()

    End Sub

    Private Sub init()
        ' Sets the converter's trace switch to Verbose every time the control loads.
        ConverterIn.TraceSW.Level = TraceLevel.Verbose

        ' For example, step number 3 produces the label "3 ", followed by the ID, the short text
        ' and the long text, each separated by a space.
        lblText.Text = CStr(mConversionStep.StepNO) & " " & mConversionStep.StepID & " " & _
                        mConversionStep.StepText & " " & mConversionStep.StepTextLong

    End Sub 'init

    Private Sub btnShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' An empty RowFilter lifts any filter, so the view shows every row of the step list.
        oConverterIn.DtvStepList.RowFilter = ""

    End Sub

    Private Sub btnDiffOutInStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiffOutInStage.Click
        ShowDiffViewer(Me.oConverterIn, mConversionStep)
    End Sub

    ''' <summary>
    ''' Shared, so callers without an instance can use it. If the step is Nothing, it returns
    ''' without opening a viewer. Otherwise the viewer compares the converter's original input with
    ''' the step's output and input.
    ''' </summary>
    Friend Shared Sub ShowDiffViewer(ByVal iConverterIn As IWADConversionDetails, ByVal imSTE As IWADConversionStep)

        If imSTE Is Nothing Then
            Return
        End If
        Dim ofrmDiffViewer As New BExDiffViewer.frmDiff
        ofrmDiffViewer.Text = imSTE.StepID
        ofrmDiffViewer.TextOrig = iConverterIn.TextIN
        ofrmDiffViewer.TextParse = imSTE.TextOut
        ofrmDiffViewer.TextEdit = imSTE.TextIN
        ofrmDiffViewer.Diff()
        wadconst.WADDialogStarter.ShowDialog(CType(ofrmDiffViewer, Form), Nothing, Nothing, Nothing)
    End Sub

#End Region '  Eventhandlers

    Private Sub mConversionStep_StateChanged() Handles mConversionStep.StateChanged
        Me.ToolTip1.SetToolTip(Me.lblRes, mConversionStep.State.ToString)
        'Setst Ampel:
        lblRes.ImageList = BExSharedImageList.SmallImageList
        ' Any state not listed here falls to Case Else and gets the unknown-command icon.
        Select Case mConversionStep.State
            Case IWADConversion.EnumState.Aborted
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.Error_
            Case IWADConversion.EnumState.Initial
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.NoOp
            Case IWADConversion.EnumState.Rewound
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.Source_Rewind
            Case IWADConversion.EnumState.Executed
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.RunToCursor
            Case IWADConversion.EnumState.Executing
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.IntermediateOrLoadingProgess
            Case Else
                lblRes.ImageIndex = BExSharedImageList.enumSmallImageList.UnknownCommand
        End Select

    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        ' The edit dialog receives this control's converter and step, so any edits apply to the
        ' same objects.
        Dim frm As WADdlgConversionEdit = New WADdlgConversionEdit
        frm.ConverterIn = ConverterIn
        frm.ConversionStep = Me.ConversionStep
        wadconst.WADDialogStarter.ShowDialog(CType(frm, Form), Nothing, Nothing, Nothing)
    End Sub

End Class
