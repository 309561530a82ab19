Partial Class WADctlConversionParseErrors
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Friend WithEvents BExBrowserInplace1 As com.sap.bi.et.common.BExHTMLBrowser.BExHTMLBrowser4
    Public ToolTip1 As System.Windows.Forms.ToolTip

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WADctlConversionParseErrors))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BExBrowserInplace1 = New com.sap.bi.et.common.BExHTMLBrowser.BExHTMLBrowser4
        Me.SuspendLayout()
        '
        'BExBrowserInplace1
        '
        Me.BExBrowserInplace1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BExBrowserInplace1.Enabled = True
        Me.BExBrowserInplace1.Name = "BExBrowserInplace1"
        Me.BExBrowserInplace1.Size = New System.Drawing.Size(654, 200)
        Me.BExBrowserInplace1.TabIndex = 0
        '
        'WADctlConversionParseErrors
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.BExBrowserInplace1})
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.StandardFontFamily, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 20)
        Me.Name = "CtlParseErrors"
        Me.Size = New System.Drawing.Size(654, 200)
        Me.ResumeLayout(False)

    End Sub

End Class
