' Hosts a text editor in which template markup is corrected until it converts to XML and loads
' into a BExXMLDoc. Edited text goes through ParseItRTF, which sets up a BISPParseMain parser for
' XHTML output with prefixed custom tags and cleans the input before parsing and the output after
' it. ParseAndAnalyse and ParseAndAnalyseXX wrap that pass with tracing and hand the parser's
' error document to a WADctlConversionParseErrors control. LoadTemplateFromParsedString test-loads
' the result and throws MyXMLParseExeception with the line and position of an XML failure, which
' DoLoadText and btnExec_Click turn into a highlighted message and a caret jump. Two timers delay
' work: mTimer re-checks the editor text as XML after edits and raises IsOK, and mTimerRC updates
' the line/column display after selection changes.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExSB
Imports com.sap.bi.et.common.BExXMLServices
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.wad.wadrtfservices.WADTagLocator
Imports com.sap.bi.et.wad.pageobjects.WebTemplate
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.wadconst.WADR3Text
Imports com.sap.bi.et.wad.bispparse


Public Class WADctlConversionEditViewRTF

    ''' <summary>
    ''' Text that the Revert button restores through SetRTF; no code in this class assigns it, so
    ''' the host sets it.
    ''' </summary>
    Public TextIn As String

#Region "EP-Items"

    ''' <summary>
    ''' Template that DoLoadText loads into and that RTFParseToUpdatedTemplate passes by reference
    ''' to JSPDocToTemplate; RTFToXMLDocTemplate sets it to Nothing when loading fails, and
    ''' ParseAndAnalyseXX replaces it with its template argument.
    ''' </summary>
    Friend WithEvents oMyTemplate As BExXMLDoc
    ''' <summary>
    ''' Baseline text for the diff dialog; RTFEditVerify falls back to the current editor text when
    ''' it is Nothing, while JSPDocToTemplate passes it on as it is.
    ''' </summary>
    Protected oStringOrig As String
    Private mRaisedByMe As Boolean

#End Region


    Private mInitialized As Boolean

    ''' <summary>
    ''' InitializeComponent has to run before Init and before any handler, since the editor, labels
    ''' and both timers exist only after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Initialisierungen nach dem Aufruf InitializeComponent() hinzufügen
        Init()

    End Sub

#Region "Framework/EP Glue"

    Public Sub Init()
    End Sub

#End Region


#Region " goto positions (Row, Column) in the editor box (Later maybe EP) "



    ''' =============================================================================************************** 
    ''' <summary>
    '''  Calculate editor box-position for indicated Row and Col
    ''' </summary>
    ''' <function kind='f_function' name='CalcPositionFromHTML' scope='private'>
    ''' <param name='str' type='string'>string to calc position</param>
    ''' <param name='row' type='integer'>Row number</param>
    ''' <param name='col' type='integer'>Col Number</param>
    ''' </function>
    ''' <returns>
    ''' Position in input-string.
    ''' If row not existent: Return end of String
    ''' If Col greater than row-length, same position (Maybe add some spaces later)   
    ''' </returns>
    ''' <remarks> 
    ''' </remarks>
    ''' =============================================================================************************** 
    Private Function CalcPositionFromHTML(ByVal str As String, ByVal row As Integer, ByVal col As Integer) As Integer

        Dim posCR As Integer = 0
        Dim count As Integer = 0
        Dim pos As Integer = 0
        ' Rows and columns arrive 1-based, and the loop counts the line breaks before the target
        ' row. For "ab" & vbLf & "cd" with row 2 and col 1: one vbLf at index 2, so the row starts
        ' at 3 and the result is 3. Row 1 returns col - 1; row 0 or less returns the text length.
        row -= 1
        ' The loop also ends when IndexOf returns -1, so text with too few breaks leaves count
        ' short and takes the end-of-text branch; for "ab" & vbLf & "cd" with row 3, one break is
        ' found, count stays 1 against 2, and the result is 5.
        While ((count < row) And (pos <> -1))
            pos = str.IndexOf(vbLf, posCR)
            If pos <> -1 Then
                count += 1
                posCR = pos + 1
            End If
        End While
        If count = row Then
            ' The column is added without being checked against the line length, so a column past
            ' the line end gives an index in a following line.
            Return posCR + col - 1
        Else
            Return str.Length 'row not exist. return end
        End If
    End Function

    ''' =============================================================================************************** 
    ''' <summary>
    '''  Goto RowColumn in editor box
    ''' </summary>
    ''' <method name='MoveToLinePos' access='private'>
    ''' <param name='irow' type='integer'>row in editor box</param>
    ''' <param name='ipos' type='integer'>col in editor box</param>
    ''' </method>
    ''' <remarks> 
    ''' </remarks>
    ''' =============================================================================************************** 
    Private Sub MoveToLinePos(ByVal irow As Integer, ByVal ipos As Integer)

        ' Row and column usually come from MyXMLParseExeception, which leaves both at -1 when the
        ' XML message gave no match; row -1 becomes -2 inside the lookup, count 0 differs from it,
        ' and the caret lands at the end of the text.
        Dim lPos As Integer = CalcPositionFromHTML(ocxRTFHTML.Text, irow, ipos)

        'fix for 160252
        ocxRTFHTML.Focus()
        ' Focus comes first; a zero-length selection then places the caret without marking text,
        ' and ScrollToCaret brings that line into view.
        ocxRTFHTML.Select(lPos, 0)
        ocxRTFHTML.ScrollToCaret()
        ' 160252 end of fix

    End Sub




#End Region


