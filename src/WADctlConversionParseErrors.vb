' Shows template parse errors as an HTML page in an embedded browser and lets that page ask the
' host to jump to a location. SetErrors turns the error XML into the page through two XSLT
' transforms and navigates the browser to it. After each page finishes loading, DocComplete binds
' the page's "exchangeupdate" input to OnHTMLUpdate, which reads two other inputs and raises
' GotoLine with their values. TemplateChanged clears the pane by loading a blank page.
Imports com.sap.bi.et.wad.pageobjects
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExXMLServices

Public Class WADctlConversionParseErrors
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    Friend Enum EPropType
        eptNone
        eptItemTag
        eptTemplate
    End Enum

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

    End Sub
    Public Sub TemplateChanged(ByVal iTemplate As IWebTemplate)
        Log.Push("$Errors Pane Template Changed")
        BExBrowserInplace1.Navigate("about:blank", False)

    End Sub
    Private WithEvents mInp As mshtml.HTMLInputElement
    Private WithEvents mInp2 As mshtml.HTMLInputElementClass
    Private WithEvents mInp3 As mshtml.HTMLInputTextElementEvents2_Event
    Private WithEvents mInpEl As mshtml.HTMLInputElement
    Dim mInpHandler As mshtml.HTMLInputTextElementEvents2_onchangeEventHandler
    Private WithEvents mdoc As mshtml.HTMLDocument
    Private WithEvents mdocev As mshtml.HTMLDocumentEvents2_Event
    Private WithEvents mHTMLInputTextElement_exchangeupdate As mshtml.HTMLInputTextElementEvents2_Event
    Public HTMLValue As String

    ''' <summary>
    ''' Runs when the page changes its "exchangeupdate" input. It refetches the browser's current
    ''' document, because navigation may have replaced it. If either input lookup throws, the
    ''' exception is logged and GotoLine is not raised.
    ''' </summary>
    Private Function OnHTMLUpdate(ByVal e As mshtml.IHTMLEventObj) As Boolean Handles mHTMLInputTextElement_exchangeupdate.onchange

        mdoc = BExBrowserInplace1.Document
        Dim lOPType As String
        Dim lURN As String
        Dim lFound As Boolean = False
        If Not (mdoc Is Nothing) Then

            Try
                lOPType = mdoc.all.item("exchangevalue").value
                lURN = mdoc.all.item("exchangestr").value
                ' Stops the change event from bubbling and cancels its default action, so the page
                ' does not handle it any further.
                e.cancelBubble = True
                e.returnValue = False
                lFound = True
            Catch ex As Exception
                Log.Debug.Exception("parsing", ex)
            End Try

            If lFound Then

                ' Passes this control as the source, Nothing as the second argument, and the
                ' page-supplied operation type and URN.
                RaiseEvent GotoLine(New WebTemplate.GotoLineEventArgs(Me, Nothing, lOPType, lURN))

            End If
        End If

    End Function

    Public Event GotoLine(ByVal iArgs As WebTemplate.GotoLineEventArgs)

    Private Sub DocComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles BExBrowserInplace1.DocumentComplete

        Dim ldoc As Object = Me.BExBrowserInplace1.Document

        ' Uses a late-bound lookup. Assigning to the WithEvents field moves the onchange handler
        ' to this page's element and unhooks the previous page's element.
        mHTMLInputTextElement_exchangeupdate = ldoc.all.item("exchangeupdate")

    End Sub

    Public Sub SetErrors(ByVal ixdoErrors As BExXMLDoc)
        Try
            ' The first transform produces an intermediate document. Only its URN is used, passed
            ' to the second transform as the FILENAME parameter.
            ixdoErrors.AssureCached()
            Dim lNewTemplateXMLDoc As BExXMLDoc
            Dim lTemplatedoc As BExXMLDoc
            Dim lURL As String
            Dim lFilename As String
            Dim lPErrorFilename As String

            Dim lFilenameDoc As BExXMLDoc = ixdoErrors.TransformByRule(rules.HTMLParse2Perrors, Nothing)
            lFilenameDoc.AssureCached()


            lFilename = lFilenameDoc.URN
            lPErrorFilename = String.Empty
            Dim lParameters As New BExXMLServices.BExXSLTArgumentList

            lTemplatedoc = New BExXMLDoc
            ' The second transform runs over an empty root element in the BISP namespace. The
            ' error data reaches the stylesheet only through its parameters, along with the MIME
            ' path and the metadata and tag-list files.
            lTemplatedoc.LoadXml("<BE:TEMPLATEERRORS xmlns:BE=" & Chr(34) & "http://xml.sap.com/2005/01/bi/wad/bisp" & Chr(34) & " />")
            lParameters.AddParam("FILENAME", lFilename)
            If lPErrorFilename <> String.Empty Then lParameters.AddParam("FILENAMEVERRORS", lPErrorFilename)
            lParameters.AddParam("MIMEPATH", WADDirectories.WADMDLANGMIME_FN)
            lParameters.AddFileParam("RSWADMD", Resources.MDFile)
            lParameters.AddFileParam("RSWADTAGLIST", Resources.TagListFile.TagListFileLocation)
            lNewTemplateXMLDoc = lTemplatedoc.TransformByRule(rules.Template2Errors.ParseErrors2Errors, lParameters)

            ' Exposes the generated page as a local URL so the browser can load it.
            lURL = lNewTemplateXMLDoc.AsLocalURL(lNewTemplateXMLDoc.URN)
            BExBrowserInplace1.Navigate(lURL, False)


        Catch eXXSE As BExXMLServiceException
            Log.Debug.Exception("$ctlEditViewHTML.vb:ParseHTMLEdit:577$ Parsing StringFailed:", eXXSE)


            ' On an XML service failure, the message and the incoming error document are saved to
            ' a fresh trace directory and the failure is logged. The browser then shows the
            ' standard error page instead of the errors view.
            Dim lDir As String = BExFileServices.GetUniqueTraceDir("ctlConverstionSetErrors")
            BExFileServices.StringToFile(lDir & "SetErrorsExceptionText.txt", eXXSE.Message)
            If Not (ixdoErrors Is Nothing) Then ixdoErrors.ToFile(lDir & "Errors.xml", True)

            Log.Debug.Exception("$ctlParseErrors.vb:ParseAndAnalyse:213$ NavFail", eXXSE)
            Log.Trace.Exception(eXXSE, "$ctlParseErrors.vb:ParseAndAnalyse:213$ NavFail")
            BExBrowserInplace1.Navigate(BExXThree.ErrorURL(), False)
        End Try
    End Sub

End Class
