Partial Class frmConversionParse
    Inherits com.sap.bi.et.wad.ui.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ctlConvParseErrors As WADctlConversionParseErrors
    Friend WithEvents ctlEditConversion As WADctlConversionEditViewRTF
    Friend WithEvents btnOK As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnCancel As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Panel1 As com.sap.bi.et.wad.ui.Forms.Panel
    Friend WithEvents pnlMessages As com.sap.bi.et.wad.ui.Forms.Panel
    Friend WithEvents btnReset As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnXMLConvert As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnXMLCheck As com.sap.bi.et.wad.ui.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConversionParse))
        Me.ctlConvParseErrors = New WADctlConversionParseErrors
        Me.ctlEditConversion = New WADctlConversionEditViewRTF
        Me.btnOK = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnCancel = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Panel1 = New com.sap.bi.et.wad.ui.Forms.Panel
        Me.btnReset = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnXMLConvert = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnXMLCheck = New com.sap.bi.et.wad.ui.Forms.Button
        Me.pnlMessages = New com.sap.bi.et.wad.ui.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.pnlMessages.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctlConvParseErrors
        ' 
        Me.ctlConvParseErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlConvParseErrors.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlConvParseErrors.Location = New System.Drawing.Point(0, 0)
        Me.ctlConvParseErrors.Name = "ctlConvParseErrors"
        Me.ctlConvParseErrors.Size = New System.Drawing.Size(668, 98)
        Me.ctlConvParseErrors.TabIndex = 0
        '
        'ctlEditConversion
        ' 
        Me.ctlEditConversion.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ctlEditConversion.ctlConvParseErrors = Nothing
        Me.ctlEditConversion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlEditConversion.Location = New System.Drawing.Point(10, 10)
        Me.ctlEditConversion.Name = "ctlEditConversion"
        Me.ctlEditConversion.Size = New System.Drawing.Size(670, 400)
        Me.ctlEditConversion.TabIndex = 1
        '
        'btnOK
        ' 
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOK.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnOK.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.IsMouseDown = False
        Me.btnOK.Location = New System.Drawing.Point(440, 10)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(145, 22)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "Continue Conversion212345"
        Me.btnOK.UseVisualStyle = False
        '
        'btnCancel
        ' 
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnCancel.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnCancel.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.IsMouseDown = False
        Me.btnCancel.Location = New System.Drawing.Point(598, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Abort"
        Me.btnCancel.UseVisualStyle = False
        '
        'Panel1
        ' 
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.btnReset)
        Me.Panel1.Controls.Add(Me.btnXMLConvert)
        Me.Panel1.Controls.Add(Me.btnXMLCheck)
        Me.Panel1.Location = New System.Drawing.Point(-1, 530)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(697, 45)
        Me.Panel1.TabIndex = 4
        '
        'btnReset
        ' 
        Me.btnReset.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnReset.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReset.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReset.IsMouseDown = False
        Me.btnReset.Location = New System.Drawing.Point(10, 10)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(100, 22)
        Me.btnReset.TabIndex = 2
        Me.btnReset.Text = "Reset6789012345"
        Me.btnReset.UseVisualStyle = False
        '
        'btnXMLConvert
        ' 
        Me.btnXMLConvert.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnXMLConvert.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnXMLConvert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnXMLConvert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnXMLConvert.IsMouseDown = False
        Me.btnXMLConvert.Location = New System.Drawing.Point(120, 10)
        Me.btnXMLConvert.Name = "btnXMLConvert"
        Me.btnXMLConvert.Size = New System.Drawing.Size(140, 22)
        Me.btnXMLConvert.TabIndex = 2
        Me.btnXMLConvert.Text = "XML-Convert"
        Me.btnXMLConvert.UseVisualStyle = False
        '
        'btnXMLCheck
        ' 
        Me.btnXMLCheck.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Classic
        Me.btnXMLCheck.ComboEditBackColor = System.Drawing.Color.Empty
        Me.btnXMLCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnXMLCheck.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnXMLCheck.IsMouseDown = False
        Me.btnXMLCheck.Location = New System.Drawing.Point(270, 10)
        Me.btnXMLCheck.Name = "btnXMLCheck"
        Me.btnXMLCheck.Size = New System.Drawing.Size(140, 22)
        Me.btnXMLCheck.TabIndex = 2
        Me.btnXMLCheck.Text = "Check XML"
        Me.btnXMLCheck.UseVisualStyle = False
        '
        'pnlMessages
        ' 
        Me.pnlMessages.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.pnlMessages.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMessages.Controls.Add(Me.ctlConvParseErrors)
        Me.pnlMessages.Location = New System.Drawing.Point(10, 420)
        Me.pnlMessages.Name = "pnlMessages"
        Me.pnlMessages.Size = New System.Drawing.Size(670, 100)
        Me.pnlMessages.TabIndex = 5
        '
        'frmConversionParse
        ' 
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(692, 571)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ctlEditConversion)
        Me.Controls.Add(Me.pnlMessages)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConversionParse"
        Me.Text = "XML-Conversion: Manual Assistance "
        Me.Panel1.ResumeLayout(False)
        Me.pnlMessages.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
