' Maps each enum value to a converter type by array position, builds one shared converter per type
' on first request and runs text through it. OutputConvert fetches the cached instance, locks it,
' then resets it, sets the input, converts and reads the output.
Imports com.sap.bi.et.wad.conv.NIY
Imports com.sap.bi.et.wad.conv.T2JSP11
Imports com.sap.bi.et.wad.conv.NOOP
Public Class WADConverterFactory

    ''' <summary>
    ''' One static instance of every Converter to be managed here...
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumWADOutputConversions As Integer
        NOOP = 0
        T2JSP11 ' 1
        NIY '2
    End Enum


    ''' <summary>
    ''' Array position equals the enum's integer value, so T2JSP11 (1) selects
    ''' T2JSP11ConverterOut10; both lists must keep the same order.
    ''' </summary>
    Private Shared smOutputConverterTypes() As Type = New Type() {GetType(NOOPConverter10), GetType(T2JSP11ConverterOut10), GetType(NIYConverter10)}
    ''' <summary>
    ''' Starts all Nothing and has the same length as the type list.
    ''' </summary>
    Private Shared smOutputConverters() As IWADConversion = CType(Array.CreateInstance(GetType(IWADConversion), smOutputConverterTypes.Length), IWADConversion())
    Public Shared Function [GetDefaultOutputConverter](ByVal iType As EnumWADOutputConversions) As IWADConversion
        Dim index As Integer = CType(iType, Integer)
        If smOutputConverters(index) Is Nothing Then
            smOutputConverters(index) = CreateConverter(iType)
        End If
        Return smOutputConverters(index)
    End Function
    Private Shared Function CreateConverter(ByVal iType As EnumWADOutputConversions) As IWADConversion
        Dim index As Integer = CType(iType, Integer)
        ' Values outside the type list give Nothing instead of a converter.
        If index >= 0 AndAlso smOutputConverterTypes.Length > index Then
            Dim myConvertertype As Type
            myConvertertype = smOutputConverterTypes(index)
            ' Each listed type needs a public parameterless constructor.
            Return CType(myConvertertype.GetConstructor(Type.EmptyTypes).Invoke(New Object() {}), IWADConversion)
        End If
        Return Nothing
    End Function

    Public Shared Function OutputConvert(ByVal iType As EnumWADOutputConversions, ByVal iStrIn As String, ByRef eStrOut As String) As Boolean
        Dim myConverter As IWADConversion
        myConverter = GetDefaultOutputConverter(iType)
        ' The instance is shared by all callers, so the lock lets them use it one at a time.
        SyncLock myConverter
            myConverter.Reset()
            myConverter.TextIN = iStrIn
            If myConverter.Convert() <> IWADConversion.EnumConversionResult.Success Then
                ' On failure eStrOut keeps whatever the caller passed in.
                Return False
            End If
            eStrOut = myConverter.TextOut
        End SyncLock
        Return True
    End Function
End Class
