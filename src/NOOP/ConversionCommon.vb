' Provides two placeholder converters that have no steps. Both set empty step and type lists
' before InitArrays, so neither runs any step code. NOOPConverter10 returns the running text
' unchanged through TextOut, while NIYConverter10 overrides Convert to show a message and report
' Aborted. In both, XDocOut is always Nothing and TextPriorParser reports a debug failure.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports System
Imports com.sap.bi.et.common.BExTrace

Namespace NOOP
    ''' <summary>
    ''' Conversion has no Operation
    ''' </summary>
    ''' <remarks>Usefull for Development</remarks>
    Public Class NOOPConverter10
        Inherits Converter
        Enum EnumSteps
            NOOP = 1
            NOOPNONE = 111
        End Enum

        Public Sub New()
            MyBase.NEW("NOOP No Operation", "NOOPCONVERTER10")
            oOrderSteps = New Integer() {}

            oTypes = New Type() {}

            oTraceSW = New TraceSwitch("WADNOOPConversion", "Wad Dummy Conversion")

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
        ''' <summary>
        ''' Log.Debug.Fail is called and no value is returned, so the property yields Nothing, the
        ''' default for a String.
        ''' </summary>
        Public ReadOnly Property TextPriorParser() As String
            Get


                Log.Debug.Fail("Not Relevant", "")
            End Get
        End Property




    End Class
End Namespace

Namespace NIY
    ''' <summary>
    ''' Conversion is Not Implemented Yet
    ''' </summary>
    ''' <remarks>Has to be expanded per Stepbasis</remarks>
    Public Class NIYConverter10
        Inherits Converter
        Enum EnumSteps
            NIY = 1
            NOOP = 111
        End Enum
        Public Sub New()
            MyBase.NEW("NOOP No Operation", "CONVERTER10")
            oOrderSteps = New Integer() {}

            oTypes = New Type() {}

            oTraceSW = New TraceSwitch("WADNOOPConversion", "Wad Dummy Conversion")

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
        ''' Skips the base conversion entirely. The user sees a message box and the result is
        ''' Aborted, with no TrcBatch check made here, so the box appears in batch mode too.
        ''' </summary>
        Public Overrides Function Convert() As IWADConversion.EnumConversionResult
            MsgBox("This Conversion is not Implemented Yet and will therefore fail now!", MsgBoxStyle.OkOnly, "NIY")
            Return IWADConversion.EnumConversionResult.Aborted
        End Function


    End Class
End Namespace
