Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Namespace Support
    Public MustInherit Class OleDbRepositoryBase
        Protected Friend ConnectionString2 As String
        Protected Friend Connection2 As OleDbConnection

        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Save the changed records of the data set
        ''' </summary>
        Protected Sub SaveRecords(sqlString As String, myRecords As DataSet)
            Dim adapter As New OleDbDataAdapter(sqlString, Connection2)
            Dim builder As New OleDbCommandBuilder(adapter)
            adapter.Update(myRecords)
        End Sub

        ''' <summary>
        ''' Save the changed records and return the ids of the first table
        ''' </summary>
        Protected Function SaveRecordsGetIds(sqlString As String, myRecords As DataSet) As Integer()
            Dim builder As OleDbCommandBuilder
            Dim adapter As New OleDbDataAdapter(sqlString, Connection2)
            builder = New OleDbCommandBuilder(adapter)
            adapter.Update(myRecords)
            Dim ids As New List(Of Integer)
            Try
                For Each row As DataRow In myRecords.Tables(0).Rows
                    ids.Add(CInt(row(0)))
                Next
            Catch ex As Exception
                Throw
            End Try
            Return ids.ToArray()
        End Function

        ''' <summary>
        ''' Insert a new row and return its id
        ''' </summary>
        Protected Function InsertRow(sqlString As String, hashTable As Hashtable) As Integer
            If sqlString.TrimStart().StartsWith("INSERT", StringComparison.OrdinalIgnoreCase) Then Return ExecuteWithValues(sqlString, hashTable, True)
            Dim ds As New DataSet()
            Dim row As DataRow
            Dim builder As OleDbCommandBuilder
            Dim adapter As New OleDbDataAdapter(sqlString, Connection2)
            adapter.Fill(ds)
            row = ds.Tables(0).NewRow()
            For Each key As String In hashTable.Keys
                row(key) = hashTable(key)
            Next
            ds.Tables(0).Rows.Add(row)
            builder = New OleDbCommandBuilder(adapter)
            AddHandler adapter.RowUpdated, AddressOf OnRowUpdated
            adapter.Update(ds)
            Return CInt(ds.Tables(0).Rows(0)(0))
        End Function

        Private Sub OnRowUpdated(sender As Object, args As OleDbRowUpdatedEventArgs)
            Dim newId As Integer = 0
            Dim idCommand As New OleDbCommand(StringDecryptor.Decrypt(""), Connection2)
            If args.StatementType = StatementType.Insert Then
                Try
                    newId = CInt(idCommand.ExecuteScalar())
                    args.Row(0) = newId
                Catch ex As Exception
                    args.Row(0) = 0
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Update the first row of the query
        ''' </summary>
        Protected Sub UpdateFirstRow(sqlString As String, hashTable As Hashtable)
            If sqlString.TrimStart().StartsWith("UPDATE", StringComparison.OrdinalIgnoreCase) Then
                If ExecuteWithValues(sqlString, hashTable) < 1 Then Throw New Exception()
                Return
            End If
            Dim ds As New DataSet()
            Dim row As DataRow
            Dim builder As OleDbCommandBuilder
            Dim adapter As New OleDbDataAdapter(sqlString, Connection2)
            adapter.Fill(ds)
            If ds.Tables(0).Rows.Count < 1 Then Throw New Exception()
            row = ds.Tables(0).Rows(0)
            For Each key As String In hashTable.Keys
                row(key) = hashTable(key)
            Next
            builder = New OleDbCommandBuilder(adapter)
            adapter.Update(ds)
        End Sub

        ''' <summary>
        ''' Get the first row of the query
        ''' </summary>
        Protected Function GetFirstRow(sqlString As String) As DataRow
            Dim adapter As New OleDbDataAdapter(sqlString, Connection2)
            Dim ds As New DataSet(StringDecryptor.Decrypt(""))
            adapter.Fill(ds)
            Return ds.Tables(0).Rows(0)
        End Function

        ''' <summary>
        ''' Get the rows of the query
        ''' </summary>
        Protected Function GetRows(sqlString As String) As DataRowCollection
            Return GetDataSet(sqlString).Tables(0).Rows
        End Function

        ''' <summary>
        ''' Get the data set of the query
        ''' </summary>
        Protected Function GetDataSet(sqlString As String) As DataSet
            Dim adapter As New OleDbDataAdapter(sqlString, Connection2)
            Dim ds As New DataSet()
            adapter.Fill(ds)
            Return ds
        End Function

        ''' <summary>
        ''' Execute a command without result
        ''' </summary>
        Protected Sub ExecuteNonQuery(sqlString As String)
            Dim command As OleDbCommand
            Dim adapter As OleDbDataAdapter
            Connection2.Open()
            command = New OleDbCommand()
            command.CommandText = sqlString
            command.Connection = Connection2
            adapter = New OleDbDataAdapter()
            adapter.UpdateCommand = command
            Try
                adapter.UpdateCommand.ExecuteNonQuery()
            Finally
                Connection2.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Execute a statement whose @names take the values of the same keys; return the count of rows
        ''' it changed, or the id of the row it inserted
        ''' </summary>
        Protected Function ExecuteWithValues(sqlString As String, values As Hashtable, Optional returnNewId As Boolean = False) As Integer
            Dim command As OleDbCommand = NewCommand(sqlString, values)
            Connection2.Open()
            Try
                Dim count As Integer = command.ExecuteNonQuery()
                If returnNewId Then count = CInt(New OleDbCommand("SELECT @@IDENTITY", Connection2).ExecuteScalar())
                Return count
            Finally
                Connection2.Close()
            End Try
        End Function

        ''' <summary>
        ''' Get the data set of a query whose @names take the values of the same keys
        ''' </summary>
        Protected Function GetDataSet(sqlString As String, values As Hashtable) As DataSet
            Dim adapter As New OleDbDataAdapter()
            Dim ds As New DataSet()
            adapter.SelectCommand = NewCommand(sqlString, values)
            adapter.Fill(ds)
            Return ds
        End Function

        ' OLE DB binds parameters by position: they are added in the order their names appear
        Private Function NewCommand(sqlString As String, values As Hashtable) As OleDbCommand
            Dim command As New OleDbCommand(sqlString, Connection2)
            For Each name As Match In Regex.Matches(sqlString, "@\w+")
                command.Parameters.AddWithValue(name.Value, If(values(name.Value.Substring(1)), DBNull.Value))
            Next
            Return command
        End Function

        ''' <summary>
        ''' Check column name in table
        ''' </summary>
        Public Function ColumnExists(tableName As String, columnName As String) As Boolean
            Dim query As String = StringDecryptor.Decrypt("") & tableName & StringDecryptor.Decrypt("")
            Dim ds As DataSet = GetDataSet(query)
            Dim exists As Boolean = False
            For Each column As DataColumn In ds.Tables(0).Columns
                If String.Compare(column.ColumnName, columnName, False) = 0 Then
                    exists = True
                    Exit For
                End If
            Next
            Return exists
        End Function
    End Class
End Namespace
