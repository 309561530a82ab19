Partial Public Class FrmConversionStepDetail
    Inherits com.sap.bi.et.wad.ui.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form-Designer"
    Friend WithEvents Splitter1 As com.sap.bi.et.wad.ui.Forms.Splitter
    Friend WithEvents tpgTXTIN As com.sap.bi.et.wad.ui.Forms.TabPage
    Friend WithEvents tpgTXTCURR As com.sap.bi.et.wad.ui.Forms.TabPage
    Friend WithEvents tpgTXTOUT As com.sap.bi.et.wad.ui.Forms.TabPage
    Friend WithEvents Conversionlog1 As CONVERSIONLOG
    Protected WithEvents odtvStep As System.Data.DataView
    Friend WithEvents dtgSteps As com.sap.bi.et.wad.ui.Forms.DataGrid
    Friend WithEvents tabTexts As com.sap.bi.et.wad.ui.Forms.TabControl
    Friend WithEvents rtfINPUT As com.sap.bi.et.wad.ui.Forms.RichTextBox
    Friend WithEvents rtfCURRENT As com.sap.bi.et.wad.ui.Forms.RichTextBox
    Friend WithEvents rtfOUTPUT As com.sap.bi.et.wad.ui.Forms.RichTextBox
    Friend WithEvents tpgTXTPRE As com.sap.bi.et.wad.ui.Forms.TabPage
    Friend WithEvents rtfPRIOR As com.sap.bi.et.wad.ui.Forms.RichTextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private components As System.ComponentModel.IContainer
