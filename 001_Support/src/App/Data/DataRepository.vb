' Reads and writes CommandInfo records through the OleDb helpers of OleDbRepositoryBase, with
' every SQL text and column name coming from StringDecryptor.Decrypt. Reads go through GetRows,
' and ConvertToTopic maps each returned row into a CommandInfo. Writes go either through
' ExecuteNonQuery or, in ExecuteBatch, through a filled DataSet whose added rows SaveRecords sends
' back. The constructor only builds Connection2, and each base helper opens and closes it per
' call, so no connection stays open between calls.
Imports System.Data.OleDb
Imports App.Chat
Imports Support
Imports Utilities

Namespace App.Data
    Public Class DataRepository
        Inherits OleDbRepositoryBase

        ''' <summary>
        ''' The argument is kept in ConnectionString2 and resolved through
        ''' AppUtility.GetConnectionString, and the connection is not opened here.
        ''' </summary>
        Public Sub New(Optional connectionString As String = "DataConnectionString")
            MyBase.ConnectionString2 = connectionString
            Connection2 = New OleDbConnection(AppUtility.GetConnectionString(connectionString))
        End Sub

        ''' <summary>
        ''' Get all records
        ''' </summary>
        Public Function GetAllRecords() As List(Of CommandInfo)
            Dim result As List(Of CommandInfo) = New List(Of CommandInfo)

            Dim sqlQuery As String = StringDecryptor.Decrypt("")

            Dim tabCollection As DataRowCollection = GetRows(sqlQuery)
            ' An empty result gives an empty list, not Nothing.
            For Each row In tabCollection
                result.Add(ConvertToTopic(row))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Query
        ''' </summary>
        Public Function GetRecordsByCommand(cmd As String) As List(Of CommandInfo)
            Dim result As List(Of CommandInfo) = New List(Of CommandInfo)

            ' cmd is spliced verbatim between two decrypted fragments, so its text becomes part of
            ' the SQL that runs.
            Dim sqlQuery As String = StringDecryptor.Decrypt("") & cmd & StringDecryptor.Decrypt("¶")

            Dim tabCollection As DataRowCollection = GetRows(sqlQuery)
            For Each row In tabCollection
                result.Add(ConvertToTopic(row))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Execute the command and save its sub commands
        ''' </summary>
        Public Function ExecuteBatch(command As String, subCommands As List(Of String)) As Boolean
            ' This runs before the Try, so its exceptions reach the caller instead of turning into
            ' False.
            ExecuteCommand(command)
            Dim sqlQuery As String
            Dim records As DataSet
            Dim row As DataRow
            Try
                sqlQuery = StringDecryptor.Decrypt("")
                records = GetDataSet(sqlQuery)
                ' Each entry, duplicates included, becomes one new row holding the parent command
                ' and that sub-command, so an empty list saves nothing and still returns True.
                For Each subCommand As String In subCommands
                    row = records.Tables(0).NewRow()
                    row(StringDecryptor.Decrypt("")) = command
                    row(StringDecryptor.Decrypt("")) = subCommand
                    records.Tables(0).Rows.Add(row)
                Next
                ' SaveRecords sends only the rows added above, as inserts generated by a command
                ' builder.
                SaveRecords(sqlQuery, records)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Execute query command
        ''' </summary>
        Public Sub ExecuteCommand(command As String)
            Dim sqlCommand As String = String.Empty
            sqlCommand = StringDecryptor.Decrypt("") & command & StringDecryptor.Decrypt("¶")
            ' ExecuteNonQuery opens Connection2 itself, so the connection must be closed when this
            ' is called.
            ExecuteNonQuery(sqlCommand)
        End Sub

        ''' <summary>
        ''' to execute query command
        ''' </summary>
        Public Sub ExecuteStatement(command As String)
            Dim sqlCommand As String = String.Empty
            sqlCommand = StringDecryptor.Decrypt("") & command & StringDecryptor.Decrypt("¶")
            ExecuteNonQuery(sqlCommand)
        End Sub

        ''' <summary>
        ''' convert
        ''' </summary>
        Private Function ConvertToTopic(dr As DataRow) As CommandInfo
            Dim info As CommandInfo = New CommandInfo()
            ' CStr throws InvalidCastException if this column holds DBNull.
            info.SetKey(CStr(dr(StringDecryptor.Decrypt(""))))
            info.SetDescription(CStr(dr(StringDecryptor.Decrypt("")) & StringDecryptor.Decrypt("")))
            info.SetCommand(CStr(dr(StringDecryptor.Decrypt(""))))
            Return info
        End Function
    End Class
End Namespace
