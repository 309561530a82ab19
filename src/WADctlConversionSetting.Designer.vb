<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WADctlConversionSetting
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmbJAVACODESTYLE As com.sap.bi.et.wad.ui.Forms.ComboBox
    Friend WithEvents chkS_DEVELOP As com.sap.bi.et.wad.ui.Forms.CheckBox
    Friend WithEvents cmbJAVACOMMENTSTYLE As com.sap.bi.et.wad.ui.Forms.ComboBox
    Friend WithEvents chkRETAINTAGLIB As com.sap.bi.et.wad.ui.Forms.CheckBox
    Friend WithEvents Label1 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label2 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents GroupBox1 As com.sap.bi.et.wad.ui.Forms.GroupBox
    Friend WithEvents Label3 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents Label4 As com.sap.bi.et.wad.ui.Forms.Label
    Friend WithEvents cmbJSPRETENTION As com.sap.bi.et.wad.ui.Forms.ComboBox
    Friend WithEvents cmbBIRETENTION As com.sap.bi.et.wad.ui.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbJAVACODESTYLE = New com.sap.bi.et.wad.ui.Forms.ComboBox
        Me.chkS_DEVELOP = New com.sap.bi.et.wad.ui.Forms.CheckBox
        Me.cmbJAVACOMMENTSTYLE = New com.sap.bi.et.wad.ui.Forms.ComboBox
        Me.chkRETAINTAGLIB = New com.sap.bi.et.wad.ui.Forms.CheckBox
        Me.Label1 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.Label2 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.GroupBox1 = New com.sap.bi.et.wad.ui.Forms.GroupBox
        Me.cmbJSPRETENTION = New com.sap.bi.et.wad.ui.Forms.ComboBox
        Me.Label3 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.cmbBIRETENTION = New com.sap.bi.et.wad.ui.Forms.ComboBox
        Me.Label4 = New com.sap.bi.et.wad.ui.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbJAVACODESTYLE
        '
        Me.cmbJAVACODESTYLE.Items.AddRange(New Object() {"As Attribute (htmlattribenc)", "As CData Text Node", "As Text Node (htmlenc) "})
        Me.cmbJAVACODESTYLE.Location = New System.Drawing.Point(248, 48)
        Me.cmbJAVACODESTYLE.Name = "cmbJAVACODESTYLE"
        Me.cmbJAVACODESTYLE.Size = New System.Drawing.Size(96, 21)
        Me.cmbJAVACODESTYLE.TabIndex = 0
        Me.cmbJAVACODESTYLE.Text = "cmbJAVACODESTYLE"
        '
        'chkS_DEVELOP
        '
        Me.chkS_DEVELOP.Location = New System.Drawing.Point(64, 32)
        Me.chkS_DEVELOP.Name = "chkS_DEVELOP"
        Me.chkS_DEVELOP.Size = New System.Drawing.Size(128, 24)
        Me.chkS_DEVELOP.TabIndex = 1
        Me.chkS_DEVELOP.Text = "S_DEVELOP"
        '
        'cmbJAVACOMMENTSTYLE
        '
        Me.cmbJAVACOMMENTSTYLE.Items.AddRange(New Object() {"As XML-Comment ( <!-- ) [Modifies internal comments to <!== ]", "As Attribute (htmlenc) ", "Eliminate JSP Comments from source"})
        Me.cmbJAVACOMMENTSTYLE.Location = New System.Drawing.Point(248, 80)
        Me.cmbJAVACOMMENTSTYLE.Name = "cmbJAVACOMMENTSTYLE"
        Me.cmbJAVACOMMENTSTYLE.Size = New System.Drawing.Size(96, 21)
        Me.cmbJAVACOMMENTSTYLE.TabIndex = 2
        Me.cmbJAVACOMMENTSTYLE.Text = "ComboBox1"
        '
        'chkRETAINTAGLIB
        '
        Me.chkRETAINTAGLIB.Location = New System.Drawing.Point(248, 16)
        Me.chkRETAINTAGLIB.Name = "chkRETAINTAGLIB"
        Me.chkRETAINTAGLIB.Size = New System.Drawing.Size(96, 24)
        Me.chkRETAINTAGLIB.TabIndex = 3
        Me.chkRETAINTAGLIB.Text = "Retain Taglib"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(128, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Java Code Style"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(128, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Java Comment Style"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkRETAINTAGLIB)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cmbJAVACOMMENTSTYLE)
        Me.GroupBox1.Controls.Add(Me.cmbJAVACODESTYLE)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 112)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = True
        Me.GroupBox1.Text = "Preferred JSP Notation"
        '
        'cmbJSPRETENTION
        '
        Me.cmbJSPRETENTION.Items.AddRange(New Object() {"Keep JSP with HTML-Tags", "Keep JSP with body/head ", "Store as comment", "Mixed mode (Safe) "})
        Me.cmbJSPRETENTION.Location = New System.Drawing.Point(144, 200)
        Me.cmbJSPRETENTION.Name = "cmbJSPRETENTION"
        Me.cmbJSPRETENTION.Size = New System.Drawing.Size(96, 21)
        Me.cmbJSPRETENTION.TabIndex = 7
        Me.cmbJSPRETENTION.Text = "ComboBox1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Invisible Tag Stability"
        '
        'cmbBIRETENTION
        '
        Me.cmbBIRETENTION.Items.AddRange(New Object() {"Move towards Body/Head (Safest) ", "Mixed mode (Safer) ", "Store as Comment", "Keep at Source positiong (removed with HTML-Tags)"})
        Me.cmbBIRETENTION.Location = New System.Drawing.Point(144, 240)
        Me.cmbBIRETENTION.Name = "cmbBIRETENTION"
        Me.cmbBIRETENTION.Size = New System.Drawing.Size(96, 21)
        Me.cmbBIRETENTION.TabIndex = 9
        Me.cmbBIRETENTION.Text = "DATAPROV"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 248)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "BI-Invisible Tag Location"
        '
        'ctlSettingConversion
        '
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbBIRETENTION)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbJSPRETENTION)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkS_DEVELOP)
        Me.Name = "ctlSettingConversion"
        Me.Size = New System.Drawing.Size(480, 296)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
