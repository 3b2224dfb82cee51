' Reads and writes language records and a key/value resource table through OLE DB, using the row
' helpers inherited from OleDbRepositoryBase. All language rows are converted to LanguageEntry
' objects by fillQuaveroPlatLanguage, so list and single lookups share one mapping. Single-record
' reads, deletes and updates build their query by placing the id or key between a fixed start and
' end text. ImportLanguages replaces the whole language table, while the resource methods read all
' pairs into a Hashtable or update one value by key.
Imports System.Data.OleDb
Imports Support
Imports Utilities
Imports App.Chat

Namespace App.Data

    Public Class LanguageRepository : Inherits OleDbRepositoryBase

        ''' <summary>
        ''' The argument is a setting name: it is stored as given in ConnectionString2, and
        ''' AppUtility.GetConnectionString turns it into the string that opens Connection2.
        ''' </summary>
        Sub New(Optional connectionString As String = "DataConnectionString")
            ConnectionString2 = connectionString
            Connection2 = New OleDbConnection(AppUtility.GetConnectionString(connectionString))
        End Sub

#Region "query.qteamplat.analysis"

#Region "language"

        Public Sub InsertLanguage(languageId As String, languageText As String)
            ' Keys of this table name the columns InsertRow fills, and values are the data
            ' written.
            Dim ht As New Hashtable
            With ht
                .Add("qteamplat.query.languageId", languageId)
                .Add("qteamplat.query.languageText", languageText)
            End With
            InsertRow("qteamplat.table.language", ht)
        End Sub

        Public Function GetLanguages() As List(Of LanguageEntry)

            Dim rtv As New List(Of LanguageEntry)

            Dim selectSQL As String = "qteamplat.query.language.selectAll"
            Dim rows As DataRowCollection = GetRows(selectSQL)

            For Each row As DataRow In rows
                rtv.Add(fillQuaveroPlatLanguage(row))
            Next

            Return rtv
        End Function

        ''' <summary>
        ''' CStr throws on a DBNull column, so both columns must hold values for the mapping to
        ''' succeed.
        ''' </summary>
        Private Function fillQuaveroPlatLanguage(dr As DataRow) As LanguageEntry
            Dim rtv As New LanguageEntry
            With rtv
                Dim temp As String

                rtv.SetLanguageId(CStr(dr("qteamplat.kkb_xx_cn.languageId")))

                temp = CStr(dr("qteamplat.kkb_xx_cn.languageText"))
                ' Markers are rewritten only here, so GetLanguages and GetLanguage return changed
                ' text while GetLanguageDataSet returns the stored text unchanged.
                temp = temp.Replace("qteamplat.kkb_xx_cn.lang.split.left", "qteamplat.kkb_xx_cn.lang.split.left.replacement")
                temp = temp.Replace("qteamplat.kkb_xx_cn.lang.split.right", "qteamplat.kkb_xx_cn.lang.split.right.replacement")
                rtv.SetLanguageText(temp)
            End With
            Return rtv
        End Function

        Public Function GetLanguageDataSet() As DataSet
            Dim selectSQL As String = "qteamplat.query.language.selectAll"
            Return GetDataSet(selectSQL)
        End Function

        Public Function GetLanguage(languageId As String) As LanguageEntry
            ' The id is inserted as-is between the start and end text, so it must already have the
            ' form the query expects.
            Dim selectSQL As String = String.Concat("qteamplat.query.language.selectOne", languageId, "qteamplat.query.language.selectOne.end")
            Dim dr As DataRow = GetFirstRow(selectSQL)
            Return fillQuaveroPlatLanguage(dr)
        End Function

        Public Sub DeleteLanguage(languageId As String)
            ExecuteNonQuery(String.Concat("qteamplat.query.language.deleteOne", languageId, "qteamplat.query.language.deleteOne.end"))
        End Sub

        Public Sub ImportLanguages(langs As DataSet)
            ' Deletion runs first, so an empty DataSet leaves the table empty and a failure in
            ' SaveRecords leaves it cleared.
            ExecuteNonQuery("qteamplat.query.language.deleteAll")
            SaveRecords("qteamplat.table.language", langs)
        End Sub
#End Region

#Region "res"

        Public Function GetLanguageMap() As Hashtable
            Dim rtv As New Hashtable

            Dim selectSQL As String = "qteamplat.query.res.selectAll"
            Dim rows As DataRowCollection = GetRows(selectSQL)

            For Each row As DataRow In rows
                ' Hashtable.Add throws on a repeated key, so duplicate resource keys make the
                ' whole call fail.
                rtv.Add(CStr(row("qteamplat.kkb_en_us.res.key")), CStr(row("qteamplat.kkb_en_us.res.value")))
            Next

            Return rtv
        End Function

        Public Sub SaveLanguageEntry(key As String, value As String)
            Dim ht As Hashtable
            ht = New Hashtable

            Dim newKey As String = String.Concat("qteamplat.query.res.condition.key.start", key, "qteamplat.query.res.condition.key.end")

            ht.Add("qteamplat.query.res.condition.value", value)
            ' UpdateFirstRow changes the value of the row matched by the condition built from the
            ' key.
            UpdateFirstRow(newKey, ht)
        End Sub

#End Region

#Region "Templet"
        Public Sub UpdateLanguage(language As LanguageEntry)
            Dim ht As Hashtable
            ht = New Hashtable
            ht.Add("qteamplat.query.languageId", language.GetLanguageId())
            ht.Add("qteamplat.query.languageText", language.GetLanguageText())
            ' The row is located with the same id condition DeleteLanguage uses, and both id and
            ' text are rewritten.
            UpdateFirstRow(String.Concat("qteamplat.query.language.deleteOne", language.GetLanguageId(), "qteamplat.query.language.deleteOne.end"), ht)
        End Sub
#End Region

#End Region

    End Class
End Namespace
