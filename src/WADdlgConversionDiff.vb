''' <summary>
''' Shows the original, the parser's result and the edited text side by side. OK (result 1)
''' accepts the parser's result; Cancel keeps the edited text.
''' </summary>
Public Class WADdlgConversionDiff
    Inherits com.sap.bi.et.common.BExDiffViewer.frmDiff

    ''' <summary>
    ''' With RightToLeft flow, Cancel, added first, sits at the right edge and Accept sits to its
    ''' left. Each button's DialogResult closes a modal dialog with that result. AcceptButton and
    ''' CancelButton also map Enter and Escape to them. WADText takes a text key and a default text.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim lButtons As New FlowLayoutPanel
        lButtons.Dock = DockStyle.Bottom
        lButtons.FlowDirection = FlowDirection.RightToLeft
        lButtons.AutoSize = True
        Dim lCancel As New Button
        lCancel.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("X43", "Cancel")
        lCancel.DialogResult = DialogResult.Cancel
        Dim lOK As New Button
        lOK.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("X44", "Accept")
        lOK.DialogResult = DialogResult.OK
        lButtons.Controls.AddRange(New Control() {lCancel, lOK})
        Me.Controls.Add(lButtons)
        Me.AcceptButton = lOK
        Me.CancelButton = lCancel
        Me.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("X45", "Compare the converted text")
    End Sub

    ''' <summary>
    ''' sEdit, sParse and sOrig only pass through to the base window's three texts.
    ''' </summary>
    Public Property sEdit() As String
        Get
            Return Me.TextEdit
        End Get
        Set(ByVal Value As String)
            Me.TextEdit = Value
        End Set
    End Property

    Public Property sParse() As String
        Get
            Return Me.TextParse
        End Get
        Set(ByVal Value As String)
            Me.TextParse = Value
        End Set
    End Property

    Public Property sOrig() As String
        Get
            Return Me.TextOrig
        End Get
        Set(ByVal Value As String)
            Me.TextOrig = Value
        End Set
    End Property

    ''' <summary>
    ''' Diff runs before the base load handling, so all three texts must be set before the dialog is
    ''' shown.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Me.Diff()
        MyBase.OnLoad(e)
    End Sub

End Class
