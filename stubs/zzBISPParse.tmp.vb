Namespace com.sap.bi.et.wad.bispparse
    Public Class BISPParseMain
        Public Enum ParseResults
            Ok
            OkWithWarnings
            [ERROR]
        End Enum
        Public Function Main(ByVal n As String, ByVal r As IO.TextReader, ByVal w As IO.TextWriter, ByVal x As Object, ByVal c As Config) As Integer
            w.Write(r.ReadToEnd())
            c.errxml.LoadXml("<errors/>")
            Return 0
        End Function
    End Class
    Public Enum TagTypes
        NoEndAllowed
    End Enum
    Public Class Config
        Public Delegate Function DelegGetText(ByVal a As String, ByVal b As String, ByVal c As String) As String
        Public mDelegGetText As DelegGetText
        Public RetainAttributeCasing, RetainTagCasing, KeepAttributeCasing, KeepTagCasing, FixKnownAttributeCasing, FixKnownTagCasing, TidyMark, xHTML, ImgNotInline, SpaceGTIndicatesEmpty, SAPDiscardDocTypeNodes, SuppressKnownCustomTagWarning, CheckPrefixTags As Boolean
        Public CustomTags As New List(Of CustomTag)
        Public errxml As New Xml.XmlDocument
        Public Class CustomTag
            Public Sub New(ByVal t As TagTypes, ByVal s As String)
            End Sub
        End Class
    End Class
    Public Class WADHTMLEntities
        Public Shared Function CleanseParseInputRTFFromConversion(ByVal s As String) As String
            Return s
        End Function
        Public Shared Function CleanseParseOutput(ByVal s As String) As String
            Return s
        End Function
        Public Shared Function RemoveDoubleTitleIfOneIsEmpty(ByVal s As String) As String
            Return s
        End Function
    End Class
End Namespace
