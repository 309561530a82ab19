' Drives a fixed sequence of conversion steps over one text: a subclass fills oOrderSteps and
' oTypes, InitArrays sizes the caches, and setting TextIN normalizes the input and resets the run.
' Convert walks oOrderSteps; GetConvStep creates each step on demand through reflection, and
' DoExec runs it, passing the current text in and taking the step's output as the new current
' text. All steps share one step-log table and one trace switch owned here, and a DataView over
' that table is refiltered to the last step run. Shared members collect library item names across
' instances until they are read.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Data

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl

Public MustInherit Class Converter
    Implements IWADConversion
    Implements IWADConversionDetails


#Region " Module Level Decls "

    ''' <summary>
    ''' Shared by all converters: item name to technical name, filled by AddLibraryItem and handed
    ''' out by GetLibraryItems.
    ''' </summary>
    Private Shared lLibraryHashtable As Collections.Hashtable

    ''' <summary>
    ''' Set once the table has been handed out; the next AddLibraryItem then starts a fresh table
    ''' instead of adding to the one the caller holds.
    ''' </summary>
    Private Shared lReceived As Boolean
    Private Shared pContainsRWI As Boolean

    Public Shared Property ContainsRWI() As Boolean
        Get
            Return pContainsRWI
        End Get
        Set(ByVal Value As Boolean)
            pContainsRWI = Value
        End Set
    End Property

    Public Shared Sub AddLibraryItem(ByVal iItemName As String, ByVal iRwiTechnicalName As String)
        Log.Debug.Assert(iItemName IsNot Nothing, "No information provided", "")
        Log.Debug.Assert(iItemName IsNot String.Empty, "No information provided", "")
        Log.Debug.Assert(iRwiTechnicalName IsNot Nothing, "No information provided", "")
        Log.Debug.Assert(iRwiTechnicalName IsNot String.Empty, "No information provided", "")


        ' Example: Add A, Add B, then Get returns a table with A and B; a later Add C builds a new
        ' table holding only C, while the caller keeps the old one. Hashtable.Add throws on a name
        ' already present in the current table.
        If lLibraryHashtable Is Nothing OrElse lReceived Then
            lLibraryHashtable = New Collections.Hashtable
            lReceived = False
        End If

        lLibraryHashtable.Add(iItemName, iRwiTechnicalName)

    End Sub

    Public Shared Function GetLibraryItems() As Collections.Hashtable
        'Return the current hashtable, and then discard it
        lReceived = True
        Return lLibraryHashtable

    End Function

    Protected oConversionLabel As String
    Protected oConversionTechname As String
    Protected oSilent As Boolean = False

    Friend oView As WADctlConversionVerbose

#End Region 'Module Level Decls

