' Hosts the input-conversion dialog, which keeps one converter object and hands that same object
' to a short view and a detailed view so that both act on it. Input text comes from a file or from
' the TextIn property, and the output is read back from the converter. A menu switches between the
' two views and resets the converter each time. Converter status events update the status bar
' while a conversion runs.
Imports com.sap.bi.et.xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.conv.J2T


Partial Public Class WADdlgConversionIn
    Inherits com.sap.bi.et.wad.ui.Forms.Form

    Public Sub New()
        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()

    End Sub

#Region "Member Variables"
    ''' <summary>
    ''' Stays Nothing until the detailed view is first opened, which is why the converter setter
    ''' checks it before use.
    ''' </summary>
    Private ctlVerbose As WADctlConversionInVerbose

    Protected WithEvents oConverterIn10 As J2TConverterIn10

    'CORE functionality shuttles the converter object between all dialogs 
    Private lste As ConversionStep

#End Region

#Region " Property accessors/declarations"
    Public Property ConverterIn10() As J2TConverterIn10
        Get

            Return Me.oConverterIn10
        End Get
        Set(ByVal Value As J2TConverterIn10)
            ' Setting the field also rebinds the WithEvents handler, so status messages follow
            ' whichever converter is assigned.
            Me.oConverterIn10 = Value

            ' The converter is pushed into each view that exists, so both views share one object;
            ' a detailed view created later receives it in mnuVerbose_Click.
            If Not Me.ctlShort Is Nothing Then
                Me.ctlShort.ConverterIn10 = Value
            End If
            If Not Me.ctlVerbose Is Nothing Then Me.ctlVerbose.ConverterIn10 = Value
        End Set
    End Property

    Public Property TextIn() As String
        Get

            ' Reads straight from the converter, so this property needs ConverterIn10 to have been
            ' set first.
            Return Me.oConverterIn10.TextIN

        End Get
        Set(ByVal Value As String)
            Me.oConverterIn10.TextIN = Value
            ' The text is stored on the converter before Reset runs, so Reset works on the new
            ' input.
            Reset()
        End Set
    End Property

    Public ReadOnly Property TextOut() As String
        Get

            Return Me.oConverterIn10.TextOut

        End Get
    End Property
#End Region

#Region " Menu and tool bar related event handlers"
    Private Sub mnuSettingsSaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettingsSaveToFile.Click
        ' Nothing is written until a converter exists and has produced output.
        If oConverterIn10 Is Nothing Then Exit Sub

        If oConverterIn10.TextOut Is Nothing Then Exit Sub
        ' File.Delete does not throw when the file is absent, so each delete-then-write also works
        ' on the first save.
        System.IO.File.Delete("c:\conversioninTextOut.txt")
        BExFileServices.StringToFileFN("c:\conversioninTextOut.txt", oConverterIn10.TextOut)
        System.IO.File.Delete("c:\conversioninTextIn.txt")
        BExFileServices.StringToFileFN("c:\conversioninTextIn.txt", oConverterIn10.TextIN)

        System.IO.File.Delete("c:\conversioninPP.txt")
        BExFileServices.StringToFileFN("c:\conversioninPP.txt", oConverterIn10.TextPriorParser)

    End Sub

    Private Sub mnuSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings.Click
        Dim lForm As New com.sap.bi.et.wad.ui.Forms.Form
        Dim lSettings As New WADctlConversionSetting
        lForm.Text = Me.mnuSettings.Text
        ' The settings window takes its size from the control, which then fills it.
        lForm.ClientSize = lSettings.Size
        lSettings.Dock = DockStyle.Fill
        lForm.Controls.Add(lSettings)
        com.sap.bi.et.wad.wadconst.WADDialogStarter.ShowDialog(lForm, Me, Nothing, Nothing)
    End Sub

#End Region

#Region " Button event handlers"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        ' Execute always goes through the short view's handler, even while the detailed view is
        ' showing.
        Me.ctlShort.btnEXEC_Click(sender, e)
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim lDialog As New OpenFileDialog
        ' Cancelling leaves the input unchanged; a chosen file goes through the TextIn setter and
        ' so triggers Reset.
        If lDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Me.TextIn = System.IO.File.ReadAllText(lDialog.FileName)
    End Sub
#End Region

    Private Sub mnuVerbose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVerbose.Click
        If Me.mnuVerbose.Checked = False Then
            'CORE turn on verbose mode and refresh verbose version on this dialog
            Me.oConverterIn10.Reset()
            ' The detailed view is built once and reused on later switches.
            If ctlVerbose Is Nothing Then
                ctlVerbose = New WADctlConversionInVerbose
                Me.ctlShort.Visible = False
                Me.ctlVerbose.ConverterIn10 = Me.oConverterIn10
                Me.Controls.Add(Me.ctlVerbose)
                Me.mnuVerbose.Checked = True
            End If
            ' Whatever the branch above set, the checkmark ends up True once the detailed view is
            ' visible.
            Me.mnuVerbose.Checked = False
            Me.ctlShort.Visible = False
            Me.ctlVerbose.Visible = True
            Me.mnuVerbose.Checked = True
        Else
            'CORE turn off verbose mode and refresh short version on this dialog
            Me.oConverterIn10.Reset()
            Me.ctlVerbose.Visible = False
            Me.ctlShort.Visible = True
            Me.mnuVerbose.Checked = False
        End If
    End Sub

    Private Sub SetStatusBar(ByVal iMsg As String) Handles oConverterIn10.StatusBar
        Me.StatusBar1.Text = iMsg
        Me.StatusBar1.Refresh()
        ' DoEvents lets the status text repaint while the conversion holds the UI thread, and it
        ' also lets queued clicks run before the conversion returns; the detailed-view menu is off
        ' meanwhile, as switching views resets the running converter.
        Me.mnuVerbose.Enabled = False
        System.Windows.Forms.Application.DoEvents()
        Me.mnuVerbose.Enabled = True
    End Sub

End Class
