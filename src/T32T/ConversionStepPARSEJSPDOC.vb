Imports com.sap.bi.et.common

Namespace T32T
	
	Friend Class ConversionStepPARSEJSPDOC
		Inherits ConversionStep
		
		Private fXMLErr As BExXMLServices.BExXMLDoc
		
		Friend ocxConversionPane As frmConversionParse
		
		'--- if set this is the tree of the conversiontarget!!!
		Protected oXDocOut As BExXMLServices.BExXMLDoc
		
		Friend Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)
			
			MyBase.New()
			
			Init(iNo, "PARSEJSPDOC", idtaSteplist, iTraceSW)
			
		End Sub
		
		Friend Overrides Function Execute() As Boolean
			
			' With info tracing on, the step runs through ExecuteVisual instead and returns its
			' result unchanged.
			If oTraceSW.TraceInfo Then
				Return Me.ExecuteVisual
			End If
			
			Dim lImportJSPDoc As BExXMLServices.BExXMLDoc
			Dim lTextOut As String
			
			Me.ResetList()
			lImportJSPDoc = New BExXMLServices.BExXMLDoc
			' Failure clears the text and the tree so later steps never see a partial result, and
			' marks the step Aborted.
			If WADctlConversionEditViewRTF.JSPDocToTemplate1(oTextIn, lTextOut, fXMLErr, Nothing) = False Then
				oTextOut = ""
				Me.oXDocOut = Nothing
				Me.oState = IWADConversion.EnumState.Aborted
				Return False
			End If
			
			oTextOut = lTextOut
			' This path never builds a tree, so XDocOut stays Nothing even on success.
			Me.oXDocOut = Nothing
			Me.oState = IWADConversion.EnumState.Executed
			Return True
			
		End Function
		
		''' <summary>
		''' The interactive parse: a person fixes the text in frmConversionParse. Continue makes
		''' the template the output; Abort aborts the step.
		''' </summary>
		Friend Function ExecuteVisual() As Boolean
			Me.oXDocOut = Nothing
			Return Me.ExecuteManualAssistance(ocxConversionPane) IsNot Nothing
		End Function
		
		Public ReadOnly Property XDocOut() As BExXMLServices.BExXMLDoc
			Get
				Return oXDocOut
			End Get
		End Property
	End Class
End Namespace