#End Region


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dtgSteps = New com.sap.bi.et.wad.ui.Forms.DataGrid()
        Me.odtvStep = New System.Data.DataView()
        Me.Conversionlog1 = New CONVERSIONLOG()
        Me.tabTexts = New com.sap.bi.et.wad.ui.Forms.TabControl()
        Me.tpgTXTIN = New com.sap.bi.et.wad.ui.Forms.TabPage()
        Me.rtfINPUT = New com.sap.bi.et.wad.ui.Forms.RichTextBox()
        Me.tpgTXTPRE = New com.sap.bi.et.wad.ui.Forms.TabPage()
        Me.rtfPRIOR = New com.sap.bi.et.wad.ui.Forms.RichTextBox()
        Me.tpgTXTCURR = New com.sap.bi.et.wad.ui.Forms.TabPage()
        Me.rtfCURRENT = New com.sap.bi.et.wad.ui.Forms.RichTextBox()
        Me.tpgTXTOUT = New com.sap.bi.et.wad.ui.Forms.TabPage()
        Me.rtfOUTPUT = New com.sap.bi.et.wad.ui.Forms.RichTextBox()
        Me.Splitter1 = New com.sap.bi.et.wad.ui.Forms.Splitter()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.dtgSteps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.odtvStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Conversionlog1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTexts.SuspendLayout()
        Me.tpgTXTIN.SuspendLayout()
        Me.tpgTXTPRE.SuspendLayout()
        Me.tpgTXTCURR.SuspendLayout()
        Me.tpgTXTOUT.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtgSteps
        '
        Me.dtgSteps.CaptionVisible = False
        Me.dtgSteps.DataMember = ""
        Me.dtgSteps.DataSource = Me.odtvStep
        Me.dtgSteps.Dock = System.Windows.Forms.DockStyle.Top
        Me.dtgSteps.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dtgSteps.Location = New System.Drawing.Point(0, 0)
        Me.dtgSteps.Name = "dtgSteps"
        Me.dtgSteps.ReadOnly = True
        Me.dtgSteps.Size = New System.Drawing.Size(624, 208)
        Me.dtgSteps.TabIndex = 0
        '
        'odtvStep
        '
        Me.odtvStep.Table = Me.Conversionlog1.CONVERSIONSTEP
        '
        'Conversionlog1
        '
        Me.Conversionlog1.DataSetName = "CONVERSIONLOG"
        Me.Conversionlog1.Locale = New System.Globalization.CultureInfo("en-US")
        '
        'tabTexts
        '
        Me.tabTexts.Controls.Add(Me.tpgTXTIN)
        Me.tabTexts.Controls.Add(Me.tpgTXTPRE)
        Me.tabTexts.Controls.Add(Me.tpgTXTCURR)
        Me.tabTexts.Controls.Add(Me.tpgTXTOUT)
        Me.tabTexts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabTexts.Location = New System.Drawing.Point(0, 208)
        Me.tabTexts.Name = "tabTexts"
        Me.tabTexts.SelectedIndex = 0
        Me.tabTexts.Size = New System.Drawing.Size(624, 341)
        Me.tabTexts.TabIndex = 1
        '
        'tpgTXTIN
        '
        Me.tpgTXTIN.Controls.Add(Me.rtfINPUT)
        Me.tpgTXTIN.Location = New System.Drawing.Point(4, 22)
        Me.tpgTXTIN.Name = "tpgTXTIN"
        Me.tpgTXTIN.Size = New System.Drawing.Size(616, 315)
        Me.tpgTXTIN.TabIndex = 0
        Me.tpgTXTIN.Text = "Step Input"
        '
        'rtfINPUT
        '
        Me.rtfINPUT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfINPUT.DetectUrls = False
        Me.rtfINPUT.Location = New System.Drawing.Point(0, 0)
        Me.rtfINPUT.Name = "rtfINPUT"
        Me.rtfINPUT.Size = New System.Drawing.Size(616, 312)
        Me.rtfINPUT.TabIndex = 0
        Me.rtfINPUT.Text = "rtfInput"
        Me.ToolTip1.SetToolTip(Me.rtfINPUT, "Note: Cursor position and Highlighting may not be valid here (is only valid on Pr" & _
                "ior Step! )")
        Me.rtfINPUT.WordWrap = False
        '
        'tpgTXTPRE
        '
        Me.tpgTXTPRE.Controls.Add(Me.rtfPRIOR)
        Me.tpgTXTPRE.Location = New System.Drawing.Point(4, 22)
        Me.tpgTXTPRE.Name = "tpgTXTPRE"
        Me.tpgTXTPRE.Size = New System.Drawing.Size(616, 315)
        Me.tpgTXTPRE.TabIndex = 3
        Me.tpgTXTPRE.Text = "Text Prior Step"
        '
        'rtfPRIOR
        '
        Me.rtfPRIOR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfPRIOR.Location = New System.Drawing.Point(0, 1)
        Me.rtfPRIOR.Name = "rtfPRIOR"
        Me.rtfPRIOR.Size = New System.Drawing.Size(616, 312)
        Me.rtfPRIOR.TabIndex = 1
        Me.rtfPRIOR.Text = "rtfInput"
        '
        'tpgTXTCURR
        '
        Me.tpgTXTCURR.Controls.Add(Me.rtfCURRENT)
        Me.tpgTXTCURR.Location = New System.Drawing.Point(4, 22)
        Me.tpgTXTCURR.Name = "tpgTXTCURR"
        Me.tpgTXTCURR.Size = New System.Drawing.Size(616, 315)
        Me.tpgTXTCURR.TabIndex = 1
        Me.tpgTXTCURR.Text = "Current Text (After this step) "
        '
        'rtfCURRENT
        '
        Me.rtfCURRENT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfCURRENT.Location = New System.Drawing.Point(0, 1)
        Me.rtfCURRENT.Name = "rtfCURRENT"
        Me.rtfCURRENT.Size = New System.Drawing.Size(616, 312)
        Me.rtfCURRENT.TabIndex = 1
        Me.rtfCURRENT.Text = "rtfInput"
        Me.ToolTip1.SetToolTip(Me.rtfCURRENT, "Note: Cursor position and Highlighting may not be valid here (is only valid on Pr" & _
                "ior Step! )")
        '
        'tpgTXTOUT
        '
        Me.tpgTXTOUT.Controls.Add(Me.rtfOUTPUT)
        Me.tpgTXTOUT.Location = New System.Drawing.Point(4, 22)
        Me.tpgTXTOUT.Name = "tpgTXTOUT"
        Me.tpgTXTOUT.Size = New System.Drawing.Size(616, 315)
        Me.tpgTXTOUT.TabIndex = 2
        Me.tpgTXTOUT.Text = "Overall Step Output"
        '
        'rtfOUTPUT
        '
        Me.rtfOUTPUT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfOUTPUT.Location = New System.Drawing.Point(0, 1)
        Me.rtfOUTPUT.Name = "rtfOUTPUT"
        Me.rtfOUTPUT.Size = New System.Drawing.Size(616, 312)
        Me.rtfOUTPUT.TabIndex = 1
        Me.rtfOUTPUT.Text = "rtfInput"
        Me.ToolTip1.SetToolTip(Me.rtfOUTPUT, "Note: Cursor position and Highlighting may not be valid here (is only valid on Pr" & _
                "ior Step! )")
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 208)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(624, 3)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = True
        '
        'FrmConversionStepDetailed
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(624, 549)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.tabTexts)
        Me.Controls.Add(Me.dtgSteps)
        Me.Name = "FrmConversionStepDetailed"
        Me.Text = "Conversion Step"
        CType(Me.dtgSteps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.odtvStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Conversionlog1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTexts.ResumeLayout(False)
        Me.tpgTXTIN.ResumeLayout(False)
        Me.tpgTXTPRE.ResumeLayout(False)
        Me.tpgTXTCURR.ResumeLayout(False)
        Me.tpgTXTOUT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
