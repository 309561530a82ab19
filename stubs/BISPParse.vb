' Stand-in for the host program's HTML/XHTML parser (com.sap.bi.et.wad.bispparse), which cannot be
' had. It keeps only the members that WADctlConversionEditViewRTF.ParseItRTF calls and hands on to
' HtmlAgilityPack for the parsing; the tree HtmlAgilityPack builds is then written out as XML here.
'
' BISPParseMain.Main reads HTML from the input and writes it as well-formed XML (XHTML) to the
' output: a single root element, no XML declaration. Tag and attribute names keep their case when
' the Config asks for it, prefixes (bi:, jsp:, ...) are written as they stand and no xmlns is
' invented, unquoted attributes get quotes, valueless attributes get their name as value, void and
' self-closed elements are written as empty elements, unclosed elements get an end tag after their
' content, comments outside the root element are moved into it, and text, attribute values and
' comments are escaped for XML.
'
' Error document, left in Config.errxml after every call of Main:
'
'   <parseresult template="NAME" result="Ok|OkWithWarnings|ERROR">
'     <error severity="warning|error" line="3" col="5" tag="td" code="tag-not-closed">message</error>
'     ...
'   </parseresult>
'
'   template  the templateName given to Main.
'   result    the name of the ParseResults value that Main returns.
'   error     one row per repair or problem, sorted by line and col. There are no other elements.
'     severity  "warning" for a repair that keeps the page's meaning, "error" for a problem that
'               leaves no sensible document.
'     line, col 1-based position in the input text of the tag, attribute or character concerned;
'               "0" when there is no position (whole document). For code not-wellformed they are
'               the position in the output text instead.
'     tag       the element name concerned as written in the input, "" when there is none.
'     code      one of the codes below; the text is the message, read through Config.mDelegGetText
'               with class "BISPPARSE", the code as key and the English text as default.
'
'   code                   severity  meaning
'   empty-input            error     the input holds nothing but white space
'   no-root                error     the input holds no element
'   several-roots          error     a second element outside the root element
'   text-outside-root      error     text outside the root element
'   tag-bad-name           error     a tag name that is no XML name; the tag was left out
'   undeclared-prefix      error     a prefix without xmlns declaration (once per prefix)
'   not-wellformed         error     the output still fails XmlDocument.LoadXml (only looked at
'                                    when there is no other error)
'   parser-exception       error     the parser failed
'   tag-not-closed         warning   an element without end tag, closed after its content
'   custom-tag-not-closed  warning   a custom tag without end tag, written as empty element (only
'                                    when SuppressKnownCustomTagWarning is False)
'   end-tag-not-opened     warning   an end tag without start tag, dropped
'   end-tag-not-required   warning   an end tag of a void element, dropped
'   end-tag-invalid        warning   an end tag in a wrong place, dropped
'   end-tag-br             warning   </br>, read as <br />
'   end-tag-case           warning   an end tag in another case than its start tag (only when tag
'                                    casing is kept)
'   unknown-prefix-tag     warning   a prefixed tag matching no Config.CustomTags entry (only when
'                                    CheckPrefixTags is True; once per tag name)
'   attribute-unquoted     warning   an attribute value without quotes, quoted
'   attribute-no-value     warning   an attribute without value, given its name as value
'   attribute-duplicate    warning   an attribute given twice, the later one dropped
'   attribute-bad-name     warning   an attribute name that is no XML name, dropped
'   entity-html            warning   an HTML named entity, written as numeric character reference
'   entity-unknown         warning   an unknown entity, its & written as &amp;
'   bare-ampersand         warning   an & that starts no entity, written as &amp;
'   char-escaped           warning   a < (or the > of ]]>) in text or attribute value, escaped
'   char-invalid           warning   a character XML does not allow, dropped
'   comment-fixed          warning   -- inside a comment, changed to - -
'   comment-moved          warning   a comment outside the root element, moved into it
'   markup-declaration     warning   a <!...> declaration XML does not allow (a DOCTYPE inside the
'                                    root element among them), written as comment
'   script-cdata           warning   script or style content that is not XML, put in a CDATA section
'   parser-message         warning   any other message of HtmlAgilityPack
'
' Return codes of Main (ParseResults as Integer): Ok when nothing had to be repaired, OkWithWarnings
' when there are warning rows only, ERROR when there is at least one error row.
'
' Config flags: Keep/RetainTagCasing and Keep/RetainAttributeCasing keep names as written,
' otherwise they are written in lower case. FixKnownTagCasing silences end-tag-case for plain
' (unprefixed) HTML tags. SAPDiscardDocTypeNodes drops a DOCTYPE, which is otherwise written as it
' stands before the root element. SuppressKnownCustomTagWarning and CheckPrefixTags work as told above. TidyMark, xHTML,
' ImgNotInline, SpaceGTIndicatesEmpty and FixKnownAttributeCasing are accepted but change nothing:
' the output is always XHTML and never carries a generator mark.

Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports HAP = HtmlAgilityPack

