' Defines the export converter, which runs ConversionStepXSLT and then ConversionStepEntityMap
' over the running text. oOrderSteps gives them the numbers 0 and 1, and oTypes lists the two step
' classes in the same order before InitArrays is called. The result is read as plain text from
' TextOut; XDocOut is always Nothing, and TextPriorParser reports a debug failure.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExTrace

Namespace T2JSP11
    Public Class T2JSP11ConverterOut10
        Inherits Converter
        ''' <summary>
        ''' Numbering starts at 0 here. With oLastNo at -1 for a fresh run, step 0 then step 1
        ''' passes the sequence check in DoExec.
        ''' </summary>
        Enum EnumSteps
            XSLT = 0
            ENTITYMAP = 1
        End Enum


        Private mfrmENTITYMAP As FrmConversionStepDetail
        Public mHashJSPPREFIXES As Hashtable

        Public Sub New()
            MyBase.NEW("Template BISP to JSP11 Conversion  1.0", "CONVERTEROUT10")
            oOrderSteps = New Integer() {EnumSteps.XSLT, _
                                         EnumSteps.ENTITYMAP}

            oTypes = New Type() {GetType(ConversionStepXSLT), GetType(ConversionStepEntityMap)}

            oTraceSW = New TraceSwitch("WADT2JSP11Conversion", "Wad T2JSP11Conversion10 ")
            InitArrays()

        End Sub


        Public ReadOnly Property TextOut() As String
            Get
                Return oCurrText
            End Get
        End Property
        Public ReadOnly Property XDocOut() As BExXMLServices.BExXMLDoc
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property TextPriorParser() As String
            Get
                Log.Debug.Fail("Not Relevant", "")
            End Get
        End Property
        ''' <summary>
        ''' Runs one step on the running text and makes its output the new running text. With
        ''' oLastNo = 0 after the XSLT step, step 1 runs without a prompt, while running step 0
        ''' again asks whether to continue because 0 + 1 &lt;&gt; 0.
        ''' </summary>
        Private Sub DoExecxx(ByVal u As IWADConversionStep)
            If u Is Nothing Then Return
            If oLastNo = -1 Then Reset()
            If oLastNo >= 0 AndAlso oLastNo + 1 <> u.StepNO Then
                If Not TrcBatch.TraceError AndAlso MsgBox(" Last Step <> Previous Step, Continue anyway? ", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                    Return
                End If
            End If

            u.TextIN = oCurrText
            u.Execute()

            oLastState = u.State
            RaiseStatusBar("Stepid " & u.StepID & " = " & u.State.ToString)
            odtvCONVERSIONSTEPS.RowFilter = "STEPID='" & u.StepID & "'"
            odtvCONVERSIONSTEPS.Sort = "NO"
            oLastNo = u.StepNO
            oCurrText = u.TextOut

        End Sub


    End Class

End Namespace
