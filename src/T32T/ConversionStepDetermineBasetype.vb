' Parses the template text as XML and looks at every bi:item element that has an item_id but no
' type attribute. It collects those ids and pushes a message naming each one to the log. The
' document is returned both as indented text in oTextOut and as the document object behind
' XDocOut, and Execute reports True.
Option Explicit On 
Option Strict On

Imports com.sap.bi.et.common.appl

Namespace T32T

    ''' <summary>
    ''' Inserts the type for an item into a bi:webitem node  
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class ConversionStepDetermineBasetype
        Inherits ConversionStep

        Friend ocxConversionPane As frmConversionParse
        Protected oXDocOut As com.sap.bi.et.common.BExXMLServices.BExXMLDoc

        Friend Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As System.Diagnostics.TraceSwitch)
            Init(iNo, "DetermineBasetype", idtaSteplist, iTraceSW)
        End Sub

        Friend Overrides Function Execute() As Boolean
            ResetList()

            'Drive Conversion
            Dim XDocBW As New com.sap.bi.et.common.BExXMLServices.BExXMLDoc()
            Dim CachedInfo As New Collections.Hashtable
            XDocBW.LoadXml(oTextIn)
            Dim lXNodeItem As Xml.XmlElement

            Dim itemIdlist As New ArrayList
            Dim all As Xml.XmlNodeList
            all = XDocBW.SelectNodes("//bi:item", com.sap.bi.et.wad.wadconst.BINamespaceManager.xmlnsmgr)
            Dim tItemID As String
            Dim tNode As Xml.XmlElement

            ' Every bi:item element of the document is visited.
            For Each lXNodeItem In all 'traverse the items of the template
                With lXNodeItem
                    ' Items that already carry a type, or that have no item_id, are left
                    ' untouched.
                    If lXNodeItem.GetAttribute("item_id") <> String.Empty AndAlso _
                       lXNodeItem.GetAttribute("type") = String.Empty Then

                        tItemID = lXNodeItem.GetAttribute("item_id")
                        itemIdlist.Add(tItemID)
                        'Determine design element 
                        tNode = Nothing

                        If tNode Is Nothing Then
                            Log.Push("$Item " & tItemID & " not found")
                        Else
                            'check for basic types
                            CachedInfo.Add(tItemID, com.sap.bi.et.wad.pageobjects.WebLibItem.RendType(tNode))
                            ' The render type is cached under the item id. Hashtable.Add throws if
                            ' the same item_id reaches this point twice.
                            lXNodeItem.SetAttribute("webitem", CStr(CachedInfo.Item(lXNodeItem.GetAttribute("item_id"))))
                            lXNodeItem.SetAttribute("type", tNode.GetAttribute("type"))
                        End If
                    End If
                End With
            Next

            'Finish Conversion
            'Set Result Variables
            oTextOut = XDocBW.ToIndentString
            ' Kept for the XDocOut property, which returns Nothing until Execute has run.
            oXDocOut = XDocBW
            oState = IWADConversion.EnumState.Executed
            Return True
        End Function

        Public ReadOnly Property XDocOut() As com.sap.bi.et.common.BExXMLServices.BExXMLDoc
            Get
                Return oXDocOut
            End Get
        End Property

    End Class
End Namespace
