Namespace J2T
    Partial Friend Class ConversionStepPARSEJSPDOC

        ''' <summary>
        ''' The interactive parse: a person fixes the text in frmConversionParse. Continue makes the
        ''' template the output and XDocOut; Abort aborts the step.
        ''' </summary>
        Friend Function ExecuteVisual() As Boolean
            oXDocOut = ExecuteManualAssistance(ocxConversionPane)
            Return oXDocOut IsNot Nothing
        End Function

    End Class
End Namespace
