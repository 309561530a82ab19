' Parses the step's input text into an XML document through JSPDocToTemplate2. The resulting tree
' is exposed through XDocOut, and its indented form becomes the text output.
Imports com.sap.bi.et.common

Namespace T32T
	Friend Class ConversionStepREADXML
		Inherits ConversionStep
		
		Friend ocxConversionPane As frmConversionParse
		
		'--- if set this is the tree of the conversiontarget!!!
		Protected oXDocOut As BExXMLServices.BExXMLDoc
		
		Friend Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)
			
			MyBase.New()
			
			Init(iNo, "XMLRECTJSPDOC", idtaSteplist, iTraceSW)
			
		End Sub
		
		Friend Overrides Function Execute() As Boolean
			
			If oTraceSW.TraceInfo Then
			End If
			
			Dim lImportJSPDoc As BExXMLServices.BExXMLDoc
			
			Me.ResetList()
			lImportJSPDoc = New BExXMLServices.BExXMLDoc
			' If the parse fails, the text output and the tree are both cleared and the step is
			' marked Aborted. Later readers of XDocOut then get Nothing.
			If WADctlConversionEditViewRTF.JSPDocToTemplate2(oTextIn, lImportJSPDoc, Nothing) = False Then
				oTextOut = ""
				oXDocOut = Nothing
				Me.oState = IWADConversion.EnumState.Aborted
				Return False
			Else
				oTextOut = lImportJSPDoc.ToIndentString
				oXDocOut = lImportJSPDoc
			End If
			
			Me.oState = IWADConversion.EnumState.Executed
			Return True
			
		End Function
		
		Public ReadOnly Property XDocOut() As BExXMLServices.BExXMLDoc
			Get
				Return oXDocOut
			End Get
		End Property
	End Class
End Namespace
