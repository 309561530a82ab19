' Gives the user a modal dialog for hand-correcting text that failed XML/XHTML conversion. The
' embedded editing control does the checking, converting and resetting, and the form's buttons
' forward to that control's handlers. ManualAssistance creates the form, loads the text and an
' empty BExXMLDoc into the control, and shows the dialog. It returns the control's template only
' when the dialog ends with OK. Continue stays disabled until the control raises IsOK with True,
' and clicking it must still pass RTFToXMLDocTemplate. Both Continue and Abort stop the control's
' timer before closing.
Option Explicit On 

Imports System.Xml

Imports com.sap.bi.et.wad.ui

Public Class frmConversionParse

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Shows the form with iText to fix. Returns the template that Continue loaded, or Nothing
    ''' on Abort; ioForm receives the form.
    ''' </summary>
    Friend Shared Function ManualAssistance(ByVal iText As String, ByRef ioForm As frmConversionParse) As com.sap.bi.et.common.BExXMLServices.BExXMLDoc
        ' ioForm is assigned before the dialog is shown, so the caller keeps the form even when
        ' Nothing is returned.
        ioForm = New frmConversionParse
        ioForm.ctlEditConversion.TextIn = iText
        ' A fresh template is set before the text is loaded, and the result is read from
        ' oMyTemplate only after the dialog closes.
        ioForm.ctlEditConversion.oMyTemplate = New com.sap.bi.et.common.BExXMLServices.BExXMLDoc
        ioForm.ctlEditConversion.SetRTF(iText)
        If com.sap.bi.et.wad.wadconst.WADDialogStarter.ShowDialog(ioForm) <> DialogResult.OK Then
            Return Nothing
        End If
        Return ioForm.ctlEditConversion.oMyTemplate
    End Function

#Region "frmManualAssistance_Load"

    Private Sub frmConversionParse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Update the text with the error codes refering to the erroneous tag
        ctlEditConversion.ctlConvParseErrors = ctlConvParseErrors


        ' Each caption is looked up by key through WADText, with the English wording passed
        ' alongside.
        Me.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("350", "Manual Assistance for XML/XHTML Conversion")
        btnXMLCheck.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("877", "XML-Test")
        btnXMLConvert.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("876", "XML-Convert")
        btnOK.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("X42", "Continue Conversion")
        btnCancel.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("X43", "Abort")
        btnReset.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("858", "Reset")

        Me.ResumeLayout(False)

        ' Continue starts disabled, and only the IsOK handler sets it back to enabled.
        btnOK.Enabled = False
    End Sub

#End Region


#Region "OK button"

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The conversion is rerun at click time. If it fails, the button is disabled instead of
        ' closing the dialog, so the user must edit until IsOK enables it again.
        If ctlEditConversion.RTFToXMLDocTemplate = True Then
            com.sap.bi.et.common.appl.Log.Debug.Assert(Not ctlEditConversion.oMyTemplate Is Nothing, "No information provided", "")

            ' The timer is stopped before closing so it does not keep running for the closed
            ' dialog.
            ctlEditConversion.mTimerRC.Stop()
            ' Setting DialogResult closes the modal dialog, and ManualAssistance then returns
            ' oMyTemplate.
            Me.DialogResult = DialogResult.OK
        Else
            btnOK.Enabled = False
        End If

    End Sub

#End Region


#Region "IsOK event"

    Private Sub ctlEditConversion_IsOK(ByVal iState As Boolean) Handles ctlEditConversion.IsOK
        If iState Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If
    End Sub

#End Region

#Region "Cancel button"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ctlEditConversion.mTimerRC.Stop()

        Me.DialogResult = DialogResult.Cancel
        ' ManualAssistance sees Cancel and returns Nothing.
        Me.Hide()
    End Sub

#End Region

#Region "Reset button"

    Public Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Reset, Convert and Check call the control's own button handlers with Nothing for sender
        ' and args, so those handlers must not depend on either.
        ctlEditConversion.btnRevertEdits_Click(Nothing, Nothing)
    End Sub

#End Region

#Region "ConvertXML button"

    Public Sub btnXMLConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXMLConvert.Click
        ctlEditConversion.btnExec_Click(Nothing, Nothing)
    End Sub

#End Region


#Region "Check button"

    Public Sub btnXMLCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXMLCheck.Click
        ctlEditConversion.btnXMLTest_Click(Nothing, Nothing)
    End Sub

#End Region

End Class
