Imports System.Xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.conv.J2T

''' <summary>
''' Runs J2TConverterIn10 over small JSP pages and checks the resulting template XML and the
''' conversion log rows.
''' </summary>
Public Class J2TConversionTests

    ''' <summary>
    ''' Holds one of each JSP construct the steps handle: a taglib and a page directive, a JSP
    ''' comment, an expression inside an attribute value, a scriptlet and a bi tag. JspWizardTests
    ''' reuses it as its input.
    ''' </summary>
    Friend Const cPage As String = _
        "<%@ taglib uri=""bitld"" prefix=""bi"" %>" & vbCrLf & _
        "<%@ page language=""java"" %>" & vbCrLf & _
        "<html><body>" & vbCrLf & _
        "<%-- a comment --%>" & vbCrLf & _
        "<div class=""<%= style %>"">text</div>" & vbCrLf & _
        "<% int i = 0; %>" & vbCrLf & _
        "<bi:item name=""x""/>" & vbCrLf & _
        "</body></html>"

    Public Sub New()
        ' Each test starts at trace level Error. The out-of-sequence test lowers it to Off for
        ' itself.
        BExTrace.TrcBatch.Level = TraceLevel.Error
    End Sub

    <Fact>
    Public Sub BatchConversionMakesATemplate()
        Dim lConverter As New J2TConverterIn10()
        lConverter.TextIN = cPage
        Assert.Equal(IWADConversion.EnumConversionResult.Success, lConverter.Convert())

        Dim lDoc As New XmlDocument()
        ' The output must be well-formed XML, or LoadXml throws and the test fails here.
        lDoc.LoadXml(lConverter.TextOut)
        Dim lNs As New XmlNamespaceManager(lDoc.NameTable)
        lNs.AddNamespace("bi", "http://xml.sap.com/2005/01/bi/wad/bisp")
        lNs.AddNamespace("jsp", "http://java.sun.com/JSP/Page")
        ' The root is bi:bisp with the bi namespace. The attribute expression becomes
        ' bi:jspattribute, the comment becomes bi:jspcomment, the directive becomes
        ' jsp:directive.page, and the scriptlet becomes jsp:scriplet with its Java code in a
        ' content attribute.
        Assert.Equal("bi:bisp", lDoc.DocumentElement.Name)
        Assert.Equal("http://xml.sap.com/2005/01/bi/wad/bisp", lDoc.DocumentElement.GetAttribute("xmlns:bi"))
        Assert.NotNull(lDoc.SelectSingleNode("//bi:jspattribute[@name='class']", lNs))
        Assert.NotNull(lDoc.SelectSingleNode("//bi:jspcomment", lNs))
        Assert.NotNull(lDoc.SelectSingleNode("//jsp:directive.page[@language='java']", lNs))
        Assert.Contains("int i = 0;", lDoc.SelectSingleNode("//jsp:scriplet/@content", lNs).Value)
    End Sub

    <Fact>
    Public Sub TheLogRecordsTheStepsThatMatchedWhenSilent()
        Dim lConverter As New J2TConverterIn10()
        lConverter.Silent = True
        lConverter.TextIN = cPage
        lConverter.Convert()
        ' A set is used so that each step counts once, however many log rows it wrote.
        Dim lSteps As New HashSet(Of String)()
        For Each lRow As CONVERSIONLOG.CONVERSIONSTEPRow In lConverter.DtaStepList.Rows
            lSteps.Add(lRow.STEPID)
        Next
        Assert.Contains("JSPCOMMENTS", lSteps)
        Assert.Contains("INSERTROOT", lSteps)
    End Sub

    <Fact>
    Public Sub RerunningAStepDropsTheLogOfItAndTheStepsAfterIt()
        Dim lConverter As New J2TConverterIn10()
        lConverter.Silent = True
        lConverter.TextIN = cPage
        lConverter.Convert()
        Dim lDetails As IWADConversionDetails = lConverter
        ' After a full run the log holds rows of the last step, INSERTROOT.
        Assert.NotEmpty(lConverter.DtaStepList.Select("STEPID='INSERTROOT'"))
        ' Rerunning JSPCOMMENTS removes the rows of it and every later step. Rows of earlier
        ' steps, such as STEP1PREFIXES, stay.
        lDetails.ExecuteStep(J2TConverterIn10.EnumSteps.JSPCOMMENTS)
        Assert.NotEmpty(lConverter.DtaStepList.Select("STEPID='STEP1PREFIXES'"))
        For Each lRow As CONVERSIONLOG.CONVERSIONSTEPRow In lConverter.DtaStepList.Rows
            ' Each remaining row must come from an earlier step, or from JSPCOMMENTS itself, which
            ' wrote its rows again.
            Assert.True(lRow.STEPNO < J2TConverterIn10.EnumSteps.JSPCOMMENTS OrElse lRow.STEPID = "JSPCOMMENTS", lRow.STEPID)
        Next
    End Sub

    <Fact>
    Public Sub AStepOutOfSequenceRunsOnlyWhenConfirmed()
        BExTrace.TrcBatch.Level = TraceLevel.Off
        Dim lConverter As New J2TConverterIn10()
        lConverter.TextIN = cPage
        Dim lDetails As IWADConversionDetails = lConverter
        Using lModal As Modal = Modal.Closing(DialogResult.No)
            ' With no prior run, JSPCOMMENTS is out of sequence and asks once. No refuses it, so
            ' it returns False and leaves its state Initial.
            Assert.False(lDetails.ExecuteStep(J2TConverterIn10.EnumSteps.JSPCOMMENTS))
            Assert.Single(lModal.Seen)
        End Using
        Assert.Equal(IWADConversion.EnumState.Initial, lDetails.ConvStep(J2TConverterIn10.EnumSteps.JSPCOMMENTS).State)
        Using lModal As Modal = Modal.Closing(DialogResult.Yes)
            Assert.True(lDetails.ExecuteStep(J2TConverterIn10.EnumSteps.JSPCOMMENTS))
        End Using
        Assert.Contains("bi:jspcomment", lConverter.TextOut)
    End Sub

    Private Const cBi As String = "<%@ taglib uri=""bitld"" prefix=""bi"" %>" & vbCrLf

    ''' <summary>
    ''' Converts iPage with default settings and loads the output as XML, so malformed output fails
    ''' the calling test with an XmlException.
    ''' </summary>
    Private Shared Function Converted(ByVal iPage As String) As XmlDocument
        Dim lConverter As New J2TConverterIn10()
        lConverter.TextIN = iPage
        lConverter.Convert()
        Dim lDoc As New XmlDocument()
        lDoc.LoadXml(lConverter.TextOut)
        Return lDoc
    End Function

    <Fact>
    Public Sub AnUnquotedScriptAttributeKeepsTheOtherAttributes()
        ' The unquoted expression must not swallow the id attribute that follows it.
        Dim lDoc As XmlDocument = Converted(cBi & "<div class=<%= style %> id=""d"">text</div>")
        Assert.Equal("d", CType(lDoc.SelectSingleNode("//div"), XmlElement).GetAttribute("id"))
    End Sub

    <Fact>
    Public Sub ADeclarationEndsAtItsOwnClose()
        ' The declaration's content ends at its own %>, with its inner spaces kept, so the
        ' following scriptlet stays a separate element.
        Dim lDoc As XmlDocument = Converted(cBi & "<p><%! int a; %><% b(); %></p>")
        Assert.Equal(" int a; ", lDoc.SelectSingleNode("//*[local-name()='declaration']/@content").Value)
        Assert.NotNull(lDoc.SelectSingleNode("//*[local-name()='scriplet']"))
    End Sub

    <Fact>
    Public Sub ARootThatDeclaresAPrefixGetsNoSecondDeclaration()
        ' Four root forms are tried: a double-quoted declaration, a single-quoted one, none at
        ' all, and one on the next line. Each must load with a single bi:bisp root; a second
        ' xmlns:bi on the root would make LoadXml throw.
        Dim lDoc As XmlDocument = Converted("<bi:bisp xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp"">" & vbCrLf & cBi & "<bi:item name=""x""/></bi:bisp>")
        Assert.Equal("bi:bisp", lDoc.DocumentElement.Name)
        lDoc = Converted("<bi:bisp xmlns:bi='http://xml.sap.com/2005/01/bi/wad/bisp'>" & vbCrLf & cBi & "<bi:item name=""x""/></bi:bisp>")
        Assert.Equal("bi:bisp", lDoc.DocumentElement.Name)
        lDoc = Converted("<bi:bisp>" & vbCrLf & cBi & "<bi:item name=""x""/></bi:bisp>")
        Assert.Equal(1, lDoc.GetElementsByTagName("bi:bisp").Count)
        lDoc = Converted("<bi:bisp" & vbCrLf & " xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp"">" & vbCrLf & cBi & "<bi:item name=""x""/></bi:bisp>")
        Assert.Equal("bi:bisp", lDoc.DocumentElement.Name)
    End Sub

    <Fact>
    Public Sub ATaglibWithThePrefixFirstIsDeclared()
        Dim lDoc As XmlDocument = Converted(cBi & "<%@ taglib prefix=""c"" uri=""ctld"" %>" & vbCrLf & "<c:out value=""x""/>")
        ' Prefix c is bound to urn:jsptld: followed by the taglib's uri, even when prefix comes
        ' before uri.
        Assert.Equal("urn:jsptld:ctld", lDoc.SelectSingleNode("//*[local-name()='out']").NamespaceURI)
    End Sub

    <Fact>
    Public Sub ATaglibClosedWithoutASpaceIsDeclared()
        ' A %> directly after the last attribute still ends the taglib, so bi is declared and the
        ' root is made.
        Dim lDoc As XmlDocument = Converted("<%@ taglib uri=""bitld"" prefix=""bi""%>" & vbCrLf & "<bi:item name=""x""/>")
        Assert.Equal("bi:bisp", lDoc.DocumentElement.Name)
    End Sub

    <Fact>
    Public Sub EachStepReportsItsSuccess()
        Dim lDetails As IWADConversionDetails = New J2TConverterIn10()
        ' Each step from JSPTAGLIB to INSERTROOT runs alone on cPage, without its earlier steps; a
        ' failing step is named by its StepID.
        For lNo As Integer = J2TConverterIn10.EnumSteps.JSPTAGLIB To J2TConverterIn10.EnumSteps.INSERTROOT
            Dim lStep As IWADConversionStep = lDetails.ConvStep(lNo)
            lStep.TextIN = cPage
            Assert.True(lStep.Execute(), lStep.StepID)
        Next
    End Sub

End Class
