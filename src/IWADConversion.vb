' Declares the contract for one text conversion: input is set through TextIN, Convert runs it and
' returns an EnumConversionResult, the output is read from TextOut, and progress messages go out
' through the StatusBar event.
Option Strict On

Public Interface IWADConversion

#Region "enums"

    Enum EnumState
        Initial
        Executed
        Rewound
        Aborted
        Executing

    End Enum

    ''' <summary>
    ''' Values below zero mark PartialSuccess, Aborted and Cancelled, and Initial is zero.
    ''' </summary>
    Enum EnumConversionResult
        Initial = 0
        Warnings = 3
        Success = 4
        PartialSuccess = -2
        Aborted = -1
        Cancelled = -3
    End Enum

#End Region

#Region "properties"
    Property ConversionLabel() As String
    Property ConversionTechname() As String

    Property TextIN() As String
    ReadOnly Property TextOut() As String
    WriteOnly Property Silent() As Boolean
#End Region

#Region "methods"
    Function Convert() As EnumConversionResult
    ' same as rewind
    Sub Reset()

#End Region

#Region "events"
    Event StatusBar(ByVal iMsg As String)
#End Region

End Interface
