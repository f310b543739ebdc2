' Stand-in for System.Data.OleDb.OleDbDataAdapter: Fill adds the rows of its SELECT to a DataTable,
' adding the columns it lacks with the types the Jet provider would report, and leaves them Unchanged.
Imports System.Collections.Generic

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        ''' <summary>The adapter opens and closes its own connection.</summary>
        Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
            SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        ''' <summary>Appends the rows to dataTable and returns their number; a closed connection is opened and closed again.</summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            ' A SelectCommand left Nothing fails here with NullReferenceException, where
            ' OleDbDataAdapter throws InvalidOperationException.
            Dim conn As OleDbConnection = SelectCommand.Connection
            Dim opened As Boolean = False
            If conn IsNot Nothing AndAlso conn.State <> ConnectionState.Open Then
                conn.Open()
                opened = True
            End If
            Try
                Dim rows As New List(Of Object())
                Dim columns As New List(Of DataColumn)
                Using r As OleDbDataReader = SelectCommand.ExecuteReader()
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        For i As Integer = 0 To r.FieldCount - 1
                            row(i) = r.RawValue(i)
                        Next
                        rows.Add(row)
                    End While
                    Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For i As Integer = 0 To r.FieldCount - 1
                        Dim name As String = r.GetName(i)
                        If String.IsNullOrEmpty(name) Then name = "Column" & (i + 1)
                        Dim unique As String = name
                        Dim n As Integer = 0
                        While names.Contains(unique)
                            n += 1
                            unique = name & n
                        End While
                        names.Add(unique)
                        Dim type As Type = If(r.DeclaredType(i), InferType(rows, i))
                        Dim column As DataColumn = If(dataTable.Columns.Contains(unique), dataTable.Columns(unique), dataTable.Columns.Add(unique, type))
                        columns.Add(column)
                    Next
                End Using
                dataTable.BeginLoadData()
                For Each row As Object() In rows
                    Dim newRow As DataRow = dataTable.NewRow()
                    For i As Integer = 0 To row.Length - 1
                        newRow(columns(i)) = JetSql.ConvertValue(row(i), columns(i).DataType)
                    Next
                    ' Rows are always appended as new rows; OleDbDataAdapter instead refreshes a
                    ' row whose primary key is already in the table.
                    dataTable.Rows.Add(newRow)
                    newRow.AcceptChanges()
                Next
                dataTable.EndLoadData()
                Return rows.Count
            Catch ex As Exception
                Throw OleDbException.From(ex)
            Finally
                If opened Then conn.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>The type of an expression column from its values: Int32 (Int64 when one does not fit), Double, String or Byte().</summary>
        Private Shared Function InferType(ByVal rows As List(Of Object()), ByVal i As Integer) As Type
            Dim result As Type = Nothing
            For Each row As Object() In rows
                Dim v As Object = row(i)
                Dim t As Type
                If TypeOf v Is DBNull Then
                    Continue For
                ElseIf TypeOf v Is Long Then
                    t = If(CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue, GetType(Integer), GetType(Long))
                ElseIf TypeOf v Is Double Then
                    t = GetType(Double)
                Else
                    t = v.GetType()
                End If
                If result Is Nothing OrElse result Is t Then
                    result = t
                ElseIf (result Is GetType(Integer) OrElse result Is GetType(Long)) AndAlso (t Is GetType(Integer) OrElse t Is GetType(Long)) Then
                    result = GetType(Long)
                ElseIf (result Is GetType(Integer) OrElse result Is GetType(Long) OrElse result Is GetType(Double)) AndAlso (t Is GetType(Integer) OrElse t Is GetType(Long) OrElse t Is GetType(Double)) Then
                    result = GetType(Double)
                Else
                    result = GetType(String)
                End If
            Next
            Return If(result, GetType(String))
        End Function

    End Class

End Namespace
