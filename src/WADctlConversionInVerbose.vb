' A debug control that drives a J2TConverterIn10 through its conversion steps one button click at
' a time. Each Exec button passes one EnumSteps value to ExecuteStep. Each Detail button opens an
' owned FrmConversionStepDetail for that step's object, and each Diff button passes the step to
' WADctlConversionLineVerbose.ShowDiffViewer. The grid dtgProtocoll is bound to the converter's
' odtvCONVERSIONSTEPS view. The converter must be assigned before the control loads, because the
' Load handler and every button handler dereference it.
Imports com.sap.bi.et.WADCore
Imports com.sap.bi.et.wad.ui.Forms
Imports com.sap.bi.et.WADCore.WADLowLevelServices
Imports com.sap.bi.et.wad.conv.J2T


''' <summary>
''' Debug panel that runs the conversion steps one by one. The steps passed to ExecuteStep follow
''' the step labels on the form, with PARSEJSPDOC for the XML parse.
''' </summary>
Public Class WADctlConversionInVerbose
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    ''' <summary>
    ''' Backing field for ConverterIn10; ShowDiffViewer and btnReset_Click read it directly instead
    ''' of going through the property.
    ''' </summary>
    Protected oConverterIn10 As J2TConverterIn10
    Property ConverterIn10() As J2TConverterIn10
        Get
            Return oConverterIn10
        End Get
        Set(ByVal conv As J2TConverterIn10)
            ' conv must not be Nothing, because the next line reads its step view; rebinding here
            ' lets a converter swapped in after Load show its own log.
            oConverterIn10 = conv
            dtgProtocoll.DataSource = oConverterIn10.odtvCONVERSIONSTEPS
        End Set
    End Property

    ''' <summary>
    ''' Runs the taglib step and then refills the prefix combo from the keys that step leaves in
    ''' mHashJSPPREFIXES.
    ''' </summary>
    Private Sub btnExecJSPTaglib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecJSPTaglib.Click
        ConverterIn10.ExecuteStep(J2TConverterIn10.EnumSteps.JSPTAGLIB)
        ' The DataSource has to be detached first, since WinForms refuses Items.Clear on a
        ' data-bound list.
        cmbJSPPREFIXES.DataSource = Nothing
        cmbJSPPREFIXES.Items.Clear()
        ' Builds a String array sized to the key count, for example three prefixes give String(2),
        ' so CopyTo can fill it in the collection's own enumeration order.
        Dim target As Array = Array.CreateInstance("".GetType, ConverterIn10.mHashJSPPREFIXES.Keys.Count)
        ConverterIn10.mHashJSPPREFIXES.Keys.CopyTo(target, 0)
        cmbJSPPREFIXES.DataSource = target
    End Sub

    Private Sub btnExecAttrib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntExecAttrib.Click
        ConverterIn10.ExecuteStep(J2TConverterIn10.EnumSteps.ATTRIBSWRAP)
    End Sub

    Private Sub btnJSPDetailed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJSPDetailed.Click
        MakeDetailedForm(Me.mfrmJSPTaglib, ConverterIn10.mSteJSPTagLib)
    End Sub

    ''' <summary>
    ''' iFrm is ByRef, so the new form lands in the caller's field. A second click replaces that
    ''' reference with a fresh form and leaves the earlier window open.
    ''' </summary>
    Private Sub MakeDetailedForm(ByRef iFrm As FrmConversionStepDetail, _
                                 ByVal iConversion As IWADConversionStep)
        iFrm = New FrmConversionStepDetail
        ' Owning the form ties it to the hosting form's minimize and close. This needs the control
        ' to sit on a form, because ParentForm is used directly.
        Me.ParentForm.AddOwnedForm(iFrm)
        iFrm.TheStep = iConversion
        iFrm.Show()
    End Sub

    Private mfrmJSPTaglib As FrmConversionStepDetail
    Private mfrmJSPATTRIBSWRAP As FrmConversionStepDetail
    Private mfrmJSPDIRECTIVES As FrmConversionStepDetail
    Private mfrmJSPCOMMENTS As FrmConversionStepDetail
    Private mfrmJSPSCRIPTINGELEMENTS As FrmConversionStepDetail
    Private mfrmINSERTROOT As FrmConversionStepDetail
    Private lste As ConversionStep

    Private Sub btnDetailJSPATTRIB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetailJSPATTRIB.Click
        MakeDetailedForm(Me.mfrmJSPATTRIBSWRAP, ConverterIn10.mSteJSPATTRIBSWRAP)
    End Sub

    Private Sub FrmWadConversionVerbose_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Verbose tracing is switched on before any step runs, so the step log gets full detail;
        ' the grid is bound again here for a converter set before Load.
        ConverterIn10.TraceSW.Level = TraceLevel.Verbose
        dtgProtocoll.DataSource = ConverterIn10.odtvCONVERSIONSTEPS
    End Sub

    Private Sub btnExecJSPDIRECTIVES_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecJSPDIRECTIVES.Click
        ConverterIn10.ExecuteStep(J2TConverterIn10.EnumSteps.JSPDIRECTIVES)
    End Sub

    Private Sub btnDetailJSDIRECTIVES_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetailJSPDirectives.Click
        MakeDetailedForm(Me.mfrmJSPDIRECTIVES, ConverterIn10.mSteJSPDIRECTIVES)
    End Sub

    Private Sub btnExecJSPCOMMENTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecJSPCOMMENTS.Click
        ConverterIn10.ExecuteStep(J2TConverterIn10.EnumSteps.JSPCOMMENTS)
    End Sub

    Private Sub btnDetailJSCOMMENTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetailJSPCOMMENTS.Click
        MakeDetailedForm(Me.mfrmJSPCOMMENTS, ConverterIn10.mSteJSPCOMMENTS)
    End Sub

    Private Sub btnExecJSPSCRIPTINGELEMENTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecJSPSCRIPTINGELEMENTS.Click
        ConverterIn10.ExecuteStep(J2TConverterIn10.EnumSteps.JSPSCRIPTINGELEMENTS)
    End Sub

    Private Sub btnDetailJSPSCRIPTINGELEMENTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetailJSPSCRIPTINGELEMENTS.Click
        MakeDetailedForm(Me.mfrmJSPSCRIPTINGELEMENTS, ConverterIn10.mSteJSPSCRIPTINGELEMENTS)
    End Sub

    Private Sub btnExecINSERTROOT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecInsertRoot.Click
        ConverterIn10.ExecuteStep(J2TConverterIn10.EnumSteps.INSERTROOT)
    End Sub

    Private Sub btnDetailINSERTROOT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetailInsertROOT.Click
        MakeDetailedForm(Me.mfrmINSERTROOT, ConverterIn10.mSteINSERTROOT)
    End Sub

    Private Sub btnShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowAll.Click
        ' Clearing RowFilter removes any filter on the shared view, so the grid lists every logged
        ' row again.
        ConverterIn10.odtvCONVERSIONSTEPS.RowFilter = ""
    End Sub

    Private Sub btnEXECParse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEXECParse.Click
        ' PARSEJSPDOC is the XML parse step; its result is what the XML diff button shows through
        ' mStePARSEJSPDOC.
        ConverterIn10.ExecuteStep(J2TConverterIn10.EnumSteps.PARSEJSPDOC)
    End Sub

    Private Sub btnDiffJSPTaglib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiffJSPTaglib.Click
        ShowDiffViewer(ConverterIn10.mSteJSPTagLib)
    End Sub

    Private Sub btnDiffJSPDirectives_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiffJSPDirectives.Click
        ShowDiffViewer(ConverterIn10.mSteJSPDIRECTIVES)
    End Sub

    Private Sub btnDiffINSERTROOT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiffINSERTROOT.Click
        ShowDiffViewer(ConverterIn10.mSteINSERTROOT)
    End Sub

    Private Sub btnDIFFJSPCOMMENTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDIFFJSPCOMMENTS.Click
        ShowDiffViewer(ConverterIn10.mSteJSPCOMMENTS)
    End Sub

    Private Sub btnDiffATTRIBS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiffATTRIBS.Click
        ShowDiffViewer(ConverterIn10.mSteJSPATTRIBSWRAP)
    End Sub

    Private Sub btnDiffSCRIPTINGELEMENTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiffSCRIPTINGELEMENTS.Click
        ShowDiffViewer(ConverterIn10.mSteJSPSCRIPTINGELEMENTS)
    End Sub

    Private Sub btnDiffXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiffXML.Click
        ShowDiffViewer(ConverterIn10.mStePARSEJSPDOC)
    End Sub

    ''' <summary>
    ''' Delegates to the shared viewer on WADctlConversionLineVerbose and passes the converter along
    ''' with the step, so both verbose controls share one diff display.
    ''' </summary>
    Private Sub ShowDiffViewer(ByVal imSTE As IWADConversionStep)
        WADctlConversionLineVerbose.ShowDiffViewer(Me.oConverterIn10, imSTE)
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Resetting is left entirely to the converter; this control keeps no step state of its own
        ' to clear.
        Me.oConverterIn10.Reset()
    End Sub
End Class
