Option Strict On

''' <summary>
''' The step log: one CONVERSIONSTEP row per match or event that a step records, shared by the
''' converter, its steps and the views bound to it.
''' </summary>
<Serializable()> _
Public Class CONVERSIONLOG
    Inherits DataSet

    ''' <summary>
    ''' Read by T32T's InsertRoot: while it is set, InsertRoot shows no message box. Nothing sets it.
    ''' </summary>
    Public Shared ReadOnly FromF As Boolean

    ''' <summary>
    ''' The step table itself; the CONVERSIONSTEP property hands out this same instance, so rows
    ''' added through it belong to this DataSet.
    ''' </summary>
    Private ReadOnly mCONVERSIONSTEP As New CONVERSIONSTEPDataTable
    ''' <summary>
    ''' Only the table name is set by its constructor, so this table has no columns and starts with
    ''' no rows.
    ''' </summary>
    Private ReadOnly mCONVERSIONSUMMARY As New CONVERSIONSUMMARYDataTable

    ''' <summary>
    ''' Both tables are created per instance, so two CONVERSIONLOG objects never share rows. Adding
    ''' them here lets callers find them in Tables by the names CONVERSIONSTEP and
    ''' CONVERSIONSUMMARY.
    ''' </summary>
    Public Sub New()
        Me.DataSetName = "CONVERSIONLOG"
        Me.Tables.Add(mCONVERSIONSTEP)
        Me.Tables.Add(mCONVERSIONSUMMARY)
    End Sub

    Public ReadOnly Property CONVERSIONSTEP() As CONVERSIONSTEPDataTable
        Get
            Return mCONVERSIONSTEP
        End Get
    End Property

    ''' <summary>
    ''' Typed table for the step log. It creates CONVERSIONSTEPRow objects through the two overrides
    ''' below.
    ''' </summary>
    Public Class CONVERSIONSTEPDataTable
        Inherits DataTable

        ''' <summary>
        ''' The order of adding fixes the column ordinals: the six text columns are 0 to 5 (STEPID
        ''' to PRIOR) and the six integer columns are 6 to 11 (STEPNO to LEN). No column has a
        ''' default value, so a new row holds DBNull in every cell until it is set.
        ''' </summary>
        Public Sub New()
            MyBase.New("CONVERSIONSTEP")
            For Each lName As String In New String() {"STEPID", "COMMENT", "STATE", "MATCHVALUE", "AFTER", "PRIOR"}
                Me.Columns.Add(lName, GetType(String))
            Next
            For Each lName As String In New String() {"STEPNO", "NO", "APOS", "LINE", "POS", "LEN"}
                Me.Columns.Add(lName, GetType(Integer))
            Next
        End Sub

        ''' <summary>
        ''' NewRow builds its row through NewRowFromBuilder, which is why the DirectCast holds. The
        ''' row stays detached until the caller adds it to Rows.
        ''' </summary>
        Public Function NewCONVERSIONSTEPRow() As CONVERSIONSTEPRow
            Return DirectCast(Me.NewRow(), CONVERSIONSTEPRow)
        End Function

        ''' <summary>
        ''' DataTable calls this for every row it makes, including rows created while loading data,
        ''' so every row in this table is a CONVERSIONSTEPRow.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New CONVERSIONSTEPRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(CONVERSIONSTEPRow)
        End Function
    End Class

    Public Class CONVERSIONSTEPRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' TryCast turns a DBNull cell into Nothing instead of throwing, so the text getters return
        ''' Nothing for a column that was never set.
        ''' </summary>
        Private Function Text(ByVal iColumn As String) As String
            Return TryCast(Me(iColumn), String)
        End Function

        Public Property STEPID() As String
            Get
                Return Text("STEPID")
            End Get
            Set(ByVal Value As String)
                Me("STEPID") = Value
            End Set
        End Property

        Public Property STEPNO() As Integer
            Get
                ' CInt cannot convert DBNull, so reading an integer property of a row whose cell
                ' was never set throws InvalidCastException. This holds for STEPNO, NO, APOS,
                ' LINE, POS and LEN alike.
                Return CInt(Me("STEPNO"))
            End Get
            Set(ByVal Value As Integer)
                Me("STEPNO") = Value
            End Set
        End Property

        Public Property NO() As Integer
            Get
                Return CInt(Me("NO"))
            End Get
            Set(ByVal Value As Integer)
                Me("NO") = Value
            End Set
        End Property

        Public Property APOS() As Integer
            Get
                Return CInt(Me("APOS"))
            End Get
            Set(ByVal Value As Integer)
                Me("APOS") = Value
            End Set
        End Property

        Public Property LINE() As Integer
            Get
                Return CInt(Me("LINE"))
            End Get
            Set(ByVal Value As Integer)
                Me("LINE") = Value
            End Set
        End Property

        Public Property POS() As Integer
            Get
                Return CInt(Me("POS"))
            End Get
            Set(ByVal Value As Integer)
                Me("POS") = Value
            End Set
        End Property

        Public Property LEN() As Integer
            Get
                Return CInt(Me("LEN"))
            End Get
            Set(ByVal Value As Integer)
                Me("LEN") = Value
            End Set
        End Property

        Public Property COMMENT() As String
            Get
                Return Text("COMMENT")
            End Get
            Set(ByVal Value As String)
                Me("COMMENT") = Value
            End Set
        End Property

        Public Property STATE() As String
            Get
                Return Text("STATE")
            End Get
            Set(ByVal Value As String)
                Me("STATE") = Value
            End Set
        End Property

        Public Property MATCHVALUE() As String
            Get
                Return Text("MATCHVALUE")
            End Get
            Set(ByVal Value As String)
                Me("MATCHVALUE") = Value
            End Set
        End Property

        Public Property AFTER() As String
            Get
                Return Text("AFTER")
            End Get
            Set(ByVal Value As String)
                Me("AFTER") = Value
            End Set
        End Property

        Public Property PRIOR() As String
            Get
                Return Text("PRIOR")
            End Get
            Set(ByVal Value As String)
                Me("PRIOR") = Value
            End Set
        End Property
    End Class

    Public Class CONVERSIONSUMMARYDataTable
        Inherits DataTable

        Public Sub New()
            ' Names the table only; it gets no columns.
            MyBase.New("CONVERSIONSUMMARY")
        End Sub
    End Class

End Class
