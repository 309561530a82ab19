Imports System.Text.RegularExpressions
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.conv.T32T

''' <summary>
''' Single steps of the 3.x template conversion, run through a whole batch conversion.
''' </summary>
Public Class T32TStepTests

    Public Sub New()
        BExTrace.TrcBatch.Level = TraceLevel.Error
    End Sub

    ''' <summary>
    ''' Wraps the body in html lines, runs the full Convert and asserts Success before returning.
    ''' Every test built on it therefore fails early if the batch run fails.
    ''' </summary>
    Private Shared Function Converted(ByVal iBody As String) As T32TConverterIn10
        Dim lConverter As New T32TConverterIn10()
        lConverter.TextIN = "<html>" & vbCrLf & iBody & vbCrLf & "</html>"
        Assert.Equal(IWADConversion.EnumConversionResult.Success, lConverter.Convert())
        Return lConverter
    End Function

    <Fact>
    Public Sub UnquotedCodeAttributeKeepsTheFollowingAttributes()
        ' The id value is unquoted server code. The class attribute after it must survive into the
        ' output.
        Dim lConverter As T32TConverterIn10 = Converted("<body><div id=<%=a%> class=""b"">x</div></body>")
        Assert.Contains("<div class=""b"">", lConverter.TextOut)
    End Sub

    <Fact>
    Public Sub SingleQuotedUrlTagIsWrapped()
        Dim lConverter As New T32TConverterIn10()
        Dim lDetails As IWADConversionDetails = lConverter
        ' Only ATTRIBSWRAP runs. A single-quoted href holding a URL tag must become a jspattribute
        ' child with the tag self-closed.
        lConverter.TextIN = "<a href='<SAP_BW_URL x=1>'>R</a>"
        lDetails.ExecuteStep(T32TConverterIn10.EnumSteps.ATTRIBSWRAP)
        Assert.Contains("<a ><bi:jspattribute name=""href""><SAP_BW_URL x=1/>", lDetails.ConvStep(T32TConverterIn10.EnumSteps.ATTRIBSWRAP).TextOut)
    End Sub

    <Fact>
    Public Sub MetaTagIsClosed()
        Dim lDetails As IWADConversionDetails = Converted("<head><meta name=""a"" content=""b""></head><body><p>x</p></body>")
        ' In the NAMESPACEBW step's output, the open meta tag must be written as an empty element.
        Assert.Contains("<meta name=""a"" content=""b""/>", lDetails.ConvStep(T32TConverterIn10.EnumSteps.NAMESPACEBW).TextOut)
    End Sub

    <Fact>
    Public Sub ExecutedStepsReportSuccess()
        Dim lDetails As IWADConversionDetails = Converted("<body><p>x</p></body>")
        ' Calling Execute again on steps the batch run already executed must still return True.
        Assert.True(lDetails.ConvStep(T32TConverterIn10.EnumSteps.PREFIXMIMES).Execute())
        Assert.True(lDetails.ConvStep(T32TConverterIn10.EnumSteps.ATTRIBSWRAP).Execute())
    End Sub

    <Fact>
    Public Sub EveryTextReferenceIsNormalised()
        ' Text references come in two forms, as query strings and as tags, each with lowercase
        ' program and key. After MASKURLTEXT no lowercase "program" may remain; the check is
        ' case-sensitive.
        Dim lDetails As IWADConversionDetails = Converted("<body><p>" & vbCrLf & "SAP_BW_TEXT?program=A&amp;key=B" & vbCrLf & "SAP_BW_TEXT?program=C&amp;key=D" & vbCrLf & _
            "<SAP_BW_TEXT program=""A"" key=""B""/></p><p><SAP_BW_TEXT program=""C"" key=""D""/></p></body>")
        Assert.DoesNotContain("program", lDetails.ConvStep(T32TConverterIn10.EnumSteps.MASKURLTEXT).TextOut)
    End Sub

    <Fact>
    Public Sub QuotedTextTagWithBlanksIsNormalised()
        Dim lDetails As IWADConversionDetails = Converted("<body><p><SAP_BW_TEXT program = ""A"" key = ""B""/></p></body>")
        ' Blanks around "=" are dropped and the names upper-cased. The masked text is
        ' XML-name-encoded, so the expected string is encoded the same way.
        Assert.Contains(Xml.XmlConvert.EncodeName("PROGRAM=""A"" KEY=""B""/"), lDetails.ConvStep(T32TConverterIn10.EnumSteps.MASKURLTEXT).TextOut)
    End Sub

    <Fact>
    Public Sub UnquotedTextTagKeepsTheFollowingTag()
        Dim lDetails As IWADConversionDetails = Converted("<body><p><SAP_BW_TEXT program=A key=B/></p></body>")
        ' The values are unquoted. The masked tag must end at ":SAP_BW_TEXT]" with the closing p
        ' and body tags still after it.
        Assert.Contains(":SAP_BW_TEXT]</p></body>", lDetails.ConvStep(T32TConverterIn10.EnumSteps.MASKURLTEXT).TextOut)
    End Sub

    <Fact>
    Public Sub UpperCaseTemplatePropertiesAreFolded()
        ' An upper-case TEMPLATEPROPERTIES element must still have its COLOR_2 folded into a
        ' COLOR_LIST.
        Dim lConverter As T32TConverterIn10 = Converted("<body><bi:TEMPLATEPROPERTIES><bi:param name=""COLOR_2"" value=""#FF0000""/></bi:TEMPLATEPROPERTIES></body>")
        Assert.Contains("name=""COLOR_LIST""", lConverter.TextOut)
    End Sub

    <Fact>
    Public Sub CommandKeepsThePairsAfterAnEmptyValue()
        ' "a=" has an empty value. The pair b=c after it must still become a parameter named B.
        Dim lConverter As T32TConverterIn10 = Converted("<body><a href=""page?cmd=refresh&amp;a=&amp;b=c"">x</a></body>")
        Assert.Contains("<bi:param name=""B"" value=""c""", lConverter.TextOut)
    End Sub

    <Fact>
    Public Sub RootWithoutAttributesIsNotWrappedAgain()
        Dim lConverter As New T32TConverterIn10()
        ' A bi:bisp root without attributes must not be wrapped in a second root, so "<bi:bisp"
        ' occurs once.
        lConverter.TextIN = "<bi:bisp>" & vbCrLf & "<html><body><p>x</p></body></html>" & vbCrLf & "</bi:bisp>"
        Assert.Equal(IWADConversion.EnumConversionResult.Success, lConverter.Convert())
        Assert.Single(Regex.Matches(lConverter.TextOut, "<bi:bisp"))
        ' The second run reuses the same converter with the bi namespace declared, and its result
        ' is not asserted. Only INSERTROOT's output is checked, for a single xmlns:bi.
        lConverter.TextIN = "<bi:bisp xmlns:bi='http://xml.sap.com/2005/01/bi/wad/bisp'>" & vbCrLf & "<html><body><p>x</p></body></html>" & vbCrLf & "</bi:bisp>"
        lConverter.Convert()
        Assert.Single(Regex.Matches(CType(lConverter, IWADConversionDetails).ConvStep(T32TConverterIn10.EnumSteps.INSERTROOT).TextOut, "xmlns:bi"))
    End Sub

    <Fact>
    Public Sub RootWithAttributesOnTheNextLineIsConverted()
        Dim lConverter As New T32TConverterIn10()
        ' The root's attributes start on the next line.
        lConverter.TextIN = "<bi:bisp" & vbCrLf & "xmlns=""http://www.w3.org/TR/REC-html40"">" & vbCrLf & "<html><body><p>x</p></body></html>" & vbCrLf & "</bi:bisp>"
        Assert.Equal(IWADConversion.EnumConversionResult.Success, lConverter.Convert())
    End Sub

    <Fact>
    Public Sub BatchRunShowsNoWarningForAnotherJspNamespace()
        ' Any window would be closed with OK. Seen must stay empty, so no modal message was shown
        ' during the batch run.
        Using lModal As Modal = Modal.Closing(DialogResult.OK)
            Converted("<bi:bisp xmlns:jsp=""urn:x"">" & vbCrLf & "<body><p>x</p></body>" & vbCrLf & "</bi:bisp>")
            Assert.Empty(lModal.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub BasetypeStepRunsOnATemplateWithALeadingComment()
        Dim lConverter As New T32TConverterIn10()
        Dim lDetails As IWADConversionDetails = lConverter
        ' A comment comes before the root. DETERMINEBASETYPE, run on its own, must still return
        ' True.
        lConverter.TextIN = "<!-- x --><bi:bisp xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp""><bi:item item_id=""A""/></bi:bisp>"
        Assert.True(lDetails.ExecuteStep(T32TConverterIn10.EnumSteps.DETERMINEBASETYPE))
    End Sub

End Class
