' Stand-in for System.Data.OleDb.OleDbDataReader: reads an SQLite result and gives each column the
' .NET type and ColumnSize the Jet provider reports for its declared type (JetSql.ColumnType);
' dates come back from their stored text.
Imports System.Collections.Generic
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Implements IDisposable

        Private m_Reader As SqliteDataReader
        Private ReadOnly m_Command As SqliteCommand
        Private ReadOnly m_Types As Type()
        Private ReadOnly m_Sizes As Integer()

        Friend Sub New(ByVal reader As SqliteDataReader, ByVal command As SqliteCommand)
            m_Reader = reader
            m_Command = command
            ReDim m_Types(reader.FieldCount - 1)
            ReDim m_Sizes(reader.FieldCount - 1)
            For i As Integer = 0 To reader.FieldCount - 1
                m_Types(i) = JetSql.ColumnType(reader.GetDataTypeName(i), m_Sizes(i))
            Next
        End Sub

        Public ReadOnly Property FieldCount As Integer
            Get
                Return m_Types.Length
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return m_Reader Is Nothing
            End Get
        End Property

        Public Function Read() As Boolean
            Try
                Return m_Reader.Read()
            Catch ex As Exception
                Throw OleDbException.From(ex)
            End Try
        End Function

        Public Function GetName(ByVal i As Integer) As String
            Return m_Reader.GetName(i)
        End Function

        ''' <summary>The value as the declared column's type; an undeclared (expression) integer is Int32 when it fits, as Jet's counts are.</summary>
        Public Function GetValue(ByVal i As Integer) As Object
            Dim raw As Object = RawValue(i)
            If m_Types(i) IsNot Nothing Then Return JetSql.ConvertValue(raw, m_Types(i))
            If TypeOf raw Is Long AndAlso CLng(raw) >= Integer.MinValue AndAlso CLng(raw) <= Integer.MaxValue Then Return CInt(raw)
            Return raw
        End Function

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return GetValue(i)
            End Get
        End Property

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return m_Reader.IsDBNull(i)
        End Function

        ''' <summary>ColumnName, ColumnOrdinal, ColumnSize, DataType, IsLong and AllowDBNull of each column, in order.</summary>
        Public Function GetSchemaTable() As DataTable
            Dim schema As New DataTable("SchemaTable")
            schema.Columns.Add("ColumnName", GetType(String))
            schema.Columns.Add("ColumnOrdinal", GetType(Integer))
            schema.Columns.Add("ColumnSize", GetType(Integer))
            schema.Columns.Add("DataType", GetType(Type))
            schema.Columns.Add("IsLong", GetType(Boolean))
            schema.Columns.Add("AllowDBNull", GetType(Boolean))
            For i As Integer = 0 To FieldCount - 1
                Dim type As Type = If(m_Types(i), GetType(String))
                Dim size As Integer = If(m_Types(i) Is Nothing, 255, m_Sizes(i))
                schema.Rows.Add(GetName(i), i, size, type, size >= JetSql.MemoSize, True)
            Next
            Return schema
        End Function

        Public Sub Close()
            If m_Reader Is Nothing Then Return
            m_Reader.Close()
            m_Command.Dispose()
            m_Reader = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>The declared .NET type of a column; Nothing for an expression.</summary>
        Friend Function DeclaredType(ByVal i As Integer) As Type
            Return m_Types(i)
        End Function

        ''' <summary>The stored value without Mono.Data.Sqlite's own conversions, which cannot read Jet's date text.</summary>
        Friend Function RawValue(ByVal i As Integer) As Object
            If m_Reader.IsDBNull(i) Then Return DBNull.Value
            If m_Types(i) Is GetType(DateTime) Then
                Try
                    Return m_Reader.GetString(i)
                Catch ex As InvalidCastException
                End Try
            End If
            Try
                Return m_Reader.GetValue(i)
            Catch ex As Exception
                Try
                    Return m_Reader.GetString(i)
                Catch ex2 As Exception
                    Return DBNull.Value
                End Try
            End Try
        End Function

    End Class

End Namespace
