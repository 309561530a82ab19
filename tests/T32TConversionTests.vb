Imports System.Xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.conv.T32T

Public Class T32TConversionTests

    ''' <summary>
    ''' A 3.x HTML template that is not well-formed XML, since its link and param tags are left
    ''' open. It has object blocks for template properties, a data provider and a chart item with
    ''' COLOR_2, plus a URL tag inside an href. T32TMigrationTests splices extra markup into it with
    ''' Replace.
    ''' </summary>
    Friend Const cTemplate As String = _
        "<html>" & vbCrLf & _
        "<head>" & vbCrLf & _
        "<link href=""/sap/bw/mime/BEx/StyleSheets/BWReports.css"" type=""text/css"" rel=""stylesheet"">" & vbCrLf & _
        "<title>Sample</title>" & vbCrLf & _
        "</head>" & vbCrLf & _
        "<body>" & vbCrLf & _
        "<object><param name=""OWNER"" value=""SAP_BW""><param name=""CMD"" value=""SET_PROPERTIES""><param name=""TEMPLATE_ID"" value=""ZSAMPLE""></object>" & vbCrLf & _
        "<object><param name=""OWNER"" value=""SAP_BW""><param name=""CMD"" value=""SET_DATA_PROVIDER""><param name=""NAME"" value=""DP_1""><param name=""QUERY"" value=""ZQUERY""></object>" & vbCrLf & _
        "<p><a href=""<SAP_BW_URL DATA_PROVIDER='DP_1' CMD='RESET'>"">Reset</a></p>" & vbCrLf & _
        "<object><param name=""OWNER"" value=""SAP_BW""><param name=""CMD"" value=""GET_ITEM""><param name=""NAME"" value=""CHART_1"">" & _
        "<param name=""ITEM_CLASS"" value=""CL_RSR_WWW_ITEM_CHART""><param name=""DATA_PROVIDER"" value=""DP_1""><param name=""COLOR_2"" value=""#FF0000""></object>" & vbCrLf & _
        "</body>" & vbCrLf & _
        "</html>"

    Public Sub New()
        BExTrace.TrcBatch.Level = TraceLevel.Error
    End Sub

    <Fact>
    Public Sub BatchConversionMakesATemplate()
        Dim lConverter As New T32TConverterIn10()
        lConverter.TextIN = cTemplate
        ' Convert runs the whole step sequence in batch.
        Assert.Equal(IWADConversion.EnumConversionResult.Success, lConverter.Convert())

        Dim lDoc As New XmlDocument()
        lDoc.LoadXml(lConverter.TextOut)
        ' XPath 1.0 has no default namespace, so the HTML namespace needs its own prefix, h, next
        ' to bi.
        Dim lNs As New XmlNamespaceManager(lDoc.NameTable)
        lNs.AddNamespace("bi", "http://xml.sap.com/2005/01/bi/wad/bisp")
        lNs.AddNamespace("h", "http://www.w3.org/TR/REC-html40")
        Assert.Equal("bi:bisp", lDoc.DocumentElement.Name)
        Assert.StartsWith("bwmimerep:///sap/bw/mime", lDoc.SelectSingleNode("//h:link/@href", lNs).Value)
        Assert.StartsWith("[SAP_BW_URL:", lDoc.SelectSingleNode("//h:a/@href", lNs).Value)
        Assert.NotNull(lDoc.SelectSingleNode("//bi:templateproperties/bi:param[@name='TEMPLATE_ID']", lNs))
        Assert.NotNull(lDoc.SelectSingleNode("//bi:data_provider[@name='DP_1']/bi:param[@name='QUERY']", lNs))
        ' The chart's COLOR_2 parameter must end up as a COLOR entry with index 2 inside an
        ' ordered COLOR_LIST.
        Dim lList As XmlNode = lDoc.SelectSingleNode("//bi:item[@name='CHART_1']/bi:param[@name='COLOR_LIST' and @type='ORDEREDLIST']", lNs)
        Assert.NotNull(lList.SelectSingleNode("bi:param[@name='COLOR' and @index='2' and @value='#FF0000']", lNs))
    End Sub

    <Fact>
    Public Sub AFailedParseStopsTheRun()
        Dim lConverter As New T32TConverterIn10()
        ' The prefix x is never declared. The run is expected to end Aborted at the parse step.
        lConverter.TextIN = "<html><body><x:tag>text</x:tag></body></html>"
        Assert.Equal(IWADConversion.EnumConversionResult.Aborted, lConverter.Convert())
        Dim lDetails As IWADConversionDetails = lConverter
        Assert.Equal(IWADConversion.EnumState.Aborted, lDetails.ConvStep(T32TConverterIn10.EnumSteps.PARSEJSPDOC).State)
        ' READXML must still be Initial, so nothing ran on after the aborted parse.
        Assert.Equal(IWADConversion.EnumState.Initial, lDetails.ConvStep(T32TConverterIn10.EnumSteps.READXML).State)
    End Sub

End Class
