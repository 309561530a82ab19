Partial Public Class WADdlgConversionIn

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	'Unterstützt die Designer-Funktion; sollte nicht verändert werden.
	'Der Inhalt der Methode kann in der Ansicht Codeeditor erstellt werden.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WADdlgConversionIn))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusBar1 = New com.sap.bi.et.wad.ui.Forms.StatusBar
        Me.ctlShort = New com.sap.bi.et.wad.conv.CtlWadConversionShort
        Me.MainMenu1 = New com.sap.bi.et.wad.ui.Forms.MainMenu
        Me.MenuItem1 = New com.sap.bi.et.wad.ui.Forms.MenuItem
        Me.mnuVerbose = New com.sap.bi.et.wad.ui.Forms.MenuItem
        Me.mnuSettings = New com.sap.bi.et.wad.ui.Forms.MenuItem
        Me.mnuSettingsSaveToFile = New com.sap.bi.et.wad.ui.Forms.MenuItem
        Me.MenuItem5 = New com.sap.bi.et.wad.ui.Forms.MenuItem
        Me.MenuItem6 = New com.sap.bi.et.wad.ui.Forms.MenuItem
        Me.MenuItem7 = New com.sap.bi.et.wad.ui.Forms.MenuItem
        Me.btnCancel = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnOpen = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnExecute = New com.sap.bi.et.wad.ui.Forms.Button
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 313)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(800, 16)
        Me.StatusBar1.TabIndex = 53
        Me.StatusBar1.Text = "stbConvertion"
        '
        'ctlShort
        '
        Me.ctlShort.ConverterIn10 = Nothing
        Me.ctlShort.Location = New System.Drawing.Point(0, 0)
        Me.ctlShort.Name = "ctlShort"
        Me.ctlShort.Size = New System.Drawing.Size(800, 112)
        Me.ctlShort.TabIndex = 68
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem5})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuVerbose, Me.mnuSettings, Me.mnuSettingsSaveToFile})
        Me.MenuItem1.Text = "Settings"
        '
        'mnuVerbose
        '
        Me.mnuVerbose.Index = 0
        Me.mnuVerbose.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.mnuVerbose.Text = "&DetailedView"
        '
        'mnuSettings
        '
        Me.mnuSettings.Index = 1
        Me.mnuSettings.Text = "Settings"
        '
        'mnuSettingsSaveToFile
        '
        Me.mnuSettingsSaveToFile.Index = 2
        Me.mnuSettingsSaveToFile.Text = "SaveResultToFile"
        '
        'MenuItem5
        '
        Me.MenuItem5.Enabled = False
        Me.MenuItem5.Index = 1
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem7})
        Me.MenuItem5.Text = "Help"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Text = "Help"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Text = "About"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(632, 272)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 69
        Me.btnCancel.Text = "Cancel"
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(104, 120)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(120, 24)
        Me.btnOpen.TabIndex = 70
        Me.btnOpen.Text = "Open 3.x Template"
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(104, 152)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Size = New System.Drawing.Size(120, 24)
        Me.btnExecute.TabIndex = 71
        Me.btnExecute.Text = "Execute Conversion"
        '
        'WADdlgConversionIn
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(800, 329)
        Me.Controls.Add(Me.btnExecute)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.ctlShort)
        Me.Controls.Add(Me.StatusBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "FrmWadConversionIn"
        Me.Text = "BW 3.x to Netweaver 7.0 Template Conversion Wizard"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents StatusBar1 As com.sap.bi.et.wad.ui.Forms.StatusBar
    Friend WithEvents MainMenu1 As com.sap.bi.et.wad.ui.Forms.MainMenu
    Friend WithEvents MenuItem1 As com.sap.bi.et.wad.ui.Forms.MenuItem
    Friend WithEvents MenuItem5 As com.sap.bi.et.wad.ui.Forms.MenuItem
    Friend WithEvents MenuItem6 As com.sap.bi.et.wad.ui.Forms.MenuItem
    Friend WithEvents MenuItem7 As com.sap.bi.et.wad.ui.Forms.MenuItem
    Friend WithEvents mnuSettingsSaveToFile As com.sap.bi.et.wad.ui.Forms.MenuItem
    Friend WithEvents mnuVerbose As com.sap.bi.et.wad.ui.Forms.MenuItem
    Friend WithEvents mnuSettings As com.sap.bi.et.wad.ui.Forms.MenuItem
    Friend WithEvents ctlShort As com.sap.bi.et.wad.conv.CtlWadConversionShort
    Friend WithEvents btnCancel As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnOpen As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnExecute As com.sap.bi.et.wad.ui.Forms.Button

End Class
