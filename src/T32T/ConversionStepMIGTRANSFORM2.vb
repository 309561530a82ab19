' Runs the second migration conversion step on a Web template. The incoming XML text goes through
' four stylesheets in sequence, and the resulting DOM is then rewritten in place by a fixed series
' of passes before it is serialized back to text. Execute drives everything, and the passes share
' the one document. Order matters: UnmaskSetItemParameters creates the INIT_PARAMETERS params that
' ReplaceInitParameters later turns into dedicated command elements. Other passes attach
' library-item names to items, move all script code into one commented-out script item, uppercase
' item and data provider names together with their references, and force a UTF-8 Content-Type meta
' tag.
Imports com.sap.bi.et.common.BExXMLServices
Imports System.Xml
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.wad.conv.T32T
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.pageobjects
Imports com.sap.bi.et.common

Namespace T32T

    Friend Class ConversionStepMIGTRANSFORM2
        Inherits ConversionStep

        ''' <summary>
        ''' Holds body comments found by UnmaskSetItemParameters until deleteMarkedComments removes
        ''' them. Marking and deleting are kept apart so the body's live child list is not changed
        ''' while it is being iterated. The list is cleared after each deletion, so a later Execute
        ''' starts empty.
        ''' </summary>
        Private lAlMarkedCommentsForDelete As New ArrayList

        ''' <summary>
        ''' Registers this step under the given number, with its display label, the step log table
        ''' and the trace switch.
        ''' </summary>
        Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)
            'Call New-Sub for Step Number No, the respective Table entry and the respective traceswitch
            MyBase.New()
            ' The label passed here is what identifies this step in the conversion step list.
            Init(iNo, "Migration Transform #2", idtaSteplist, iTraceSW)
        End Sub

        ''' <summary>
        ''' Returns False as soon as any stylesheet fails to load or apply. In that case oTextOut
        ''' and oState are left untouched. Otherwise it returns True with the converted text in
        ''' oTextOut and the state set to Executed.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean
            ResetList()

            Dim lXmlDoc As New BExXMLDoc()
            ' The whole input must be well-formed XML. A parse failure here is not caught, unlike
            ' the stylesheet failures below.
            lXmlDoc.LoadXml(Me.oTextIn)

            ' Here we start calling our XSLTransformations
            For i As Integer = 5 To 8
                ' Uses stylesheets 5 through 8 from the shared table in
                ' ConversionStepMIGTRANSFORM1. The earlier indices of that table are not used by
                ' this step.
                Dim lXsl As BExXMLDoc = New BExXMLDoc()
                Try
                    lXsl.LoadXml(ConversionStepMIGTRANSFORM1.sMIGXSLT(i))
                Catch ex As Exception
                    Log.Debug.Exception("Loading Migration Transformation " & i.ToString & " failed ", ex)
                    Return False
                End Try
                Try
                    ' Each transform's output replaces lXmlDoc, so stylesheet i+1 works on the
                    ' result of stylesheet i, not on the original input.
                    lXmlDoc = lXmlDoc.Transform(lXsl)
                Catch ex As Exception
                    Log.Debug.Exception("Executing Migration Transformation " & i.ToString & " failed ", ex)
                    Return False
                End Try
            Next

            ' Must run before ReplaceInitParameters, because it creates the INIT_PARAMETERS params
            ' that ReplaceInitParameters rewrites into cmd_item_parameters elements.
            Me.UnmaskSetItemParameters(lXmlDoc.DocumentElement)
            ' Runs while item names still have their original case, since the library-item keys
            ' are matched exactly against bi:item names.
            Me.AddRWIsAfterMigration(lXmlDoc.DocumentElement)
            Me.DealWithJavascript(lXmlDoc.DocumentElement)

            ' Looks up target items and data providers by comparing reference values with names as
            ' they stand. It runs before UppercaseRefs changes either side.
            Me.ReplaceInitParameters(lXmlDoc.DocumentElement)
            ' Uppercases reference values and the names they point to in the same pass, so the two
            ' stay matched after the change.
            Me.UppercaseRefs(lXmlDoc.DocumentElement)
            Me.AdjustMetaTagIfNecessary(lXmlDoc.DocumentElement)

            ' Serializes the tree only after every DOM pass has run. Changes made after this line
            ' would not reach the output.
            Me.oTextOut = lXmlDoc.ToIndentString

            ' get rid of temporary namespaces
            If Me.oTextOut.IndexOf("cc:") = -1 Then
                ' The declaration text is removed only when no "cc:" prefix occurs anywhere in the
                ' output, so a document that still uses the prefix keeps its declaration.
                Me.oTextOut = RemovesCCNamespace(Me.oTextOut)
            End If
            ' Only reached when all four transforms succeeded, so Executed implies oTextOut holds
            ' the converted template.
            Me.oState = IWADConversion.EnumState.Executed

            Return True
        End Function

        ''' <summary>
        ''' Makes sure the template declares its content as UTF-8 HTML. It reuses an existing meta
        ''' element when one is present and creates one inside head otherwise.
        ''' </summary>
        Private Sub AdjustMetaTagIfNecessary(ByRef iRootElement As XmlElement)
            Dim lMetaElement As XmlElement = Nothing

            ' find out if meta tag is already there
            Dim lMetaElementList As XmlNodeList = iRootElement.SelectNodes("//h:meta", WADConst.BINamespaceManager.xmlnsmgr)
            Dim lExists As Boolean = False
            If Not (lMetaElementList Is Nothing) Then
                If Not (lMetaElementList.Count = 0) Then

                    For Each lNode As XmlNode In lMetaElementList
                        If TypeOf (lNode) Is XmlElement Then
                            Dim lTmp As XmlElement = DirectCast(lNode, XmlElement)
                            ' GetAttribute returns an empty string for a missing attribute, so a
                            ' meta without http-equiv fails the check below and is skipped.
                            Dim lTmp2 As String = lTmp.GetAttribute("http-equiv")
                            If Not (lTmp2 Is Nothing) AndAlso Not lTmp2.Equals(String.Empty) Then
                                ' The chosen meta is overwritten below whatever its old http-equiv
                                ' value was. For example, a refresh meta would become the
                                ' Content-Type meta.
                                lMetaElement = lTmp
                                lExists = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            ' Reached when there is no meta at all or none carries http-equiv. Existing meta
            ' elements without it are left alone and a new one is added.
            If Not lExists Then
                ' add new node in last possible place, can be identified
                Dim lHeadNode As XmlNode = iRootElement.SelectSingleNode("//h:head", WADConst.BINamespaceManager.xmlnsmgr)
                If Not (lHeadNode Is Nothing) AndAlso TypeOf (lHeadNode) Is XmlElement Then
                    Dim lHeadElement As XmlElement = DirectCast(lHeadNode, XmlElement)
                    ' Creates the element in the same HTML namespace used for the h prefix
                    ' lookups, and appends it as the last child of head.
                    lMetaElement = lHeadElement.OwnerDocument.CreateElement("meta", "http://www.w3.org/TR/REC-html40")
                    lHeadElement.AppendChild(lMetaElement)
                Else
                    ' Without a head element no meta is created. lMetaElement stays Nothing, so
                    ' the attribute step below is skipped.
                    Log.Trace.Fail("Template has no Head Tag. Can not adjust Meta Tag!", "")
                End If


            End If

            If Not (lMetaElement Is Nothing) Then
                lMetaElement.SetAttribute("http-equiv", "Content-Type")
                lMetaElement.SetAttribute("content", "text/html; charset=utf-8")
            End If
        End Sub

        ''' <summary>
        ''' Shared because it uses only its argument. It converts every item reference and every
        ''' item or data provider name to upper case, for example "Table_1" becomes "TABLE_1", so
        ''' references and definitions compare equal afterwards.
        ''' </summary>
        Private Shared Sub UppercaseRefs(ByRef iRoot As XmlElement)
            Log.Trace.Assert(Not (iRoot Is Nothing), "No information provided")

            '  ITEM-REF
            Dim lList As XmlNodeList = iRoot.SelectNodes("//bi:param[@name='TARGET_DATA_PROVIDER_REF']|//bi:param[@name='TARGET_ITEM_REF']", WADConst.BINamespaceManager.xmlnsmgr)

            For Each lNode As XmlNode In lList
                If TypeOf (lNode) Is XmlElement Then
                    Dim lElement As XmlElement = DirectCast(lNode, XmlElement)
                    Dim lAttr As String = lElement.GetAttribute("value")
                    ' A param without a value attribute reads as an empty string and is written
                    ' back as an empty value attribute.
                    lElement.SetAttribute("value", lAttr.ToUpper)
                End If
            Next

            ' The [@name] predicate limits this to elements that actually carry a name, so no
            ' empty name attribute is added.
            lList = iRoot.SelectNodes("//bi:item[@name]|//bi:data_provider[@name]", WADConst.BINamespaceManager.xmlnsmgr)

            For Each lNode As XmlNode In lList
                If TypeOf (lNode) Is XmlElement Then
                    Dim lElement As XmlElement = DirectCast(lNode, XmlElement)
                    Dim lAttr As String = lElement.GetAttribute("name")
                    lElement.SetAttribute("name", lAttr.ToUpper)
                End If
            Next

        End Sub


        ''' <summary>
        ''' Removes only the exact declaration text, including its leading space. A declaration
        ''' written with other spacing or quoting is not matched.
        ''' </summary>
        Private Function RemovesCCNamespace(ByVal iXmlString As String) As String
            Dim lRet As String = iXmlString.Replace(" xmlns:cc=""http://xml.sap.com/2005/01/graphics/chartengine/cu""", "")
            Return lRet
        End Function


        ''' <summary>
        ''' Replaces each INIT_PARAMETERS param under a SET_ITEM_PARAMETERS or
        ''' SET_DATA_PROVIDER_PARAMETERS command with a cmd_item_parameters or
        ''' cmd_data_provider_parameters element. It then copies the target's type onto that new
        ''' element.
        ''' </summary>
        Private Shared Sub ReplaceInitParameters(ByRef iRoot As XmlElement)
            Log.Debug.Assert(Not (iRoot Is Nothing), "No information provided", "")

            ' Selects every INIT_PARAMETERS param in the document. Only those whose parent has a
            ' known type attribute are rewritten; the rest are only reported.
            Dim lList As XmlNodeList = iRoot.SelectNodes("//bi:param[@name='INIT_PARAMETERS']", WADConst.BINamespaceManager.xmlnsmgr)

            For Each lNode As XmlNode In lList
                If TypeOf (lNode) Is XmlElement Then
                    Dim lElement As XmlElement = DirectCast(lNode, XmlElement)
                    Dim lParentNode As XmlNode = lElement.ParentNode
                    If TypeOf (lParentNode) Is XmlElement Then
                        Dim lParent As XmlElement = DirectCast(lParentNode, XmlElement)
                        Dim lCmd As String = lParent.GetAttribute("type")
                        If Not (lCmd Is Nothing) AndAlso Not lCmd.Equals(String.Empty) Then
                            ' The two branches below differ only in the element they create, the
                            ' reference param they read and the element kind they look the
                            ' reference up in.
                            If lCmd.Equals("SET_ITEM_PARAMETERS") Then

                                ' The new element is created in the bisp namespace with prefix bi,
                                ' so it serializes like the other bi elements.
                                Dim lNewParentElement As XmlElement = iRoot.OwnerDocument.CreateElement("bi", "cmd_item_parameters", "http://xml.sap.com/2005/01/bi/wad/bisp")

                                ' copy all attributes (except param element's name of course)
                                For Each lAttr As XmlAttribute In lElement.Attributes
                                    ' Skips the name attribute and also any attribute whose value
                                    ' is exactly INIT_PARAMETERS. So a param's own name never
                                    ' reaches the new element.
                                    If Not lAttr.Name.Equals("name") AndAlso Not lAttr.Value.Equals("INIT_PARAMETERS") Then
                                        lNewParentElement.SetAttribute(lAttr.Name, lAttr.Value)
                                    End If
                                Next

                                ' copy all parameters from old param element to new param element
                                Dim lAfterChildsList As New ArrayList()
                                ' first copy them to temporary ArrayList otherwise deletion messes up a childnodes based for-loop
                                For Each lChild As XmlNode In lElement.ChildNodes
                                    lAfterChildsList.Add(lChild)
                                Next
                                ' then copy them from list to new node while potentially deleting them from the old node
                                For Each lChild As XmlNode In lAfterChildsList
                                    ' AppendChild moves each node out of the param element into
                                    ' the new element, because both belong to the same document.
                                    lNewParentElement.AppendChild(lChild)
                                Next

                                ' append new node to old parent instead of param node
                                lParent.AppendChild(lNewParentElement)
                                ' The new element is appended at the end of the parent's children,
                                ' not at the position the param had.
                                lParent.RemoveChild(lElement)

                                ' find target assignment and copy the item's type into command to identify type of change (OnData, Offline, Both)
                                Dim lParamElement As XmlNode = lParent.SelectSingleNode("bi:param[@name='TARGET_ITEM_REF']", WADConst.BINamespaceManager.xmlnsmgr)
                                If TypeOf (lParamElement) Is XmlElement Then
                                    Dim lElem As XmlElement = DirectCast(lParamElement, XmlElement)
                                    Dim lRef As String = lElem.GetAttribute("value")
                                    ' The reference value is used as is inside the XPath literal.
                                    ' If it names no bi:item, the new element gets no type
                                    ' attribute.
                                    Dim lTargetItemElement As XmlNode = iRoot.SelectSingleNode("//bi:item[@name='" & lRef & "']", WADConst.BINamespaceManager.xmlnsmgr)
                                    If TypeOf (lTargetItemElement) Is XmlElement Then
                                        Dim lTargetItem As XmlElement = DirectCast(lTargetItemElement, XmlElement)
                                        Dim lType As String = lTargetItem.GetAttribute("type")
                                        ' An item without a type attribute gives an empty string,
                                        ' so the new element then receives type="".
                                        lNewParentElement.SetAttribute("type", lType)
                                    End If
                                End If
                            ElseIf lCmd.Equals("SET_DATA_PROVIDER_PARAMETERS") Then

                                ' Same rewrite as the SET_ITEM_PARAMETERS branch, but the result
                                ' is a cmd_data_provider_parameters element.
                                Dim lNewParentElement As XmlElement = iRoot.OwnerDocument.CreateElement("bi", "cmd_data_provider_parameters", "http://xml.sap.com/2005/01/bi/wad/bisp")

                                ' copy all attributes (except param element's name of course)
                                For Each lAttr As XmlAttribute In lElement.Attributes
                                    If Not lAttr.Name.Equals("name") AndAlso Not lAttr.Value.Equals("INIT_PARAMETERS") Then
                                        lNewParentElement.SetAttribute(lAttr.Name, lAttr.Value)
                                    End If
                                Next

                                ' copy all parameters from old param element to new param element
                                Dim lAfterChildsList As New ArrayList()
                                ' first copy them to temporary ArrayList otherwise deletion messes up a childnodes based for-loop
                                For Each lChild As XmlNode In lElement.ChildNodes
                                    lAfterChildsList.Add(lChild)
                                Next
                                ' then copy them from list to new node while potentially deleting them from the old node
                                For Each lChild As XmlNode In lAfterChildsList
                                    lNewParentElement.AppendChild(lChild)
                                Next

                                ' append new node to old parent instead of param node
                                lParent.AppendChild(lNewParentElement)
                                lParent.RemoveChild(lElement)

                                ' find target assignment and copy the data provider's type into command to indentify type of change (OnData, Offline, Both)
                                Dim lParamElement As XmlNode = lParent.SelectSingleNode("bi:param[@name='TARGET_DATA_PROVIDER_REF']", WADConst.BINamespaceManager.xmlnsmgr)
                                If TypeOf (lParamElement) Is XmlElement Then
                                    Dim lElem As XmlElement = DirectCast(lParamElement, XmlElement)
                                    Dim lRef As String = lElem.GetAttribute("value")
                                    ' Matches the data provider's name exactly against the
                                    ' reference value. This works because UppercaseRefs has not
                                    ' run yet.
                                    Dim lTargetDataProviderElement As XmlNode = iRoot.SelectSingleNode("//bi:data_provider[@name='" & lRef & "']", WADConst.BINamespaceManager.xmlnsmgr)
                                    If TypeOf (lTargetDataProviderElement) Is XmlElement Then
                                        Dim lTargetDataProvider As XmlElement = DirectCast(lTargetDataProviderElement, XmlElement)
                                        Dim lType As String = lTargetDataProvider.GetAttribute("type")
                                        lNewParentElement.SetAttribute("type", lType)
                                    End If
                                End If

                            Else
                                ' Any other parent type leaves the INIT_PARAMETERS param where it
                                ' is. The case is only reported to the trace log.
                                Log.Trace.Fail("INIT_PARAMETERS with a strange parent type: " & lCmd, "")
                            End If

                        Else
                            ' Reached when the parent has no type attribute at all, so the message
                            ' shows an empty type.
                            Log.Trace.Fail("INIT_PARAMETERS with a strange parent type: " & lCmd, "")
                        End If


                    End If

                End If

            Next
        End Sub

        ''' <summary>
        ''' Gathers every script element and javascriptvariable element into one SCRIPT_ITEM
        ''' appended to the body. Each one is stored as a commented-out block inside the item's
        ''' SCRIPT param value, and the originals are then removed from the template.
        ''' </summary>
        Private Sub DealWithJavascript(ByRef iRootElement As XmlElement)
            Dim lOldAttr As String, lNewAttr As String
            Dim lDeleteNodeList As New ArrayList

            Dim lBodyElement As XmlElement
            Dim lScriptItemElement As XmlElement
            Dim lParameterElement As XmlElement

            ' search for items and unique items of type script (will be some disposed later in WAD, too)

            ' first do all unique items of type script (document scripts)
            Dim lList As XmlNodeList = iRootElement.SelectNodes("//h:script|//bi:javascriptvariable", WADConst.BINamespaceManager.xmlnsmgr)

            ' Everything below, including the closing marker and the large-data call, happens only
            ' when at least one script node exists.
            If lList.Count > 0 Then
                ' part 1: put all content in comment to keep it for now 
                ' (and also in case of a wrong convert by migration)
                For Each lNode As XmlNode In lList
                    Dim lScriptNODE As XmlElement
                    If TypeOf (lNode) Is XmlElement Then
                        lScriptNODE = DirectCast(lNode, XmlElement)
                        ' The item is built once, on the first element found. Later script nodes
                        ' only add text to the same SCRIPT param.
                        If lScriptItemElement Is Nothing Then
                            ' create new item element
                            lScriptItemElement = iRootElement.OwnerDocument.CreateElement("bi:item", "http://xml.sap.com/2005/01/bi/wad/bisp")
                            lScriptItemElement.SetAttribute("type", "SCRIPT_ITEM")
                            ' All migrated scripts share this single fixed item name, so one call
                            ' adds at most one such item.
                            lScriptItemElement.SetAttribute("name", "MIGRATED_JAVASCRIPT_ITEM")
                            lScriptItemElement.SetAttribute("designheight", "50")
                            lScriptItemElement.SetAttribute("designwidth", "100")

                            Dim lNewPEl As XmlElement = iRootElement.OwnerDocument.CreateElement("bi:param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                            lNewPEl.SetAttribute("name", "SCRIPT_CONTENT_TYPE_LIST")
                            lNewPEl.SetAttribute("value", "JAVASCRIPT")
                            lScriptItemElement.AppendChild(lNewPEl)

                            ' create new X009 parameter element
                            lParameterElement = iRootElement.OwnerDocument.CreateElement("bi:param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                            lParameterElement.SetAttribute("name", "SCRIPT")
                            ' The SCRIPT value starts with an explanatory HTML comment. Each
                            ' script block is then appended after a CRLF.
                            Dim lAttValue As String = "<!-- The following code has been copied from various places inside the Web Template and commented out. If you want to reuse it, please remove the comment and adjust the code if necessary. -->"
                            lParameterElement.SetAttribute("value", lAttValue)
                            lScriptItemElement.AppendChild(lParameterElement)

                            'add unique script item to body tag
                            Dim lNode2 As XmlNode = iRootElement.SelectSingleNode("//h:body", WADConst.BINamespaceManager.xmlnsmgr)
                            ' The item is attached only when a body element exists. Otherwise it
                            ' is built but never inserted into the document.
                            If TypeOf (lNode2) Is XmlElement Then
                                lBodyElement = DirectCast(lNode2, XmlElement)
                                lBodyElement.AppendChild(lScriptItemElement)
                            End If

                        End If
                    End If
                    Dim lCommentString As String
                    ' For a javascriptvariable the whole element, tags included, is kept. For a
                    ' script element only its content is kept, without the surrounding tag.
                    If lScriptNODE.Name.ToUpper.Equals("BI:JAVASCRIPTVARIABLE") Then
                        lCommentString = lScriptNODE.OuterXml
                        lCommentString = Me.AdaptCommentsIfNecessary(lCommentString)
                        Dim lNewComment As XmlComment = iRootElement.OwnerDocument.CreateComment(lCommentString)
                        ' OuterXml of the comment node gives "<!--" + text + "-->".
                        lCommentString = lNewComment.OuterXml
                    Else
                        lCommentString = lScriptNODE.InnerXml
                        lCommentString = Me.AdaptCommentsIfNecessary(lCommentString)
                        Dim lNewComment As XmlComment = iRootElement.OwnerDocument.CreateComment(lCommentString)
                        ' Builds the same "<!--" + text + "-->" form by hand from the comment's
                        ' Value.
                        lCommentString = "<!--" & lNewComment.Value & "-->"
                    End If


                    'add comment to X-009 String item
                    lOldAttr = lParameterElement.GetAttribute("value")
                    lNewAttr = lOldAttr & vbCrLf & lCommentString
                    lParameterElement.SetAttribute("value", lNewAttr)
                    ' The node is only queued here. Removing it now would change the document
                    ' while lList is still being used.
                    lDeleteNodeList.Add(lScriptNODE)
                Next

                'add end comment to X-009 String item
                Dim lCommentStringEnd As String = "<!-- End of section from Migration copy and comment. -->"
                lOldAttr = lParameterElement.GetAttribute("value")
                ' Closes the section with a marker line and a trailing CRLF after the last block.
                lNewAttr = lOldAttr & vbCrLf & lCommentStringEnd & vbCrLf
                lParameterElement.SetAttribute("value", lNewAttr)

                ' delete old script elements from template so that they are not executed at run time
                For Each lScriptElement As XmlElement In lDeleteNodeList
                    'Delete node for script
                    lScriptElement.ParentNode.RemoveChild(lScriptElement)
                Next

                Dim lTempDocument As BExXMLDoc = New BExXMLDoc()

                ' Builds a separate document from the current root's XML text and passes it to
                ' WADsLargeData.extractLargeData.
                lTempDocument.LoadXml(iRootElement.OuterXml)

                WADsLargeData.extractLargeData(lTempDocument)
            End If
        End Sub

        Private Function AdaptCommentsIfNecessary(ByRef iContent As String) As String
            ' cut off space characters at beginning (bug in font)
            Dim lRetString As String = iContent
            ' Only space characters are trimmed; tabs and line breaks stay, so "\n&lt;!-- x
            ' --&gt;" is not converted below.
            While lRetString.StartsWith(" ")
                ' Removes one leading space per pass until the first character is not a space.
                lRetString = lRetString.Substring(1)
            End While
            ' cut off space characters at end (bug in font)
            While lRetString.EndsWith(" ")
                lRetString = lRetString.Substring(0, lRetString.Length - 1)
            End While

            If lRetString.StartsWith("&lt;!--") Then
                ' Seven characters is the length of "&lt;!--", so only the marker is replaced and
                ' the rest of the text is kept.
                lRetString = "/*" & lRetString.Substring(7)
            End If
            If lRetString.EndsWith("--&gt;") Then
                Dim lIndexOf As Integer = lRetString.LastIndexOf("--&gt;")
                lRetString = lRetString.Substring(0, lIndexOf) & "*/"
            End If
            Return lRetString
        End Function

        ''' <summary>
        ''' Shows an information box listing the given library item names, unless the WAD registry
        ''' setting WarnOfRwiDuringMigration reads "false" in any letter case. A missing setting
        ''' defaults to "True".
        ''' </summary>
        Private Sub WarnOfRwisIfNecessary(ByRef iItemidList As ArrayList)
            Dim lStore As String
            lStore = BExRegistryServices.RegistryGet("WAD", "WarnOfRwiDuringMigration", "True")
            If lStore.ToUpper.Equals("FALSE") Then
                Exit Sub
            End If
            ' Nothing is shown for a Nothing or empty list.
            If Not (iItemidList Is Nothing) AndAlso iItemidList.Count > 0 Then
                Dim lMessage As String = ""
                lMessage = lMessage & WADR3Text.WADText("XXX", "This template contains the following 3.x Library Items:") & vbCrLf

                Dim lCounter3 As Integer = 0
                Dim lCounter As Integer = 0
                ' lCounter3 counts positions on the current line and wraps from 3 back to 0, so
                ' the loop runs through the whole list four names per line. For example, with A to
                ' E it produces "A, B, C, D", a line break, then "E".
                While lCounter3 < 4 AndAlso lCounter < iItemidList.Count
                    lMessage = lMessage & CType(iItemidList.Item(lCounter), String)
                    If lCounter3 = 3 Then
                        lMessage = lMessage & vbCrLf
                        lCounter3 = -1
                    ElseIf lCounter + 1 <> iItemidList.Count Then
                        lMessage = lMessage & ", "
                    End If
                    lCounter3 = lCounter3 + 1
                    lCounter = lCounter + 1
                End While
                lMessage = lMessage & vbCrLf
                lMessage = lMessage & WADR3Text.WADText("621", "Before the template is executed, please make sure that these items have been migrated.")
                lMessage = lMessage & WADR3Text.WADText("622", "Migration of Library Items to Netweaver 2004s Reusable Web Items can be achieved via report RSZW_ITEM_MIGRATION_3X_TO_70.")
                lMessage = lMessage & WADR3Text.WADText("620", "For details please refer to note &1.", "832712")
                ' Assembled from translatable texts looked up by id, each with a default text, and
                ' shown as a single information box.
                Message.MsgBox(lMessage, MsgBoxStyle.Information, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Copies each library item name from Converter.GetLibraryItems into the webitem attribute
        ''' of the bi:item whose name equals the table key. Every library item name is then passed
        ''' to the warning, whether or not a matching item was found.
        ''' </summary>
        Private Sub AddRWIsAfterMigration(ByRef iXmlElement As XmlElement)
            'Add Reusable Web Item to each web item initialized before

            Dim HSList As System.Collections.Hashtable
            ' The table maps item names (keys) to library item names (values). A Nothing or empty
            ' table skips the whole pass, including the warning.
            HSList = Converter.GetLibraryItems

            If Not (HSList Is Nothing) AndAlso HSList.Count > 0 Then
                Dim lIt As System.Collections.IEnumerator
                Dim lTempName As String
                Dim lTempItemid As ArrayList = New ArrayList()
                Dim strSearchString As String
                lIt = HSList.Keys.GetEnumerator
                While lIt.MoveNext
                    Dim lKey As Object
                    lKey = lIt.Current
                    strSearchString = CType(lKey, String)

                    lTempName = CType(HSList.Item(strSearchString), String)
                    lTempItemid.Add(lTempName)
                    ' The key is placed inside a double-quoted XPath literal and matched by exact
                    ' case. That is why this runs before UppercaseRefs.
                    Dim lItemNode As XmlNode = iXmlElement.SelectSingleNode("//bi:item[@name=""" & strSearchString & """]", WADConst.BINamespaceManager.xmlnsmgr)
                    If Not lItemNode Is Nothing AndAlso TypeOf (lItemNode) Is XmlElement Then
                        Dim lItemElement As XmlElement = CType(lItemNode, XmlElement)
                        Dim lTmp As String = lItemElement.GetAttribute("webitem")
                        ' An existing non-empty webitem is kept. Only items without one, or with
                        ' an empty one, receive the library item name.
                        If String.IsNullOrEmpty(lTmp) Then
                            lItemElement.SetAttribute("webitem", lTempName)
                        End If
                    End If
                End While
                Me.WarnOfRwisIfNecessary(lTempItemid)
            End If

        End Sub

        ''' <summary>
        ''' Adds parameters under a command tag if they are anchored to a certain item as "params" under the item's parameter with name INIT_PARAMETERS
        ''' </summary>
        ''' <param name="iXmlElement">The element of the XmlNode which will br searched for commands and params</param>
        Private Sub UnmaskSetItemParameters(ByRef iXmlElement As XmlElement)

            ' Pass one collects SET_ITEM_PARAMETERS commands that carry a non-empty ANCHORID param
            ' and keys them by that anchor value. The anchor param itself is removed from the
            ' command.
            Dim lList As XmlNodeList = iXmlElement.SelectNodes("//bi:command[@type=""SET_ITEM_PARAMETERS""]", WADConst.BINamespaceManager.xmlnsmgr)
            Dim lHsAnchors As New Hashtable

            For Each lNode As XmlNode In lList
                If TypeOf (lNode) Is XmlElement Then
                    Dim lElement As XmlElement = DirectCast(lNode, XmlElement)
                    Dim lAnchorIdNode As XmlNode = lElement.SelectSingleNode("./bi:param[@name=""ANCHORID""]", WADConst.BINamespaceManager.xmlnsmgr)
                    If Not lAnchorIdNode Is Nothing Then
                        Dim lParamElement As XmlElement = DirectCast(lAnchorIdNode, XmlElement)
                        Dim lAnchor As String = lParamElement.GetAttribute("value")
                        If Not (lAnchor Is Nothing) AndAlso Not lAnchor.Equals(String.Empty) Then
                            ' Hashtable.Add throws when the key already exists, so two commands
                            ' with the same anchor value stop the whole step with an exception.
                            lHsAnchors.Add(lAnchor, lElement)
                            lParamElement.ParentNode.RemoveChild(lParamElement)
                        End If
                    End If

                End If
            Next

            'check all params with "ANCHORID" at the end of a command with method SET_ITEM_PARAMETERS
            'for whom an item exists
            Dim HsItems As New Hashtable
            ' Pass two groups all items named "__ANCHORID__" + suffix by their suffix. These items
            ' carry the parameters meant for the command with the matching anchor.
            lList = iXmlElement.SelectNodes("//bi:item", WADConst.BINamespaceManager.xmlnsmgr)
            For Each lNode As XmlNode In lList
                If TypeOf (lNode) Is XmlElement Then
                    Dim lElement As XmlElement = DirectCast(lNode, XmlElement)
                    Dim lItemName As String = lElement.GetAttribute("name")
                    ' Only the prefix test ignores case. The suffix keeps its original case and
                    ' must equal the command's anchor value exactly.
                    If lItemName.ToUpper.StartsWith("__ANCHORID__") Then
                        'anchor IDs                    ARRAY to anchorid -----------------
                        Dim lCurrentName As String = lItemName.Substring("__ANCHORID__".Length)
                        'collect array of prevoius commands or create new one and store it
                        'array of previously identified commands with correct anchor
                        Dim lObtainedArray As Object
                        lObtainedArray = HsItems.Item(lCurrentName)
                        Dim lAlCommandArray As ArrayList
                        If lObtainedArray Is Nothing Then
                            'This anchor's found the first time: Create array and store it in the hashtable
                            lAlCommandArray = New ArrayList
                            HsItems.Add(lCurrentName, lAlCommandArray)
                        Else
                            lAlCommandArray = CType(lObtainedArray, ArrayList)
                        End If
                        'add current node
                        lAlCommandArray.Add(lElement)
                    End If
                End If
            Next

            'now analyze the lookup tables and anchor commands with the item
            'attributes, create new parameter nodes and append them to the 
            Dim lItKeyCmd As System.Collections.IEnumerator = lHsAnchors.Keys.GetEnumerator()
            ' Pass three moves each child element of every matching anchor item under the
            ' command's INIT_PARAMETERS param, unless addMetadataParametersStatic reports the name
            ' as a stored parameter.
            While lItKeyCmd.MoveNext()
                Dim lAnchorId As String = CStr(lItKeyCmd.Current)
                Dim lCmdElemXml As XmlElement = CType(lHsAnchors.Item(lAnchorId), XmlElement)
                ' An anchor whose command has no matching item is skipped. That command keeps its
                ' other params but no longer has its ANCHORID param.
                Dim lAlCommandArray As ArrayList = CType(HsItems.Item(lAnchorId), ArrayList)
                If Not (lAlCommandArray Is Nothing) Then

                    'check if commands have a param
                    For Each lCommandElemXml As XmlElement In lAlCommandArray
                        Dim lCmdChildList As XmlNodeList = lCommandElemXml.ChildNodes
                        ' The children are copied into a list first, because appending a child
                        ' elsewhere moves it and would change the live ChildNodes list during the
                        ' loop.
                        Dim lAlClonedCommandChilds As New ArrayList
                        Dim lCmdChildInner As XmlNode
                        For Each lCmdChildInner In lCmdChildList
                            lAlClonedCommandChilds.Add(lCmdChildInner)
                        Next
                        For Each lChildNode As XmlNode In lAlClonedCommandChilds
                            If TypeOf (lChildNode) Is XmlElement Then
                                Dim lAnchoredParam As XmlElement = CType(lChildNode, XmlElement)
                                ' For parameter names other than ITEM_TYPE, TARGET_ITEM_REF and
                                ' WEB_ITEM, this call also makes sure the command has an
                                ' INIT_PARAMETERS param. The lookup below relies on that.
                                Dim lResult As Boolean = addMetadataParametersStatic(lCmdElemXml, lAnchoredParam)
                                'if the state (of the new parameters) was saved in a store parameter 
                                'or parameters have not yet been added: Add this parameter to the new 
                                'parameter element if it does not exist yet
                                If Not lResult Then
                                    Dim lInitParamNode As XmlNode = lCmdElemXml.SelectSingleNode("bi:param[@name=""INIT_PARAMETERS""]", WADConst.BINamespaceManager.xmlnsmgr)
                                    If Not (lInitParamNode Is Nothing) AndAlso TypeOf (lInitParamNode) Is XmlElement Then
                                        Dim lInitParam As XmlElement = CType(lInitParamNode, XmlElement)
                                        ' copy all parameters from old param element to new param element
                                        Me.addParameterTreeIfNotYetContainedAsChild(lInitParam, lAnchoredParam)
                                    Else
                                        Log.Debug.Fail("INIT_PARAMETERS must be there at this point in time!", "")
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End While

            'remove all Execute commands used for unmasking
            lItKeyCmd = HsItems.Keys.GetEnumerator()
            ' Pass four removes every anchor item from the document, including items whose anchor
            ' matched no command.
            lItKeyCmd.Reset()
            While lItKeyCmd.MoveNext()
                If lItKeyCmd.Current Is Nothing Then
                    Exit While
                End If
                Dim lAnchorId As String = CStr(lItKeyCmd.Current)
                Dim lAlCommandArray As ArrayList = CType(HsItems.Item(lAnchorId), ArrayList)

                For lLCV As Integer = 0 To lAlCommandArray.Count - 1 Step 1
                    Dim lCmd As XmlElement = CType(lAlCommandArray.Item(lLCV), XmlElement)
                    If Not lCmd Is Nothing Then
                        ' The parent check skips items that have already been detached.
                        If Not lCmd.ParentNode Is Nothing Then
                            lCmd.ParentNode.RemoveChild(lCmd)
                        End If
                    End If
                Next
            End While


            ' clear unmasking comments inside template source
            lList = iXmlElement.SelectNodes("//h:body", WADConst.BINamespaceManager.xmlnsmgr)
            If Not (lList Is Nothing) AndAlso lList.Count > 0 Then
                Dim lAlChildNodes As New ArrayList
                'avoid that loop changes the loop condition
                For Each lBodyNode As XmlNode In lList
                    lAlChildNodes.Add(lBodyNode)
                Next
                For Each lBodyNode As XmlNode In lAlChildNodes
                    Dim lNoteItemChildNodes As XmlNodeList = lBodyNode.ChildNodes
                    For Each lNoteItemChildNode As XmlNode In lNoteItemChildNodes
                        'cycle through all comments in the body
                        If TypeOf (lNoteItemChildNode) Is XmlComment Then
                            Dim lComment As XmlComment = CType(lNoteItemChildNode, XmlComment)
                            Dim lCommentVal As String = lComment.Value
                            If lCommentVal.IndexOf("__ANCHORID__") <> -1 Then
                                ' Marked rather than removed, because removing it would change
                                ' lNoteItemChildNodes while it is being iterated.
                                Me.markCommentForDeletion(lComment)
                            End If
                        End If
                    Next
                Next
                'delete comments
                deleteMarkedComments()
            End If
        End Sub


        ''' <summary>
        ''' The assertions only report to the debug log. The comment is added to the shared list
        ''' either way.
        ''' </summary>
        Private Sub markCommentForDeletion(ByRef iComment As XmlComment)
            Log.Debug.Assert(Not (iComment Is Nothing), "No information provided", "")
            Log.Debug.Assert(TypeOf (iComment) Is XmlComment, "No information provided", "")
            Me.lAlMarkedCommentsForDelete.Add(iComment)
        End Sub


        ''' <summary>
        ''' Deleted all comments which have been anchored to certain commands and were unmasked as under a SET_ITEM_PARAMETERS command
        ''' </summary>
        Private Sub deleteMarkedComments()
            ' Removes each marked comment from its current parent and then empties the list, so a
            ' second call does nothing.
            If Me.lAlMarkedCommentsForDelete.Count > 0 Then
                'loop through all comments, get the parent node from the comment and delete the comment inside the parent's elements
                For lLCV As Integer = 0 To Me.lAlMarkedCommentsForDelete.Count - 1 Step 1
                    Dim iComment As XmlComment = DirectCast(Me.lAlMarkedCommentsForDelete(lLCV), XmlComment)
                    iComment.ParentNode.RemoveChild(iComment)
                Next
                Me.lAlMarkedCommentsForDelete.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Returns True for ITEM_TYPE, TARGET_ITEM_REF and WEB_ITEM, which the caller then leaves
        ''' where they are. For any other name it makes sure the command has an INIT_PARAMETERS
        ''' param and returns False, telling the caller to move the parameter there.
        ''' </summary>
        Private Function addMetadataParametersStatic(ByRef iParentXmlElement As XmlElement, ByRef iParameterParentXmlElement As XmlElement) As Boolean
            Log.Debug.Assert(Not (iParentXmlElement Is Nothing), "No information provided", "")
            Log.Debug.Assert(Not (iParameterParentXmlElement Is Nothing), "No information provided", "")
            'whether the migration state has been stored in a store parameter
            Dim lStoreParam As Boolean = False
            ' The anchored parameter's name attribute selects the case. A missing name reads as an
            ' empty string and falls into Case Else.
            Dim lOldName As String = iParameterParentXmlElement.GetAttribute("name")
            Dim lRefParamNode As XmlNode
            Dim lRefParamElement As XmlElement
            Select Case lOldName
                Case "ITEM_TYPE"
                    'here there exists an index for store & value, so no new param element must be created
                    lRefParamNode = iParentXmlElement.SelectSingleNode("bi:param[@name=""ITEM_TYPE""]", WADConst.BINamespaceManager.xmlnsmgr)
                    ' The looked-up node is used only for this assertion. Returning True is what
                    ' stops the caller from moving the parameter.
                    Log.Debug.Assert(Not (lRefParamNode Is Nothing), "No information provided", "")
                    lStoreParam = True
                Case "TARGET_ITEM_REF"
                    lRefParamNode = iParentXmlElement.SelectSingleNode("bi:param[@name=""TARGET_ITEM_REF""]", WADConst.BINamespaceManager.xmlnsmgr)
                    Log.Debug.Assert(Not (lRefParamNode Is Nothing), "No information provided", "")
                    lStoreParam = True
                Case "WEB_ITEM"
                    lRefParamNode = iParentXmlElement.SelectSingleNode("bi:param[@name=""WEB_ITEM""]", WADConst.BINamespaceManager.xmlnsmgr)
                    Log.Debug.Assert(Not (lRefParamNode Is Nothing), "No information provided", "")
                    lStoreParam = True
                Case Else
                    lRefParamNode = iParentXmlElement.SelectSingleNode("bi:param[@name=""INIT_PARAMETERS""]", WADConst.BINamespaceManager.xmlnsmgr)
                    ' A new INIT_PARAMETERS param is created at most once per command. Later calls
                    ' find it and add nothing.
                    If lRefParamNode Is Nothing OrElse Not TypeOf (lRefParamNode) Is XmlElement Then
                        lRefParamElement = iParentXmlElement.OwnerDocument.CreateElement("bi:param", "http://xml.sap.com/2005/01/bi/wad/bisp")
                        lRefParamElement.SetAttribute("name", "INIT_PARAMETERS")
                        ' Appended as the command's last child, so it follows any params the
                        ' command already had.
                        iParentXmlElement.AppendChild(lRefParamElement)
                    End If
                    lStoreParam = False
            End Select
            Return lStoreParam
        End Function

        ''' <summary>
        ''' Appends an anchored parameter node to the parent unless an equal parameter is already there
        ''' </summary>
        Private Sub addParameterTreeIfNotYetContainedAsChild(ByRef iParentXmlElement As XmlElement, ByRef iParameterParentXmlElement As XmlElement)
            'node children method
            Dim lNodeList As XmlNodeList = iParentXmlElement.ChildNodes
            'Find a parameter with the same properties, name & value combination
            Dim lExistElement As XmlElement = Me.checkParameterExistsAsChild(lNodeList, iParameterParentXmlElement)
            Dim lResultElement As XmlElement

            If lExistElement Is Nothing Then
                'Add the new parameter as child to the parent
                'in a XmlNodeList manner
                iParentXmlElement.AppendChild(iParameterParentXmlElement)
                lResultElement = iParameterParentXmlElement
            Else
                lResultElement = lExistElement
            End If
        End Sub

        ''' <summary>
        ''' Returns the first child element whose name, value, type and index attributes all equal
        ''' those of the given parameter, or Nothing if none does.
        ''' </summary>
        Private Function checkParameterExistsAsChild(ByRef iExistingChildNodesList As XmlNodeList, ByRef iCompareParameter As XmlElement) As XmlElement
            For Each lNode As XmlNode In iExistingChildNodesList
                If TypeOf (lNode) Is XmlElement Then
                    Dim lParamElement As XmlElement = DirectCast(lNode, XmlElement)
                    ' Starts as a match and is cleared by any attribute that differs. All four
                    ' attributes are compared even after a mismatch.
                    Dim lIsParameterAllocated As Boolean = True
                    Dim lAttributeValue As String
                    Dim lAttributeTitle As String
                    lAttributeValue = lParamElement.GetAttribute("name")
                    ' Missing attributes read as empty strings, so an attribute absent on both
                    ' elements counts as equal. For example, two params with name A and value 1
                    ' and no type or index match.
                    lAttributeTitle = iCompareParameter.GetAttribute("name")
                    If Not lAttributeValue.Equals(lAttributeTitle) Then
                        lIsParameterAllocated = False
                    End If
                    lAttributeValue = lParamElement.GetAttribute("value")
                    lAttributeTitle = iCompareParameter.GetAttribute("value")
                    If Not lAttributeValue.Equals(lAttributeTitle) Then
                        lIsParameterAllocated = False
                    End If

                    lAttributeValue = lParamElement.GetAttribute("type")
                    lAttributeTitle = iCompareParameter.GetAttribute("type")
                    If Not lAttributeValue.Equals(lAttributeTitle) Then
                        lIsParameterAllocated = False
                    End If

                    lAttributeValue = lParamElement.GetAttribute("index")
                    lAttributeTitle = iCompareParameter.GetAttribute("index")
                    If Not lAttributeValue.Equals(lAttributeTitle) Then
                        lIsParameterAllocated = False
                    End If

                    If lIsParameterAllocated Then
                        Return lParamElement
                    End If
                End If
            Next

            ' Also returned for an empty child list, which is the case for an INIT_PARAMETERS
            ' param that was just created.
            Return Nothing
        End Function



    End Class

End Namespace
