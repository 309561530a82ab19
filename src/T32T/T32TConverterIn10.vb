Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.conv.T32T

Imports com.sap.bi.et.common.BExXMLServices
Imports com.sap.bi.et.common.BExTrace
Imports System.Diagnostics

Namespace T32T
    ''' <summary>
    ''' Step XMLBIIT (8). It loads the current text as XML and rewrites it in place with the rule
    ''' T35Template2BISP. It keeps the result both as text and as a document.
    ''' </summary>
    Friend Class ConversionStepXMLBIIt : Inherits ConversionStep
        Friend ocxConversionPane As frmConversionParse
        Protected oXDocOut As BExXMLDoc
        ''' <summary>
        ''' Init registers the step under number iNo and step id "XMLBIIt". It also ties the step to
        ''' the converter's shared step table and trace switch.
        ''' </summary>
        Friend Sub New(ByVal iNo As Int32, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)
            MyBase.Init(iNo, "XMLBIIt", idtaSteplist, iTraceSW)
        End Sub

        ''' <summary>
        ''' Returns True only after the whole sequence has run. If LoadXml or the transformation
        ''' throws, the exception propagates: the state is not set to Executed, and neither TextOut
        ''' nor XDocOut is updated.
        ''' </summary>
        Friend Overrides Function Execute() As Boolean
            Dim myXD As New BExXMLDoc()
            ResetList()
            'Add Namespace into HTML tag ( mask from processing )
            Dim sTmp As String
            sTmp = Me.oTextIn
            ' Only the exact tag "<html>" gets the default namespace. A tag with attributes or in
            ' other letter case is left as it is.
            sTmp = sTmp.Replace("<html>", "<html xmlns=" & Chr(34) & "http://www.w3.org/TR/REC-html40" & Chr(34) & ">")
            myXD.LoadXml(sTmp)

            myXD.TransformInplaceByRule(rules.T35Template2BISP, Nothing) ' Do the Transformation 
            'Remove Namespace from HTML Tags
            Dim sOut As String
            sOut = myXD.ToIndentString
            ' After serializing, any declaration of prefix h bound to that same namespace is cut
            ' from the text. The exact substring is matched, including the leading space and the
            ' double quotes.
            sOut = sOut.Replace(" xmlns:h=" & Chr(34) & "http://www.w3.org/TR/REC-html40" & Chr(34), "")
            ' Reloading makes the stored document match the text with the declaration removed, so
            ' TextOut and XDocOut describe the same content.
            myXD.LoadXml(sOut)

            Me.oTextOut = myXD.ToIndentString
            Me.oXDocOut = myXD
            Me.oState = IWADConversion.EnumState.Executed
            Return True
        End Function

        Public ReadOnly Property XDocOut() As BExXMLDoc
            Get
                Return oXDocOut
            End Get
        End Property
    End Class

    '**
    '** The Converter
    '** 

    Public Class T32TConverterIn10 : Inherits Converter
        ''' <summary>
        ''' The document of READXML (7). ExecuteStep sets it after that step runs and clears it
        ''' after any other step.
        ''' </summary>
        Protected oXDocOut As BExXMLDoc
        ' (1) MASKURLTEXT -----------------------------------------------------------------------------
        '/**
        '* Used to find and parse url in TEXT href...
        '*/
        Friend mSteMASKURLTEXT As ConversionStep
        ' (2) JSPPREFIXMIMES  ------------------------------------------------------------------------
        '* Replaces "mime" prefixed by jsp tags string with "MIME"...
        '* 
        '* so all tags should be uppercase...
        '*/
        Friend mStePREFIXMIMES As ConversionStep
        ' (3) JSPATTRIBSWRAP --------------------------------------------------------------------------
        '* JSP custom Tags can have attributes, 
        '*
        '* which are not quoted like the ones in the <style>tag
        '*/
        Friend mSteJSPATTRIBSWRAP As ConversionStep
        Private mfrmJSPATTRIBSWRAP As FrmConversionStepDetail
        ''' <summary>
        ''' Like the other step fields, this stays Nothing until GetConvStep first asks for its step
        ''' number; the same object is then reused for every later run.
        ''' </summary>
        Friend mSteT3NAMESPACEBW As ConversionStep
        Private mfrmT3NAMESPACEBW As FrmConversionStepDetail
        Friend mSteINSERTROOT As ConversionStep
        Private mfrmINSERTROOT As FrmConversionStepDetail
        ' (6) PARSEJSPDOC -----------------------------------------------------------------------------
        '/**
        '* convert to document 
        '*/
        Friend mStePARSEJSPDOC As ConversionStep
        ''' <summary>
        ''' Step READXML (7). Its XDocOut becomes the converter's XDocOut when it ends in state
        ''' Executed.
        ''' </summary>
        Friend mSteREADXML As ConversionStep
        '(10) T32TConversionFoldParameters -----------------------------------------------------------------
        Friend mSteT32TConversionFOLDPARAMETERS As ConversionStep
        ' (8) T32TConversionXMLBIIT -----------------------------------------------------------------
        Friend mSteT32TConversionXMLBIIT As ConversionStep
        ' (9) T32TConversionDetermineBasetype ---------------------------------------------------------
        Friend mSteT32TConversionDETERMINEBASETYPE As ConversionStep

        Friend mSteT32TConversionHANDMADECOMMANDs As ConversionStep
        Friend mSteT32TConversionUnfoldTEXTBWURL As ConversionStep
        Friend mSteT32TConversionMIGTRANSFORM1 As ConversionStep
        Friend mSteT32TConversionMIGTRANSFORM2 As ConversionStep

        ' Eigenschaften jsp prefix
        Public mHashJSPPREFIXES As Hashtable
        ''' <summary>
        ''' The base class gets the display label, which the example host shows as the form title,
        ''' and an id. The order lists 13 of the 14 step numbers: UNFOLDTEXTBWURL (12) is not in it,
        ''' and FOLDPARAMETERS (10) comes after DETERMINEBASETYPE (9).
        ''' </summary>
        Public Sub New()
            MyBase.New("Template 3.x Conversion  1.0", "CONVERT3X70")
            Me.oOrderSteps = New Int32() {EnumSteps.MASKURLTEXT, EnumSteps.PREFIXMIMES, EnumSteps.ATTRIBSWRAP, EnumSteps.NAMESPACEBW, EnumSteps.INSERTROOT, _
                EnumSteps.PARSEJSPDOC, EnumSteps.READXML, EnumSteps.XMLBIIT, EnumSteps.DETERMINEBASETYPE, EnumSteps.FOLDPARAMETERS, _
                EnumSteps.HANDMADECOMMANDS, EnumSteps.MIGTRANSFORM1, EnumSteps.MIGTRANSFORM2}
            ' TraceSwitch takes its level from the application configuration entry for the name
            ' WADT32TCONVERTER10IN. Without that entry, the level is Off.
            Me.oTraceSW = New TraceSwitch("WADT32TCONVERTER10IN", "Wad T3ConverterIn10 ( 3.x Template) ")
        End Sub
        ''' <summary>
        ''' After READXML has just executed, the result is that document serialized with indents;
        ''' otherwise it is the base class's running text. Example: run steps 1 to 7, and TextOut is
        ''' the indented READXML document; run step 8 next, and XDocOut is cleared, so TextOut is
        ''' the text that step 8 produced.
        ''' </summary>
        Public ReadOnly Property TextOut() As String
            Get
                If Me.XDocOut Is Nothing Then
                    Return Me.oCurrText
                Else
                    Return Me.XDocOut.ToIndentString
                End If
            End Get
        End Property
        Public ReadOnly Property XDocOut() As BExXMLDoc
            Get
                Return Me.oXDocOut
            End Get
        End Property

        ''' <summary>
        ''' Each value is the step number that GetConvStep maps to a step class and that the step's
        ''' constructor receives as iNo.
        ''' </summary>
        Enum EnumSteps As Integer
            MASKURLTEXT = 1
            PREFIXMIMES = 2
            ATTRIBSWRAP = 3
            NAMESPACEBW = 4
            INSERTROOT = 5
            PARSEJSPDOC = 6
            READXML = 7
            XMLBIIT = 8
            DETERMINEBASETYPE = 9
            FOLDPARAMETERS = 10
            HANDMADECOMMANDS = 11
            UNFOLDTEXTBWURL = 12
            MIGTRANSFORM1 = 13
            MIGTRANSFORM2 = 14
        End Enum

        ''' <summary>
        ''' Gets or creates the step, runs it through the base class's DoExec, then updates XDocOut.
        ''' An unknown number yields no step, and the method returns True. Otherwise it returns
        ''' whether the step reached state Executed.
        ''' </summary>
        Friend Overrides Function ExecuteStep(ByVal iNo As Integer) As Boolean
            Dim mySte As IWADConversionStep
            mySte = GetConvStep(iNo)
            DoExec(mySte)

            Select Case iNo
                Case EnumSteps.READXML
                    ' Cleared first, so a READXML run that does not reach Executed leaves no stale
                    ' document from an earlier run.
                    Me.oXDocOut = Nothing
                    If mySte.State = IWADConversion.EnumState.Executed Then
                        ' The cast holds because GetConvStep always returns a
                        ' ConversionStepREADXML for READXML.
                        Me.oXDocOut = CType(mySte, ConversionStepREADXML).XDocOut
                    End If
                Case Else
                    ' A later step's text replaces the read document as the result.
                    Me.oXDocOut = Nothing
            End Select

            If mySte Is Nothing Then
                Return True
            End If
            Return (mySte.State = IWADConversion.EnumState.Executed)
        End Function
        ''' <summary>
        ''' Each step is created on first request and kept in its field, so repeated runs reuse the
        ''' same object. All steps share the converter's step table and trace switch, so every one
        ''' of them logs into the same CONVERSIONSTEP table. A number outside EnumSteps returns
        ''' Nothing.
        ''' </summary>
        Protected Overrides Function GetConvStep(ByVal iNo As Integer) As IWADConversionStep
            Dim ReturnStep As ConversionStep = Nothing
            Select Case iNo
                Case EnumSteps.MASKURLTEXT
                    If mSteMASKURLTEXT Is Nothing Then
                        mSteMASKURLTEXT = New ConversionStep1MaskURLText(EnumSteps.MASKURLTEXT, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteMASKURLTEXT
                Case EnumSteps.PREFIXMIMES
                    If mStePREFIXMIMES Is Nothing Then
                        mStePREFIXMIMES = New ConversionStepPrefixMimes(EnumSteps.PREFIXMIMES, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mStePREFIXMIMES
                Case EnumSteps.ATTRIBSWRAP
                    If mSteJSPATTRIBSWRAP Is Nothing Then
                        mSteJSPATTRIBSWRAP = New ConversionStep1AttribsWrap(EnumSteps.ATTRIBSWRAP, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteJSPATTRIBSWRAP
                Case EnumSteps.NAMESPACEBW
                    If mSteT3NAMESPACEBW Is Nothing Then
                        mSteT3NAMESPACEBW = New ConversionStep2NamespaceBW(EnumSteps.NAMESPACEBW, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteT3NAMESPACEBW
                Case EnumSteps.INSERTROOT
                    If mSteINSERTROOT Is Nothing Then
                        mSteINSERTROOT = New ConversionStepInsertRoot(EnumSteps.INSERTROOT, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteINSERTROOT
                Case EnumSteps.PARSEJSPDOC
                    If mStePARSEJSPDOC Is Nothing Then
                        mStePARSEJSPDOC = New ConversionStepPARSEJSPDOC(EnumSteps.PARSEJSPDOC, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mStePARSEJSPDOC
                Case EnumSteps.READXML
                    If mSteREADXML Is Nothing Then
                        mSteREADXML = New ConversionStepREADXML(EnumSteps.READXML, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteREADXML
                Case EnumSteps.XMLBIIT
                    If mSteT32TConversionXMLBIIT Is Nothing Then
                        mSteT32TConversionXMLBIIT = New ConversionStepXMLBIIt(EnumSteps.XMLBIIT, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteT32TConversionXMLBIIT
                Case EnumSteps.DETERMINEBASETYPE
                    If mSteT32TConversionDETERMINEBASETYPE Is Nothing Then
                        mSteT32TConversionDETERMINEBASETYPE = New ConversionStepDetermineBasetype(EnumSteps.DETERMINEBASETYPE, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteT32TConversionDETERMINEBASETYPE
                Case EnumSteps.FOLDPARAMETERS
                    If mSteT32TConversionFOLDPARAMETERS Is Nothing Then
                        mSteT32TConversionFOLDPARAMETERS = New ConversionStepFoldParameters(EnumSteps.FOLDPARAMETERS, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteT32TConversionFOLDPARAMETERS
                Case EnumSteps.HANDMADECOMMANDS
                    If mSteT32TConversionHANDMADECOMMANDs Is Nothing Then
                        mSteT32TConversionHANDMADECOMMANDs = New ConversionStepHandmadeCommands(EnumSteps.HANDMADECOMMANDS, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteT32TConversionHANDMADECOMMANDs
                Case EnumSteps.UNFOLDTEXTBWURL
                    If mSteT32TConversionUnfoldTEXTBWURL Is Nothing Then
                        mSteT32TConversionUnfoldTEXTBWURL = New ConversionStepUnfoldTEXTBWURL(EnumSteps.UNFOLDTEXTBWURL, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteT32TConversionUnfoldTEXTBWURL
                Case EnumSteps.MIGTRANSFORM1
                    If mSteT32TConversionMIGTRANSFORM1 Is Nothing Then
                        mSteT32TConversionMIGTRANSFORM1 = New ConversionStepMIGTRANSFORM1(EnumSteps.MIGTRANSFORM1, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteT32TConversionMIGTRANSFORM1
                Case EnumSteps.MIGTRANSFORM2
                    If mSteT32TConversionMIGTRANSFORM2 Is Nothing Then
                        mSteT32TConversionMIGTRANSFORM2 = New ConversionStepMIGTRANSFORM2(EnumSteps.MIGTRANSFORM2, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW)
                    End If
                    ReturnStep = mSteT32TConversionMIGTRANSFORM2
            End Select
            Return ReturnStep
        End Function

        Private Sub DoExecxx(ByVal u As IWADConversionStep)
            If u Is Nothing Then
                Exit Sub
            End If
            If Me.oLastNo = -1 Then
                Me.Reset()
            End If
            If Me.oLastNo >= 0 AndAlso _
                    (Me.oLastNo + 1) <> u.StepNO Then
                If TrcBatch.TraceError = False Then
                    Dim myAnswer As MsgBoxResult
                    myAnswer = Message.MsgBox(" Last Step <> Previous Step, Continue anyway? ", MsgBoxStyle.YesNoCancel, Nothing)
                    If myAnswer <> MsgBoxResult.Yes Then
                        Exit Sub
                    End If
                End If
            End If
            u.TextIN = Me.oCurrText
            u.Execute()
            Me.oLastState = u.State
            Me.RaiseStatusBar("Stepid " & u.StepID & " = " & u.State.ToString)
            Me.odtvCONVERSIONSTEPS.RowFilter = "STEPID='" & u.StepID & "'"
            Me.odtvCONVERSIONSTEPS.Sort = "NO"
            Me.oLastNo = u.StepNO
            Me.oCurrText = u.TextOut
        End Sub
    End Class
End Namespace
