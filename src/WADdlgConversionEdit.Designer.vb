Partial Class WADdlgConversionEdit
    Inherits com.sap.bi.et.wad.ui.Forms.Form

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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WADdlgConversionEdit))
        Me.btnEdit = New com.sap.bi.et.wad.ui.Forms.Button
        Me.txtPos = New com.sap.bi.et.wad.ui.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDiffOutInTotal = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.btnDiffOutInStage = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.btnExec = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.btnDetail = New com.sap.bi.et.wad.ui.Forms.Button()
        Me.lblText = New com.sap.bi.et.wad.ui.Forms.Label()
        Me.lblRes = New com.sap.bi.et.wad.ui.Forms.Label()
        Me.rtfControl1 = New com.sap.bi.et.wad.ui.Forms.RichTextBox
        Me.btnClose = New com.sap.bi.et.wad.ui.Forms.Button
        Me.SuspendLayout()
        '
        'btnEdit
        '
        Me.btnEdit.Image = CType(resources.GetObject("btnEdit.Image"), System.Drawing.Image)
        Me.btnEdit.Location = New System.Drawing.Point(392, 0)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(40, 24)
        Me.btnEdit.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnEdit, "Edit Input ")
        '
        'txtPos
        '
        Me.txtPos.Location = New System.Drawing.Point(296, 0)
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(72, 20)
        Me.txtPos.TabIndex = 4
        Me.txtPos.Text = "100/10/1"
        '
        'btnDiffOutInTotal
        '
        Me.btnDiffOutInTotal.Image = CType(resources.GetObject("btnDiffOutInTotal.Image"), System.Drawing.Image)
        Me.btnDiffOutInTotal.Location = New System.Drawing.Point(584, 0)
        Me.btnDiffOutInTotal.Name = "btnDiffOutInTotal"
        Me.btnDiffOutInTotal.Size = New System.Drawing.Size(32, 24)
        Me.btnDiffOutInTotal.TabIndex = 26
        Me.btnDiffOutInTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDiffOutInTotal, "Compare Output")
        Me.btnDiffOutInTotal.Visible = False
        '
        'btnDiffOutInStage
        '
        Me.btnDiffOutInStage.Image = CType(resources.GetObject("btnDiffOutInStage.Image"), System.Drawing.Image)
        Me.btnDiffOutInStage.Location = New System.Drawing.Point(536, 0)
        Me.btnDiffOutInStage.Name = "btnDiffOutInStage"
        Me.btnDiffOutInStage.Size = New System.Drawing.Size(32, 24)
        Me.btnDiffOutInStage.TabIndex = 25
        Me.btnDiffOutInStage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDiffOutInStage, "Compare Output / Input at this stage")
        '
        'btnExec
        '
        Me.btnExec.Image = CType(resources.GetObject("btnExec.Image"), System.Drawing.Image)
        Me.btnExec.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExec.Location = New System.Drawing.Point(448, 0)
        Me.btnExec.Name = "btnExec"
        Me.btnExec.Size = New System.Drawing.Size(72, 24)
        Me.btnExec.TabIndex = 24
        Me.btnExec.Text = "Execute"
        Me.btnExec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnExec, "Execute this step")
        '
        'btnDetail
        '
        Me.btnDetail.Image = CType(resources.GetObject("btnDetail.Image"), System.Drawing.Image)
        Me.btnDetail.Location = New System.Drawing.Point(648, 0)
        Me.btnDetail.Name = "btnDetail"
        Me.btnDetail.Size = New System.Drawing.Size(32, 24)
        Me.btnDetail.TabIndex = 55
        Me.btnDetail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDetail, "Detailed Log")
        '
        'lblText
        '
        Me.lblText.Location = New System.Drawing.Point(8, 0)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(248, 24)
        Me.lblText.TabIndex = 21
        Me.lblText.Text = "1 Scan for JSP-Taglibs"
        '
        'lblRes
        '
        Me.lblRes.Location = New System.Drawing.Point(248, 4)
        Me.lblRes.Name = "lblRes"
        Me.lblRes.Size = New System.Drawing.Size(40, 24)
        Me.lblRes.TabIndex = 56
        '
        'rtfControl1
        '
        Me.rtfControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.rtfControl1.Location = New System.Drawing.Point(0, 24)
        Me.rtfControl1.Name = "rtfControl1"
        Me.rtfControl1.Size = New System.Drawing.Size(792, 128)
        Me.rtfControl1.TabIndex = 57
        Me.rtfControl1.Text = "TheInput"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(712, 160)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(72, 24)
        Me.btnClose.TabIndex = 58
        Me.btnClose.Text = "Close"
        '
        'frmConversionEdit
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 189)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.rtfControl1)
        Me.Controls.Add(Me.lblRes)
        Me.Controls.Add(Me.btnDetail)
        Me.Controls.Add(Me.txtPos)
        Me.Controls.Add(Me.btnDiffOutInTotal)
        Me.Controls.Add(Me.btnDiffOutInStage)
        Me.Controls.Add(Me.btnExec)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.btnEdit)
        Me.Name = "frmConversionEdit"
        Me.Text = "Conversion Step"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnDiffOutInTotal As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffOutInStage As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDetail As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents lblText As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents btnEdit As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents lblRes As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents btnExec As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents txtPos As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents rtfControl1 As com.sap.bi.et.wad.ui.Forms.RichTextBox
    Friend WithEvents btnClose As com.sap.bi.et.wad.ui.Forms.Button
End Class
