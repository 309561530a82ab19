Partial Class WADctlConversionLineVerbose
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txt1Crit As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnDiffOutInTotal As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffOutInStage As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDetail As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents lblText As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents btnEdit As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents lblRes As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents btnExec As com.sap.bi.et.wad.ui.Forms.Button

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WADctlConversionLineVerbose))
        Me.btnEdit = New com.sap.bi.et.wad.ui.Forms.Button
        Me.txt1Crit = New com.sap.bi.et.wad.ui.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDiffOutInTotal = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDiffOutInStage = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnExec = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDetail = New com.sap.bi.et.wad.ui.Forms.Button
        Me.lblText = New com.sap.bi.et.wad.ui.Forms.Label
        Me.lblRes = New com.sap.bi.et.wad.ui.Forms.Label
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
        'txt1Crit
        '
        Me.txt1Crit.Location = New System.Drawing.Point(296, 0)
        Me.txt1Crit.Name = "txt1Crit"
        Me.txt1Crit.Size = New System.Drawing.Size(72, 20)
        Me.txt1Crit.TabIndex = 4
        Me.txt1Crit.Text = "100/10/1"
        Me.txt1Crit.Visible = False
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
        'CtlWadConversionLineVerbose
        '
        Me.Controls.Add(Me.lblRes)
        Me.Controls.Add(Me.btnDetail)
        Me.Controls.Add(Me.txt1Crit)
        Me.Controls.Add(Me.btnDiffOutInTotal)
        Me.Controls.Add(Me.btnDiffOutInStage)
        Me.Controls.Add(Me.btnExec)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.btnEdit)
        Me.Name = "CtlWadConversionLineVerbose"
        Me.Size = New System.Drawing.Size(800, 32)
        Me.ResumeLayout(False)

    End Sub

End Class
