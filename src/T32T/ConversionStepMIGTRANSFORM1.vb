' Migrates a template document by running it through a chain of XSLT stylesheets after three
' in-memory preparation passes. Execute loads the input text and inserts a chart-customizing
' namespace declaration. It then adds chart customizing, decoded from the template's stored blobs,
' under each chart item, records library items and fills in their types from the backend template,
' and comments out items and commands that have no type. After that it applies stylesheets 0 to 4
' in turn, each output feeding the next. The stylesheets come from the shared sMIGXSLT cache,
' which is fetched once per process from the backend when connected and otherwise read from local
' files, with each part spliced into an identity transform. The backend template is read through
' loadTemplate at most once per instance, so whichever pass calls it first decides which template
' both passes use.
Imports System.Xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.common.BExXMLServices
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.Communication.RZX2
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.common.BExFileServices

Namespace T32T

	''' <summary>
	''' Conversion step whose Execute turns oTextIn into oTextOut. A failed stylesheet load or
	''' transformation returns False before oTextOut is set or the state is changed.
	''' </summary>
	Friend Class ConversionStepMIGTRANSFORM1
		Inherits ConversionStep


#Region "Members, CTOR, etc"

		''' <summary>
		''' Shared lazy cache of the spliced stylesheets. It is filled once per process and not
		''' re-fetched, unless the backend fetch threw. Ten slots exist, but only 0 to 8 are
		''' filled.
		''' </summary>
		Private Shared sXSLTStore() As String

		''' <summary>
		''' Tables and template text returned by the single template read in loadTemplate; of these,
		''' only ptitem, ptblobinfo and ptblobdata are read elsewhere in this class.
		''' </summary>
		Private pTemplate As String
		Private pitparams As RSZW_IPAR_TMPLGETTable
		Private pttemplate As RSZW_TEMPLATETable
		Private ptblobdata As RSZW_BLOBDATATable
		Private ptblobinfo As RSZW_BLOBINFOTable
		Private ptitem As RSZW_ITEMTable
		Private ptitemattr As RSZW_ITEMATTRTable
		Private ptitemblobdata As RSZW_BLOBDATATable
		Private ptitemblobinfo As RSZW_BLOBINFOTable
		Private petparams As RSZW_EPAR_TMPLGETTable
		''' <summary>
		''' Set by loadTemplate after its first call, even when the backend calls threw, so later
		''' calls reuse whatever was returned and ignore the template name they are given.
		''' </summary>
		Private pLoaded As Boolean = False

		Public Sub New(ByVal iNo As Integer, _
				ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
				ByVal iTraceSW As TraceSwitch)

			Init(iNo, "Migration Transform", idtaSteplist, iTraceSW)

		End Sub
#End Region

		''' <summary>
		''' Returns the shared array of spliced stylesheets, building it on first access. Slot k
		''' holds the identity transform with part k+1 inserted at its bottom marker, and Execute
		''' loads the slots by index.
		''' </summary>
		Public Shared ReadOnly Property sMIGXSLT() As String()
			Get
				Dim sFunc As String
				Dim lno As Integer
				Dim lmsg As BICS_PROV_T_MESSAGE

				If BExTrace.TrcApp.TraceVerbose Then
				End If

				' A Nothing store is the only trigger for building, so a successful fetch or file
				' read is reused for the rest of the process, even if some of its parts were
				' empty.
				If sXSLTStore Is Nothing Then
					sXSLTStore = New String(9) {}

					Dim lxslt1, lxslt2, lxslt3, lxslt4, lxslt5, lxslt6, lxslt7, lxslt8, lxslt9 As String

					'get the migration XSLT from SAP
					lmsg = New BICS_PROV_T_MESSAGE
					' Connected sessions read all nine parts in one backend call; otherwise the
					' parts come from the local files data1.xsl to data9.xsl.
					If CommunicationFactory.Connected Then
						' ServerCall and the State.Free call after the Try block bracket the
						' backend call, so Free runs both after success and after an exception.
						com.sap.bi.et.common.appl.State.ServerCall("RZX2.RZX2_MIG3X70_DATA_GET", Nothing)
						Try
							CommunicationFactory.RZX2.RZX2_MIG3X70_DATA_GET(lxslt1, lxslt2, lxslt3, lxslt4, lxslt5, lxslt6, lxslt7, lxslt8, lxslt9, sFunc, lno, lmsg)
							' Message and return-code handling for a completed call is left to
							' processRFCResult; lno is not checked again below.
							WADRFCMessageDisplay.processRFCResult(lmsg, lno, sFunc, "RZX2_MIG3X70_DATA_GET")
						Catch exRFC As Exception
							lno = WADRFCMessageDisplay.ProcessRFCException(exRFC, lno, "RZX2_MIG3X70_DATA_GET")
							Log.Debug.Exception("XSLT-Conversion: ", exRFC)
							' A failed fetch is not cached: the steps get no stylesheet and fail, and the next
							' call fetches again.
							sXSLTStore = Nothing
						End Try
						com.sap.bi.et.common.appl.State.Free()
						' Returning here skips the splicing below, which would otherwise index
						' into the store that was just set to Nothing.
						If sXSLTStore Is Nothing Then Return New String(9) {}
						If lno <> 0 Then
							'this condition can be ignored, because it is checked in processRFCResult
						End If
					Else
						'get the migration XSLT from BEx file
						If BExFileServices.FileExists("data1.xsl") Then
							lxslt1 = BExFileServices.FileToString("data1.xsl")
						End If
						If BExFileServices.FileExists("data2.xsl") Then
							lxslt2 = BExFileServices.FileToString("data2.xsl")
						End If
						If BExFileServices.FileExists("data3.xsl") Then
							lxslt3 = BExFileServices.FileToString("data3.xsl")
						End If
						If BExFileServices.FileExists("data4.xsl") Then
							lxslt4 = BExFileServices.FileToString("data4.xsl")
						End If
						If BExFileServices.FileExists("data5.xsl") Then
							lxslt5 = BExFileServices.FileToString("data5.xsl")
						End If
						If BExFileServices.FileExists("data6.xsl") Then
							lxslt6 = BExFileServices.FileToString("data6.xsl")
						End If
						If BExFileServices.FileExists("data7.xsl") Then
							lxslt7 = BExFileServices.FileToString("data7.xsl")
						End If
						If BExFileServices.FileExists("data8.xsl") Then
							lxslt8 = BExFileServices.FileToString("data8.xsl")
						End If
						If BExFileServices.FileExists("data9.xsl") Then
							lxslt9 = BExFileServices.FileToString("data9.xsl")
						End If
					End If

					'merge the parts, attach it to the constant identity transform
					Dim lidentity As String = Wadconst.Resources.XSLT_IDENTITY_STRING
					' Each part replaces the bottom marker of the same identity stylesheet text. A
					' part that is Nothing makes Replace delete the marker, so that slot is the
					' bare identity transform. Example: with only data1.xsl and data2.xsl present,
					' slots 0 and 1 carry those rules and slots 2 to 8 copy their input unchanged.
					sXSLTStore(0) = lidentity.Replace("<!--BOTTOM-->", lxslt1)
					sXSLTStore(1) = lidentity.Replace("<!--BOTTOM-->", lxslt2)
					sXSLTStore(2) = lidentity.Replace("<!--BOTTOM-->", lxslt3)
					sXSLTStore(3) = lidentity.Replace("<!--BOTTOM-->", lxslt4)
					sXSLTStore(4) = lidentity.Replace("<!--BOTTOM-->", lxslt5)
					sXSLTStore(5) = lidentity.Replace("<!--BOTTOM-->", lxslt6)
					sXSLTStore(6) = lidentity.Replace("<!--BOTTOM-->", lxslt7)
					sXSLTStore(7) = lidentity.Replace("<!--BOTTOM-->", lxslt8)
					sXSLTStore(8) = lidentity.Replace("<!--BOTTOM-->", lxslt9)

				End If
				Return sXSLTStore
			End Get
		End Property


		''' <summary>
		''' Runs the whole migration on oTextIn. The three preparation passes edit the loaded
		''' document in place before any stylesheet runs, and their order matters: chart enrichment
		''' picks items by their existing type, the library pass may then give items a type from the
		''' backend, and only after that are items still lacking a type commented out.
		''' </summary>
		Friend Overrides Function Execute() As Boolean
			ResetList()

			' Load the source document
			Dim lXmlIn As String
			lXmlIn = oTextIn
			' The input must contain the bi namespace declaration in exactly the spelling
			' AddCCNamespace searches for, because that function builds its result only around
			' that match.
			lXmlIn = AddCCNamespace(lXmlIn)
			Dim lxmlsource As New BExXMLDoc()
			lxmlsource.LoadXml(lXmlIn)

			'outsourced char-customizing-enrichment logic which was appended / prepended to the big xslt before
			EnrichItemsWithChartCustomizingIfNecessary(lxmlsource.DocumentElement)
			'find all references to the 'object libary', so not available items can be found in the migrate step
			FindAndRememberLibraryItems(lxmlsource.DocumentElement)

			RemoveEmptyItemsCommandsDataproviders(lxmlsource.DocumentElement)

			Dim li As Integer
			' Only slots 0 to 4 are applied here, although the cache holds nine spliced
			' stylesheets; each pass replaces lxmlsource with its result, so the next stylesheet
			' sees the previous output.
			For li = 0 To 4
				' Load the XSLT
				Dim lxsltdoc As New BExXMLDoc()
				Try
					' sMIGXSLT is evaluated on every pass but builds the cache only on its first
					' access.
					lxsltdoc.LoadXml(sMIGXSLT(li))
				Catch ex As Exception
					Log.Debug.Exception("Loading Migration Transformation " & li.ToString & " failed ", ex)
					Return False
				End Try

				Dim lSourceFile As String
				Dim lXsltFile As String
				' With verbose tracing, each pass leaves its stylesheet and its input document in
				' the trace directory, numbered by pass; the paths from the first pass are also
				' handed to CtlConversionShort.
				If BExTrace.TrcApp.TraceVerbose Then
					lXsltFile = BExFileServices.GetTraceDirFullRoot & "migration_xslt_" & li.ToString & ".xsl"
					BExFileServices.StringToFileFN(lXsltFile, lxsltdoc.OuterXml)
					lSourceFile = BExFileServices.GetTraceDirFullRoot & "migration_source_" & li.ToString & ".xml"
					BExFileServices.StringToFileFN(lSourceFile, lxmlsource.OuterXml)

					If li = 0 Then
						CtlConversionShort.mInputXML = lSourceFile
						CtlConversionShort.mInputXSLT = lXsltFile
					End If
				End If

				' Do the transformation
				Try
					' A fresh, empty argument list is used for every pass, so the stylesheets
					' receive no external parameters.
					lxmlsource = lxmlsource.Transform(lxsltdoc, New BExXSLTArgumentList(), BExXMLDoc.ENUMXSLTransformationType.Standard)
				Catch ex As Exception
					Log.Debug.Exception("Executing Migration Transformation " & li.ToString & " failed ", ex)
					' A compile error in the stylesheet is shown to the user, with a copy of the
					' stylesheet saved to a temporary file; any other exception is logged together
					' with the full stylesheet text. Both paths end the step with False.
					If Not (ex.InnerException Is Nothing) AndAlso TypeOf ex.InnerException Is Xml.Xsl.XsltCompileException Then
						Log.Debug.Exception("Executing Migration Transformation " & li.ToString & " failed ", ex)
						Dim lSaveErronousXSLT As String
						lSaveErronousXSLT = BExFileServices.GetTempFileNameFN
						BExFileServices.StringToFileFN(lSaveErronousXSLT, lxsltdoc.OuterXml)
						Message.MsgBox("Migration Transformation is flawed, this is very likely an SAP Error, Please check the respective MIG entries in RSZWMDITEMDATA" & vbCrLf & " The erronous XSL transformation is in " & lSaveErronousXSLT & vbCrLf & " The Error is " & ex.Message & "-" & ex.InnerException.Message, MsgBoxStyle.OkOnly, Nothing)
						Log.Trace.Fail("XSLT-Transformation Erronous ", "")
					Else
						Log.Push(Log.Level.Other, "Migration XSLT:" & lxsltdoc.OuterXml, Nothing)
						Log.Trace.Exception(ex, "Migration Transformation failed, please contact SAP supply migration source file")
					End If
					Return False
				End Try
			Next
			' Reached only when all five passes succeed; the result is stored as indented text.
			oTextOut = lxmlsource.ToIndentString
			oState = IWADConversion.EnumState.Executed

			Return True
		End Function

		''' <summary>
		''' Inserts the cc namespace declaration directly after the first bi declaration by cutting
		''' the string around that match and joining the three pieces. Example: text A, then the bi
		''' declaration, then B becomes A, the bi declaration, two spaces, the cc declaration, then
		''' B.
		''' </summary>
		Private Function AddCCNamespace(ByVal iXmlString As String) As String

			Dim lFoundAt As Integer
			lFoundAt = iXmlString.IndexOf("xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp""")

			Dim lreturnstring As String
			If lFoundAt <> -1 Then
				lreturnstring = iXmlString.Substring(0, lFoundAt)
				lreturnstring = lreturnstring & "xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp"" " & " xmlns:cc=""http://xml.sap.com/2005/01/graphics/chartengine/cu"""
				lreturnstring = lreturnstring & iXmlString.Substring(lFoundAt + ("xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp""").Length)
			End If

			Return lreturnstring
		End Function

		' For a 3.5 template (which is the source template) this namespace declaration needs to be added.


		Private Function AddHNamespace(ByVal iXmlString As String) As String

			' Performs the same string splice as AddCCNamespace but adds the h prefix declaration
			' after the first bi declaration; Execute does not call it.
			Dim lFoundAt As Integer
			lFoundAt = iXmlString.IndexOf("xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp""")
			Dim lreturnstring As String
			If lFoundAt <> -1 Then
				lreturnstring = iXmlString.Substring(0, lFoundAt)
				lreturnstring = lreturnstring & "xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp"" " & " xmlns:h=""http://www.w3.org/TR/REC-html40"""
				lreturnstring = lreturnstring & iXmlString.Substring(lFoundAt + ("xmlns:bi=""http://xml.sap.com/2005/01/bi/wad/bisp""").Length)
			End If

			Return lreturnstring
		End Function

		''' <summary>
		''' Comments out every bi:item and bi:command element whose type attribute is empty or
		''' absent. GetAttribute returns an empty string for an absent attribute, so both cases take
		''' the same path. Elements typed by the library pass before this call are kept.
		''' </summary>
		Private Sub RemoveEmptyItemsCommandsDataproviders(ByRef iRootXmlElement As System.Xml.XmlElement)

			Dim loXmlElement As System.Xml.XmlElement
			Dim loXmlNode As XmlNode
			Dim loXmlNodeList As XmlNodeList
			Dim lsType As String

			' The XPath is evaluated against the whole owner document, not only below the element
			' that was passed in.
			loXmlNodeList = iRootXmlElement.OwnerDocument.SelectNodes("//bi:item", WADConst.BINamespaceManager.xmlnsmgr)
			For Each loXmlNode In loXmlNodeList
				If TypeOf loXmlNode Is XmlElement Then
					loXmlElement = CType(loXmlNode, XmlElement)

					lsType = loXmlElement.GetAttribute("type")

					If lsType Is Nothing OrElse lsType.Equals(String.Empty) Then
						CommentXmlElement(loXmlElement)
					End If
				End If
			Next
			loXmlNodeList = iRootXmlElement.OwnerDocument.SelectNodes("//bi:command", WADConst.BINamespaceManager.xmlnsmgr)
			For Each loXmlNode In loXmlNodeList
				If TypeOf loXmlNode Is XmlElement Then
					loXmlElement = CType(loXmlNode, XmlElement)

					lsType = loXmlElement.GetAttribute("type")

					If lsType Is Nothing OrElse lsType.Equals(String.Empty) Then
						CommentXmlElement(loXmlElement)
					End If
				End If
			Next
		End Sub

		''' <summary>
		''' Replaces an element with a comment holding its full markup. The comment is appended as
		''' the parent's last child, so it does not take the element's original position. The
		''' element must have a parent, because ParentNode is used without a check.
		''' </summary>
		Private Sub CommentXmlElement(ByRef iToCommentXmlElement As XmlElement)
			Dim loxmlcomment As XmlComment
			Dim loXmlNode As XmlNode = iToCommentXmlElement.ParentNode
			loxmlcomment = iToCommentXmlElement.OwnerDocument.CreateComment("This object´s type is unspecified and can not be determined, therefor the element was commented for the migration. Please adjust it manually: " & vbCrLf & iToCommentXmlElement.OuterXml)
			loXmlNode.AppendChild(loxmlcomment)
			loXmlNode.RemoveChild(iToCommentXmlElement)
		End Sub

		''' <summary>
		''' Registers each item that has an ITEM_ID parameter as a library item with Converter,
		''' keyed by the item's name and the parameter value, and sets Converter.ContainsRWI when at
		''' least one item is registered. It then gives each such item the type held for its ITEM_ID
		''' in the backend template's item table, overwriting any type attribute the item already
		''' had.
		''' </summary>
		Private Sub FindAndRememberLibraryItems(ByRef iXmlElement As XmlElement)
			Dim loXmlNodeList As System.Xml.XmlNodeList
			Dim loXmlNode As System.Xml.XmlNode
			Dim loparent As XmlElement
			Dim lsitemid As String
			Dim lsitemname As String
			Dim ls_templateid As String
			Dim ls_typeforchartitem As String


			' Reset first, so the flag reflects only this document.
			Converter.ContainsRWI = False
			loXmlNodeList = iXmlElement.SelectNodes("//bi:item/bi:param[@name=""ITEM_ID""]", BINamespaceManager.xmlnsmgr)
			If Not (loXmlNodeList Is Nothing OrElse loXmlNodeList.Count <= 0) Then

				Dim loXmlElement As XmlElement
				For Each loXmlNode In loXmlNodeList
					lsitemname = ""
					lsitemid = ""
					ls_typeforchartitem = ""
					If TypeOf loXmlNode Is XmlElement Then
						loXmlElement = CType(loXmlNode, XmlElement)
						loparent = CType(loXmlElement.ParentNode, XmlElement)
						lsitemname = loparent.GetAttribute("name")
						' Items whose name starts with __ANCHORID, compared in upper case, are
						' neither registered nor typed.
						If Not lsitemname.ToUpper.StartsWith("__ANCHORID") Then
							lsitemid = loXmlElement.GetAttribute("value")

							If Not (lsitemname Is Nothing) AndAlso (lsitemname IsNot String.Empty) AndAlso Not (lsitemid Is Nothing) AndAlso lsitemid IsNot String.Empty Then
								Converter.AddLibraryItem(lsitemname, lsitemid)
								Converter.ContainsRWI = True
							End If

							' Now also look at the __TEMPLATE_ID by looking at the paremeter with the "TEMPLATE_ID" name from type ...TEMPLATE_PROPERTIES.
							Dim loXmlChild, loChild As XmlElement
							Dim loXmlNodeChild As System.Xml.XmlNode
							' The template id is taken from the TEMPLATE_ID parameter of the first
							' template-properties item; this lookup gives the same result for
							' every item in the loop.
							loXmlNodeChild = iXmlElement.SelectSingleNode("//bi:item[@type=""CL_RSR_WWW_TEMPLATE_PROPERTIES""]", BINamespaceManager.xmlnsmgr)
							If Not (loXmlNodeChild Is Nothing) AndAlso TypeOf loXmlNodeChild Is XmlElement Then
								loXmlChild = CType(loXmlNodeChild, XmlElement)
								Dim loXmlNodeChild2 As XmlNode
								loXmlNodeChild2 = loXmlChild.SelectSingleNode("bi:param[@name=""TEMPLATE_ID""]", BINamespaceManager.xmlnsmgr)
								If Not (loXmlNodeChild2 Is Nothing) AndAlso TypeOf loXmlNodeChild2 Is XmlElement Then
									loChild = loXmlNodeChild2
									ls_templateid = loChild.GetAttribute("value")
								End If
							End If

							' Now determine the type
							loadTemplate(ls_templateid)

							' loadTemplate reads the backend only on its first call in this
							' instance, so if the chart pass already loaded a template, that
							' template's items are searched here regardless of ls_templateid.
							Dim itemfound As Boolean = False
							' Matching on ITEMID ignores case. The first matching row with a
							' non-empty REN_NAME wins, and a matching row with an empty REN_NAME
							' is skipped, so a later matching row can still supply the type.
							For Each ltitem As RSZW_ITEM In ptitem
								Dim valitem As String = ltitem.ITEMID
								If valitem.ToUpper.Equals(lsitemid.ToUpper) Then
									ls_typeforchartitem = ltitem.REN_NAME
									If Not (ls_typeforchartitem Is Nothing) AndAlso ls_typeforchartitem IsNot String.Empty Then
										itemfound = True
										Exit For
									Else
										Log.Debug.Fail("no item class provided! corrupt information stored in backend!", "")
									End If
								End If
							Next

							If itemfound Then
								' REN_NAME becomes the item's type, which the removal pass and the
								' stylesheets then see.
								loparent.SetAttribute("type", ls_typeforchartitem)
							Else
								' to be sure no follow on error shell occur:
								Log.Debug.Fail("no matching item type found?!?", "")
							End If
						End If
					End If
				Next
			End If
		End Sub 'FindAndRememberLibraryItems


		''' <summary>
		''' Builds an empty cc:SAPChartCustomizing element owned by the reference element's document
		''' and copies only a non-empty version attribute from the source; the caller copies the
		''' child elements. Creating the element in the target document is what allows it to be
		''' appended under the chart item.
		''' </summary>
		Private Function ApplyPrefixAndNamespaceToSAPChartCustomizing(ByRef iSAPChartCustomizingElement As System.Xml.XmlElement, ByRef iReferenceXmlElement As System.Xml.XmlElement) As System.Xml.XmlElement

			Dim lNewSAPChartCustomizingElement As System.Xml.XmlElement
			lNewSAPChartCustomizingElement = iReferenceXmlElement.OwnerDocument.CreateElement("cc", _
					"SAPChartCustomizing", _
					"http://xml.sap.com/2005/01/graphics/chartengine/cu")
			Dim lsversionattr As String
			lsversionattr = iSAPChartCustomizingElement.GetAttribute("version")

			If Not lsversionattr Is Nothing AndAlso lsversionattr <> String.Empty Then
				lNewSAPChartCustomizingElement.SetAttribute("version", iSAPChartCustomizingElement.GetAttribute("version"))
			End If
			Return lNewSAPChartCustomizingElement
		End Function

		''' <summary>
		''' Reads the named template from the backend into the p-fields, guarded by pLoaded.
		''' CreateTables must run first so that the tables handed to the call are instances, and the
		''' input table gets a single row carrying the template id. Exceptions from either call are
		''' only logged, and the fields are still set from whatever the locals hold.
		''' </summary>
		Private Sub loadTemplate(ByVal iTemplateName As String)
			Dim ltttemplate As RSZW_TEMPLATETable
			Dim ltblobdata As RSZW_BLOBDATATable
			Dim ltblobinfo As RSZW_BLOBINFOTable
			Dim lTemplate As String
			Dim ltitem As RSZW_ITEMTable
			Dim ltitemattr As RSZW_ITEMATTRTable
			Dim ltitemblobdata As RSZW_BLOBDATATable
			Dim ltitemblobinfo As RSZW_BLOBINFOTable
			Dim lteparams As RSZW_EPAR_TMPLGETTable
			Dim ltitparams As RSZW_IPAR_TMPLGETTable
			Dim ltitparams_line As RSZW_IPAR_TMPLGET
			Dim lno As Integer

			If Not pLoaded Then
				com.sap.bi.et.common.appl.State.ServerCall("RZX2.RZX2_TEMPLATE_GET", Nothing)
				Try
					' Basic initialisation of all the Tables, without this I get Null References exception
					CommunicationFactory.RZX2.RZX2_TEMPLATE_GET_CreateTables(ltitparams, ltttemplate, ltblobdata, ltblobinfo, ltitem, ltitemattr, ltitemblobdata, ltitemblobinfo, lteparams)
				Catch ex1 As Exception
					Log.Debug.Exception(ex1, Nothing)
				End Try
				'Input Table for RFC
				ltitparams_line = New RSZW_IPAR_TMPLGET()
				ltitparams_line.TMPLID = iTemplateName
				ltitparams.Add(ltitparams_line)
				Try
					CommunicationFactory.RZX2.RZX2_TEMPLATE_GET(lno, lTemplate, ltitparams, ltttemplate, ltblobdata, ltblobinfo, ltitem, ltitemattr, ltitemblobdata, ltitemblobinfo, lteparams)
				Catch ex2 As Exception
					Log.Debug.Exception(ex2, Nothing)
				End Try

				com.sap.bi.et.common.appl.State.Free()
				pTemplate = lTemplate
				pitparams = ltitparams
				pttemplate = ltttemplate
				ptblobdata = ltblobdata
				ptblobinfo = ltblobinfo
				ptitem = ltitem
				ptitemattr = ltitemattr
				ptitemblobdata = ltitemblobdata
				ptitemblobinfo = ltitemblobinfo
				petparams = lteparams
				pLoaded = True
			End If
		End Sub
		''' <summary>
		''' Gives each non-temporary chart item a CHART_CUSTOMIZING parameter holding the chart
		''' customizing decoded from the template's stored blobs, matched by item name against
		''' BLOBID. It does nothing when there are no chart items, no template-properties
		''' TEMPLATE_ID, an empty id or no blob info rows.
		''' </summary>
		Private Sub EnrichItemsWithChartCustomizingIfNecessary(ByRef iXmlElement As System.Xml.XmlElement)

			Log.Debug.Assert(Not iXmlElement Is Nothing, "No information provided", "")

			' first step consists of enriching all chart items that do have a migrated
			' chart customizing in the blobs with the chart customizing

			' second step simply executes this transformation/enrichment so I can REUSE
			' every other transformation inside the migration and avoid 10 different 
			' processes for mig -> marshal. Instead I avoid using xslts as they 
			' do not understand any types and therefor implement the complete marshaling
			' in VB and still want to understand the single chart item.

			'fetch all items with a class == CL_RSR_WWW_ITEM_CHART
			Dim lXmlNodeList As System.Xml.XmlNodeList
			Dim loXmlNode As System.Xml.XmlNode
			Dim lItemCollection As New ArrayList
			lXmlNodeList = iXmlElement.SelectNodes("//bi:item", BINamespaceManager.xmlnsmgr)
			Dim loXmlElement As System.Xml.XmlElement
			For Each loXmlNode In lXmlNodeList
				If TypeOf loXmlNode Is System.Xml.XmlElement Then
					loXmlElement = loXmlNode
					Dim lstemporary As String = loXmlElement.GetAttribute("__temporary")
					' Items whose __temporary attribute is X, in any case, are left out of the
					' enrichment.
					If lstemporary.ToUpper.Equals("X") Then
						'do not consider the transient, only consider the demontic ()
					Else
						lItemCollection.Add(loXmlElement)
					End If
				End If
			Next

			Dim lChartItemCollection As New ArrayList
			For Each loXmlElement In lItemCollection
				Dim ltype As String = loXmlElement.GetAttribute("type")
				' Chart items are recognised only by an existing type attribute, so items that the
				' library pass types later are not enriched.
				If ltype.ToUpper.Equals("CL_RSR_WWW_ITEM_CHART") Then
					lChartItemCollection.Add(loXmlElement)
				End If
			Next

			If lChartItemCollection.Count > 0 Then

				'fetch the template id
				Dim loXmlNodeT As XmlNode
				loXmlNodeT = iXmlElement.SelectSingleNode("//bi:item[@type=""CL_RSR_WWW_TEMPLATE_PROPERTIES""]/bi:param[@name=""TEMPLATE_ID""]", BINamespaceManager.xmlnsmgr)
				Dim loXmlElementT As XmlElement = loXmlNodeT
				If loXmlElementT Is Nothing Then
					Exit Sub 'no template available?!?
				End If

				Dim ltemplate As String = loXmlElementT.GetAttribute("value")
				If ltemplate Is Nothing Then
				ElseIf ltemplate.Equals(String.Empty) Then
				Else
					loadTemplate(ltemplate)
					If ptblobinfo.Count > 0 Then
						'extract chart customizing
						Dim llen As Integer = 0
						Dim li As Integer
						Dim lipads(ptblobinfo.Count - 1) As Integer
						Dim ltbi As RSZW_BLOBINFO
						For Each ltbi In ptblobinfo
							Dim lipad, lirem, lilen As Integer
							' Each blob occupies its own length plus padding up to the next
							' multiple of 255 bytes in the concatenated data. Example: BLOBLEN 600
							' gives remainder 90 and a pad of 165, a 765-byte slot; BLOBLEN 510
							' gives remainder 0 and a pad of 255, so a full extra 255 bytes are
							' skipped.
							lilen = CType(ltbi.BLOBLEN, Integer)
							lirem = (lilen) Mod 255
							lipad = 255 - lirem
							lipads(ptblobinfo.IndexOf(ltbi)) = lipad
							llen += lilen + lipad
						Next
						Dim lblobtext(llen - 1) As Byte
						li = 0
						Dim tbd As RSZW_BLOBDATA
						' All blob data lines are concatenated in table order and cut off at the
						' total slot length llen; any bytes beyond that are dropped.
						For Each tbd In ptblobdata
							Dim lb As Byte
							Dim b() As Byte = tbd.LINE
							For Each lb In b
								If li >= llen Then
									Exit For
								End If
								lblobtext(li) = lb
								li = li + 1
							Next
						Next

						'split again
						Dim lozw As New ArrayList(CType(ptblobinfo.Count, Integer))
						Dim j As Integer = 0
						Dim i As Integer
						' Splitting walks the buffer in blob info order, copying BLOBLEN bytes
						' into that blob's buffer and then stepping over its pad. This relies on
						' the blob data being laid out in the same order as the blob info rows.
						For i = 0 To ptblobinfo.Count - 1
							Dim j2, len As Integer
							j2 = 0
							len = CType(ptblobinfo.Item(i).BLOBLEN, Integer)
							Dim buf(len - 1) As Byte
							lozw.Add(buf)
							While j2 < len
								buf(j2) = lblobtext(j)
								j2 = j2 + 1
								j = j + 1
							End While
							'also skip pad
							j2 = 0
							len = lipads(i)
							While j2 < len
								j2 += 1
								j = j + 1
							End While
						Next

						'extract the resulting strings of the zw
						Dim lxml_blobinfos As New ArrayList(ptblobinfo.Count)
						Dim lblob As Byte()
						For Each lblob In lozw
							Dim lb As Byte
							Dim llsb0 As Integer = 0
							' Leading zero bytes are stripped before decoding. Example: the bytes
							' 0, 0, 60, 63 keep 60, 63. A blob made only of zeros yields an empty
							' array and therefore an empty string.
							For Each lb In lblob
								If lb.Equals(CType(0, Byte)) Then
									llsb0 += 1
								Else
									Exit For
								End If
							Next
							If Not llsb0 = 0 Then
								Dim a1(lblob.Length - llsb0 - 1) As Byte
								Dim i5 As Integer = 0
								While llsb0 < lblob.Length
									a1(i5) = lblob(llsb0)
									llsb0 += 1
									i5 += 1
								End While
								lblob = a1
							End If

							Dim bistring As String
							' Each stripped blob is decoded as UTF-8, and its position in
							' lxml_blobinfos matches its blob info row index, which the matching
							' step below relies on.
							bistring = EscapingServices.DecUTF8ByteArrayToString(lblob)

							lxml_blobinfos.Add(bistring)
						Next

						'actually do the match between blob and item
						Dim lxml_blobinfos2 As New Hashtable

						Dim lChartItem As XmlElement
						For Each lChartItem In lChartItemCollection

							Dim lsblobid As String = lChartItem.GetAttribute("name")

							Dim li2 As Integer = -1
							Dim ltbi2 As RSZW_BLOBINFO

							'find blobinfo
							For Each ltbi2 In ptblobinfo
								' The item name must equal BLOBID exactly, including case.
								If lsblobid.Equals(ltbi2.BLOBID) Then
									li2 = ptblobinfo.IndexOf(ltbi2)
									Exit For
								End If
							Next
							' A chart item without a blob info entry of its own gets no customizing.
							If li2 = -1 Then Continue For

							Dim ldocument As New XmlDocument
							Dim bValid As Boolean = True
							' If the text does not parse and does not end with a closing angle
							' bracket, it is cut after the first closing SAPChartCustomizing tag
							' and parsed again, which drops trailing bytes after the root element.
							' Text that ends with the bracket, or that lacks the closing tag, is
							' reported as invalid at once.
							Try
								ldocument.LoadXml(CType(lxml_blobinfos(li2), String))
							Catch ex As Exception
								Dim lscustomizing As String = lxml_blobinfos(li2)
								If lscustomizing.EndsWith(">") Then
									Dim lsError As String = WADR3Text.WADText("580", "The Chart Customizing for Chart Item '&1' is invalid.", lChartItem.GetAttribute("name")) _
									 & " " & WADR3Text.WADText("581", "It will not be part of the migrated Template. ") _
									& " " & WADR3Text.WADText("582", "Please adjust, then try to migrate the Template again.")
									Message.MsgBox(lsError, MsgBoxStyle.Critical, Nothing)
									bValid = False
								Else
									Dim lendIndex As Int32 = lscustomizing.IndexOf("</SAPChartCustomizing>")
									If lendIndex = -1 Then
										Dim lsError As String = WADR3Text.WADText("580", "The Chart Customizing for Chart Item '&1' is invalid.", lChartItem.GetAttribute("name")) _
										 & " " & WADR3Text.WADText("581", "It will not be part of the migrated Template. ") _
										& " " & WADR3Text.WADText("582", "Please adjust, then try to migrate the Template again.")
										Message.MsgBox(lsError, MsgBoxStyle.Critical, Nothing)
										bValid = False
									Else

										Dim lsSubstr As String = lscustomizing.Substring(0, lendIndex + "</SAPChartCustomizing>".Length)
										Try
											ldocument.LoadXml(lsSubstr)
										Catch ex4 As Exception
											Dim lsError As String = WADR3Text.WADText("580", "The Chart Customizing for Chart Item '&1' is invalid.", lChartItem.GetAttribute("name")) _
											 & " " & WADR3Text.WADText("581", "It will not be part of the migrated Template. ") _
											& " " & WADR3Text.WADText("582", "Please adjust, then try to migrate the Template again.")
											Message.MsgBox(lsError, MsgBoxStyle.Critical, Nothing)
											bValid = False
										End Try
									End If
								End If
							End Try

							If (bValid) Then
								' Hashtable.Add throws on a duplicate key, so two chart items with
								' the same name that both have blobs raise an exception here.
								lxml_blobinfos2.Add(lsblobid, ldocument.DocumentElement)
							Else
								' One invalid customizing ends the whole pass before the append
								' loop, so no chart item in the document gets a CHART_CUSTOMIZING
								' parameter, including items whose customizing parsed.
								Exit Sub
							End If
						Next

						' append a subnode consisting of the transformed old view below the chart element
						For Each lChartItem In lChartItemCollection

							Dim ls_item_name As String
							Dim x_chartcustomizing As XmlElement
							Dim x_chartcustomizing_e As XmlElement

							'The ITEM_NAME determined before gets searched with the hash function to obtain the combination of ITEM_NAME and its corresponding x_chartcustomizing
							ls_item_name = lChartItem.GetAttribute("name")
							' The Hashtable indexer returns Nothing for an absent key, which
							' covers the items skipped above for lack of a blob.
							x_chartcustomizing = lxml_blobinfos2.Item(ls_item_name)
							If x_chartcustomizing Is Nothing Then Continue For

							' use the found XML chart customizing and add it to the item itself
							' (which is the desired result of the enhancement process and fulfills
							' the tasks indicated in the top documentation.

							Dim xml_chartcustomizing_cl As XmlNode
							xml_chartcustomizing_cl = lChartItem.SelectSingleNode("./bi:param[@name=""CHART_CUSTOMIZING""]", BINamespaceManager.xmlnsmgr)
							' An item that already has a CHART_CUSTOMIZING parameter keeps it
							' unchanged.
							If xml_chartcustomizing_cl Is Nothing Then

								Dim xml_param_chartcustomizing As XmlElement
								xml_param_chartcustomizing = lChartItem.OwnerDocument.CreateElement("bi", "param", "http://xml.sap.com/2005/01/bi/wad/bisp")
								xml_param_chartcustomizing.SetAttribute("name", "CHART_CUSTOMIZING")
								lChartItem.AppendChild(xml_param_chartcustomizing)

								'add a sibling with the correct namespace to be taken in for the
								'rest within the subsequents steps on processing the xslts
								x_chartcustomizing_e = ApplyPrefixAndNamespaceToSAPChartCustomizing(x_chartcustomizing, lChartItem)
								xml_param_chartcustomizing.AppendChild(x_chartcustomizing_e)

								'transfer all parameters (in the memory structure directly)
								Dim xml_childnode As XmlNode
								' Only element children are copied; other node kinds under the
								' customizing root are dropped.
								For Each xml_childnode In x_chartcustomizing.ChildNodes
									If TypeOf xml_childnode Is XmlElement Then
										Dim x_childelement As XmlElement = xml_childnode
										CloneNodesAndAddThemBelowXmlElement(x_chartcustomizing_e, x_childelement)
									Else
										Log.Debug.Fail("chart customizing node should only have xml.xmlelement type children but has not?!?", "")
									End If
								Next
							Else
								Log.Debug.Fail("there was a chart customizing node in the 3.x format????", "")
							End If
						Next
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' Copies an element from the customizing document into the template document below the
		''' given parent, using the shared copy helper with all three options off; the node cannot
		''' be appended directly because it belongs to another XmlDocument.
		''' </summary>
		Private Sub CloneNodesAndAddThemBelowXmlElement(ByRef iParentXmlElement As XmlElement, ByRef iToCloneXmlElement As XmlElement)

			BExXMLShared.CopyExternalNodeAndAddBelow(iParentXmlElement, iToCloneXmlElement, False, False, False)

		End Sub


	End Class

End Namespace
