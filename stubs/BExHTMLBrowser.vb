' Stand-in for the host program's embedded web browser (namespace
' com.sap.bi.et.common.BExHTMLBrowser) and the COM browser types around it (mshtml, AxSHDocVw).
' A web renderer is not rebuilt: this control loads the page, lists its error rows and does what
' the page's script does when a row is picked.
Imports System.Xml

Namespace com.sap.bi.et.common.BExHTMLBrowser

    ''' <summary>
    ''' Shows the page that Navigate names (a file: URL holding an XHTML page; anything else, such
    ''' as about:blank, is an empty page) as a list of its rows: the elements that carry an
    ''' exchangevalue attribute, each shown with the texts of its td cells. Picking a row does what
    ''' the page's script does: the input fields exchangevalue and exchangestr get the row's
    ''' attributes of the same names, and the field exchangeupdate raises onchange.
    ''' </summary>
    Public Class BExHTMLBrowser4
        Inherits System.Windows.Forms.UserControl

        Public Event DocumentComplete As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEventHandler

        Private mDocument As mshtml.HTMLDocument
        Private ReadOnly mRows As New List(Of XmlElement)()
        Private WithEvents lstRows As New ListBox()

        Public Sub New()
            lstRows.Name = "lstRows"
            lstRows.Dock = DockStyle.Fill
            lstRows.IntegralHeight = False
            Controls.Add(lstRows)
        End Sub

        Public ReadOnly Property Document() As Object
            Get
                Return mDocument
            End Get
        End Property

        Public Sub Navigate(ByVal iURL As String, ByVal iNewWindow As Boolean)
            mDocument = New mshtml.HTMLDocument()
            mRows.Clear()
            lstRows.Items.Clear()
            Dim lUri As Uri = Nothing
            If Uri.TryCreate(iURL, UriKind.Absolute, lUri) AndAlso lUri.IsFile Then
                Dim lPage As New XmlDocument()
                lPage.Load(lUri.LocalPath)
                For Each lInput As XmlElement In lPage.GetElementsByTagName("input")
                    Dim lField As New mshtml.HTMLInputElementClass()
                    lField.value = lInput.GetAttribute("value")
                    mDocument.all.Add(lInput.GetAttribute("name"), lField)
                Next
                For Each lRow As XmlElement In lPage.SelectNodes("//*[@exchangevalue]")
                    Dim lCells As New List(Of String)()
                    For Each lCell As XmlElement In lRow.GetElementsByTagName("td")
                        lCells.Add(lCell.InnerText)
                    Next
                    mRows.Add(lRow)
                    lstRows.Items.Add(String.Join(vbTab, lCells))
                Next
            End If
            RaiseEvent DocumentComplete(Me, New AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent())
        End Sub

        Private Sub lstRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstRows.SelectedIndexChanged
            If lstRows.SelectedIndex < 0 Then Return
            Dim lRow As XmlElement = mRows(lstRows.SelectedIndex)
            CType(mDocument.all.item("exchangevalue"), mshtml.HTMLInputElementClass).value = lRow.GetAttribute("exchangevalue")
            CType(mDocument.all.item("exchangestr"), mshtml.HTMLInputElementClass).value = lRow.GetAttribute("exchangestr")
            CType(mDocument.all.item("exchangeupdate"), mshtml.HTMLInputElementClass).FireOnChange(New EventObj())
        End Sub

        Private Class EventObj
            Implements mshtml.IHTMLEventObj

            Public Property cancelBubble() As Boolean Implements mshtml.IHTMLEventObj.cancelBubble
            Public Property returnValue() As Object Implements mshtml.IHTMLEventObj.returnValue
        End Class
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

        Friend Sub FireOnChange(ByVal iEvent As IHTMLEventObj)
            RaiseEvent onchange(iEvent)
        End Sub
    End Class

    Public Class HTMLDocument
        Public ReadOnly all As New HTMLElementCollection()
    End Class

    ''' <summary>
    ''' The page's named elements; item is Nothing for a name the page does not have.
    ''' </summary>
    Public Class HTMLElementCollection
        Private ReadOnly mItems As New Dictionary(Of String, Object)()

        Public Function item(ByVal iName As Object) As Object
            Dim lItem As Object = Nothing
            mItems.TryGetValue(CStr(iName), lItem)
            Return lItem
        End Function

        Friend Sub Add(ByVal iName As String, ByVal iItem As Object)
            mItems(iName) = iItem
        End Sub
    End Class
End Namespace
