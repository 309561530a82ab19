Option Strict On
Option Explicit On 

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlWadConversionShort
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label7 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents btnEXECParse As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffXML As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDetailedRun As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents cmbJSPPREFIXES As com.sap.bi.et.wad.ui.Forms.ComboBox
    Friend WithEvents Label1 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents btnExit As com.sap.bi.et.wad.ui.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CtlWadConversionShort))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDetailedRun = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDiffXML = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnEXECParse = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Label7 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.cmbJSPPREFIXES = New com.sap.bi.et.wad.ui.Forms.ComboBox
        Me.Label1 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.btnExit = New com.sap.bi.et.wad.ui.Forms.Button
        Me.SuspendLayout()
        '
        'btnDetailedRun
        '
        Me.btnDetailedRun.Image = CType(resources.GetObject("btnDetailedRun.Image"), System.Drawing.Image)
        Me.btnDetailedRun.Location = New System.Drawing.Point(504, 8)
        Me.btnDetailedRun.Name = "btnDetailedRun"
        Me.btnDetailedRun.Size = New System.Drawing.Size(32, 24)
        Me.btnDetailedRun.TabIndex = 67
        Me.btnDetailedRun.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDetailedRun, "Detailed Log")
        '
        'btnDiffXML
        '
        Me.btnDiffXML.Image = CType(resources.GetObject("btnDiffXML.Image"), System.Drawing.Image)
        Me.btnDiffXML.Location = New System.Drawing.Point(424, 8)
        Me.btnDiffXML.Name = "btnDiffXML"
        Me.btnDiffXML.Size = New System.Drawing.Size(32, 24)
        Me.btnDiffXML.TabIndex = 65
        Me.btnDiffXML.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDiffXML, "Compare Output / Input at this stage")
        '
        'btnEXECParse
        '
        Me.btnEXECParse.Image = CType(resources.GetObject("btnEXECParse.Image"), System.Drawing.Image)
        Me.btnEXECParse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEXECParse.Location = New System.Drawing.Point(336, 8)
        Me.btnEXECParse.Name = "btnEXECParse"
        Me.btnEXECParse.Size = New System.Drawing.Size(72, 24)
        Me.btnEXECParse.TabIndex = 64
        Me.btnEXECParse.Text = "Execute"
        Me.btnEXECParse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnEXECParse, "Execute XML")
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(296, 16)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "BISP (JSP Document 2.0 Oriented Format) Conversion"
        '
        'cmbJSPPREFIXES
        '
        Me.cmbJSPPREFIXES.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJSPPREFIXES.Location = New System.Drawing.Point(96, 40)
        Me.cmbJSPPREFIXES.Name = "cmbJSPPREFIXES"
        Me.cmbJSPPREFIXES.Size = New System.Drawing.Size(96, 21)
        Me.cmbJSPPREFIXES.TabIndex = 68
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 69
        Me.Label1.Text = "JSP-Prefixes: "
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(216, 88)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(128, 24)
        Me.btnExit.TabIndex = 70
        Me.btnExit.Text = "Exit"
        Me.btnExit.Visible = False
        '
        'CtlWadConversionShort
        '
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbJSPPREFIXES)
        Me.Controls.Add(Me.btnDetailedRun)
        Me.Controls.Add(Me.btnDiffXML)
        Me.Controls.Add(Me.btnEXECParse)
        Me.Controls.Add(Me.Label7)
        Me.Name = "CtlWadConversionShort"
        Me.Size = New System.Drawing.Size(664, 120)
        Me.ResumeLayout(False)

    End Sub

    
End Class
