Option Explicit On 
Option Strict On

Imports System.Text.RegularExpressions
Imports com.sap.bi.et.common

Namespace T32T

    ''' <summary>
    ''' Mask all URLText and prepare the model for conversion step 2
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class ConversionStep1MaskURLText
        Inherits ConversionStep

        Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As System.Diagnostics.TraceSwitch)
            Init(iNo, "STEP1SAPBWMASKURLTEXT", idtaSteplist, iTraceSW)
        End Sub

        ''' <summary>
        ''' Runs the masking passes in a fixed order: URL tags, then normalisation of TEXT
        ''' attributes, then masking of every remaining TEXT tag, then DocType removal. The
        ''' normalisation has to come before the general TEXT mask, because the mask encodes the
        ''' attribute text.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean
            ResetList()

            Dim tPattern As String
            Dim tReplace As String
            Dim t As String = oTextIn
            ' The lookahead stops the capture at the first '>', so <SAP_BW_URL a=1> becomes
            ' [SAP_BW_URL:_x0020_a_x003D_1:SAP_BW_URL] once XmlConvert.EncodeName has encoded the
            ' space and '='.
            tPattern = "<SAP_BW_URL((.(?!>))*.?)>"
            ' < range should be excluded in case of a subsequent URLText
            ' and should be protected from Parser!
            tReplace = "[SAP_BW_URL:$1:SAP_BW_URL]"
            t = DoRegExEnc(t, tPattern, tReplace)

            ' This pass only matches when a quote follows the tag, possibly after whitespace. The
            ' replacement keeps the quote and drops that whitespace. Unlike '.', [^/]+ also
            ' matches line breaks.
            tPattern = "<SAP_BW_URL([^/]+)>\s*""" ' optional trailing blanks and citation marks
            'introduced protection of trailing citation marks to avoid overlapping patterns with the one above.
            tReplace = "[SAP_BW_URL:$1:SAP_BW_URL]"""
            t = DoRegExEnc(t, tPattern, tReplace)

            'SAP_BW_TEXT PROGRAM=... key=... 
            'Premasking of key and program values to simplify parsing
            'Remark: These statements are error-prone for implicite assumptions.
            'Step1: remove any unnecessary blanks between keyword and values
            '2021.6.18: '" ' replaced by '""' in pattern for PROGRAM and KEY
            tPattern = "(?i)SAP_BW_TEXT\s*program\s*=\s*([^""\s]\S*)\s+" : tReplace = "SAP_BW_TEXT PROGRAM=""$1"" "
            ' Step 2 expects PROGRAM to be quoted already. This pass quotes an unquoted value that
            ' is followed by whitespace.
            t = DoRegEx(t, tPattern, tReplace)
            'Step2: ensure " around program and key
            ' The KEY value ends at the first slash before whitespace or '>', not at the line's last slash.
            tPattern = "(?i)SAP_BW_TEXT\s*program\s*=\s*""(\S*)""\s*key=([^""]\S*?)/(?=[\s>]|$)" : tReplace = "SAP_BW_TEXT PROGRAM=""$1"" KEY=""$2""/"
            t = DoRegEx(t, tPattern, tReplace)
            'Step2a: take care of RingMenu HTML Source with only partial implementation of XML syntax
            tPattern = "(?i)SAP_BW_TEXT\?program=(\S*)&amp;key=(\S*)" : tReplace = "SAP_BW_TEXT?PROGRAM=$1&AMP;KEY=$2"
            ' Only the case changes here: "?program=A&amp;key=B" becomes "?PROGRAM=A&AMP;KEY=B".
            ' The pattern ignores case, so its own output still matches.
            t = DoRegEx(t, tPattern, tReplace)
            'Step3: put blank between values
            tPattern = "(?i)SAP_BW_TEXT\s*program\s*=\s*""(\S*)""\s*key\s*=\s*""(\S*)""\s*/" : tReplace = "SAP_BW_TEXT PROGRAM=""$1"" KEY=""$2""/"
            t = DoRegEx(t, tPattern, tReplace)
            'mask all other TEXT statements

            tPattern = "<SAP_BW_TEXT((.(?!>))*.?)>"
            tReplace = "[SAP_BW_TEXT:$1:SAP_BW_TEXT]"
            ' Masks every TEXT tag still left, in the same bracket form as URL tags, with the
            ' attribute text name-encoded.
            t = DoRegExEnc(t, tPattern, tReplace)

            'remove DocType declaration
            tPattern = "(?i)<![^>]*doctype\s[^<]*>" : tReplace = "" 'delete statement
            ' Ignores case and removes the whole "<!...doctype ...>" declaration without a trace.
            t = DoRegEx(t, tPattern, tReplace)

            oTextOut = t
            oState = IWADConversion.EnumState.Executed
            Return False
        End Function

        ''' <summary>
        ''' The line and position are computed against lStep, the text after the replacement, while
        ''' the match index comes from the text before it.
        ''' </summary>
        Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, ByVal iMatch As System.Text.RegularExpressions.Match, ByVal iComment As String)
            Dim iLine As Integer
            Dim iPos As Integer
            BExTextServices.Index2LinePos(lStep, iMatch.Index, iLine, iPos)
            RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, iLine, iPos, iMatch.Length, lPrior, lStep, iMatch.Value)
        End Sub
        ''' <summary>
        ''' Replaces one match per pass so that each replacement gets its own log entry. The loop
        ''' ends when nothing matches or after 100 passes. Each pass searches on after the previous
        ''' replacement, so a replacement whose output still matches the pattern is not matched again.
        ''' </summary>
        Private Function DoRegEx(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String
            Dim i As Integer
            Dim lOrigStep As String
            Dim mRegex As New Regex(iInpat)
            Dim mMatch As System.Text.RegularExpressions.Match
            Dim vOutput As String = iInput
            Dim lStart As Integer = 0

            i = 0 'limit for unknown loops
            While mRegex.Matches(vOutput, lStart).Count > 0 And i < cEndlesslimit
                i += 1
                mMatch = mRegex.Match(vOutput, lStart)
                oCount += 1
                lOrigStep = vOutput
                vOutput = mRegex.Replace(vOutput, iRepat, 1, lStart)
                lStart = mMatch.Index + mMatch.Result(iRepat).Length
                RecordEntry(oCount, lOrigStep, vOutput, mMatch, "bi:jspattribute & " & mMatch.Value)
            End While
            Return vOutput
        End Function
        'Verifies the pattern match and encodes the name using XmlConvert.EncodeName
        Private Function DoRegExEnc(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String
            Dim i As Integer
            Dim lOrigStep As String
            Dim mRegex As New Regex(iInpat)
            Dim mMatch As System.Text.RegularExpressions.Match
            Dim vOutput As String = iInput
            Dim vItem As String
            i = 0 'limit for unknown loops
            While mRegex.Matches(vOutput).Count > 0 And i < cEndlesslimit
                i += 1
                mMatch = mRegex.Match(vOutput, 0)
                oCount += 1
                lOrigStep = vOutput
                If mMatch.Success Then
                    vOutput = vOutput.Remove(mMatch.Index, mMatch.Length)
                    vItem = iRepat.Replace("$1", System.Xml.XmlConvert.EncodeName(mMatch.Groups(1).Value))
                    vOutput = vOutput.Insert(mMatch.Index, vItem)
                End If
                RecordEntry(oCount, lOrigStep, vOutput, mMatch, "bi:jspattribute & " & mMatch.Value)
            End While
            Return vOutput
        End Function

    End Class

End Namespace
