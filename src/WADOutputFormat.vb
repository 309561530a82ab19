' Maps each output format a user can pick when saving to its file-dialog label, file extension,
' text encoding and output converter, and writes converted text to disk. The per-format data lives
' in shared parallel arrays indexed by the format's numeric value. The default format is loaded
' from the registry when the class is first used and written back whenever it is changed.
Option Strict On
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExSB
Imports com.sap.bi.et.common.appl

Public Class WADOutputFormat
    ' Attribues ---------------------------
    Private Shared smOutputConverterEnums() As WADConverterFactory.EnumWADOutputConversions = _
        New WADConverterFactory.EnumWADOutputConversions() {WADConverterFactory.EnumWADOutputConversions.NOOP, _
                                                            WADConverterFactory.EnumWADOutputConversions.NOOP}
    Private Shared smDropDownStrings() As String = New String() {"Bisp (UTF-8) ", "Bisp (Local Encoding) "}
    Private Shared smFileExtensions() As String = New String() {".bisp", ".bisp"}
    ''' <summary>
    ''' Encoding.Default is the platform's default encoding and backs the local-encoding entry.
    ''' </summary>
    Private Shared smEncoding() As System.Text.Encoding = New System.Text.Encoding() {System.Text.Encoding.UTF8, System.Text.Encoding.Default}

    Enum EnumFormats
        BISPUTF8 = 0
        BISPLENC = 1
        HTMLUTF8 = 2
        JSP11UTF8 = 3
        JSP11LENC = 4
        BW3xUTF8 = 5
        BW3xLENC = 6
        HTMLLENC = 8
    End Enum

    Private mValue As EnumFormats
    Private Shared sDefaultOutputFormat As EnumFormats = EnumFormats.BISPUTF8

    ' Constructors & Destructors ----------
    Sub New(ByVal iEnumFormat As EnumFormats)
        mValue = iEnumFormat
    End Sub

    ' Methods -----------------------------
    ' ------------------------------
    ' public
    ' ------------------------------
    Public Shared Function FileExtension(ByVal iEnumFormat As EnumFormats) As String
        ' Looks up by the enum's integer value, so the format must have a slot in the arrays.
        Return smFileExtensions(CInt(iEnumFormat))
    End Function

    Public Shared Function FilterString(ByVal iEnumFormat As EnumFormats) As String
        Return smDropDownStrings(CInt(iEnumFormat))
    End Function

    ''' <summary>
    ''' Builds a FileDialog.Filter string of label|pattern pairs, e.g. "Bisp (UTF-8) |*.bisp|Bisp
    ''' (Local Encoding) |*.bisp".
    ''' </summary>
    Public Shared Overloads Function FilterStrings() As String

        Dim lFilter As String = ""
        Dim x As Integer

        For x = 0 To smFileExtensions.Length - 1

            If x = 0 Then
                lFilter = smDropDownStrings(x) & "|*" & smFileExtensions(x)
            Else
                lFilter &= "|" & smDropDownStrings(x) & "|*" & smFileExtensions(x)
            End If

        Next

        Return lFilter

    End Function

    Public Shared Function GetOutputConverterEnum(ByVal iEnumFormat As EnumFormats) As WADConverterFactory.EnumWADOutputConversions
        Return smOutputConverterEnums(CInt(iEnumFormat))
    End Function

    Public Shared Function FilterIndex(ByVal iEnumFormat As EnumFormats) As Integer
        Return CInt(iEnumFormat)
    End Function

    Public Shared Function FilterIndex2OutputFormat(ByVal iInteger As Integer) As EnumFormats
        ' Guards the cast: 8 gives HTMLLENC, while 7 or -1 is not a defined value and falls back
        ' to BISPUTF8.
        If System.Enum.IsDefined(GetType(EnumFormats), iInteger) Then
            Return CType(iInteger, EnumFormats)
        End If
        Return EnumFormats.BISPUTF8
    End Function

    Public Shared Function ConvertToFile(ByVal iEnumFormat As EnumFormats, _
          ByVal iStr As String, ByVal iFullFileName As String) As Boolean

        Dim lStrOut As String = Nothing
        ' The text first goes through the format's output converter, and if that reports failure,
        ' nothing is written and False is returned.
        If Not WADConverterFactory.OutputConvert(GetOutputConverterEnum(iEnumFormat), iStr, lStrOut) Then
            Return False
        End If

        Try
            ' Append is False, so an existing file is overwritten.
            ' Using closes the file also when Write throws, for example on a full disk.
            Using lstr As System.IO.TextWriter = New System.IO.StreamWriter(iFullFileName, False, smEncoding(CInt(iEnumFormat)))

                lstr.Write(lStrOut)
            End Using
        Catch e As System.IO.DirectoryNotFoundException
            ' DirectoryNotFoundException and PathTooLongException derive from IOException, so they
            ' must be caught before it; every handler posts a file-IO status bar message naming
            ' the path and returns False.
            BExSBMgr.SetSBMessage(New BExSBMsgFileIOError(iFullFileName, e))
            Return False
        Catch e As System.IO.PathTooLongException
            BExSBMgr.SetSBMessage(New BExSBMsgFileIOError(iFullFileName, e))
            Return False
        Catch e As System.IO.IOException
            BExSBMgr.SetSBMessage(New BExSBMsgFileIOError(iFullFileName, e))
            Return False
        Catch e As System.UnauthorizedAccessException
            BExSBMgr.SetSBMessage(New BExSBMsgFileIOError(iFullFileName, e))
            Return False
        Catch e As Exception
            ' A debug failure is raised before the message only for exceptions outside the file-IO
            ' types above.
            Log.Debug.Fail("IO EX ", "")
            BExSBMgr.SetSBMessage(New BExSBMsgFileIOError(iFullFileName, e))
            Return False
        End Try
        Return True
    End Function

    Public Shared Property DefaultOutputFormat() As EnumFormats
        Get
            Return sDefaultOutputFormat
        End Get
        Set(ByVal Value As EnumFormats)
            sDefaultOutputFormat = Value
            ' The setter persists the value under WAD/OUTPUTFORMAT, the same key the shared
            ' constructor reads.
            BExRegistryServices.RegistrySetInt("WAD", "OUTPUTFORMAT", CType(Value, Integer))
        End Set
    End Property

    Shared Sub New()
        Try
            ' The third argument 0 corresponds to BISPUTF8, and CType does not check the integer
            ' against the enum, so any stored number is kept as the format. Any exception from the
            ' read falls back to BISPUTF8.
            sDefaultOutputFormat = CType(BExRegistryServices.RegistryGetInt("WAD", "OUTPUTFORMAT", 0), EnumFormats)
        Catch
            sDefaultOutputFormat = EnumFormats.BISPUTF8
        End Try
    End Sub

End Class
