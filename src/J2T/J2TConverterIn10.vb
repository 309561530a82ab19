' Drives the JSP import conversion as numbered steps that share one running text. oOrderSteps
' lists steps 1 to 6; step 7, the parse, is not in that list and is run on its own through
' ExecuteStep. ExecuteStep and GetConvStep create each step object on first use and keep it in a
' field, so later calls reuse the same instance and whatever it holds, such as the scripting
' step's stored user answer. The root-insertion step requires the tag-prefix step to exist and
' takes its prefix table. The parse step's document becomes XDocOut, which TextOut prefers over
' the running text.
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTrace
Imports com.sap.bi.et.common.BExXMLServices
Imports com.sap.bi.et.wad.conv.T32T
Imports System
Imports System.Collections.Specialized

Namespace J2T
    Public Class J2TConverterIn10
        Inherits Converter
        ''' <summary>
        ''' Values are the step numbers passed to ExecuteStep and GetConvStep. 1 to 6 are
        ''' consecutive, so the sequence check in DoExec accepts the normal order. 60 to 90 have
        ''' no case in either method.
        ''' </summary>
        Enum EnumSteps
            JSPTAGLIB = 1
            ATTRIBSWRAP = 2
            JSPCOMMENTS = 3
            JSPDIRECTIVES = 4
            JSPSCRIPTINGELEMENTS = 5
            INSERTROOT = 6
            PARSEJSPDOC = 7
            JAVAMASK = 60
            SCRIPTMASK = 70
            SCRIPTCLEANSE = 80
            JAVACLEANSE = 90
        End Enum
        Protected oXDocOut As BExXMLDoc
        Friend mSteJSPTagLib As ConversionStep
        Private mfrmJSPTaglib As FrmConversionStepDetail
        Friend mSteJSPATTRIBSWRAP As ConversionStep
        Private mfrmJSPATTRIBSWRAP As FrmConversionStepDetail
        Friend mSteJSPDIRECTIVES As ConversionStep
        Private mfrmJSPDIRECTIVES As FrmConversionStepDetail
        Friend mSteJSPCOMMENTS As ConversionStep
        Private mfrmJSPCOMMENTS As FrmConversionStepDetail
        Friend mSteJSPSCRIPTINGELEMENTS As ConversionStep
        Private mfrmJSPSCRIPTINGELEMENTS As FrmConversionStepDetail
        Friend mSteINSERTROOT As ConversionStep
        Friend mStePARSEJSPDOC As ConversionStep
        Private mfrmINSERTROOT As FrmConversionStepDetail

        ''' <summary>
        ''' Refreshed from the tag-prefix step each time step 1 runs through ExecuteStep.
        ''' </summary>
        Public mHashJSPPREFIXES As StringDictionary

        Public Sub New()
            MyBase.NEW("J2T Conversion 1.0", "CONVERTERIN10")
            oOrderSteps = New Integer() {EnumSteps.JSPTAGLIB, _
                                         EnumSteps.ATTRIBSWRAP, _
                                         EnumSteps.JSPCOMMENTS, _
                                         EnumSteps.JSPDIRECTIVES, _
                                         EnumSteps.JSPSCRIPTINGELEMENTS, _
                                         EnumSteps.INSERTROOT}

            oTraceSW = New TraceSwitch("WADJ2TCONVERTERIN10", "Wad Converter 10 In ( JSP1.1) ")

        End Sub

        ''' <summary>
        ''' Returns the indented XML text once a parse has succeeded. Before that, or after a failed
        ''' parse, it returns the running text oCurrText, because XDocOut is cleared before each
        ''' parse run.
        ''' </summary>
        Public ReadOnly Property TextOut() As String
            Get
                If XDocOut Is Nothing Then
                    Return oCurrText
                Else
                    Return XDocOut.ToIndentString
                End If
            End Get
        End Property
        ''' <summary>
        ''' The text that the parse step takes in: its input once it has run, else the running text.
        ''' </summary>
        Public ReadOnly Property TextPriorParser() As String
            Get
                If mStePARSEJSPDOC Is Nothing OrElse mStePARSEJSPDOC.State = IWADConversion.EnumState.Initial Then Return oCurrText
                Return CType(mStePARSEJSPDOC, IWADConversionStep).TextIN
            End Get
        End Property
        Public ReadOnly Property XDocOut() As BExXMLDoc
            Get
                Return oXDocOut
            End Get
        End Property
        ''' <summary>
        ''' Picks or creates the step for iNo, runs it through DoExec, then copies results out: the
        ''' prefix table after step 1 and the document after step 7. For a number with no case it
        ''' returns True without creating a step. Otherwise it returns whether the step ended as
        ''' Executed.
        ''' </summary>
        Friend Overrides Function ExecuteStep(ByVal iNo As Integer) As Boolean

            Dim cstep As ConversionStep = Nothing
            Select Case iNo
                Case EnumSteps.JSPTAGLIB
                    If mSteJSPTagLib Is Nothing Then mSteJSPTagLib = New ConversionStep1TagPrefixes(EnumSteps.JSPTAGLIB, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPTagLib
                Case EnumSteps.ATTRIBSWRAP
                    If mSteJSPATTRIBSWRAP Is Nothing Then mSteJSPATTRIBSWRAP = New ConversionStep1AttribsWrap(EnumSteps.ATTRIBSWRAP, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPATTRIBSWRAP
                Case EnumSteps.JSPDIRECTIVES
                    If mSteJSPDIRECTIVES Is Nothing Then mSteJSPDIRECTIVES = New ConversionStepJSPDirectives(EnumSteps.JSPDIRECTIVES, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPDIRECTIVES
                Case EnumSteps.JSPCOMMENTS
                    If mSteJSPCOMMENTS Is Nothing Then mSteJSPCOMMENTS = New ConversionStepJSPCommentsMask(EnumSteps.JSPCOMMENTS, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPCOMMENTS
                Case EnumSteps.JSPSCRIPTINGELEMENTS
                    If mSteJSPSCRIPTINGELEMENTS Is Nothing Then mSteJSPSCRIPTINGELEMENTS = New ConversionStepJSPScriptingElements(EnumSteps.JSPSCRIPTINGELEMENTS, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPSCRIPTINGELEMENTS
                Case EnumSteps.INSERTROOT
                    ' Root insertion depends on the tag-prefix step. If step 1 has never been
                    ' created, this returns False without running anything and shows a message
                    ' only outside batch mode.
                    If mSteJSPTagLib Is Nothing Then
                        If TrcBatch.TraceError Then Return False
                        MsgBox("execute taglibscan first!")
                        Return False
                    End If
                    If mSteINSERTROOT Is Nothing Then
                        mSteINSERTROOT = New ConversionStepInsertRoot(EnumSteps.INSERTROOT, oDtaCONVERSIONSTEPS, oTraceSW)
                        ' The prefix table is handed over only when the root step is first
                        ' created, not on later calls.
                        CType(mSteINSERTROOT, ConversionStepInsertRoot).PrefixesHash = CType(mSteJSPTagLib, ConversionStep1TagPrefixes).JSPPrefixes
                    End If
                    cstep = mSteINSERTROOT
                Case EnumSteps.PARSEJSPDOC
                    ' At Verbose trace level the user must confirm that the earlier steps were
                    ' run; any answer but OK returns False. Batch mode skips the question.
                    If oTraceSW.TraceVerbose Then
                        If Not TrcBatch.TraceError AndAlso MsgBox("Have you executed all steps above ? ", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Return False
                    End If

                    If mStePARSEJSPDOC Is Nothing Then
                        mStePARSEJSPDOC = New ConversionStepPARSEJSPDOC(EnumSteps.PARSEJSPDOC, oDtaCONVERSIONSTEPS, oTraceSW)

                    End If
                    cstep = mStePARSEJSPDOC
            End Select

            DoExec(cstep)

            Select Case iNo
                Case J2TConverterIn10.EnumSteps.JSPTAGLIB
                    mHashJSPPREFIXES = CType(mSteJSPTagLib, ConversionStep1TagPrefixes).JSPPrefixes
                Case J2TConverterIn10.EnumSteps.PARSEJSPDOC
                    ' The document is cleared before each parse run, so a failed parse never
                    ' leaves an earlier document in XDocOut.
                    oXDocOut = Nothing
                    If cstep.State = IWADConversion.EnumState.Executed Then oXDocOut = CType(cstep, ConversionStepPARSEJSPDOC).XDocOut()
            End Select

            If cstep Is Nothing Then Return True
            Return cstep.State = IWADConversion.EnumState.Executed

        End Function
        ''' <summary>
        ''' Uses the same lazy creation as ExecuteStep but does not run the step, so a step fetched
        ''' here is the same instance that ExecuteStep runs later. Returns Nothing for an unknown
        ''' number, for root insertion before step 1 exists, and when the user cancels the verbose
        ''' prompt for the parse step.
        ''' </summary>
        Protected Overrides Function GetConvStep(ByVal iNo As Integer) As IWADConversionStep
            Dim cstep As ConversionStep = Nothing
            Select Case iNo
                Case J2TConverterIn10.EnumSteps.JSPTAGLIB
                    If mSteJSPTagLib Is Nothing Then mSteJSPTagLib = New ConversionStep1TagPrefixes(EnumSteps.JSPTAGLIB, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPTagLib
                Case J2TConverterIn10.EnumSteps.ATTRIBSWRAP
                    If mSteJSPATTRIBSWRAP Is Nothing Then mSteJSPATTRIBSWRAP = New ConversionStep1AttribsWrap(EnumSteps.ATTRIBSWRAP, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPATTRIBSWRAP
                Case J2TConverterIn10.EnumSteps.JSPDIRECTIVES

                    If mSteJSPDIRECTIVES Is Nothing Then mSteJSPDIRECTIVES = New ConversionStepJSPDirectives(EnumSteps.JSPDIRECTIVES, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPDIRECTIVES
                Case J2TConverterIn10.EnumSteps.JSPCOMMENTS
                    If mSteJSPCOMMENTS Is Nothing Then mSteJSPCOMMENTS = New ConversionStepJSPCommentsMask(EnumSteps.JSPCOMMENTS, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPCOMMENTS
                Case J2TConverterIn10.EnumSteps.JSPSCRIPTINGELEMENTS
                    If mSteJSPSCRIPTINGELEMENTS Is Nothing Then mSteJSPSCRIPTINGELEMENTS = New ConversionStepJSPScriptingElements(EnumSteps.JSPSCRIPTINGELEMENTS, oDtaCONVERSIONSTEPS, oTraceSW)
                    cstep = mSteJSPSCRIPTINGELEMENTS

                Case J2TConverterIn10.EnumSteps.INSERTROOT
                    If mSteJSPTagLib Is Nothing Then
                        If TrcBatch.TraceError Then Return Nothing
                        MsgBox("execute taglibscan first!")

                        Return Nothing
                    End If
                    If mSteINSERTROOT Is Nothing Then
                        mSteINSERTROOT = New ConversionStepInsertRoot(EnumSteps.INSERTROOT, oDtaCONVERSIONSTEPS, oTraceSW)
                        CType(mSteINSERTROOT, ConversionStepInsertRoot).PrefixesHash = CType(mSteJSPTagLib, ConversionStep1TagPrefixes).JSPPrefixes
                    End If
                    cstep = mSteINSERTROOT
                Case J2TConverterIn10.EnumSteps.PARSEJSPDOC
                    If oTraceSW.TraceVerbose Then
                        If Not TrcBatch.TraceError AndAlso MsgBox("Have you executed all steps above ? ", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Return Nothing
                    End If

                    If mStePARSEJSPDOC Is Nothing Then
                        mStePARSEJSPDOC = New ConversionStepPARSEJSPDOC(EnumSteps.PARSEJSPDOC, oDtaCONVERSIONSTEPS, oTraceSW)

                    End If
                    cstep = mStePARSEJSPDOC
            End Select
            Return cstep

        End Function
        ''' <summary>
        ''' Runs one step on the running text. A fresh run (oLastNo = -1) calls Reset first. A step
        ''' that is not the direct successor of the last one asks for confirmation unless in batch
        ''' mode, and any answer other than Yes stops before executing. Example: with oLastNo = 2,
        ''' step 4 prompts because 2 + 1 &lt;&gt; 4, while step 3 runs straight away.
        ''' </summary>
        Private Sub DoExecxx(ByVal u As IWADConversionStep)
            If u Is Nothing Then Return
            If oLastNo = -1 Then Reset()
            If oLastNo >= 0 AndAlso oLastNo + 1 <> u.StepNO Then
                If Not TrcBatch.TraceError AndAlso MsgBox(" Last Step <> Previous Step, Continue anyway? ", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                    Return
                End If
            End If

            ' The step reads oCurrText, and afterwards its TextOut becomes the new oCurrText
            ' whatever state it ended in, which chains each step's output into the next.
            u.TextIN = oCurrText
            u.Execute()

            oLastState = u.State
            RaiseStatusBar("Stepid " & u.StepID & " = " & u.State.ToString)
            ' Filters the step log view to this step's rows, sorted by NO, so it shows only what
            ' this step recorded.
            odtvCONVERSIONSTEPS.RowFilter = "STEPID='" & u.StepID & "'"
            odtvCONVERSIONSTEPS.Sort = "NO"
            oLastNo = u.StepNO
            oCurrText = u.TextOut

        End Sub

    End Class

End Namespace
