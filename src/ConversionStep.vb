' Base for a single conversion step: subclasses implement Execute, read oTextIn and leave their
' result in oTextOut and oState, while the driver passes text in through the interface's TextIN
' and reads TextOut and State back. Each step logs its work as rows of a step table it shares with
' the other steps, tagged with its own ID and number. ResetList clears its old rows before a run,
' and RecordStep appends new ones numbered by oCount. Changing oState raises StateChanged, so
' listeners can follow a step from Executing to Executed or Aborted.
Option Strict On
Option Explicit On

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl

Partial Friend MustInherit Class ConversionStep
    Implements IWADConversionStep

    ''' <summary>
    ''' Upper bound on passes of the repeat-until-no-match replacement loops in subclasses, so a
    ''' pattern whose replacement still matches stops after this many rounds.
    ''' </summary>
    Protected Const cEndlesslimit As Integer = 100

    Private mState As IWADConversion.EnumState
    ''' <summary>
    ''' Running number written to the NO column of each logged row; ResetList sets it back to zero,
    ''' and some subclasses advance it as well.
    ''' </summary>
    Protected oCount As Integer
    Friend oTraceSW As Diagnostics.TraceSwitch
    Protected oStepText As String
    Protected oStepNo As Integer
    Protected oStepId As String
    Protected odtaStepList As CONVERSIONLOG.CONVERSIONSTEPDataTable
    Protected odtvStepList As DataView
    Protected oTextIn As String
    Protected oTextOut As String

    Protected Property oState() As IWADConversion.EnumState
        Get
            Return mState
        End Get
        Set(ByVal Value As IWADConversion.EnumState)
            ' StateChanged fires only when the value actually differs, so setting Executing twice
            ' in a row notifies once.
            If mState <> Value Then
                mState = Value
                RaiseEvent StateChanged()
            End If
        End Set
    End Property 'oState

    Public Event StateChanged As IWADConversionStep.StateChangedEventHandler Implements IWADConversionStep.StateChanged

    Protected Sub Init(ByVal iNo As Integer, _
    ByVal iID As String, _
    ByVal idtasteps As CONVERSIONLOG.CONVERSIONSTEPDataTable, _
    ByVal iTraceSW As Diagnostics.TraceSwitch)
        odtaStepList = idtasteps
        oStepNo = iNo
        oStepId = iID
        ' The step text starts out as the ID; StepText and StepTextLong both return it.
        oStepText = iID
        oTraceSW = iTraceSW
    End Sub 'Init

    Friend MustOverride Function Execute() As Boolean Implements IWADConversionStep.Execute

    ''' <summary>
    ''' The interactive parse of the parse steps: a person fixes the input in frmConversionParse.
    ''' Returns the template that Continue loaded, whose text becomes the output, or Nothing after
    ''' Abort, which aborts the step.
    ''' </summary>
    Protected Function ExecuteManualAssistance(ByRef ioPane As frmConversionParse) As BExXMLServices.BExXMLDoc
        ' Clears this step's and later steps' log rows and sets Executing before the pane opens,
        ' so StateChanged listeners see the step as running while a person works in it.
        ResetList()
        Dim lTemplate As BExXMLServices.BExXMLDoc = frmConversionParse.ManualAssistance(oTextIn, ioPane)
        If lTemplate Is Nothing Then
            oTextOut = ""
            oState = IWADConversion.EnumState.Aborted
        Else
            oTextOut = lTemplate.ToIndentString
            oState = IWADConversion.EnumState.Executed
        End If
        Return lTemplate
    End Function

    Friend ReadOnly Property StepText() As String Implements IWADConversionStep.StepText
        Get
            Return oStepText
        End Get
    End Property 'StepText

    Friend ReadOnly Property StepTextLong() As String Implements IWADConversionStep.StepTextLong
        Get
            Return oStepText
        End Get
    End Property 'StepTextLong

    ''' <summary>
    ''' Makes a rerun start from a clean log. It drops this step's rows by ID and every row whose
    ''' STEPNO is at or above its own, because later steps worked on output that is about to change.
    ''' Example: with rows for steps 0 to 4, resetting step 2 keeps only the rows of steps 0 and 1.
    ''' </summary>
    Friend Sub ResetList()
        oCount = 0
        Dim lRows As DataRow() = odtaStepList.Select("STEPID= '" & oStepId & "'")
        Dim lRow As DataRow
        For Each lRow In lRows
            odtaStepList.Rows.Remove(lRow)
        Next
        lRows = odtaStepList.Select("STEPNO >= " & oStepNo.ToString())
        If Not lRows Is Nothing Then
            For Each lRow In lRows
                odtaStepList.Rows.Remove(lRow)
            Next
        End If
        ' Setting Executing here is what raises StateChanged at the start of each run.
        oState = IWADConversion.EnumState.Executing
    End Sub 'ResetList

    Public ReadOnly Property State() As IWADConversion.EnumState Implements IWADConversionStep.State
        Get
            Return oState
        End Get
    End Property 'State

    Public ReadOnly Property StepNO() As Integer Implements IWADConversionStep.StepNO
        Get
            Return oStepNo
        End Get
    End Property 'StepNO

    Public ReadOnly Property StepID() As String Implements IWADConversionStep.StepID
        Get
            Return oStepId
        End Get
    End Property 'StepID

    Public Property DtaStepList() As CONVERSIONLOG.CONVERSIONSTEPDataTable Implements IWADConversionStep.DtaStepList
        Get
            Return odtaStepList
        End Get
        Set(ByVal Value As CONVERSIONLOG.CONVERSIONSTEPDataTable)
            odtaStepList = Value
        End Set
    End Property 'DtaStepList

    Public Property DtvStepList() As DataView Implements IWADConversionStep.DtvStepList
        Get
            Return odtvStepList
        End Get
        Set(ByVal Value As DataView)
            odtvStepList = Value
        End Set
    End Property 'DtvStepList

    ''' <summary>
    ''' Private implementation reached only through IWADConversionStep; the driver sets the step's
    ''' input this way before calling Execute.
    ''' </summary>
    Private Property TextIN() As String Implements IWADConversionStep.TextIN
        Get
            Return oTextIn
        End Get
        Set(ByVal Value As String)
            oTextIn = Value
        End Set
    End Property 'TextIN

    Friend ReadOnly Property TextOut() As String Implements IWADConversionStep.TextOut
        Get
            Return oTextOut
        End Get
    End Property 'TextOut

    Protected Sub RecordStep(ByVal iTraceSW As Diagnostics.TraceSwitch, _
    ByVal iState As IWADConversionStep.EnumStepState, _
    ByVal iComment As String, _
    Optional ByVal iIndex As Integer = -1, _
    Optional ByVal iLine As Integer = -1, _
    Optional ByVal iPos As Integer = -1, _
    Optional ByVal ilen As Integer = -1, _
    Optional ByVal iPrior As String = "", _
    Optional ByVal iAfter As String = "", _
    Optional ByVal iMatchValue As String = "")

        ' Adds a row only when a trace switch is given and its level reaches Error. Below Verbose
        ' the full prior and after texts are blanked, so each row does not carry two copies of the
        ' document. The defaults of -1 and empty strings mark position fields the caller did not
        ' supply.
        If Not iTraceSW Is Nothing AndAlso iTraceSW.TraceError Then
            If Not iTraceSW.TraceVerbose Then
                iAfter = ""
                iPrior = ""
            End If
            Dim lRow As CONVERSIONLOG.CONVERSIONSTEPRow = odtaStepList.NewCONVERSIONSTEPRow()
            lRow.STEPID = oStepId
            lRow.STEPNO = oStepNo
            ' NO rises in logging order within a run, starting again after ResetList.
            oCount = oCount + 1
            lRow.NO = oCount
            lRow.APOS = iIndex
            lRow.LINE = iLine
            lRow.POS = iPos
            lRow.COMMENT = iComment
            lRow.STATE = iState.ToString()
            lRow.LEN = ilen
            lRow.MATCHVALUE = iMatchValue
            lRow.AFTER = iAfter
            lRow.PRIOR = iPrior
            odtaStepList.Rows.Add(lRow)
        End If
    End Sub 'RecordStep

End Class 'ConversionStep
