Imports System.Windows.Forms
Imports com.sap.bi.et.common.BExCommon
Imports com.sap.bi.et.common.BExSB
Imports com.sap.bi.et.wad.wadconst

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlConversionShort
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Friend WithEvents pgbProgress As System.Windows.Forms.ProgressBar
    Public WithEvents lblStep As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents pnlTop As com.sap.bi.et.wad.ui.Forms.Panel
    Friend WithEvents Panel2 As com.sap.bi.et.wad.ui.Forms.Panel
    Friend WithEvents lblStepDescription As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents lblStep2 As com.sap.bi.et.wad.ui.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pgbProgress = New System.Windows.Forms.ProgressBar
        Me.lblStep = New com.sap.bi.et.wad.ui.Forms.Label
        Me.pnlTop = New com.sap.bi.et.wad.ui.Forms.Panel
        Me.Panel2 = New com.sap.bi.et.wad.ui.Forms.Panel
        Me.lblStepDescription = New com.sap.bi.et.wad.ui.Forms.Label
        Me.lblStep2 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pgbProgress
        '
        Me.pgbProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgbProgress.Location = New System.Drawing.Point(10, 50)
        Me.pgbProgress.Name = "pgbProgress"
        Me.pgbProgress.Size = New System.Drawing.Size(650, 16)
        Me.pgbProgress.TabIndex = 72
        '
        'lblStep
        '
        Me.lblStep.Location = New System.Drawing.Point(10, 80)
        Me.lblStep.Name = "lblStep"
        Me.lblStep.Size = New System.Drawing.Size(650, 20)
        Me.lblStep.TabIndex = 15
        Me.lblStep.Text = "Processing Template XXXXXXXXXXXXX"
        Me.lblStep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(670, 10)
        Me.pnlTop.TabIndex = 73
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Panel2.Controls.Add(Me.lblStep2)
        Me.Panel2.Location = New System.Drawing.Point(-1, 9)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(31, 31)
        Me.Panel2.TabIndex = 73
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepDescription.Location = New System.Drawing.Point(40, 15)
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(620, 20)
        Me.lblStepDescription.TabIndex = 74
        Me.lblStepDescription.Text = "Conversion Progress"
        Me.lblStepDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStep2
        '
        Me.lblStep2.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.lblStep2.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep2.Location = New System.Drawing.Point(0, 0)
        Me.lblStep2.Name = "lblStep2"
        Me.lblStep2.Size = New System.Drawing.Size(31, 31)
        Me.lblStep2.TabIndex = 87
        Me.lblStep2.Text = "3"
        Me.lblStep2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CtlConversionShort
        '
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.lblStepDescription)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pgbProgress)
        Me.Controls.Add(Me.lblStep)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "CtlConversionShort"
        Me.Size = New System.Drawing.Size(670, 110)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
