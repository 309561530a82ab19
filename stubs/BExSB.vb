' Stand-in for the host program's status bar messages (namespace com.sap.bi.et.common.BExSB):
' the last message is kept and written to System.Diagnostics.Trace.
Namespace com.sap.bi.et.common.BExSB

    Public Class BExSBMsg
        Public Enum EnumBEXSBState
            Info
            Warning
            [Error]
        End Enum

        Public Enum EnumBEXSBFocusBehaviour
            None
        End Enum

        Public ReadOnly State As EnumBEXSBState
        Public ReadOnly Text As String

        Public Sub New(ByVal iState As EnumBEXSBState, ByVal iText As String)
            State = iState
            Text = iText
        End Sub
    End Class

    Public Class BExSBMsgFileIOError
        Inherits BExSBMsg

        Public Sub New(ByVal iFileName As String, ByVal iException As System.Exception)
            MyBase.New(EnumBEXSBState.Error, iFileName & ": " & iException.Message)
        End Sub
    End Class

    Public Class BExSBMgr
        Public Shared LastMessage As BExSBMsg

        Public Shared Sub SetSBMessage(ByVal iMsg As BExSBMsg)
            LastMessage = iMsg
            System.Diagnostics.Trace.WriteLine(iMsg.Text, "StatusBar " & iMsg.State.ToString())
        End Sub

        Public Shared Sub SetStatusBarWAD(ByVal iState As BExSBMsg.EnumBEXSBState, ByVal iText As String, ByVal iFocus As BExSBMsg.EnumBEXSBFocusBehaviour)
            SetSBMessage(New BExSBMsg(iState, iText))
        End Sub
    End Class

End Namespace
