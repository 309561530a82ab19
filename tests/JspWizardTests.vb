Imports System.Data
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.conv.J2T

''' <summary>
''' Drives WADdlgConversionIn, with a J2TConverterIn10 and J2TConversionTests.cPage, through its
''' buttons and menu, answering its modal windows with a Modal.
''' </summary>
Public Class JspWizardTests

    Public Sub New()
        BExTrace.TrcBatch.Level = TraceLevel.Off
    End Sub

    Friend Shared Function Find(Of T As Control)(ByVal iParent As Control, ByVal iName As String) As T
        ' Searches all nested controls by Name and takes the first match. When there is no match,
        ' indexing the empty array throws.
        Return CType(iParent.Controls.Find(iName, True)(0), T)
    End Function

    <Fact>
    Public Sub TheRunButtonConvertsThePage()
        Dim lConverter As New J2TConverterIn10()
        Using lDialog As New WADdlgConversionIn()
            lDialog.ConverterIn10 = lConverter
            lDialog.TextIn = J2TConversionTests.cPage
            lDialog.Show()
            ' Interactive runs ask whether to keep the page's Java code: Yes keeps it.
            Using lModal As Modal = Modal.Closing(DialogResult.Yes)
                ' btnEXECParse runs the conversion. Afterwards the root, the prefix combo filled
                ' from the taglib, the Exit button and the status text show the result.
                Find(Of Button)(lDialog, "btnEXECParse").PerformClick()
            End Using

            Assert.Equal("bi:bisp", lConverter.XDocOut.DocumentElement.Name)
            Assert.Contains("bi", CType(Find(Of ComboBox)(lDialog, "cmbJSPPREFIXES").DataSource, String()))
            Assert.True(Find(Of Button)(lDialog, "btnExit").Visible)
            Assert.Equal("Template Conversion successfull", Find(Of StatusBar)(lDialog, "StatusBar1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheWizardsButtonsAndSettingsMenuWork()
        Dim lConverter As New J2TConverterIn10()
        Using lDialog As New WADdlgConversionIn()
            lDialog.ConverterIn10 = lConverter
            lDialog.TextIn = J2TConversionTests.cPage
            lDialog.Show()
            Using lModal As Modal = Modal.Closing(DialogResult.Yes)
                ' btnExecute also runs the whole conversion, again asking once about the Java
                ' code.
                Find(Of Button)(lDialog, "btnExecute").PerformClick()
            End Using
            Assert.Equal("bi:bisp", lConverter.XDocOut.DocumentElement.Name)

            ' Detailed Log shows the step at which the run stopped: the parse step.
            Find(Of Button)(lDialog, "btnDetailedRun").PerformClick()
            ' The detail window is owned by the dialog, so it is found among OwnedForms; Using
            ' disposes it after the title check.
            Using lDetail As FrmConversionStepDetail = lDialog.OwnedForms.OfType(Of FrmConversionStepDetail)().Single()
                Assert.Equal("Step 7 PARSEJSPDOC", lDetail.Text)
            End Using

            Dim lSettings As WADctlConversionSetting = Nothing
            Using lModal As New Modal(Sub(f)
                                          lSettings = f.Controls.OfType(Of WADctlConversionSetting)().Single()
                                          f.Close()
                                      End Sub)
                ' The first menu's second item opens the settings window modally. The handler
                ' keeps its WADctlConversionSetting and closes the window, so the defaults are
                ' read afterwards.
                lDialog.Menu.MenuItems(0).MenuItems(1).PerformClick()
            End Using
            Assert.Equal(0, Find(Of ComboBox)(lSettings, "cmbJAVACODESTYLE").SelectedIndex)
            Assert.Equal(1, Find(Of ComboBox)(lSettings, "cmbJAVACOMMENTSTYLE").SelectedIndex)

            Find(Of Button)(lDialog, "btnCancel").PerformClick()
            ' Cancel leaves DialogResult Cancel and hides the dialog.
            Assert.Equal(DialogResult.Cancel, lDialog.DialogResult)
            Assert.False(lDialog.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TheDetailedViewCanBeShownAgainAfterSwitchingItOff()
        Using lDialog As New WADdlgConversionIn()
            lDialog.ConverterIn10 = New J2TConverterIn10()
            lDialog.TextIn = J2TConversionTests.cPage
            lDialog.Show()
            ' This item toggles the detailed view. The first click shows it, the second hides it,
            ' and the third must show it again with the check mark set.
            Dim lMenu As MenuItem = lDialog.Menu.MenuItems(0).MenuItems(0)
            lMenu.PerformClick()
            lMenu.PerformClick()
            Assert.False(lMenu.Checked)
            lMenu.PerformClick()
            Assert.True(lMenu.Checked)
            Assert.True(lDialog.Controls.OfType(Of WADctlConversionInVerbose)().Single().Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Ctrl+D arrives while the run shows its first step's status: the test's handler, added before
    ''' the dialog's, queues the key for the dialog's DoEvents.
    ''' </summary>
    <Fact>
    Public Sub CtrlDDuringTheRunLeavesTheRunAlone()
        Dim lConverter As New J2TConverterIn10()
        Using lDialog As New WADdlgConversionIn()
            Dim lPressed As Boolean = False
            ' The handler is added before the dialog receives the converter, so it runs ahead of
            ' the dialog's own StatusBar handler. lPressed limits it to the first status message.
            AddHandler lConverter.StatusBar, _
                Sub(m)
                    If lPressed Then Return
                    lPressed = True
                    lDialog.BeginInvoke(New MethodInvoker( _
                        Sub()
                            Dim lKey As System.Windows.Forms.Message = System.Windows.Forms.Message.Create(lDialog.Handle, &H100, New IntPtr(Keys.D), IntPtr.Zero)
                            ' ProcessCmdKey is Protected on Form, so it is reached by reflection.
                            ' keyData carries Control with D, which makes the queued key Ctrl+D.
                            GetType(Form).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                                .Invoke(lDialog, New Object() {lKey, Keys.Control Or Keys.D})
                        End Sub))
                End Sub
            lDialog.ConverterIn10 = lConverter
            lDialog.TextIn = J2TConversionTests.cPage
            lDialog.Show()
            Using lModal As Modal = Modal.Closing(DialogResult.Yes)
                Find(Of Button)(lDialog, "btnExecute").PerformClick()
                ' Only one window, the Java-code question, is expected during the run.
                Assert.Single(lModal.Seen)
            End Using

            Assert.True(lPressed)
            Assert.Equal("bi:bisp", lConverter.XDocOut.DocumentElement.Name)
            ' Ctrl+D during the run adds no detailed view, and the run still produces the
            ' template.
            Assert.Empty(lDialog.Controls.OfType(Of WADctlConversionInVerbose)())
        End Using
    End Sub

    <Fact>
    Public Sub TheDetailedViewRunsTheTagPrefixStep()
        Dim lConverter As New J2TConverterIn10()
        Using lDialog As New WADdlgConversionIn()
            lDialog.ConverterIn10 = lConverter
            lDialog.TextIn = J2TConversionTests.cPage
            lDialog.Show()
            ' The first menu item shows the detailed view, whose own taglib button then runs the
            ' prefix step alone.
            lDialog.Menu.MenuItems(0).MenuItems(0).PerformClick()
            Dim lVerbose As WADctlConversionInVerbose = lDialog.Controls.OfType(Of WADctlConversionInVerbose)().Single()
            Assert.True(lVerbose.Visible)
            Find(Of Button)(lVerbose, "btnExecJSPTaglib").PerformClick()

            Assert.Contains("bi", CType(Find(Of ComboBox)(lVerbose, "cmbJSPPREFIXES").DataSource, String()))
            ' The protocol grid must show rows, and every row must come from that step,
            ' STEP1PREFIXES.
            Dim lView As DataView = CType(Find(Of DataGrid)(lVerbose, "dtgProtocoll").DataSource, DataView)
            Assert.NotEqual(0, lView.Count)
            For Each lRow As DataRowView In lView
                Assert.Equal("STEP1PREFIXES", lRow("STEPID"))
            Next
        End Using
    End Sub

End Class
