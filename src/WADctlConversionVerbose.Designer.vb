Imports com.sap.bi.et.wad.ui.Forms
Imports System.Windows.Forms

Partial Class WADctlConversionVerbose
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmbJSPPREFIXES As com.sap.bi.et.wad.ui.Forms.ComboBox
    Friend WithEvents btnReset As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Panel1 As com.sap.bi.et.wad.ui.Forms.Panel
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnReset = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.cmbJSPPREFIXES = New com.sap.bi.et.wad.ui.Forms.ComboBox()
        Me.Panel1 = New com.sap.bi.et.wad.ui.Forms.Panel()
        Me.SuspendLayout()
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(8, 0)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(64, 24)
        Me.btnReset.TabIndex = 68
        Me.btnReset.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.btnReset, "Reset")
        '
        'cmbJSPPREFIXES
        '
        Me.cmbJSPPREFIXES.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJSPPREFIXES.Location = New System.Drawing.Point(472, 8)
        Me.cmbJSPPREFIXES.Name = "cmbJSPPREFIXES"
        Me.cmbJSPPREFIXES.Size = New System.Drawing.Size(96, 21)
        Me.cmbJSPPREFIXES.TabIndex = 22
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.Location = New System.Drawing.Point(8, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(560, 168)
        Me.Panel1.TabIndex = 69
        '
        'ctlConversionView
        '
        Me.Controls.Add(Me.cmbJSPPREFIXES)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ctlConversionView"
        Me.Size = New System.Drawing.Size(656, 216)
        Me.ResumeLayout(False)

    End Sub

End Class
