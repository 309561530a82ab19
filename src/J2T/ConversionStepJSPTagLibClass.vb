' Rewrites JSP text in two converter steps and parses the result into an XML document in a third.
' ConversionStepJSPDirectives turns each <%@ ... %> directive into a jsp:directive element.
' ConversionStepJSPScriptingElements turns declarations, expressions and scriptlets into
' jsp:declaration, jsp:expression and jsp:scriplet elements, or deletes them, depending on a
' choice the user makes once. Both read oTextIn, rewrite it one match at a time in a private loop
' that logs every replacement through RecordStep, and publish oTextOut with the state Executed.
' ConversionStepPARSEJSPDOC hands the text to WADctlConversionEditViewRTF.JSPDocToTemplate and
' keeps the resulting document alongside its indented text.
Option Explicit On
Imports System

Imports System.Text.RegularExpressions
Imports com.sap.bi.et.common.BExTrace
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTextServices
Imports com.sap.bi.et.common.BExXMLServices
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl




Namespace J2T
    ''' <summary>
    ''' Registered under the step id JSPDIRECTIVES. Directive names are matched case-sensitively, so
    ''' &lt;%@ Page %&gt; is left unchanged.
    ''' </summary>
    Friend Class ConversionStepJSPDirectives
        Inherits ConversionStep

        Friend Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)

            Init(iNo, "JSPDIRECTIVES", idtaSteplist, iTraceSW)

        End Sub
        ''' <summary>
        ''' Each directive kind runs through DoRegEx on the output of the previous one, so every
        ''' pattern sees the text as already rewritten. Example: &lt;%@ page language="java"%&gt;
        ''' matches the page pattern with $1 = language="java" and becomes &lt;jsp:directive.page
        ''' language="java" /&gt;. The step always ends as Executed and returns True, even when
        ''' nothing matched.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean

            ResetList()



            '0 Init Substep 1 Fixgaps

            Dim lPat As String
            Dim lRep As String

            Dim lText As String = oTextIn

            '     <%@tagpagelanguage="javascript"%>

            lPat = "<%@\s*tag\s(.*?)(?=%>)%>"
            ' The tag pattern needs whitespace right after "tag", so <%@ taglib ... %> is not
            ' caught here and is left for the taglib rewrite at the end. In every pattern .*? is
            ' lazy and does not cross a line break, so the captured attributes run to the first
            ' %> on the same line.
            lRep = "<jsp:directive.tag $1 />"
            lText = DoRegEx(lText, lPat, lRep)

            lPat = "<%@\s*attribute\s+(.*?)(?=%>)%>"
            lRep = "<jsp:directive.attribute $1 />"
            lText = DoRegEx(lText, lPat, lRep)

            lPat = "<%@\s*variable\s+(.*?)(?=%>)%>"
            lRep = "<jsp:directive.variable $1 />"
            lText = DoRegEx(lText, lPat, lRep)

            lPat = "<%@\s*page\s+(.*?)(?=%>)%>"
            lRep = "<jsp:directive.page $1 />"
            lText = DoRegEx(lText, lPat, lRep)

            lPat = "<%@\s*include\s+(.*?)(?=%>)%>"
            lRep = "<jsp:directive.include $1 />"
            lText = DoRegEx(lText, lPat, lRep)

            lPat = "<%@\s*taglib\s+(.*?)(?=%>)%>"
            lRep = "<jsp:directive.taglib $1 />"
            lText = DoRegEx(lText, lPat, lRep)

            oTextOut = lText
            oState = IWADConversion.EnumState.Executed
            Return True

        End Function
        ''' <summary>
        ''' Converts the match index into a line and column with Index2LinePos, measured in the text
        ''' after the replacement. It then logs an OK entry with the match's index, length and
        ''' value, plus the text before and after the change.
        ''' </summary>
        Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, ByVal iMatch As Match, ByVal iComment As String)
            Dim ldLine As Integer
            Dim ldCol As Integer
            Index2LinePos(lStep, iMatch.Index, ldLine, ldCol)
            RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, ldLine, ldCol, iMatch.Length, _
                       lPrior, lStep, iMatch.Value)
        End Sub
        ''' <summary>
        ''' Replaces only the leftmost match on each pass and then searches the whole text again, so
        ''' each replacement is logged separately with its own before and after text. The loop ends
        ''' when no match is left or after cEndlesslimit passes, whichever comes first; matches
        ''' beyond that limit stay in the returned text. Example: two page directives give two
        ''' passes, two log entries and a third search that finds nothing.
        ''' </summary>
        Private Function DoRegEx(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String

            Dim liCount As Integer
            Dim lregJSPDirective As Regex
            Dim lMatch As Match
            Dim lMatchc As MatchCollection
            Dim lrstep As String
            Dim loldstep As String

            lregJSPDirective = New Regex(iInpat)
            lrstep = iInput
            liCount = 0
            lMatchc = Regex.Matches(lrstep, iInpat)
            While lMatchc.Count > 0 And liCount < cEndlesslimit
                liCount = liCount + 1
                ' Match from position 0 finds the same leftmost occurrence that Replace with a
                ' count of 1 rewrites next, so the logged match is the one that was replaced.
                lMatch = lregJSPDirective.Match(lrstep, 0)
                ' oCount is not reset anywhere in this class, so it keeps counting across all six
                ' DoRegEx calls in one Execute.
                oCount = oCount + 1
                loldstep = lrstep
                lrstep = lregJSPDirective.Replace(lrstep, iRepat, 1)
                ' The log comment is the replacement pattern followed by the matched text, e.g.
                ' "<jsp:directive.page $1 /> <%@ page x %>".
                RecordEntry(oCount, loldstep, lrstep, lMatch, iRepat & " " & lMatch.Value)

                lMatchc = Regex.Matches(lrstep, iInpat)
            End While
            Return lrstep
        End Function
    End Class
    ''' <summary>
    ''' mFirst and mRemove live on the instance. The keep-or-remove question is therefore asked
    ''' once, and the answer applies to every later element and every later Execute of the same step
    ''' object.
    ''' </summary>
    Friend Class ConversionStepJSPScriptingElements
        Inherits ConversionStep
        ''' <summary>
        ''' Stays True until AuthJava has asked the user once.
        ''' </summary>
        Public mFirst As Boolean = True
        ''' <summary>
        ''' Set from the user's answer: True after No, which means scripting elements are deleted
        ''' instead of rewritten.
        ''' </summary>
        Public mRemove As Boolean = True
        ''' <summary>
        ''' Returns True when a scripting element is kept as a jsp tag and False when it is deleted.
        ''' If TrcBatch.TraceError is set, no dialog appears and elements are always kept. Otherwise
        ''' the first call shows a Yes/No box, where Yes keeps and No removes, and every later call
        ''' reuses that answer because mFirst is then False.
        ''' </summary>
        Private Function AuthJava() As Boolean

            If TrcBatch.TraceError Then Return True

            If (mFirst) Then
                mRemove = MsgBox("For security reasons, deploying Java Code on the Server is " & vbCrLf & _
                "not granted to a person with your authorizations," & vbCrLf & _
                "This Template contains Java Code." & vbCrLf & _
                "You should consider one of the alternatives to avoid Scripting Element usage:" & vbCrLf & _
                " a) Using JSTL 1.0 / EL Elements" & vbCrLf & _
                " b) Deploying a Tag-Library" & vbCrLf & _
                "Regarding this Template, you have the following Options: Press " & vbCrLf & _
                "-[Yes]to Retain the Java-Code ( publishing will remove it )" & vbCrLf & _
                "-[No] to Remove All the Java-Code" & vbCrLf & _
                "-[Cancel] To edit the raw file, press [Not implemented Yet]", _
                MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Java Coding Authorization Check ") = MsgBoxResult.No

                mFirst = False
            End If

            Return Not mRemove
        End Function
        Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)

            Init(iNo, "JSPSCRIPTING", idtaSteplist, iTraceSW)

        End Sub
        ''' <summary>
        ''' Declarations run first, then expressions, then scriptlets. The scriptlet pattern needs
        ''' whitespace right after &lt;%, so &lt;%!, &lt;%= and &lt;%-- are never taken as
        ''' scriptlets. Every pattern uses ., which stops at a line break, so only elements that
        ''' open and close on one line are rewritten.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean

            ResetList()



            '0 Init Substep 1 Fixgaps

            Dim lPat As String

            Dim lText As String = oTextIn

            '     <%!Declrations%>
            'java removed <%!Teststatic%>
            '<jsp:declaration contents="Teststatic"/>

            lPat = "<%!(.*?(?=%>))%>"
            ' Group 1 is the text between <%! and the first %> on the line. For example,
            ' <%!Teststatic%> becomes <jsp:declaration content="Teststatic" /> when code is kept.
            lText = DoRegExScripting(lText, lPat, "jsp:declaration")

            ' Expression: <%="expres"%>
            ' <%= a + b %>
            '     <%='<a href=""/>' %>
            lPat = "<%=((.(?!%>))*.?)%>"
            ' Group 1 takes characters while they are not followed by %>, plus one optional last
            ' character, so it ends right before the first %>. Example: <%= a + b %> gives group 1
            ' " a + b ".
            lText = DoRegExScripting(lText, lPat, "jsp:expression")

            'content: <%Scriptlets with some %>

            lPat = "<%\s(.*(?=%>))%>"
            ' The whitespace after <% stays out of group 1, so <% x++; %> yields content "x++; "
            ' with the trailing space.
            lPat = "<%\s((.(?!%>))*.?)%>"
            lText = DoRegExScripting(lText, lPat, "jsp:scriplet")

            oTextOut = lText
            oState = IWADConversion.EnumState.Executed
            Return True

        End Function
        ''' <summary>
        ''' Logs in the same way as the directive step: the line and column come from the text after
        ''' the change.
        ''' </summary>
        Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, ByVal iMatch As Match, ByVal iComment As String)
            Dim ldLine As Integer
            Dim ldCol As Integer
            Index2LinePos(lStep, iMatch.Index, ldLine, ldCol)
            RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, ldLine, ldCol, iMatch.Length, _
                       lPrior, lStep, iMatch.Value)
        End Sub
        ''' <summary>
        ''' Each pass cuts the leftmost match out of the text. If AuthJava allows it, the pass then
        ''' inserts at the same index a self-closing &lt;iRetag content="..." /&gt; element, whose
        ''' content is group 1 passed through HTMLEncode. Because the match is removed before
        ''' asking, a No answer leaves nothing at that spot. The search restarts from the beginning
        ''' of the changed text each time, bounded by cEndlesslimit.
        ''' </summary>
        Private Function DoRegExScripting(ByVal iInput As String, ByVal iInpat As String, ByVal iRetag As String) As String

            Dim liCount As Integer
            Dim lregJSPScripting As Regex
            Dim lMatch As Match
            Dim lMatchc As MatchCollection
            Dim lrstep As String
            Dim loldstep As String


            lregJSPScripting = New Regex(iInpat)
            lrstep = iInput
            liCount = 0
            lMatchc = Regex.Matches(lrstep, iInpat)
            While lMatchc.Count > 0 And liCount < cEndlesslimit
                liCount = liCount + 1
                lMatch = lregJSPScripting.Match(lrstep, 0)
                oCount = oCount + 1
                loldstep = lrstep
                lrstep = lrstep.Remove(lMatch.Index, lMatch.Length)
                ' AuthJava is consulted for every match, but it only shows its dialog on the first
                ' call for this instance.
                If AuthJava() Then
                    lrstep = lrstep.Insert(lMatch.Index, "<" & iRetag & " content=""" & com.sap.bi.et.common.EscapingServices.HTMLEncode(lMatch.Groups(1).Value) & """ />")
                End If
                ' The log entry keeps the original match, including its <% and %>, even when the
                ' element was removed.
                RecordEntry(oCount, loldstep, lrstep, lMatch, iRetag & " " & lMatch.Value)

                lMatchc = Regex.Matches(lrstep, iInpat)
            End While
            Return lrstep
        End Function
    End Class
    ''' <summary>
    ''' Creates a Tagtable from JSP
    ''' </summary>
    ''' <remarks></remarks>
    Partial Friend Class ConversionStepPARSEJSPDOC
        Inherits ConversionStep

        Friend ocxConversionPane As frmConversionParse


        Protected oXDocOut As BExXMLDoc


        Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)

            Init(iNo, "PARSEJSPDOC", idtaSteplist, iTraceSW)

        End Sub
        ''' <summary>
        ''' When the trace switch is at Info level or higher, the run goes through ExecuteVisual
        ''' instead. Otherwise JSPDocToTemplate parses oTextIn into a new document. On failure both
        ''' outputs are cleared and the state becomes Aborted, so the converter receives no
        ''' document.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean
            If oTraceSW.TraceInfo Then
                Return ExecuteVisual()
            End If
            '###Not Debugging
            Dim lret As Boolean
            ResetList()

            'Standard New Routine


            Dim lxDocOut As New BExXMLDoc
            lret = WADctlConversionEditViewRTF.JSPDocToTemplate(oTextIn, lxDocOut, Nothing)
            If Not lret Then
                oTextOut = ""
                oXDocOut = Nothing
                oState = IWADConversion.EnumState.Aborted
                Return False
            End If

            ' The text output is the document's indented form, so it matches what XDocOut holds.
            oTextOut = lxDocOut.ToIndentString
            oXDocOut = lxDocOut
            oState = IWADConversion.EnumState.Executed
            Return True


        End Function
        '<Xml Serialization not sufficient to persist XDoc > 
        Public ReadOnly Property XDocOut() As BExXMLDoc
            Get
                Return oXDocOut
            End Get
        End Property

    End Class

End Namespace
