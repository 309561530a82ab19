Imports com.sap.bi.et.common.BExXMLServices

Namespace J2T
    Partial Friend Class ConversionStepPARSEJSPDOC

        ''' <summary>
        ''' The interactive parse: a person fixes the text in frmConversionParse. Continue makes the
        ''' template the output and XDocOut; Abort aborts the step.
        ''' </summary>
        Friend Function ExecuteVisual() As Boolean
            ResetList()
            oXDocOut = frmConversionParse.ManualAssistance(oTextIn, ocxConversionPane)
            If oXDocOut Is Nothing Then
                oTextOut = ""
                oState = IWADConversion.EnumState.Aborted
                Return False
            End If
            oTextOut = oXDocOut.ToIndentString
            oState = IWADConversion.EnumState.Executed
            Return True
        End Function

    End Class
End Namespace
