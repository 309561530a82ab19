Partial Class WADctlConversionEditViewRTF
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    'UPGRADE_NOTE: Dispose wurde aktualisiert.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        'UPGRADE_NOTE: Objekt mTimerRC kann erst aufgehoben werden, wenn es festgelegt wurde.
        Me.mTimerRC.Stop() 'EP 151280
        Me.mTimerRC.Dispose() 'EP 151280
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Das Windows Form-Designer benötigt
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ocxRTFHTML As com.sap.bi.et.wad.ui.Forms.RichTextBox
    Friend WithEvents btnRevertEdits As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnCheckDiff As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents chkDiffFirst As com.sap.bi.et.wad.ui.Forms.CheckBox
    Friend WithEvents btnExec As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents mTimer As System.Timers.Timer
    Friend WithEvents btnXMLTest As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents lblInstruction As com.sap.bi.et.wad.ui.Forms.AccessibleLabel
    Friend WithEvents lblError As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents txtRowColumn As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents mTimerRC As com.sap.bi.et.wad.ui.Forms.Timer
    Friend WithEvents lblToDoName As System.Windows.Forms.Label
    Friend WithEvents pnlButtonsNotUsed As com.sap.bi.et.wad.ui.Forms.Panel
    Friend WithEvents pnlTopInstructions As com.sap.bi.et.wad.ui.Forms.Panel
    Friend WithEvents pnlBottomMessages As com.sap.bi.et.wad.ui.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ocxRTFHTML = New com.sap.bi.et.wad.ui.Forms.RichTextBox()
        Me.pnlButtonsNotUsed = New com.sap.bi.et.wad.ui.Forms.Panel()
        Me.btnXMLTest = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.btnExec = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.chkDiffFirst = New com.sap.bi.et.wad.ui.Forms.CheckBox()
        Me.btnCheckDiff = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.btnRevertEdits = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.lblInstruction = New com.sap.bi.et.wad.ui.Forms.AccessibleLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mTimer = New System.Timers.Timer()
        Me.lblError = New com.sap.bi.et.wad.ui.Forms.Label()
        Me.txtRowColumn = New com.sap.bi.et.wad.ui.Forms.TextBox()
        Me.mTimerRC = New com.sap.bi.et.wad.ui.Forms.Timer(Me.components)
        Me.lblToDoName = New System.Windows.Forms.Label()
        Me.pnlTopInstructions = New com.sap.bi.et.wad.ui.Forms.Panel()
        Me.pnlBottomMessages = New com.sap.bi.et.wad.ui.Forms.Panel()
        Me.pnlButtonsNotUsed.SuspendLayout()
        CType(Me.mTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTopInstructions.SuspendLayout()
        Me.pnlBottomMessages.SuspendLayout()
        Me.SuspendLayout()
        '
        'ocxRTFHTML
        '
        Me.ocxRTFHTML.AllowDrop = True
        Me.ocxRTFHTML.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ocxRTFHTML.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ocxRTFHTML.Location = New System.Drawing.Point(0, 80)
        Me.ocxRTFHTML.Name = "ocxRTFHTML"
        Me.ocxRTFHTML.Size = New System.Drawing.Size(670, 350)
        Me.ocxRTFHTML.TabIndex = 0
        Me.ocxRTFHTML.Text = "RichTextBox1" & Global.Microsoft.VisualBasic.ChrW(10) & "and" & Global.Microsoft.VisualBasic.ChrW(10) & "so " & Global.Microsoft.VisualBasic.ChrW(10) & "on"
        '
        'pnlButtonsNotUsed
        '
        Me.pnlButtonsNotUsed.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.pnlButtonsNotUsed.Controls.Add(Me.btnXMLTest)
        Me.pnlButtonsNotUsed.Controls.Add(Me.btnExec)
        Me.pnlButtonsNotUsed.Controls.Add(Me.chkDiffFirst)
        Me.pnlButtonsNotUsed.Controls.Add(Me.btnCheckDiff)
        Me.pnlButtonsNotUsed.Controls.Add(Me.btnRevertEdits)
        Me.pnlButtonsNotUsed.Location = New System.Drawing.Point(10, 390)
        Me.pnlButtonsNotUsed.Name = "pnlButtonsNotUsed"
        Me.pnlButtonsNotUsed.Size = New System.Drawing.Size(670, 70)
        Me.pnlButtonsNotUsed.TabIndex = 2
        Me.pnlButtonsNotUsed.Visible = False
        '
        'btnXMLTest
        '
        Me.btnXMLTest.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnXMLTest.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.btnXMLTest.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnXMLTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnXMLTest.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnXMLTest.Location = New System.Drawing.Point(283, 37)
        Me.btnXMLTest.Name = "btnXMLTest"
        Me.btnXMLTest.Size = New System.Drawing.Size(114, 23)
        Me.btnXMLTest.TabIndex = 27
        Me.btnXMLTest.Text = "XML-Test "
        Me.ToolTip1.SetToolTip(Me.btnXMLTest, "Execute this step")
        Me.btnXMLTest.UseVisualStyle = False
        '
        'btnExec
        '
        Me.btnExec.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnExec.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.btnExec.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnExec.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExec.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExec.Location = New System.Drawing.Point(2, 38)
        Me.btnExec.Name = "btnExec"
        Me.btnExec.Size = New System.Drawing.Size(114, 23)
        Me.btnExec.TabIndex = 26
        Me.btnExec.Text = "XML-Convert"
        Me.ToolTip1.SetToolTip(Me.btnExec, "Execute this step")
        Me.btnExec.UseVisualStyle = False
        '
        'chkDiffFirst
        '
        Me.chkDiffFirst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDiffFirst.Location = New System.Drawing.Point(578, 36)
        Me.chkDiffFirst.Name = "chkDiffFirst"
        Me.chkDiffFirst.Size = New System.Drawing.Size(72, 24)
        Me.chkDiffFirst.TabIndex = 5
        Me.chkDiffFirst.Text = "ShowDiff"
        Me.chkDiffFirst.Visible = False
        '
        'btnCheckDiff
        '
        Me.btnCheckDiff.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnCheckDiff.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.btnCheckDiff.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnCheckDiff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCheckDiff.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCheckDiff.Location = New System.Drawing.Point(122, 37)
        Me.btnCheckDiff.Name = "btnCheckDiff"
        Me.btnCheckDiff.Size = New System.Drawing.Size(114, 23)
        Me.btnCheckDiff.TabIndex = 4
        Me.btnCheckDiff.Text = "Check & Diff"
        Me.btnCheckDiff.UseVisualStyle = False
        '
        'btnRevertEdits
        '
        Me.btnRevertEdits.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnRevertEdits.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.btnRevertEdits.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnRevertEdits.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRevertEdits.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRevertEdits.Location = New System.Drawing.Point(444, 37)
        Me.btnRevertEdits.Name = "btnRevertEdits"
        Me.btnRevertEdits.Size = New System.Drawing.Size(114, 23)
        Me.btnRevertEdits.TabIndex = 2
        Me.btnRevertEdits.Text = "Reset "
        Me.btnRevertEdits.UseVisualStyle = False
        '
        'lblInstruction
        '
        Me.lblInstruction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInstruction.Location = New System.Drawing.Point(40, 30)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(620, 40)
        Me.lblInstruction.TabIndex = 28
        Me.lblInstruction.Text = "Either correct the Content until XML-Conversion (by pressing [XML-Convert]) succe" &
    "eds or manually convert text to XML, verify with [XML-Test] Either correct the C" &
    "ontent until XML-Conversion (by pressing [XML-Convert]) succeeds or manually con" &
    "vert text to XML, verify with [XML-Test]"
        Me.lblInstruction.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mTimer
        '
        Me.mTimer.Enabled = True
        Me.mTimer.SynchronizingObject = Me
        '
        'lblError
        '
        Me.lblError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblError.BackColor = System.Drawing.SystemColors.Window
        Me.lblError.Location = New System.Drawing.Point(5, 5)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(565, 20)
        Me.lblError.TabIndex = 4
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtRowColumn
        '
        Me.txtRowColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRowColumn.BackColor = System.Drawing.SystemColors.Info
        Me.txtRowColumn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRowColumn.Enabled = False
        Me.txtRowColumn.Location = New System.Drawing.Point(575, 5)
        Me.txtRowColumn.Name = "txtRowColumn"
        Me.txtRowColumn.Size = New System.Drawing.Size(90, 20)
        Me.txtRowColumn.TabIndex = 5
        Me.txtRowColumn.Text = ""
        '
        'lblToDoName
        '
        Me.lblToDoName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblToDoName.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.StandardFontFamily, 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToDoName.Location = New System.Drawing.Point(20, 10)
        Me.lblToDoName.Name = "lblToDoName"
        Me.lblToDoName.Size = New System.Drawing.Size(640, 20)
        Me.lblToDoName.TabIndex = 29
        Me.lblToDoName.Text = "lblToDoName"
        '
        'pnlTopInstructions
        '
        Me.pnlTopInstructions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTopInstructions.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTopInstructions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTopInstructions.Controls.Add(Me.lblInstruction)
        Me.pnlTopInstructions.Controls.Add(Me.lblToDoName)
        Me.pnlTopInstructions.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopInstructions.Name = "pnlTopInstructions"
        Me.pnlTopInstructions.Size = New System.Drawing.Size(670, 75)
        Me.pnlTopInstructions.TabIndex = 30
        '
        'pnlBottomMessages
        '
        Me.pnlBottomMessages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBottomMessages.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBottomMessages.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottomMessages.Controls.Add(Me.lblError)
        Me.pnlBottomMessages.Controls.Add(Me.txtRowColumn)
        Me.pnlBottomMessages.Location = New System.Drawing.Point(0, 440)
        Me.pnlBottomMessages.Name = "pnlBottomMessages"
        Me.pnlBottomMessages.Size = New System.Drawing.Size(670, 30)
        Me.pnlBottomMessages.TabIndex = 31
        '
        'WADctlConversionEditViewRTF
        '
        Me.Controls.Add(Me.pnlBottomMessages)
        Me.Controls.Add(Me.pnlTopInstructions)
        Me.Controls.Add(Me.ocxRTFHTML)
        Me.Controls.Add(Me.pnlButtonsNotUsed)
        Me.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.StandardFontFamily, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "WADctlConversionEditViewRTF"
        Me.Size = New System.Drawing.Size(670, 470)
        Me.pnlButtonsNotUsed.ResumeLayout(False)
        CType(Me.mTimer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTopInstructions.ResumeLayout(False)
        Me.pnlBottomMessages.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
