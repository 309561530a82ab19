' Stand-in for the host program's diff window (namespace com.sap.bi.et.common.BExDiffViewer):
' three texts side by side, the lines that differ marked, the comparison handed on to DiffPlex.
Imports DiffPlex

Namespace com.sap.bi.et.common.BExDiffViewer

    Public Class frmDiff
        Inherits Form

        Private ReadOnly mOrig As New RichTextBox()
        Private ReadOnly mParse As New RichTextBox()
        Private ReadOnly mEdit As New RichTextBox()

        Public Sub New()
            Me.Size = New Size(1000, 600)
            Dim lTable As New TableLayoutPanel()
            lTable.Dock = DockStyle.Fill
            lTable.ColumnCount = 3
            lTable.RowCount = 2
            lTable.RowStyles.Add(New RowStyle(SizeType.AutoSize))
            lTable.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            Dim lCol As Integer = 0
            For Each lPair As KeyValuePair(Of String, RichTextBox) In New KeyValuePair(Of String, RichTextBox)() { _
                    New KeyValuePair(Of String, RichTextBox)("Original", mOrig), _
                    New KeyValuePair(Of String, RichTextBox)("Result", mParse), _
                    New KeyValuePair(Of String, RichTextBox)("Edited", mEdit)}
                lTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.3!))
                Dim lLabel As New Label()
                lLabel.Text = lPair.Key
                lLabel.AutoSize = True
                lPair.Value.Dock = DockStyle.Fill
                lPair.Value.ReadOnly = True
                lPair.Value.WordWrap = False
                lTable.Controls.Add(lLabel, lCol, 0)
                lTable.Controls.Add(lPair.Value, lCol, 1)
                lCol += 1
            Next
            Me.Controls.Add(lTable)
        End Sub

        Public Property TextOrig() As String
            Get
                Return mOrig.Text
            End Get
            Set(ByVal Value As String)
                mOrig.Text = Value
            End Set
        End Property

        Public Property TextParse() As String
            Get
                Return mParse.Text
            End Get
            Set(ByVal Value As String)
                mParse.Text = Value
            End Set
        End Property

        Public Property TextEdit() As String
            Get
                Return mEdit.Text
            End Get
            Set(ByVal Value As String)
                mEdit.Text = Value
            End Set
        End Property

        Private mDiffAsked As Boolean

        ''' <summary>
        ''' Colors red the lines of the original that the result lacks, and the lines of the
        ''' result and the edited text that the text before them lacks. Mono's text boxes drop
        ''' colors set before their window exists, so until then the marking waits for Shown.
        ''' </summary>
        Public Sub Diff()
            mDiffAsked = True
            If Not mOrig.IsHandleCreated Then Return
            For Each lBox As RichTextBox In New RichTextBox() {mOrig, mParse, mEdit}
                lBox.SelectAll()
                lBox.SelectionColor = lBox.ForeColor
            Next
            Mark(mOrig, mParse)
            Mark(mParse, mEdit)
            For Each lBox As RichTextBox In New RichTextBox() {mOrig, mParse, mEdit}
                lBox.Select(0, 0)
            Next
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            If mDiffAsked Then Diff()
        End Sub

        Private Shared Sub Mark(ByVal iOld As RichTextBox, ByVal iNew As RichTextBox)
            Dim lResult As Model.DiffResult = Differ.Instance.CreateLineDiffs(iOld.Text, iNew.Text, False)
            For Each lBlock As Model.DiffBlock In lResult.DiffBlocks
                MarkLines(iOld, lBlock.DeleteStartA, lBlock.DeleteCountA)
                MarkLines(iNew, lBlock.InsertStartB, lBlock.InsertCountB)
            Next
        End Sub

        Private Shared Sub MarkLines(ByVal iBox As RichTextBox, ByVal iFirst As Integer, ByVal iCount As Integer)
            For i As Integer = iFirst To iFirst + iCount - 1
                If i < iBox.Lines.Length Then
                    iBox.Select(iBox.GetFirstCharIndexFromLine(i), iBox.Lines(i).Length)
                    iBox.SelectionColor = Color.Red
                End If
            Next
        End Sub

    End Class

End Namespace
