' Four conversion steps that move JSP-style template text toward an XML form. One moves
' scriptlet-valued attributes out of their tags into bi:jspattribute elements, and one collects
' taglib prefix-to-URI mappings from directives. Another makes sure a bi:bisp root element exists
' and declares an xmlns attribute for every known prefix, and the last replaces JSP comments with
' bi:jspcomment elements. Each reads oTextIn, leaves its result in oTextOut, sets Executed and
' logs matches through RecordStep. The root step reads PrefixesHash, a dictionary of the same type
' the prefix step fills, which must be assigned before its Execute.
Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports System.Xml

Namespace J2T

#Region " Forward Ref STEP XXX >>XXXXXXXXXXXXXXXXXXXXXXXXXXX "

    Friend Class ConversionStep1AttribsWrap
        Inherits ConversionStep

        Friend Sub New(ByVal iNo As Integer, _
        ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
        ByVal iTraceSW As Diagnostics.TraceSwitch)

            Init(iNo, "STEP1ATTRIB", _
            idtaSteplist, iTraceSW)

        End Sub 'New

        ''' <summary>
        ''' Success is reported through State = Executed, which ExecuteStep reads, and through
        ''' the Boolean result.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean
            ResetList()

            Dim lStep As String = oTextIn

            Const cRepat As String = "$1$5>" & _
                "<bi:jspattribute name=""$2"">" & _
                "<%$3%>" & _
                "</bi:jspattribute>"

            ' Group 1 is the leading space, group 2 the attribute name, group 3 the scriptlet body
            ' and group 5 the rest of the tag up to its closing bracket. The replacement closes
            ' the tag without the attribute and adds the element right after it: <x a="<%= v %>"
            ' b="1"> becomes <x b="1"><bi:jspattribute name="a"><%= v %></bi:jspattribute>.
            lStep = DoRegEx(lStep, _
                "(\s*)([A-Z0-9a-z]+)=""<%((.(?!%>))*.?)%>""(\s*(([^>](?!%>))*))>", _
                cRepat)
            ' Same rewrite for single-quoted values; the output uses double quotes either way.
            lStep = DoRegEx(lStep, _
                     "(\s*)([A-Z0-9a-z]+)='<%((.(?!%>))*.?)%>'(\s*(([^>](?!%>))*))>", _
                      cRepat)

            ' Unquoted scriptlet values are marked with style="noquotes" on the element.
            lStep = DoRegEx(lStep, _
                "(\s*)([A-Z0-9a-z]+)=<%((.(?!%>))*.?)%>(\s*(([^>](?!%>))*))>", _
                "$1$5>" & _
                "<bi:jspattribute style=""noquotes"" name=""$2"">" & _
                "<%$3%>" & _
                "</bi:jspattribute>")

            oTextOut = lStep

            oState = IWADConversion.EnumState.Executed
            Return True

        End Function 'Execute


        Private Sub RecordEntry( _
        ByVal iCount As Integer, _
        ByVal lPrior As String, _
        ByVal lStep As String, _
        ByVal iMatch As Match, _
        ByVal iComment As String)
            Dim lLine As Integer
            Dim lPos As Integer

            ' The match index comes from the text before replacement, but the replacement starts
            ' at that index. The text before it, and so the line and position, is therefore the
            ' same in lStep.
            BExTextServices.Index2LinePos(lStep, iMatch.Index, lLine, lPos)

            Me.RecordStep( _
            oTraceSW, _
            IWADConversionStep.EnumStepState.OK, _
            iComment, _
            iMatch.Index, _
            lLine, _
            lPos, _
            iMatch.Length, _
            lPrior, lStep, iMatch.Value)
        End Sub 'RecordEntry

        Private Function DoRegEx( _
        ByVal iInput As String, _
                ByVal iInpat As String, _
                ByVal iRepat As String) As String

            Dim liCount As Integer
            Dim iMatch As Match
            Dim lRegEx As New Regex(iInpat)
            Dim lStep As String = iInput
            Dim lPrior As String

            liCount = 0
            ' Replaces one match per pass, always the first from the start, then searches again,
            ' so a tag with two scriptlet attributes takes two passes. After cEndlesslimit passes,
            ' any remaining matches stay as they are. Each pass is logged with the text before and
            ' after.
            While (lRegEx.Matches(lStep).Count > 0 And (liCount < cEndlesslimit))
                liCount = liCount + 1
                iMatch = lRegEx.Match(lStep, 0)
                Me.oCount = Me.oCount + 1
                lPrior = lStep
                lStep = lRegEx.Replace(lStep, iRepat, 1, 0)

                Call RecordEntry(Me.oCount, lPrior, lStep, iMatch, "bi:jspattribute & " & iMatch.Value)

            End While
            Return lStep

        End Function 'DoRegEx


    End Class 'ConversionStep1AttribsWrap

    Friend Class ConversionStep1TagPrefixes
        Inherits ConversionStep
        Friend JSPPrefixes As New System.Collections.Specialized.StringDictionary()

        Friend Sub New( _
        ByVal iNo As Integer, _
        ByVal idtaSteps As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
        ByVal iTraceSW As Diagnostics.TraceSwitch)

            Init(iNo, "STEP1PREFIXES", idtaSteps, iTraceSW)

        End Sub 'New

        Friend Overrides Function Execute() As Boolean

            ResetList()
            ' Cleared so a rerun does not meet the prefixes of the earlier run. StringDictionary
            ' keeps keys in lower case, and its Add throws on a key already present, so a prefix
            ' declared twice in one text ends the step with an exception.
            JSPPrefixes.Clear()
            Dim lStep As String = oTextIn

            'get all prefixes
            Dim lpat As String

            ' Group 1 is the uri, group 2 the prefix.
            lpat = "<%@\s*taglib\s+uri=[""']([^""']*)[""']\s+prefix=[""']([^""']*)[""'].*%>"
            Dim lreg As New Regex(lpat, RegexOptions.IgnoreCase)
            Dim liMatch As Match = lreg.Match(oTextIn)

            Dim lLine As Integer
            Dim lPos As Integer
            Dim lparams As String()

            While (Not liMatch Is Nothing) AndAlso liMatch.Success
                ' Example: <%@ taglib uri="x.tld" prefix="c" %> adds key "c" with value "x.tld".
                Me.JSPPrefixes.Add(liMatch.Groups(2).Value, liMatch.Groups(1).Value)

                BExTextServices.Index2LinePos(lStep, _
                liMatch.Index, lLine, lPos)

                lparams = New String(4) {"Prefix ", liMatch.Groups(2).Value, """  typelib=""", liMatch.Groups(1).Value, """"}

                RecordStep(Me.oTraceSW, IWADConversionStep.EnumStepState.OK, String.Concat(lparams), _
                liMatch.Index, lLine, lPos, liMatch.Length, oTextIn, oTextIn, liMatch.Value)

                liMatch = liMatch.NextMatch

            End While

            ' Form with prefix before uri; here group 1 is the prefix.
            lpat = "<%@\s*taglib\s+prefix=[""']([^""']*)[""']\s+uri=[""']([^""']*)[""'].*%>"
            lreg = New Regex(lpat, RegexOptions.IgnoreCase)
            liMatch = lreg.Match(oTextIn)

            Dim lLine2 As Integer
            Dim lPos2 As Integer

            While (Not liMatch Is Nothing) AndAlso liMatch.Success
                ' The second form has the groups in the opposite order, so the prefix is group 1
                ' here.
                Me.JSPPrefixes.Add(liMatch.Groups(1).Value, liMatch.Groups(2).Value)
                BExTextServices.Index2LinePos(lStep, _
                liMatch.Index, lLine2, lPos2)
                lparams = New String(4) {"Prefix ", liMatch.Groups(1).Value, """  typelib=""", liMatch.Groups(2).Value, """"}

                RecordStep(Me.oTraceSW, IWADConversionStep.EnumStepState.OK, String.Concat(lparams), _
                liMatch.Index, lLine2, lPos2, , oTextIn, , )

                liMatch = liMatch.NextMatch

            End While

            oState = IWADConversion.EnumState.Executed
            ' The text passes through unchanged; this step produces only the prefix table and the
            ' log.
            oTextOut = oTextIn
            Return True

        End Function 'Execute

    End Class 'ConversionStep1TagPrefixes

    Friend Class ConversionStepInsertRoot
        Inherits ConversionStep

        Public Const cBIURI As String = "http://xml.sap.com/2005/01/bi/wad/bisp"
        Public Const cBIJSPTLDURN As String = "urn:jsptld:com.sap.ip.bi.template.nw70.tld"
        Public Const cBIJSPTLD As String = "com.sap.ip.bi.template.nw70.tld"
        Public Const cBIJSPTLD2 As String = "bitld"
        Public Const cSUNJSPURN As String = "http://java.sun.com/JSP/Page"
        '
        Friend PrefixesHash As System.Collections.Specialized.StringDictionary

        Public Sub New( _
                ByVal iNo As Integer, _
                ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
                ByVal iTraceSW As Diagnostics.TraceSwitch)

            Init(iNo, "INSERTROOT", _
            idtaSteplist, iTraceSW)

        End Sub 'New

        Friend Overrides Function Execute() As Boolean
            Dim lPrior As String
            Dim lName As String
            Dim lcPos As Integer
            Dim lMatch As Match
            Dim lcLine As Integer
            Dim lSearchPat As String

            ResetList()

            Dim lStep As String = Me.oTextIn

            Log.Debug.Assert(Not Me.PrefixesHash Is Nothing, _
                "SET PREFIXESHASH!", "")

            ' The jsp prefix always ends up mapped to the standard JSP page URI. It is added when
            ' absent; when it named something else, it is replaced with a message (outside batch
            ' tracing) and a log entry.
            If Not Me.PrefixesHash.ContainsKey("jsp") Then
                PrefixesHash.Add("jsp", cSUNJSPURN)
            Else
                If PrefixesHash("jsp") <> cSUNJSPURN Then
                    If Not BExTrace.TrcBatch.TraceError Then
                        Message.MsgBox("Replacing unknown JSP urn " & PrefixesHash("jsp") & " with http://java.sun.com/JSP/Page", MsgBoxStyle.OkOnly, Nothing)
                    End If

                    Log.Push("Replacing unknown JSP urn " & PrefixesHash("jsp") & " with http://java.sun.com/JSP/Page")
                End If
                PrefixesHash.Remove("jsp")
                PrefixesHash.Add("jsp", cSUNJSPURN)
            End If


            ' Check if root exists at all
            Dim lRex As Regex = New Regex("<bi:bisp(?=[\s/>])([^>]*)>")
            ' The lookahead after bi:bisp keeps longer element names, such as bi:bispx, from
            ' counting as the root.
            Dim lUnwrapped As String
            ' The whole text is wrapped in a new root only when no <bi:bisp followed by whitespace, /
            ' or > is found.
            If Not lRex.Match(lStep).Success Then
                lUnwrapped = lStep
                lStep = String.Concat("<bi:bisp>" & vbNewLine, lStep, _
                                      vbNewLine & "</bi:bisp>")
                ' The log entry keeps the unwrapped text as its prior text.
                Me.RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, " bi:bisp inserted: ", 0, 0, 0, 10, lUnwrapped, lStep)
            End If


            ' lRex also matches the bare <bi:bisp> just inserted. Group 1 is the root's attribute
            ' text; declarations are appended to a copy of it.
            lMatch = lRex.Match(lStep)

            Log.Debug.Assert(lMatch.Success, "No information provided", "")
            ' Group 1 may be empty, as for an inserted bare root; lSearchPat starts as the
            ' existing attribute text, so nothing already there is lost.
            lSearchPat = lMatch.Groups(1).Value

            ' Declarations are appended in the dictionary's enumeration order, which need not
            ' match the order in which prefixes were added.
            For Each lPrefix As String In PrefixesHash.Keys
                lName = Me.PrefixesHash(lPrefix)
                ' Prefix bi is always declared with cBIURI; a message appears only when its source
                ' name is none of the three known template library names.
                If (lPrefix = "bi") AndAlso (lName <> cBIURI) Then
                    If (lName <> cBIJSPTLD) AndAlso (lName <> cBIJSPTLD2) AndAlso (lName <> cBIJSPTLDURN) Then
                        Message.MsgBox("Template namespace bi: mapped to unknown namespace, please relabel !", MsgBoxStyle.OkOnly, Nothing)
                    End If
                    lName = cBIURI
                End If
                ' Other names get the urn:jsptld: scheme unless they already have it or are the BI
                ' or JSP namespace; for example, prefix c mapped to x.tld gives
                ' xmlns:c="urn:jsptld:x.tld".
                If Not lName.StartsWith("urn:jsptld:") Then
                    If ((lName <> cBIURI) AndAlso (lName <> cSUNJSPURN)) Then
                        lName = String.Concat("urn:jsptld:", lName)
                    End If
                End If
                Dim lInsert As String = String.Concat("xmlns:", lPrefix, "=""", lName, """")
                ' The backreference makes the closing quote match the opening one, so both quote
                ' styles are recognized. An existing declaration is kept and only compared, with a
                ' warning if its value differs.
                Dim lRx As New Regex(Regex.Escape("xmlns:" & lPrefix) & "\s*=\s*([""'])(.*?)\1")
                Dim lm As Match = lRx.Match(lSearchPat)
                If lm.Success Then
                    'check whether correct namespace string
                    If lm.Groups(2).Value <> lName Then
                        Message.MsgBox("Warning, nonmatching Namespace: Source: " & lm.Groups(2).Value & " <> " & lName, MsgBoxStyle.OkOnly, Nothing)
                    End If
                Else
                    lSearchPat &= " " & lInsert
                End If
            Next

            lPrior = lStep
            ' Splices the extended attribute text over group 1 at the same index. The text before
            ' the root is unchanged, so the match index still locates the tag; for example,
            ' <bi:bisp> gains a space and xmlns:jsp="…" right after the element name.
            lStep = lStep.Remove(lMatch.Groups(1).Index, lMatch.Groups(1).Length)
            lStep = lStep.Insert(lMatch.Groups(1).Index, lSearchPat)

            ' Line and position are taken from the text before the splice, where lMatch's index
            ' was found.
            BExTextServices.Index2LinePos(lPrior, lMatch.Index, lcLine, lcPos)

            Me.RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, String.Concat("Namespaces inserted: ", lSearchPat), lMatch.Index, lcLine, lcPos, lMatch.Length, lPrior, lStep, lMatch.Value)
            Me.oTextOut = lStep
            Me.oState = IWADConversion.EnumState.Executed
            Return True

        End Function 'Execute


    End Class 'ConversionStepInsertRoot

    Friend Class ConversionStepJSPCommentsMask
        Inherits ConversionStep

        Friend Sub New(ByVal iNo As Integer, _
        ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
        ByVal iTraceSW As Diagnostics.TraceSwitch)

            Init(iNo, "JSPCOMMENTS", _
            idtaSteplist, iTraceSW)

        End Sub 'New

        Friend Overrides Function Execute() As Boolean
            ResetList()

            Dim lStep As String = oTextIn

            Const cRepat As String = "<bi:jspcomment content=""HTMLENCODE($1)"" />"

            ' The lookahead and the lazy group make each match end at the first --%>. The dot does
            ' not cross line ends without RegexOptions.Singleline, so only comments that open and
            ' close on one line are replaced.
            lStep = DoRegExComment(lStep, _
                "<%--(.*?)(?=--%>)--%>", _
                cRepat)

            oTextOut = lStep

            oState = IWADConversion.EnumState.Executed
            Return True

        End Function 'Execute


        Private Sub RecordEntry( _
        ByVal iCount As Integer, _
        ByVal lPrior As String, _
        ByVal lStep As String, _
        ByVal iMatch As Match, _
        ByVal iComment As String)
            Dim lLine As Integer
            Dim lPos As Integer

            BExTextServices.Index2LinePos(lStep, iMatch.Index, lLine, lPos)

            RecordStep( _
            oTraceSW, _
            IWADConversionStep.EnumStepState.OK, _
            iComment, _
            iMatch.Index, _
            lLine, _
            lPos, _
            iMatch.Length, _
            lPrior, lStep, iMatch.Value)
        End Sub 'RecordEntry

        Private Function DoRegExComment( _
                ByVal iInput As String, _
                ByVal iInpat As String, _
                ByVal iRepat As String) As String

            Dim liCount As Integer
            Dim iMatch As Match
            Dim lRegEx As New Regex(iInpat)
            Dim lStep As String = iInput
            Dim lPrior As String

            liCount = 0
            ' As in the attribute step, each pass handles one match from the start, with at most
            ' cEndlesslimit passes. Each pass removes a <%-- opener, so the loop ends when none is
            ' left.
            While (Regex.Matches(lStep, iInpat).Count > 0 And (liCount < cEndlesslimit))
                liCount = liCount + 1
                iMatch = lRegEx.Match(lStep, 0)
                oCount = oCount + 1
                lPrior = lStep
                ' The match is cut out and the element is inserted at the same index, with the
                ' comment body passed through EscapingServices.HTMLEncode before it goes into the
                ' content attribute. Example: <%-- note --%> becomes a bi:jspcomment whose content
                ' is the encoded " note ".
                lStep = lStep.Remove(iMatch.Index, iMatch.Length)
                lStep = lStep.Insert(iMatch.Index, _
                        "<bi:jspcomment content=""" & EscapingServices.HTMLEncode(iMatch.Groups(1).Value) & """ />")
                Call RecordEntry(oCount, lPrior, lStep, iMatch, "bijsp:attribute & " & iMatch.Value)

            End While
            Return lStep

        End Function 'DoRegExComment

    End Class 'ConversionStepJSPCommentsMask


#End Region 'Forward Ref STEP XXX >>XXXXXXXXXXXXXXXXXXXXXXXXXXX

End Namespace 'WAD.Conv.J2T
