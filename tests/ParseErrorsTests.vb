Imports System.Reflection
Imports com.sap.bi.et.common.BExSB
Imports com.sap.bi.et.common.BExXMLServices

Public Class ParseErrorsTests

    ' Line 3 uses the prefix bi without declaring it: the parser reports an error there.
    Private Const cPage As String = "<html>" & vbLf & "<body>" & vbLf & "    <bi:item name=""TABLE_1""/>" & vbLf & "    <p>text</p>" & vbLf & "</body>" & vbLf & "</html>"

    ''' <summary>
    ''' The form as ManualAssistance makes it (its setup members are Friend), shown.
    ''' </summary>
    Private Shared Function ShowForm(ByVal iText As String) As frmConversionParse
        ' Builds the form and fills its editor control. It then uses reflection to give the editor
        ' an empty template document and to call SetRTF with the text. Finally it shows the form
        ' non-modally, so the tests drive it directly without a Modal watcher, and each test's
        ' Using disposes it.
        Dim lForm As New frmConversionParse()
        Dim lEditor As WADctlConversionEditViewRTF = JspWizardTests.Find(Of WADctlConversionEditViewRTF)(lForm, "ctlEditConversion")
        lEditor.TextIn = iText
        Dim lFlags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        GetType(WADctlConversionEditViewRTF).GetProperty("oMyTemplate", lFlags).SetValue(lEditor, New BExXMLDoc())
        GetType(WADctlConversionEditViewRTF).GetMethod("SetRTF", lFlags).Invoke(lEditor, New Object() {iText})
        lForm.Show()
        Return lForm
    End Function

    <Fact>
    Public Sub PickingAnErrorMovesTheEditorToIt()
        Using lForm As frmConversionParse = ShowForm(cPage)
            JspWizardTests.Find(Of Button)(lForm, "btnXMLConvert").PerformClick()

            Dim lRows As ListBox = JspWizardTests.Find(Of ListBox)(lForm, "lstRows")
            Dim lRow As Integer = lRows.Items.Cast(Of String)().ToList().FindIndex(Function(r) r.StartsWith("error" & vbTab & "3" & vbTab & "5" & vbTab & "bi:item"))
            ' If no row matches, the failure message lists every row, separated by " / ".
            Assert.True(lRow >= 0, String.Join(" / ", lRows.Items.Cast(Of String)()))
            lRows.SelectedIndex = lRow

            Dim lText As RichTextBox = JspWizardTests.Find(Of RichTextBox)(lForm, "ocxRTFHTML")
            Assert.Equal(cPage, lText.Text)
            ' Selecting the row must put the caret at the offset of "<bi:item" in cPage.
            Assert.Equal(cPage.IndexOf("<bi:item"), lText.SelectionStart)
            Dim lMessage As String = lRows.Items(lRow).ToString().Split(ControlChars.Tab)(4)
            Assert.Contains("bi:item", lMessage)
            Assert.Equal(lMessage, JspWizardTests.Find(Of Label)(lForm, "lblError").Text)
            ' The same message, field 4 of the row, must also appear in the error label and as the
            ' status message manager's last message.
            Assert.Equal(lMessage, BExSBMgr.LastMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickingTheEditorChecksItsText()
        Using lForm As frmConversionParse = ShowForm(cPage)
            Dim lText As RichTextBox = JspWizardTests.Find(Of RichTextBox)(lForm, "ocxRTFHTML")
            ' OnDoubleClick is protected, so it is invoked by reflection to raise the editor's
            ' DoubleClick as a user's double-click would.
            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lText, New Object() {EventArgs.Empty})

            Assert.Equal("Please Fix Errors!", JspWizardTests.Find(Of Label)(lForm, "lblError").Text)
            Assert.Contains(JspWizardTests.Find(Of ListBox)(lForm, "lstRows").Items.Cast(Of String)(), Function(r) r.StartsWith("error" & vbTab & "3"))
        End Using
    End Sub

    <Fact>
    Public Sub APositionPastTheTextGoesToTheTagAndTemplateChangedClears()
        Using lForm As frmConversionParse = ShowForm(cPage)
            Dim lPane As WADctlConversionParseErrors = JspWizardTests.Find(Of WADctlConversionParseErrors)(lForm, "ctlConvParseErrors")
            Dim lErrors As New BExXMLDoc()
            lErrors.LoadXml("<parseresult template=""T"" result=""OkWithWarnings""><error severity=""warning"" line=""40"" col=""2"" tag=""p"" code=""tag-not-closed"">Element &lt;p&gt; was not closed.</error></parseresult>")
            lPane.SetErrors(lErrors)
            Dim lRows As ListBox = JspWizardTests.Find(Of ListBox)(lPane, "lstRows")
            Assert.Equal(1, lRows.Items.Count)

            lRows.SelectedIndex = 0
            Assert.Equal(cPage.IndexOf("<p>"), JspWizardTests.Find(Of RichTextBox)(lForm, "ocxRTFHTML").SelectionStart)
            Assert.Equal("Element <p> was not closed.", BExSBMgr.LastMessage.Text)

            ' TemplateChanged with Nothing must empty the error list.
            lPane.TemplateChanged(Nothing)
            Assert.Equal(0, lRows.Items.Count)
        End Using
    End Sub

End Class
