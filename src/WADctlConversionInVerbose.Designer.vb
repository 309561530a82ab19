<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WADctlConversionInVerbose
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents dtgProtocoll As com.sap.bi.et.wad.ui.Forms.DataGrid
    Friend WithEvents txt1Crit As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents Label2 As com.sap.bi.et.wad.ui.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btn1Edit As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button3 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Label4 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label5 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label6 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label7 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label8 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label10 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label9 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label11 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label12 As com.sap.bi.et.wad.ui.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WADctlConversionInVerbose))
        Me.btn1Edit = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnExecJSPSCRIPTINGELEMENTS = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Label1 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.dtgProtocoll = New com.sap.bi.et.wad.ui.Forms.DataGrid
        Me.txt1Crit = New com.sap.bi.et.wad.ui.Forms.TextBox
        Me.Label2 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.btnDiffSCRIPTINGELEMENTS = New com.sap.bi.et.wad.ui.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button3 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button1 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDiffJSPTaglib = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnExecJSPTaglib = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button5 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button4 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDiffATTRIBS = New com.sap.bi.et.wad.ui.Forms.Button
        Me.bntExecAttrib = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button8 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button9 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDIFFJSPCOMMENTS = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnExecJSPCOMMENTS = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button12 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button13 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button14 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button15 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button16 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button17 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDiffINSERTROOT = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnExecInsertRoot = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button20 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button21 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDiffJSPDirectives = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnExecJSPDIRECTIVES = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button24 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnJSPDetailed = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDetailJSPATTRIB = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDetailJSPDirectives = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDetailJSPSCRIPTINGELEMENTS = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDetailJSPCOMMENTS = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button25 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDetailInsertROOT = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button2 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button6 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnDiffXML = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnEXECParse = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Button11 = New com.sap.bi.et.wad.ui.Forms.Button
        Me.btnReset = New com.sap.bi.et.wad.ui.Forms.Button
        Me.Label4 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label5 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label6 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label7 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label8 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label10 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label9 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label11 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label12 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.cmbJSPPREFIXES = New com.sap.bi.et.wad.ui.Forms.ComboBox
        Me.TextBox1 = New com.sap.bi.et.wad.ui.Forms.TextBox
        Me.TextBox2 = New com.sap.bi.et.wad.ui.Forms.TextBox
        Me.TextBox3 = New com.sap.bi.et.wad.ui.Forms.TextBox
        Me.TextBox4 = New com.sap.bi.et.wad.ui.Forms.TextBox
        Me.TextBox5 = New com.sap.bi.et.wad.ui.Forms.TextBox
        Me.btnShowAll = New com.sap.bi.et.wad.ui.Forms.Button
        CType(Me.dtgProtocoll, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn1Edit
        '
        Me.btn1Edit.Image = CType(resources.GetObject("btn1Edit.Image"), System.Drawing.Image)
        Me.btn1Edit.Location = New System.Drawing.Point(408, 104)
        Me.btn1Edit.Name = "btn1Edit"
        Me.btn1Edit.Size = New System.Drawing.Size(40, 24)
        Me.btn1Edit.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btn1Edit, "Edit Input ")
        '
        'btnExecJSPSCRIPTINGELEMENTS
        '
        Me.btnExecJSPSCRIPTINGELEMENTS.Image = CType(resources.GetObject("btnExecJSPSCRIPTINGELEMENTS.Image"), System.Drawing.Image)
        Me.btnExecJSPSCRIPTINGELEMENTS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExecJSPSCRIPTINGELEMENTS.Location = New System.Drawing.Point(464, 104)
        Me.btnExecJSPSCRIPTINGELEMENTS.Name = "btnExecJSPSCRIPTINGELEMENTS"
        Me.btnExecJSPSCRIPTINGELEMENTS.Size = New System.Drawing.Size(72, 24)
        Me.btnExecJSPSCRIPTINGELEMENTS.TabIndex = 1
        Me.btnExecJSPSCRIPTINGELEMENTS.Text = "Execute"
        Me.btnExecJSPSCRIPTINGELEMENTS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnExecJSPSCRIPTINGELEMENTS, "Scripting Elements")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(248, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "5 JSP Scripting"
        '
        'dtgProtocoll
        '
        Me.dtgProtocoll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtgProtocoll.CaptionVisible = False
        Me.dtgProtocoll.DataMember = ""
        Me.dtgProtocoll.Font = New System.Drawing.Font(wadconst.GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtgProtocoll.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dtgProtocoll.Location = New System.Drawing.Point(0, 304)
        Me.dtgProtocoll.Name = "dtgProtocoll"
        Me.dtgProtocoll.ReadOnly = True
        Me.dtgProtocoll.Size = New System.Drawing.Size(800, 192)
        Me.dtgProtocoll.TabIndex = 3
        '
        'txt1Crit
        '
        Me.txt1Crit.Location = New System.Drawing.Point(320, 32)
        Me.txt1Crit.Name = "txt1Crit"
        Me.txt1Crit.Size = New System.Drawing.Size(72, 20)
        Me.txt1Crit.TabIndex = 4
        Me.txt1Crit.Text = "100/10/1"
        Me.txt1Crit.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(312, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 24)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Canges Total/Critical"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.Visible = False
        '
        'btnDiffSCRIPTINGELEMENTS
        '
        Me.btnDiffSCRIPTINGELEMENTS.Image = CType(resources.GetObject("btnDiffSCRIPTINGELEMENTS.Image"), System.Drawing.Image)
        Me.btnDiffSCRIPTINGELEMENTS.Location = New System.Drawing.Point(552, 104)
        Me.btnDiffSCRIPTINGELEMENTS.Name = "btnDiffSCRIPTINGELEMENTS"
        Me.btnDiffSCRIPTINGELEMENTS.Size = New System.Drawing.Size(32, 24)
        Me.btnDiffSCRIPTINGELEMENTS.TabIndex = 8
        Me.btnDiffSCRIPTINGELEMENTS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDiffSCRIPTINGELEMENTS, "Compare Output / Input at this stage")
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(600, 104)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(32, 24)
        Me.Button3.TabIndex = 10
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button3, "Compare Output")
        Me.Button3.Visible = False
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(600, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(32, 24)
        Me.Button1.TabIndex = 26
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button1, "Compare Output")
        Me.Button1.Visible = False
        '
        'btnDiffJSPTaglib
        '
        Me.btnDiffJSPTaglib.Image = CType(resources.GetObject("btnDiffJSPTaglib.Image"), System.Drawing.Image)
        Me.btnDiffJSPTaglib.Location = New System.Drawing.Point(552, 8)
        Me.btnDiffJSPTaglib.Name = "btnDiffJSPTaglib"
        Me.btnDiffJSPTaglib.Size = New System.Drawing.Size(32, 24)
        Me.btnDiffJSPTaglib.TabIndex = 25
        Me.btnDiffJSPTaglib.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDiffJSPTaglib, "Compare Output / Input at this stage")
        '
        'btnExecJSPTaglib
        '
        Me.btnExecJSPTaglib.Image = CType(resources.GetObject("btnExecJSPTaglib.Image"), System.Drawing.Image)
        Me.btnExecJSPTaglib.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExecJSPTaglib.Location = New System.Drawing.Point(464, 8)
        Me.btnExecJSPTaglib.Name = "btnExecJSPTaglib"
        Me.btnExecJSPTaglib.Size = New System.Drawing.Size(72, 24)
        Me.btnExecJSPTaglib.TabIndex = 24
        Me.btnExecJSPTaglib.Text = "Execute"
        Me.btnExecJSPTaglib.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnExecJSPTaglib, "Execute this step")
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(408, 8)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 24)
        Me.Button5.TabIndex = 23
        Me.ToolTip1.SetToolTip(Me.Button5, "Edit Input ")
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(600, 32)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(32, 24)
        Me.Button4.TabIndex = 31
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button4, "Compare Output")
        Me.Button4.Visible = False
        '
        'btnDiffATTRIBS
        '
        Me.btnDiffATTRIBS.Image = CType(resources.GetObject("btnDiffATTRIBS.Image"), System.Drawing.Image)
        Me.btnDiffATTRIBS.Location = New System.Drawing.Point(552, 32)
        Me.btnDiffATTRIBS.Name = "btnDiffATTRIBS"
        Me.btnDiffATTRIBS.Size = New System.Drawing.Size(32, 24)
        Me.btnDiffATTRIBS.TabIndex = 30
        Me.btnDiffATTRIBS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDiffATTRIBS, "Compare Output / Input at this stage")
        '
        'bntExecAttrib
        '
        Me.bntExecAttrib.Image = CType(resources.GetObject("bntExecAttrib.Image"), System.Drawing.Image)
        Me.bntExecAttrib.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bntExecAttrib.Location = New System.Drawing.Point(464, 32)
        Me.bntExecAttrib.Name = "bntExecAttrib"
        Me.bntExecAttrib.Size = New System.Drawing.Size(72, 24)
        Me.bntExecAttrib.TabIndex = 28
        Me.bntExecAttrib.Text = "Execute"
        Me.bntExecAttrib.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.bntExecAttrib, "Attribute Wrapping")
        '
        'Button8
        '
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.Location = New System.Drawing.Point(408, 32)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(40, 24)
        Me.Button8.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me.Button8, "Edit Input ")
        '
        'Button9
        '
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.Location = New System.Drawing.Point(600, 56)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(32, 24)
        Me.Button9.TabIndex = 36
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button9, "Compare Output")
        Me.Button9.Visible = False
        '
        'btnDIFFJSPCOMMENTS
        '
        Me.btnDIFFJSPCOMMENTS.Image = CType(resources.GetObject("btnDIFFJSPCOMMENTS.Image"), System.Drawing.Image)
        Me.btnDIFFJSPCOMMENTS.Location = New System.Drawing.Point(552, 56)
        Me.btnDIFFJSPCOMMENTS.Name = "btnDIFFJSPCOMMENTS"
        Me.btnDIFFJSPCOMMENTS.Size = New System.Drawing.Size(32, 24)
        Me.btnDIFFJSPCOMMENTS.TabIndex = 35
        Me.btnDIFFJSPCOMMENTS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDIFFJSPCOMMENTS, "Compare Output / Input at this stage")
        '
        'btnExecJSPCOMMENTS
        '
        Me.btnExecJSPCOMMENTS.Image = CType(resources.GetObject("btnExecJSPCOMMENTS.Image"), System.Drawing.Image)
        Me.btnExecJSPCOMMENTS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExecJSPCOMMENTS.Location = New System.Drawing.Point(464, 56)
        Me.btnExecJSPCOMMENTS.Name = "btnExecJSPCOMMENTS"
        Me.btnExecJSPCOMMENTS.Size = New System.Drawing.Size(72, 24)
        Me.btnExecJSPCOMMENTS.TabIndex = 33
        Me.btnExecJSPCOMMENTS.Text = "Execute"
        Me.btnExecJSPCOMMENTS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnExecJSPCOMMENTS, "Comments")
        '
        'Button12
        '
        Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
        Me.Button12.Location = New System.Drawing.Point(408, 56)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(40, 24)
        Me.Button12.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.Button12, "Edit Input ")
        '
        'Button13
        '
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.Location = New System.Drawing.Point(760, 112)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(32, 24)
        Me.Button13.TabIndex = 41
        Me.Button13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button13, "Compare Output")
        Me.Button13.Visible = False
        '
        'Button14
        '
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.Location = New System.Drawing.Point(760, 112)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(32, 24)
        Me.Button14.TabIndex = 40
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button14, "Compare Output / Input at this stage")
        Me.Button14.Visible = False
        '
        'Button15
        '
        Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
        Me.Button15.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button15.Location = New System.Drawing.Point(648, 200)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(72, 24)
        Me.Button15.TabIndex = 38
        Me.Button15.Text = "Execute"
        Me.Button15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button15, "Execute this step")
        Me.Button15.Visible = False
        '
        'Button16
        '
        Me.Button16.Image = CType(resources.GetObject("Button16.Image"), System.Drawing.Image)
        Me.Button16.Location = New System.Drawing.Point(752, 112)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(40, 24)
        Me.Button16.TabIndex = 37
        Me.ToolTip1.SetToolTip(Me.Button16, "Edit Input ")
        Me.Button16.Visible = False
        '
        'Button17
        '
        Me.Button17.Image = CType(resources.GetObject("Button17.Image"), System.Drawing.Image)
        Me.Button17.Location = New System.Drawing.Point(600, 128)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(32, 24)
        Me.Button17.TabIndex = 46
        Me.Button17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button17, "Compare Output")
        Me.Button17.Visible = False
        '
        'btnDiffINSERTROOT
        '
        Me.btnDiffINSERTROOT.Image = CType(resources.GetObject("btnDiffINSERTROOT.Image"), System.Drawing.Image)
        Me.btnDiffINSERTROOT.Location = New System.Drawing.Point(552, 128)
        Me.btnDiffINSERTROOT.Name = "btnDiffINSERTROOT"
        Me.btnDiffINSERTROOT.Size = New System.Drawing.Size(32, 24)
        Me.btnDiffINSERTROOT.TabIndex = 45
        Me.btnDiffINSERTROOT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDiffINSERTROOT, "Compare Output / Input at this stage")
        '
        'btnExecInsertRoot
        '
        Me.btnExecInsertRoot.Image = CType(resources.GetObject("btnExecInsertRoot.Image"), System.Drawing.Image)
        Me.btnExecInsertRoot.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExecInsertRoot.Location = New System.Drawing.Point(464, 128)
        Me.btnExecInsertRoot.Name = "btnExecInsertRoot"
        Me.btnExecInsertRoot.Size = New System.Drawing.Size(72, 24)
        Me.btnExecInsertRoot.TabIndex = 43
        Me.btnExecInsertRoot.Text = "Execute"
        Me.btnExecInsertRoot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnExecInsertRoot, "Execute this step")
        '
        'Button20
        '
        Me.Button20.Image = CType(resources.GetObject("Button20.Image"), System.Drawing.Image)
        Me.Button20.Location = New System.Drawing.Point(408, 128)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(40, 24)
        Me.Button20.TabIndex = 42
        Me.ToolTip1.SetToolTip(Me.Button20, "Edit Input ")
        '
        'Button21
        '
        Me.Button21.Image = CType(resources.GetObject("Button21.Image"), System.Drawing.Image)
        Me.Button21.Location = New System.Drawing.Point(600, 80)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(32, 24)
        Me.Button21.TabIndex = 51
        Me.Button21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button21, "Compare Output")
        Me.Button21.Visible = False
        '
        'btnDiffJSPDirectives
        '
        Me.btnDiffJSPDirectives.Image = CType(resources.GetObject("btnDiffJSPDirectives.Image"), System.Drawing.Image)
        Me.btnDiffJSPDirectives.Location = New System.Drawing.Point(552, 80)
        Me.btnDiffJSPDirectives.Name = "btnDiffJSPDirectives"
        Me.btnDiffJSPDirectives.Size = New System.Drawing.Size(32, 24)
        Me.btnDiffJSPDirectives.TabIndex = 50
        Me.btnDiffJSPDirectives.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDiffJSPDirectives, "Compare Output / Input at this stage")
        '
        'btnExecJSPDIRECTIVES
        '
        Me.btnExecJSPDIRECTIVES.Image = CType(resources.GetObject("btnExecJSPDIRECTIVES.Image"), System.Drawing.Image)
        Me.btnExecJSPDIRECTIVES.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExecJSPDIRECTIVES.Location = New System.Drawing.Point(464, 80)
        Me.btnExecJSPDIRECTIVES.Name = "btnExecJSPDIRECTIVES"
        Me.btnExecJSPDIRECTIVES.Size = New System.Drawing.Size(72, 24)
        Me.btnExecJSPDIRECTIVES.TabIndex = 48
        Me.btnExecJSPDIRECTIVES.Text = "Execute"
        Me.btnExecJSPDIRECTIVES.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnExecJSPDIRECTIVES, "Execute this step")
        '
        'Button24
        '
        Me.Button24.Image = CType(resources.GetObject("Button24.Image"), System.Drawing.Image)
        Me.Button24.Location = New System.Drawing.Point(408, 80)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(40, 24)
        Me.Button24.TabIndex = 47
        Me.ToolTip1.SetToolTip(Me.Button24, "Edit Input ")
        '
        'btnJSPDetailed
        '
        Me.btnJSPDetailed.Image = CType(resources.GetObject("btnJSPDetailed.Image"), System.Drawing.Image)
        Me.btnJSPDetailed.Location = New System.Drawing.Point(640, 8)
        Me.btnJSPDetailed.Name = "btnJSPDetailed"
        Me.btnJSPDetailed.Size = New System.Drawing.Size(32, 24)
        Me.btnJSPDetailed.TabIndex = 54
        Me.btnJSPDetailed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnJSPDetailed, "Detailed Log")
        '
        'btnDetailJSPATTRIB
        '
        Me.btnDetailJSPATTRIB.Image = CType(resources.GetObject("btnDetailJSPATTRIB.Image"), System.Drawing.Image)
        Me.btnDetailJSPATTRIB.Location = New System.Drawing.Point(640, 32)
        Me.btnDetailJSPATTRIB.Name = "btnDetailJSPATTRIB"
        Me.btnDetailJSPATTRIB.Size = New System.Drawing.Size(32, 24)
        Me.btnDetailJSPATTRIB.TabIndex = 55
        Me.btnDetailJSPATTRIB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDetailJSPATTRIB, "Detailed Log")
        '
        'btnDetailJSPDirectives
        '
        Me.btnDetailJSPDirectives.Image = CType(resources.GetObject("btnDetailJSPDirectives.Image"), System.Drawing.Image)
        Me.btnDetailJSPDirectives.Location = New System.Drawing.Point(640, 80)
        Me.btnDetailJSPDirectives.Name = "btnDetailJSPDirectives"
        Me.btnDetailJSPDirectives.Size = New System.Drawing.Size(32, 24)
        Me.btnDetailJSPDirectives.TabIndex = 57
        Me.btnDetailJSPDirectives.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDetailJSPDirectives, "Detailed Log")
        '
        'btnDetailJSPSCRIPTINGELEMENTS
        '
        Me.btnDetailJSPSCRIPTINGELEMENTS.Image = CType(resources.GetObject("btnDetailJSPSCRIPTINGELEMENTS.Image"), System.Drawing.Image)
        Me.btnDetailJSPSCRIPTINGELEMENTS.Location = New System.Drawing.Point(640, 104)
        Me.btnDetailJSPSCRIPTINGELEMENTS.Name = "btnDetailJSPSCRIPTINGELEMENTS"
        Me.btnDetailJSPSCRIPTINGELEMENTS.Size = New System.Drawing.Size(32, 24)
        Me.btnDetailJSPSCRIPTINGELEMENTS.TabIndex = 58
        Me.btnDetailJSPSCRIPTINGELEMENTS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDetailJSPSCRIPTINGELEMENTS, "Detailed Log")
        '
        'btnDetailJSPCOMMENTS
        '
        Me.btnDetailJSPCOMMENTS.Image = CType(resources.GetObject("btnDetailJSPCOMMENTS.Image"), System.Drawing.Image)
        Me.btnDetailJSPCOMMENTS.Location = New System.Drawing.Point(640, 56)
        Me.btnDetailJSPCOMMENTS.Name = "btnDetailJSPCOMMENTS"
        Me.btnDetailJSPCOMMENTS.Size = New System.Drawing.Size(32, 24)
        Me.btnDetailJSPCOMMENTS.TabIndex = 59
        Me.btnDetailJSPCOMMENTS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDetailJSPCOMMENTS, "Detailed Log")
        '
        'Button25
        '
        Me.Button25.Image = CType(resources.GetObject("Button25.Image"), System.Drawing.Image)
        Me.Button25.Location = New System.Drawing.Point(760, 112)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(32, 24)
        Me.Button25.TabIndex = 60
        Me.Button25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button25, "Detailed Log")
        Me.Button25.Visible = False
        '
        'btnDetailInsertROOT
        '
        Me.btnDetailInsertROOT.Image = CType(resources.GetObject("btnDetailInsertROOT.Image"), System.Drawing.Image)
        Me.btnDetailInsertROOT.Location = New System.Drawing.Point(640, 128)
        Me.btnDetailInsertROOT.Name = "btnDetailInsertROOT"
        Me.btnDetailInsertROOT.Size = New System.Drawing.Size(32, 24)
        Me.btnDetailInsertROOT.TabIndex = 61
        Me.btnDetailInsertROOT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnDetailInsertROOT, "Detailed Log")
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(640, 160)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(32, 24)
        Me.Button2.TabIndex = 67
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button2, "Detailed Log")
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(600, 160)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(32, 24)
        Me.Button6.TabIndex = 66
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.Button6, "Compare Output")
        Me.Button6.Visible = False
        '
        'btnDiffXML
        '
        Me.btnDiffXML.Image = CType(resources.GetObject("btnDiffXML.Image"), System.Drawing.Image)
        Me.btnDiffXML.Location = New System.Drawing.Point(552, 160)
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
        Me.btnEXECParse.Location = New System.Drawing.Point(464, 160)
        Me.btnEXECParse.Name = "btnEXECParse"
        Me.btnEXECParse.Size = New System.Drawing.Size(72, 24)
        Me.btnEXECParse.TabIndex = 64
        Me.btnEXECParse.Text = "Execute"
        Me.btnEXECParse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnEXECParse, "Execute XML")
        '
        'Button11
        '
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.Location = New System.Drawing.Point(408, 160)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(40, 24)
        Me.Button11.TabIndex = 63
        Me.ToolTip1.SetToolTip(Me.Button11, "Edit Input ")
        '
        'btnReset
        '
        Me.btnReset.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReset.Location = New System.Drawing.Point(120, 168)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(72, 24)
        Me.btnReset.TabIndex = 68
        Me.btnReset.Text = "Reset"
        Me.btnReset.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnReset, "Reset")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(248, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "2 Attribswrapping"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(544, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(248, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Tags in Scripts"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(248, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "3 Aligning JSP-Comments"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(24, 160)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(248, 16)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "XML Conversion"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(544, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(248, 16)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "SAP BW URL Command parsing"
        Me.Label8.Visible = False
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(544, 104)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(248, 16)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "3.x Object Tag -> BISP-Conversion"
        Me.Label10.Visible = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(24, 136)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(248, 16)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "6. Header Conversion"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(24, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(248, 16)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "4 JSP Directives"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(24, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(248, 16)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "1 Scan for JSP-Taglibs"
        '
        'cmbJSPPREFIXES
        '
        Me.cmbJSPPREFIXES.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJSPPREFIXES.Location = New System.Drawing.Point(680, 8)
        Me.cmbJSPPREFIXES.Name = "cmbJSPPREFIXES"
        Me.cmbJSPPREFIXES.Size = New System.Drawing.Size(96, 21)
        Me.cmbJSPPREFIXES.TabIndex = 22
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(320, 56)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(72, 20)
        Me.TextBox1.TabIndex = 29
        Me.TextBox1.Text = "100/10/1"
        Me.TextBox1.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(320, 80)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(72, 20)
        Me.TextBox2.TabIndex = 34
        Me.TextBox2.Text = "100/10/1"
        Me.TextBox2.Visible = False
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(640, 232)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(72, 20)
        Me.TextBox3.TabIndex = 39
        Me.TextBox3.Text = "100/10/1"
        Me.TextBox3.Visible = False
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(320, 128)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(72, 20)
        Me.TextBox4.TabIndex = 44
        Me.TextBox4.Text = "100/10/1"
        Me.TextBox4.Visible = False
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(320, 104)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(72, 20)
        Me.TextBox5.TabIndex = 49
        Me.TextBox5.Text = "100/10/1"
        Me.TextBox5.Visible = False
        '
        'btnShowAll
        '
        Me.btnShowAll.Location = New System.Drawing.Point(0, 176)
        Me.btnShowAll.Name = "btnShowAll"
        Me.btnShowAll.Size = New System.Drawing.Size(72, 16)
        Me.btnShowAll.TabIndex = 62
        Me.btnShowAll.Text = "Show All"
        '
        'CtlWadConversionVerbose
        '
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.btnDiffXML)
        Me.Controls.Add(Me.btnEXECParse)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.btnShowAll)
        Me.Controls.Add(Me.btnDetailInsertROOT)
        Me.Controls.Add(Me.btnDetailJSPCOMMENTS)
        Me.Controls.Add(Me.btnDetailJSPSCRIPTINGELEMENTS)
        Me.Controls.Add(Me.btnDetailJSPDirectives)
        Me.Controls.Add(Me.btnDetailJSPATTRIB)
        Me.Controls.Add(Me.btnJSPDetailed)
        Me.Controls.Add(Me.Button21)
        Me.Controls.Add(Me.btnDiffJSPDirectives)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.txt1Crit)
        Me.Controls.Add(Me.btnExecJSPDIRECTIVES)
        Me.Controls.Add(Me.Button24)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.btnDiffINSERTROOT)
        Me.Controls.Add(Me.btnExecInsertRoot)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.btnDIFFJSPCOMMENTS)
        Me.Controls.Add(Me.btnExecJSPCOMMENTS)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.btnDiffATTRIBS)
        Me.Controls.Add(Me.bntExecAttrib)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnDiffJSPTaglib)
        Me.Controls.Add(Me.btnExecJSPTaglib)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.cmbJSPPREFIXES)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.btnDiffSCRIPTINGELEMENTS)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtgProtocoll)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnExecJSPSCRIPTINGELEMENTS)
        Me.Controls.Add(Me.btn1Edit)
        Me.Controls.Add(Me.Button25)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Name = "CtlWadConversionVerbose"
        Me.Size = New System.Drawing.Size(800, 493)
        CType(Me.dtgProtocoll, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button5 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnExecJSPTaglib As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button4 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents TextBox1 As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents bntExecAttrib As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button8 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button9 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents TextBox2 As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents Button12 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button13 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button14 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents TextBox3 As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents Button15 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button16 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button17 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents TextBox4 As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents Button20 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button21 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents TextBox5 As com.sap.bi.et.wad.ui.Forms.TextBox
    Friend WithEvents Button24 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnJSPDetailed As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDetailJSPATTRIB As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents cmbJSPPREFIXES As com.sap.bi.et.wad.ui.Forms.ComboBox
    Friend WithEvents btnExecJSPDIRECTIVES As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDetailJSPDirectives As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnExecJSPSCRIPTINGELEMENTS As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnExecJSPCOMMENTS As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDetailJSPSCRIPTINGELEMENTS As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDetailJSPCOMMENTS As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button25 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnShowAll As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnExecInsertRoot As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDetailInsertROOT As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffJSPTaglib As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffSCRIPTINGELEMENTS As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffATTRIBS As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDIFFJSPCOMMENTS As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffINSERTROOT As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffJSPDirectives As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button2 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button6 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnEXECParse As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents Button11 As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnDiffXML As com.sap.bi.et.wad.ui.Forms.Button
    Friend WithEvents btnReset As com.sap.bi.et.wad.ui.Forms.Button
End Class
