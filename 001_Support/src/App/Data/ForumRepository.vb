Namespace App.Data
    ''' <summary>
    ''' This class contains all access to persistence operations related to the Category objects.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ForumRepository
        Inherits Support.OleDbRepositoryBase

        Public Sub New(Optional connectionString As String = "DataConnectionString")
            MyBase.New()
            Me.ConnectionString2 = connectionString
            Me.Connection2 = New System.Data.OleDb.OleDbConnection(Utilities.AppUtility.GetConnectionString(connectionString))
        End Sub

        Private Shared Function EscapeSqlText(value As String) As String
            Return Replace(value, "'", "''")
        End Function

        ''' <summary>
        ''' Checks if the Category schema was created and creates the schema if is needend
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub EnsureColumnExists()
            Dim sqlString As String = StringDecryptor.Decrypt("")
            Dim data As System.Data.DataSet = MyBase.GetDataSet(sqlString)
            Dim pkExists As Boolean = False
            For Each field As System.Data.DataColumn In data.Tables(0).Columns
                If field.ColumnName = StringDecryptor.Decrypt("ID") Then
                    pkExists = True
                    Exit For
                End If
            Next
            If Not pkExists Then
                sqlString = StringDecryptor.Decrypt("CREATE TABLE Categories (" & vbCrLf &
                                    "ID INTEGER NOT NULL PRIMARY KEY, " & vbCrLf &
                                    "Rank DOUBLE NOT NULL, " & vbCrLf &
                                    "Name TEXT NOT NULL, " & vbCrLf &
                                    "Description TEXT NOT NULL, " & vbCrLf &
                                    "CreationDate DATE NOT NULL, " & vbCrLf &
                                    "UserModificationDate DATE NOT NULL, " & vbCrLf &
                                    "PRIMARY KEY(ID, Name) );")
                MyBase.ExecuteNonQuery(sqlString)
            End If
        End Sub

        Public Function InsertPosting(categoryId As Integer, postingText As String, key As String, checkKey As Boolean) As Integer
            Dim data As System.Collections.Hashtable = New System.Collections.Hashtable()
            If (checkKey) Then
                If Me.IsKeyTaken(key, 0) Then
                    Throw New Errors.ChatWindowException()
                End If
            End If
            data.Add(StringDecryptor.Decrypt("Text"), postingText)
            data.Add(StringDecryptor.Decrypt("Name"), key)
            data.Add(StringDecryptor.Decrypt("Key"), DateTime.Now)
            Dim postingId As Integer = MyBase.InsertRow(StringDecryptor.Decrypt("Postings"), data)
            Dim categoryPostingData As System.Collections.Hashtable = New System.Collections.Hashtable()
            categoryPostingData.Add(StringDecryptor.Decrypt("Postings_ID"), postingId)
            categoryPostingData.Add(StringDecryptor.Decrypt(""), categoryId)
            MyBase.InsertRow(StringDecryptor.Decrypt("Categories_Postings"), categoryPostingData)
            Return postingId
        End Function

        ''' <summary>
        ''' Removes a category from the Categories table from OleDb persistence
        ''' 
        ''' SqlString used:
        ''' DELETE FROM Categories WHERE Name like '..'
        ''' </summary>
        ''' <param name="categoryName">the category name that will be removed</param>
        ''' <remarks></remarks>
        Public Sub DeleteCategoryByName(categoryName As String)
            Dim sqlString As String
            sqlString = StringDecryptor.Decrypt("DELETE FROM Categories WHERE Name like '") + EscapeSqlText(categoryName) + StringDecryptor.Decrypt("'")
            MyBase.ExecuteNonQuery(sqlString)
        End Sub

        Public Sub ClearCategories()
            Dim sqlString = StringDecryptor.Decrypt("DELETE FROM Categories")
            MyBase.ExecuteNonQuery(sqlString)
        End Sub

        ''' <summary>
        ''' Adds a category in the Categories table from OleDb persistence
        ''' 
        ''' SqlString used:
        ''' INSERT INTO Categories (Description, Name) VALUES (".., ..);
        ''' </summary>
        ''' <param name="category">the category object containing the information that will be inserter into the database</param>
        ''' <remarks></remarks>
        Public Function InsertCategory(category As CommonClass.domain.Category) As Integer
            Dim data As System.Collections.Hashtable = New System.Collections.Hashtable
            data.Add(StringDecryptor.Decrypt("Name"), category.getName())
            data.Add(StringDecryptor.Decrypt("Description"), category.getDescription())
            Return MyBase.InsertRow(StringDecryptor.Decrypt("Categories"), data)
        End Function

        ''' <summary>
        ''' Gets all the categories from the Categories table and returns a list of domain.Category objects
        ''' </summary>
        Public Function GetCategories(orderBy As String) As Generic.List(Of CommonClass.domain.Category)
            Dim sqlString As String = StringDecryptor.Decrypt("SELECT * FROM Categories")
            Select Case orderBy
                Case StringDecryptor.Decrypt("ID")
                    sqlString += StringDecryptor.Decrypt(" ORDER BY ID DESC")
                Case StringDecryptor.Decrypt("Name")
                    sqlString += StringDecryptor.Decrypt(" ORDER BY CategoryID DESC")
                Case StringDecryptor.Decrypt("Rank")
                    sqlString += StringDecryptor.Decrypt(" ORDER BY CategoryID DESC")
            End Select
            Dim dr As System.Data.DataRowCollection = MyBase.GetRows(sqlString)
            Dim categories As New Generic.List(Of CommonClass.domain.Category)
            For Each row As System.Data.DataRow In dr
                Dim category As New CommonClass.domain.Category
                category = CategoryFromRow(row)
                category.setTotalQuestions(Me.GetQuestionCount(category.getId))
                categories.Add(category)
            Next
            Return categories
        End Function


        Public Function GetQuestionCount(categoryId As Integer) As Integer
            Dim sqlString As String = StringDecryptor.Decrypt("SELECT COUNT(Postings_ID) FROM Categories_Postings WHERE Categories_ID = ") + categoryId.ToString()
            Try
                Dim dr As System.Data.DataRow = MyBase.GetFirstRow(sqlString)
                Return CInt(dr(StringDecryptor.Decrypt("COUNT(Postings_ID)")))
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Get a category from the Category table using a sql string
        ''' </summary>
        ''' <param name="sqlString">the sql string used to get the category</param>
        ''' <returns>a Category domen object with the Category information</returns>
        ''' <remarks></remarks>
        Private Function GetCategory(sqlString As String) As CommonClass.domain.Category
            Dim dr As System.Data.DataRow = MyBase.GetFirstRow(sqlString)
            Return DirectCast(CategoryFromRow(dr), CommonClass.domain.Category)
        End Function

        ''' <summary>
        ''' Updates a category in the Categories table from OleDb persistence
        ''' 
        ''' SqlString used:
        ''' UPDATE Categories SET Description='..', Name='..' WHERE ..
        ''' </summary>
        ''' <param name="category">the category information that will be inserted</param>
        ''' <remarks></remarks>
        Public Sub UpdateCategory(category As CommonClass.domain.Category)
            Dim data As System.Collections.Hashtable = New System.Collections.Hashtable
            data.Add(StringDecryptor.Decrypt("Name"), category.getName())
            data.Add(StringDecryptor.Decrypt("Description"), category.getDescription())
            Dim sqlString As String = "SELECT * FROM Categories WHERE " + StringDecryptor.Decrypt("ID = ") + category.getId().ToString()
            data.Add(StringDecryptor.Decrypt("Rank"), category.getRank())
            data.Add(StringDecryptor.Decrypt("CreationDate"), category.getCreationDate())
            MyBase.UpdateFirstRow(sqlString, data)
        End Sub

        ''' <summary>
        ''' Gets a category from the Categories table using the category name and returns a domain.Category object
        ''' </summary>
        Public Function FindCategoryByName(categoryName As String) As CommonClass.domain.Category
            Dim sqlString As String = StringDecryptor.Decrypt("SELECT * FROM Categories WHERE Name = '") + EscapeSqlText(categoryName) + StringDecryptor.Decrypt("'")
            Return Me.GetCategory(sqlString)
        End Function

        Public Function FindCategoryById(categoryId As Integer) As CommonClass.domain.Category
            Dim sqlString As String = StringDecryptor.Decrypt("SELECT * FROM Categories WHERE ID = ") + categoryId.ToString()
            Return Me.GetCategory(sqlString)
        End Function

        Private Function CategoryFromRow(dr As System.Data.DataRow) As Object
            Dim category As New CommonClass.domain.Category
            category.setName(CStr(dr(StringDecryptor.Decrypt("Name"))))
            category.setDescription(CStr(dr(StringDecryptor.Decrypt("Description"))))
            category.setId(CInt(dr(StringDecryptor.Decrypt("ID"))))
            Try
                category.setRank(CSng(dr(StringDecryptor.Decrypt("Rank"))))
            Catch ex As Exception
                category.setRank(0.0F)
            End Try

            Try
                category.setCreationDate(CDate(dr(StringDecryptor.Decrypt("CreationDate"))))
            Catch ex As Exception
                category.setCreationDate(DateTime.Now)
            End Try
            Return category
        End Function

        Public Function GetPostingsByCategoryName(categoryName As String) As Generic.List(Of App.Chat.TextEntry)
            Dim categoryId = Me.GetCategoryId(categoryName)
            Return Me.GetPostingsByCategoryId(categoryId)
        End Function

        Public Function FindPostingById(postingId As Integer) As App.Chat.TextEntry
            Dim sqlString As String = StringDecryptor.Decrypt("SELECT * FROM Postings WHERE ID = ") + postingId.ToString()
            Return Me.PostingFromRow(MyBase.GetFirstRow(sqlString))
        End Function

        ''' <summary>
        ''' Gets a Postings in the Postings database table using a Category ID. 
        '''
        ''' sql used:
        ''' SELECT Postings.* FROM Postings, Categories_Postings Where Categories_Postings.Postings_ID = Postings.ID AND Categories_Postings.Categories_ID = ..
        ''' </summary>
        Public Function GetPostingsByCategoryId(categoryId As Integer) As Generic.List(Of App.Chat.TextEntry)
            Dim postings As New Generic.List(Of App.Chat.TextEntry)
            Dim sqlString As String = StringDecryptor.Decrypt("SELECT Postings.* FROM Postings, Categories_Postings WHERE Categories_Postings.Postings_ID = Postings.ID AND Categories_Postings.Categories_ID = ") +
                categoryId.ToString() + StringDecryptor.Decrypt("")
            Dim drs As System.Data.DataRowCollection = MyBase.GetRows(sqlString)
            For Each dr As System.Data.DataRow In drs
                postings.Add(Me.PostingFromRow(dr))
            Next
            Return postings
        End Function

        Private Function PostingFromRow(dr As System.Data.DataRow) As App.Chat.TextEntry
            Dim posting As New App.Chat.TextEntry
            posting.SetId(CInt(dr(StringDecryptor.Decrypt("ID"))))
            posting.SetText(CStr(dr(StringDecryptor.Decrypt("Text"))))

            Try
                posting.SetKey(CStr(dr(StringDecryptor.Decrypt("Name")) & StringDecryptor.Decrypt("")))
            Catch ex As Exception
                posting.SetKey(StringDecryptor.Decrypt(""))
            End Try
            Return posting
        End Function

        Private Function GetCategoryId(categoryName As String) As Integer
            Dim sqlString As String = StringDecryptor.Decrypt("SELECT * FROM Categories WHERE Name = '") + EscapeSqlText(categoryName) + StringDecryptor.Decrypt("'")
            Dim dr As System.Data.DataRow = MyBase.GetFirstRow(sqlString)
            Try
                Return CInt(dr(StringDecryptor.Decrypt("ID")))
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Remove a Postings object from persistence using a category id.
        ''' This method will delete all postings from a category.
        ''' </summary>
        ''' <param name="categoryId">the category ID which postings will be removed</param>
        ''' <remarks></remarks>
        Public Sub DeleteCategoryById(categoryId As Integer)
            Dim sqlString As String
            '--------Delete all posting from a Category-----------
            sqlString = StringDecryptor.Decrypt("DELETE FROM Postings WHERE ID IN (SELECT Postings.ID FROM Postings, Categories_Postings WHERE Postings.ID = Categories_Postings.Postings_ID AND Categories_Postings.Categories_ID = ") + categoryId.ToString() + StringDecryptor.Decrypt(")")
            MyBase.ExecuteNonQuery(sqlString)
            '--------Delete all posting from a Category-----------

            '--------Delete all posting relationship to a Category-----------
            sqlString = StringDecryptor.Decrypt("DELETE FROM Categories_Postings WHERE Categories_ID = ") + categoryId.ToString()
            MyBase.ExecuteNonQuery(sqlString)
            '--------Delete all posting relationship to a Category-----------
        End Sub

        ''' <summary>
        ''' Updates the text of a posting and, when the key is checked, its key.
        ''' </summary>
        ''' <param name="posting">the posting that will be updated</param>
        ''' <remarks></remarks>
        Public Sub UpdatePosting(posting As App.Chat.TextEntry, checkKey As Boolean)
            Dim data As System.Collections.Hashtable = New System.Collections.Hashtable()
            data.Add(StringDecryptor.Decrypt("Text"), posting.GetText())
            If checkKey Then
                If Me.IsKeyTaken(posting.GetKey(), posting.GetId()) Then
                    Throw New Errors.ChatWindowException()
                End If
                data.Add(StringDecryptor.Decrypt(""), posting.GetKey())
            End If
            Me.UpdateFirstRow("SELECT * FROM Postings WHERE " + StringDecryptor.Decrypt("ID = ") + posting.GetId().ToString(), data)
        End Sub

        Public Function IsKeyTaken(key As String, idIgnore As Integer) As Boolean
            Dim sqlString As String = StringDecryptor.Decrypt("SELECT * FROM Postings WHERE [Name] = '") + EscapeSqlText(key) + StringDecryptor.Decrypt("' AND ID <> ") + idIgnore.ToString()
            Dim drs As System.Data.DataRowCollection = MyBase.GetRows(sqlString)
            Dim exists As Boolean = If((drs.Count > 0), True, False)
            If exists Then
                Return True
            End If
            Return False
        End Function

        Public Sub DeletePosting(postingId As Integer)
            Dim sqlString As String
            sqlString = StringDecryptor.Decrypt("DELETE FROM Postings WHERE ID = ") + postingId.ToString()
            MyBase.ExecuteNonQuery(sqlString)
            sqlString = StringDecryptor.Decrypt("") + postingId.ToString()
            MyBase.ExecuteNonQuery(sqlString)
        End Sub

    End Class
End Namespace
