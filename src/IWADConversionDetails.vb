' Extends the conversion contract with access to its individual steps, each with its own input,
' output, state and descriptive texts, plus step logs held in CONVERSIONLOG data tables and trace
' settings. IWADConversionStep describes a single step that runs through Execute and signals
' changes of its State with StateChanged.
Option Strict On


Public Interface IWADConversionDetails
    Inherits IWADConversion

    ReadOnly Property ConvStep(ByVal i As Integer) As IWADConversionStep
    ReadOnly Property NoSteps() As Integer
    ReadOnly Property DtaStepList() As CONVERSIONLOG.CONVERSIONSTEPDataTable
    ReadOnly Property DtvStepList() As DataView
    ReadOnly Property DtaConversionSummary() As CONVERSIONLOG.CONVERSIONSUMMARYDataTable
    Function ExecuteStep(ByVal i As Integer) As Boolean
    Property TextInStep(ByVal i As Integer) As String
    ReadOnly Property TextOutStep(ByVal index As Integer) As String
    ReadOnly Property StepText(ByVal index As Integer) As String
    ReadOnly Property StepTextLong(ByVal index As Integer) As String
    Sub RaiseStatusBar(ByVal iMsg As String)

    Property TraceSW() As System.Diagnostics.TraceSwitch
    Sub CreateTraceDir()
    Property TraceDir() As String
End Interface

Public Interface IWADConversionStep

#Region "enums"
    ''' <summary>
    ''' NotExecuted is -1, and the remaining values rise with severity from OK at 0 to Fatal at 3.
    ''' </summary>
    Enum EnumStepState
        NotExecuted = -1
        OK = 0
        Warning = 1
        Critical = 2
        Fatal = 3
    End Enum

    Property TextIN() As String

    ''' <summary>
    ''' Settable on a step, while IWADConversionDetails exposes the same table type read-only.
    ''' </summary>
    Property DtaStepList() As CONVERSIONLOG.CONVERSIONSTEPDataTable
    Property DtvStepList() As DataView

#End Region

#Region "properties"

    ReadOnly Property StepID() As String
    ReadOnly Property StepNO() As Integer
    ReadOnly Property State() As IWADConversion.EnumState
    ReadOnly Property TextOut() As String
    ReadOnly Property StepText() As String
    ReadOnly Property StepTextLong() As String
    Function Execute() As Boolean

#End Region

#Region "events"
    ''' <summary>
    ''' Carries no arguments, so handlers read State to learn the new value.
    ''' </summary>
    Event StateChanged()
#End Region

End Interface
