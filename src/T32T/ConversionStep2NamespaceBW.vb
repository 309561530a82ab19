' This is the second rewriting pass over the template text. It puts a bi: prefix on the start and
' end tags of a fixed list of element names. It lowercases the HTML root tag and adds an xmlns
' attribute when the first html tag has none. It also turns META tags into lowercase, self-closed
' meta tags. The prefix and META rewrites go through DoRegEx, which logs each replacement through
' RecordEntry under the shared running count oCount.
Option Explicit On 
Option Strict On

Imports System.Text.RegularExpressions
Imports com.sap.bi.et.common

Namespace T32T

    ''' <summary>
    ''' Mark SAPBW Elements inside template with namespace bi
    ''' Mark SAPBW Elements inside item  with namespace bi
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class ConversionStep2NamespaceBW
        Inherits ConversionStep

        ''' <summary>
        ''' Element names are matched as literal, case-sensitive prefixes of tag text. Because
        ''' "&lt;ArrayValue" also matches "&lt;ArrayValuesWorksetPage", those tags are already
        ''' prefixed by the earlier entry, and the later entry finds nothing left to change.
        ''' </summary>
        Private Shared msReplacements() As String = {"SAP_BW_TEXT", "SAP_BW_URL", _
            "CWWorksetPage", "ArrayValue", "ArrayValuesWorksetPage", "CWValues", _
            "TemplateName", "TypeName", "ReportKey", "ReportName", _
            "IsNew", "DisplayTitle", "IsInitial"}
        Public Sub New(ByVal iNo As Integer, _
                       ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As System.Diagnostics.TraceSwitch)
            'this constructor is just a shortcut for the Init Method
            Init(iNo, "STEP1NAMESPACEBW", idtaSteplist, iTraceSW)
        End Sub
        Friend Overrides Function Execute() As Boolean
            ResetList()

            Dim tPattern As String
            Dim tReplace As String
            Dim t As String = oTextIn
            Dim tMatch As Match
            Dim tRegex As Regex
            Dim lProp As String

            For Each lProp In msReplacements
                ' Each pass removes one match, because the result no longer has "<" directly
                ' before the name: "<TypeName id=1>" becomes "<bi:TypeName id=1>".
                tPattern = "<" & lProp : tReplace = "<bi:" & lProp
                t = DoRegEx(t, tPattern, tReplace)
                tPattern = "</" & lProp : tReplace = "</bi:" & lProp
                t = DoRegEx(t, tPattern, tReplace)
            Next

            'reformat html
            t = t.Replace("<HTML", "<html")
            t = t.Replace("</HTML>", "</html>")
            Dim html As New Regex("<html([^>]*)>")
            tMatch = html.Match(t)
            If tMatch.Success Then
                Dim lAttrib As String = tMatch.Groups(1).Value
                ' Only the attributes of the first html tag are checked, but String.Replace then
                ' adds the namespace after every "<html" in the text.
                If Not System.Text.RegularExpressions.Regex.IsMatch(lAttrib, "xmlns=") Then
                    t = t.Replace("<html", "<html xmlns=""http://www.w3.org/TR/REC-html40"" ")
                End If
            End If

            'reformat all meta tags due to generic flattening
            t = DoRegEx(t, "<META\s", "<meta ")

            tRegex = New Regex("<meta([^>]*)>")
            tMatch = tRegex.Match(t)
            While tMatch.Success
                Dim lContent As String = tMatch.Groups(1).Captures(0).Value
                Dim lStartPos As Int32 = tMatch.Index
                Dim lEndPos As Int32 = lStartPos + tMatch.Length
                ' Reads the character just before the closing ">". For "<meta name=a>" it is "a",
                ' so "/" is inserted before ">", giving "<meta name=a/>". Tags already ending in
                ' "/>" stay as they are.
                Dim lYTagPart As String = t.Substring(tMatch.Index + tMatch.Length - 2, 1)
                If lYTagPart <> "/" Then
                    'insert end tag symbol in T, no terminal entry
                    t = t.Insert(tMatch.Index + tMatch.Length - 1, "/")
                End If
                ' Restarting one character after the current tag's "<" skips that tag, so each
                ' meta tag is inspected once.
                tMatch = tRegex.Match(t, tMatch.Index + 1)
            End While

            oTextOut = t
            oState = IWADConversion.EnumState.Executed
            Return False
        End Function
        ''' <summary>
        ''' Converts the match index to a line and column in the rewritten text, then stores the
        ''' text before and after the change together with the matched value.
        ''' </summary>
        Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, ByVal iMatch As System.Text.RegularExpressions.Match, ByVal iComment As String)
            Dim iLine As Integer
            Dim iPos As Integer
            BExTextServices.Index2LinePos(lStep, iMatch.Index, iLine, iPos)
            RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, iLine, iPos, iMatch.Length, lPrior, lStep, iMatch.Value)
        End Sub
        Private Function DoRegEx(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String
            Dim i As Integer
            Dim lOrigStep As String
            Dim mRegex As New Regex(iInpat)
            Dim mMatch As System.Text.RegularExpressions.Match
            Dim vOutput As String = iInput
            i = 0 'limit for unknown loops
            ' The loop stops when nothing matches or after cEndlesslimit passes, so a replacement
            ' that reproduces the pattern cannot loop forever.
            While System.Text.RegularExpressions.Regex.Matches(vOutput, iInpat).Count > 0 And i < cEndlesslimit
                i += 1
                mMatch = mRegex.Match(vOutput, 0)
                oCount += 1
                lOrigStep = vOutput
                ' Only the first match from the start of the text is replaced, so each replacement
                ' gets its own log entry.
                vOutput = mRegex.Replace(vOutput, iRepat, 1, 0)
                RecordEntry(oCount, lOrigStep, vOutput, mMatch, "bi:jspattribute & " & mMatch.Value)
            End While
            Return vOutput
        End Function

    End Class

End Namespace
