' Supplies the two steps of the template-to-JSP export. ConversionStepXSLT checks that the input
' is well-formed XML and passes on its string form. ConversionStepEntityMap then replaces each
' &#160; entity with &nbsp;, logging one entry per occurrence. Each class carries its own
' RecordEntry and DoRegEx, which log the line, column and text before and after each replacement
' through RecordStep.
Imports System.Text.RegularExpressions
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTextServices
Imports com.sap.bi.et.common.BExXMLServices

Namespace T2JSP11

    Friend Class ConversionStepXSLT
        Inherits ConversionStep
        Friend Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)

            Init(iNo, "STEP1XSLT", idtaSteplist, iTraceSW)
        End Sub

        ''' <summary>
        ''' LoadXml raises an exception on malformed input; it is logged, the result stays False,
        ''' and neither oTextOut nor oState is set here. On success the output is lxdoc.ToString
        ''' rather than oTextIn itself, and a message box appears on every run.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean
            ResetList()
            Dim lret As Boolean
            Dim lxdoc As BExXMLDoc
            Dim lText As String = oTextIn
            lxdoc = New BExXMLDoc

            Try
                lxdoc.LoadXml(oTextIn)
                MsgBox("This Is beeing removed in favour of a Backend roundtrip TODO ")
                oTextOut = lxdoc.ToString
                oState = IWADConversion.EnumState.Executed
                lret = True

            Catch e As Exception
                Log.Debug.Exception("$ Conversion Step 0 XSLT Failed ", e)
            End Try

            Return lret
        End Function
        Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, ByVal iMatch As Match, ByVal iComment As String)
            Dim ldLine As Integer
            Dim ldCol As Integer
            Index2LinePos(lStep, iMatch.Index, ldLine, ldCol)
            RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, ldLine, ldCol, iMatch.Length, _
                           lPrior, lStep, iMatch.Value)
        End Sub
        ''' <summary>
        ''' Uses the same one-match-per-pass loop as ConversionStepEntityMap, bounded by
        ''' cEndlesslimit.
        ''' </summary>
        Private Function DoRegEx(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String

            Dim liCount As Integer
            Dim lregJSPAttrib As Regex
            Dim lMatch As Match
            Dim lrstep As String
            Dim loldstep As String

            lregJSPAttrib = New Regex(iInpat)
            lrstep = iInput
            liCount = 0
            While lregJSPAttrib.Matches(lrstep).Count > 0 And liCount < cEndlesslimit
                liCount = liCount + 1
                lMatch = lregJSPAttrib.Match(lrstep, 0)
                oCount = oCount + 1
                loldstep = lrstep
                lrstep = lregJSPAttrib.Replace(lrstep, iRepat, 1)
                RecordEntry(oCount, loldstep, lrstep, lMatch, "bi:jspattribute & " & lMatch.Value)
            End While
            Return lrstep
        End Function
    End Class
    ''' <summary>
    ''' Some entities are not supported by JSP, thest will be converted
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class ConversionStepEntityMap
        Inherits ConversionStep
        Friend Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)

            Init(iNo, "STEP1EntityMap", idtaSteplist, iTraceSW)

        End Sub
        Friend Overrides Function Execute() As Boolean

            ResetList()

            '0 Init Substep 1 Fixgaps

            Dim lPat As String
            Dim lRep As String

            Dim lText As String = oTextIn

            ' The pattern is taken literally, because & and # have no special meaning in a regular
            ' expression without extra options. Each &#160; is logged as its own entry, and beyond
            ' 100 occurrences the rest stay as &#160;.
            lPat = "&#160;"

            ' &#160; -> &nbsp;

            lRep = "&nbsp;"
            lText = DoRegEx(lText, lPat, lRep)

            oTextOut = lText
            oState = IWADConversion.EnumState.Executed
            Return True

        End Function
        Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, ByVal iMatch As Match, ByVal iComment As String)
            Dim ldLine As Integer
            Dim ldCol As Integer
            Index2LinePos(lStep, iMatch.Index, ldLine, ldCol)
            RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, ldLine, ldCol, iMatch.Length, _
                       lPrior, lStep, iMatch.Value)
        End Sub
        ''' <summary>
        ''' Each pass rewrites only the leftmost match and then counts the remaining matches again,
        ''' so a text with n entities takes n passes and produces n log entries. Example:
        ''' "a&amp;#160;b&amp;#160;" becomes "a&amp;nbsp;b&amp;#160;" after pass one and
        ''' "a&amp;nbsp;b&amp;nbsp;" after pass two, when the count drops to 0.
        ''' </summary>
        Private Function DoRegEx(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String

            Dim liCount As Integer
            Dim lregJSPAttrib As Regex
            Dim lMatch As Match
            Dim lrstep As String
            Dim loldstep As String

            lregJSPAttrib = New Regex(iInpat)
            lrstep = iInput
            liCount = 0
            While lregJSPAttrib.Matches(lrstep).Count > 0 And liCount < cEndlesslimit
                liCount = liCount + 1
                lMatch = lregJSPAttrib.Match(lrstep, 0)
                oCount = oCount + 1
                loldstep = lrstep
                lrstep = lregJSPAttrib.Replace(lrstep, iRepat, 1)
                ' Every entry carries the label "bi:jspattribute & " followed by the matched text,
                ' whatever this step replaced.
                RecordEntry(oCount, loldstep, lrstep, lMatch, "bi:jspattribute & " & lMatch.Value)
            End While
            Return lrstep
        End Function
    End Class

End Namespace
