' Restructures the flat bi:param children of template elements into nested parameter chains
' described by a parameter map resource. Execute parses the template text and hands every bi:item,
' every bi:data_provider and the bi:templateproperties elements to ReformatNode. When XPath finds
' no templateproperties, a recursive walk looks for them by local name instead. ReformatNode turns
' each param into a T32ParamNode, which splits a numeric suffix off the name and uses the map to
' build a chain of param elements. It then removes the original params and inserts each chain
' below the element.
Option Explicit On 
Option Strict On

Imports System.Xml
Imports System.Collections
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.wad.pageobjects
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.WADServices.WADsBIXDoc

Namespace T32T

    ''' <summary>
    ''' Insert a parameter folding step into a T32 template for use in a T35 template
    ''' </summary>
    ''' <remarks>
    ''' On basis of the xml variant we do not need document and element, but we need type information
    ''' </remarks>
    Friend Class ConversionStepFoldParameters
        Inherits ConversionStep
        Friend ocxConversionPane As frmConversionParse
        Protected oXDocOut As com.sap.bi.et.common.BExXMLServices.BExXMLDoc

        Friend Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As System.Diagnostics.TraceSwitch)
            Init(iNo, "FoldParameters", idtaSteplist, iTraceSW)
        End Sub

        'options  not needed, create Parameters map
        'determine from the description of type=TEXT|EXCEL the type
        '==========================================================
        ' traverse all items and determine the type of the item
        ' traverse all param and transform into 
        Friend Overrides Function Execute() As Boolean
            ResetList()

            Dim XDocBW As New com.sap.bi.et.common.BExXMLServices.BExXMLDoc()
            Dim XNodeItem As XmlElement
            Dim XNodesParam As XmlNodeList
            Dim lIsBW3x As Boolean = True

            XDocBW.LoadXml(oTextIn)
            If Not lIsBW3x Then
                oTextOut = ""
                oXDocOut = Nothing
                oState = IWADConversion.EnumState.Aborted
                Return False
            End If

            'Find nodes for reformatting = global change
            'process bw3.x items
            For Each XNodeItem In XDocBW.SelectNodes("//bi:item", wadconst.BINamespaceManager.xmlnsmgr)
                ReformatNode(XNodeItem)
            Next
            'process bw3.5 data providers
            For Each XNodeItem In XDocBW.SelectNodes("//bi:data_provider", wadconst.BINamespaceManager.xmlnsmgr)
                ReformatNode(XNodeItem)
            Next

            '... and templateproperties (not unique)
            XNodesParam = XDocBW.SelectNodes("//bi:templateproperties", wadconst.BINamespaceManager.xmlnsmgr)
            ' XPath name matching is case-sensitive, so an uppercase TEMPLATEPROPERTIES element is
            ' reached only by the recursive walk, and that walk runs only when no lowercase one
            ' exists.
            If XNodesParam Is Nothing OrElse XNodesParam.Count = 0 Then
                FindNodeForReformatRecursive(XDocBW.DocumentElement)
            Else
                For Each XNodeItem In XNodesParam
                    ReformatNode(XNodeItem)
                Next
            End If

            oTextOut = XDocBW.ToIndentString
            ' XDocOut therefore returns Nothing after this step even though a document was built;
            ' only the text is passed on.
            oXDocOut = Nothing
            oState = IWADConversion.EnumState.Executed
            Return True
        End Function
        'template without items but with properties
        Private Sub FindNodeForReformatRecursive(ByRef iNode As XmlNode)
            Dim XNodesParam As XmlNodeList
            Dim XNode As XmlNode
            Dim XElement As XmlElement
            If iNode.Name IsNot Nothing Then
                ' Accepts the local name only in lowercase or all uppercase, and requires the
                ' prefix bi and an element node before reformatting.
                If iNode.LocalName = "templateproperties" OrElse iNode.LocalName = "TEMPLATEPROPERTIES" Then
                    If iNode.Prefix = "bi" AndAlso TypeOf iNode Is XmlElement Then
                        XElement = CType(iNode, XmlElement)
                        ReformatNode(XElement)
                    End If
                End If
            End If
            ' After checking the node itself, the walk descends into each child and then continues
            ' with the next sibling, so every node below the document element is reached.
            If iNode.HasChildNodes Then
                XNodesParam = iNode.ChildNodes
                For Each XNode In XNodesParam
                    FindNodeForReformatRecursive(XNode)
                Next
            End If
            If iNode.NextSibling IsNot Nothing Then FindNodeForReformatRecursive(iNode.NextSibling)
        End Sub

        Public ReadOnly Property XDocOut() As com.sap.bi.et.common.BExXMLServices.BExXMLDoc
            Get
                Return oXDocOut
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the param children of one element. The base type selects the parameter-map
        ''' entry: an explicit basetype attribute wins over type, with fixed fallbacks for data
        ''' providers and template properties.
        ''' </summary>
        Private Sub ReformatNode(ByVal iItemNode As XmlElement)
            Dim lBasetype As String
            Dim XNode As XmlElement
            Dim XNodesParam As XmlNodeList
            Dim paramChain As New ArrayList
            XNodesParam = iItemNode.SelectNodes("bi:param", BINamespaceManager.xmlnsmgr)
            If iItemNode.GetAttribute("basetype") <> String.Empty Then
                lBasetype = iItemNode.GetAttribute("basetype")
            Else
                lBasetype = iItemNode.GetAttribute("type")
                ' Only an exact lowercase local name gets a fallback. An uppercase
                ' TEMPLATEPROPERTIES element found by the walk keeps an empty base type unless it
                ' has a type attribute.
                If lBasetype = String.Empty AndAlso _
                        (iItemNode.LocalName = "data_provider" OrElse iItemNode.LocalName.Equals("data_provider")) Then lBasetype = "DATA_PROVIDER"
                If lBasetype = String.Empty AndAlso _
                        (iItemNode.LocalName = "templateproperties" OrElse iItemNode.LocalName.Equals("templateproperties")) Then lBasetype = "TEMPLATE_PARAMETERS"
            End If
            ' All chains are built before any param is removed, because each chain holds a deep
            ' clone of its param taken in Categorize.
            For Each XNode In XNodesParam
                paramChain.Add(New T32ParamNode(XNode, lBasetype))
            Next
            'remove <bi:param> from item
            For Each XNode In XNodesParam
                XNode.ParentNode.RemoveChild(XNode)
            Next
            'insert resulting particle chain into the item xml document
            Dim lParamnode As T32ParamNode
            ' Chains are inserted in the original param order.
            For Each lParamnode In paramChain
                T32ParamNode.InsertParamMerging(iItemNode, lParamnode)
            Next
        End Sub
        Public Class T32ParamNode
            ''' <summary>
            ''' The parameter map is shared by all instances and loaded once from the T35PARAMMAP
            ''' resource by the shared constructor, before the type is first used.
            ''' </summary>
            Shared PARAMMAP As com.sap.bi.et.common.BExXMLServices.BExXMLDoc
            Shared Sub New()
                PARAMMAP = New com.sap.bi.et.common.BExXMLServices.BExXMLDoc
                PARAMMAP.LoadFile(wadconst.Resources.T35PARAMMAP)
            End Sub
            ''' <summary>
            ''' Holds any extra "_n" groups after the index, for example "_2" for "COL_3_2".
            ''' </summary>
            Private mTail As String
            Private mItemType As String
            Private mName As String
            ''' <summary>
            ''' Set to -1 when the name carries no numeric suffix.
            ''' </summary>
            Private mIndex As Integer
            ''' <summary>
            ''' Holds the elements to insert from the item downwards: any list or map nodes come
            ''' first, and the renamed copy of the original param is always last.
            ''' </summary>
            Private mParameterNodeChain As ArrayList
            'constructor
            Friend Sub New(ByVal iParamElement As XmlElement, ByVal iItemType As String)
                Categorize(iParamElement, iItemType)
            End Sub
            'analyse the type of parameter and process respectively
            Private Sub Categorize(ByVal iParamElement As XmlElement, ByVal iItemType As String)
                Log.Debug.Assert(iParamElement.LocalName = "param", "No information provided", "")
                Dim vPost As System.Text.RegularExpressions.Match
                Dim vListNode As XmlElement
                Dim vTypeElement As XmlNode
                Dim vTypeNode As XmlElement
                Dim vChildnode As XmlNode
                Dim vnewchildnode As XmlNode

                mItemType = iItemType
                If mItemType Is Nothing Then mItemType = ""
                mName = iParamElement.GetAttribute("name") 'extract type
                Log.Debug.Assert(mName <> String.Empty, "No information provided", "")
                mName = mName.Trim()
                ' Splits off a trailing numeric suffix. For "COL_3_2" the match starts at "_3", so
                ' mName becomes "COL", mIndex 3 and mTail "_2". Plain "COL" leaves mIndex at -1.
                ' Integer.Parse throws when the suffix is too large for an Integer.
                vPost = System.Text.RegularExpressions.Regex.Match(mName, "(_(\d+)((_\d+)*))$")
                If Not vPost Is Nothing And vPost.Success Then
                    mName = mName.Substring(0, vPost.Index)
                    mIndex = Integer.Parse(vPost.Groups(2).Value)
                    mTail = vPost.Groups(3).Value
                Else
                    mIndex = -1
                    mTail = ""
                End If
                ' Looks first for a map entry with this name and item type, then for any entry
                ' with this name regardless of item type.
                vTypeElement = PARAMMAP.SelectSingleNode("//bi:PARAMMAP[@paramname='" & mName & "' and @itemtype='" & mItemType & "']", BINamespaceManager.xmlnsmgr)
                If vTypeElement Is Nothing Then
                    'relaxation for unknown parameters in an item specification
                    vTypeElement = PARAMMAP.SelectSingleNode("//bi:PARAMMAP[@paramname='" & mName & "']", BINamespaceManager.xmlnsmgr)
                End If
                mParameterNodeChain = New ArrayList

                ' With no map entry, an indexed name becomes an ordered list. "COL_3" yields a new
                ' bi:param with type="ORDEREDLIST" and name="COL_LIST", followed by the param copy
                ' named "COL" with index="3". Without an index, the chain is just the renamed
                ' copy.
                If vTypeElement Is Nothing Then
                    'the default is an atomic parameter of type string
                    If mIndex >= 0 Then
                        'add a collection element
                        Type = EnumT35ParamType.Coll
                        vListNode = iParamElement.OwnerDocument.CreateElement("bi", "param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                        vListNode.SetAttribute("type", "ORDEREDLIST")
                        vListNode.SetAttribute("name", mName & "_LIST")
                        mParameterNodeChain.Add(vListNode)
                    Else
                        Type = EnumT35ParamType.Atomic
                    End If
                    AddAtomic(iParamElement, mIndex)
                ElseIf vTypeElement.ChildNodes.Count = 0 Then
                    'the default is an atomic parameter of type string
                    Type = EnumT35ParamType.Atomic
                    ' A map entry without children makes the param atomic and drops any index, so
                    ' "COL_3" becomes a single param named "COL".
                    AddAtomic(iParamElement, -1)
                Else
                    vTypeNode = CType(vTypeElement, XmlElement)
                    Dim vValue As String
                    vValue = vTypeNode.GetAttribute("category")
                    ' A missing category counts as ATOMIC, and ToUpper makes the comparison
                    ' case-insensitive.
                    If vValue Is Nothing OrElse vValue = String.Empty Then vValue = "ATOMIC"
                    Select Case vValue.ToUpper
                        Case "ATOMIC"
                            Type = EnumT35ParamType.Atomic
                            ' Mapped atomic params also lose their index.
                            AddAtomic(iParamElement)
                        Case "COLLECTION"
                            Type = EnumT35ParamType.Coll
                            'clone it into the copy
                            For Each vChildnode In vTypeNode.ChildNodes
                                'add an identical node into the chain
                                vnewchildnode = iParamElement.OwnerDocument.ImportNode(vChildnode, True)
                                ' ImportNode copies each child of the map entry into the
                                ' template's own document so it can be inserted there. These nodes
                                ' come before the param copy, which keeps the index.
                                mParameterNodeChain.Add(vnewchildnode)
                            Next
                            AddAtomic(iParamElement, mIndex)
                        Case "COMPCOLL"
                            Type = EnumT35ParamType.CompColl
                            For Each vChildnode In vTypeNode.ChildNodes
                                'add an identical node into the chain
                                vnewchildnode = iParamElement.OwnerDocument.ImportNode(vChildnode, True)
                                mParameterNodeChain.Add(vnewchildnode)
                            Next
                            Log.Debug.Assert(mParameterNodeChain.Count > 0, "No information provided", "")
                            ' For COMPCOLL the index goes on the last imported map node instead of
                            ' on the param copy, and for an unindexed name it is written as "-1".
                            ' The cast expects that last child to be an element.
                            CType(mParameterNodeChain.Item(mParameterNodeChain.Count - 1), XmlElement).SetAttribute("index", mIndex.ToString)
                            AddAtomic(iParamElement)
                        Case Else
                            ' An unknown category raises a debug failure message and falls back to
                            ' atomic handling.
                            Log.Debug.Fail("unknown paramtype: " & vValue, "")
                            Type = EnumT35ParamType.Atomic
                            AddAtomic(iParamElement)
                    End Select
                End If
            End Sub
            ''' <summary>
            ''' Deep-clones the original param, renames it to the stripped name and, for a
            ''' non-negative index, adds an index attribute. The clone is appended as the last link
            ''' of the chain.
            ''' </summary>
            Private Sub AddAtomic(ByVal iPAramElement As XmlElement, Optional ByVal iIndex As Integer = -1)
                Dim vnewchildnode As XmlElement
                vnewchildnode = CType(iPAramElement.CloneNode(True), XmlElement)
                vnewchildnode.SetAttribute("name", mName)
                If iIndex >= 0 Then vnewchildnode.SetAttribute("index", iIndex.ToString)
                mParameterNodeChain.Add(vnewchildnode)
            End Sub
            Friend ReadOnly Property Name() As String
                Get
                    Return mName
                End Get
            End Property
            Friend ReadOnly Property Index() As Integer
                Get
                    Return mIndex
                End Get
            End Property
            Friend ReadOnly Property ParameterNodeChain() As ArrayList
                Get
                    Return mParameterNodeChain
                End Get
            End Property
            Public Enum EnumT35ParamType
                Unknown
                Atomic
                CompColl
                Coll
            End Enum
            ''' <summary>
            ''' Unknown, the default value, is replaced during construction by Categorize.
            ''' </summary>
            Friend Type As EnumT35ParamType
            ''' <summary>
            ''' Walks the chain from the item downwards. Each link is passed with the current parent
            ''' to GetOrCreateMatchingParamNode, and the element it returns becomes the parent of
            ''' the next link, so the param copy ends up innermost.
            ''' </summary>
            Public Shared Sub InsertParamMerging(ByVal iItemNode As XmlElement, ByVal iParam As T32ParamNode)
                Dim vParentNode As XmlElement 'process element
                Dim vcur As XmlElement
                vParentNode = iItemNode

                For Each vcur In iParam.ParameterNodeChain
                    vcur = GetOrCreateMatchingParamNode(vParentNode, vcur, True)
                    vParentNode = vcur
                Next
            End Sub


        End Class

    End Class

End Namespace