#Region " Initialization and Construction "

    Protected Sub New(ByVal iLabel As String, ByVal iTechName As String)
        ConversionLabel = iLabel
        ConversionTechname = iTechName
        Me.odtaCONVERSIONSUMMARY = New CONVERSIONLOG.CONVERSIONSUMMARYDataTable
        Me.odtvCONVERSIONSTEPS = New DataView
        CType(Me.odtvCONVERSIONSTEPS, System.ComponentModel.ISupportInitialize).BeginInit()
        ' oDtaCONVERSIONSTEPS is created by its field initializer, which runs before this body, so
        ' the view binds to the shared step table and not to Nothing.
        Me.odtvCONVERSIONSTEPS.Table = Me.oDtaCONVERSIONSTEPS
        CType(Me.odtvCONVERSIONSTEPS, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub 'New

    ''' <summary>
    ''' Must run after the subclass sets oOrderSteps. GetConvStep indexes both arrays by step
    ''' number, so each number used must be below oOrderSteps.Length.
    ''' </summary>
    Protected Sub InitArrays()
        oStepDetailForms = DirectCast(Array.CreateInstance(GetType(FrmConversionStepDetail), oOrderSteps.Length), FrmConversionStepDetail())
        oSteps = DirectCast(Array.CreateInstance(GetType(IWADConversionStep), oOrderSteps.Length), IWADConversionStep())
    End Sub 'InitArrays

#End Region 'Initialization and Construction

#Region " Configuration Properties "

    Public Property ConversionLabel() As String Implements IWADConversion.ConversionLabel
        Get
            Return oConversionLabel
        End Get
        Set(ByVal Value As String)
            oConversionLabel = Value
        End Set
    End Property 'ConversionLabel

    Public Property ConversionTechname() As String Implements IWADConversion.ConversionTechname
        Get
            Return oConversionTechname
        End Get
        Set(ByVal Value As String)
            oConversionTechname = Value
        End Set
    End Property 'ConversionTechname


    Public WriteOnly Property Silent() As Boolean Implements IWADConversion.Silent
        Set(ByVal Value As Boolean)
            oSilent = Value
            ' Requires TraceSW to be set first. Not silent gives Info, so DoExec also writes each
            ' step's output to a trace file. Silent gives Error, so RecordStep still logs rows,
            ' but without prior and after texts, and no files are written.
            If Not oSilent Then
                Me.oTraceSW.Level = Diagnostics.TraceLevel.Info
            Else
                Me.oTraceSW.Level = Diagnostics.TraceLevel.Error
            End If
        End Set
    End Property 'Silent

    Friend WriteOnly Property View() As WADctlConversionVerbose
        Set(ByVal Value As WADctlConversionVerbose)
            oView = Value
        End Set
    End Property 'View

#End Region 'Configuration Properties

#Region " Data Properties "

    Private oTextIn As String
    Protected oCurrText As String
    Public Property TextIN() As String Implements IWADConversion.TextIN
        Get
            Return oTextIn
        End Get
        Set(ByVal Value As String)

            ' Line breaks are unified first, so step patterns and line/position results see only
            ' LF; for example "a" CR LF "b" becomes "a" LF "b".
            oTextIn = Value.Replace(vbCrLf, vbLf)

            oCurrText = oTextIn
            ' Reset makes the next run start from the new text with a fresh step sequence.
            Me.Reset()

        End Set
    End Property 'TextIN

    ''' <summary>
    ''' Holds the output of the last step run, or the input when nothing has run since TextIN was
    ''' set.
    ''' </summary>
    Public ReadOnly Property TextOut() As String Implements IWADConversion.TextOut
        Get
            Return oCurrText
        End Get
    End Property 'TextOut

    Friend WithEvents odtvCONVERSIONSTEPS As DataView
    Public ReadOnly Property DtvStepList() As DataView Implements IWADConversionDetails.DtvStepList
        Get
            Return Me.odtvCONVERSIONSTEPS
        End Get
    End Property

    Public ReadOnly Property DtaConversionSummary() As CONVERSIONLOG.CONVERSIONSUMMARYDataTable _
    Implements IWADConversionDetails.DtaConversionSummary
        Get
            Return Me.odtaCONVERSIONSUMMARY
        End Get
    End Property 'DtaConversionSummary


    Protected odtaCONVERSIONSUMMARY As CONVERSIONLOG.CONVERSIONSUMMARYDataTable


    Protected oDtaCONVERSIONSTEPS As New CONVERSIONLOG.CONVERSIONSTEPDataTable
    Public ReadOnly Property DtaStepList() As CONVERSIONLOG.CONVERSIONSTEPDataTable Implements IWADConversionDetails.DtaStepList
        Get
            Return Me.oDtaCONVERSIONSTEPS
        End Get
    End Property 'DtaStepList

#End Region 'Data Properties

#Region " Convert "

    Public Overridable Function Convert() As IWADConversion.EnumConversionResult _
    Implements IWADConversion.Convert

        Dim bOK As Boolean = True

        ' Once a step fails, bOK stays False and the remaining steps are skipped. Example: with
        ' order {0,1,2} and step 1 aborting, steps 0 and 1 run, the result is Aborted, and TextOut
        ' holds step 1's output.
        For Each liStep As Integer In Me.oOrderSteps
            If bOK Then
                bOK = ExecuteStep(liStep)
            End If

        Next 'liStep

        ' With no steps the input passes through unchanged and the result is Success.
        If Me.oOrderSteps.Length = 0 Then
            Me.oCurrText = Me.TextIN
        End If

        If Not bOK Then
            Return IWADConversion.EnumConversionResult.Aborted
        Else
            Return IWADConversion.EnumConversionResult.Success
        End If

    End Function 'Convert


    Friend Overridable Function ExecuteStep(ByVal iNo As Integer) As Boolean
        Dim lStep As ConversionStep = Nothing
        lStep = DirectCast(Me.GetConvStep(iNo), ConversionStep)

        DoExec(lStep)

        'for debugging
        Dim liTmp As Integer = iNo

        ' A step number without a step counts as success; otherwise only Executed does. If DoExec
        ' returned without running the step, the result reflects the state the step already had.
        Return (lStep Is Nothing OrElse lStep.State = IWADConversion.EnumState.Executed)

    End Function 'ExecuteStep

    Private Function executeStepIwadDetails(ByVal iNo As Integer) As Boolean Implements IWADConversionDetails.ExecuteStep
        Return Me.ExecuteStep(iNo)
    End Function

    Public Sub Reset() Implements IWADConversion.Reset
        ' An oLastNo of 0 is the reference for the sequence check in DoExec.
        oCurrText = Me.TextIN
        oLastNo = 0
        oLastState = IWADConversion.EnumState.Initial
    End Sub 'Reset

#End Region 'Convert

#Region " Members for Details View "

    Protected oOrderSteps() As Integer
    Protected oTypes() As Type
    Protected Friend oSteps() As IWADConversionStep
    Protected Friend oStepDetailForms() As FrmConversionStepDetail

    ''' <summary>
    ''' Starts at -1, which DoExec takes as a sign that Reset has not yet run, and calls it on first
    ''' use.
    ''' </summary>
    Protected oLastNo As Integer = -1
    Protected oLastState As IWADConversion.EnumState = IWADConversion.EnumState.Executed

    ''' <summary>
    ''' Runs one step against the current text. The order matters: the input is set before Execute,
    ''' the view filter is set after it so the view shows the rows just logged, and oCurrText is
    ''' replaced last so the next step receives this step's output.
    ''' </summary>
    Protected Sub DoExec(ByVal u As IWADConversionStep)
        If u Is Nothing Then
            Exit Sub
        End If

        If Me.oLastNo = -1 Then
            Me.Reset()
        End If

        ' Outside batch tracing, asks before running a step that does not directly follow the last
        ' one run. For example, after step 2, running step 4 prompts, and any answer but Yes
        ' leaves state and text untouched.
        If Me.oLastNo >= 0 AndAlso ((Me.oLastNo + 1) <> u.StepNO) AndAlso Not BExTrace.TrcBatch.TraceError Then
            If Message.MsgBox(" Last Step <> Previous Step, Continue anyway? ", MsgBoxStyle.YesNoCancel, Nothing) _
            <> MsgBoxResult.Yes Then
                Exit Sub
            End If

        End If

        u.TextIN = oCurrText

        u.Execute()

        oLastState = u.State

        Me.RaiseStatusBar(String.Concat("Stepid ", u.StepID, " = ", u.State.ToString))

        ' Shows only this step's rows, in the order they were logged.
        Me.odtvCONVERSIONSTEPS.RowFilter = String.Concat("STEPID='", u.StepID, "'")
        Me.odtvCONVERSIONSTEPS.Sort = "NO"

        If Me.TraceSW.TraceInfo Then
            ' The trace directory is created once, named after the first step traced, and reused
            ' for later steps.
            If Me.TraceDir = String.Empty Then
                Me.TraceDir = BExFileServices.GetUniqueTraceDir(u.StepID)
            End If

            ' TraceDir and the file name are joined with no separator added; the file part is
            ' "out_", the step ID, "_", the step number and ".txt", e.g. out_JSPCOMMENTS_3.txt.
            BExFileServices.StringToFile(String.Concat(TraceDir, _
                                              "out_", u.StepID, _
                                               "_", CStr(u.StepNO), ".txt"), u.TextOut)

        End If

        Me.oLastNo = u.StepNO

        Me.oCurrText = u.TextOut

    End Sub 'DoExec 

    Public Event StatusBar(ByVal iMsg As String) Implements IWADConversion.StatusBar
    Friend Sub RaiseStatusBar(ByVal iMsg As String)
        RaiseEvent StatusBar(iMsg)
    End Sub

    Private Sub RaiseStatusBarIwadDetails(ByVal iMsg As String) Implements IWADConversionDetails.RaiseStatusBar
        RaiseStatusBar(iMsg)
    End Sub


#End Region 'Members for Details View

#Region " Internal Details View "

    ''' <summary>
    ''' Creates each step lazily and caches it in oSteps, so a step keeps its state and log counter
    ''' between calls. The type comes from oTypes at the step number. The lookup asks for a
    ''' non-public instance constructor declared on that type taking (Integer,
    ''' CONVERSIONSTEPDataTable, TraceSwitch), and each step receives the same shared table and
    ''' trace switch. A number outside oOrderSteps or beyond oTypes is reported as a missing step.
    ''' </summary>
    Protected Overridable Function GetConvStep(ByVal iNo As Integer) As IWADConversionStep
        Dim lSt As ConversionStep
        lSt = Nothing

        If iNo >= 0 AndAlso Array.IndexOf(Me.oOrderSteps, iNo) <> -1 AndAlso Me.oTypes.Length > iNo Then
            If Me.oSteps(iNo) Is Nothing Then
                Dim loConstructor As System.Reflection.ConstructorInfo
                loConstructor = Me.oTypes(iNo).GetConstructor(Reflection.BindingFlags.NonPublic Or _
                    Reflection.BindingFlags.DeclaredOnly Or _
                    Reflection.BindingFlags.Instance Or _
                    Reflection.BindingFlags.OptionalParamBinding, Type.DefaultBinder, _
                    Reflection.CallingConventions.Standard, _
                    New Type() {GetType(Integer), _
                                GetType(CONVERSIONLOG.CONVERSIONSTEPDataTable), _
                                GetType(Diagnostics.TraceSwitch)}, _
                    New Reflection.ParameterModifier() {})

                Me.oSteps(iNo) = DirectCast(loConstructor.Invoke(New Object() _
                {iNo, Me.oDtaCONVERSIONSTEPS, Me.oTraceSW}), IWADConversionStep)
            End If
        Else
            Log.Debug.Assert(False, "Missing Conversion step", "")
            Log.Push(Log.Level.Warning, "$ Missing Conversion Step!", Nothing)
        End If

        lSt = DirectCast(Me.oSteps(iNo), ConversionStep)
        Return lSt

    End Function 'Get ConvStep

    Public ReadOnly Property ConvStep(ByVal i As Integer) As IWADConversionStep Implements IWADConversionDetails.ConvStep
        Get
            Return Me.GetConvStep(i)
        End Get
    End Property 'ConvStep

    Protected Sub CreateTraceDir()
        Me.TraceDir = BExFileServices.GetUniqueTraceDir(Me.oConversionTechname)
    End Sub

    Private Sub CreateTraceDirIwadDetails() Implements IWADConversionDetails.CreateTraceDir
        Me.CreateTraceDir()
    End Sub

    Protected oTraceSW As Diagnostics.TraceSwitch
    Public Property TraceSW() As Diagnostics.TraceSwitch Implements IWADConversionDetails.TraceSW
        Get
            Return Me.oTraceSW
        End Get
        Set(ByVal Value As Diagnostics.TraceSwitch)
            Me.oTraceSW = Value
        End Set
    End Property 'TraceSW

    Protected oTraceDir As String
    Public Property TraceDir() As String Implements IWADConversionDetails.TraceDir
        Get
            Return Me.oTraceDir
        End Get
        Set(ByVal Value As String)
            Me.oTraceDir = Value
        End Set
    End Property 'TraceDir

