' Moves attributes whose value is an embedded <SAP_BW_URL>, <SAP_BW_TEXT> or <% %> tag out of
' their enclosing tag and into a bi:jspattribute child placed right after it. Execute applies
' seven patterns in turn, each through DoRegEx, which rewrites one match per pass and logs it.
' Execute then fixes a doubled slash and always publishes the text as Executed.
Option Explicit On 
Imports System

Imports System.Text.RegularExpressions
Imports com.sap.bi.et.common.BExTrace
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTextServices
Imports System.Xml.Xsl

Namespace T32T
    Friend Class ConversionStep1AttribsWrap
        Inherits ConversionStep
        Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)

            Init(iNo, "STEP1ATTRIB", idtaSteplist, iTraceSW)

        End Sub
        ''' <summary>
        ''' Example for the double-quoted URL pattern: in &lt;a href="&lt;SAP_BW_URL x=1&gt;"
        ''' class=y&gt;, $1 is the space, $2 is href, $3 is " x=1" and $5 is " class=y". The result
        ''' is &lt;a  class=y&gt;&lt;bi:jspattribute name="href"&gt;&lt;SAP_BW_URL
        ''' x=1/&gt;&lt;/bi:jspattribute&gt;, with the attribute's value moved into the child
        ''' element.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean

            oState = IWADConversion.EnumState.Initial
            ResetList()


            Dim lret As Boolean

            '0 Init Substep 1 Fixgaps

            Dim lText As String = oTextIn

            Dim lPatJSP As String
            Dim lRepJSP As String

            'handle explicit doublequotes

            ' <bi:jspattribute name="oc"><SAP_BW_URL&query_without_exception="&bi.trans.A.messagesManager.getLastMessageId()%></bi:jspattribute>


            lPatJSP = "(\s*)([A-Z0-9a-z]+)=""<SAP_BW_URL((.(?!>))*.?)>""(\s*(([^>](?!%>))*))>"
            lRepJSP = "$1$5><bi:jspattribute name=""$2""><SAP_BW_URL$3/></bi:jspattribute>"
            lText = DoRegEx(lText, lPatJSP, lRepJSP)
            'Single quotes 
            ' The URL tag ends in > or in %>; the % of %> stays out of $3.
            lText = DoRegEx(lText, "(\s*)([A-Z0-9a-z]+)='<SAP_BW_URL((.(?!>))*.??)%?>'(\s*(([^>](?!%>))*))>", "$1$5><bi:jspattribute name=""$2""><SAP_BW_URL$3/></bi:jspattribute>")
            'no quotes
            lText = DoRegEx(lText, "(\s*)([A-Z0-9a-z]+)=<SAP_BW_URL((.(?!>))*.??)%?>(\s*(([^>](?!%>))*))>", "$1$5><bi:jspattribute name=""$2""><SAP_BW_URL$3/></bi:jspattribute>")

            'General Javascript

            lPatJSP = "(\s*)([A-Z0-9a-z]+)=""<SAP_BW_TEXT((.(?!>))*.?)>""(\s*(([^>](?!%>))*))>"
            lRepJSP = "$1$5><bi:jspattribute name=""$2""><SAP_BW_TEXT$3/></bi:jspattribute>"
            lText = DoRegEx(lText, lPatJSP, lRepJSP)

            lText = DoRegEx(lText, "(\s*)([A-Z0-9a-z]+)='<SAP_BW_TEXT((.(?!>))*.?)>'(\s*(([^>](?!%>))*))>", "$1$5><bi:jspattribute name=""$2""><SAP_BW_TEXT$3/></bi:jspattribute>")

            lText = DoRegEx(lText, "(\s*)([A-Z0-9a-z]+)=<SAP_BW_TEXT((.(?!>))*.?)>(\s*(([^>](?!%>))*))>", "$1$5><bi:jspattribute name=""$2""><SAP_BW_TEXT$3/></bi:jspattribute>")

            ' Unquoted <%...%> values get style="noquotes" and keep their <% %> markers inside the
            ' child element.
            lText = DoRegEx(lText, "(\s*)([A-Z0-9a-z]+)=<%((.(?!%>))*.?)%>(\s*(([^>](?!%>))*))>", "$1$5><bi:jspattribute style=""noquotes"" name=""$2""><%$3%></bi:jspattribute>")


            ' A URL or text tag written self-closing, such as <SAP_BW_URL x=1/>, leaves the / in
            ' $3. The replacement then yields //> before </bi:jspattribute, and this line turns it
            ' back into />.
            lText = lText.Replace("//></bi:jspattribute", "/></bi:jspattribute")

            oTextOut = lText
            oState = IWADConversion.EnumState.Executed
            lret = True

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
        ''' Replaces the leftmost match on each pass and rescans, for up to cEndlesslimit passes.
        ''' Every entry is labelled "bi:jspattribute &amp; " followed by the matched text.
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
End Namespace
