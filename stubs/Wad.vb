' Stand-in for the host program's designer services (namespaces below com.sap.bi.et.wad): its
' message box, texts, constants and resources, dialog starter, template helpers and tag locator.
Imports System.IO
Imports System.Xml

Namespace com.sap.bi.et.wad

    Public Class Message
        Public Shared Function MsgBox(ByVal iPrompt As String, Optional ByVal iStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal iTitle As String = Nothing) As MsgBoxResult
            Return Interaction.MsgBox(iPrompt, iStyle, If(iTitle, Application.ProductName))
        End Function
    End Class

End Namespace

Namespace com.sap.bi.et.wad.wadconst

    Public Class BINamespaceManager
        Public Const cBISP As String = "http://xml.sap.com/2005/01/bi/wad/bisp"
        Public Const cHTML As String = "http://www.w3.org/TR/REC-html40"

        ''' <summary>
        ''' Prefix bi for the template namespace, h for HTML 4.0.
        ''' </summary>
        Public Shared ReadOnly xmlnsmgr As XmlNamespaceManager = CreateManager()

        Private Shared Function CreateManager() As XmlNamespaceManager
            Dim lMgr As New XmlNamespaceManager(New NameTable())
            lMgr.AddNamespace("bi", cBISP)
            lMgr.AddNamespace("h", cHTML)
            Return lMgr
        End Function
    End Class

    ''' <summary>
    ''' The host's text pool is not to be had: each text is its default, with &amp;1, &amp;2 ...
    ''' replaced by the arguments.
    ''' </summary>
    Public Module WADR3Text
        Public Function WADText(ByVal iKey As String, ByVal iDefault As String, ByVal ParamArray iArgs As String()) As String
            Dim lText As String = iDefault
            For i As Integer = iArgs.Length To 1 Step -1
                lText = lText.Replace("&" & i.ToString(), iArgs(i - 1))
            Next
            Return lText
        End Function

        Public Function R3Text(ByVal iKey As String, ByVal iDefault As String) As String
            Return iDefault
        End Function
    End Module

    Public Class WADDialogStarter
        ''' <summary>
        ''' Shows the form modally over iOwner, or over the active form, and returns its result.
        ''' </summary>
        Public Shared Function ShowDialog(ByVal iForm As Form, Optional ByVal iOwner As Control = Nothing, Optional ByVal iHelp As Object = Nothing, Optional ByVal iContext As Object = Nothing) As DialogResult
            Dim lOwner As IWin32Window = Nothing
            If iOwner IsNot Nothing Then
                lOwner = iOwner.FindForm()
            End If
            If lOwner Is Nothing Then
                lOwner = Form.ActiveForm
            End If
            If lOwner Is Nothing Then
                Return iForm.ShowDialog()
            End If
            Return iForm.ShowDialog(lOwner)
        End Function
    End Class

    Public Class GlobalConst
        Public Class Fonts
            Public Shared ReadOnly EnhancedFontFamily As String = SystemFonts.DefaultFont.FontFamily.Name
            Public Shared ReadOnly StandardFontFamily As String = SystemFonts.DefaultFont.FontFamily.Name
        End Class

        Public Class KeyShortCuts
            Public Shared ReadOnly cHelpGlobal As New KeyShortCut(Keys.F1)
        End Class

        Public Class KeyShortCut
            Private ReadOnly mKey As Keys

            Public Sub New(ByVal iKey As Keys)
                mKey = iKey
            End Sub

            Public Function isKey(ByVal iArgs As KeyEventArgs) As Boolean
                Return iArgs.KeyData = mKey
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Files that the host ships; the stand-ins ship theirs beside this assembly.
    ''' </summary>
    Public Class Resources
        ''' <summary>
        ''' The assembly's own folder (CodeBase, not Location: a test runner's shadow copy holds the
        ''' assembly without its rules folder).
        ''' </summary>
        Friend Shared ReadOnly Folder As String = Path.GetDirectoryName(New Uri(GetType(Resources).Assembly.CodeBase).LocalPath)

        Public Shared ReadOnly T35PARAMMAP As String = Path.Combine(Folder, "rules", "T35PARAMMAP.xml")
        Public Shared ReadOnly MDFile As String = Path.Combine(Folder, "rules", "RSWADMD.xml")

        ''' <summary>
        ''' An identity stylesheet; further templates are put in at the BOTTOM marker.
        ''' </summary>
        Public Const XSLT_IDENTITY_STRING As String = _
            "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"">" & _
            "<xsl:template match=""@*|node()""><xsl:copy><xsl:apply-templates select=""@*|node()""/></xsl:copy></xsl:template>" & _
            "<!--BOTTOM--></xsl:stylesheet>"

        Public Class TagListFile
            Public Shared ReadOnly TagListFileLocation As String = Path.Combine(Folder, "rules", "RSWADTAGLIST.xml")
        End Class
    End Class

    Public Class WADDirectories
        Public Shared ReadOnly WADMDLANGMIME_FN As String = Path.Combine(Resources.Folder, "rules") & Path.DirectorySeparatorChar
    End Class

    ''' <summary>
    ''' The host's named stylesheets: files beside this assembly.
    ''' </summary>
    Public Class rules
        Public Shared ReadOnly HTMLParse2Perrors As String = Path.Combine(Resources.Folder, "rules", "HTMLParse2Perrors.xsl")
        Public Shared ReadOnly T35Template2BISP As String = Path.Combine(Resources.Folder, "rules", "T35Template2BISP.xsl")

        Public Class Template2Errors
            Public Shared ReadOnly ParseErrors2Errors As String = Path.Combine(Resources.Folder, "rules", "ParseErrors2Errors.xsl")
        End Class
    End Class

End Namespace

Namespace com.sap.bi.et.wad.WADServices

    Public Class WADsBIXDoc
        ''' <summary>
        ''' Returns the child of iParent that matches iTemplate (same name, and same name, type and
        ''' index attributes), or appends iTemplate, imported with its children, when there is none.
        ''' </summary>
        Public Shared Function GetOrCreateMatchingParamNode(ByVal iParent As XmlElement, ByVal iTemplate As XmlElement, ByVal iCreate As Boolean) As XmlElement
            For Each lNode As XmlNode In iParent.ChildNodes
                Dim lElement As XmlElement = TryCast(lNode, XmlElement)
                If lElement IsNot Nothing AndAlso lElement.LocalName = iTemplate.LocalName AndAlso _
                   lElement.NamespaceURI = iTemplate.NamespaceURI AndAlso _
                   lElement.GetAttribute("name") = iTemplate.GetAttribute("name") AndAlso _
                   lElement.GetAttribute("type") = iTemplate.GetAttribute("type") AndAlso _
                   lElement.GetAttribute("index") = iTemplate.GetAttribute("index") Then
                    Return lElement
                End If
            Next
            If Not iCreate Then Return Nothing
            Dim lNew As XmlElement = iTemplate
            If lNew.OwnerDocument IsNot iParent.OwnerDocument Then
                lNew = CType(iParent.OwnerDocument.ImportNode(iTemplate, True), XmlElement)
            End If
            Return CType(iParent.AppendChild(lNew), XmlElement)
        End Function
    End Class

    Public Class WADRFCMessageDisplay
        Public Shared Sub processRFCResult(ByVal iMessages As com.sap.bi.et.Communication.BICS_PROV_T_MESSAGE, ByVal iReturnCode As Integer, ByVal iCharset As String, ByVal iFunction As String)
        End Sub

        Public Shared Function ProcessRFCException(ByVal iException As System.Exception, ByVal iReturnCode As Integer, ByVal iFunction As String) As Integer
            Return iReturnCode
        End Function
    End Class

End Namespace

Namespace com.sap.bi.et.wad.pageobjects

    Public Interface IWebTemplate
    End Interface

    Public Class WebTemplate
        ''' <summary>
        ''' Where an error lies: iPosition is "line:column:tag" (line and column 1-based; the tag is
        ''' all after the second colon, so it may carry a prefix), iText the message.
        ''' </summary>
        Public Class GotoLineEventArgs
            Inherits EventArgs

            Public str As String
            Public Row As Integer
            Public Col As Integer
            Public CPos As Integer
            Public Key As TagKey

            Public Sub New(ByVal iSender As Object, ByVal iTemplate As IWebTemplate, ByVal iPosition As String, ByVal iText As String)
                Dim lParts As String() = (iPosition & "::").Split(New Char() {":"c}, 3)
                Integer.TryParse(lParts(0), Row)
                Integer.TryParse(lParts(1), Col)
                Key = New TagKey(lParts(2).TrimEnd(":"c))
                str = iText
                CPos = -1
            End Sub
        End Class

        Public Class TagKey
            Public ReadOnly KeyString As String

            Public Sub New(ByVal iKeyString As String)
                KeyString = iKeyString
            End Sub
        End Class
    End Class

    Public Class WebLibItem
        ''' <summary>
        ''' The render type of a web item: its type attribute.
        ''' </summary>
        Public Shared Function RendType(ByVal iItem As XmlElement) As String
            Return iItem.GetAttribute("type")
        End Function
    End Class

    Public Class WADsLargeData
        ''' <summary>
        ''' The host moves large parameter values out of the document; here they stay in place.
        ''' </summary>
        Public Shared Sub extractLargeData(ByVal iDoc As com.sap.bi.et.common.BExXMLServices.BExXMLDoc)
        End Sub
    End Class

End Namespace

Namespace com.sap.bi.et.wad.wadrtfservices

    Public Class WADTagLocator
        ''' <summary>
        ''' Puts the caret on the first start tag named iTag; does nothing where there is none.
        ''' </summary>
        Public Shared Sub PositionCursorOnTag(ByVal iTag As String, ByVal iRtf As RichTextBox)
            If String.IsNullOrEmpty(iTag) Then Return
            Dim lIndex As Integer = iRtf.Text.IndexOf("<" & iTag, StringComparison.OrdinalIgnoreCase)
            If lIndex >= 0 Then
                iRtf.Select(lIndex, 0)
                iRtf.ScrollToCaret()
            End If
        End Sub
    End Class

End Namespace
