' Stand-in for the host program's common services (namespace com.sap.bi.et.common): tracing,
' text, escaping, file and registry services, the text pool, GUIDs, dialog setup and the shared
' image list (blank placeholder images).
Imports System.IO

Namespace com.sap.bi.et.common

    Public Class BExTrace
        ''' <summary>
        ''' Batch tracing: when it traces errors, the conversion runs without asking anyone.
        ''' </summary>
        Public Shared TrcBatch As New TraceSwitch("TrcBatch", "Batch conversion")
        Public Shared TrcApp As New TraceSwitch("TrcApp", "Application trace")

        Public Shared Sub Write(ByVal iText As String)
            System.Diagnostics.Trace.Write(iText)
        End Sub

        Public Shared Sub WriteLineNumber(ByVal iText As String, ByVal iLevel As TraceLevel)
            System.Diagnostics.Trace.WriteLine(iText, iLevel.ToString())
        End Sub
    End Class

    Public Class BExTextServices
        ''' <summary>
        ''' Line counts from 0, the column from 1. False when the index is outside the text.
        ''' </summary>
        Public Shared Function Index2LinePos(ByVal iText As String, ByVal iIndex As Integer, ByRef oLine As Integer, ByRef oPos As Integer) As Boolean
            If iText Is Nothing OrElse iIndex < 0 OrElse iIndex > iText.Length Then Return False
            Dim lLineStart As Integer = iText.LastIndexOf(vbLf, Math.Max(iIndex - 1, 0), StringComparison.Ordinal)
            If iIndex = 0 Then lLineStart = -1
            oLine = 0
            For i As Integer = 0 To lLineStart
                If iText(i) = vbLf Then oLine += 1
            Next
            oPos = iIndex - lLineStart
            Return True
        End Function

        ''' <summary>
        ''' Line and column count from 1. Returns -1 when the column lies past its line and the
        ''' text length when the line lies past the text.
        ''' </summary>
        Public Shared Function CalcIndexFromLinePos(ByVal iText As String, ByVal iLine As Integer, ByVal iCol As Integer) As Integer
            Dim lStart As Integer = 0
            For i As Integer = 2 To iLine
                lStart = iText.IndexOf(vbLf, lStart, StringComparison.Ordinal)
                If lStart < 0 Then Return iText.Length
                lStart += 1
            Next
            Dim lEnd As Integer = iText.IndexOf(vbLf, lStart, StringComparison.Ordinal)
            If lEnd < 0 Then lEnd = iText.Length
            If iCol < 1 OrElse lStart + iCol - 1 > lEnd Then Return -1
            Return lStart + iCol - 1
        End Function
    End Class

    Public Class EscapingServices
        Public Shared Function HTMLEncode(ByVal iText As String) As String
            Return System.Net.WebUtility.HtmlEncode(iText)
        End Function

        ''' <summary>
        ''' Encodes the text as UTF-7.
        ''' </summary>
        Public Shared Function EncStringUTF7(ByVal iText As String) As String
#Disable Warning SYSLIB0001
            Return System.Text.Encoding.ASCII.GetString(System.Text.Encoding.UTF7.GetBytes(iText))
#Enable Warning SYSLIB0001
        End Function

        Public Shared Function DecUTF8ByteArrayToString(ByVal iBytes As Byte()) As String
            Return System.Text.Encoding.UTF8.GetString(iBytes)
        End Function
    End Class

    Public Class BExFileServices
        ''' <summary>
        ''' The root folder of all trace folders, ending with a separator.
        ''' </summary>
        Public Shared ReadOnly Property GetTraceDirFullRoot() As String
            Get
                Dim lDir As String = Path.Combine(Path.GetTempPath(), "WADTrace") & Path.DirectorySeparatorChar
                Directory.CreateDirectory(lDir)
                Return lDir
            End Get
        End Property

        ''' <summary>
        ''' Creates a new folder below the trace root, named after iName, and returns its path
        ''' relative to the root, ending with a separator: the root, a separator and this path
        ''' name the folder, and StringToFile takes file names relative to the root.
        ''' </summary>
        Public Shared Function GetUniqueTraceDir(ByVal iName As String) As String
            Dim lBase As String = iName & "_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
            Dim lDir As String = lBase
            Dim i As Integer = 1
            While Directory.Exists(GetTraceDirFullRoot & lDir)
                i += 1
                lDir = lBase & "_" & i.ToString()
            End While
            Directory.CreateDirectory(GetTraceDirFullRoot & lDir)
            Return lDir & Path.DirectorySeparatorChar
        End Function

        ''' <summary>
        ''' Writes a trace file; a relative name is taken below the trace root.
        ''' </summary>
        Public Shared Sub StringToFile(ByVal iFileName As String, ByVal iContent As String)
            File.WriteAllText(Path.Combine(GetTraceDirFullRoot, iFileName), iContent)
        End Sub

        Public Shared Sub StringToFileFN(ByVal iFileName As String, ByVal iContent As String)
            File.WriteAllText(iFileName, iContent)
        End Sub

        Public Shared Function FileExists(ByVal iFileName As String) As Boolean
            Return File.Exists(iFileName)
        End Function

        Public Shared Function FileToString(ByVal iFileName As String) As String
            Return File.ReadAllText(iFileName)
        End Function

        Public Shared ReadOnly Property GetTempFileNameFN() As String
            Get
                Return Path.GetTempFileName()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Values below HKEY_CURRENT_USER\Software\&lt;section&gt;.
    ''' </summary>
    Public Class BExRegistryServices
        Public Shared Sub RegistrySetInt(ByVal iSection As String, ByVal iKey As String, ByVal iValue As Integer)
            Using lKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & iSection)
                lKey.SetValue(iKey, iValue, Microsoft.Win32.RegistryValueKind.DWord)
            End Using
        End Sub

        Public Shared Function RegistryGetInt(ByVal iSection As String, ByVal iKey As String, ByVal iDefault As Integer) As Integer
            Return CInt(RegistryGet(iSection, iKey, iDefault))
        End Function

        Public Shared Function RegistryGet(ByVal iSection As String, ByVal iKey As String, ByVal iDefault As String) As String
            Return CStr(RegistryGet(iSection, iKey, CObj(iDefault)))
        End Function

        Private Shared Function RegistryGet(ByVal iSection As String, ByVal iKey As String, ByVal iDefault As Object) As Object
            Using lKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & iSection)
                If lKey Is Nothing Then Return iDefault
                Return lKey.GetValue(iKey, iDefault)
            End Using
        End Function
    End Class

    Public Class BExXThree
        ''' <summary>
        ''' The page a browser shows when the real page could not be made.
        ''' </summary>
        Public Shared Function ErrorURL() As String
            Return "about:blank"
        End Function
    End Class

    Public Class BExTextPool
        ''' <summary>
        ''' The host's message texts are not to be had: the default text is the message.
        ''' </summary>
        Public Shared Function BWMessage(ByVal iMsgClass As String, ByVal iKey As String, ByVal iDefault As String, ByVal iShowKey As Boolean, ByVal iArgs As Object) As String
            Return iDefault
        End Function
    End Class

    Public Class BExGlobal
        ''' <summary>
        ''' The host's common setup of a dialog (help, layout); the plain control needs none.
        ''' </summary>
        Public Shared Sub InitDialog(ByVal iControl As Control, ByVal iHelp As Object, ByVal i1 As Boolean, ByVal i2 As Boolean, ByVal i3 As Boolean, ByVal i4 As Boolean)
        End Sub
    End Class

    Public Class BExGUID
        ''' <summary>
        ''' A new GUID as 25 characters.
        ''' </summary>
        Public Shared ReadOnly Property GetGuid25() As String
            Get
                Return Guid.NewGuid().ToString("N").Substring(0, 25).ToUpperInvariant()
            End Get
        End Property
    End Class

    Public Class BExSharedImageList
        Public Enum enumSmallImageList
            NoOp = 41
            UnknownCommand = 70
            Source_Rewind = 118
            RunToCursor = 525
            IntermediateOrLoadingProgess = 528
            Error_ = 529
        End Enum

        Private Shared mSmallImageList As ImageList

        ''' <summary>
        ''' 530 blank 16x16 images, so every index that the callers set exists.
        ''' </summary>
        Public Shared ReadOnly Property SmallImageList() As ImageList
            Get
                If mSmallImageList Is Nothing Then
                    mSmallImageList = New ImageList()
                    Dim lBlank As New Bitmap(16, 16)
                    For i As Integer = 0 To 529
                        mSmallImageList.Images.Add(lBlank)
                    Next
                End If
                Return mSmallImageList
            End Get
        End Property
    End Class

End Namespace
