Imports System.Xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExXMLServices
Imports com.sap.bi.et.wad.wadconst

Namespace T32T
	Friend Class ConversionStepUnfoldTEXTBWURL
        Inherits ConversionStep

#Region "Classfields"

        ''' <summary>
        ''' Filled by SortLDOCChildren for one LDOC command at a time and emptied by
        ''' GenerateLDOCCommandFromSortedChildren.
        ''' </summary>
        Private lVariableParameters As System.Collections.ArrayList
        Private lLdocParameters As System.Collections.ArrayList
        Private lDataproviderParameters As System.Collections.ArrayList
        Private lFilterParameters As System.Collections.ArrayList

        Private lRestParameters As System.Collections.ArrayList

        ''' <summary>
        ''' Counter hand out to create unique names for temporary Javascript variables
        ''' </summary>
        ''' <remarks></remarks>
        Private mJSVarCNT As Integer = 0

        ''' <summary>
        ''' List of attributes (XmlAttribute) that could only be set to empty strings, but that still stay in the tree and need to be deleted eventually
        ''' </summary>
        ''' <remarks></remarks>
        Private lAttributeList As New System.Collections.ArrayList

	    ''' <summary>
	    ''' This arraylist holds information about the elements of the xml tree that should be 
	    ''' removed from here to somewhere else (= this is a move).
	    ''' </summary>
	    ''' <remarks></remarks>
	    Private lAlMarkedElementsForMove As New System.Collections.ArrayList

	    ''' <summary>
	    ''' This arraylist holds information about the elements of the xml tree that should be 
	    ''' removed from here to do a delete
	    ''' </summary>
	    ''' <remarks></remarks>
	    Private lAlMarkedElementsForDelete As New System.Collections.ArrayList

#End Region

#Region "constructor-destructor"

        Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)
            MyBase.New()
            MyBase.Init(iNo, "Unfold Text BWURL", idtaSteplist, iTraceSW)
        End Sub

#End Region