Namespace com.sap.bi.et.wad.bispparse

    ''' <summary>Kinds of custom tags.</summary>
    Public Enum TagTypes
        ''' <summary>The tag may stand without end tag; it is then written as an empty element.</summary>
        NoEndAllowed
    End Enum

    ''' <summary>Settings for one call of BISPParseMain.Main; errxml holds its messages afterwards.</summary>
    Public Class Config

        Public Delegate Function DelegGetText(ByVal msgClass As String, ByVal key As String, ByVal [default] As String) As String

        ''' <summary>Gives the message texts; the English default is used when it is not set.</summary>
        Public mDelegGetText As DelegGetText

        Public Property RetainAttributeCasing As Boolean
        Public Property RetainTagCasing As Boolean
        Public Property KeepAttributeCasing As Boolean
        Public Property KeepTagCasing As Boolean
        Public Property FixKnownAttributeCasing As Boolean
        Public Property FixKnownTagCasing As Boolean
        Public Property TidyMark As Boolean
        Public Property xHTML As Boolean
        Public Property ImgNotInline As Boolean
        Public Property SpaceGTIndicatesEmpty As Boolean
        Public Property SAPDiscardDocTypeNodes As Boolean
        Public Property SuppressKnownCustomTagWarning As Boolean
        Public Property CheckPrefixTags As Boolean

        ''' <summary>Tags that are known besides HTML, such as "bi:*".</summary>
        Public ReadOnly Property CustomTags As New List(Of CustomTag)

        ''' <summary>The error document of the last call of Main (format at the top of this file).</summary>
        Public errxml As New XmlDocument

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A custom tag given by its name or by a pattern ending in "*" that matches every name
        ''' starting with the part before it ("bi:*"). Names are compared without regard to case.
        ''' </summary>
        Public Class CustomTag

            Friend ReadOnly TagType As TagTypes
            Friend ReadOnly Pattern As String

            Public Sub New(ByVal iTagType As TagTypes, ByVal iPattern As String)
                TagType = iTagType
                Pattern = iPattern
            End Sub

            Friend Function Matches(ByVal iName As String) As Boolean
                If String.IsNullOrEmpty(Pattern) Then
                    Return False
                End If
                If Pattern.EndsWith("*") Then
                    Return iName.StartsWith(Pattern.Substring(0, Pattern.Length - 1), StringComparison.OrdinalIgnoreCase)
                End If
                Return String.Equals(iName, Pattern, StringComparison.OrdinalIgnoreCase)
            End Function

        End Class

    End Class

    ''' <summary>Parses HTML and writes it as XML; see the top of this file.</summary>
    Public Class BISPParseMain

        ''' <summary>The order matters: callers accept every value up to OkWithWarnings.</summary>
        Public Enum ParseResults
            Ok = 0
            OkWithWarnings = 1
            [ERROR] = 2
        End Enum

        Private Const MsgClass As String = "BISPPARSE"
        Private Const SevWarning As String = "warning"
        Private Const SevError As String = "error"

        Private Shared ReadOnly EntityRegex As New Regex("\G&(?:#([0-9]{1,7})|#[xX]([0-9a-fA-F]{1,6})|([A-Za-z][A-Za-z0-9]{0,31}));")

        ''' <summary>One row of the error document.</summary>
        Private Class ParseMessage
            Public Severity As String
            Public Code As String
            Public Line As Integer
            Public Col As Integer
            Public Tag As String
            Public Text As String
        End Class

        ' State of one call of Main.
        Private mConfig As Config
        Private mDoc As HAP.HtmlDocument
        Private mOut As StringBuilder
        Private mMessages As List(Of ParseMessage)
        Private mPrefixes As List(Of String)
        Private mReported As HashSet(Of String)
        Private mKeepTagCase As Boolean
        Private mKeepAttributeCase As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads all HTML from input, writes it as XML to output, fills config.errxml and returns a
        ''' ParseResults value. unused is ignored.
        ''' </summary>
        Public Function Main(ByVal templateName As String, ByVal input As TextReader, ByVal output As TextWriter,
                             ByVal unused As Object, ByVal config As Config) As Integer
            If config Is Nothing Then
                config = New Config
            End If
            mConfig = config
            mOut = New StringBuilder
            mMessages = New List(Of ParseMessage)
            mPrefixes = New List(Of String)
            mPrefixes.Add("xml")
            mReported = New HashSet(Of String)
            mKeepTagCase = config.KeepTagCasing OrElse config.RetainTagCasing
            mKeepAttributeCase = config.KeepAttributeCasing OrElse config.RetainAttributeCasing

            Try
                Dim lHtml As String = ""
                If input IsNot Nothing Then
                    lHtml = input.ReadToEnd()
                End If
                If lHtml.Trim().Length = 0 Then
                    AddMessage(SevError, "empty-input", 0, 0, "", "The input is empty.")
                Else
                    mDoc = New HAP.HtmlDocument
                    mDoc.OptionFixNestedTags = True
                    mDoc.OptionCheckSyntax = True
                    mDoc.OptionUseIdAttribute = False
                    mDoc.LoadHtml(lHtml)
                    AddParserErrors()
                    WriteDocument()
                    If Not mMessages.Any(Function(m) m.Severity = SevError) Then
                        CheckOutput()
                    End If
                End If
            Catch ex As Exception
                AddMessage(SevError, "parser-exception", 0, 0, "", "The parser failed: &2", ex.Message)
            End Try

            If output IsNot Nothing Then
                output.Write(mOut.ToString())
                output.Flush()
            End If

            Dim lResult As ParseResults = ParseResults.Ok
            If mMessages.Any(Function(m) m.Severity = SevError) Then
                lResult = ParseResults.ERROR
            ElseIf mMessages.Count > 0 Then
                lResult = ParseResults.OkWithWarnings
            End If
            WriteErrorDocument(templateName, lResult)
            mDoc = Nothing
            Return lResult
        End Function

#Region "Document and nodes"

        ''' <summary>
        ''' Writes the single root element. Comments and other markup outside it are moved into it,
        ''' white space outside it is dropped, further elements and text outside it are errors.
        ''' </summary>
        Private Sub WriteDocument()
            Dim lTop As HAP.HtmlNodeCollection = mDoc.DocumentNode.ChildNodes
            Dim lRoot As HAP.HtmlNode = Nothing
            For Each lNode As HAP.HtmlNode In lTop
                If lNode.NodeType = HAP.HtmlNodeType.Element Then
                    If lRoot Is Nothing Then
                        lRoot = lNode
                    Else
                        AddMessage(SevError, "several-roots", lNode, lNode.OriginalName,
                                   "Element <&1> stands outside the root element; the document must have a single root element.")
                    End If
                End If
            Next
            If lRoot Is Nothing Then
                AddMessage(SevError, "no-root", 0, 0, "", "The input holds no element that could be the root of the document.")
                Return
            End If

            ' Nodes moved into the root element, and nodes written in place before and after it.
            Dim lBefore As New List(Of HAP.HtmlNode)
            Dim lAfter As New List(Of HAP.HtmlNode)
            Dim lInPlaceBefore As New List(Of HAP.HtmlNode)
            Dim lInPlaceAfter As New List(Of HAP.HtmlNode)
            Dim lRootSeen As Boolean = False
            For Each lNode As HAP.HtmlNode In lTop
                Dim lMoved As Boolean = False
                Dim lInPlace As Boolean = False
                Select Case lNode.NodeType
                    Case HAP.HtmlNodeType.Element
                        ' Further elements are reported above; they are written in place, so the
                        ' output can still be compared with the input.
                        lInPlace = lNode IsNot lRoot
                        If lNode Is lRoot Then
                            lRootSeen = True
                        End If
                    Case HAP.HtmlNodeType.Text
                        If CType(lNode, HAP.HtmlTextNode).Text.Trim().Length > 0 Then
                            AddMessage(SevError, "text-outside-root", lNode, "", "Text stands outside the root element.")
                            lInPlace = True
                        End If
                    Case HAP.HtmlNodeType.Comment
                        Dim lText As String = CType(lNode, HAP.HtmlCommentNode).Comment
                        If IsXmlDeclaration(lText) Then
                            ' never written: the output has no XML declaration
                        ElseIf IsDocType(lText) Then
                            lInPlace = Not mConfig.SAPDiscardDocTypeNodes
                        Else
                            AddMessage(SevWarning, "comment-moved", lNode, "", "A comment outside the root element was moved into it.")
                            lMoved = True
                        End If
                End Select
                If lMoved Then
                    If lRootSeen Then
                        lAfter.Add(lNode)
                    Else
                        lBefore.Add(lNode)
                    End If
                ElseIf lInPlace Then
                    If lRootSeen Then
                        lInPlaceAfter.Add(lNode)
                    Else
                        lInPlaceBefore.Add(lNode)
                    End If
                End If
            Next

            lInPlaceBefore.ForEach(AddressOf WriteTopNode)
            WriteElement(lRoot, lBefore, lAfter)
            lInPlaceAfter.ForEach(AddressOf WriteTopNode)
        End Sub

        ''' <summary>Writes a node that stays outside the root element.</summary>
        Private Sub WriteTopNode(ByVal iNode As HAP.HtmlNode)
            If iNode.NodeType = HAP.HtmlNodeType.Comment Then
                mOut.Append(CType(iNode, HAP.HtmlCommentNode).Comment)
            Else
                WriteNode(iNode)
            End If
        End Sub

        Private Sub WriteNode(ByVal iNode As HAP.HtmlNode)
            Select Case iNode.NodeType
                Case HAP.HtmlNodeType.Element
                    WriteElement(iNode, Nothing, Nothing)
                Case HAP.HtmlNodeType.Text
                    Dim lParent As String = If(iNode.ParentNode Is Nothing, "", iNode.ParentNode.Name)
                    If lParent = "script" OrElse lParent = "style" Then
                        WriteScriptText(CType(iNode, HAP.HtmlTextNode))
                    Else
                        WriteText(CType(iNode, HAP.HtmlTextNode))
                    End If
                Case HAP.HtmlNodeType.Comment
                    WriteMarkup(CType(iNode, HAP.HtmlCommentNode))
            End Select
        End Sub

        ''' <summary>
        ''' Writes an element with its attributes and children. iBefore and iAfter are nodes moved
        ''' into it from outside the root element (Nothing for any other element).
        ''' </summary>
        Private Sub WriteElement(ByVal iNode As HAP.HtmlNode, ByVal iBefore As List(Of HAP.HtmlNode), ByVal iAfter As List(Of HAP.HtmlNode))
            Dim lOriginal As String = iNode.OriginalName
            Dim lName As String = If(mKeepTagCase, iNode.OriginalName, iNode.Name)

            If Not IsQName(lName) Then
                AddMessage(SevError, "tag-bad-name", iNode, lOriginal, "Tag name <&1> is not a valid XML name; the tag was left out.")
                WriteChildren(iNode, iBefore, iAfter)
                Return
            End If

            ' The prefixes the element declares are in scope for the element itself.
            Dim lPrefixCount As Integer = mPrefixes.Count
            For Each lAttribute As HAP.HtmlAttribute In iNode.Attributes
                If lAttribute.Name.StartsWith("xmlns:") Then
                    mPrefixes.Add(If(mKeepAttributeCase, lAttribute.OriginalName, lAttribute.Name).Substring(6))
                End If
            Next
            CheckPrefix(lName, iNode.Line, iNode.LinePosition + 1, lOriginal)

            Dim lCustom As Config.CustomTag = FindCustomTag(iNode.Name)
            If lName.Contains(":") AndAlso lCustom Is Nothing AndAlso mConfig.CheckPrefixTags _
                    AndAlso mReported.Add("tag:" & iNode.Name) Then
                AddMessage(SevWarning, "unknown-prefix-tag", iNode, lOriginal, "Prefixed tag <&1> is not one of the known custom tags.")
            End If

            mOut.Append("<").Append(lName)
            WriteAttributes(iNode, lOriginal)

            Dim lEnd As HAP.HtmlNode = iNode.EndNode
            If lEnd Is iNode Then
                ' void element, self-closed element or </br>
                If iNode.Name = "br" AndAlso mDoc.Text.Length > iNode.OuterStartIndex + 1 _
                        AndAlso mDoc.Text.Substring(iNode.OuterStartIndex, 2) = "</" Then
                    AddMessage(SevWarning, "end-tag-br", iNode, lOriginal, "End tag </br> was read as <br />.")
                End If
                mOut.Append(" />")
                WriteChildren(iNode, iBefore, iAfter)
            ElseIf lEnd Is Nothing OrElse Not String.Equals(lEnd.Name, iNode.Name, StringComparison.OrdinalIgnoreCase) Then
                ' no end tag: HtmlAgilityPack closes the element where its parent ends
                If lCustom IsNot Nothing AndAlso lCustom.TagType = TagTypes.NoEndAllowed Then
                    If Not mConfig.SuppressKnownCustomTagWarning Then
                        AddMessage(SevWarning, "custom-tag-not-closed", iNode, lOriginal,
                                   "Custom tag <&1> has no end tag; it was written as an empty element.")
                    End If
                    mOut.Append(" />")
                    WriteChildren(iNode, iBefore, iAfter)
                Else
                    AddMessage(SevWarning, "tag-not-closed", iNode, lOriginal,
                               "Element <&1> was not closed; an end tag was added after its content.")
                    mOut.Append(">")
                    WriteChildren(iNode, iBefore, iAfter)
                    mOut.Append("</").Append(lName).Append(">")
                End If
            Else
                If mKeepTagCase AndAlso lEnd.OriginalName <> iNode.OriginalName AndAlso
                        Not (mConfig.FixKnownTagCasing AndAlso Not lName.Contains(":")) Then
                    AddMessage(SevWarning, "end-tag-case", lEnd.Line, lEnd.LinePosition + 1, lOriginal,
                               "End tag </&2> differs in case from its start tag; it was written as </&1>.", lEnd.OriginalName)
                End If
                mOut.Append(">")
                WriteChildren(iNode, iBefore, iAfter)
                mOut.Append("</").Append(lName).Append(">")
            End If

            mPrefixes.RemoveRange(lPrefixCount, mPrefixes.Count - lPrefixCount)
        End Sub

        Private Sub WriteChildren(ByVal iNode As HAP.HtmlNode, ByVal iBefore As List(Of HAP.HtmlNode), ByVal iAfter As List(Of HAP.HtmlNode))
            If iBefore IsNot Nothing Then
                iBefore.ForEach(AddressOf WriteNode)
            End If
            For Each lChild As HAP.HtmlNode In iNode.ChildNodes
                WriteNode(lChild)
            Next
            If iAfter IsNot Nothing Then
                iAfter.ForEach(AddressOf WriteNode)
            End If
        End Sub

        Private Sub WriteAttributes(ByVal iNode As HAP.HtmlNode, ByVal iTag As String)
            Dim lWritten As New List(Of String)
            For Each lAttribute As HAP.HtmlAttribute In iNode.Attributes
                Dim lName As String = If(mKeepAttributeCase, lAttribute.OriginalName, lAttribute.Name)
                Dim lLine As Integer = lAttribute.Line
                Dim lCol As Integer = lAttribute.LinePosition + 1

                If Not IsQName(lName) Then
                    AddMessage(SevWarning, "attribute-bad-name", lLine, lCol, iTag,
                               "Attribute name &2 of <&1> is not a valid XML name; the attribute was dropped.", lAttribute.OriginalName)
                    Continue For
                End If
                If lWritten.Contains(lName.ToLowerInvariant()) Then
                    AddMessage(SevWarning, "attribute-duplicate", lLine, lCol, iTag,
                               "Attribute &2 of <&1> is given more than once; only the first one was kept.", lAttribute.OriginalName)
                    Continue For
                End If
                lWritten.Add(lName.ToLowerInvariant())
                If Not lName.StartsWith("xmlns:") Then
                    CheckPrefix(lName, lLine, lCol, iTag)
                End If

                Dim lValue As String = lAttribute.Value
                Dim lQuote As Char = """"c
                Select Case lAttribute.QuoteType
                    Case HAP.AttributeValueQuote.SingleQuote
                        lQuote = "'"c
                    Case HAP.AttributeValueQuote.WithoutValue
                        AddMessage(SevWarning, "attribute-no-value", lLine, lCol, iTag,
                                   "Attribute &2 of <&1> has no value; its name was given as value.", lAttribute.OriginalName)
                        lValue = lName
                    Case HAP.AttributeValueQuote.None
                        AddMessage(SevWarning, "attribute-unquoted", lLine, lCol, iTag,
                                   "The value of attribute &2 of <&1> was not quoted; quotes were added.", lAttribute.OriginalName)
                End Select
                If lValue Is Nothing Then
                    lValue = ""
                End If

                mOut.Append(" ").Append(lName).Append("=").Append(lQuote)
                mOut.Append(EscapeText(lValue, lQuote, lLine, lCol, False, iTag))
                mOut.Append(lQuote)
            Next
        End Sub

        Private Sub WriteText(ByVal iNode As HAP.HtmlTextNode)
            Dim lTag As String = If(iNode.ParentNode Is Nothing, "", iNode.ParentNode.OriginalName)
            mOut.Append(EscapeText(iNode.Text, Nothing, iNode.Line, iNode.LinePosition + 1, True, lTag))
        End Sub

        ''' <summary>
        ''' Script and style content is kept as it stands when it is already XML text (for example
        ''' a script inside a CDATA section); otherwise it is put in a CDATA section.
        ''' </summary>
        Private Sub WriteScriptText(ByVal iNode As HAP.HtmlTextNode)
            Dim lText As String = iNode.Text
            If IsXmlText(lText) Then
                mOut.Append(lText)
            Else
                AddMessage(SevWarning, "script-cdata", iNode, iNode.ParentNode.OriginalName,
                           "The content of <&1> is not well-formed XML; it was put in a CDATA section.")
                mOut.Append("<![CDATA[").Append(lText.Replace("]]>", "]]]]><![CDATA[>")).Append("]]>")
            End If
        End Sub

        ''' <summary>Writes what HtmlAgilityPack keeps as comment: comments, CDATA, DOCTYPE, PIs.</summary>
        Private Sub WriteMarkup(ByVal iNode As HAP.HtmlCommentNode)
            Dim lText As String = iNode.Comment
            Dim lTag As String = If(iNode.ParentNode Is Nothing, "", iNode.ParentNode.OriginalName)
            If lText.StartsWith("<!--") Then
                Dim lInner As String = lText.Substring(4)
                If lInner.EndsWith("-->") Then
                    lInner = lInner.Substring(0, lInner.Length - 3)
                End If
                WriteComment(lInner, iNode, lTag)
            ElseIf lText.StartsWith("<![CDATA[") OrElse (lText.StartsWith("<?") AndAlso Not IsXmlDeclaration(lText)) Then
                mOut.Append(lText)
            ElseIf IsXmlDeclaration(lText) Then
                ' never written: the output has no XML declaration
            ElseIf IsDocType(lText) AndAlso mConfig.SAPDiscardDocTypeNodes Then
                ' dropped as the Config asks
            Else
                ' Any other declaration, and a DOCTYPE inside the root element, is no XML here.
                AddMessage(SevWarning, "markup-declaration", iNode, lTag,
                           "The declaration &2 is not allowed in XML; it was written as a comment.", lText)
                Dim lInner As String = lText.Substring(2)
                If lInner.EndsWith(">") Then
                    lInner = lInner.Substring(0, lInner.Length - 1)
                End If
                WriteComment(lInner, iNode, lTag)
            End If
        End Sub

        Private Sub WriteComment(ByVal iInner As String, ByVal iNode As HAP.HtmlNode, ByVal iTag As String)
            Dim lInner As String = iInner
            While lInner.Contains("--")
                lInner = lInner.Replace("--", "- -")
            End While
            If lInner.EndsWith("-") Then
                lInner &= " "
            End If
            If lInner <> iInner Then
                AddMessage(SevWarning, "comment-fixed", iNode, iTag, "A comment held -- which XML does not allow; it was changed to - -.")
            End If
            mOut.Append("<!--").Append(lInner).Append("-->")
        End Sub

#End Region

#Region "Escaping and checks"

        ''' <summary>
        ''' Escapes text (iQuote is Nothing) or an attribute value (iQuote is its quote character)
        ''' for XML. Character and XML entity references stay, HTML named entities become numeric
        ''' references, every other &amp; becomes &amp;amp;. With iTrack the position of each message
        ''' is counted from iLine/iCol, otherwise all messages get iLine/iCol.
        ''' </summary>
        Private Function EscapeText(ByVal iText As String, ByVal iQuote As Char, ByVal iLine As Integer, ByVal iCol As Integer,
                                    ByVal iTrack As Boolean, ByVal iTag As String) As String
            Dim lResult As New StringBuilder(iText.Length + 16)
            Dim lLine As Integer = iLine
            Dim lCol As Integer = iCol
            Dim i As Integer = 0
            While i < iText.Length
                Dim c As Char = iText(i)
                Dim lLength As Integer = 1
                If c = "&"c Then
                    Dim lMatch As Match = EntityRegex.Match(iText, i)
                    If Not lMatch.Success Then
                        AddMessage(SevWarning, "bare-ampersand", lLine, lCol, iTag, "A lone & was written as &amp;.")
                        lResult.Append("&amp;")
                    Else
                        lLength = lMatch.Length
                        lResult.Append(EscapeEntity(lMatch, lLine, lCol, iTag))
                    End If
                ElseIf c = "<"c Then
                    AddMessage(SevWarning, "char-escaped", lLine, lCol, iTag, "The character &2 is not allowed here in XML; it was escaped.", "<")
                    lResult.Append("&lt;")
                ElseIf c = ">"c AndAlso iQuote = Nothing AndAlso i >= 2 AndAlso iText.Substring(i - 2, 2) = "]]" Then
                    AddMessage(SevWarning, "char-escaped", lLine, lCol, iTag, "The character &2 is not allowed here in XML; it was escaped.", ">")
                    lResult.Append("&gt;")
                ElseIf iQuote <> Nothing AndAlso c = iQuote Then
                    lResult.Append(If(c = """"c, "&quot;", "&apos;"))
                ElseIf Char.IsHighSurrogate(c) AndAlso i + 1 < iText.Length AndAlso Char.IsLowSurrogate(iText(i + 1)) Then
                    lLength = 2
                    lResult.Append(c).Append(iText(i + 1))
                ElseIf Not XmlConvert.IsXmlChar(c) Then
                    AddMessage(SevWarning, "char-invalid", lLine, lCol, iTag,
                               "The character &2 is not allowed in XML; it was dropped.", "U+" & AscW(c).ToString("X4"))
                Else
                    lResult.Append(c)
                End If
                If iTrack Then
                    For j As Integer = i To i + lLength - 1
                        If iText(j) = vbLf Then
                            lLine += 1
                            lCol = 1
                        Else
                            lCol += 1
                        End If
                    Next
                End If
                i += lLength
            End While
            Return lResult.ToString()
        End Function

        Private Function EscapeEntity(ByVal iMatch As Match, ByVal iLine As Integer, ByVal iCol As Integer, ByVal iTag As String) As String
            Dim lCode As Integer = -1
            If iMatch.Groups(1).Success Then
                lCode = Integer.Parse(iMatch.Groups(1).Value)
            ElseIf iMatch.Groups(2).Success Then
                lCode = Convert.ToInt32(iMatch.Groups(2).Value, 16)
            Else
                Dim lName As String = iMatch.Groups(3).Value
                Select Case lName
                    Case "amp", "lt", "gt", "quot", "apos"
                        Return iMatch.Value
                End Select
                If HAP.HtmlEntity.EntityValue.ContainsKey(lName) Then
                    AddMessage(SevWarning, "entity-html", iLine, iCol, iTag,
                               "The HTML entity &2 was written as a numeric character reference.", iMatch.Value)
                    Return "&#" & HAP.HtmlEntity.EntityValue(lName).ToString() & ";"
                End If
            End If
            If lCode >= 0 AndAlso IsXmlCodePoint(lCode) Then
                Return iMatch.Value
            End If
            AddMessage(SevWarning, "entity-unknown", iLine, iCol, iTag, "The entity &2 is not known; its & was written as &amp;.", iMatch.Value)
            Return "&amp;" & iMatch.Value.Substring(1)
        End Function

        Private Shared Function IsXmlCodePoint(ByVal iCode As Integer) As Boolean
            Return iCode = &H9 OrElse iCode = &HA OrElse iCode = &HD OrElse
                (iCode >= &H20 AndAlso iCode <= &HD7FF) OrElse
                (iCode >= &HE000 AndAlso iCode <= &HFFFD) OrElse
                (iCode >= &H10000 AndAlso iCode <= &H10FFFF)
        End Function

        ''' <summary>True when iText is well-formed XML content holding no elements.</summary>
        Private Shared Function IsXmlText(ByVal iText As String) As Boolean
            If iText.IndexOf("<"c) < 0 AndAlso iText.IndexOf("&"c) < 0 Then
                Return True
            End If
            Try
                Dim lDoc As New XmlDocument
                lDoc.XmlResolver = Nothing
                lDoc.LoadXml("<x>" & iText & "</x>")
                For Each lChild As XmlNode In lDoc.DocumentElement.ChildNodes
                    If lChild.NodeType = XmlNodeType.Element Then
                        Return False
                    End If
                Next
                Return True
            Catch ex As XmlException
                Return False
            End Try
        End Function

        ''' <summary>True for a name, or prefix:name, that XML accepts.</summary>
        Private Shared Function IsQName(ByVal iName As String) As Boolean
            Dim lParts As String() = iName.Split(":"c)
            If lParts.Length > 2 Then
                Return False
            End If
            For Each lPart As String In lParts
                If lPart.Length = 0 Then
                    Return False
                End If
                Try
                    XmlConvert.VerifyNCName(lPart)
                Catch ex As XmlException
                    Return False
                End Try
            Next
            Return True
        End Function

        Private Shared Function GetPrefix(ByVal iName As String) As String
            Dim lPos As Integer = iName.IndexOf(":"c)
            If lPos < 0 Then
                Return ""
            End If
            Return iName.Substring(0, lPos)
        End Function

        ''' <summary>Reports a prefix that no xmlns attribute in scope declares (once per prefix).</summary>
        Private Sub CheckPrefix(ByVal iName As String, ByVal iLine As Integer, ByVal iCol As Integer, ByVal iTag As String)
            Dim lPrefix As String = GetPrefix(iName)
            If lPrefix.Length = 0 OrElse mPrefixes.Contains(lPrefix) Then
                Return
            End If
            If mReported.Add("prefix:" & lPrefix) Then
                AddMessage(SevError, "undeclared-prefix", iLine, iCol, iTag,
                           "The prefix of &2 is not declared by an xmlns:&3 attribute.", iName, lPrefix)
            End If
        End Sub

        Private Function FindCustomTag(ByVal iName As String) As Config.CustomTag
            For Each lTag As Config.CustomTag In mConfig.CustomTags
                If lTag.Matches(iName) Then
                    Return lTag
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function IsXmlDeclaration(ByVal iText As String) As Boolean
            Return Regex.IsMatch(iText, "^<\?xml(\s|\?)", RegexOptions.IgnoreCase)
        End Function

        Private Shared Function IsDocType(ByVal iText As String) As Boolean
            Return iText.StartsWith("<!DOCTYPE", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Takes over HtmlAgilityPack's messages; unclosed tags are reported by WriteElement.</summary>
        Private Sub AddParserErrors()
            For Each lError As HAP.HtmlParseError In mDoc.ParseErrors
                Dim lTag As String = Regex.Match(If(lError.SourceText, ""), "^</?([^\s/>]*)").Groups(1).Value
                Dim lLine As Integer = lError.Line
                Dim lCol As Integer = lError.LinePosition + 1
                Select Case lError.Code
                    Case HAP.HtmlParseErrorCode.TagNotClosed
                        ' reported by WriteElement
                    Case HAP.HtmlParseErrorCode.TagNotOpened
                        AddMessage(SevWarning, "end-tag-not-opened", lLine, lCol, lTag, "End tag </&1> has no start tag; it was dropped.")
                    Case HAP.HtmlParseErrorCode.EndTagNotRequired
                        AddMessage(SevWarning, "end-tag-not-required", lLine, lCol, lTag, "Element <&1> has no end tag; </&1> was dropped.")
                    Case HAP.HtmlParseErrorCode.EndTagInvalidHere
                        AddMessage(SevWarning, "end-tag-invalid", lLine, lCol, lTag, "End tag </&1> is not allowed here; it was dropped.")
                    Case Else
                        AddMessage(SevWarning, "parser-message", lLine, lCol, lTag, "&2", lError.Reason)
                End Select
            Next
        End Sub

        ''' <summary>Loads the output as the caller will; a failure is an error.</summary>
        Private Sub CheckOutput()
            Try
                Dim lDoc As New XmlDocument
                lDoc.XmlResolver = Nothing
                lDoc.LoadXml(mOut.ToString())
            Catch ex As XmlException
                AddMessage(SevError, "not-wellformed", ex.LineNumber, ex.LinePosition, "",
                           "The result is not well-formed XML: &2", ex.Message)
            End Try
        End Sub

