' Stand-in for the host program's backend connection (namespace com.sap.bi.et.Communication):
' the backend server cannot be had, so the factory is never connected and the RZX2 calls hand
' back empty results.
Imports System.Collections.ObjectModel

Namespace com.sap.bi.et.Communication

    ''' <summary>
    ''' The factory always reports no connection and hands out a new proxy on each read of RZX2; the
    ''' stylesheet call sets only the function name and return code 0, leaving the nine parts and
    ''' messages as passed, while the template call gives empty text and return code 0 and leaves
    ''' the passed tables untouched.
    ''' </summary>
    Public Class BICS_PROV_T_MESSAGE
    End Class

    Public Class CommunicationFactory
        Public Shared ReadOnly Property Connected() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property RZX2() As RZX2.RZX2Proxy
            Get
                Return New RZX2.RZX2Proxy()
            End Get
        End Property
    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RZX2

    Public Class RZX2Proxy
        ''' <summary>
        ''' Without a backend no stylesheet part comes back.
        ''' </summary>
        Public Sub RZX2_MIG3X70_DATA_GET(ByRef iXslt1 As String, ByRef iXslt2 As String, ByRef iXslt3 As String, ByRef iXslt4 As String, ByRef iXslt5 As String, ByRef iXslt6 As String, ByRef iXslt7 As String, ByRef iXslt8 As String, ByRef iXslt9 As String, ByRef iFunction As String, ByRef iReturnCode As Integer, ByRef iMessages As BICS_PROV_T_MESSAGE)
            iFunction = "RZX2_MIG3X70_DATA_GET"
            iReturnCode = 0
        End Sub

        Public Sub RZX2_TEMPLATE_GET_CreateTables(ByRef iParams As RSZW_IPAR_TMPLGETTable, ByRef iTemplate As RSZW_TEMPLATETable, ByRef iBlobData As RSZW_BLOBDATATable, ByRef iBlobInfo As RSZW_BLOBINFOTable, ByRef iItem As RSZW_ITEMTable, ByRef iItemAttr As RSZW_ITEMATTRTable, ByRef iItemBlobData As RSZW_BLOBDATATable, ByRef iItemBlobInfo As RSZW_BLOBINFOTable, ByRef iExportParams As RSZW_EPAR_TMPLGETTable)
            iParams = New RSZW_IPAR_TMPLGETTable()
            iTemplate = New RSZW_TEMPLATETable()
            iBlobData = New RSZW_BLOBDATATable()
            iBlobInfo = New RSZW_BLOBINFOTable()
            iItem = New RSZW_ITEMTable()
            iItemAttr = New RSZW_ITEMATTRTable()
            iItemBlobData = New RSZW_BLOBDATATable()
            iItemBlobInfo = New RSZW_BLOBINFOTable()
            iExportParams = New RSZW_EPAR_TMPLGETTable()
        End Sub

        ''' <summary>
        ''' Without a backend the template is empty and the tables stay empty.
        ''' </summary>
        Public Sub RZX2_TEMPLATE_GET(ByRef iReturnCode As Integer, ByRef iTemplateText As String, ByRef iParams As RSZW_IPAR_TMPLGETTable, ByRef iTemplate As RSZW_TEMPLATETable, ByRef iBlobData As RSZW_BLOBDATATable, ByRef iBlobInfo As RSZW_BLOBINFOTable, ByRef iItem As RSZW_ITEMTable, ByRef iItemAttr As RSZW_ITEMATTRTable, ByRef iItemBlobData As RSZW_BLOBDATATable, ByRef iItemBlobInfo As RSZW_BLOBINFOTable, ByRef iExportParams As RSZW_EPAR_TMPLGETTable)
            iReturnCode = 0
            iTemplateText = String.Empty
        End Sub
    End Class

    Public Class RSZW_IPAR_TMPLGET
        Public TMPLID As String
    End Class

    Public Class RSZW_BLOBINFO
        Public BLOBID As String
        Public BLOBLEN As Integer
    End Class

    Public Class RSZW_BLOBDATA
        Public LINE As Byte()
    End Class

    Public Class RSZW_ITEM
        Public ITEMID As String
        Public REN_NAME As String
    End Class

    Public Class RSZW_IPAR_TMPLGETTable
        Inherits Collection(Of RSZW_IPAR_TMPLGET)
    End Class

    Public Class RSZW_BLOBINFOTable
        Inherits Collection(Of RSZW_BLOBINFO)
    End Class

    Public Class RSZW_BLOBDATATable
        Inherits Collection(Of RSZW_BLOBDATA)
    End Class

    Public Class RSZW_ITEMTable
        Inherits Collection(Of RSZW_ITEM)
    End Class

    Public Class RSZW_TEMPLATETable
    End Class

    Public Class RSZW_ITEMATTRTable
    End Class

    Public Class RSZW_EPAR_TMPLGETTable
    End Class

End Namespace
