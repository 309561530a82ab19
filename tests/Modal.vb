Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows a test opens: every 100 ms the timer hands each open form that was
''' not open when it started to the answer, which closes it or works in it.
''' </summary>
Public Class Modal
    Implements IDisposable

    Private ReadOnly mTimer As New Timer()
    Private ReadOnly mBefore As New List(Of Form)()
    Private ReadOnly mAnswer As Action(Of Form)
    Public ReadOnly Seen As New List(Of String)()

    Public Sub New(ByVal iAnswer As Action(Of Form))
        mAnswer = iAnswer
        For Each lForm As Form In Application.OpenForms
            mBefore.Add(lForm)
        Next
        mTimer.Interval = 100
        AddHandler mTimer.Tick, AddressOf Tick
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' Closes every new window with iResult.
    ''' </summary>
    Public Shared Function Closing(ByVal iResult As DialogResult) As Modal
        Return New Modal(Sub(f) f.DialogResult = iResult)
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each lForm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If Not mBefore.Contains(lForm) AndAlso lForm.Visible AndAlso lForm.Modal Then
                mBefore.Add(lForm)
                Seen.Add(lForm.Text & ": " & MessageText(lForm))
                mAnswer(lForm)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The text of a message box, from its labels or its painted message field.
    ''' </summary>
    Private Shared Function MessageText(ByVal iForm As Form) As String
        Dim lField As FieldInfo = iForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If lField IsNot Nothing Then Return CStr(lField.GetValue(iForm))
        Return ""
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Stop()
        mTimer.Dispose()
    End Sub
End Class