#End Region

#Region "Messages"

        Private Sub AddMessage(ByVal iSeverity As String, ByVal iCode As String, ByVal iNode As HAP.HtmlNode, ByVal iTag As String,
                               ByVal iDefault As String, ByVal ParamArray iArgs As String())
            AddMessage(iSeverity, iCode, iNode.Line, iNode.LinePosition + 1, iTag, iDefault, iArgs)
        End Sub

        ''' <summary>
        ''' Adds a row. In the text &amp;1 stands for the tag, &amp;2 and &amp;3 for iArgs.
        ''' </summary>
        Private Sub AddMessage(ByVal iSeverity As String, ByVal iCode As String, ByVal iLine As Integer, ByVal iCol As Integer,
                               ByVal iTag As String, ByVal iDefault As String, ByVal ParamArray iArgs As String())
            Dim lText As String = Nothing
            If mConfig.mDelegGetText IsNot Nothing Then
                lText = mConfig.mDelegGetText(MsgClass, iCode, iDefault)
            End If
            If String.IsNullOrEmpty(lText) Then
                lText = iDefault
            End If
            lText = lText.Replace("&1", If(iTag, ""))
            For i As Integer = 0 To iArgs.Length - 1
                lText = lText.Replace("&" & (i + 2).ToString(), If(iArgs(i), ""))
            Next

            Dim lMessage As New ParseMessage
            lMessage.Severity = iSeverity
            lMessage.Code = iCode
            lMessage.Line = Math.Max(iLine, 0)
            lMessage.Col = If(iLine > 0, Math.Max(iCol, 0), 0)
            lMessage.Tag = If(iTag, "")
            lMessage.Text = lText
            mMessages.Add(lMessage)
        End Sub

        Private Sub WriteErrorDocument(ByVal iTemplateName As String, ByVal iResult As ParseResults)
            If mConfig.errxml Is Nothing Then
                mConfig.errxml = New XmlDocument
            End If
            Dim lDoc As XmlDocument = mConfig.errxml
            lDoc.RemoveAll()
            Dim lRoot As XmlElement = lDoc.CreateElement("parseresult")
            lRoot.SetAttribute("template", If(iTemplateName, ""))
            lRoot.SetAttribute("result", iResult.ToString())
            lDoc.AppendChild(lRoot)
            For Each lMessage As ParseMessage In mMessages.OrderBy(Function(m) m.Line).ThenBy(Function(m) m.Col)
                Dim lError As XmlElement = lDoc.CreateElement("error")
                lError.SetAttribute("severity", lMessage.Severity)
                lError.SetAttribute("line", lMessage.Line.ToString())
                lError.SetAttribute("col", lMessage.Col.ToString())
                lError.SetAttribute("tag", lMessage.Tag)
                lError.SetAttribute("code", lMessage.Code)
                lError.InnerText = lMessage.Text
                lRoot.AppendChild(lError)
            Next
        End Sub

#End Region

    End Class

    ''' <summary>Text clean-ups done by the caller before and after BISPParseMain.Main.</summary>
    Public Class WADHTMLEntities

        Private Shared ReadOnly NamedEntityRegex As New Regex("&([A-Za-z][A-Za-z0-9]{0,31});")
        Private Shared ReadOnly XmlDeclarationRegex As New Regex("^\uFEFF?\s*<\?xml(\s[^>]*)?\?>\s*", RegexOptions.IgnoreCase)
        Private Shared ReadOnly HeadRegex As New Regex("<head(\s[^>]*)?>(.*?)</head\s*>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly TitleRegex As New Regex("<title(\s[^>]*?)?(/>|>(.*?)</title\s*>)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ''' <summary>
        ''' Turns HTML named entities that XML does not know (&amp;nbsp; ...) into numeric character
        ''' references; the five XML entities and unknown names stay as they are.
        ''' </summary>
        Public Shared Function CleanseParseInputRTFFromConversion(ByVal iInput As String) As String
            If String.IsNullOrEmpty(iInput) Then
                Return iInput
            End If
            Return NamedEntityRegex.Replace(iInput,
                Function(m As Match) As String
                    Dim lName As String = m.Groups(1).Value
                    Select Case lName
                        Case "amp", "lt", "gt", "quot", "apos"
                            Return m.Value
                    End Select
                    If HAP.HtmlEntity.EntityValue.ContainsKey(lName) Then
                        Return "&#" & HAP.HtmlEntity.EntityValue(lName).ToString() & ";"
                    End If
                    Return m.Value
                End Function)
        End Function

        ''' <summary>Drops a leading XML declaration (and a byte order mark before it).</summary>
        Public Shared Function CleanseParseOutput(ByVal iOutput As String) As String
            If String.IsNullOrEmpty(iOutput) Then
                Return iOutput
            End If
            Return XmlDeclarationRegex.Replace(iOutput, "", 1)
        End Function

        ''' <summary>
        ''' Where the head holds exactly two title elements and one of them is empty (or holds white
        ''' space only), drops the empty one. Anything else stays as it is.
        ''' </summary>
        Public Shared Function RemoveDoubleTitleIfOneIsEmpty(ByVal iOutput As String) As String
            If String.IsNullOrEmpty(iOutput) Then
                Return iOutput
            End If
            Dim lHead As Match = HeadRegex.Match(iOutput)
            If Not lHead.Success Then
                Return iOutput
            End If
            Dim lTitles As MatchCollection = TitleRegex.Matches(lHead.Groups(2).Value)
            If lTitles.Count <> 2 Then
                Return iOutput
            End If
            For Each lTitle As Match In lTitles
                If lTitle.Groups(2).Value = "/>" OrElse lTitle.Groups(3).Value.Trim().Length = 0 Then
                    Return iOutput.Remove(lHead.Groups(2).Index + lTitle.Index, lTitle.Length)
                End If
            Next
            Return iOutput
        End Function

    End Class

End Namespace
