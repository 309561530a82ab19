' Makes sure the text has a bi:bisp start tag that declares every namespace prefix listed in
' PrefixesHash. The caller must fill PrefixesHash before Execute runs. Execute adds the bi entry
' if absent and always re-adds jsp with its standard URI. If no bi:bisp tag is found, the whole
' text is wrapped in one. The attribute text of the first such tag is then extended with each
' missing xmlns declaration and written back in place, and the change is recorded as a step.
Imports com.sap.bi.et.common.appl
Imports System.Text.RegularExpressions
Namespace t32t
       
Friend Class ConversionStepInsertRoot
    Inherits ConversionStep
    ''' <summary>
    ''' Maps prefix to namespace URI. Execute changes it, so the bi and jsp entries differ
    ''' afterwards. As a StringDictionary, its keys are case-insensitive and are enumerated in
    ''' lowercase.
    ''' </summary>
    Friend PrefixesHash As New Specialized.StringDictionary

    ''' <summary>
    ''' Values accepted silently as the bi mapping. The loop below replaces them with the standard
    ''' bi URI.
    ''' </summary>
    Public Const cBIJSPTLDURN As String = "urn:jsptld:com.sap.ip.bi.template.nw70.tld"
    Public Const cBIJSPTLD As String = "com.sap.ip.bi.template.nw70.tld"
    Public Const cBIJSPTLD2 As String = "bitld"
    Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
                    ByVal iTraceSW As TraceSwitch)
        Me.Init(iNo, "INSERTROOT", idtaSteplist, iTraceSW)
    End Sub
    Friend Overrides Function Execute() As Boolean
        Me.ResetList()

        Log.Debug.Assert(Not (Me.PrefixesHash Is Nothing), "SET PREFIXESHASH!")

        Dim iStr As String
        Dim iStrLast As String

        Dim iMatch As System.Text.RegularExpressions.Match
        Dim iLine, iColumn As Integer

        iStr = Me.oTextIn

        ' A differing bi URI is only reported, and stays in the hash. The loop below substitutes
        ' the standard URI when writing the declaration. Message boxes appear only when neither
        ' FromF nor TraceError is set, while Log.Push records the message in every case.
        If PrefixesHash.ContainsKey("bi") Then
            If PrefixesHash("bi") = "http://xml.sap.com/2005/01/bi/wad/bisp" Then
            Else
                If Not CONVERSIONLOG.FromF AndAlso Not com.sap.bi.et.common.BExTrace.TrcBatch.TraceError Then MsgBox("Replacing unknown bi urn " & PrefixesHash("bi") & " with http://xml.sap.com/2005/01/bi/wad/bisp")
                Log.Push("Replacing unknown bi urn " & PrefixesHash("bi") & " with http://xml.sap.com/2005/01/bi/wad/bisp")


            End If
        Else
            PrefixesHash.Add("bi", "http://xml.sap.com/2005/01/bi/wad/bisp")
        End If
        If PrefixesHash.ContainsKey("jsp") Then
            If PrefixesHash("jsp") = "http://java.sun.com/JSP/Page" Then
            Else
                If Not CONVERSIONLOG.FromF AndAlso Not com.sap.bi.et.common.BExTrace.TrcBatch.TraceError Then MsgBox("Replacing unknown JSP urn " & PrefixesHash("jsp") & " with http://java.sun.com/JSP/Page")
                Log.Push("Replacing unknown JSP urn " & PrefixesHash("jsp") & " with http://java.sun.com/JSP/Page")

            End If
            ' jsp is removed and added again, so after this point it always maps to the standard
            ' JSP URI.
            PrefixesHash.Remove("jsp")
        End If
        PrefixesHash.Add("jsp", "http://java.sun.com/JSP/Page")
        Dim iPrefixString As String
        Dim iHREF, iPrefix As String
        Dim rgx As Regex
        rgx = New Regex("<bi:bisp(?=[\s/>])([^>]*)>")
        If Not rgx.Match(iStr).Success Then
            iStrLast = iStr
            ' When no bi:bisp start tag is found, the whole text is wrapped in one
            ' whose default namespace is HTML 4.0.
            iStr = "<bi:bisp xmlns=""http://www.w3.org/TR/REC-html40"">" & vbCrLf & iStr & vbCrLf & "</bi:bisp>"
            RecordStep(Me.oTraceSW, IWADConversionStep.EnumStepState.OK, " bi:bisp inserted: ", 0, 0, 0, 10, iStrLast, iStr)
        End If

        ' The lookahead allows whitespace, "/" or ">" after the name, so "<bi:bisp>" matches
        ' while "<bi:bispx" does not. Group 1 is the attribute text.
        rgx = New Regex("<bi:bisp(?=[\s/>])([^>]*)>")
        iMatch = rgx.Match(iStr)
        Log.Debug.Assert(iMatch.Success, "No information provided")

        iPrefixString = iMatch.Groups(1).Value
        Dim m2 As Match
        Dim iSTWAD As String
        Dim rgx2 As Regex
        ' Builds one declaration per prefix. Any URI that is neither the bi nor the JSP URI and
        ' lacks "urn:jsptld:" gets that prefix, so a mapping x → "mytags.tld" becomes
        ' xmlns:x="urn:jsptld:mytags.tld".
        For Each iPrefix In PrefixesHash.Keys
            iSTWAD = PrefixesHash(iPrefix)
            If iPrefix = "bi" Then
                If Not iSTWAD = "http://xml.sap.com/2005/01/bi/wad/bisp" Then
                    If iSTWAD = ConversionStepInsertRoot.cBIJSPTLD OrElse iSTWAD = ConversionStepInsertRoot.cBIJSPTLD2 _
                        OrElse iSTWAD = ConversionStepInsertRoot.cBIJSPTLDURN Then
                    Else
                        If Not CONVERSIONLOG.FromF AndAlso Not com.sap.bi.et.common.BExTrace.TrcBatch.TraceError Then MsgBox("Template namespace bi: mapped to unknown namespace, please relabel !")
                    End If
                    iSTWAD = "http://xml.sap.com/2005/01/bi/wad/bisp"
                End If
            End If
            If iSTWAD.StartsWith("urn:jsptld:") OrElse (iSTWAD = "http://xml.sap.com/2005/01/bi/wad/bisp") OrElse _
                (iSTWAD = "http://java.sun.com/JSP/Page") Then
            Else
                iSTWAD = "urn:jsptld:" & iSTWAD
            End If

            iHREF = "xmlns:" & iPrefix & "=""" & iSTWAD & """"

            ' Matches a declaration of this prefix with either quote style. The backreference
            ' requires the same closing quote, and group 2 is the URI.
            rgx2 = New Regex(Regex.Escape("xmlns:" & iPrefix) & "\s*=\s*([""'])(.*?)\1")
            m2 = rgx2.Match(iPrefixString)
            ' An existing declaration is kept, and a different URI in it only triggers a warning in
            ' interactive runs. Only missing declarations are appended.
            If m2.Success Then
                If m2.Groups(2).Value <> iSTWAD Then
                    If Not CONVERSIONLOG.FromF AndAlso Not com.sap.bi.et.common.BExTrace.TrcBatch.TraceError Then MsgBox("Warning, nonmatching Namespace: Source: " & m2.Groups(2).Value & " <> " & iSTWAD)
                Else
                End If
            Else
                iPrefixString = iPrefixString & " " & iHREF
            End If
        Next
        Dim iStrOriginal As String
        iStrOriginal = iStr
        ' Group 1 is replaced in place. iPrefixString begins with the tag's existing attribute
        ' text and each added declaration starts with a space, so nothing already there is lost.
        iStr = iStr.Remove(iMatch.Groups(1).Index, iMatch.Groups(1).Length)
        iStr = iStr.Insert(iMatch.Groups(1).Index, iPrefixString)
        ' Line and column are taken from the text before the edit, where iMatch was found.
        com.sap.bi.et.common.BExTextServices.Index2LinePos(iStrOriginal, iMatch.Index, iLine, iColumn)
        RecordStep(Me.oTraceSW, IWADConversionStep.EnumStepState.OK, "Namespaces inserted: " & iPrefixString, _
                  iMatch.Index, iLine, iColumn, iMatch.Length, iStrOriginal, iStr, iMatch.Value)

        Me.oTextOut = iStr

        Me.oState = IWADConversion.EnumState.Executed
    End Function
End Class
End Namespace
