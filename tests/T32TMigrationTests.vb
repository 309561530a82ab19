Imports System.Threading.Tasks
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.conv.T32T

Public Class T32TMigrationTests

    Public Sub New()
        BExTrace.TrcBatch.Level = TraceLevel.Error
    End Sub

    ''' <summary>Runs the steps up to Unfold Text BWURL (12) on a 3.x template and returns its text.</summary>
    Private Shared Function UnfoldTextBwUrl(ByVal iTemplate As String) As String
        ' Runs every step whose enum value lies between MASKURLTEXT and UNFOLDTEXTBWURL inclusive,
        ' ignoring each step's return value. Only the last step's state is asserted, and the
        ' converter's TextOut is returned.
        Dim lConverter As New T32TConverterIn10()
        lConverter.TextIN = iTemplate
        Dim lDetails As IWADConversionDetails = lConverter
        ' The loop counts through the enum's integer values, so every value in that range is
        ' executed.
        For i As Integer = T32TConverterIn10.EnumSteps.MASKURLTEXT To T32TConverterIn10.EnumSteps.UNFOLDTEXTBWURL
            lDetails.ExecuteStep(i)
        Next
        Assert.Equal(IWADConversion.EnumState.Executed, lDetails.ConvStep(T32TConverterIn10.EnumSteps.UNFOLDTEXTBWURL).State)
        Return lConverter.TextOut
    End Function

    <Fact>
    Public Sub AnUnquotedUrlInAScriptBeforeAnotherUrlDoesNotHang()
        ' A script holding two URL tags, each inside single quotes.
        Dim lTemplate As String = T32TConversionTests.cTemplate.Replace("</head>", _
            "<script>open('<SAP_BW_URL CMD=""RESET"">'); var b = '<SAP_BW_URL CMD=""PROCESS_HELP_WINDOW"">';</script></head>")
        ' Running on a pool thread turns a step that never ends into a failed assert after 20
        ' seconds rather than a hung test run.
        Dim lRun As Task(Of String) = Task.Run(Function() UnfoldTextBwUrl(lTemplate))
        Assert.True(lRun.Wait(20000), "step 12 did not finish")
        ' Here the first URL tag stands outside any quotes and the second sits in double quotes.
        ' The quoted one must become a variable reference.
        lTemplate = T32TConversionTests.cTemplate.Replace("</head>", _
            "<script><SAP_BW_URL CMD=""RESET""> var b = ""<SAP_BW_URL CMD=""PROCESS_HELP_WINDOW"">"";</script></head>")
        Assert.Contains("var b = BISPJSVAR_BWURL_1_", UnfoldTextBwUrl(lTemplate))
    End Sub

    <Fact>
    Public Sub AResetItemSequenceWithALowercaseItemIsAnchored()
        Dim lOut As String = UnfoldTextBwUrl(T32TConversionTests.cTemplate.Replace("<p>", _
            "<p><a href=""<SAP_BW_URL CMD_1='cmd=reset_item&item=CHART_1'>"">r</a>"))
        ' A reset_item command naming CHART_1 must produce the anchor item __ANCHORID__1000
        ' carrying the chart's item class from cTemplate.
        Assert.Contains("<bi:item name=""__ANCHORID__1000"" type=""CL_RSR_WWW_ITEM_CHART""", lOut)
        lOut = UnfoldTextBwUrl(T32TConversionTests.cTemplate.Replace("<p>", _
            "<p><a href=""<SAP_BW_URL CMD_1='cmd=reset_item&multi=X'>"">r</a>"))
        ' Without an item name in the command, no anchor item is made.
        Assert.DoesNotContain("__ANCHORID__", lOut)
    End Sub

    <Fact>
    Public Sub AResetWithAFilterIsCondensedAfterAResetWithout()
        Dim lOut As String = UnfoldTextBwUrl(T32TConversionTests.cTemplate.Replace("<p>", _
            "<p><a href=""<SAP_BW_URL CMD='RESET_DATA_PROVIDER' DATA_PROVIDER='DP_1'>"">r</a>" & _
            "<a href=""<SAP_BW_URL CMD='RESET_DATA_PROVIDER' DATA_PROVIDER='DP_1' FILTER_IOBJNM='0X' FILTER_VALUE='A'>"">f</a>"))
        ' Two RESET_DATA_PROVIDER links on DP_1, one without a filter and one with. The command
        ' name must appear only once in the output.
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(lOut, "RESET_DATA_PROVIDER").Count)
    End Sub

    <Fact>
    Public Sub ADataProviderCopiedToTheFilterKeepsItsText()
        Dim lOut As String = UnfoldTextBwUrl(T32TConversionTests.cTemplate.Replace("<p>", _
            "<p><a href=""<SAP_BW_URL CMD='RESET_DATA_PROVIDER' DATA_PROVIDER='SAP_BW_TEXT?PROGRAM=P&KEY=K' FILTER_IOBJNM='0X'>"">f</a>"))
        ' The DATA_PROVIDER value is a text reference. Copied into SET_FILTER, it must leave the
        ' value attribute empty and become a bi:text child with program P and key K.
        Assert.Matches("<bi:command type=""SET_FILTER"">\s*<bi:param name=""FILTER_IOBJNM"" value=""0X"" />\s*<bi:param name=""DATA_PROVIDER"" value="""">\s*<bi:text program=""P"" key=""K"" />", lOut)
    End Sub

    <Fact>
    Public Sub AnElementAfterAConvertedTextIsSearchedToo()
        Dim lOut As String = UnfoldTextBwUrl(T32TConversionTests.cTemplate.Replace("<p>", _
            "<p><SAP_BW_TEXT PROGRAM=""P"" KEY=""A""><b><SAP_BW_TEXT PROGRAM=""P"" KEY=""B""></b>"))
        ' The second text tag follows the first inside b. It must be converted as well, so the
        ' search carries on past the first converted text.
        Assert.Contains("<bi:text program=""P"" key=""B"" />", lOut)
    End Sub

    <Fact>
    Public Sub ATextInAScriptBecomesAVariableAndTheScriptStays()
        Dim lOut As String = UnfoldTextBwUrl(T32TConversionTests.cTemplate.Replace("</head>", _
            "<script>var b = ""<SAP_BW_TEXT PROGRAM=""P"" KEY=""K"">"";</script></head>"))
        ' The text in a double-quoted script string must become a bi:javascriptvariable whose name
        ' starts BISPJSVAR_BWTEXT_1_. The script itself must keep "var b = ".
        Assert.Matches("<bi:javascriptvariable name=""BISPJSVAR_BWTEXT_1_[^""]+"">\s*<bi:text program=""P"" key=""K"" />", lOut)
        Assert.Contains("var b = ", lOut)
        lOut = UnfoldTextBwUrl(T32TConversionTests.cTemplate.Replace("</head>", _
            "<script><SAP_BW_TEXT PROGRAM=""P"" KEY=""A""> var b = ""<SAP_BW_TEXT PROGRAM=""P"" KEY=""B"">"";</script></head>"))
        ' With a text tag outside quotes first, the quoted text B must still become the variable.
        Assert.Matches("<bi:javascriptvariable name=""BISPJSVAR_BWTEXT_1_[^""]+"">\s*<bi:text program=""P"" key=""B"" />", lOut)
    End Sub

    <Fact>
    Public Sub AnUnquotedTextInAScriptBeforeAnotherTextDoesNotHang()
        Dim lTemplate As String = T32TConversionTests.cTemplate.Replace("</head>", _
            "<script>var a = '<SAP_BW_TEXT PROGRAM=""P"" KEY=""A"">'; var b = ""<SAP_BW_TEXT PROGRAM=""P"" KEY=""B"">"";</script></head>")
        ' The same 20-second guard against the step looping forever.
        Dim lRun As Task(Of String) = Task.Run(Function() UnfoldTextBwUrl(lTemplate))
        Assert.True(lRun.Wait(20000), "step 12 did not finish")
        ' Only text B, in double quotes, is checked as the variable, since text A stands in single
        ' quotes.
        Assert.Matches("<bi:javascriptvariable name=""[^""]+"">\s*<bi:text program=""P"" key=""B"" />", lRun.Result)
    End Sub

    <Fact>
    Public Sub ATextInAScriptWithALowercaseKeyIsSteppedOver()
        ' The first tag's attribute names are lowercase. It must be stepped over, and the
        ' uppercase second tag still turned into a variable.
        Dim lOut As String = UnfoldTextBwUrl(T32TConversionTests.cTemplate.Replace("</head>", _
            "<script>var a = ""<SAP_BW_TEXT program=""P"" key=""A"">""; var b = ""<SAP_BW_TEXT PROGRAM=""P"" KEY=""B"">"";</script></head>"))
        Assert.Matches("<bi:javascriptvariable name=""[^""]+"">\s*<bi:text program=""P"" key=""B"" />", lOut)
    End Sub

    <Fact>
    Public Sub AScriptWithADecrementIsKeptAsComment()
        Dim lConverter As New T32TConverterIn10()
        ' XML comments may not contain "--". The decrement must still come through the whole
        ' conversion as "n--;".
        lConverter.TextIN = T32TConversionTests.cTemplate.Replace("</head>", "<script>var n = 2; n--;</script></head>")
        Assert.Equal(IWADConversion.EnumConversionResult.Success, lConverter.Convert())
        Assert.Contains("n--;", lConverter.TextOut)
    End Sub

    <Fact>
    Public Sub AnAnchorItemWithACommentHandsItsParamsToTheCommand()
        Dim lConverter As New T32TConverterIn10()
        ' The input is already in bisp form: a SET_ITEM_PARAMETERS command with ANCHORID 1000, and
        ' an anchor item whose first child is a comment placed before its WIDTH parameter.
        lConverter.TextIN = _
            "<bi:bisp xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp"" xmlns=""http://www.w3.org/TR/REC-html40""><html><body>" & _
            "<bi:command type=""SET_ITEM_PARAMETERS""><bi:param name=""INIT_PARAMETERS""/><bi:param name=""ANCHORID"" value=""1000""/></bi:command>" & _
            "<bi:item type=""CL_RSR_WWW_ITEM_TABLE"" name=""__ANCHORID__1000""><!-- copy --><bi:param name=""WIDTH"" value=""300""/></bi:item>" & _
            "</body></html></bi:bisp>"
        Dim lDetails As IWADConversionDetails = lConverter
        ' Only MIGTRANSFORM2 runs, directly on TextIN.
        lDetails.ExecuteStep(T32TConverterIn10.EnumSteps.MIGTRANSFORM2)
        Assert.Equal(IWADConversion.EnumState.Executed, lDetails.ConvStep(T32TConverterIn10.EnumSteps.MIGTRANSFORM2).State)
        ' The WIDTH parameter must still reach the output despite the comment in front of it.
        Assert.Contains("<bi:param name=""WIDTH"" value=""300"" />", lConverter.TextOut)
    End Sub

End Class