#Region "Execution"

        Friend Overrides Function Execute() As Boolean

            Dim lRet As Boolean
            Dim lCurXmlText As String

            Me.ResetList()

            lCurXmlText = Me.oTextIn

            Dim lcurXmlDoc As New BExXMLDoc()

            lcurXmlDoc.LoadXml(lCurXmlText)

            Me.SAP_BW_URLInAttributes(lcurXmlDoc.DocumentElement)

            Me.SAP_BW_URLInScripts(lcurXmlDoc.DocumentElement, Nothing)

            '' Reorder nodes before merging them, LDOC ones for example
            Me.ResolveCommandSequences(lcurXmlDoc.DocumentElement)

            ' Runs after the sequences have been broken into single commands, so LDOC commands
            ' produced from cmd_N values are split here too.
            Me.ResolveLDOCCommands(lcurXmlDoc.DocumentElement)

            '' Inject text
            Me.SAPBWTEXTInAttributes(lcurXmlDoc.DocumentElement)

            ' Removes the attributes that SAPBWTEXTInAttributes set to %DELETE%, before the later
            ' passes serialize the tree.
            Me.DeleteMarkedAttributes()

            Me.SAP_BW_TEXTInScripts(lcurXmlDoc.DocumentElement, Nothing)

            Me.SAPBWTextInTextNodes(lcurXmlDoc.DocumentElement, True)

            Me.oTextOut = lcurXmlDoc.ToIndentString

            '' Let's create first templateproperties container as parent of the flat
            '' list of linear commands.
            '' Should disappear at end and be converted
            Dim lRegEx As String
            Dim lReplace As String

            ' Keeps the attributes of the opening tag through $1. Example: <bi:templateproperties
            ' a="1"> becomes <bi:item type="CL_RSR_WWW_TEMPLATE_PROPERTIES" a="1">.
            lRegEx = "<[^>^/]*bi:templateproperties([^<]*)>"
            lReplace = "<bi:item type=""CL_RSR_WWW_TEMPLATE_PROPERTIES""$1>"
            Me.oTextOut = Me.DoRegEx(Me.oTextOut, lRegEx, lReplace)

            lRegEx = "<\s*/bi:\s*templateproperties\s*>"
            lReplace = "</bi:item>"
            Me.oTextOut = Me.DoRegEx(Me.oTextOut, lRegEx, lReplace)

            ' The template properties rename above worked on the text, so the tree is parsed again
            ' from it.
            lcurXmlDoc.LoadXml(Me.oTextOut)

            Me.CreateBI_COMMAND_ITEMSFromCommands(lcurXmlDoc.DocumentElement)

            Me.oTextOut = lcurXmlDoc.ToIndentString

            lcurXmlDoc.LoadXml(Me.oTextOut)
            Me.RemoveDoubleCommandParameters(lcurXmlDoc.DocumentElement)

            Me.oTextOut = lcurXmlDoc.ToIndentString

            lcurXmlDoc.LoadXml(Me.oTextOut)
            ' RESET_ITEM commands get their anchors before EnrichEmptyCommands derives further
            ' RESET_ITEM types. The split below skips untyped commands, so typing must happen
            ' first.
            Me.MaskExistingResetItemCommands(lcurXmlDoc.DocumentElement)

            Me.oTextOut = lcurXmlDoc.ToIndentString

            lcurXmlDoc.LoadXml(Me.oTextOut)
            Me.EnrichEmptyCommands(lcurXmlDoc.DocumentElement)

            Me.oTextOut = lcurXmlDoc.ToIndentString

            lcurXmlDoc.LoadXml(Me.oTextOut)
            Me.SplitFilterAndDataproviderPropertiesFromRest(lcurXmlDoc.DocumentElement)

            Me.oTextOut = lcurXmlDoc.ToIndentString

            lcurXmlDoc.LoadXml(Me.oTextOut)
            ' Looks for the SET_FILTER and SET_DATAPROVIDER_PROPERTIES siblings created by the
            ' previous pass.
            Me.CondenseResetDataProviderCommands(lcurXmlDoc.DocumentElement)

            Me.oTextOut = lcurXmlDoc.ToIndentString

            Me.oState = IWADConversion.EnumState.Executed

            Return lRet
        End Function

        Private Sub CondenseResetDataProviderCommands(ByRef iXmlElement As Xml.XmlElement)
            Dim lXmlelement As Xml.XmlElement
            Dim lNode As Xml.XmlNode
            Dim llistOfResetCommands As Xml.XmlNodeList
            Dim lResetDataproviderCommands As ArrayList

            llistOfResetCommands = iXmlElement.SelectNodes("//bi:command[@type=""RESET_DATA_PROVIDER""]", Wadconst.BINamespaceManager.xmlnsmgr)

            '' Find all reset_dataprovider commands that may be condensed
            lResetDataproviderCommands = New ArrayList()
            ' The selected node list does not stay reliable once the document changes. It is
            ' copied first, and the removals are only queued while looping.
            For Each lNode In llistOfResetCommands
                lResetDataproviderCommands.Add(lNode)
            Next
            For Each lNode In lResetDataproviderCommands
                If TypeOf lNode Is Xml.XmlElement Then
                    lXmlelement = CType(lNode, Xml.XmlElement)
                Else
                    Continue For
                End If

                Dim lSibNode As Xml.XmlNode


                ' The sibling can be anywhere under the same parent, before or after the reset
                ' command. SET_FILTER is tried first, then SET_DATAPROVIDER_PROPERTIES.
                lSibNode = lXmlelement.SelectSingleNode("../bi:command[@type=""SET_FILTER""]", Wadconst.BINamespaceManager.xmlnsmgr)
                If lSibNode Is Nothing Then
                    lSibNode = lXmlelement.SelectSingleNode("../bi:command[@type=""SET_DATAPROVIDER_PROPERTIES""]", Wadconst.BINamespaceManager.xmlnsmgr)
                End If

                If lSibNode Is Nothing Then
                    Continue For
                End If

                '' Currently the only params of a reset_dataprovider command is data_provider and multi (which is starred)
                '' and of one and two parameters. The latter is allowed if one of them is data_provider
                Dim lParamList As Xml.XmlNodeList

                lParamList = lXmlelement.SelectNodes("bi:param", Wadconst.BINamespaceManager.xmlnsmgr)

                If lParamList.Count <= 2 Then
                    Dim lXmlParamNode As Xml.XmlNode
                    Dim lXmlParamElement As Xml.XmlElement
                    Dim lXmlParamName As String

                    Dim lHasDataprovider As Boolean = False
                    Dim lHasMulti As Boolean = False
                    For Each lXmlParamNode In lParamList
                        If TypeOf lXmlParamNode Is Xml.XmlElement Then
                            lXmlParamElement = CType(lXmlParamNode, Xml.XmlElement)
                            lXmlParamName = lXmlParamElement.GetAttribute("name")
                            If lXmlParamName.ToUpper.Equals("DATA_PROVIDER") Then
                                lHasDataprovider = True
                            End If
                            If lXmlParamName.ToUpper.Equals("MULTI") Then
                                lHasMulti = True
                            End If
                        End If
                    Next
                    ' AndAlso binds tighter than OrElse, and And binds tighter than OrElse too.
                    ' The test is therefore (DATA_PROVIDER alone) or (DATA_PROVIDER plus MULTI,
                    ' two parameters). Example: a RESET_DATA_PROVIDER with only DATA_PROVIDER=DP1
                    ' is removed, but one with DATA_PROVIDER and ITEM stays.
                    If lHasDataprovider AndAlso lParamList.Count = 1 OrElse _
                        lHasDataprovider And lHasMulti And lParamList.Count = 2 Then
                        Me.markElementForDeletion(lXmlelement, lXmlelement.ParentNode)
                    End If
                End If

            Next

            ' Deletions are queued during the loop and carried out here, after all reset commands
            ' have been examined.
            deleteMarkedElements()
        End Sub

        ''' <summary>
        '''  This function takes any command except SET_FILTER and SET_DATAPROVIDER_PROPERTIES,
        '''  moves its filter parameters into a new SET_FILTER command and its data provider
        '''  properties into a new SET_DATAPROVIDER_PROPERTIES command
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SplitFilterAndDataproviderPropertiesFromRest(ByRef iXmlElement As System.Xml.XmlElement)

            Dim lXmlNode As Xml.XmlNode

            Dim llistOfAllCommands As Xml.XmlNodeList
            llistOfAllCommands = iXmlElement.SelectNodes("//bi:command", Wadconst.BINamespaceManager.xmlnsmgr)

            For Each lXmlNode In llistOfAllCommands
                If Not TypeOf lXmlNode Is Xml.XmlElement Then
                    Log.Debug.Fail("A command has to be a xml.xmlelement, and it is not!", "")
                    Continue For
                End If

                Dim lCurrentCommand As Xml.XmlElement = CType(lXmlNode, Xml.XmlElement)

                Dim lType As String = lCurrentCommand.GetAttribute("type")
                ' Commands without a type are skipped here. For this reason EnrichEmptyCommands
                ' runs before this pass in Execute.
                If lType.Equals(String.Empty) Then
                    Log.Debug.Fail("command with no type should not happen at this time, should it?!?", "")
                    Continue For
                End If

                '' reset variables
                Dim lNewResetParamCmdNode As Xml.XmlElement
                ' VB keeps the value of a local that is declared inside a loop body without an
                ' initializer from one iteration to the next. These two are therefore cleared
                ' explicitly at the end of each processed command, so they cannot carry a
                ' parameter over to the next command.
                Dim lNewResetMultiParamCmdNode As Xml.XmlElement

                '' initialize variables
                Dim lNewFilterCmdNode As Xml.XmlElement = Nothing
                Dim lNewHelperCmdNode As Xml.XmlElement = Nothing

                Dim lReadRest As Boolean = True
                If lType.ToUpper.Equals("SET_FILTER") Then
                    lReadRest = False
                End If
                If lType.ToUpper.Equals("SET_DATAPROVIDER_PROPERTIES") Then
                    lReadRest = False
                End If

                If lReadRest = True Then
                    Dim lSearchDataproviderParam As Boolean = False
                    Dim lSearchMultiParam As Boolean = False

                    Dim lChildNodes As Xml.XmlNodeList
                    Dim lChildNode As Xml.XmlNode
                    lChildNodes = lCurrentCommand.ChildNodes

                    Dim lTempChildArray As New ArrayList

                    ' Non-helper parameters are moved with AppendChild, which removes them from
                    ' the live ChildNodes list. Enumerating a snapshot keeps every parameter in
                    ' view while the moves happen.
                    For Each lChildNode In lChildNodes
                        lTempChildArray.Add(lChildNode)
                    Next

                    '' Take all command parameters
                    For Each lChildNode In lTempChildArray
                        If TypeOf lChildNode Is Xml.XmlElement Then

                            '' Evaluate command parameter
                            Dim lChildElement As Xml.XmlElement = CType(lChildNode, Xml.XmlElement)

                            If lChildElement.Name.ToLower.Equals("bi:param") Then

                                Dim lAttName As String = lChildElement.GetAttribute("name")
                                Dim lAttValue As String = lChildElement.GetAttribute("value")
                                Dim lAttIndex As String = lChildElement.GetAttribute("index")
                                Dim lAttType As String = lChildElement.GetAttribute("type")

                                '' Take all command parameter entries
                                Dim lIsFilter As Boolean = False
                                Dim lIsDataproviderProperty As Boolean = False
                                Dim lIsHelper As Boolean = True

                                Dim lAttNameUpper As String = lAttName.ToUpper
                                ' Parameter names are classified case-insensitively. Names
                                ' starting with FILTER go to SET_FILTER. Names starting with UHR,
                                ' ZERO, STRUCTURE_NAME or SUPPRESSION, and the exact names
                                ' SHOW_SCALING_FACTORS, SIGN_PRESENTATION, FULL_CONCAT_KEYS,
                                ' SHOW_DOCUMENTS and SHOW_DR_LINKS, go to
                                ' SET_DATAPROVIDER_PROPERTIES. DATA_PROVIDER and MULTI stay on the
                                ' original command. Any other parameter stays where it is.
                                If lAttNameUpper.StartsWith("FILTER") Then
                                    lIsFilter = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.StartsWith("UHR") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.StartsWith("ZERO") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.Equals("DATA_PROVIDER") Then
                                    lSearchDataproviderParam = True
                                    lIsHelper = True
                                ElseIf lAttNameUpper.Equals("SHOW_SCALING_FACTORS") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.Equals("SIGN_PRESENTATION") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.Equals("FULL_CONCAT_KEYS") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.Equals("SHOW_DOCUMENTS") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.Equals("SHOW_DR_LINKS") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.StartsWith("STRUCTURE_NAME") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.StartsWith("SUPPRESSION") Then
                                    lIsDataproviderProperty = True
                                    lIsHelper = False
                                ElseIf lAttNameUpper.Equals("MULTI") Then
                                    lSearchMultiParam = True
                                    lIsHelper = True
                                End If

                                '' Dealing with the params
                                If lIsFilter Then
                                    If lNewFilterCmdNode Is Nothing Then

                                        '' Check whether the current node has a parent node, and if this is a command itself
                                        Dim lPossiblyParentCommand As Xml.XmlNode
                                        lPossiblyParentCommand = lCurrentCommand.ParentNode

                                        ' Both branches take only the owner document from the
                                        ' element they pass. The placement is the same either way:
                                        ' the new SET_FILTER goes directly after the current
                                        ' command.
                                        If TypeOf lPossiblyParentCommand Is Xml.XmlElement Then
                                            ' the node to insert is not YET in the xml tree:
                                            lNewFilterCmdNode = Me.CreateCommandElement(CType(lPossiblyParentCommand, Xml.XmlElement), "SET_FILTER")
                                            AddCommandElementAfter(lNewFilterCmdNode, lCurrentCommand)
                                        Else
                                            lNewFilterCmdNode = Me.CreateCommandElement(lCurrentCommand, "SET_FILTER")
                                            AddCommandElementAfter(lNewFilterCmdNode, lCurrentCommand)
                                        End If
                                    End If

                                    '' move node to new cmd node
                                    If lIsHelper Then
                                        Dim lNewNode As Xml.XmlElement = CloneXmlElementDeep(lChildElement)
                                        lNewFilterCmdNode.AppendChild(lNewNode)
                                    Else
                                        lNewFilterCmdNode.AppendChild(lChildElement)
                                    End If

                                End If

                                If lIsDataproviderProperty Then
                                    If lNewHelperCmdNode Is Nothing Then
                                        Dim lPossiblyParentCommand2 As Xml.XmlNode
                                        lPossiblyParentCommand2 = lCurrentCommand.ParentNode

                                        If TypeOf lPossiblyParentCommand2 Is Xml.XmlElement Then
                                            lNewHelperCmdNode = Me.CreateCommandElement(CType(lPossiblyParentCommand2, Xml.XmlElement), "SET_DATAPROVIDER_PROPERTIES")
                                        Else
                                            lNewHelperCmdNode = Me.CreateCommandElement(lCurrentCommand, "SET_DATAPROVIDER_PROPERTIES")
                                        End If
                                        ' The properties command goes before an already created
                                        ' filter command, otherwise directly after the current
                                        ' command. Either way the result reads: original command,
                                        ' SET_DATAPROVIDER_PROPERTIES, SET_FILTER.
                                        If lNewFilterCmdNode Is Nothing Then
                                            AddCommandElementAfter(lNewHelperCmdNode, lCurrentCommand)
                                        Else
                                            AddCommandElementBefore(lNewHelperCmdNode, lNewFilterCmdNode)
                                        End If
                                    End If

                                    '' move node to new cmd node
                                    If lIsHelper Then
                                        Dim lNewNode2 As Xml.XmlElement = CloneXmlElementDeep(lChildElement)
                                        lNewHelperCmdNode.AppendChild(lNewNode2)
                                    Else
                                        lNewHelperCmdNode.AppendChild(lChildElement)
                                    End If

                                End If

                                If lSearchDataproviderParam Then
                                    lNewResetParamCmdNode = lChildElement
                                    lSearchDataproviderParam = False
                                End If

                                If lSearchMultiParam Then
                                    lNewResetMultiParamCmdNode = lChildElement
                                    lSearchMultiParam = False
                                End If

                            End If

                        End If

                    Next

                    '' Handle newly appended params, since rerun between nodes and lchildnodes
                    '' was getting messy here.

                    If Not lNewResetParamCmdNode Is Nothing Then
                        ' DATA_PROVIDER is copied, not moved, into each new command and appended
                        ' after the moved parameters. Example: a RESET_ITEM with
                        ' DATA_PROVIDER=DP1, FILTER_X=A and ZERO_SUPPRESSION=X keeps
                        ' DATA_PROVIDER=DP1, and both new commands also get DATA_PROVIDER=DP1 as
                        ' their last parameter.
                        If Not lNewHelperCmdNode Is Nothing Then
                            Dim lNewXmlElm As Xml.XmlElement = CloneXmlElementDeep(lNewResetParamCmdNode)
                            lNewHelperCmdNode.AppendChild(lNewXmlElm)
                        End If
                        If Not lNewFilterCmdNode Is Nothing Then
                            Dim lNewXmlElm As Xml.XmlElement = CloneXmlElementDeep(lNewResetParamCmdNode)
                            lNewFilterCmdNode.AppendChild(lNewXmlElm)
                        End If
                    End If

                    ' MULTI is copied into the new commands only when a DATA_PROVIDER parameter
                    ' was also found on the same command.
                    If Not lNewResetMultiParamCmdNode Is Nothing AndAlso Not lNewResetParamCmdNode Is Nothing Then
                        If Not lNewHelperCmdNode Is Nothing Then
                            Dim lNewXmlElm2 As Xml.XmlElement = CloneXmlElementDeep(lNewResetMultiParamCmdNode)
                            lNewHelperCmdNode.AppendChild(lNewXmlElm2)
                        End If
                        If Not lNewFilterCmdNode Is Nothing Then
                            Dim lNewXmlElm2 As Xml.XmlElement = CloneXmlElementDeep(lNewResetMultiParamCmdNode)
                            lNewFilterCmdNode.AppendChild(lNewXmlElm2)
                        End If
                    End If

                    lNewResetMultiParamCmdNode = Nothing
                    lNewResetParamCmdNode = Nothing

                    lNewHelperCmdNode = Nothing
                    lNewFilterCmdNode = Nothing

                End If

            Next

        End Sub

        ''' <summary>
        ''' This function creates  a single bi:command node, and places it
        ''' either just after the given sibling node or at end of the children of the
        ''' given parent node
        ''' </summary>
        ''' <param name="iParentElement">the parent node, should be the bi:commandnode</param>
        ''' <param name="iType">Type of the new command</param>
        ''' <param name="iCommandParameters">A list coming from another command, 
        ''' containing bi:param sub-nodes that should be also appended to the newly 
        ''' constructed node</param>
        ''' <returns>A new single bi:command node</returns>
        ''' <remarks></remarks>
        Private Function CreateCommandElement(ByRef iParentElement As Xml.XmlElement, ByVal iType As String, Optional ByRef iCommandParameters As System.Collections.ArrayList = Nothing) As Xml.XmlElement
            Dim lNewXmlElement As Xml.XmlElement
            Dim lOwnerDoc As Xml.XmlDocument
            Dim lNamespace As String

            ' Only the owner document is taken from iParentElement. The new command is not
            ' inserted, so the caller places it.
            lOwnerDoc = iParentElement.OwnerDocument

            lNamespace = "http://xml.sap.com/2005/01/bi/wad/bisp"

            lNewXmlElement = lOwnerDoc.CreateElement("bi:command", lNamespace)

            If Not iType Is Nothing AndAlso Not iType.Equals(String.Empty) Then
                lNewXmlElement.SetAttribute("type", iType)
            End If

            If Not iCommandParameters Is Nothing Then
                Dim lCommandParam As Xml.XmlElement
                Dim lNewParam As Xml.XmlElement
                For Each lCommandParam In iCommandParameters

                    lNewParam = CloneXmlElementDeep(lCommandParam)

                    lNewXmlElement.AppendChild(lNewParam)

                Next
            End If
            Return lNewXmlElement

        End Function

        ''' <summary>
        ''' To clone an XmlElement deeply
        ''' </summary>
        ''' <param name="iToCloneXmlElement">XmlElement which shall be copied</param>
        ''' <returns>A copy of the XmlElement provided</returns>
        ''' <remarks></remarks>
        Private Function CloneXmlElementDeep(ByRef iToCloneXmlElement As Xml.XmlElement) As Xml.XmlElement

            Dim lNewXmlElement As Xml.XmlElement

            ' The copy is created in the same document with the same qualified name and namespace,
            ' and attributes are copied by name. It is not attached anywhere.
            lNewXmlElement = iToCloneXmlElement.OwnerDocument.CreateElement(iToCloneXmlElement.Name, iToCloneXmlElement.NamespaceURI)

            Dim lAttribute As Xml.XmlAttribute
            For Each lAttribute In iToCloneXmlElement.Attributes
                lNewXmlElement.SetAttribute(lAttribute.Name, lAttribute.Value)
            Next

            Dim lChild As Xml.XmlNode
            Dim lChildXmlElement As Xml.XmlElement
            Dim lCopiedChildXmlElement As Xml.XmlElement

            For Each lChild In iToCloneXmlElement.ChildNodes
                If TypeOf lChild Is Xml.XmlElement Then
                    lChildXmlElement = CType(lChild, Xml.XmlElement)
                    lCopiedChildXmlElement = CloneXmlElementDeep(lChildXmlElement)
                    lNewXmlElement.AppendChild(lCopiedChildXmlElement)
                End If
            Next

            Return lNewXmlElement

        End Function

        Private Shared Sub AddCommandElementBefore(ByRef iNewElement As System.Xml.XmlElement, ByRef iReferenceElement As System.Xml.XmlElement)
            ' iReferenceElement must already have a parent node.
            iReferenceElement.ParentNode.InsertBefore(iNewElement, iReferenceElement)
        End Sub

        Private Shared Sub AddCommandElementAfter(ByRef iNewElement As System.Xml.XmlElement, ByRef iReferenceElement As System.Xml.XmlElement)
            iReferenceElement.ParentNode.InsertAfter(iNewElement, iReferenceElement)
        End Sub

        ''' <summary>
        ''' This function takes in the reference of the root element of a linearized command tree
        ''' and removes cmd parameters that repeat the type of their command.
        ''' </summary>
        ''' <param name="iXmlElement"></param>
        ''' <remarks></remarks>
        Private Sub RemoveDoubleCommandParameters(ByRef iXmlElement As System.Xml.XmlElement)

            Dim lXmlNode As Xml.XmlNode
            Dim llistOfCmdParameters As Xml.XmlNodeList

            Dim lXPathmatchstring As String

            '' Search first in lowercase..
            lXPathmatchstring = "//bi:command/bi:param[@name=""cmd""]"
            ' Attribute tests in XPath are case-sensitive. Two passes therefore cover cmd and CMD,
            ' and other spellings such as Cmd are not matched.
            llistOfCmdParameters = iXmlElement.SelectNodes(lXPathmatchstring, Wadconst.BINamespaceManager.xmlnsmgr)

            For Each lXmlNode In llistOfCmdParameters
                If TypeOf lXmlNode Is Xml.XmlElement Then
                    CheckAndRemoveDoubleParametersInternal(CType(lXmlNode, Xml.XmlElement))
                End If
            Next

            '' And then in uppercase
            lXPathmatchstring = "//bi:command/bi:param[@name=""CMD""]"
            llistOfCmdParameters = iXmlElement.SelectNodes(lXPathmatchstring, Wadconst.BINamespaceManager.xmlnsmgr)

            For Each lXmlNode In llistOfCmdParameters
                If TypeOf lXmlNode Is Xml.XmlElement Then
                    CheckAndRemoveDoubleParametersInternal(CType(lXmlNode, Xml.XmlElement))
                End If
            Next

            ' Both passes queue into the same list. An element queued twice would make the second
            ' RemoveChild fail, because it is no longer a child of that parent.
            deleteMarkedElements()

        End Sub

        ''' <summary>
        ''' Checks whether the XmlElement is a command param having the same value as it's
        ''' parent element: in that case marks it for deletion, since doubled entries may occur
        ''' </summary>
        ''' <param name="iXmlElement">XmlElement that shall be checked.</param>
        ''' <remarks></remarks>
        Private Sub CheckAndRemoveDoubleParametersInternal(ByRef iXmlElement As Xml.XmlElement)

            Dim lXmlCmdElement As Xml.XmlElement
            Dim lCMDValue As String
            Dim lCMDName As String

            If TypeOf iXmlElement.ParentNode Is Xml.XmlElement Then
                lXmlCmdElement = CType(iXmlElement.ParentNode, Xml.XmlElement)

                lCMDName = lXmlCmdElement.GetAttribute("type")
                lCMDValue = iXmlElement.GetAttribute("value")

                ' Compared case-insensitively. Example: type LDOC with a param value "ldoc" is
                ' removed. A command with an empty type keeps its param.
                If lCMDName.ToUpper.Equals(lCMDValue.ToUpper) AndAlso _
                        Not lCMDName = String.Empty Then
                    Me.markElementForDeletion(iXmlElement, iXmlElement.ParentNode)
                End If
            End If

        End Sub

        ''' <summary>
        ''' This function take in the reference of the root element of the current linearized command tree.
        ''' It checks for all sequences of RESET_ITEM. This is to clean the command typically Ids, if not done yet
        ''' to be introduced. The type as RESET_ITEM needs to be set.
        ''' </summary>
        ''' <param name="iXmlElement"></param>
        ''' <remarks></remarks>
        Private Sub MaskExistingResetItemCommands(ByRef iXmlElement As System.Xml.XmlElement)

            Dim lXmlElement As Xml.XmlElement
            Dim lXmlNode As Xml.XmlNode

            Dim liListOfResetItemCommands As Xml.XmlNodeList

            ' Commands that already carry RESET_ITEM get anchors through the same routine as
            ' derived ones. EnrichEmptyCommands later only picks commands with an empty or missing
            ' type, so a command is not masked twice by these two passes.
            liListOfResetItemCommands = iXmlElement.SelectNodes("//bi:command[@type=""RESET_ITEM""]", Wadconst.BINamespaceManager.xmlnsmgr)

            For Each lXmlNode In liListOfResetItemCommands
                If TypeOf lXmlNode Is Xml.XmlElement Then
                    lXmlElement = CType(lXmlNode, Xml.XmlElement)
                    EnrichEmptyCommandInternal(lXmlElement)
                End If
            Next

        End Sub

        ''' <summary>
        ''' This function takes in the reference of a linearized command element that is an empty command.
        ''' This is a command without a type, but with again bi:param children which need to be analyzed.
        ''' The command receives a type deduced from its parameter children (if any).
        ''' </summary>
        ''' <param name="iCommandXmlElement">Reference to an xml element which is an empty command</param>
        ''' <remarks></remarks>
        Private Sub EnrichEmptyCommandInternal(ByRef iCommandXmlElement As Xml.XmlElement)
            Dim lChildparam As Xml.XmlElement
            Dim lParamCMDValue As String

            If iCommandXmlElement.HasChildNodes Then
                Dim lChildlist As Xml.XmlNodeList
                Dim lChildNode As Xml.XmlNode

                lChildlist = iCommandXmlElement.ChildNodes

                Dim iEntry As Integer = 0

                Dim liIsFilter As Boolean = False
                Dim lCMDisPresent As Boolean = False
                Dim lIsItem As Boolean = False
                Dim lIsDataProvider As Boolean = False
                Dim lMulti As Boolean = False
                Dim lHasItemParam As Boolean = False
                Dim lHasDataProviderParam As Boolean = False
                Dim lName As String
                Dim lType As String
                lType = iCommandXmlElement.GetAttribute("type")

                If lType.ToUpper.Equals("RESET_ITEM") Then
                    lIsItem = True
                End If

                ' The scan stops at the first CMD parameter or the first parameter starting with
                ' FILTER. Parameters after that point are never inspected.
                While iEntry < lChildlist.Count
                    lChildNode = lChildlist.Item(iEntry)

                    If TypeOf lChildNode Is Xml.XmlElement Then
                        lChildparam = CType(lChildNode, Xml.XmlElement)

                        If Not lChildparam.Attributes Is Nothing OrElse lChildparam.Attributes.Count > 0 Then

                            lName = lChildparam.GetAttribute("name")
                            lParamCMDValue = lChildparam.GetAttribute("value")

                            If lName.ToUpper.Equals("CMD") Then
                                'command name should be in value
                                lCMDisPresent = True
                                Exit While
                            End If
                            If lName.ToUpper.StartsWith("FILTER") Then
                                liIsFilter = True
                                Exit While
                            End If
                            If lName.ToUpper.Equals("DATA_PROVIDER") Then
                                lHasDataProviderParam = True
                            End If
                            If lName.ToUpper.Equals("ITEM") Then
                                lHasItemParam = True
                            End If
                            ' MULTI counts only when its value is X, in any case. It then lets
                            ' DetermineItemsInTreeByName match item names with * patterns.
                            If lName.ToUpper.Equals("MULTI") AndAlso lParamCMDValue.ToUpper.Equals("X") Then
                                lMulti = True
                            End If
                        End If
                    End If

                    iEntry += 1
                End While

                ' Type priority: a CMD parameter wins; then an ITEM parameter gives RESET_ITEM;
                ' then DATA_PROVIDER without ITEM gives RESET_DATA_PROVIDER; then FILTER gives
                ' SET_FILTER. Example: DATA_PROVIDER=DP1 followed by FILTER_X=A gives
                ' RESET_DATA_PROVIDER, because DATA_PROVIDER was seen before the scan stopped at
                ' the filter. A command with neither of these keeps its type unchanged.
                If lHasDataProviderParam Then
                    If lHasItemParam Then
                        lIsItem = True
                    Else
                        ' data provider without item: data provider command
                        lIsDataProvider = True
                    End If
                ElseIf lHasItemParam Then
                    lIsItem = True
                End If

                If lCMDisPresent Then
                    iCommandXmlElement.SetAttribute("type", lParamCMDValue.ToUpper)
                    ' lChildparam is the CMD parameter here, because the scan left the loop on it.
                    ' The value moves into the type attribute, uppercased, and the parameter
                    ' itself is removed.
                    iCommandXmlElement.RemoveChild(lChildparam)
                    If lParamCMDValue.ToUpper.Equals("RESET_ITEM") Then
                        Me.MaskItemParameters(iCommandXmlElement, lMulti)
                    End If
                ElseIf lIsItem Then
                    iCommandXmlElement.SetAttribute("type", "RESET_ITEM")
                    Me.MaskItemParameters(iCommandXmlElement, lMulti)
                ElseIf lIsDataProvider Then
                    iCommandXmlElement.SetAttribute("type", "RESET_DATA_PROVIDER")
                ElseIf liIsFilter Then
                    iCommandXmlElement.SetAttribute("type", "SET_FILTER")
                End If
            End If
        End Sub

        ''' <summary>
        ''' This function takes a node list of commands (supposing e.g. that they are all empty commands).
        ''' Then comes with all, given the first of these is no issue, the empty commands need at least 
        ''' contain one parameter entry to decide what kind of command it is.
        ''' So while stepping through the empty commands, there should be always see a parameter. And this
        ''' function uses this one to deduce what type of command this is.
        ''' </summary>
        ''' <param name="iNodesList">reference to a list of nodes (XmlElement)</param>
        ''' <remarks></remarks>
        Private Sub ProcessEmptyCommandNodesInternal(ByRef iNodesList As Xml.XmlNodeList)

            Dim lXmlElement As Xml.XmlElement
            Dim lXmlnode As Xml.XmlNode

            If Not iNodesList Is Nothing AndAlso iNodesList.Count > 0 Then
                For Each lXmlnode In iNodesList

                    If TypeOf lXmlnode Is Xml.XmlElement Then
                        lXmlElement = CType(lXmlnode, Xml.XmlElement)
                        EnrichEmptyCommandInternal(lXmlElement)
                    End If

                Next
            End If
        End Sub

        Private Sub ProcessEmptyCommandNodesInternal(ByRef iNodesList As System.Collections.ArrayList)

            Dim lXmlElement As Xml.XmlElement
            Dim lXmlnode As Xml.XmlNode

            If Not iNodesList Is Nothing OrElse iNodesList.Count > 0 Then
                For Each lXmlnode In iNodesList

                    If TypeOf lXmlnode Is Xml.XmlElement Then
                        lXmlElement = CType(lXmlnode, Xml.XmlElement)
                        EnrichEmptyCommandInternal(lXmlElement)
                    End If

                Next
            End If
        End Sub

        ''' <summary>
        ''' This function looks for any sequence of command tags that have no type fields,
        ''' but parameter fields.
        ''' The type needs then to be deduced.
        ''' </summary>
        '''
        ''' <param name="iXmlelement"> An XML Element that is part of a linearized command tree </param>
        ''' <remarks></remarks>
        Private Sub EnrichEmptyCommands(ByRef iXmlelement As System.Xml.XmlElement)

            Dim llistOfEmptyCmdNodes As Xml.XmlNodeList

            '' First search for all with an empty string value.
            llistOfEmptyCmdNodes = iXmlelement.SelectNodes("//bi:command[@type="""" or @type="" ""]", Wadconst.BINamespaceManager.xmlnsmgr)
            ' This first search catches only a type of "" or of exactly one space. Longer blank
            ' values are not picked up.
            If Not llistOfEmptyCmdNodes Is Nothing AndAlso llistOfEmptyCmdNodes.Count > 0 Then
                ProcessEmptyCommandNodesInternal(llistOfEmptyCmdNodes)
            End If

            '' Second search for all without the type attribute at all
            llistOfEmptyCmdNodes = iXmlelement.SelectNodes("//bi:command", Wadconst.BINamespaceManager.xmlnsmgr)
            Dim liEntry As Integer
            ' Commands without any type attribute are gathered into a separate list first, so the
            ' set to process is fixed before any of them receives a type.
            Dim lSelectedEmptyCmdsList As New ArrayList

            liEntry = 0
            If Not llistOfEmptyCmdNodes Is Nothing Then
                Dim liCount As Integer = llistOfEmptyCmdNodes.Count
                If liCount <> 0 Then
                    While liEntry < liCount
                        Dim lCurNode As Xml.XmlNode
                        Dim lCurBICommand As Xml.XmlElement
                        Dim lCurTypeValue As String

                        lCurNode = llistOfEmptyCmdNodes(liEntry)
                        If Not lCurNode Is Nothing Then
                            If TypeOf lCurNode Is Xml.XmlElement Then
                                lCurBICommand = CType(lCurNode, Xml.XmlElement)
                                lCurTypeValue = lCurBICommand.GetAttribute("type")
                                If lCurTypeValue Is Nothing OrElse _
                                    lCurTypeValue Is String.Empty Then
                                    lSelectedEmptyCmdsList.Add(lCurBICommand)
                                End If
                            End If
                        End If

                        liEntry += 1
                    End While
                End If
            End If

            If lSelectedEmptyCmdsList.Count > 0 Then
                Me.ProcessEmptyCommandNodesInternal(lSelectedEmptyCmdsList)
            End If

        End Sub

        ''' <summary>
        ''' After having found a RESET_ID command, there should be a param child with reference (usually with the row name).
        ''' This function explodes the item ID, searches for all elements in the tree that are items as well and adapts them
        ''' to the scheme that only adhers to compound attribute values of all the params
        ''' </summary>
        ''' <param name="iCommandXmlElement"></param>
        ''' <remarks></remarks>
        Private Sub MaskItemParameters(ByRef iCommandXmlElement As Xml.XmlElement, Optional ByVal lMultiTarget As Boolean = False)
            Dim lAnchorId As String
            Dim lChildAnchorParam As Xml.XmlElement

            '' Find the body node such that we can inject links there
            Dim lNode As Xml.XmlNode
            Dim lBody As Xml.XmlNode

            ' An h:body element is required, because the temporary items are appended to the end
            ' of it.
            lBody = iCommandXmlElement.OwnerDocument.DocumentElement.SelectSingleNode("//h:body", Wadconst.BINamespaceManager.xmlnsmgr)
            Log.Debug.Assert(Not lBody Is Nothing, "No information provided", "")

            Dim lChildList As Xml.XmlNodeList
            lChildList = iCommandXmlElement.ChildNodes

            '' 1) Give an anchor ID to each bi:item command in the tree.
            '' Found using the ItemName
            ' The name is matched in any case, as EnrichEmptyCommandInternal does: a split sequence
            ' keeps names as written, e.g. item.
            lNode = iCommandXmlElement.SelectSingleNode("./bi:param[translate(@name,""item"",""ITEM"")=""ITEM""]", Wadconst.BINamespaceManager.xmlnsmgr)
            Dim lItemName As String
            If TypeOf lNode Is Xml.XmlElement Then
                Dim lNodeElement As Xml.XmlElement
                lNodeElement = CType(lNode, Xml.XmlElement)
                lItemName = lNodeElement.GetAttribute("value")
            End If

            Dim lListOfItems As New System.Collections.ArrayList

            If lItemName Is Nothing Then
                ' A command without an ITEM parameter, e.g. cmd=reset_item&multi=X, names no item.
            ElseIf lMultiTarget Then
                lListOfItems = DetermineItemsInTreeByName(lItemName, iCommandXmlElement, True)
            Else
                lListOfItems = DetermineItemsInTreeByName(lItemName, iCommandXmlElement, False)
            End If

            '' any items present? give out anchor ID
            If lListOfItems.Count > 0 Then
                ' One anchor ID is drawn per command and shared by all items it matched. If
                ' nothing matched, no ID is drawn.
                lAnchorId = GetUniqueAnchorId()
            End If

            Dim lListObject As Object
            Dim lNewCopiedItem As Xml.XmlElement
            Dim LXmlElementCopy As Xml.XmlElement
            Dim lNameOfItem As String
            Dim lTypeOfItem As String
            For Each lListObject In lListOfItems
                If TypeOf lListObject Is Xml.XmlElement Then
                    lNewCopiedItem = iCommandXmlElement.OwnerDocument.CreateElement("bi", "item", "http://xml.sap.com/2005/01/bi/wad/bisp")

                    LXmlElementCopy = CType(lListObject, Xml.XmlElement)
                    lNameOfItem = LXmlElementCopy.GetAttribute("name")
                    lTypeOfItem = LXmlElementCopy.GetAttribute("type")

                    If Not lTypeOfItem Is Nothing OrElse lTypeOfItem.Equals(String.Empty) Then
                        Dim lHasAnchorId As Integer
                        If lAnchorId Is Nothing AndAlso Not lAnchorId Is String.Empty Then
                            lHasAnchorId = 0
                        Else
                            lHasAnchorId = 1
                        End If

                        Log.Debug.Assert(CBool(lHasAnchorId), "No information provided", "")

                        ' Every temporary copy is named "__ANCHORID__" followed by that ID, e.g.
                        ' __ANCHORID__1000, and keeps the type of the matched item.
                        lNameOfItem = "__ANCHORID__" & lAnchorId

                        lNewCopiedItem.SetAttribute("name", lNameOfItem)
                        lNewCopiedItem.SetAttribute("type", lTypeOfItem)
                        ' __temporary="X" makes DetermineItemsInTreeByName skip these copies, so
                        ' later commands never match them.
                        lNewCopiedItem.SetAttribute("__temporary", "X")

                        Dim xmlParam As Xml.XmlNode
                        Dim xmlParamElement As Xml.XmlElement
                        '' Copy all parameters with index property. 
                        For Each xmlParam In lChildList
                            ' Every element child of the command goes through here. ANCHORID is
                            ' appended only afterwards, so it does not end up in the copies.
                            If TypeOf xmlParam Is Xml.XmlElement Then
                                xmlParamElement = CType(xmlParam, Xml.XmlElement)

                                '' Make a copy
                                BExXMLShared.CopyExternalNodeAndAddBelow(lNewCopiedItem, xmlParamElement, True, True, False)
                            Else
                                Log.Debug.Fail("command parameter will be swallowed during migration as it is not an xml element!", "")
                            End If
                        Next

                        lBody.AppendChild(lNewCopiedItem)
                    End If
                End If
            Next

            '' And inject the link AFTER all items DIRECTLY here to force copying of precalculated props by URL

            lChildAnchorParam = iCommandXmlElement.OwnerDocument.CreateElement("bi", "param", "http://xml.sap.com/2005/01/bi/wad/bisp")
            lChildAnchorParam.SetAttribute("name", "ANCHORID")
            lChildAnchorParam.SetAttribute("value", lAnchorId)
            iCommandXmlElement.AppendChild(lChildAnchorParam)

        End Sub

        ''' <summary>
        ''' This method allows to defined within which part of an XML tree, 
        ''' a global item has to be. At the same time multi finds (with *) are allowed,
        ''' or if not allowed (iMultiple is false) it looks for exact matches
        ''' </summary>
        ''' <param name="iItemName">Name of the item to be checked</param>
        ''' <param name="iPartOfTreeXmlElement">XML Fragment within which the item must be located</param>
        ''' <param name="iMultiple">Allow multifinds</param>
        ''' <returns>List of items (xml.xmlelements)</returns>
        ''' <remarks>An arraylist containing nodelist</remarks>
        Private Function DetermineItemsInTreeByName(ByVal iItemName As String, ByRef iPartOfTreeXmlElement As Xml.XmlElement, ByVal iMultiple As Boolean) As ArrayList

            Dim llistOfItems As Xml.XmlNodeList
            Dim lXPath As String
            Dim liListOfMatchedItemsArray As New ArrayList
            Dim lTempListOfMatchedItemsArray As ArrayList


            lXPath = "//bi:item"

            ' The whole document is searched. The element passed in only supplies the document.
            llistOfItems = iPartOfTreeXmlElement.OwnerDocument.SelectNodes(lXPath, Wadconst.BINamespaceManager.xmlnsmgr)

            lTempListOfMatchedItemsArray = New ArrayList
            For Each lXmlItem As Xml.XmlNode In llistOfItems
                If TypeOf lXmlItem Is Xml.XmlElement Then
                    Dim lItem As Xml.XmlElement = CType(lXmlItem, Xml.XmlElement)
                    Dim lIsPartOfRelevantBranch As Boolean = False
                    Dim lTemporary As String = lItem.GetAttribute("__temporary")
                    If lTemporary.ToUpper.Equals("X") Then
                        Continue For
                    End If

                    lTempListOfMatchedItemsArray.Add(lItem)
                End If
            Next

            For Each lXmlItem As Xml.XmlNode In lTempListOfMatchedItemsArray
                If TypeOf lXmlItem Is Xml.XmlElement Then
                    Dim lItem As Xml.XmlElement = CType(lXmlItem, Xml.XmlElement)

                    Dim lNameOfItem As String = lItem.GetAttribute("name")
                    If Not lNameOfItem Is Nothing OrElse Not lNameOfItem Is String.Empty Then

                        If iMultiple Then
                            ' In multi mode every non-empty piece between the * signs must occur
                            ' in the name (case-sensitive), and the first occurrences must come in
                            ' strictly rising order. Example: "TAB*_1" matches "TABLE_1" (0, then
                            ' 5) but not "X_1TAB". "*" alone matches every non-temporary item.
                            Dim lArrList() As String = iItemName.Split(CChar("*"))
                            Dim lIsItem As Boolean = True
                            Dim lItemCaptureString As String
                            Dim lIntList As New ArrayList
                            Dim lItemCaptureStringPos As Integer = -1
                            Dim lLastItemCapturePosition As Integer

                            If lArrList.Length = 1 Then
                                If lNameOfItem.ToUpper.Equals(iItemName.ToUpper) Then
                                    liListOfMatchedItemsArray.Add(lItem)
                                    Exit For
                                End If
                                lIsItem = False
                            Else
                                For Each lItemCaptureString In lArrList
                                    If Not lItemCaptureString Is String.Empty Then
                                        lItemCaptureStringPos = lNameOfItem.IndexOf(lItemCaptureString)
                                        If lItemCaptureStringPos >= 0 Then
                                            lIntList.Add(lItemCaptureStringPos)
                                        Else
                                            lIsItem = False
                                            Exit For
                                        End If
                                    End If
                                    lItemCaptureStringPos = -1
                                Next

                                Dim lInt As Integer
                                lLastItemCapturePosition = -1
                                For Each lInt In lIntList
                                    If lLastItemCapturePosition >= lInt Then
                                        lIsItem = False
                                        Exit For
                                    End If
                                    lLastItemCapturePosition = lInt
                                Next
                            End If

                            If lIsItem Then
                                liListOfMatchedItemsArray.Add(lItem)
                            End If

                        Else
                            ' Exact mode compares case-insensitively and stops at the first match.
                            ' Multi mode without * behaves the same.
                            If lNameOfItem.ToUpper.Equals(iItemName.ToUpper) Then
                                liListOfMatchedItemsArray.Add(lItem)
                                Exit For
                            End If
                        End If

                    Else
                        Log.Debug.Fail("The item has no name!?!", "")
                    End If
                Else
                    Log.Debug.Fail("There are other objects than xml.xmlelement (='items') in the list that should only contain item xml nodes.", "")
                End If

            Next

            Return liListOfMatchedItemsArray

        End Function

        Private Sub UnmaskItemParameters(ByRef iCommandXmlElement As Xml.XmlElement)

        End Sub

        Private Sub CreateBI_COMMAND_ITEMSFromCommands(ByRef iElement As System.Xml.XmlElement)

        End Sub

        ''' <summary>
        ''' This method looks for LDOC commands (and all under) and splits their
        ''' parameters into separate commands
        ''' </summary>
        ''' <param name="iNode">root object to work on further.</param>
        ''' <remarks>Calls itself for the next sibling.</remarks>
        Private Sub ResolveLDOCCommands(ByRef iNode As Xml.XmlNode)

            ' Only direct children of iNode and of its following siblings are inspected. The
            ' method does not descend into grandchildren.
            If iNode.HasChildNodes Then
                Dim lChildList As Xml.XmlNodeList
                Dim lChild As Xml.XmlNode

                lChildList = iNode.ChildNodes

                For Each lChild In lChildList

                    Dim lIndex As Integer
                    Dim lTypeName As String = lChild.Name
                    ' A substring test: any node name containing bi:command passes, and the
                    ' uppercase test also lets through other cases of the same text.
                    lIndex = lTypeName.IndexOf("bi:command")
                    Dim lTypeValue As String = ""

                    If lIndex = -1 Then
                        lIndex = lTypeName.ToUpper.IndexOf("BI:COMMAND")
                    End If

                    If lIndex <> -1 Then
                        If TypeOf lChild Is Xml.XmlElement Then
                            Dim lBICommand As Xml.XmlElement = CType(lChild, Xml.XmlElement)
                            ' HasAttribute is case-sensitive, so only "type" and "TYPE" are
                            ' checked. Without either, a CMD=LDOC parameter marks the command as
                            ' LDOC.
                            If lBICommand.HasAttribute("type") Then
                                lTypeValue = lBICommand.GetAttribute("type")
                            ElseIf lBICommand.HasAttribute("TYPE") Then
                                lTypeValue = lBICommand.GetAttribute("TYPE")
                            ElseIf lChild.HasChildNodes Then
                                ' Perform a check if any of the childnodes has a cmd parameter with value LDOC
                                ' then the condition is true and general processing happen
                                Dim lChildnodes As Xml.XmlNodeList
                                Dim lXmlChildNode As Xml.XmlNode
                                Dim lXmlChildElement As Xml.XmlElement
                                Dim lAttName As String
                                Dim lAttValue As String

                                lChildnodes = lChild.ChildNodes
                                For Each lXmlChildNode In lChildnodes
                                    If TypeOf lXmlChildNode Is Xml.XmlElement Then
                                        lXmlChildElement = CType(lXmlChildNode, Xml.XmlElement)
                                        If lXmlChildElement.HasAttribute("name") AndAlso _
                                            lXmlChildElement.HasAttribute("value") Then
                                            lAttName = lXmlChildElement.GetAttribute("name")
                                            lAttValue = lXmlChildElement.GetAttribute("value")
                                            If lAttName.ToUpper.Equals("CMD") AndAlso _
                                                lAttValue.ToUpper.Equals("LDOC") Then
                                                lTypeValue = "LDOC"
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            If lTypeValue.ToUpper.Equals("LDOC") Then

                                ' Both calls go through the class-level parameter lists.
                                ' SortLDOCChildren resets and fills them,
                                ' GenerateLDOCCommandFromSortedChildren empties them. They must
                                ' run as a pair for the same node.
                                Me.SortLDOCChildren(lBICommand)
                                Me.GenerateLDOCCommandFromSortedChildren(lBICommand)

                            End If
                        End If
                    End If
                Next
            End If
            If Not iNode.NextSibling Is Nothing Then
                Me.ResolveLDOCCommands(iNode.NextSibling)
            End If

        End Sub

        Private Sub SortLDOCChildren(ByRef iLDOCNode As Xml.XmlElement)
            Log.Debug.Assert(Not iLDOCNode Is Nothing, "No information provided", "")

            lVariableParameters = New ArrayList
            lLdocParameters = New ArrayList
            lDataproviderParameters = New ArrayList
            lFilterParameters = New ArrayList

            lRestParameters = New ArrayList

            Dim lChildList As Xml.XmlNodeList
            Dim lChildNode As Xml.XmlNode
            Dim lParameter As Xml.XmlElement
            Dim lParamIndex As String
            Dim lParamName As String
            Dim lParamValue As String

            lChildList = iLDOCNode.ChildNodes

            For Each lChildNode In lChildList
                If TypeOf lChildNode Is Xml.XmlElement Then
                    lParameter = CType(lChildNode, Xml.XmlElement)

                    If lParameter.HasAttribute("name") Then lParamName = lParameter.GetAttribute("name")
                    If lParameter.HasAttribute("value") Then lParamValue = lParameter.GetAttribute("value")
                    If lParameter.HasAttribute("index") Then lParamIndex = lParameter.GetAttribute("index")

                    ' VARIANT also starts with VAR, but it belongs to the data provider, so it is
                    ' excluded here.
                    If lParamName.ToUpper.StartsWith("VAR") AndAlso Not lParamName.ToUpper.Equals("VARIANT") Then
                        lVariableParameters.Add(lParameter)
                    ElseIf lParamName.ToUpper.StartsWith("FILTER") Then
                        lFilterParameters.Add(lParameter)
                    ElseIf lParamName.ToUpper.Equals("MULTI") Then
                        lFilterParameters.Add(lParameter)

                    ElseIf lParamName.ToUpper.Equals("DATA_PROVIDER") Then
                        lDataproviderParameters.Add(lParameter)
                    ElseIf lParamName.ToUpper.Equals("TEMPLATE_ID") Then
                        lLdocParameters.Add(lParameter)
                    ElseIf lParamName.ToUpper.Equals("CMD") AndAlso lParamValue.ToUpper.Equals("LDOC") Then
                        lLdocParameters.Add(lParameter)
                    ElseIf lParamName.ToUpper.Equals("INFOCUBE") Then
                        lDataproviderParameters.Add(lParameter)
                    ElseIf lParamName.ToUpper.Equals("QUERY") Then
                        lDataproviderParameters.Add(lParameter)
                    ElseIf lParamName.ToUpper.Equals("DATA_PROVIDER_ID") Then
                        lDataproviderParameters.Add(lParameter)
                    ElseIf lParamName.ToUpper.Equals("VARIANT") Then
                        lDataproviderParameters.Add(lParameter)
                    Else
                        lRestParameters.Add(lParameter)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Splits one LDOC command into a chain of siblings in a fixed order: the LDOC node itself,
        ''' then SET_DATA_PROVIDER, then PROCESS_VARIABLES, then the untyped filter command. Each
        ''' part is created only if it has parameters. It consumes the lists filled by
        ''' SortLDOCChildren and clears them.
        ''' </summary>
        Private Sub GenerateLDOCCommandFromSortedChildren(ByRef iLDOCNode As Xml.XmlElement)
            Log.Debug.Assert(Not iLDOCNode Is Nothing, "No information provided", "")

            Dim lNewLDOCCommand As Xml.XmlElement
            Dim lLdocParentNode As Xml.XmlNode

            If Not iLDOCNode.ParentNode Is Nothing Then
                lLdocParentNode = iLDOCNode.ParentNode
            Else
                Log.Trace.Fail("command node of LDOC does not have valid parent node!", "")
            End If

            Dim lLdocCommand As String
            lLdocCommand = iLDOCNode.GetAttribute("type")

            If lLdocCommand Is Nothing Then
                iLDOCNode.SetAttribute("type", "LDOC")
            Else
                If Not lLdocCommand.ToUpper.Equals("LDOC") Then
                    iLDOCNode.SetAttribute("type", "LDOC")
                End If
            End If

            Dim lCurrentLDOCCommandNode As Xml.XmlElement
            Dim liEntry As Integer
            Dim lParameterName As String
            Dim lParameterValue As String
            Dim lNode As Xml.XmlNode
            Dim lParameterElement As Xml.XmlElement

            If Not lLdocParameters Is Nothing AndAlso lLdocParameters.Count > 0 Then
                lNewLDOCCommand = iLDOCNode
                For liEntry = 0 To lLdocParameters.Count - 1
                    lNode = CType(lLdocParameters(liEntry), Xml.XmlNode)
                    If TypeOf lNode Is Xml.XmlElement Then
                        lParameterElement = CType(lNode, Xml.XmlElement)
                        lParameterName = lParameterElement.GetAttribute("name")
                        lParameterValue = lParameterElement.GetAttribute("value")
                        ' The CMD=LDOC parameter is left in place and not re-appended.
                        ' RemoveDoubleCommandParameters removes it later when its name is exactly
                        ' cmd or CMD, because its value then equals the LDOC type.
                        If lParameterName.ToUpper.Equals("CMD") AndAlso lParameterValue.ToUpper.Equals("LDOC") Then
                            Continue For
                        End If
                        ' AppendChild on the same node moves the parameter to the end. The LDOC
                        ' parameters thus come after the others that are still under the node.
                        lNewLDOCCommand.AppendChild(lParameterElement)
                    End If
                Next
                lLdocParameters.Clear()

                lCurrentLDOCCommandNode = iLDOCNode
            End If

            If Not lDataproviderParameters Is Nothing AndAlso lDataproviderParameters.Count > 0 Then
                ' If the LDOC node had no TEMPLATE_ID and no CMD=LDOC parameter,
                ' lCurrentLDOCCommandNode is still Nothing here. The chain then starts at the end
                ' of the parent instead of directly after the LDOC node.
                lNewLDOCCommand = Me.createNewCommandNodeBelow(CType(lLdocParentNode, Xml.XmlElement), lCurrentLDOCCommandNode)
                lNewLDOCCommand.SetAttribute("type", "SET_DATA_PROVIDER")
                liEntry = 0
                While liEntry < lDataproviderParameters.Count
                    lNode = CType(lDataproviderParameters(liEntry), Xml.XmlNode)
                    If TypeOf lNode Is Xml.XmlElement Then
                        lParameterElement = CType(lNode, Xml.XmlElement)
                        lParameterName = lParameterElement.GetAttribute("name")
                        lParameterValue = lParameterElement.GetAttribute("value")
                        lNewLDOCCommand.AppendChild(lParameterElement)
                    End If
                    liEntry += 1
                End While
                lDataproviderParameters.Clear()
                lCurrentLDOCCommandNode = lNewLDOCCommand
            End If

            Dim lNewVarBlock As Xml.XmlElement

            If Not lVariableParameters Is Nothing AndAlso lVariableParameters.Count > 0 Then
                lNewLDOCCommand = Me.createNewCommandNodeBelow(CType(lLdocParentNode, Xml.XmlElement), lCurrentLDOCCommandNode)
                lNewLDOCCommand.SetAttribute("type", "PROCESS_VARIABLES")

                ' SUBCMD=VAR_SUBMIT is always written first. An identical SUBCMD pair among the
                ' variables is skipped, so it does not appear twice.
                lNewVarBlock = lNewLDOCCommand.OwnerDocument.CreateElement("bi", "param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                lNewVarBlock.SetAttribute("name", "SUBCMD")
                lNewVarBlock.SetAttribute("value", "VAR_SUBMIT")
                lNewLDOCCommand.AppendChild(lNewVarBlock)

                liEntry = 0
                While liEntry < lVariableParameters.Count
                    lNode = CType(lVariableParameters(liEntry), Xml.XmlNode)
                    If TypeOf lNode Is Xml.XmlElement Then
                        lParameterElement = CType(lNode, Xml.XmlElement)
                        lParameterName = lParameterElement.GetAttribute("name")
                        lParameterValue = lParameterElement.GetAttribute("value")
                        If lParameterName.ToUpper.Equals("SUBCMD") AndAlso lParameterValue.ToUpper.Equals("VAR_SUBMIT") Then
                            liEntry += 1
                            Continue While
                        End If
                        lNewLDOCCommand.AppendChild(lParameterElement)
                    End If
                    liEntry += 1
                End While
                lVariableParameters.Clear()
                lCurrentLDOCCommandNode = lNewLDOCCommand
            End If

            If Not lFilterParameters Is Nothing AndAlso lFilterParameters.Count > 0 Then
                lNewLDOCCommand = Me.createNewCommandNodeBelow(CType(lLdocParentNode, Xml.XmlElement), lCurrentLDOCCommandNode)
                ' The filter command deliberately gets an empty type. EnrichEmptyCommands later
                ' derives SET_FILTER or RESET_DATA_PROVIDER for it from its parameters.
                lNewLDOCCommand.SetAttribute("type", "")
                liEntry = 0
                While liEntry < lFilterParameters.Count
                    lNode = CType(lFilterParameters(liEntry), Xml.XmlNode)
                    If TypeOf lNode Is Xml.XmlElement Then
                        lParameterElement = CType(lNode, Xml.XmlElement)
                        lParameterName = lParameterElement.GetAttribute("name")
                        lParameterValue = lParameterElement.GetAttribute("value")
                        lNewLDOCCommand.AppendChild(lParameterElement)
                    End If
                    liEntry += 1
                End While
                lFilterParameters.Clear()
                lCurrentLDOCCommandNode = lNewLDOCCommand
            End If

            Dim lNewComment As Xml.XmlComment

            ' These parameters stay under the LDOC node. The note about them is appended as the
            ' last child of the parent, not next to the command.
            If Not lRestParameters Is Nothing AndAlso lRestParameters.Count > 0 Then
                liEntry = 0
                While liEntry < lRestParameters.Count
                    lNode = CType(lRestParameters(liEntry), Xml.XmlNode)
                    If TypeOf lNode Is Xml.XmlElement Then
                        lParameterElement = CType(lNode, Xml.XmlElement)
                        lParameterName = lParameterElement.GetAttribute("name")
                        lParameterValue = lParameterElement.GetAttribute("value")

                        lNewComment = iLDOCNode.OwnerDocument.CreateComment("Parameter " & lParameterName & " with value " & _
                        lParameterValue & " can not be migrated automatically. Please adjust manually.")
                        lLdocParentNode.AppendChild(lNewComment)
                    End If
                    liEntry += 1
                End While
                lRestParameters.Clear()
            End If

        End Sub

        ''' <summary>
        ''' This method creates a command node below the given parent node.
        ''' </summary>
        ''' <param name="iParentElement"></param>
        ''' <returns>the new command node </returns>
        ''' <remarks></remarks>
        Private Function createNewCommandNodeBelow(ByRef iParentElement As Xml.XmlElement, Optional ByRef iSiblingBeforeElement As Xml.XmlElement = Nothing) As Xml.XmlElement
            Log.Debug.Assert(Not iParentElement Is Nothing, "No information provided", "")
            Dim lNewCommand As Xml.XmlElement
            Dim lNamespace As String

            lNamespace = "http://xml.sap.com/2005/01/bi/wad/bisp"

            lNewCommand = iParentElement.OwnerDocument.CreateElement("bi", "command", lNamespace)
            If Not iSiblingBeforeElement Is Nothing Then
                iParentElement.InsertAfter(lNewCommand, iSiblingBeforeElement)
            Else
                iParentElement.AppendChild(lNewCommand)
            End If

            Return lNewCommand

        End Function

        ''' <summary>
        ''' This method searched for bi commands with command sequences
        ''' like name=value&amp;cmd=lp_xx
        ''' </summary>
        ''' <param name="iNode">root node, but function iterates itself</param>
        ''' <remarks>Finally broken down to commands and paramters</remarks>
        Private Sub ResolveCommandSequences(ByRef iNode As Xml.XmlNode)

            If iNode.HasChildNodes Then
                Dim lChildList As Xml.XmlNodeList
                Dim lChild As Xml.XmlNode

                lChildList = iNode.ChildNodes

                For Each lChild In lChildList

                    Dim lIndex As Integer
                    Dim lTypeName As String = lChild.Name
                    lIndex = lTypeName.IndexOf("bi:command")
                    If lIndex = -1 Then
                        lIndex = lTypeName.ToUpper.IndexOf("BI:COMMAND")
                    End If
                    If lIndex <> -1 AndAlso lChild.HasChildNodes Then
                        Dim lGrandChildList As Xml.XmlNodeList
                        lGrandChildList = lChild.ChildNodes

                        Dim lGrandChild As Xml.XmlNode
                        Dim lBismChildElement As Xml.XmlElement

                        Dim lMoveState As Boolean
                        lMoveState = False

                        '' the new element that should be created for every command
                        Dim lNewCommand As Xml.XmlElement = Nothing

                        Dim lCurParamElement As Xml.XmlElement
                        Dim lNewParent As Xml.XmlNode
                        Dim lCurBispParamName As String 'name of a bi:param tag
                        Dim lCurBispParamValue As String 'value of a bi:param tag

                        ''1) Each time a parameter node with name cmd_[0-9]+ is found, 
                        ''   a new command node is created for it (bi command)
                        ''2) any parameter node occurring later will be moved to the just
                        ''   introduced command node
                        ''3) When encountering the next parameter node with cmd_[0-9]+, the 
                        ''   moving ends

                        For Each lGrandChild In lGrandChildList
                            If TypeOf lGrandChild Is Xml.XmlElement Then
                                lBismChildElement = CType(lGrandChild, Xml.XmlElement)
                                ' Once a cmd_N parameter has been found, every later element child
                                ' of the same command is queued to move into the new command.
                                lNewParent = lNewCommand

                                If lMoveState Then
                                    Log.Trace.Assert(Not lNewCommand Is Nothing, "No information provided")
                                    Me.markElementForMove(lBismChildElement, lNewParent)
                                Else

                                    lCurParamElement = CType(lGrandChild, Xml.XmlElement)

                                    If lCurParamElement.HasAttribute("name") Then
                                        lCurBispParamName = lCurParamElement.GetAttribute("name")
                                    ElseIf lCurParamElement.HasAttribute("NAME") Then
                                        lCurBispParamName = lCurParamElement.GetAttribute("NAME")
                                    End If

                                    If Not lCurBispParamName Is Nothing OrElse Not lCurBispParamName Is String.Empty Then
                                        ' The pattern is not anchored and ignores case. cmd_1,
                                        ' CMD_12 and also a name such as XCMD_3 all start a new
                                        ' command.
                                        Dim lBispCommandMatchRegex As New System.Text.RegularExpressions.Regex("(?i)cmd_([\d]+)")
                                        Dim lItemMatch As Text.RegularExpressions.Match
                                        lItemMatch = lBispCommandMatchRegex.Match(lCurBispParamName, 0)

                                        If lItemMatch.Success Then
                                            Log.Debug.Assert(lMoveState = False, "No information provided", "")
                                            lNewCommand = iNode.OwnerDocument.CreateElement("bi", "command", "http://xml.sap.com/2005/01/bi/wad/bisp")

                                            If lCurParamElement.HasAttribute("value") Then
                                                lCurBispParamValue = lCurParamElement.GetAttribute("value")
                                            ElseIf lCurParamElement.HasAttribute("VALUE") Then
                                                lCurBispParamValue = lCurParamElement.GetAttribute("VALUE")
                                            End If

                                            If Not lCurBispParamValue Is Nothing AndAlso Not lCurBispParamValue Is String.Empty Then

                                                Dim lBispCommandSplitNecessary As Boolean
                                                lBispCommandSplitNecessary = Me.CheckSplitNecessary(lCurBispParamValue)

                                                If lBispCommandSplitNecessary Then
                                                    lCurBispParamValue = Me.SplitCommandSequenceStringsIntoParameters(lNewCommand, lCurBispParamValue)
                                                End If

                                                '' Now only the LDOC action will be found here
                                                If Not lCurBispParamValue Is Nothing AndAlso Not lCurBispParamValue Is String.Empty Then
                                                    lNewCommand.SetAttribute("type", lCurBispParamValue)
                                                End If
                                            End If

                                            'add after the current node, not as a new parent of everything below
                                            iNode.InsertAfter(lNewCommand, lChild)

                                            ' The cmd_N parameter itself is dropped. Its value
                                            ' lives on as the type or as the split parameters of
                                            ' the new command.
                                            Me.markElementForDeletion(lCurParamElement, lChild)

                                            lMoveState = True
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' Removals and moves are queued during the loop and carried out only here,
                        ' so the grandchild list is not changed while it is being enumerated.
                        Me.deleteMarkedElements()
                        Me.moveMarkedElements()

                    End If

                    Me.ResolveCommandSequences(lChild)

                Next

            End If

            If Not iNode.NextSibling Is Nothing Then
                Me.ResolveCommandSequences(iNode.NextSibling)
            End If
        End Sub

        ''' <summary>
        ''' This function returns true in case we are facing a case like &amp;cmd=TRUE
        ''' Any case like space, semicolor etc. need to be handled as well
        ''' </summary>
        ''' <param name="iToCheck">Suspect</param>
        ''' <returns>True for an extracting necessary case</returns>
        ''' <remarks></remarks>
        Private Function CheckSplitNecessary(ByVal iToCheck As String) As Boolean

            ' Any of &, ;, space or * counts as a sign of a packed value. ToUpper does not affect
            ' which of these are found.
            Dim lStringSeparatorCharacters() As Char = New Char(3) {CChar("&"), CChar(";"), CChar(" "), CChar("*")}

            If Not iToCheck.ToUpper.IndexOfAny(lStringSeparatorCharacters) < 0 Then
                Return True
            End If
            Return False

        End Function

        ''' <summary>
        ''' This function is to solve a problem with submitting parameters 
        ''' that are in string of encreased size. Given in hidden fields, & and = telling
        ''' the name value pair reading in the function, moves into nice parameter children of a bi:command node
        ''' </summary>
        ''' <param name="iParentXmlElement">Open end below which the new parameters need to be inserted</param>
        ''' <param name="iContentToSplit">String like name=value&amp;name2=value&amp;name3=value</param>
        ''' <remarks>This function should be recursively callable</remarks>
        Private Function SplitCommandSequenceStringsIntoParameters(ByRef iParentXmlElement As Xml.XmlElement, ByVal iContentToSplit As String) As String

            Dim lContentSplitPiece As String
            Dim lContentSplit() As String

            Dim lParameterName As String
            Dim lParameterValue As String

            Dim llistOfParam() As String

            Dim lCmdToStay As String

            ' Only & separates pairs here. A value flagged only for ;, space or * stays in one
            ' piece and becomes a single parameter named by the whole piece.
            lContentSplit = iContentToSplit.Split(CChar("&"))

            For Each lContentSplitPiece In lContentSplit

                lParameterName = Nothing
                lParameterValue = Nothing

                llistOfParam = lContentSplitPiece.Split(CChar("="))

                ' Exactly one = gives a name and a value. Anything else keeps only the first part
                ' as the name, with an empty value. Example: "cmd=ldoc&template_id=T1&x&a=b=c"
                ' gives cmd=ldoc, template_id=T1, x="" and a="".
                If llistOfParam.Length = 2 Then
                    lParameterName = llistOfParam(0)
                    lParameterValue = llistOfParam(1)
                Else
                    lParameterName = llistOfParam(0)
                    lParameterValue = ""
                End If

                ' Pieces with an empty name, such as those from "&&" or from "=v", create no
                ' parameter. Names are kept as written, not uppercased.
                If Not lParameterName Is Nothing AndAlso Not lParameterName.Equals(String.Empty) AndAlso Not lParameterValue Is Nothing Then
                    Dim lCommandParamElement As Xml.XmlElement
                    lCommandParamElement = iParentXmlElement.OwnerDocument.CreateElement("bi", "param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                    lCommandParamElement.SetAttribute("name", lParameterName)
                    lCommandParamElement.SetAttribute("value", lParameterValue)
                    iParentXmlElement.AppendChild(lCommandParamElement)
                End If

                iContentToSplit = String.Empty

            Next

            Return lCmdToStay

        End Function

        ''' <summary>
        ''' This method identifies text nodes and calls itself or the main replacement function,
        ''' depending on whether the current node is a text node or not
        ''' </summary>
        ''' <param name="iel">XML Node to work on</param>
        ''' <remarks>Called recursively.</remarks>
        Private Sub SAPBWTextInTextNodes(ByRef iel As XmlNode, Optional ByVal iAlsoSiblings As Boolean = False)
            Log.Debug.Assert(Not iel Is Nothing, "No information provided", "")

            If iel.NodeType = XmlNodeType.Text Then
                ReplaceSAPBWTEXTinXmlTexts(CType(iel, XmlText))
                Exit Sub
            End If

            If iel.HasChildNodes Then
                Dim lChildList As New ArrayList
                Dim lChild As XmlNode
                ' A text node with a marker is removed on its visit, which would end the walk of
                ' the live ChildNodes list. Walking a snapshot reaches the siblings after it too.
                For Each lChild In iel.ChildNodes
                    lChildList.Add(lChild)
                Next
                For Each lChild In lChildList
                    If TypeOf lChild Is XmlElement Then
                        ' Children are visited without their siblings, since the loop here already
                        ' reaches every child. Only the first call walks the root's siblings.
                        SAPBWTextInTextNodes(lChild)
                    ElseIf TypeOf lChild Is Xml.XmlComment Then
                        'do nothing
                    ElseIf TypeOf lChild Is Xml.XmlText Then
                        SAPBWTextInTextNodes(lChild)
                    Else
                        Log.Debug.Fail("node in the tree is unknown XML Element?!", "")
                    End If
                Next
            End If

            'necessary for tags and linked text:
            If iAlsoSiblings AndAlso Not iel.NextSibling Is Nothing Then
                If TypeOf iel.NextSibling Is XmlNode Then
                    SAPBWTextInTextNodes(iel.NextSibling, True)
                Else
                    Log.Debug.Fail("node in the tree is no XML Element?!", "")
                End If
            End If

        End Sub

        ''' <summary>
        ''' This method detects SAP_BW_TEXTs in textnodes and replaces
        '''them with real bi:text elements and removes the string.
        ''' </summary>
        ''' <param name="iText">XML text node to work on</param>
        ''' <remarks>The caller should not need to care about if node
        ''' type.</remarks>
        Private Sub ReplaceSAPBWTEXTinXmlTexts(ByVal iText As XmlText)
            Dim larsOrg, larsRes As String
            Dim lCurPos As Integer
            Dim lStartIn, lStopIn As Integer
            Dim lGotOne As Boolean

            larsOrg = iText.Value
            larsRes = CStr(larsOrg.Clone)
            lGotOne = False

            lCurPos = 0
            While lCurPos < larsOrg.Length
                lStartIn = larsOrg.IndexOf("[SAP_BW_TEXT:", lCurPos)
                If lStartIn < 0 Then Exit While

                lStopIn = larsOrg.IndexOf(":SAP_BW_TEXT]", lCurPos)
                If lStopIn <= 0 Then Exit While

                lGotOne = True
                ' The search continues after the end marker. Example: "ab[SAP_BW_TEXT:PROGRAM=P
                ' KEY=K:SAP_BW_TEXT]" has start 2 and end 30, so lCurPos becomes 43 and the whole
                ' marker is taken.
                lCurPos = lStopIn + ":SAP_BW_TEXT]".Length

                Dim lFound As String
                Dim lDecFound As String
                lFound = larsOrg.Substring(lStartIn, lCurPos - lStartIn)
                lDecFound = Xml.XmlConvert.DecodeName(lFound)

                'Key was [SAP_BW_TEXT:PROGRAM=TESTPROG KEY=SAP_TEXT_1:SAP_BW_TEXT] or [SAP_BW_TEXT:KEY=TESTPROG PROGRAM=SAP_TEXT_1:SAP_BW_TEXT]
                Dim lKey As String
                Dim lProgram As String
                Dim lm As System.Text.RegularExpressions.Match
                ' Unlike the attribute version, this pattern is case-sensitive. PROGRAM before KEY
                ' is tried first, and KEY before PROGRAM only if that finds nothing.
                Dim lRe As New System.Text.RegularExpressions.Regex("\s*PROGRAM\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*\s+KEY\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*")
                Dim M As System.Text.RegularExpressions.MatchCollection
                Dim lFound1 As Boolean

                M = lRe.Matches(lDecFound)
                lFound1 = False
                For Each lm In M
                    lFound1 = True
                    lProgram = lm.Groups(1).Value
                    lKey = lm.Groups(2).Value
                    injectTextInText(iText, lProgram, lKey)
                Next
                If lFound1 = False Then
                    lRe = New System.Text.RegularExpressions.Regex("\s*KEY\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*\s+PROGRAM\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*")
                    M = lRe.Matches(lDecFound)
                    For Each lm In M
                        lProgram = lm.Groups(2).Value
                        lKey = lm.Groups(1).Value
                        injectTextInText(iText, lProgram, lKey)
                    Next
                End If

            End While


            ' Any marker removes the whole text node, including text around the markers. Only the
            ' injected bi:text elements remain.
            If lGotOne Then
                Dim lp As XmlNode
                lp = iText.ParentNode
                lp.RemoveChild(iText)
            End If

        End Sub

        ''' <summary>
        ''' This method introduces a new bi:text node to replace SAP_BW_TEXT string 
        ''' if starting in the attribute string.
        ''' </summary>
        ''' <param name="iel">element to examine.</param>
        ''' <remarks>Just iterates through children and calls 
        ''' the real work routine for any object.</remarks>
        Private Sub SAPBWTEXTInAttributes(ByVal iel As XmlElement)
            Dim lAt As XmlAttribute
            Dim lNode As XmlNode

            For Each lAt In iel.Attributes
                Call SAPBWTEXTInAttribute(lAt)
            Next

            For Each lNode In iel.ChildNodes
                If TypeOf lNode Is XmlElement Then
                    Call SAPBWTEXTInAttributes(CType(lNode, XmlElement))
                End If
            Next

            ' Siblings are reached both from the parent's loop and from this call. A repeated
            ' visit finds nothing, because a handled attribute has already been blanked or set to
            ' %DELETE%.
            If Not iel.NextSibling Is Nothing Then
                lNode = iel.NextSibling
                If TypeOf lNode Is XmlElement Then
                    Call SAPBWTEXTInAttributes(CType(lNode, XmlElement))
                End If
            End If
        End Sub

        ''' <summary>
        ''' This method introduces a new bi:text node to replace SAP_BW_TEXT string 
        ''' if starting in the attribute string.
        ''' </summary>
        ''' <param name="iAT">Attribute node to examine.</param>
        ''' <remarks>Should be called by parent loop.</remarks>
        Private Sub SAPBWTEXTInAttribute(ByVal iAT As XmlAttribute)
            Dim lAT As XmlAttribute
            lAT = iAT

            If lAT.Value.StartsWith("SAP_BW_TEXT?") Then
                Dim lKey As String
                Dim lProgram As String
                Dim m As System.Text.RegularExpressions.Match
                ' The &AMP; form is tried before the raw & form, ignoring case. Names and keys may
                ' contain letters, digits, _ and /.
                Dim lRe As New System.Text.RegularExpressions.Regex("(?i)SAP_BW_TEXT\?PROGRAM=([A-Z/a-z0-9_]+)&AMP;KEY=([A-Z/a-z0-9_]+)\b")
                m = lRe.Match(lAT.Value)
                If m.Success Then
                    lProgram = m.Groups(1).Value
                    lKey = m.Groups(2).Value
                    Call injectText(lAT, lProgram, lKey)
                    Call CheckAndMarkForDeleteIfEmpty(iAT)
                Else
                    lRe = New System.Text.RegularExpressions.Regex("(?i)SAP_BW_TEXT\?PROGRAM=([A-Z/a-z0-9_]+)&KEY=([A-Z/a-z0-9_]+)\b")
                    m = lRe.Match(lAT.Value)
                    If m.Success Then
                        lProgram = m.Groups(1).Value
                        lKey = m.Groups(2).Value
                        Call injectText(lAT, lProgram, lKey)
                        Call CheckAndMarkForDeleteIfEmpty(iAT)
                    End If
                End If
            End If

            ' After the first block has handled the value, the value is "" or %DELETE%, so this
            ' second form cannot also match it.
            If (lAT.Value.StartsWith("[SAP_BW_TEXT:") AndAlso lAT.Value.EndsWith(":SAP_BW_TEXT]")) Then
                Dim lKey As String
                Dim lProgram As String
                Dim m As System.Text.RegularExpressions.Match
                Dim lDecAT As String
                Dim lRe As System.Text.RegularExpressions.Regex

                ' Both markers are 13 characters long. Example: "[SAP_BW_TEXT:PROGRAM=P
                ' KEY=K:SAP_BW_TEXT]" is 41 long, so Substring(13, 15) yields "PROGRAM=P KEY=K".
                lDecAT = Xml.XmlConvert.DecodeName(lAT.Value.Substring("[SAP_BW_TEXT:".Length, lAT.Value.Length - 2 * ":SAP_BW_TEXT]".Length))
                'Key was [SAP_BW_TEXT:PROGRAM=TESTPROG KEY=SAP_TEXT_1:SAP_BW_TEXT] or [SAP_BW_TEXT:KEY=TESTPROG PROGRAM=SAP_TEXT_1:SAP_BW_TEXT]
                lRe = New System.Text.RegularExpressions.Regex("(?i)\s*PROGRAM\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*\s+KEY\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*")
                m = lRe.Match(lDecAT)
                If m.Success Then
                    lProgram = m.Groups(1).Value
                    lKey = m.Groups(2).Value
                    Call injectText(lAT, lProgram, lKey)
                    Call CheckAndMarkForDeleteIfEmpty(iAT)
                Else
                    lRe = New System.Text.RegularExpressions.Regex("(?i)\s*KEY\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*\s+PROGRAM\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*")
                    m = lRe.Match(lDecAT)
                    If m.Success Then
                        lProgram = m.Groups(2).Value
                        lKey = m.Groups(1).Value
                        Call injectText(lAT, lProgram, lKey)
                        Call CheckAndMarkForDeleteIfEmpty(iAT)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' function to inject a text after a textnode
        ''' </summary>
        ''' <param name="iTextNode">Node of a text (XML)</param>
        ''' <param name="iProg">Program name</param>
        ''' <param name="iKey">Key in program</param>
        ''' <remarks>no return value</remarks>
        Private Sub injectTextInText(ByVal iTextNode As XmlText, ByVal iProg As String, ByVal iKey As String)
            Dim lParent As XmlNode
            Dim lText As XmlElement
            Log.Trace.Assert(Not iTextNode Is Nothing, "No information provided")
            Log.Trace.Assert(Not iTextNode.ParentNode Is Nothing, "No information provided")

            lParent = iTextNode.ParentNode
            lText = lParent.OwnerDocument.CreateElement("bi", "text", "http://xml.sap.com/2005/01/bi/wad/bisp")
            lText.SetAttribute("program", iProg)
            lText.SetAttribute("key", iKey)

            ' A Nothing reference makes InsertBefore append. Each bi:text therefore goes to the
            ' end of the parent, not to where the marker stood.
            lParent.InsertBefore(lText, Nothing)
        End Sub

        ''' <summary>
        ''' This function introduces a bi:text node as child for an XML attribute.
        ''' It will take over the value and requires to set the new value to the 
        ''' bi:text node.
        ''' </summary>
        ''' <param name="iAT">The XML attribute with the text.</param>
        ''' <param name="iProg">The program of the text.</param>
        ''' <param name="iKey">The key of the text.</param>
        ''' <remarks></remarks>
        Private Sub injectText(ByVal iAT As XmlAttribute, ByVal iProg As String, ByVal iKey As String)
            Dim lbtel As XmlElement
            Dim latel As XmlElement

            ' A marker in the value of a bi:param puts the bi:text directly under that param, and
            ' the value becomes "", which is kept. Any other attribute gets a bi:attribute child
            ' carrying the attribute's name. Its value becomes %DELETE% so that
            ' DeleteMarkedAttributes removes it later.
            If iAT.Name = "value" AndAlso _
                            iAT.OwnerElement.LocalName = "param" AndAlso _
                            iAT.OwnerElement.NamespaceURI = "http://xml.sap.com/2005/01/bi/wad/bisp" Then
                latel = iAT.OwnerElement
                iAT.Value = "" ' original value goes to bi:text
            Else
                latel = iAT.OwnerElement.OwnerDocument.CreateElement("bi", "attribute", "http://xml.sap.com/2005/01/bi/wad/bisp")
                iAT.OwnerElement.InsertBefore(latel, iAT.OwnerElement.FirstChild)
                iAT.Value = "%DELETE%" ' original value goes to bi:text
                latel.SetAttribute("name", iAT.Name)
            End If

            lbtel = latel.OwnerDocument.CreateElement("bi", "text", "http://xml.sap.com/2005/01/bi/wad/bisp")
            latel.InsertBefore(lbtel, Nothing)

            lbtel.SetAttribute("program", iProg)
            lbtel.SetAttribute("key", iKey)
        End Sub

        ''' <summary>
        ''' This function walks through the DOM tree and looks for SAP_BW_URL: string in 
        ''' attribute values (URL Commands)
        ''' </summary>
        ''' <param name="iel">XMLElement to examine</param>
        ''' <remarks>This function should be recursively callable</remarks>
        Private Sub SAP_BW_URLInAttributes(ByVal iel As XmlElement)
            Dim lAT As XmlAttribute
            Dim lNode As XmlNode

            For Each lAT In iel.Attributes
                Call SAP_BW_URLInAttribute(lAT)
            Next

            For Each lNode In iel.ChildNodes
                If TypeOf lNode Is XmlElement Then
                    Call SAP_BW_URLInAttributes(CType(lNode, XmlElement))
                End If
            Next
            ' Attribute removals are queued while the Attributes collection is being enumerated
            ' and carried out after the subtree is done.
            Call DeleteMarkedAttributes()
        End Sub

        ''' <summary>
        ''' This function replaces  SAP_BW_URL:
        ''' substrings in html attributes by the real string and removes all special characters
        ''' to avoid encoding.
        ''' </summary>
        ''' <param name="iAT">Attribute to check and handle</param>
        ''' <remarks>Writes also info into the conversion log.</remarks>
        Private Sub SAP_BW_URLInAttribute(ByVal iAT As XmlAttribute)

            Dim lAtUC As XmlAttribute
            lAtUC = iAT

            ' Both markers must be present, and the end marker must not be at the very start. Only
            ' the first marker pair in the attribute is processed.
            If lAtUC.Value.IndexOf("[SAP_BW_URL:") >= 0 AndAlso lAtUC.Value.IndexOf(":SAP_BW_URL]") > 0 Then
                Dim lIsWholeValue As Boolean = False

                ' lIsWholeValue is True only when the whole value is one marker. Only then is the
                ' attribute replaced. Otherwise it stays, and a MANUALWORK comment is added.
                If lAtUC.Value.StartsWith("[SAP_BW_URL:") AndAlso lAtUC.Value.EndsWith(":SAP_BW_URL]") Then
                    lIsWholeValue = True
                End If

                Dim lurlin As String
                Dim lURLstartinat As String
                Dim lURLoriginstart As Integer
                Dim lURLorigincnt As Integer
                lURLstartinat = "[SAP_BW_URL:"
                ' Both markers are 12 characters long. Example: "[SAP_BW_URL:CMD=LDOC
                ' TEMPLATE_ID=T1:SAP_BW_URL]" gives start 12 and count 35 - 12 = 23, i.e.
                ' "CMD=LDOC TEMPLATE_ID=T1".
                lURLoriginstart = lAtUC.Value.IndexOf(lURLstartinat) + lURLstartinat.Length
                lURLorigincnt = lAtUC.Value.IndexOf(":SAP_BW_URL]") - lURLoriginstart

                ' DecodeName reverses XmlConvert name escapes of the form _xHHHH_ before the pairs
                ' are read.
                lurlin = Xml.XmlConvert.DecodeName(lAtUC.Value.Substring(lURLoriginstart, lURLorigincnt))

                Dim lponterror As Boolean
                Dim larg As ArrayList
                Dim largpos As Integer
                Dim lname As String = ""
                Dim lvalu As String = ""
                Dim lclvalue As String
                lponterror = False
                larg = New ArrayList
                largpos = 0
                ' Reading stops at the first spot GetNameValue cannot read, and the pairs read so
                ' far are still injected. Example: "CMD=X " stops on the trailing space after one
                ' pair.
                While lponterror = False AndAlso largpos < lurlin.Length
                    If Not GetNameValue(lurlin, largpos, lponterror, lname, lvalu) Then lponterror = True
                    If lponterror = False Then
                        lclvalue = CStr(lvalu.Clone)
                        If lclvalue.Trim(CChar("'")) Is String.Empty Then
                            lvalu = lclvalue.Trim(CChar("'"))
                        End If
                        Call larg.Add(New String() {lname, lvalu})
                    End If
                End While
                'lponterror should not be true, this function would terminate anyway
                Call injectCommand(lAtUC, larg, lIsWholeValue)

                If lAtUC.Name = "href" AndAlso lAtUC.Value = "!SUBSTITUTED!" AndAlso TypeOf lAtUC.OwnerElement Is XmlElement Then
                    Call MarkAttributeForDeletion(lAtUC)
                End If

                ' A lowercase href matches both checks and is queued twice. The second removal
                ' finds no owner element any more and is skipped.
                If lAtUC.Name.ToUpper() = "HREF" AndAlso lAtUC.Value.ToUpper() = "!SUBSTITUTED!" AndAlso TypeOf lAtUC.OwnerElement Is XmlElement Then
                    Call MarkAttributeForDeletion(lAtUC)
                End If
            End If

        End Sub

        ''' <summary>
        ''' to extract name value pairs, 1st iteration is quote and and comma
        ''' </summary>
        ''' <param name="iString">Name=Value or Name="Value"</param>
        ''' <param name="iPos">Number of chars used to compute the following function</param>
        ''' <param name="iAbort">Return value for exceptions</param>
        ''' <param name="lname">name to return</param>
        ''' <param name="lvalue">String value to return (without quotes)</param>
        ''' <returns>True if ok.</returns>
        ''' <remarks>This function is independent from the object type and could be moved to a region below</remarks>
        Private Function GetNameValue(ByVal iString As String, ByRef iPos As Integer, ByRef iAbort As Boolean, ByRef lname As String, ByRef lvalue As String) As Boolean
            Dim M As System.Text.RegularExpressions.Match
            Dim R As System.Text.RegularExpressions.Regex

            lname = ""
            lvalue = ""

            ' Patterns are tried in this order: double-quoted, single-quoted, then bare up to the
            ' next whitespace. Quoted values need at least one character, so A="" falls to the
            ' bare pattern with the value "" including its quotes. A bare value keeps & and =:
            ' A=b&c=d gives A with the value "b&c=d".
            R = New System.Text.RegularExpressions.Regex("^\s*([A-Za-z_0-9]+)\s*=\s*""([^""]+)""")
            M = R.Match(iString.Substring(iPos))
            If M.Success Then
                lname = M.Groups.Item(1).Value
                lvalue = M.Groups.Item(2).Value
                ' iPos advances by the full match, including leading whitespace. Example:
                ' "CMD=LDOC TEMPLATE_ID=T1" advances 8, then 15, to the end at 23.
                iPos += M.Length
                Return True
            End If

            R = New System.Text.RegularExpressions.Regex("^\s*([A-Za-z_0-9]+)\s*=\s*'([^']+)'")
            M = R.Match(iString.Substring(iPos))
            If M.Success Then
                lname = M.Groups.Item(1).Value
                lvalue = M.Groups.Item(2).Value
                iPos += M.Length
                Return True
            End If

            R = New System.Text.RegularExpressions.Regex("^\s*([A-Za-z_0-9]+)\s*=\s*(\S+)")
            M = R.Match(iString.Substring(iPos))
            If M.Success Then
                lname = M.Groups.Item(1).Value
                lvalue = M.Groups.Item(2).Value
                iPos += M.Length
                Return True
            End If

            R = New System.Text.RegularExpressions.Regex("^\s*([A-Za-z_0-9]+)\s*=\s*(\S+)=$")
            M = R.Match(iString.Substring(iPos))
            If M.Success Then
                lname = M.Groups.Item(1).Value
                lvalue = ""
                ' the search pattern above found the second char of the value instead of the first one
                iPos += M.Groups.Item(2).Index
                Return True
            End If

        End Function

        ''' <summary>
        ''' This method injects a command combining name and value pairs to in XML node.
        ''' </summary>
        ''' <param name="iAT">Attribute value</param>
        ''' <param name="iArgList">List of name value pairs (arraylist)</param>
        ''' <remarks>This method injects a href attribute for any BIS relevant URL.
        ''' Assume that the command has to go into the href attribute</remarks>
        Private Sub injectCommand(ByVal iAT As XmlAttribute, ByVal iArgList As ArrayList, ByVal iFull As Boolean)
            Dim latel As XmlElement
            Dim lcomel As XmlElement
            Dim lparel As XmlElement
            Dim ls As String()

            latel = iAT.OwnerElement.OwnerDocument.CreateElement("bi", "attribute", "http://xml.sap.com/2005/01/bi/wad/bisp")
            iAT.OwnerElement.InsertBefore(latel, iAT.OwnerElement.FirstChild)
            ' The comment and the bi:attribute are both inserted as first child. The comment,
            ' inserted second, ends up before the bi:attribute.
            If Not iFull Then
                Dim lcmt As XmlComment
                lcmt = iAT.OwnerElement.OwnerDocument.CreateComment(" MANUALWORK: Created for Attribute: which looks like a comment:  " & iAT.Name & "=""" & iAT.Value & """")
                iAT.OwnerElement.InsertBefore(lcmt, iAT.OwnerElement.FirstChild)
            Else
                iAT.Value = "!SUBSTITUTED!"
            End If
            latel.SetAttribute("name", iAT.Name)

            lcomel = latel.OwnerDocument.CreateElement("bi", "command", "http://xml.sap.com/2005/01/bi/wad/bisp")
            latel.InsertBefore(lcomel, Nothing)

            For Each ls In iArgList
                If ls(0) <> String.Empty Then
                    ' A cmd pair sets the type, uppercased, and the last one wins. It is still
                    ' kept as a parameter as well; RemoveDoubleCommandParameters drops it later
                    ' because its value equals the type.
                    If ls(0).ToLower = "cmd" AndAlso ls(1) <> String.Empty Then
                        lcomel.SetAttribute("type", ls(1).ToUpper())
                    End If

                    lparel = latel.OwnerDocument.CreateElement("bi", "param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                    lcomel.AppendChild(lparel)
                    ' Parameter names are uppercased here, which is why the later passes find CMD,
                    ' ITEM and DATA_PROVIDER in uppercase.
                    lparel.SetAttribute("name", ls(0).ToUpper())
                    If ls(1) <> String.Empty Then
                        lparel.SetAttribute("value", ls(1)) ' decoding is done with XML saving.
                    Else
                        lparel.SetAttribute("value", "")
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' This function walks through the DOM tree and looks for SAP_BW_URL: string in 
        ''' script elements
        ''' </summary>
        ''' <param name="iel">XMLElement to examine</param>
        ''' <remarks>This function should be recursively callable</remarks>
        Private Sub SAP_BW_URLInScripts(ByVal iel As XmlElement, ByVal iInjectList As ArrayList)
            Dim lNode As XmlNode
            Dim lActlist As ArrayList

            Dim lIsOutermostCall As Boolean = False
            ' Only the outermost call creates the list, and only that call inserts its entries.
            ' The variables therefore move out of the scripts after the whole tree has been
            ' walked, so no ChildNodes list in use by the recursion changes while it is being
            ' enumerated.
            If iInjectList Is Nothing Then
                lActlist = New ArrayList
                lIsOutermostCall = True
            Else
                lActlist = iInjectList
            End If

            ' Only elements whose namespace is exactly the HTML 4 namespace and whose local name
            ' is lowercase "script" are examined.
            If iel.NamespaceURI = "http://www.w3.org/TR/REC-html40" And iel.LocalName = "script" Then
                Call SAP_BW_URLInScript(iel, lActlist)
            End If

            For Each lNode In iel.ChildNodes
                If TypeOf lNode Is XmlElement Then
                    Call SAP_BW_URLInScripts(CType(lNode, XmlElement), lActlist)
                End If
            Next

            If lIsOutermostCall Then
                Call InsertArrayList(iel, lActlist)
            End If
        End Sub

#End Region

#Region "Handlng of SAP_BW_URL in script blocks"

        ''' <summary>
        ''' Check if SAP_BW_URL part in a script should be moved
        ''' out of script. This works also for a number of these strings in one script. 
        ''' </summary>
        ''' <param name="iel">Scriptelement to be examined</param>
        ''' <remarks></remarks>
        Private Sub SAP_BW_URLInScript(ByVal iel As XmlElement, ByVal iInjectList As ArrayList)
            Dim lScriptElement As XmlElement
            Dim lContent As String
            Dim lOldcontent As String
            Dim lURLinscript As String
            Dim lsranfang As Integer = -1
            Dim lsrend As Integer = -1
            Dim lsearchpos As Integer
            lScriptElement = iel
            lContent = iel.InnerText
            lOldcontent = lContent


            'possible for this method has been already a replacement into the same script
            lsearchpos = 0
            ' Only a marker written as a double-quoted string literal,
            ' "[SAP_BW_URL:...:SAP_BW_URL]", is turned into a variable. The quote before the start
            ' marker and the quote after the end marker are part of the test. A marker without
            ' these quotes is stepped over by moving the search position past its end marker.
            While lsearchpos >= 0 AndAlso lsearchpos < lContent.Length AndAlso lContent.IndexOf("[SAP_BW_URL:", lsearchpos) >= 0 AndAlso lContent.IndexOf(":SAP_BW_URL]", lsearchpos) > 0
                lsranfang = lContent.IndexOf("[SAP_BW_URL:", lsearchpos)
                lsrend = lContent.IndexOf(":SAP_BW_URL]", lsearchpos)
                If lsranfang > 0 AndAlso lContent.Substring(lsranfang - 1).StartsWith("""[SAP_BW_URL:") AndAlso lContent.Substring(lsrend).StartsWith(":SAP_BW_URL]""") Then
                    Dim lIsWholeValue As Boolean = False

                    Dim lJSVarName As String
                    Dim lurlin As String
                    Dim lURLstartinat As String
                    Dim lURLoriginstart As Integer
                    Dim lURLorigincnt As Integer

                    lURLstartinat = "[SAP_BW_URL:"
                    lURLoriginstart = lsranfang + lURLstartinat.Length
                    lURLorigincnt = lsrend - lURLoriginstart

                    lurlin = Xml.XmlConvert.DecodeName(lContent.Substring(lURLoriginstart, lURLorigincnt))

                    lJSVarName = Me.MakeNewJSVarName("BWURL")

                    Dim lponterror As Boolean
                    Dim larg As ArrayList
                    Dim largpos As Integer
                    Dim lname As String = ""
                    Dim lvalu As String = ""
                    lponterror = False
                    larg = New ArrayList
                    largpos = 0
                    While lponterror = False AndAlso largpos < lurlin.Length
                        If Not GetNameValue(lurlin, largpos, lponterror, lname, lvalue:=lvalu) Then lponterror = True
                        If lponterror = False Then
                            Call larg.Add(New String() {lname, lvalu})
                        End If
                    End While

                    ' Removes the opening quote, both markers, the content and the closing quote.
                    ' Both markers are 12 characters long, which is why the start marker's length
                    ' also stands in for the end marker here. Example: in
                    ' x="[SAP_BW_URL:CMD=A:SAP_BW_URL]"; lsranfang is 3 and lsrend is 20, so
                    ' Remove(2, 31) cuts positions 2 to 32, and the text becomes x=; before the
                    ' name goes in.
                    lContent = lContent.Remove(lsranfang - 1, lsrend + "[SAP_BW_URL:".Length + 1 - lsranfang + 1) 'remove the url section
                    ' After this line the quoted literal has become a plain reference to the
                    ' variable, e.g. x=BISPJSVAR_BWURL_1_...; so the script reads the value from
                    ' the variable that collectCommand declares.
                    lContent = lContent.Insert(lsranfang - 1, lJSVarName) 'inject the JSVarNAME

                    ' lIsWholeValue is never set to True in this method, so every command collected
                    ' from a script is treated as partial and gets a MANUALWORK comment.
                    collectCommand(lScriptElement, lJSVarName, larg, iInjectList, lIsWholeValue)

                    lsearchpos = lsranfang + lJSVarName.Length 'the script element is now shorter than before
                Else
                    lsearchpos = lsrend + ":SAP_BW_URL]".Length
                End If
            End While

            If lContent <> lOldcontent Then
                ' Assigning InnerText replaces every child of the script with one text node. This
                ' also drops the bi:javascriptvariable elements that collectCommand has just put
                ' inside the script. They survive only through the inject list, which is why
                ' InsertArrayList places them before the script afterwards.
                iel.InnerText = lContent
            End If

        End Sub

        ''' <summary>
        ''' This method walks through the DOM tree and looks for SAP_BW_TEXT strings in all
        ''' the script blocks
        ''' </summary>
        ''' <param name="iel">element to check</param>
        ''' <param name="iInjectList">ArrayList of scripts</param>
        ''' <remarks>Called by the parent method.</remarks>
        Private Sub SAP_BW_TEXTInScripts(ByVal iel As XmlElement, ByVal iInjectList As ArrayList)
            Dim lNode As XmlNode
            Dim lActlist As ArrayList

            Dim lIsOutermostCall As Boolean = False
            If iInjectList Is Nothing Then
                lActlist = New ArrayList
                lIsOutermostCall = True
            Else
                lActlist = iInjectList
            End If

            If iel.NamespaceURI = "http://www.w3.org/TR/REC-html40" And iel.LocalName = "script" Then
                Call SAP_BW_TEXTInScript(iel, lActlist)
            End If

            For Each lNode In iel.ChildNodes
                If TypeOf lNode Is XmlElement Then
                    Call SAP_BW_TEXTInScripts(CType(lNode, XmlElement), lActlist)
                End If
            Next

            If lIsOutermostCall Then
                Call InsertArrayList(iel, lActlist)
            End If
        End Sub

        ''' <summary>
        ''' This method walks through the DOM tree and looks for SAP_BW_TEXT strings in
        ''' a single script
        ''' </summary>
        ''' <param name="iel">element to check</param>
        ''' <param name="iInjectList">ArrayList of scripts</param>
        ''' <remarks>Called by the parent method.</remarks>
        Private Sub SAP_BW_TEXTInScript(ByVal iel As XmlElement, ByVal iInjectList As ArrayList)
            Dim lScriptElement As XmlElement
            Dim lContent As String
            Dim lOldcontent As String
            Dim lURLinscript As String
            Dim lsranfang As Integer = -1
            Dim lsrend As Integer = -1
            Dim lsearchpos As Integer
            lScriptElement = iel
            lContent = iel.InnerText
            lOldcontent = lContent

            lsearchpos = 0
            While lsearchpos >= 0 AndAlso lsearchpos < lContent.Length AndAlso lContent.IndexOf("[SAP_BW_TEXT:", lsearchpos) >= 0 AndAlso lContent.IndexOf(":SAP_BW_TEXT]", lsearchpos) > 0
                lsranfang = lContent.IndexOf("[SAP_BW_TEXT:", lsearchpos)
                lsrend = lContent.IndexOf(":SAP_BW_TEXT]", lsearchpos)
                'possible for this method has been already a replacement into the same script
                If lsranfang > 0 AndAlso lContent.Substring(lsranfang - 1).StartsWith("""[SAP_BW_TEXT:") AndAlso lContent.Substring(lsrend).StartsWith(":SAP_BW_TEXT]""") Then
                    Dim lIsWholeValue As Boolean = False

                    Dim lJSVarName As String
                    Dim lurlin As String
                    Dim lURLstartinat As String
                    Dim lURLoriginstart As Integer
                    Dim lURLorigincnt As Integer

                    lURLstartinat = "[SAP_BW_TEXT:"
                    lURLoriginstart = lsranfang + lURLstartinat.Length
                    lURLorigincnt = lsrend - lURLoriginstart

                    lurlin = Xml.XmlConvert.DecodeName(lContent.Substring(lURLoriginstart, lURLorigincnt))

                    'Key was [SAP_BW_TEXT:PROGRAM=TESTPROG KEY=SAP_TEXT_1:SAP_BW_TEXT] or [SAP_BW_TEXT:KEY=TESTPROG PROGRAM=SAP_TEXT_1:SAP_BW_TEXT]
                    Dim lKey As String
                    Dim lProgram As String
                    Dim lm As System.Text.RegularExpressions.Match
                    Dim lRe As System.Text.RegularExpressions.Regex
                    lRe = New System.Text.RegularExpressions.Regex("\s*PROGRAM\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*\s+KEY\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*")
                    lm = lRe.Match(lurlin)
                    If lm.Success Then
                        lProgram = lm.Groups(1).Value
                        lKey = lm.Groups(2).Value
                        lJSVarName = Me.MakeNewJSVarName("BWTEXT")
                        collectText(lScriptElement, lJSVarName, iInjectList, lProgram, lKey)

                        lContent = lContent.Remove(lsranfang - 1, lsrend + "[SAP_BW_TEXT:".Length + 1 - lsranfang + 1) 'remove the url section
                        lContent = lContent.Insert(lsranfang - 1, lJSVarName) 'inject the JSVarNAME

                        lsearchpos = lsranfang + lJSVarName.Length 'the script element is now shorter than before
                    Else
                        lRe = New System.Text.RegularExpressions.Regex("\s*KEY\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*\s+PROGRAM\s*=\s*['""]*([A-Z/a-z0-9_]+)['""]*")
                        lm = lRe.Match(lurlin)
                        If lm.Success Then
                            lProgram = lm.Groups(2).Value
                            lKey = lm.Groups(1).Value
                            lJSVarName = Me.MakeNewJSVarName("BWTEXT")
                            collectText(lScriptElement, lJSVarName, iInjectList, lProgram, lKey)

                            lContent = lContent.Remove(lsranfang - 1, lsrend + "[SAP_BW_TEXT:".Length + 1 - lsranfang + 1) 'remove the url section
                            lContent = lContent.Insert(lsranfang - 1, lJSVarName) 'inject the JSVarNAME

                            lsearchpos = lsranfang + lJSVarName.Length 'the script element is now shorter than before
                        Else
                            lsearchpos = lsrend + ":SAP_BW_TEXT]".Length
                        End If
                    End If

                Else
                    lsearchpos = lsrend + ":SAP_BW_TEXT]".Length
                End If
            End While

            If lContent <> lOldcontent Then
                iel.InnerText = lContent
            End If

        End Sub

        ''' <summary>
        ''' This function handles SAP_TEXT_XYZ in a Java Script to be done ... (or so :-)
        ''' </summary>
        ''' <param name="iUnsure"></param>
        ''' <returns>false if nu need to move out of script</returns>
        ''' <remarks>Check whether string is of syntax
        ''' "something_else_sap_bw_text?PROGRAM=a&amp;KEY=b"
        ''' Otherwise return nothing, therefore call is called within
        ''' the lRET = nhtmli then variable checks whether to
        ''' put the icontent to output, or insert a javascript var.
        ''' </remarks>
        Private Function SAP_BW_TEXTRest(ByVal iUnsure As String) As String
            Dim lRES As String
        End Function

        ''' <summary>
        ''' Insert javascipt variable on first place.
        ''' </summary>
        ''' <param name="iScriptEl">Script XML node.</param>
        ''' <param name="iJSVarName">Name Javascript variable name.</param>
        ''' <param name="iProg">Program name.</param>
        ''' <param name="iKey">Key in program name.</param>
        ''' <remarks>This node will be later moved out of script</remarks>
        Private Sub collectText(ByVal iScriptEl As XmlElement, ByVal iJSVarName As String, ByVal cInjectList As ArrayList, ByVal iProg As String, ByVal iKey As String)
            Dim lJSEl As XmlElement
            Dim lTextEl As XmlElement

            lJSEl = iScriptEl.OwnerDocument.CreateElement("bi", "javascriptvariable", "http://xml.sap.com/2005/01/bi/wad/bisp")
            iScriptEl.InsertBefore(lJSEl, iScriptEl.FirstChild)
            lJSEl.SetAttribute("name", iJSVarName)

            lTextEl = lJSEl.OwnerDocument.CreateElement("bi", "text", "http://xml.sap.com/2005/01/bi/wad/bisp")
            lTextEl.SetAttribute("program", iProg)
            lTextEl.SetAttribute("key", iKey)
            lJSEl.InsertBefore(lTextEl, Nothing)

            cInjectList.Add(New Object() {lJSEl, iScriptEl})
        End Sub

        ''' <summary>
        ''' Walk backwards through injectionarraylist and insert all elements.
        ''' </summary>
        ''' <param name="iAnyEL">Any XML node of the document concerned.</param>
        ''' <param name="iInjectList">Arraylist of collected XML nodes to be injected.</param>
        ''' <remarks>Method must be called after namespace injection.</remarks>
        Private Sub InsertArrayList(ByVal iAnyEL As XmlElement, ByVal iInjectList As ArrayList)
            Dim lBlock() As Object
            Dim lNewEl As XmlElement
            Dim lRefEl As XmlElement


            For Each lBlock In iInjectList
                Log.Debug.Assert(TypeOf lBlock(0) Is XmlElement, "No information provided", "")
                Log.Debug.Assert(TypeOf lBlock(1) Is XmlElement, "No information provided", "")
                lNewEl = CType(lBlock(0), XmlElement)
                lRefEl = CType(lBlock(1), XmlElement)
                ' InsertBefore takes the element out of wherever it currently is and puts it
                ' directly before its script. Entries are handled in the order they were
                ' collected, so several variables of one script end up before it in that same
                ' order.
                lRefEl.ParentNode.InsertBefore(lNewEl, lRefEl)
            Next

        End Sub

        ''' <summary>
        ''' Insert javascipt variable on first place.
        ''' </summary>
        ''' <param name="iScriptEl">Script XML node.</param>
        ''' <param name="iJSVarName">Name Javascript variable name.</param>
        ''' <remarks>This node will be later moved out of script</remarks>
        Private Sub collectCommand(ByVal iScriptEl As XmlElement, ByVal iJSVarName As String, ByVal iArgList As ArrayList, ByVal cInjectList As ArrayList, ByVal iFull As Boolean)
            Dim lBispCommandJSEl As XmlElement
            Dim lBispParamEl As XmlElement

            lBispCommandJSEl = iScriptEl.OwnerDocument.CreateElement("bi", "javascriptvariable", "http://xml.sap.com/2005/01/bi/wad/bisp")
            iScriptEl.InsertBefore(lBispCommandJSEl, iScriptEl.FirstChild)
            If Not iFull Then
                Dim lcmt As XmlComment
                lcmt = iScriptEl.OwnerDocument.CreateComment(" MANUALWORK: Created for Attribute: which looks like a comment:  " & iJSVarName & " (" & iScriptEl.InnerText & ")")
                iScriptEl.InsertBefore(lcmt, iScriptEl.FirstChild)
            End If
            lBispCommandJSEl.SetAttribute("name", iJSVarName)

            Dim lBispCommandEl As XmlElement
            lBispCommandEl = lBispCommandJSEl.OwnerDocument.CreateElement("bi", "command", "http://xml.sap.com/2005/01/bi/wad/bisp")
            lBispCommandJSEl.InsertBefore(lBispCommandEl, Nothing)

            Dim ls As String()
            For Each ls In iArgList
                If ls(0) <> String.Empty Then
                    If ls(0).ToLower = "cmd" AndAlso ls(1) <> String.Empty Then
                        lBispCommandEl.SetAttribute("type", ls(1).ToUpper)
                    End If
                    lBispParamEl = lBispCommandJSEl.OwnerDocument.CreateElement("bi", "param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                    lBispCommandEl.AppendChild(lBispParamEl)
                    lBispParamEl.SetAttribute("name", ls(0).ToUpper)
                    If ls(1) <> String.Empty Then
                        lBispParamEl.SetAttribute("value", ls(1)) ' decoding is done with XML saving.
                    Else
                        lBispParamEl.SetAttribute("value", "")
                    End If
                End If
            Next

            ' The entry is a pair of the variable element and its script. The pair lets
            ' InsertArrayList find the destination even after the script's content has been
            ' replaced.
            cInjectList.Add(New Object() {lBispCommandJSEl, iScriptEl})
        End Sub
#End Region

#Region ""

        Private Function MakeNewJSVarName(ByVal iBaseName As String) As String
            mJSVarCNT += 1
            ' The counter is per instance and starts at 1 for each conversion step. The suffix
            ' from BExGUID.GetGuid25 is appended after it. Example: the first call with "BWURL"
            ' gives BISPJSVAR_BWURL_1_ followed by that suffix.
            Return "BISPJSVAR_" & iBaseName & "_" & mJSVarCNT.ToString & "_" & BExGUID.GetGuid25
        End Function

        Private Sub ProcessCmd(ByVal iString As String)
            Dim lcmd As System.Text.RegularExpressions.Match
            lcmd = System.Text.RegularExpressions.Regex.Match(iString, "^[A-Z0-9a-z_]=[^&'""]&amp;[A-Z0-9a-z]+")
            If lcmd.Success Then Exit Sub
            ''above one is unencoded, below one is encoded, reading does so far not decode

            lcmd = System.Text.RegularExpressions.Regex.Match(iString, "^[A-Z0-9a-z_]=[^&'""]&[A-Z0-9a-z]+=")
            If lcmd.Success Then Exit Sub
        End Sub

        Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, ByVal iMatch As Text.RegularExpressions.Match, ByVal iComment As String)
            Dim lLineNo As Integer
            Dim lLinePos As Integer

            Call BExTextServices.Index2LinePos(lStep, iMatch.Index, lLineNo, lLinePos)

            RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, lLineNo, lLinePos, iMatch.Length, lPrior, lStep, iMatch.Value)
        End Sub

        ''' <summary>
        ''' used to convert 
        ''' <th class="sapmnuTop">
        ''' into 
        ''' <th>
        ''' by removing a class attribute
        ''' </summary>
        ''' <param name="iInput">html</param>
        ''' <param name="iInpat">substring found</param>
        ''' <param name="iRepat">substring to put out</param>
        ''' <returns>new html doc (hopefully)</returns>
        ''' <remarks>complicated, read from the end, 1st group is what the 'hit' is reduced to.</remarks>
        Private Function DoRegEx(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String
            Dim lregex As System.Text.RegularExpressions.Regex
            Dim lloop As Integer
            Dim lres As String
            Dim lm As System.Text.RegularExpressions.Match

            lregex = New System.Text.RegularExpressions.Regex(iInpat)

            lres = iInput
            lloop = 0
            While lregex.Matches(lres).Count > 0 And lloop < cEndlesslimit
                lloop += 1
                lm = lregex.Match(lres, 0)
                oCount += 1
                Dim lPrior As String
                lPrior = lres
                ' Only the first match is replaced in each round, so each replacement is logged
                ' separately. Example: three occurrences give three rounds and raise oCount by 3.
                ' The cap of 100 ends the loop if a replacement still matched the pattern.
                lres = lregex.Replace(lres, iRepat, 1, 0)
                Call RecordEntry(oCount, lPrior, lres, lm, "bi:jspattribute & " & lm.Value)
            End While
            Return lres
        End Function

        ''' <summary>
        ''' used to convert
        ''' <div style="display:none">
        ''' to
        ''' <div style='display:none'> 1st iRepat: style, 2nd iRepat: display:none as result 
        ''' For apostrophs inside the value, use only encoding while the outer stuff is no entity
        ''' (same method as JSPAttribute)
        ''' </summary>
        ''' <param name="iInput">html</param>
        ''' <param name="iInpat">substring found</param>
        ''' <param name="iRepat">substring to put out</param>
        ''' <returns>new html doc (hopefully)</returns>
        ''' <remarks>Distinguish behavior by name of replacement pattern
        ''' Consider that for example:
        ''' <td class="FTCURRENT" _onLoseFocus="InverseFocus(this)" _onmouseover="ColorFocus(this,1)" _onmouseout="ColorFocus(this)" _onmousedown="ColorSelected(this)" _onclick="HandleEventHandler(this)" _onDisplay="FilterDisplay(this)" mce_style="CURSOR: pointer; FONT-WEIGHT: bold" style="CURSOR: pointer; FONT-WEIGHT: bold" height="14" width="63%">
        ''' and so on mixed in the regep
        ''' and unchangeable text below some value like the document.calls (or such in JS): they must stay orig.</remarks>
        Private Function DoRegExEnc(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String
            Dim lregex As System.Text.RegularExpressions.Regex
            Dim lloop As Integer
            Dim lres As String
            Dim lm As System.Text.RegularExpressions.Match

            lregex = New System.Text.RegularExpressions.Regex(iInpat)

            lres = iInput
            lloop = 0
            While lregex.Matches(lres).Count > 0 And lloop < cEndlesslimit
                lloop += 1
                lm = lregex.Match(lres, 0)
                oCount += 1
                Dim lPrior As String
                lPrior = lres
                If lm.Success Then
                    lres = lres.Remove(lm.Index, lm.Length)
                    Dim lModpattern As String
                    lModpattern = iRepat.Replace("$1", EscapingServices.EncStringUTF7(lm.Groups(1).Value))
                    lres = lres.Insert(lm.Index, lModpattern)
                End If
                lres = lregex.Replace(lres, iRepat, 1, 0)
                Call RecordEntry(oCount, lPrior, lres, lm, "bi:jspattribute & " & lm.Value)
            End While

            Return lres
        End Function
#End Region

#Region "attributes delete implementation"

        Private Sub MarkAttributeForDeletion(ByRef iAttribute As System.Xml.XmlAttribute)
            Log.Debug.Assert(Not iAttribute Is Nothing, "No information provided", "")

            If lAttributeList Is Nothing Then
                lAttributeList = New ArrayList
            End If
            lAttributeList.Add(iAttribute)
        End Sub

        Private Sub DeleteMarkedAttributes()
            Dim lCount As Integer
            lCount = lAttributeList.Count
            If lCount = 0 Then
                Exit Sub
            End If

            Dim liEntry As Integer
            Dim lAttribute As System.Xml.XmlAttribute
            For liEntry = 0 To lCount - 1
                lAttribute = CType(lAttributeList(liEntry), System.Xml.XmlAttribute)
                Dim lElement As Xml.XmlElement = lAttribute.OwnerElement
                If Not lElement Is Nothing Then
                    ' Removal uses the attribute's name on its current owner. An attribute that is
                    ' already detached has no owner and is skipped.
                    lElement.RemoveAttribute(lAttribute.Name)
                End If
            Next
            lAttributeList.Clear()
        End Sub

        Private Sub CheckAndMarkForDeleteIfEmpty(ByRef iAttribute As System.Xml.XmlAttribute)
            Log.Debug.Assert(Not iAttribute Is Nothing, "No information provided", "")

            ' Only the %DELETE% value set by injectText queues removal. A bi:param value blanked
            ' to "" stays.
            If iAttribute.Value = "%DELETE%" Then
                MarkAttributeForDeletion(iAttribute)
            End If
        End Sub

#End Region

#Region "Element move implementation"
	    Private Sub markElementForMove(ByRef iElement As System.Xml.XmlElement, ByRef iNewParent As System.Xml.XmlNode, Optional ByRef iPredecessingSibling As Xml.XmlNode = Nothing)

	        Log.Debug.Assert(Not iElement Is Nothing, "No information provided", "")
	        Log.Debug.Assert(Not iNewParent Is Nothing, "No information provided", "")
	        If Not iPredecessingSibling Is Nothing Then
	            Log.Debug.Assert(iPredecessingSibling.ParentNode Is iNewParent, "No information provided", "")
	        End If

	        Dim lNewMoveElement As System.Collections.ArrayList
	        If iPredecessingSibling Is Nothing Then
	            lNewMoveElement = New System.Collections.ArrayList(2)
	        Else
	            lNewMoveElement = New System.Collections.ArrayList(3)
	        End If
	        lNewMoveElement.Add(iElement)
	        lNewMoveElement.Add(iNewParent)
	        If Not iPredecessingSibling Is Nothing Then
	            lNewMoveElement.Add(iPredecessingSibling)
	        End If
	        lAlMarkedElementsForMove.Add(lNewMoveElement)

	    End Sub

	    Private Sub moveMarkedElements()

	        Dim lcntEntry As Integer
	        Dim lMarkedObject As System.Collections.ArrayList
	        Dim lNewParent As System.Xml.XmlNode
	        Dim lPredecessingSibling As System.Xml.XmlNode
	        Dim lElementToBeMoved As Xml.XmlElement


	        If lAlMarkedElementsForMove.Count <= 0 Then
	            Exit Sub
	        End If

	        lcntEntry = 0
	        ' Entries are applied in marking order, so moved elements keep their original order
	        ' under the new parent.
	        While lcntEntry < lAlMarkedElementsForMove.Count
	            lMarkedObject = CType(lAlMarkedElementsForMove.Item(lcntEntry), System.Collections.ArrayList)
	            lcntEntry += 1
	            lElementToBeMoved = CType(lMarkedObject.Item(0), System.Xml.XmlElement)
	            lNewParent = CType(lMarkedObject.Item(1), System.Xml.XmlNode)
	            If lMarkedObject.Count > 2 Then
	                lPredecessingSibling = CType(lMarkedObject.Item(2), System.Xml.XmlNode)
	            End If

	            If lPredecessingSibling Is Nothing Then
	                lNewParent.AppendChild(lElementToBeMoved)
	            Else
	                lNewParent.InsertAfter(lElementToBeMoved, lPredecessingSibling)
	            End If

	        End While
	        lAlMarkedElementsForMove.Clear()

	    End Sub

	    Private Sub markElementForDeletion(ByRef iElement As System.Xml.XmlElement, ByRef iParent As System.Xml.XmlNode)
	        Log.Debug.Assert(Not iElement Is Nothing, "No information provided", "")
	        Log.Debug.Assert(Not iParent Is Nothing, "No information provided", "")
	        Log.Debug.Assert(TypeOf iElement Is System.Xml.XmlElement, "No information provided", "")
	        Log.Debug.Assert(TypeOf iParent Is System.Xml.XmlNode, "No information provided", "")
	        ' The element must currently be a child of iParent. deleteMarkedElements checks this
	        ' again at removal time.
	        Log.Debug.Assert(iElement.ParentNode Is iParent, "No information provided", "")

	        Dim lNewDeleteElement As System.Collections.ArrayList
	        lNewDeleteElement = New System.Collections.ArrayList(2)
	        lNewDeleteElement.Add(iElement)
	        lNewDeleteElement.Add(iParent)
	        lAlMarkedElementsForDelete.Add(lNewDeleteElement)

	    End Sub

	    Private Sub deleteMarkedElements()

	        Dim lcntEntry As Integer
	        Dim lMarkedObject As System.Collections.ArrayList
	        Dim lParent As System.Xml.XmlNode
	        Dim lElementToBeRemoved As Xml.XmlElement

	        If lAlMarkedElementsForDelete.Count <= 0 Then
	            Exit Sub
	        End If

	        lcntEntry = 0
	        While lcntEntry < lAlMarkedElementsForDelete.Count
	            lMarkedObject = CType(lAlMarkedElementsForDelete.Item(lcntEntry), System.Collections.ArrayList)
	            lcntEntry += 1
	            lElementToBeRemoved = CType(lMarkedObject.Item(0), System.Xml.XmlElement)
	            lParent = CType(lMarkedObject.Item(1), System.Xml.XmlNode)

	            Log.Debug.Assert(lParent Is lElementToBeRemoved.ParentNode, "No information provided", "")

	            lParent.RemoveChild(lElementToBeRemoved)
	        End While
	        lAlMarkedElementsForDelete.Clear()
	    End Sub

	    Private Function MarkElementForDeletionIfNotAlreadyMarked(ByRef iElement As System.Xml.XmlElement, ByRef iParent As System.Xml.XmlNode) As Boolean
	        Dim lElementToBeRemoved As Xml.XmlElement
	        Dim lParent As System.Xml.XmlNode
	        Dim lMarkedObject As System.Collections.ArrayList

	        For Each lMarkedObject In lAlMarkedElementsForDelete
	            lElementToBeRemoved = CType(lMarkedObject.Item(0), System.Xml.XmlElement)
	            lParent = CType(lMarkedObject.Item(1), System.Xml.XmlNode)

	            Log.Debug.Assert(Not lElementToBeRemoved Is Nothing, "No information provided", "")
	            Log.Debug.Assert(Not lParent Is Nothing, "No information provided", "")

	            If lElementToBeRemoved Is iElement AndAlso lParent Is iParent Then
	                Exit For
	            End If

	        Next

	        markElementForDeletion(iElement, iParent)

	        Return True
	    End Function

#End Region

        ' Unique ID Generator for Anchor for links
        ' Should be unique for each page.
        Private Shared pNextUniqueID As Integer = 1000

        ''' <summary>
        ''' pNextUniqueID is Shared, so the sequence runs on across documents and across instances
        ''' within the process. It does not start again for each page. Values stay between 1000 and
        ''' 9999: after 9999 has been returned the counter hits 10000 and is reset, so the next call
        ''' returns 1000 again.
        ''' </summary>
        Private Function GetUniqueAnchorId() As String
            GetUniqueAnchorId = ConversionStepUnfoldTEXTBWURL.pNextUniqueID.ToString()
            ConversionStepUnfoldTEXTBWURL.pNextUniqueID = ConversionStepUnfoldTEXTBWURL.pNextUniqueID + 1
            If ConversionStepUnfoldTEXTBWURL.pNextUniqueID = 10000 Then
                ConversionStepUnfoldTEXTBWURL.pNextUniqueID = 1000
            End If
        End Function
    End Class

End Namespace