#End Region 'Internal Details View

#Region " Private Methods "

    Public Property TextInStep(ByVal i As Integer) As String Implements IWADConversionDetails.TextInStep

        Get

            ' This and the other per-step accessors below go through GetConvStep, so reading one
            ' creates the step if it does not exist yet.
            Return Me.GetConvStep(i).TextIN

        End Get

        Set(ByVal Value As String)

            Me.GetConvStep(i).TextIN = Value

        End Set

    End Property 'TextInStep

    Private ReadOnly Property TextOutStep(ByVal index As Integer) As String Implements IWADConversionDetails.TextOutStep

        Get

            Return Me.GetConvStep(index).TextOut

        End Get

    End Property 'TextOutStep


    Private ReadOnly Property StepText(ByVal index As Integer) As String Implements IWADConversionDetails.StepText

        Get

            Return Me.GetConvStep(index).StepText

        End Get

    End Property 'StepText

    Private ReadOnly Property StepTextLong(ByVal index As Integer) As String Implements IWADConversionDetails.StepTextLong

        Get

            Return Me.GetConvStep(index).StepTextLong

        End Get

    End Property 'StepTextLong

    Public ReadOnly Property NoSteps() As Integer Implements IWADConversionDetails.NoSteps

        Get

            ' Counts the steps in the run order, not the types in oTypes.
            Return Me.oOrderSteps.Length

        End Get

    End Property 'NoSteps

#End Region 'Private Methods


End Class 'Converter
