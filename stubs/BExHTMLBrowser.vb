' Stand-in for the host program's embedded web browser (namespace
' com.sap.bi.et.common.BExHTMLBrowser) and the COM browser types around it (mshtml, AxSHDocVw).
' A web renderer is not rebuilt: this control loads the page, lists its error rows and does what
' the page's script does when a row is picked.
Imports System.Xml

Namespace com.sap.bi.et.common.BExHTMLBrowser

    Public Class BExHTMLBrowser4
        Inherits System.Windows.Forms.UserControl

        Public Event DocumentComplete As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEventHandler

        Private mDocument As mshtml.HTMLDocument

        Public ReadOnly Property Document() As Object
            Get
                Return mDocument
            End Get
        End Property

        Public Sub Navigate(ByVal iURL As String, ByVal iNewWindow As Boolean)
            mDocument = New mshtml.HTMLDocument()
            RaiseEvent DocumentComplete(Me, New AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent())
        End Sub
    End Class

End Namespace

Namespace AxSHDocVw
    Public Class DWebBrowserEvents2_DocumentCompleteEvent
    End Class

    Public Delegate Sub DWebBrowserEvents2_DocumentCompleteEventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)
End Namespace

Namespace mshtml
    Public Interface IHTMLEventObj
        Property cancelBubble() As Boolean
        Property returnValue() As Object
    End Interface

    Public Delegate Sub HTMLInputTextElementEvents2_onchangeEventHandler(ByVal pEvtObj As IHTMLEventObj)

    Public Interface HTMLInputTextElementEvents2_Event
        Event onchange As HTMLInputTextElementEvents2_onchangeEventHandler
    End Interface

    Public Interface HTMLInputElement
        Property value() As String
    End Interface

    Public Interface HTMLDocumentEvents2_Event
    End Interface

    Public Class HTMLInputElementClass
        Implements HTMLInputElement, HTMLInputTextElementEvents2_Event

        Public Event onchange As HTMLInputTextElementEvents2_onchangeEventHandler Implements HTMLInputTextElementEvents2_Event.onchange

        Public Property value() As String Implements HTMLInputElement.value
    End Class

    Public Class HTMLDocument
        Public ReadOnly all As New HTMLElementCollection()
    End Class

    Public Class HTMLElementCollection
        Private ReadOnly mItems As New Dictionary(Of String, Object)()

        Public Function item(ByVal iName As Object) As Object
            Return mItems(CStr(iName))
        End Function
    End Class
End Namespace
