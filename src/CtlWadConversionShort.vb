' A user control that drives a J2T converter. Setting TextIn loads the converter's input and then
' calls Reset. The run button executes the numbered conversion steps in order and records in
' mLastNo where the run stopped. The detail button opens that step, the diff button compares the
' input, pre-parser and parsed texts, and the exit button closes the host form with OK.
' ConverterIn10 must be assigned first, since the other members dereference it.
Option Strict On

Imports com.sap.bi.et.wad.ui
Imports com.sap.bi.et.wad.ui.Forms
Imports com.sap.bi.et.wad.wadConst
Imports com.sap.bi.et.wad.conv.J2T


Public Class CtlWadConversionShort
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    Protected oConverterIn10 As J2T.J2TConverterIn10

    Private mCurrText As String
    ''' <summary>
    ''' -1 means no run has happened yet, and btnDetailedRun_Click does nothing while it is
    ''' negative.
    ''' </summary>
    Private mLastNo As Integer = -1
    Private mLastState As IWADConversion.EnumState = IWADConversion.EnumState.Executed
    Private lste As ConversionStep

#Region "Construction"

#End Region

    Public Property ConverterIn10() As J2T.J2TConverterIn10
        Get
            Return oConverterIn10
        End Get
        Set(ByVal Value As J2T.J2TConverterIn10)
            oConverterIn10 = Value
        End Set
    End Property

    Public Property TextIn() As String
        Get
            Return oConverterIn10.TextIN
        End Get
        Set(ByVal Value As String)
            oConverterIn10.TextIN = Value
            Reset()
        End Set
    End Property

    Public ReadOnly Property TextOut() As String
        Get
            Return oConverterIn10.TextOut
        End Get
    End Property

    Private Sub FillTagLibDD()
        ' DataSource is cleared first because WinForms refuses Items.Clear while a data source is
        ' bound; the prefix keys are then copied into a String array and bound.
        cmbJSPPREFIXES.DataSource = Nothing
        cmbJSPPREFIXES.Items.Clear()
        Dim keys As Array = System.Array.CreateInstance("".GetType, ConverterIn10.mHashJSPPREFIXES.Keys.Count)
        ConverterIn10.mHashJSPPREFIXES.Keys.CopyTo(keys, 0)
        cmbJSPPREFIXES.DataSource = keys
    End Sub
   
    Private Sub MakeDetailedForm(ByRef iFrm As FrmConversionStepDetail, ByVal iConversion As IWADConversionStep)
        iFrm = New FrmConversionStepDetail
        Me.ParentForm.AddOwnedForm(iFrm)
        iFrm.TheStep = iConversion
        iFrm.Show()        
    End Sub

    Friend Sub btnEXEC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEXECParse.Click
        'execute all steps
        Dim theOK As Boolean = True
        ConverterIn10.TraceSW.Level = TraceLevel.Off
        ' Once a step returns False, theOK stays False, so later steps are skipped and mLastNo
        ' keeps the failing index. For example, if step 5 fails, mLastNo is 5 and steps 6 to 30
        ' never run. DoEvents still runs on each pass, keeping the UI responsive.
        For lc As Integer = 0 To 30
            If theOK Then mLastNo = lc
            If theOK Then theOK = theOK And ConverterIn10.ExecuteStep(lc)
            System.Windows.Forms.Application.DoEvents()
        Next
        FillTagLibDD()
        ' After a full success, mLastNo points at the PARSEJSPDOC step rather than at 30.
        If theOK Then mLastNo = J2TConverterIn10.EnumSteps.PARSEJSPDOC
        If theOK Then
            ConverterIn10.RaiseStatusBar("Template Conversion successfull")
            Me.btnExit.Visible = True
        Else
            Message.MsgBox("Template conversion Failed CTRL-D for analysis ", MsgBoxStyle.OkOnly, Nothing)
        End If

        ConverterIn10.odtvCONVERSIONSTEPS.RowFilter = ""
    End Sub

    Private Sub ShowDiffViewer()

        Dim oDiffVwr As New com.sap.bi.et.common.BExDiffViewer.frmDiff
        oDiffVwr.Text = Me.Text
        oDiffVwr.TextOrig = oConverterIn10.TextIN
        ' XDocOut is Nothing until a parse has produced a document.
        If oConverterIn10.XDocOut Is Nothing Then
            oDiffVwr.TextParse = "No result yet"
        Else
            oDiffVwr.TextParse = oConverterIn10.XDocOut.ToIndentString
        End If
        oDiffVwr.TextEdit = oConverterIn10.TextPriorParser
        oDiffVwr.Diff()
        WADDialogStarter.ShowDialog(CType(oDiffVwr, System.Windows.Forms.Form), Nothing, Nothing, Nothing)
    End Sub
    Private Sub btnDiffXML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDiffXML.Click
        Me.ShowDiffViewer()
    End Sub

    Private Sub btnDetailedRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetailedRun.Click
        ' mLastNo is the step at which the last run stopped; before any run there is none.
        If mLastNo < 0 Then Exit Sub
        Dim lFrm As FrmConversionStepDetail = Nothing
        ' The detail form shows whichever step the last run stopped at.
        MakeDetailedForm(lFrm, ConverterIn10.ConvStep(mLastNo))
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.ParentForm.DialogResult = Windows.Forms.DialogResult.OK
        Me.ParentForm.Close()
    End Sub

End Class
