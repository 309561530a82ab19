' Wraps an XML template fragment in a bi:bisp root element when it has none, then writes a
' namespace declaration for each prefix in PrefixesHash onto the first bi:bisp start tag. Execute
' first normalises the "bi" and "jsp" entries of that map, adding them when missing. It then finds
' or inserts the root, extends the root's attribute text with the declarations that tag lacks, and
' splices that text back in place. Each change is logged through RecordStep, and the result goes
' to oTextOut. PrefixesHash must exist before Execute runs, and the entries that Execute adds stay
' in it afterwards.
Option Explicit On 
Option Strict On

Imports System
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Text.RegularExpressions
Imports System.Diagnostics
Imports System.Xml


Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.XML
Imports com.sap.bi.et.wad.common
Imports com.sap.bi.et.wad.log

Namespace T32T

    ' ' ' Description: Conversion Step to insert the root element into an XML fragment ' ' '
    Friend Class ConversionStepInsertRoot '' Create Root Element for XML fragment
        Inherits ConversionStep

        ''' <summary>
        ''' These three values are accepted as bindings of the bi prefix without a warning; the
        ''' namespace loop below still rebinds bi to the standard bisp URI.
        ''' </summary>
        Public Const cBIJSPTLDURN As String = "urn:jsptld:com.sap.ip.bi.template.nw70.tld"
        Public Const cBIJSPTLD As String = "com.sap.ip.bi.template.nw70.tld"
        Public Const cBIJSPTLD2 As String = "bitld"
        ''' <summary>
        ''' StringDictionary keys are case-insensitive and are stored in lower case, so "BI" and
        ''' "bi" are the same entry and Keys yields lower-case prefixes.
        ''' </summary>
        Friend PrefixesHash As StringDictionary : 'holds the prefix namespace mapping
        Public Sub New(ByVal iNo As Integer, _
                ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
                ByVal iTraceSW As TraceSwitch)

            PrefixesHash = New StringDictionary
            Init(iNo, "INSERTROOT", idtaSteplist, iTraceSW)

        End Sub
        Friend Overrides Overloads Function Execute() As Boolean

            ResetList()

            com.sap.bi.et.wad.log.Debug.Assert(Not PrefixesHash Is Nothing, "SET PREFIXESHASH!")

            Dim sTextin As String = Me.oTextIn

            '' Insert Namespace list
            '' Create string with user namespaces

            Dim sPrefix As String
            Dim sNamespace As String

            'check namespace bi
            If Not PrefixesHash.ContainsKey("bi") Then

                PrefixesHash.Add("bi", "http://xml.sap.com/2005/01/bi/wad/bisp")

            Else

                ' A differing bi binding is only reported here and the stored value stays; the
                ' namespace loop later substitutes the standard URI for the emitted declaration.
                If PrefixesHash("bi") <> "http://xml.sap.com/2005/01/bi/wad/bisp" Then
                    ' The message box appears only when batch error tracing is off, while the
                    ' trace line is written in either case.
                    If Not BExTrace.TrcBatch.TraceError Then
                        Message.MsgBox("Replacing unknown bi urn " & PrefixesHash("bi") _
                                            & " with " & "http://xml.sap.com/2005/01/bi/wad/bisp", MsgBoxStyle.OkOnly, Nothing)
                    End If
                    BExTrace.WriteLine("Replacing unknown bi urn " & PrefixesHash("bi") _
                                            & " with " & "http://xml.sap.com/2005/01/bi/wad/bisp")
                End If

            End If

            'check namespace jsp
            If Not PrefixesHash.ContainsKey("jsp") Then

                PrefixesHash.Add("jsp", "http://java.sun.com/JSP/Page")

            Else
                If PrefixesHash("jsp") <> "http://java.sun.com/JSP/Page" Then
                    If Not BExTrace.TrcBatch.TraceError Then
                        Message.MsgBox("Replacing unknown JSP urn " & PrefixesHash("jsp") _
                                      & " with " & "http://java.sun.com/JSP/Page", MsgBoxStyle.OkOnly, Nothing)
                    End If
                    BExTrace.WriteLine("Replacing unknown JSP urn " & PrefixesHash("jsp") _
                                      & " with " & "http://java.sun.com/JSP/Page")
                End If
                ' Remove followed by Add overwrites the jsp entry, so jsp always ends up bound to
                ' the standard JSP URI whatever the caller supplied.
                PrefixesHash.Remove("jsp")
                PrefixesHash.Add("jsp", "http://java.sun.com/JSP/Page")
            End If

            'Insert root element if not already in document
            Dim sIncludeRoot As String = "<bi:bisp(?=[\s/>])([^>]*)>"
            ' A whitespace character, "/" or ">" must follow the tag name, so a bi:bisp start tag
            ' with or without attributes counts as an existing root.
            Dim oRegexExpression As Regex = New Regex(sIncludeRoot)
            Dim oRegexMatch As Match = oRegexExpression.Match(sTextin)

            ' Without a bi:bisp start tag, the whole text is wrapped in a root whose default
            ' namespace is HTML 4.0, with a CRLF separating the root tags from the content.
            If Not oRegexMatch.Success Then
                'need to insert root element
                'insert string html40 namespace
                Dim sBiSpRoot As String = "<bi:bisp xmlns=""" & "http://www.w3.org/TR/REC-html40" & """>" & vbCrLf
                Dim sBIspClose As String = vbCrLf & "</bi:bisp>"

                Dim sTextinBeforeRoot As String = sTextin
                sTextin = sBiSpRoot & sTextin & sBIspClose

                RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, " bi:bisp inserted: ", 0, 0, 0, 10, _
                        sTextinBeforeRoot, sTextin, "")


            End If

            'insert namespaces
            Dim cTemplateStartTag As String = "<bi:bisp(?=[\s/>])([^>]*)>" 'Only the first start tag of the template (not wadtemplate, bispsnippet ...)

            'Use initial text
            Dim sTextResult As String = sTextin

            'Match expression
            oRegexExpression = New Regex(cTemplateStartTag)
            ' After the wrapping above, this match finds either the inserted root or the first
            ' bi:bisp start tag already present in the source.
            Dim oMatchResult As Match = oRegexExpression.Match(sTextResult)

            com.sap.bi.et.wad.log.Debug.Assert(oMatchResult.Success, "No information provided")

            'get template namespaces
            Dim sTemplateStartTag As String
            sTemplateStartTag = oMatchResult.Groups(1).Value

            'insert namespace hash values

            For Each sPrefix In PrefixesHash.Keys

                sNamespace = PrefixesHash.Item(sPrefix)

                'check prefix namespace binding

                If sPrefix = "bi" Then 'check wad namespace
                    If sNamespace <> "http://xml.sap.com/2005/01/bi/wad/bisp" Then
                        If sNamespace <> cBIJSPTLD _
                        AndAlso sNamespace <> cBIJSPTLD2 _
                        AndAlso sNamespace <> cBIJSPTLDURN Then
                            If Not BExTrace.TrcBatch.TraceError Then
                                Message.MsgBox("Template namespace bi: mapped to unknown namespace, please relabel !", MsgBoxStyle.OkOnly, Nothing)
                            End If
                        End If
                        sNamespace = "http://xml.sap.com/2005/01/bi/wad/bisp"
                    End If
                End If

                ' Any other value is treated as a tag library name. For example, prefix "x" mapped
                ' to "mytags" is declared as "urn:jsptld:mytags", while "urn:jsptld:mytags" is
                ' kept unchanged.
                If Not sNamespace.StartsWith("urn:jsptld:") _
                AndAlso sNamespace <> "http://xml.sap.com/2005/01/bi/wad/bisp" _
                AndAlso sNamespace <> "http://java.sun.com/JSP/Page" Then
                    sNamespace = "urn:jsptld:" & sNamespace
                End If

                Dim sWadNamespaceDefinition As String
                sWadNamespaceDefinition = "xmlns:" & sPrefix & "=""" & sNamespace & """"

                Dim sNamespaceSearch As String

                ' The prefix is escaped so regex characters in it match literally. Group 2
                ' captures the existing namespace value, in either quote.
                sNamespaceSearch = Regex.Escape("xmlns:" & sPrefix) & "\s*=\s*([""'])(.*?)\1"

                oRegexExpression = New Regex(sNamespaceSearch)
                Dim oNamespaceMatch As Match = oRegexExpression.Match(sTemplateStartTag)

                ' When the source already declares the prefix, its value is kept even if it
                ' differs; the mismatch is only reported.
                If oNamespaceMatch.Success Then 'found a hit
                    If oNamespaceMatch.Groups(2).Value <> sNamespace Then
                        If Not BExTrace.TrcBatch.TraceError Then
                            Message.MsgBox("Warning, nonmatching Namespace: " _
                                           & "Source: " & oNamespaceMatch.Groups(2).Value & " <> " & sNamespace, MsgBoxStyle.OkOnly, Nothing)
                        End If
                    Else
                    End If
                Else   'no hit
                    ' Missing declarations are appended with a leading space, after any attributes
                    ' that are already there.
                    sTemplateStartTag = sTemplateStartTag & " " & sWadNamespaceDefinition
                End If

            Next

            'change existing tag in source to full namespace definition version
            Dim sTextBeforeSTepExec As String = sTextResult
            ' Removing and then inserting at group 1's index replaces only the attribute text, so
            ' "<bi:bisp" and ">" stay in place. The index is still valid because sTextResult has
            ' not changed since the match.
            sTextResult = sTextResult.Remove(oMatchResult.Groups(1).Index, oMatchResult.Groups(1).Length)
            sTextResult = sTextResult.Insert(oMatchResult.Groups(1).Index, sTemplateStartTag)

            Dim sLine As Integer
            Dim sPos As Integer

            ' Converts the match's character offset in the pre-step text into a line and column
            ' for the log entry.
            BExTextServices.Index2LinePos(sTextBeforeSTepExec, oMatchResult.Index, sLine, sPos)

            ' The logged range is the whole original start tag, and the before and after texts let
            ' the change be traced.
            RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, "Namespaces inserted: " & sTemplateStartTag, oMatchResult.Index, sLine, sPos, oMatchResult.Length, _
                       sTextBeforeSTepExec, sTextResult, oMatchResult.Value)

            'outputs for next step
            Me.oTextOut = sTextResult
            '--state
            Me.oState = IWADConversion.EnumState.Executed

        End Function

    End Class
End Namespace
