' Turns URL-style commands found in XML attribute values into explicit command elements. The text
' is loaded as XML and every element is walked recursively. For each attribute whose value
' contains "cmd=", name=value pairs separated by "&" are parsed from that point. They are then
' written as a bi:attribute/bi:command/bi:param structure, preceded by a comment that copies the
' original attribute, and the attribute itself is left in place. Parsing shares one cursor, passed
' ByRef through GetName, GobbleEqual, GetArg and GobbleAmp in that order. Any of these can set the
' abort flag, which ends parsing of that attribute.
Imports com.sap.bi.et.common.BExXMLServices
Imports System.Xml
Imports System.Text.RegularExpressions
Namespace T32T
Friend Class ConversionStepHandmadeCommands
    Inherits ConversionStep
    Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
                    ByVal iTraceSW As TraceSwitch)
        Me.Init(iNo, "HandmadeCommands", idtaSteplist, iTraceSW)
    End Sub
    Friend Overrides Function Execute() As Boolean
        Me.ResetList()
        Dim iStr As String
        Dim Xdoc As BExXMLDoc
        iStr = Me.oTextIn
        Xdoc = New BExXMLDoc
        Xdoc.LoadXml(iStr)
        ' Attributes are handled before children are visited, so the bi:attribute elements
        ' inserted for an element are walked as well.
        CommandsInAttributes(Xdoc.DocumentElement)
        Me.oTextOut = Xdoc.ToIndentString
        Me.oState = IWADConversion.EnumState.Executed
    End Function
    ''' <summary>
    ''' Depth-first walk: an element's own attributes first, then only child nodes that are
    ''' elements, so text and comment nodes are skipped.
    ''' </summary>
    Private Sub CommandsInAttributes(ByVal iel As XmlElement)
        Dim at As XmlAttribute
        For Each at In iel.Attributes
            CommandsInAttribute(at)
        Next
        Dim el As XmlNode
        For Each el In iel.ChildNodes
            If TypeOf (el) Is XmlElement Then
                CommandsInAttributes(DirectCast(el, XmlElement))
            End If
        Next
    End Sub
    Private Sub CommandsInAttribute(ByVal iAt As XmlAttribute)
        Dim at As XmlAttribute = iAt
        Dim iPos As Integer
        Dim iAbort As Boolean
        Dim iArgList As ArrayList
        Dim iArgument As String
        ' Parsing starts only when "cmd=" occurs in the value. The match is
        ' case-sensitive, and any text before it, such as a URL path, is ignored.
        If at.Value.IndexOf("cmd=") >= 0 Then
            iPos = at.Value.IndexOf("cmd=")
            iAbort = False
            iArgList = New ArrayList
            Dim i As Integer = iPos
            ' Each round reads name, "=", value and "&" in order. For
            ' "x.htm?cmd=reset&data_provider=DP1" it stores [cmd, reset], then [data_provider,
            ' DP1], and ends when no "&" follows the last value.
            Do While (Not iAbort) AndAlso i < at.Value.Length
                Dim iArgName As String = GetName(at.Value, i, iAbort)
                If Not GobbleEqual(at.Value, i, iAbort) Then
                    iAbort = True
                Else
                    iArgument = GetArg(at.Value, i, iAbort)
                End If
                ' A pair is kept only if no step aborted, so a trailing name with no "=" or an
                ' unterminated quoted value is dropped.
                If Not iAbort Then
                    iArgList.Add(New String() {iArgName, iArgument})
                End If
                ' A value must be followed by "&" to continue. At the end of the string this
                ' fails, which is the normal way the loop stops.
                If Not GobbleAmp(at.Value, i, iAbort) Then
                    iAbort = True
                End If
            Loop
            ' Runs even when no pair was stored, which yields an empty bi:command. For example,
            ' "cmd='abc" aborts on the open quote.
            injectCommand(at, iArgList)
        End If
    End Sub
    ''' <summary>
    ''' Reads a name made of letters, digits, "_" and "-" and leaves iPos on the "=". An empty name
    ''' ("=" at the cursor) is returned without aborting. It is stored and later skipped by
    ''' injectCommand.
    ''' </summary>
    Private Function GetName(ByVal iString As String, ByRef iPos As Integer, ByRef iAbort As Boolean) As String
        Dim startsWithSingle As Boolean = False
        Dim startsWithDouble As Boolean = False
        If iString.Length <= iPos Then
            iAbort = True
            Return ""
        End If
        If iString.Substring(iPos).StartsWith("&") Then
            iAbort = True
            Return ""
        End If
        Dim ipos1 As Integer = iPos
        If iString.Substring(iPos).StartsWith("'") OrElse iString.Substring(iPos).StartsWith("""") Then
            iAbort = True
            Return ""
        End If
        Do While (iPos < iString.Length) AndAlso (iString(iPos) <> "'"c) AndAlso _
            (Char.IsLetterOrDigit(iString(iPos)) OrElse ("_-".IndexOf(iString(iPos)) >= 0))
            iPos += 1
        Loop
        ' The name ran to the end of the string with no "=", so the rest is returned and parsing
        ' stops.
        If iPos >= iString.Length Then
            iAbort = True
            Return iString.Substring(ipos1)
        End If
        If iString(iPos) = "="c Then
            Return iString.Substring(ipos1, iPos - ipos1)
        End If
        ' Any other character, such as "." in "a.b=1", stops the name and aborts.
        iAbort = True
        Return iString.Substring(ipos1)
    End Function
    Private Function GobbleEqual(ByVal iString As String, ByRef iPos As Integer, ByRef iAbort As Boolean) As Boolean
        If iString.Length > iPos AndAlso (iString(iPos) = "="c) Then
            iPos += 1
            Return True
        End If
        Return False
    End Function
    Private Function GobbleAmp(ByVal iString As String, ByRef iPos As Integer, ByRef iAbort As Boolean) As Boolean
        If iString.Length > iPos AndAlso iString.Substring(iPos).StartsWith("&") Then
            iPos += "&".Length
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the value at iPos and leaves iPos just after it. A value starting with "&amp;" is
    ''' empty and the cursor stays on the "&amp;" so GobbleAmp can consume it.
    ''' </summary>
    Private Function GetArg(ByVal iString As String, ByRef iPos As Integer, ByRef iAbort As Boolean) As String
        Dim startsWithSingle As Boolean = False
        Dim startsWithDouble As Boolean = False
        If iString.Substring(iPos).StartsWith("&") Then
            Return ""
        End If
        Dim iPos1 As Integer = iPos

        ' A quoted value runs to the matching quote, and the cursor moves past the closing quote.
        ' The next character must be "&" or parsing ends.
        If iString.Substring(iPos).StartsWith("'") Then
            iPos1 = iPos + 1
            startsWithSingle = True
            iPos = iPos1
            Do While (iPos < iString.Length) AndAlso (iString(iPos) <> "'"c)
                iPos += 1
            Loop
            ' No closing quote: the rest of the string is returned and abort is set, so the caller
            ' discards it.
            If iPos >= iString.Length Then
                iAbort = True
                Return iString.Substring(iPos1)

            End If
            Dim iQuotedSingle As String = iString.Substring(iPos1, iPos - iPos1)
            iPos += 1
            Return iQuotedSingle
        End If
        If iString.Substring(iPos).StartsWith("""") Then
            iPos1 = iPos + 1
            startsWithDouble = True
            iPos = iPos1
            Do While (iPos < iString.Length) AndAlso (iString(iPos) <> """"c)
                iPos += 1
            Loop
            If iPos >= iString.Length Then
                iAbort = True
                Return iString.Substring(iPos1)
            End If
            Dim iQuotedDouble As String = iString.Substring(iPos1, iPos - iPos1)
            iPos += 1
            Return iQuotedDouble
        End If
        iPos1 = iPos
        ' An unquoted value runs up to the next "&" or the end of the string. Quotes inside it are
        ' kept as ordinary characters.
        Do While (iPos < iString.Length) AndAlso Not iString.Substring(iPos).StartsWith("&")
            iPos += 1
        Loop
        If iPos >= iString.Length Then
            Return iString.Substring(iPos1)
        End If
        Return iString.Substring(iPos1, iPos - iPos1)

    End Function
    ''' <summary>
    ''' Builds the output in the document's own namespace manager, so the nodes belong to the same
    ''' document as the attribute.
    ''' </summary>
    Private Sub injectCommand(ByVal iAT As XmlAttribute, ByVal iArgList As ArrayList)
        Dim elCmd As XmlElement = iAT.OwnerElement.OwnerDocument.CreateElement("bi", _
                  "attribute", "http://xml.sap.com/2005/01/bi/wad/bisp")
        iAT.OwnerElement.InsertBefore(elCmd, iAT.OwnerElement.FirstChild)

        Dim lComment As XmlNode = iAT.OwnerElement.OwnerDocument.CreateComment( _
            " MANUALWORK: Created for Attribute: which looks like a comment: " _
             & " " & iAT.Name & "=" & """" & iAT.Value & """")
        ' Inserted as first child after elCmd, so the comment ends up directly before the
        ' bi:attribute element.
        iAT.OwnerElement.InsertBefore(lComment, iAT.OwnerElement.FirstChild)

        elCmd.SetAttribute("name", iAT.Name)
        Dim elCMDNew As XmlElement
        elCMDNew = elCmd.OwnerDocument.CreateElement("bi", "command", "http://xml.sap.com/2005/01/bi/wad/bisp")
        elCmd.InsertBefore(elCMDNew, Nothing)
        Dim iArgPair() As String
        For Each iArgPair In iArgList
            If iArgPair(0) <> String.Empty Then
                ' The "cmd" name is matched case-insensitively here, although parsing only starts
                ' on lowercase "cmd=". If "cmd" occurs more than once, the last non-empty value
                ' sets the type.
                If iArgPair(0).ToLower = "cmd" AndAlso iArgPair(1) <> String.Empty Then
                    elCMDNew.SetAttribute("type", iArgPair(1).ToUpper)
                End If
                Dim elParam As XmlElement
                elParam = elCmd.OwnerDocument.CreateElement("bi", "param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                elCMDNew.AppendChild(elParam)
                ' Parameter names are uppercased while values keep their case: "cmd=reset" gives
                ' type="RESET" and a param CMD with value "reset".
                elParam.SetAttribute("name", iArgPair(0).ToUpper)
                If iArgPair(1) <> String.Empty Then
                    elParam.SetAttribute("value", iArgPair(1))
                Else
                    elParam.SetAttribute("value", "")
                End If
            End If
        Next
    End Sub
    Private Sub ProcessCmd(ByVal iString As String)
        Dim m As Match
        m = System.Text.RegularExpressions.Regex.Match(iString, "^[A-Z0-9a-z_]=[^&'""]&amp;[A-Z0-9a-z]+")
        If m.Success Then
            Exit Sub
        End If
        m = System.Text.RegularExpressions.Regex.Match(iString, "^[A-Z0-9a-z_]=[^&'""]&[A-Z0-9a-z]+=")
        If m.Success Then

        End If

    End Sub
    ''' <summary>
    ''' Converts the match offset into line and column within the new text and records an OK step
    ''' with the before and after text.
    ''' </summary>
    Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, _
                ByVal iMatch As Match, ByVal iComment As String)
        Dim iLine, iColumn As Integer
        com.sap.bi.et.common.BExTextServices.Index2LinePos(lStep, iMatch.Index, iLine, iColumn)
        Me.RecordStep(Me.oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, iLine, iColumn, iMatch.Length, lPrior, lStep, iMatch.Value)
    End Sub
    ''' <summary>
    ''' Applies iInpat repeatedly, replacing only the first match each round and recording each
    ''' round as a step.
    ''' </summary>
    Private Function DoRegEx(ByVal iInput As String, ByVal iInpat As String, _
             ByVal iRepat As String) As String
        Dim iCheckCount As Integer
        Dim m As Match
        Dim rgx As New Regex(iInpat)
        Dim lStringToRep As String = iInput
        iCheckCount = 0
        ' The whole string is rescanned every round. If a replacement still matches, the loop runs
        ' until cEndlesslimit rounds.
        Do While rgx.Matches(lStringToRep).Count > 0 And iCheckCount < cEndlesslimit
            iCheckCount += 1
            m = rgx.Match(lStringToRep, 0)
            Me.oCount += 1
            Dim lPreviousString As String = lStringToRep
            lStringToRep = rgx.Replace(lStringToRep, iRepat, 1, 0)
            RecordEntry(Me.oCount, lPreviousString, lStringToRep, m, "bi:jspattribute & " & m.Value)
        Loop
        Return lStringToRep
    End Function
    Private Function DoRegExEnc(ByVal iInput As String, ByVal iInpat As String, _
                 ByVal iRepat As String) As String
        Dim iCheckCount As Integer
        Dim m As Match
        Dim rgx As New Regex(iInpat)
        Dim lStringToRep As String = iInput
        Dim lNewString As String
        iCheckCount = 0
        Do While rgx.Matches(lStringToRep).Count > 0 And iCheckCount < cEndlesslimit
            iCheckCount += 1
            m = rgx.Match(lStringToRep, 0)
            Me.oCount += 1
            Dim lPreviousString As String = lStringToRep

            If m.Success Then
                lStringToRep = lStringToRep.Remove(m.Index, m.Length)
                ' "$1" in iRepat is replaced literally by the UTF-7-encoded text of group 1, and
                ' the result is spliced in at the match position.
                lNewString = iRepat.Replace("$1", com.sap.bi.et.common.EscapingServices.EncStringUTF7(m.Groups(1).Value))
                lStringToRep = lStringToRep.Insert(m.Index, lNewString)

            End If
            lStringToRep = rgx.Replace(lStringToRep, iRepat, 1, 0)

            RecordEntry(Me.oCount, lPreviousString, lStringToRep, m, "bi:jspattribute & " & m.Value)
        Loop
        Return lStringToRep
    End Function
End Class
End Namespace
