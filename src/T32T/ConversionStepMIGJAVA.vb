' Passes the whole input text to the server function RSWAD_WEBPUB_CALL_SERVICE with object type
' MIGRATEDOC. The XML returned in the HTTP-result-header output parameter becomes the converted
' document. Server errors and exceptions go to the RFC message display. If the returned text
' cannot be loaded as XML, the original input is reloaded, so the step then passes its input
' through, re-indented.
Imports com.sap.bi.et.common.BExXMLServices
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.Communication.RSWAD
Imports com.sap.bi.et.common.appl

Namespace T32T
Friend Class ConversionStepMIGJAVA
    Inherits ConversionStep


    
    Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
                    ByVal iTraceSW As TraceSwitch)
        Me.Init(iNo, "Migration Transform: Server Conversion", idtaSteplist, iTraceSW)
    End Sub
    Friend Overrides Function Execute() As Boolean
        Me.ResetList()
        Dim iStr As String
        Dim Xdoc As BExXMLDoc
        iStr = Me.oTextIn
        Xdoc = New BExXMLDoc
        Xdoc.LoadXml(iStr)
        Dim iReturnCode As Integer = 0
        Dim iTemplateUniqueID As String


        Dim iObjectLID, iObjectType, iCharset, iAction, iResult, iResultCharset, iMsgList As String
        Dim iDoc As String
        Dim bicsmesg As New BICS_PROV_T_MESSAGE
        Dim iHttpResultHeader As String
        iTemplateUniqueID = " "
        iCharset = ""
        iObjectType = "MIGRATEDOC"
        iDoc = Me.oTextIn
        iObjectLID = ""
        iAction = ""
        iResult = ""
        ' ServerCall and Free bracket the call. The exception is caught inside, so Free also runs
        ' when the call throws.
        com.sap.bi.et.common.appl.State.ServerCall("RSWAD.RSWAD_WEBPUB_CALL_SERVICE")
        Try

            ' The result charset, result, HTTP result header, return code and messages come back
            ' through ByRef output parameters.
            CommunicationFactory.RSWAD.RSWAD_WEBPUB_CALL_SERVICE(iObjectType, iObjectLID, iCharset, iAction, iDoc, iTemplateUniqueID, iResultCharset, iResult, iHttpResultHeader, iReturnCode, bicsmesg)
            WADServices.WADRFCMessageDisplay.processRFCResult(bicsmesg, iReturnCode, iResultCharset, "RSWAD_WEBPUB_CALL_SERVICE")
        Catch ex As Exception
            iReturnCode = WADServices.WADRFCMessageDisplay.ProcessRFCException(ex, iReturnCode, "RSWAD_WEBPUB_CALL_SERVICE")
            Log.Debug.Exception("JSP-Conversion: ", ex)

        End Try
        com.sap.bi.et.common.appl.State.Free()
        If iReturnCode <> 0 Then
        End If
        Try
            ' Any exception while loading the returned text leads to the fallback below, which
            ' keeps the input unchanged.
            Xdoc.LoadXml(iHttpResultHeader)

        Catch ex As Exception
            Log.Debug.Fail("WHYTHIS")
            Log.Debug.Exception("Conversion MIGJAVA " & iResultCharset, ex)
            Xdoc.LoadXml(Me.oTextIn)

        End Try
        Me.oTextOut = Xdoc.ToIndentString
        Me.oState = IWADConversion.EnumState.Executed
        Return True
    End Function
End Class
End Namespace