#Region "parse the content, query conversionsuccess, load the document"


    ''' =============================================================================************************** 
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <function kind='f_function' name='ParseAndAnalyse' scope='public' static='true'>
    ''' <param name='aTemplate' type='BExXMLDoc'>Template in which modifications shall take effect</param>
    ''' <param name='iInputForParser' type='string'>String that has been modified</param>
    ''' <param name='oParsedString' type='string'>String that is ok to be fed into the parsers</param>
    ''' <param name='iCtlPE' type='WADctlConversionParseErrors'>Control A</param>
    ''' </function>
    ''' <returns>
    ''' </returns>
    ''' <remarks>
    ''' 
    '''  requires parse errors, will communicate a de facto state to any caller.
    ''' </remarks>
    ''' =============================================================================************************** 
    Public Shared Function ParseAndAnalyse(ByVal aTemplate As BExXMLDoc, ByVal iInputForParser As String, _
                                            ByRef oParsedString As String, ByVal iCtlPE As WADctlConversionParseErrors, _
                                            Optional ByRef oxdoErrors As BExXMLDoc = Nothing) As BISPParseMain.ParseResults
        ' The parser's errors are collected here and handed back through oxdoErrors only at the
        ' end, so when the trial load throws, the caller's error document is left as it was.
        Dim xdoErrors As New BExXMLDoc
        Dim ParseResult As BISPParseMain.ParseResults
        Dim oOutputParsedString As String = ""
        ' The returned path is joined to the dump file names below with plain concatenation, so it
        ' serves as a prefix.
        Dim traceDir As String = BExFileServices.GetUniqueTraceDir("RTFEdit")

        If BExTrace.TrcApp.TraceVerbose Then
            BExFileServices.StringToFile(traceDir & "inputHTML.html", iInputForParser)
        End If

        ' The parse always runs under the fixed name "NEWTEMPLATE", unlike ParseAndAnalyseXX,
        ' which passes the template's own name.
        ParseResult = CType(ParseItRTF("NEWTEMPLATE", iInputForParser, oOutputParsedString, xdoErrors), BISPParseMain.ParseResults)
        If BExTrace.TrcApp.TraceVerbose Then
            xdoErrors.ToFile(traceDir & "Errors.xml", True)
        End If

        ' Only a BExXMLServiceException raised while showing the errors is caught; the control's
        ' browser is then sent to the error page, and the method still goes on to judge the parse
        ' result.
        Try
            If Not iCtlPE Is Nothing Then
                iCtlPE.SetErrors(xdoErrors)
            End If
        Catch be As BExXMLServiceException
            Log.Debug.Exception("$ctlParseErrors.vb:ParseAndAnalyse:213$ NavFail", be)
            Log.Trace.Exception(be, "$ctlParseErrors.vb:ParseAndAnalyse:214$ NavFailErrors")
            If Not iCtlPE Is Nothing Then
                iCtlPE.BExBrowserInplace1.Navigate(BExXThree.ErrorURL, False)
            End If
        End Try
        oParsedString = ""
        ' Results at or below OkWithWarnings in the enum order count as usable; for any worse
        ' result oParsedString stays empty, as set just above.
        If ParseResult <= BISPParseMain.ParseResults.OkWithWarnings Then
            oParsedString = oOutputParsedString
            If BExTrace.TrcApp.TraceVerbose Then
                BExFileServices.StringToFile(traceDir & "output.xhtml", oParsedString)
            End If
            'EP 170890 workaround Start			
            BExTrace.TrcApp.Level = System.Diagnostics.TraceLevel.Verbose

            If BExTrace.TrcApp.TraceVerbose Then
                Dim xdoTest As BExXMLDoc = New BExXMLDoc()
                Try
                    ' Trial load of the parser output as XML; on failure the message is dumped to
                    ' the trace directory and the failure is rethrown as MyXMLParseExeception,
                    ' carrying the line and position read from the XmlException message.
                    xdoTest.LoadXml(oParsedString)
                    Log.Push("$ctlParseErrors.vb:ParseAndAnalyse:233$ Trial Parsing of RTFEditResult successfull")
                Catch ex As System.Xml.XmlException
                    Log.Push("$ctlParseErrors.vb:ParseAndAnalyse:235$ Parsing String Failed")
                    Log.Debug.Exception("Error:", ex)
                    BExFileServices.StringToFile(traceDir & "xmlloadexception.txt", ex.Message)
                    If BExTrace.TrcApp.TraceVerbose Then
                        BExTrace.Write("--------------------------" & vbLf)
                        BExTrace.WriteLineNumber(oParsedString, System.Diagnostics.TraceLevel.Info)
                        BExTrace.Write("--------------------------" & vbLf)
                        BExTrace.Write("STring is: >>" & vbLf)
                        BExTrace.Write(oParsedString & vbLf & "<< Parsed STring" & vbLf)
                    End If
                    Throw New MyXMLParseExeception(oParsedString, "ParseEx1", ex)
                End Try
            End If
            'EP 170890 workaround End
        End If
        oxdoErrors = xdoErrors
        Return ParseResult

    End Function

    ''' <summary>
    ''' Has the signature of Config.DelegGetText, so the parser fetches its message texts from the
    ''' BW text pool, with iDefault passed along as the default.
    ''' </summary>
    Shared Function textService(ByVal iMsgClass As String, ByVal iKey As String, ByVal iDefault As String) As String
        Return BExTextPool.BWMessage(iMsgClass, iKey, iDefault, False, Nothing)
    End Function
    ''' <summary>
    ''' One parser pass: configure, clean the input, parse into a string, clean the output, then
    ''' copy the parser's error XML into errxml. When anything in the pass throws, the result is
    ''' ParseResults.ERROR and iOutput may hold nothing from this run, so callers check the return
    ''' value before using the output.
    ''' </summary>
    Private Shared Function ParseItRTF(ByVal templatename As String, ByVal iInput As String, ByRef iOutput As String, ByVal errxml As BExXMLDoc) As Integer

        Dim P As New BISPParseMain
        Dim PC As Config
        PC = New Config
        PC.mDelegGetText = New Config.DelegGetText(AddressOf textService)

        PC.RetainAttributeCasing = True
        PC.RetainTagCasing = True
        PC.KeepAttributeCasing = True
        PC.KeepTagCasing = True
        PC.FixKnownAttributeCasing = True
        PC.FixKnownTagCasing = True

        PC.TidyMark = False
        ' The parser is asked for XHTML, the form that the later LoadXml calls on the output
        ' depend on.
        PC.xHTML = True
        'bugfix 147460
        PC.ImgNotInline = True

        PC.SpaceGTIndicatesEmpty = False
        PC.SAPDiscardDocTypeNodes = True

        PC.SuppressKnownCustomTagWarning = True
        PC.CheckPrefixTags = True
        ' Each of the five prefixes is registered with a trailing wildcard as a custom tag type
        ' that allows no end tag, so every tag under these prefixes is handled as a known custom
        ' tag.
        PC.CustomTags.Add(New Config.CustomTag(TagTypes.NoEndAllowed, "bi:*"))
        PC.CustomTags.Add(New Config.CustomTag(TagTypes.NoEndAllowed, "ri:*"))
        PC.CustomTags.Add(New Config.CustomTag(TagTypes.NoEndAllowed, "jsp:*"))
        PC.CustomTags.Add(New Config.CustomTag(TagTypes.NoEndAllowed, "cc:*"))
        PC.CustomTags.Add(New Config.CustomTag(TagTypes.NoEndAllowed, "cm:*"))

        'cleanse input
        iInput = WADHTMLEntities.CleanseParseInputRTFFromConversion(iInput)
        ' Title cleanup runs on text that has already passed the entity cleanup.
        iInput = CleanseTitleTag(iInput)

        Dim TR As TextReader = New StringReader(iInput)
        Dim TW As TextWriter = New StringWriter
        Dim iRet As Integer
        Try
            ' The parser reads from a StringReader and writes into a StringWriter, whose buffer is
            ' then read back as the output string.
            iRet = P.Main(templatename, TR, TW, Nothing, PC)
            iOutput = CType(TW, StringWriter).GetStringBuilder.ToString()
            ' Both output cleanups run only when Main returns without throwing.
            iOutput = WADHTMLEntities.CleanseParseOutput(iOutput)
            'fix for 137765 start
            'TeamBD: remove double title tags
            iOutput = WADHTMLEntities.RemoveDoubleTitleIfOneIsEmpty(iOutput)

            Dim myXmlTmpWrite As Xml.XmlTextWriter = New Xml.XmlTextWriter(New System.IO.StringWriter)
            ' The parser keeps its error XML on the Config object; copying its InnerXml into the
            ' caller's document is the only way errors leave this method.
            errxml.LoadXml(PC.errxml.InnerXml)
            'fix for 137765 end


        Catch e As Exception
            Log.Push(Log.Level.Fatal, _
                     "Parser Exception, probably due to wrong XML input -> reporting Error", Nothing)
            ' Any exception, not just an XML one, turns into ERROR, which callers treat as text
            ' for the user to correct.
            iRet = BISPParseMain.ParseResults.ERROR  ' do not commented out to force user to adapt template in XML
        End Try
        Return iRet

    End Function

    ''' <summary>
    ''' Looks for a lowercase and an uppercase title element and collects the text between each
    ''' opening and closing tag. Wherever that title text holds a bare object element, the object
    ''' markup is replaced across the whole input by an HTML comment that contains it. For
    ''' "&lt;title&gt;A&lt;object&gt;x&lt;/object&gt;&lt;/title&gt;" the collected text is
    ''' "A&lt;object&gt;x&lt;/object&gt;", and "&lt;object&gt;x&lt;/object&gt;" becomes the comment.
    ''' Mixed-case spellings, and object tags with attributes, are not matched.
    ''' </summary>
    Private Shared Function CleanseTitleTag(ByVal iContent As String) As String

        'O75ox52325, cleanse title tag
        'mig: method in JspString only "with own scratch string" needed here as well

        Dim result As String = iContent
        ' a bit sledgehammeresque, this 
        Dim indexend As Integer
        Dim indexstart As Integer
        Dim temp As String
        Dim titleContents As New ArrayList
        If result.IndexOf("<title>") <> -1 Then ' should only exist once
            indexstart = result.IndexOf("<title")
            indexend = result.IndexOf("</title>")
            If indexend <> -1 Then
                indexstart += "<title>".Length
                indexend = indexend ' remove the closing tag.
                temp = result.Substring(indexstart, indexend - indexstart)
                result = result.Substring(0, indexstart) & _
                    result.Substring(indexend, result.Length - indexend)
                titleContents.Add(temp)
            Else
                ' Without a closing tag no title text is collected for this spelling, so nothing
                ' is replaced for it.
                Log.Trace.Fail("how on earth can the string contain only an opening title tag, and not a closing one as well?", "")
                ' no closing title tag found, it might be in the next line, or we had an error in the XMl (but having an opening tag 
                ' would mean that we have some different errors
            End If
        End If
        If result.IndexOf("<TITLE>") <> -1 Then ' only once, too.
            indexstart = result.IndexOf("<TITLE")
            indexend = result.IndexOf("</TITLE>")
            If indexend <> -1 Then
                indexstart += "<TITLE>".Length
                indexend = indexend ' remove the total closing tag.
                temp = result.Substring(indexstart, indexend - indexstart)
                result = result.Substring(0, indexstart) & _
                    result.Substring(indexend, result.Length - indexend)
                titleContents.Add(temp)
            Else
                Log.Trace.Fail("how on earth can the string contain only an opening TITLE tag, and not a closing one as well?", "")
            End If
        End If

        ' we may need to enquirthat the title-tags do not contain any TAGS other than text
        ' the other method does not do that. but why? 
        For Each temp In titleContents
            indexstart = temp.IndexOf("<object>")
            indexend = temp.IndexOf("</object>")
            If indexstart <> -1 AndAlso indexend <> -1 Then
                indexend += "</object>".Length
                Dim sPartToDelete As String = temp.Substring(indexstart, indexend - indexstart)
                ' that should be in the original string
                iContent = iContent.Replace(sPartToDelete, "<!-- Object Tags can no longer be part of the title tag, as they are not displayed in the browser. " &
                                            "The code has been following code has been commented:" & vbCrLf & sPartToDelete & " -->")
            End If
        Next

        'avoid problems with not only lowercase tags, but uppercase tags
        For Each temp In titleContents
            indexstart = temp.IndexOf("<OBJECT>")
            indexend = temp.IndexOf("</OBJECT>")
            If indexstart <> -1 AndAlso indexend <> -1 Then
                indexend += "</OBJECT>".Length
                Dim sPartToDelete As String = temp.Substring(indexstart, indexend - indexstart)
                ' that should be in the original string
                iContent = iContent.Replace(sPartToDelete, "<!-- Object Tags can no longer be part of the title tag, as they are not displayed in the browser. " &
                                            "The code has been following code has been commented:" & vbCrLf & sPartToDelete & " -->")
            End If
        Next

        Return iContent
    End Function

#End Region

    ''' <summary>
    ''' Captions come from the WAD text pool with English defaults; the instruction sentence joins
    ''' four texts whose &amp;1 placeholders are filled with other pool texts naming the buttons.
    ''' </summary>
    Private Sub ctlRTFEdit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        BExGlobal.InitDialog(Me, Nothing, True, True, False, False)
        btnExec.Text = WADText("853", "Convert to XML")
        btnCheckDiff.Text = WADText("355", "Check & Diff")
        btnXMLTest.Text = WADText("854", "Test the XML")
        lblToDoName.Text = WADText("860", "XML Preparation for the Conversion")
        btnRevertEdits.Text = R3Text("ID_WP_CMD_REVERT", "Revert")
        lblInstruction.Text = WADText("878", "Correct the content until XML-Conversion succeeds.") & " " & _
                              WADText("879", "Use '&1' for the automatic conversion,", WADText("876", "XML-Convert")) & " " & _
                              WADText("880", "or convert the text manually and test with '&1' button.", _
                                      WADText("877", "XML-Test")) & " " & _
                              WADText("881", "The '&1' button sets the text to the initial value.", WADText("858", "Reset"))
    End Sub

    'start a new timer with every new edit.
    Private Sub RTFEditVerify()
        Dim sSimulate As String
        ' ParseAndAnalyseXX also points oMyTemplate at the template passed in, here the same one,
        ' and fills ctlConvParseErrors with the parser's errors.
        Dim iRet As BISPParseMain.ParseResults = ParseAndAnalyseXX(oMyTemplate, ocxRTFHTML.Text, sSimulate)
        Dim oDlgDiff As WADdlgConversionDiff
        ' With chkDiffFirst ticked, every result other than Ok, warnings included, opens the diff
        ' dialog; the coloured ERROR and warning messages appear only when the box is not ticked.
        ' For ERROR, sSimulate is the empty string, since output is handed back only up to
        ' OkWithWarnings.
        If iRet <> BISPParseMain.ParseResults.Ok Then
            If chkDiffFirst.Checked Then
                oDlgDiff = New WADdlgConversionDiff
                oDlgDiff.sEdit = ocxRTFHTML.Text
                oDlgDiff.sParse = sSimulate
                oDlgDiff.sOrig = oStringOrig
                If oDlgDiff.sOrig = Nothing Then
                    oDlgDiff.sOrig = oDlgDiff.sEdit
                End If
                ' Accepting the dialog puts the parser output into the editor and reports success
                ' through IsOK.
                If WADDialogStarter.ShowDialog(oDlgDiff, Me, Nothing, Nothing) = Windows.Forms.DialogResult.OK Then
                    ocxRTFHTML.Text = sSimulate
                    lblError.Text = WADText("855", "No Errors Detected")
                    pnlBottomMessages.BackColor = SystemColors.Window
                    lblError.BackColor = SystemColors.Window
                    RaiseEvent IsOK(True)
                End If
            ElseIf iRet = BISPParseMain.ParseResults.ERROR Then  ' typically an XML error.

                lblError.Text = WADText("759", "Please Fix Errors!")
                pnlBottomMessages.BackColor = System.Drawing.Color.Coral
                lblError.BackColor = System.Drawing.Color.Coral

            ElseIf iRet = BISPParseMain.ParseResults.OkWithWarnings Then
                lblError.Text = WADText("856", "Consider the Warnings")
                pnlBottomMessages.BackColor = System.Drawing.Color.Orange
                lblError.BackColor = System.Drawing.Color.Orange

            End If
        Else
            RaiseEvent IsOK(True)
            lblError.Text = WADText("855", "No Errors Detected")
            pnlBottomMessages.BackColor = System.Drawing.SystemColors.Window
            lblError.BackColor = SystemColors.Window
        End If
        ' Restarting mTimer schedules another XML check of the editor text after each
        ' verification.
        mTimer.Stop()
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' Converts the editor text through JSPDocToTemplate with this control as the reporting target,
    ''' so parse errors appear in lblError and ctlConvParseErrors rather than in a message box. On
    ''' success, JSPDocToTemplate has already loaded oMyTemplate and written its indented XML back
    ''' into the editor. A MyXMLParseExeception from loading the parsed string is not caught here
    ''' and reaches the caller, which is where btnExec_Click handles it.
    ''' </summary>
    Friend Function RTFParseToUpdatedTemplate() As Boolean
        Dim iRet As Boolean
        Dim sParse As String
        sParse = ocxRTFHTML.Text
        iRet = JSPDocToTemplate(sParse, oMyTemplate, Me)
        If Not iRet Then  ' it didn't load do not change anything, leave state as it was.
            ' nothing is fatal here, failure report has been done directly.
            Return False
        End If
        lblError.Text = WADText("855", "No Errors Detected")
        pnlBottomMessages.BackColor = SystemColors.Window
        lblError.BackColor = SystemColors.Window
        Me.BringToFront()
        Return True
    End Function

    ''' <summary>
    ''' Loads the editor text directly as XML, without the parser; on failure oMyTemplate is set to
    ''' Nothing, so a template has to be assigned again before the next load into it.
    ''' </summary>
    Friend Function RTFToXMLDocTemplate() As Boolean
        Dim iRet As Boolean
        iRet = DoLoadText()
        If iRet = False Then
            oMyTemplate = Nothing
            Return False
        End If
        lblError.Text = WADText("855", "No Errors Detected")
        pnlBottomMessages.BackColor = SystemColors.Window
        lblError.BackColor = SystemColors.Window
        Me.BringToFront()
        Return True
    End Function

    'static before it used to be ParseText
    Public Shared Function JSPDocToTemplate(ByVal iText As String, ByRef aTemplate As BExXMLDoc, Optional ByVal ictlEVRTF As WADctlConversionEditViewRTF = Nothing) As Boolean
        Dim oParsedString As String
        Dim iParseResults As BISPParseMain.ParseResults
        Dim traceDir As String = BExFileServices.GetUniqueTraceDir("RTFEdit")

        Try
            'fix for 136433 start
            If ictlEVRTF Is Nothing Then
                iParseResults = ParseAndAnalyse(aTemplate, iText, oParsedString, Nothing)
            Else
                iParseResults = ParseAndAnalyse(aTemplate, iText, oParsedString, ictlEVRTF.ctlConvParseErrors)
            End If

        Catch e As MyXMLParseExeception
            If ictlEVRTF Is Nothing Then
                Message.MsgBox("Your template needs manual assitance with the conversion ", MsgBoxStyle.OkOnly, Nothing)
            End If
            Return False
        End Try

        'fix for 152844 start
        If iParseResults = BISPParseMain.ParseResults.ERROR Then
            'tell user to correct his content
            If Not ictlEVRTF Is Nothing Then
                ' By this point ctlConvParseErrors already holds the detailed entries that
                ' ParseAndAnalyse passed to it.
                ictlEVRTF.lblError.Text = WADText("759", "Please fix parsing errors")
                ictlEVRTF.pnlBottomMessages.BackColor = Color.Coral
                ictlEVRTF.lblError.BackColor = Color.Coral
                Return False
            Else
                Message.MsgBox("Your template could not be directly converted and needs manual intervention, " & _
                               "please use Menu Detailed (CTRL-D) for detailed analysis ", MsgBoxStyle.OkOnly, Nothing)
            End If
            Return False
        End If
        'fix for 152844 end

        If Not ictlEVRTF Is Nothing AndAlso ictlEVRTF.chkDiffFirst.Checked Then
            ' do the diff dlg, and if you are not o kwith it, do not load the Template
            Dim oDlgDiff As WADdlgConversionDiff
            ' The dialog receives three texts: the editor content, the parser output and the
            ' original.
            oDlgDiff = New WADdlgConversionDiff
            oDlgDiff.sEdit = ictlEVRTF.ocxRTFHTML.Text
            oDlgDiff.sParse = oParsedString
            oDlgDiff.sOrig = ictlEVRTF.oStringOrig
            ' OK from the diff dialog accepts the converted text; anything else leaves the
            ' template unloaded.
            If WADDialogStarter.ShowDialog(oDlgDiff, ictlEVRTF, Nothing, Nothing) <> Windows.Forms.DialogResult.OK Then
                Return False
            End If
        End If
        If Not LoadTemplateFromParsedString(aTemplate, oParsedString, traceDir) Then
        Else
            If Not ictlEVRTF Is Nothing Then
                ictlEVRTF.mRaisedByMe = True
            End If
            If Not ictlEVRTF Is Nothing Then
                ictlEVRTF.mRaisedByMe = False

                ictlEVRTF.lblError.Text = WADText("855", "No Errors Detected")
                ictlEVRTF.pnlBottomMessages.BackColor = SystemColors.Window
                ictlEVRTF.lblError.BackColor = SystemColors.Window

                ' The template is shown back as indented XML; SetRTF also re-enables the buttons
                ' and restarts mTimer.
                ictlEVRTF.SetRTF(aTemplate.ToIndentString)
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Parse-only variant: returns the parser output through iParsedString without loading any
    ''' template, and sets iParsedString only on success. Errors reach eXMLErrDoc only when no
    ''' control is given; with a control they go to its ctlConvParseErrors, and eXMLErrDoc stays as
    ''' passed.
    ''' </summary>
    Public Shared Function JSPDocToTemplate1(ByVal iText As String, ByRef iParsedString As String, ByRef eXMLErrDoc As BExXMLDoc, Optional ByVal ictlEVRTF As WADctlConversionEditViewRTF = Nothing) As Boolean
        Dim oParsedString As String
        Dim iParseResults As BISPParseMain.ParseResults
        Dim traceDir As String = BExFileServices.GetUniqueTraceDir("RTFEdit")

        Try
            If ictlEVRTF Is Nothing Then
                iParseResults = ParseAndAnalyse(Nothing, iText, oParsedString, Nothing, eXMLErrDoc)
            Else
                iParseResults = ParseAndAnalyse(Nothing, iText, oParsedString, ictlEVRTF.ctlConvParseErrors)
            End If

        Catch e As MyXMLParseExeception
            ' The message box is shown only when TrcBatch is not tracing at error level.
            If Not BExTrace.TrcBatch.TraceError Then
                Message.MsgBox("Your template could not be converted, please use Menu Detailed (CTRL-D) for detailed analysis ", MsgBoxStyle.OkOnly, Nothing)
            End If
            Return False
        End Try
        If iParseResults = BISPParseMain.ParseResults.ERROR Then
            Return False
        End If
        iParsedString = oParsedString
        Return True
    End Function

    ''' <summary>
    ''' Loads output from JSPDocToTemplate1 into aTemplate; iFoldername only places the exception
    ''' dump, and a failed load throws MyXMLParseExeception instead of returning False.
    ''' </summary>
    Public Shared Function JSPDocToTemplate2(ByVal iParsedStringText As String, ByRef aTemplate As BExXMLDoc, ByVal iFoldername As String) As Boolean
        If LoadTemplateFromParsedString(aTemplate, iParsedStringText, iFoldername) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads into a scratch document first, so a malformed string throws before aTemplate is
    ''' touched, and aTemplate is overwritten only after the same string has loaded once. The method
    ''' either returns True or throws MyXMLParseExeception.
    ''' </summary>
    Private Shared Function LoadTemplateFromParsedString(ByRef aTemplate As BExXMLDoc, ByVal iParsedSTring As String, ByVal foldername As String) As Boolean
        Dim xdoTest As BExXMLDoc = New BExXMLDoc()
        Try
            xdoTest.LoadXml(iParsedSTring)
            Log.Push("$ctlEditViewRTF.vb:LoadTemplateFromParsedString:363$ Parsing of RTFEditResult successfull")
            aTemplate.LoadXml(iParsedSTring)
            Return True
        Catch ex As System.Xml.XmlException
            Log.Push("$ctlEditViewRTF.vb:LoadTemplateFromParsedString:368$  XMLLoad of RTFEditResult Failed")
            Log.Debug.Exception("Error:", ex)
            ' foldername is joined without a separator, so it must end with one. With Nothing, as
            ' from DoLoadText, the file name alone is used and lands in the trace root.
            BExFileServices.StringToFile(foldername & "xmlloadexception.txt", ex.Message)

            If BExTrace.TrcApp.TraceVerbose Then
                BExTrace.Write("--------------------------" & vbLf)
                BExTrace.WriteLineNumber(iParsedSTring, System.Diagnostics.TraceLevel.Info)
                BExTrace.Write("--------------------------" & vbLf)
                BExTrace.Write("STring is: >>" & vbLf)
                BExTrace.Write(iParsedSTring & vbLf & "<< Parsed STring" & vbLf)
            End If
            ' The XmlException becomes the inner exception; callers show its message and use the
            ' line and position taken from it to move the caret.
            Throw New MyXMLParseExeception(iParsedSTring, "ParseEx2", ex)
        End Try
    End Function

    ''' <summary>
    ''' Setting Text also raises both TextChanged handlers; the explicit Stop and Start restart
    ''' mTimer's delay from this moment.
    ''' </summary>
    Friend Sub SetRTF(ByVal istr As String)
        ocxRTFHTML.Text = istr
        btnRevertEdits.Enabled = True
        btnXMLTest.Enabled = True
        btnExec.Enabled = True
        mTimer.Stop()
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' Each edit restarts mTimer, so the XML check runs only once the timer interval passes with no
    ''' further edit.
    ''' </summary>
    Private Sub ocxRTFEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ocxRTFHTML.TextChanged
        btnExec.Enabled = True
        btnRevertEdits.Enabled = True
        mTimer.Stop()
        mTimer.Start()
    End Sub

    ' wanted automatic updating to the template.

    Private Sub ocxRTFEdit_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ocxRTFHTML.DoubleClick
        ' A double-click in the editor runs the same verification as the Check & Diff button.
        RTFEditVerify()
    End Sub

    Public Sub btnCheckEdits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RTFEditVerify()
    End Sub

    ''' <summary>
    ''' Only the global help shortcut is acted on: it is marked as handled, and every other key
    ''' passes through untouched.
    ''' </summary>
    Private Sub ctlRTFEdit_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        If GlobalConst.KeyShortCuts.cHelpGlobal.isKey(eventArgs) Then
            KeyCode = 0
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Any edit clears the status message and resets both background colours, so a message about
    ''' earlier content is removed once the text changes.
    ''' </summary>
    Private Sub ocxRTFHtml_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ocxRTFHTML.TextChanged
        btnRevertEdits.Enabled = True
        btnRevertEdits.Enabled = True
        lblError.Text = ""
        pnlBottomMessages.BackColor = SystemColors.Window
        lblError.BackColor = SystemColors.Window
    End Sub


    ''' <summary>
    ''' Carries the text that failed to load, plus the 1-based line and position taken from the
    ''' XmlException message; both stay -1 when there is no inner exception or the message does not
    ''' match.
    ''' </summary>
    Class MyXMLParseExeception
        Inherits Exception
        Public Msg As String
        Public Property pos() As Integer
            Get
                Return mPos
            End Get
            Set(ByVal Value As Integer)
                mPos = Value
            End Set
        End Property
        Public Property Line() As Integer
            Get
                Return mLine
            End Get
            Set(ByVal Value As Integer)
                mLine = Value
            End Set
        End Property
        Private mPos As Integer = -1
        Private mLine As Integer = -1
        Public TheText As String

        Public Sub New(ByVal iXMLText As String, ByVal IMsg As String, ByVal iEx As XmlException)

            MyBase.New(IMsg, iEx)
            TheText = iXMLText
            Msg = IMsg
            If Not iEx Is Nothing Then
                Dim expr As Regex = New Regex("Line\s*(\d+),\s*position\s*(\d+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim match As Match = expr.Match(iEx.Message)
                If match.Success Then
                    Me.mLine = Integer.Parse(match.Groups(1).Value)
                    Me.mPos = Integer.Parse(match.Groups(2).Value)
                End If
            End If
        End Sub
    End Class

    Delegate Sub IsOKEventHandler(ByVal iState As Boolean)

    ''' <summary>
    ''' Raised with True or False by mTimer_Elapsed and DoLoadText, and with True by RTFEditVerify,
    ''' to report whether the current text is acceptable as XML.
    ''' </summary>
    Public Event IsOK As IsOKEventHandler

    ''' <summary>
    ''' Stopping the timer first means each pause in typing leads to one check; any exception while
    ''' loading, not only an XML one, reports False, and nothing besides IsOK is updated.
    ''' </summary>
    Private Sub mTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTimer.Elapsed
        mTimer.Stop()
        Dim sString As String
        sString = ocxRTFHTML.Text
        Dim xdoTest As BExXMLDoc
        Try
            xdoTest = New BExXMLDoc
            xdoTest.LoadXml(sString)
            RaiseEvent IsOK(True)
        Catch ex As Exception
            RaiseEvent IsOK(False)
            Return
        End Try
    End Sub

    Public Sub btnXMLTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXMLTest.Click
        ' Only text that loads as XML goes on to the parser; otherwise the error and its position
        ' stay shown, and the text is not converted behind the person's back.
        If DoLoadText() Then RTFParseToUpdatedTemplate()
    End Sub

    ''' <summary>
    ''' Loads the editor text straight into oMyTemplate as XML, without the parser. On failure the
    ''' inner XmlException message appears in a bisque label with a matching tooltip, and the caret
    ''' jumps to the reported line and position; Refresh and DoEvents let that display before the
    ''' IsOK(False) handlers run.
    ''' </summary>
    Private Function DoLoadText() As Boolean
        Try
            If LoadTemplateFromParsedString(oMyTemplate, ocxRTFHTML.Text, Nothing) Then
                RaiseEvent IsOK(True)
                Return True
            End If
        Catch e As MyXMLParseExeception
            lblError.Text = e.InnerException.Message
            pnlBottomMessages.BackColor = Color.Bisque
            lblError.BackColor = Color.Bisque
            ToolTip1.SetToolTip(lblError, lblError.Text)
            MoveToLinePos(e.Line, e.pos)
            ocxRTFHTML.Refresh()
            Application.DoEvents()
            RaiseEvent IsOK(False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Passes the caret index and the full text on; working out the line and column is left to
    ''' mTimerRC.
    ''' </summary>
    Private Sub ocxRTFHTML_SelectionChanged(ByVal isender As System.Object, ByVal e As System.EventArgs) Handles ocxRTFHTML.SelectionChanged
        SetPos(ocxRTFHTML.SelectionStart, CType(isender, com.sap.bi.et.wad.ui.Forms.RichTextBox).Text)
    End Sub
    Dim mAbsPos As Integer
    Dim mText As String
    Dim mColPos As Integer
    Dim mLineNum As Integer
    ''' <summary>
    ''' Display pattern in which &amp;1 takes the line and &amp;2 the column; the Mask property
    ''' falls back to the literal English pattern when a value lacks either placeholder.
    ''' </summary>
    Dim mMask As String = WADText("766", "Ln &1 Col &2")
    ''' <summary>
    ''' Stores only the latest position and restarts mTimerRC under the lock, so rapid selection
    ''' changes collapse into one update when the timer fires.
    ''' </summary>
    Friend Sub SetPos(ByVal iPos As Integer, ByVal iText As String)
        SyncLock mTimerRC
            mAbsPos = iPos
            mText = iText
            mTimerRC.Stop()
            mTimerRC.Start()
        End SyncLock
    End Sub

    Delegate Sub SetTheText()

    Private Sub mTimerRC_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTimerRC.Tick
        Dim iLinenumber As Integer
        Dim iColPos As Integer
        Dim sText As String
        Dim iAbsPos As Integer
        SyncLock mTimerRC
            mTimerRC.Stop()
            sText = mText
            iAbsPos = mAbsPos
        End SyncLock
        If BExTextServices.Index2LinePos(sText, iAbsPos, iLinenumber, iColPos) Then
            mColPos = iColPos - 1
            mLineNum = iLinenumber + 1
            Dim lSetPanelText As New SetTheText(AddressOf SetPanelText)
            Try
                ' Invoke runs SetPanelText on the thread that owns the control handle; an
                ' InvalidOperationException, such as when no handle exists, is ignored.
                Invoke(lSetPanelText)
            Catch ex As InvalidOperationException
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Example: "Z &amp;1 S &amp;2" is kept, while "Line &amp;1" lacks &amp;2 and reverts to the
    ''' default pattern.
    ''' </summary>
    Public WriteOnly Property Mask() As String
        Set(ByVal Value As String)
            If Value.IndexOf("&1") >= 0 AndAlso Value.IndexOf("&2") >= 0 Then
                mMask = Value
            Else
                mMask = "Ln &1 Col &2"
            End If
        End Set
    End Property


    Private Sub SetPanelText()
        txtRowColumn.Text = mMask.Replace("&1", mLineNum.ToString).Replace("&2", (mColPos + 1).ToString)
    End Sub

    ''' <summary>
    ''' With HideSelection off, the selection stays highlighted after focus leaves, so a marked
    ''' error position remains visible.
    ''' </summary>
    Private Sub WADConversionEditViewRTF_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Leave
        ocxRTFHTML.HideSelection = False
    End Sub


    ''' <summary>
    ''' Error list that ParseAndAnalyseXX and the control-bound JSPDocToTemplate calls fill; its
    ''' GotoLine event moves the editor caret.
    ''' </summary>
    Public WithEvents ctlConvParseErrors As WADctlConversionParseErrors

    ''' <summary>
    ''' "no text yet" marks an entry without a message and is replaced by a formatted line and
    ''' column text; non-empty messages also go to the status bar. When the line/column lookup gives
    ''' a negative index or the text end, the cursor is placed by the entry's tag key through
    ''' PositionCursorOnTag; otherwise the caret moves to that index, which is also written to
    ''' Args.CPos, and the message is shown in coral.
    ''' </summary>
    Private Sub ctlConvParseErrors_GotoLine(ByVal Args As GotoLineEventArgs) Handles ctlConvParseErrors.GotoLine
        If Args.str = "no text yet" Then
            Args.str = WADText("353", "Error in Line &1 Column &2", Args.Row.ToString(), Args.Col.ToString())
        End If
        If Args.str <> String.Empty Then
            BExSBMgr.SetStatusBarWAD(BExSBMsg.EnumBEXSBState.Info, Args.str, BExSBMsg.EnumBEXSBFocusBehaviour.None)
        End If

        Dim istrhtml As String = ocxRTFHTML.Text
        Dim i As Integer = BExTextServices.CalcIndexFromLinePos(ocxRTFHTML.Text, Args.Row, Args.Col)

        If i < 0 OrElse i = ocxRTFHTML.Text.Length Then 'i = -1 if col > Length of Line; if col is not in col ->false
            PositionCursorOnTag(Args.Key.KeyString, ocxRTFHTML)
            ocxRTFHTML.HideSelection = False
            ocxRTFHTML.Focus()
        Else
            ocxRTFHTML.HideSelection = False
            ocxRTFHTML.Focus()
            Args.CPos = i
            ocxRTFHTML.Select(Args.CPos, 0)
            ocxRTFHTML.ScrollToCaret()
            lblError.Text = Args.str
            pnlBottomMessages.BackColor = Color.Coral
            lblError.BackColor = Color.Coral
        End If

    End Sub

    ''' <summary>
    ''' Instance counterpart of ParseAndAnalyse: it also records iTemplate in oMyTemplate, parses
    ''' under the template's name, fills ctlConvParseErrors without catching its exceptions, and
    ''' returns no error document. The trial load, and with it a MyXMLParseExeception, happens only
    ''' when verbose tracing is on.
    ''' </summary>
    Function ParseAndAnalyseXX(ByVal iTemplate As BExXMLDoc, ByVal iInputForParser As String, ByRef oParsedString As String) As BISPParseMain.ParseResults
        Dim xdoErrors As New BExXMLDoc
        Dim ParseResult As BISPParseMain.ParseResults
        oMyTemplate = iTemplate
        Dim oOutputParsedString As String = ""
        Dim traceDir As String = BExFileServices.GetUniqueTraceDir("RTFEdit")

        If BExTrace.TrcApp.TraceVerbose Then
            BExFileServices.StringToFile(traceDir & "inputHTML.html", iInputForParser)
        End If

        ParseResult = CType(ParseItRTF(iTemplate.Name, iInputForParser, oOutputParsedString, xdoErrors), BISPParseMain.ParseResults)
        If BExTrace.TrcApp.TraceVerbose Then
            xdoErrors.ToFile(traceDir & "Errors.xml", True)
        End If

        ctlConvParseErrors.SetErrors(xdoErrors)

        oParsedString = ""
        If ParseResult <= BISPParseMain.ParseResults.OkWithWarnings Then
            oParsedString = oOutputParsedString
            If BExTrace.TrcApp.TraceVerbose Then
                BExFileServices.StringToFile(traceDir & "output.xhtml", oParsedString)
            End If
            'EP 156959
            If BExTrace.TrcApp.TraceVerbose Then
                Dim xdoTest As BExXMLDoc = New BExXMLDoc()
                Try
                    xdoTest.LoadXml(oParsedString)
                    Log.Push("$ctlParseErrors.vb:ParseAndAnalyse:233$ Trial Parsing of RTFEditResult successfull")
                Catch ex As System.Xml.XmlException
                    Log.Push("$ctlParseErrors.vb:ParseAndAnalyse:235$ Parsing String Failed")
                    Log.Debug.Exception("$Error loading parsed string:", ex)
                    Throw New MyXMLParseExeception(oParsedString, "ParseEx1", ex)
                End Try
            End If
        End If
        Me.BringToFront()

        Return ParseResult
    End Function

    ''' <summary>
    ''' Runs the full conversion; a failed load of the parsed result is shown as in DoLoadText, and
    ''' the caret is placed again after the message box closes, because the box takes the focus.
    ''' </summary>
    Sub btnExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExec.Click

        Try
            RTFParseToUpdatedTemplate()
        Catch ex As MyXMLParseExeception
            lblError.Text = ex.InnerException.Message
            pnlBottomMessages.BackColor = Color.Bisque
            lblError.BackColor = Color.Bisque
            ToolTip1.SetToolTip(lblError, lblError.Text)
            MoveToLinePos(ex.Line, ex.pos)
            ocxRTFHTML.Refresh()
            Application.DoEvents()

            If Message.MsgBox(" XML Parsing Failed, you may now manually fix the error" & vbCrLf & _
                           " Error message: " & ex.InnerException.Message & "]" & vbCrLf & _
                           "  " & vbCrLf, _
                           MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.OkCancel, "Error Report? ") = MsgBoxResult.Yes Then

            End If

            MoveToLinePos(ex.Line, ex.pos)
        End Try
    End Sub

    ''' <summary>
    ''' Restores TextIn through SetRTF, which also re-enables the buttons and restarts the XML
    ''' check.
    ''' </summary>
    Sub btnRevertEdits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRevertEdits.Click
        SetRTF(TextIn)
    End Sub

    Private Sub btnCheckDiff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckDiff.Click
        RTFEditVerify()
    End Sub

    ''' <summary>
    ''' Current editor text, whether edited by hand or replaced by a conversion, for the host to
    ''' read.
    ''' </summary>
    Public ReadOnly Property TextOut() As String
        Get
            Return ocxRTFHTML.Text
        End Get
    End Property

End Class
