' Hosts a compact progress view for a template conversion carried out by an IWADConversionDetails
' object. Converter must be assigned first, since the TextIn, TextOut and Execute members read it
' without checking for Nothing. Execute runs the steps in order, stops at the first failure, and
' moves the progress bar as it goes. On success it raises Success; on failure it reports the
' failing step and the trace directory. Status messages from the converter come back through its
' StatusBar event and replace the step label.
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Diagnostics


Imports com.sap.bi.et.wad.ui.Forms
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExCommon
Imports com.sap.bi.et.common.BExServices
Imports com.sap.bi.et.common.BExSB
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.wadconst.GlobalConst

Public Class CtlConversionShort
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl
    Private mCurrText As String
    Private mLastNo As Integer = -1
    Private mLastState As IWADConversion.EnumState = IWADConversion.EnumState.Executed
    Private lste As ConversionStep
    ''' <summary>
    ''' These Shared fields hold one value for the whole application, so every instance of this
    ''' control sees the same settings.
    ''' </summary>
    Public Shared mCbPrepareXMLAuto As Boolean = False
    Public Shared mCbShowConversionInput As Boolean = False
    Public Shared mInputXML As String = ""
    Public Shared mInputXSLT As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public Properties"
    Protected WithEvents oConverter As IWADConversionDetails

    ''' <summary>
    ''' Converter is declared WithEvents, so assigning Nothing also detaches the StatusBar handler;
    ''' the label keeps its previous text in that case.
    ''' </summary>
    Public Property Converter() As IWADConversionDetails
        Get
            Converter = oConverter
        End Get
        Set(ByVal Value As IWADConversionDetails)
            oConverter = Value
            If Not Value Is Nothing Then
                lblStep.Text = Value.ConversionLabel
            End If
        End Set
    End Property

    Public Property TextIn() As String
        Get
            Return oConverter.TextIN
        End Get
        Set(ByVal Value As String)
            oConverter.TextIN = Value
            Reset()
        End Set
    End Property
    Public ReadOnly Property TextOut() As String
        Get
            Return oConverter.TextOut
        End Get
    End Property

#End Region

#Region "Buttonlogik"
    ''' <summary>
    ''' The new form is handed back through ByRef, so the caller gets the open form. Making it an
    ''' owned form of the parent keeps it in front of its owner and closes it with the owner, so
    ''' ParentForm must not be Nothing here.
    ''' </summary>
    Private Sub MakeDetailedForm(ByRef iFrm As FrmConversionStepDetail, ByVal iConversion As IWADConversionStep)
        iFrm = New FrmConversionStepDetail
        Me.ParentForm.AddOwnedForm(iFrm)
        iFrm.TheStep = iConversion
        iFrm.Show()
    End Sub

#End Region
    ''' <summary>
    ''' Only lblStep2 changes: the info colours with a border mark the control as active, and the
    ''' caption colours without a border mark it as inactive.
    ''' </summary>
    Public Sub setActive(ByVal iActive As Boolean)
        If iActive Then
            lblStep2.BackColor = SystemColors.Info
            lblStep2.ForeColor = SystemColors.InfoText
            lblStep2.BorderStyle = BorderStyle.FixedSingle
        Else
            lblStep2.BackColor = SystemColors.InactiveCaption
            lblStep2.ForeColor = SystemColors.HighlightText
            lblStep2.BorderStyle = BorderStyle.None
        End If
    End Sub
    Public Function Execute() As Boolean
        Dim ii As Integer
        Dim iLastOKStep As Integer
        Dim bOK As Boolean = True
        Converter.TraceSW.Level = TraceLevel.Verbose
        Converter.CreateTraceDir()

        pgbProgress.Value = 0
        pgbProgress.Minimum = 0
        pgbProgress.Maximum = 100
        ' NoSteps must be nonzero for this integer division. With 7 steps each PerformStep adds
        ' 14, and the bar stops at Maximum.
        pgbProgress.Step = 100 \ converter.NoSteps
        pgbProgress.PerformStep()
        iLastOKStep = 0
        ' Indices 0 through 30 are tried whatever NoSteps is. Once bOK is False, ExecuteStep is no
        ' longer called, but DoEvents still runs on every pass so the UI stays responsive.
        For ii = 0 To 30
            If bOK Then   ' Assure that when an error step has been reached no further actions will be excecuted
                Me.pgbProgress.PerformStep()
                ' This is set before the step runs, so after a failure it holds the index of the
                ' failing step. For example, if steps 0 and 1 pass and step 2 fails, the message
                ' reads "Step 2 of N".
                iLastOKStep = ii
                bOK = bOK And Converter.ExecuteStep(ii)
            End If
            Application.DoEvents()
        Next
        If bOK Then
            converter.RaiseStatusBar(WADText("193", "Template Conversion successfull"))
            RaiseEvent Success()
        Else
            BExSBMgr.SetSBMessage(New BExSBMsg(BExSBMsg.EnumBEXSBState.error, WADText("191", "Template conversion failed at Step &1 of &2", iLastOKStep.ToString, converter.NoSteps.ToString) & Microsoft.VisualBasic.vbNewLine _
                    & WADText("192", "Log in &1", BExFileServices.GetTraceDirFullRoot & Path.DirectorySeparatorChar & Converter.TraceDir)))
            Message.MsgBox(WADText("191", "Template conversion failed at Step &1 of &2", iLastOKStep.ToString, converter.NoSteps.ToString) & Microsoft.VisualBasic.vbNewLine _
                    & WADText("192", "Log in &1", BExFileServices.GetTraceDirFullRoot & Path.DirectorySeparatorChar & Converter.TraceDir))
            Return False
        End If
        ' The row filter is cleared only on success; the failure path has already returned.
        converter.DtvStepList.RowFilter = ""
        Return True
    End Function
    Friend Event Success()

#Region "Display"

    Private Sub ShowDiffViewer()
        Dim iFrm As New com.sap.bi.et.common.BExDiffViewer.frmDiff

        ' Both the parse and edit panes get the final output, so the viewer compares the original
        ' input with the finished result.
        iFrm.Text = Me.Text
        iFrm.TextOrig = oConverter.TextIN
        iFrm.TextParse = oConverter.TextOut
        iFrm.TextEdit = oConverter.TextOut
        iFrm.Diff()
        WADDialogStarter.ShowDialog(iFrm)
    End Sub

#End Region
    Private Sub btnDiffXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowDiffViewer()
    End Sub

#Region " Event-Handler "


    Private Sub oConverter_StatusBar(ByVal iMsg As String) Handles oConverter.StatusBar

        Me.lblStep.Text = iMsg
    End Sub


    Private Sub CtlConversionShort_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' On load the control shows the localized description and starts in the inactive look.
        Me.lblStepDescription.Text = WADText("857", "Conversion Progress")

        setActive(False)
    End Sub

    Private Sub btnEditPrior_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
#End Region ' Event-Handler

End Class
