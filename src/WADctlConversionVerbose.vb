' Builds a vertical list of per-step line controls from a conversion object and lets steps be run
' singly or as a prefix. The assigned Converter is kept twice: once as IWADConversion and once
' cast to IWADConversionDetails, which the rest of the code uses. On Load the trace level is set
' to verbose and one row is added for each non-null step, so Converter must be set before the
' control loads.
Imports com.sap.bi.et.wad.ui.Forms
Imports com.sap.bi.et.common.BExCommon
Imports com.sap.bi.et.common.BExSharedImageList
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.wad.wadconst

Public Class WADctlConversionVerbose
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected oConverter As IWADConversion

    Private mCD As IWADConversionDetails
    Property Converter() As IWADConversion
        Get
            Converter = oConverter
        End Get
        Set(ByVal Value As IWADConversion)
            oConverter = Value
            ' The assigned object must also implement IWADConversionDetails, because this implicit
            ' conversion needs it.
            mCD = oConverter
        End Set
    End Property
    Private Sub BuildForm()
        Log.Debug.Assert(mCD IsNot Nothing, "CD not set", "")
        mButtonRows = New ArrayList()
        Dim iCS As IWADConversionStep
        ' Indices run to twice NoSteps; for example, with NoSteps 3 indices 0 to 5 are queried,
        ' and any that return Nothing are skipped.
        For ii As Integer = 0 To 2 * mCD.NoSteps - 1
            iCS = mCD.ConvStep(ii)
            If Not iCS Is Nothing Then
                mButtonRows.Add(New LineRow(iCS, Me, ii))
            End If
        Next
    End Sub

#Region "Verarbeitung"
    Private mButtonRows As ArrayList
    ''' <summary>
    ''' This runs steps 0 through iNo-1 and not iNo itself, so with iNo 3 it runs 0, 1 and 2. The
    ''' results are ignored, so later steps still run after a failure.
    ''' </summary>
    Friend Sub ExecUpTo(ByVal iNo As Integer)
        For ii As Integer = 0 To iNo - 1
            mCD.ExecuteStep(ii)
        Next
    End Sub
    Friend Sub ExecNo(ByVal iNo As Integer)
        mCD.ExecuteStep(iNo)
    End Sub

#End Region

    Private Class LineRow
        Private mCS As IWADConversionStep
        Friend Sub New(ByVal iCS As IWADConversionStep, ByVal iForm As WADctlConversionVerbose, ByVal i As Integer)
            mCS = iCS
            SetButton(iForm, i)
        End Sub

        Private Sub SetButton(ByVal iForm As WADctlConversionVerbose, ByVal i As Integer)
            Dim ctlNew As New WADctlConversionLineVerbose()

            ctlNew.ConverterIn = iForm.Converter
            ctlNew.ConversionStep = ctlNew.ConverterIn.ConvStep(i)

            iForm.SuspendLayout()
            Dim j = 10 + 20 * i
            ctlNew.Dock = DockStyle.Top
            iForm.Panel1.Controls.Add(ctlNew)
            ' Top-docked controls are laid out in reverse z-order, so putting each new row at
            ' index 0 places it below the rows added earlier and keeps the steps in order from top
            ' to bottom.
            iForm.Panel1.Controls.SetChildIndex(ctlNew, 0)
            iForm.ResumeLayout(False)

        End Sub
    End Class


    Private Sub FrmWadConversionVerbose_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CType(Me.Converter, IWADConversionDetails).TraceSW.Level = TraceLevel.Verbose
        BuildForm()
    End Sub

#Region "Display"

    Private Sub btnDiff_Click(ByVal iNO As Integer)
        ShowDiffViewer(mCD.ConvStep(iNO))
    End Sub

    Private Sub ShowDiffViewer(ByVal imSTE As IWADConversionStep)
        If imSTE Is Nothing Then Exit Sub
        Dim iFrm As New com.sap.bi.et.common.BExDiffViewer.frmDiff

        iFrm.Text = imSTE.StepID
        ' The viewer compares the conversion's overall input with this step's output, shows the
        ' step's own input in the edit pane, and is titled with the step ID.
        iFrm.TextOrig = oConverter.TextIN
        iFrm.TextParse = imSTE.TextOut
        iFrm.TextEdit = imSTE.TextIN
        iFrm.Diff()
        WADDialogStarter.ShowDialog(iFrm)
    End Sub

#End Region

    Private Sub btnShowAll_Click(ByVal sender As Object, ByVal e As EventArgs)
        mCD.DtvStepList.RowFilter = ""
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        mCD.Reset()
    End Sub

End Class
