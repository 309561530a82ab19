' Stand-in for the host program's application services (namespace com.sap.bi.et.common.appl):
' the log, which writes to System.Diagnostics.Trace, and the server-call state marker.
Namespace com.sap.bi.et.common.appl

    Public Class Log

        Public Enum Level
            Other
            Warning
            Fatal
        End Enum

        Public Shared Sub Push(ByVal iText As String)
            System.Diagnostics.Trace.WriteLine(iText, "Log")
        End Sub

        Public Shared Sub Push(ByVal iLevel As Level, ByVal iText As String, ByVal iContext As Object)
            System.Diagnostics.Trace.WriteLine(iText, "Log " & iLevel.ToString())
        End Sub

        Public Class Debug
            Public Shared Sub Assert(ByVal iCondition As Boolean, ByVal iText As String, Optional ByVal iDetail As String = "")
                If Not iCondition Then Fail(iText, iDetail)
            End Sub

            Public Shared Sub Fail(ByVal iText As String, Optional ByVal iDetail As String = "")
                System.Diagnostics.Trace.WriteLine(iText & " " & iDetail, "Fail")
            End Sub

            Public Shared Sub Exception(ByVal iText As String, ByVal iException As System.Exception)
                System.Diagnostics.Trace.WriteLine(iText & " " & iException.ToString(), "Exception")
            End Sub

            Public Shared Sub Exception(ByVal iException As System.Exception, ByVal iContext As Object)
                System.Diagnostics.Trace.WriteLine(iException.ToString(), "Exception")
            End Sub
        End Class

        Public Class Trace
            Public Shared Sub Assert(ByVal iCondition As Boolean, ByVal iText As String)
                If Not iCondition Then Fail(iText, "")
            End Sub

            Public Shared Sub Fail(ByVal iText As String, ByVal iDetail As String)
                System.Diagnostics.Trace.WriteLine(iText & " " & iDetail, "Fail")
            End Sub

            Public Shared Sub Exception(ByVal iException As System.Exception, ByVal iText As String)
                System.Diagnostics.Trace.WriteLine(iText & " " & iException.ToString(), "Exception")
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' Marks the time a call to the backend is running.
    ''' </summary>
    Public Class State
        Public Shared Sub ServerCall(ByVal iFunction As String, Optional ByVal iContext As Object = Nothing)
            System.Diagnostics.Trace.WriteLine(iFunction, "ServerCall")
        End Sub

        Public Shared Sub Free()
        End Sub
    End Class

End Namespace
