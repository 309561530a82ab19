' Shows one conversion step: assigning TheStep loads the step's input and output text into two
' boxes and filters the step list to rows carrying the step's ID. The Load handler binds the grid
' to the view odtvStep. Moving through the grid puts the chosen row's PRIOR and AFTER text in two
' more boxes. rtfSetCursor then highlights the row's APOS/LEN span in all four boxes.
Partial Public Class FrmConversionStepDetail

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Holds the displayed step; when it is Nothing, ReInit hides the grid.
    ''' </summary>
    Protected ostep As IWADConversionStep

#Region "public Properties"

    Public WriteOnly Property TheStep() As IWADConversionStep
        Set(ByVal value As IWADConversionStep)
            ostep = value
            ' Each assignment rereads the step, so reassigning refreshes every box and the grid.
            ReInit()
        End Set
    End Property


#End Region


#Region " private Methods "


    Private Sub ReInit()
        ' The text boxes are left unchanged here, so they keep whatever an earlier step put in
        ' them.
        If ostep Is Nothing Then
            Me.Text = "(null)"
            Me.dtgSteps.Hide()
            Exit Sub

        End If
        Me.rtfINPUT.Text = ostep.TextIN
        Me.rtfOUTPUT.Text = ostep.TextOut
        Me.Text = String.Concat("Step ", ostep.StepNO.ToString, " ", ostep.StepID)
        odtvStep.BeginInit()
        odtvStep.Table = CType(ostep.DtaStepList, DataTable)
        ' Keeps only rows whose STEPID equals this step's ID, so the grid lists just this step's
        ' entries.
        odtvStep.RowFilter = String.Concat("STEPID='", ostep.StepID, "'")
        odtvStep.EndInit()
        Me.dtgSteps.Show()


    End Sub


    Private Sub IWADConversionStepForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.dtgSteps.DataSource = odtvStep
    End Sub

    Private Sub dtgSteps_CurrentCellChanged(ByVal sender As Object, ByVal ne As System.EventArgs) Handles dtgSteps.CurrentCellChanged
        Dim row As CONVERSIONLOG.CONVERSIONSTEPRow
        ' CurrentRowIndex counts rows of the filtered view, so the row always belongs to the
        ' displayed step.
        row = CType(odtvStep.Item(Me.dtgSteps.CurrentRowIndex).Row, CONVERSIONLOG.CONVERSIONSTEPRow)
        If row Is Nothing Then Exit Sub

        If Not row.AFTER Is DBNull.Value AndAlso Not row.AFTER Is Nothing AndAlso row.AFTER <> String.Empty Then
            Me.rtfCURRENT.Text = row.AFTER
        Else
            Me.rtfCURRENT.Text = ""
        End If
        If Not row.PRIOR Is Nothing AndAlso Not row.PRIOR Is DBNull.Value AndAlso row.PRIOR <> String.Empty Then
            Me.rtfPRIOR.Text = row.PRIOR
        Else
            Me.rtfPRIOR.Text = ""
        End If


        ' The same offset and length are used in every box, so one span is marked in each.
        rtfSetCursor(Me.rtfPRIOR, row.APOS, row.LEN)
        rtfSetCursor(Me.rtfCURRENT, row.APOS, row.LEN)
        rtfSetCursor(Me.rtfINPUT, row.APOS, row.LEN)
        rtfSetCursor(Me.rtfOUTPUT, row.APOS, row.LEN)


    End Sub

    Private Sub rtfSetCursor(ByVal irtf As System.Windows.Forms.RichTextBox, ByVal ipos As Integer, ByVal ilen As Integer)
        ' Everything is first reset to the default colour so the previous red span does not
        ' linger.
        irtf.SelectAll()
        irtf.SelectionColor = System.Drawing.SystemColors.ControlText
        irtf.SelectionStart = 0
        irtf.SelectionLength = 0
        ' With text length 10, APOS 4 and LEN 3 gives 4+3=7, which fits, so characters 4 to 6 turn
        ' red. LEN 8 gives 12, which exceeds 10, so nothing turns red and the caret just sits at
        ' 4.
        If irtf.Text.Length >= ipos Then
            irtf.SelectionStart = ipos
        End If

        If ilen > 0 Then
            If irtf.Text.Length >= ipos + ilen Then
                irtf.SelectionLength = ilen
                irtf.SelectionColor = System.Drawing.Color.Red
            End If
        End If

        ' Keeps the highlight visible after focus moves on to the next box.
        irtf.HideSelection = False
        irtf.ReadOnly = True
        irtf.Focus()
        irtf.ScrollToCaret()
    End Sub

#End Region
End Class
