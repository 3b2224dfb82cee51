' Reads and writes quiz categories, questions and the QuestionsCategories link table through the
' OleDb helpers inherited from OleDbRepositoryBase, mapping rows to Category and Question objects.
' ListCategories calls GetCategoryQuestionCount for each row, so every listed category costs one
' extra count query. Single question inserts and updates replace that question's links.
' BulkInsertQuestions saves a batch through a DataSet and then links every new id to every given
' category. The link-table writers load the whole QuestionsCategories table into a DataSet, append
' rows to it and pass it to SaveRecords with the same SELECT.
Imports System.Data.OleDb
Imports Support
Imports Utilities
Imports CommonClass.domain

Namespace App.Data
Public Class QuizRepository
    Inherits OleDbRepositoryBase

#Region " Constructor "

    ''' <summary>
    ''' The argument is a connection string name, not the string itself. It is kept in
    ''' ConnectionString2 and resolved through AppUtility.GetConnectionString to build the OleDb
    ''' connection. With no argument, the name "DataConnectionString" is used.
    ''' </summary>
    Public Sub New(Optional ByVal connectionString As String = "DataConnectionString")
        Me.ConnectionString2 = connectionString
        Me.Connection2 = New OleDbConnection(AppUtility.GetConnectionString(connectionString))
    End Sub

#End Region

#Region " Category "

    'Adds a Category
    Public Function InsertCategory(ByVal category As Category) As Integer
        ' The stored question count always starts at 0. ListCategories fills TotalQuestions by
        ' counting link rows, not from this column.
        Dim sql As String = "INSERT INTO Categories (Name, Description, CategoryType, TotalQuestions) VALUES (@Name, @Description, @CategoryType, @TotalQuestions)"
        Dim params As New Hashtable
        params.Add("Name", category.getName())
        params.Add("CategoryType", category.getCategoryType())
        params.Add("Description", category.getDescription())
        params.Add("TotalQuestions", 0)
        Return InsertRow(sql, params)
    End Function
    'Updates a Category
    Public Sub UpdateCategory(ByVal category As Category)
        ' The Id comes from the Category itself and is placed directly in the WHERE clause. Only
        ' Name, Description and CategoryType are set, so the stored TotalQuestions column is not
        ' changed by this statement.
        Dim sql As String = "UPDATE Categories SET Name=@Name, Description=@Description, CategoryType=@CategoryType WHERE Id=" & category.getId
        Dim params As New Hashtable
        params.Add("Name", category.getName())
        params.Add("CategoryType", category.getCategoryType())
        params.Add("Description", category.getDescription())
        params.Add("TotalQuestions", 0)
        UpdateFirstRow(sql, params)
    End Sub
    'gets category by Id
    Public Function GetCategory(ByVal categoryId As Integer) As Category
        Dim sql As String = "SELECT * FROM Categories WHERE Id=" & categoryId
        ' Mapping goes through getCategoryFromDataRow, so the optional columns fall back to
        ' defaults. The question count is not filled in here, unlike in ListCategories.
        Dim dr As DataRow = GetFirstRow(sql)
        Return getCategoryFromDataRow(dr)
    End Function
    'gets all categories
    Public Function ListCategories(ByVal categoryType As String, ByVal orderBy As String) As List(Of Category)
        Dim sql As String = "SELECT * FROM Categories "
        ' An empty categoryType lists every category. Otherwise single quotes are doubled, so a
        ' value like Kid's becomes 'Kid''s' inside the literal.
        If categoryType <> "" Then
            sql = "SELECT * FROM Categories WHERE CategoryType = '" & Replace(categoryType, "'", "''") & "' "
        End If

        ' Only the three known column names add an ORDER BY. Any other orderBy value, including an
        ' empty one, leaves the row order to the database.
        Select Case orderBy
            Case "Name"
                sql &= " ORDER BY Name"
            Case "CreationDate"
                sql &= " ORDER BY CreationDate"
            Case "Rank"
                sql &= " ORDER BY Rank"
        End Select

        Dim drc As DataRowCollection = GetRows(sql)
        Dim categories As New List(Of Category)
        ' Each category triggers its own COUNT query through GetCategoryQuestionCount, so listing
        ' N categories runs N+1 queries.
        For Each dr As DataRow In drc
            Dim cat As Category = getCategoryFromDataRow(dr)
            'get total questions for each category
            cat.setTotalQuestions(GetCategoryQuestionCount(cat.getId))
            categories.Add(cat)
        Next
        Return categories
    End Function
    'gets Category from a DataRow
    Private Function getCategoryFromDataRow(ByVal dr As DataRow)
        ' Name, Description and Id are read without a fallback, so any exception there propagates
        ' to the caller. CategoryType, Rank and CreationDate each catch any exception and
        ' substitute an empty string, 0 and the current time.
        Dim cat As New Category
        cat.setName(dr("Name"))
        cat.setDescription(dr("Description"))
        cat.setId(dr("Id"))
        Try
            cat.setCategoryType(dr("CategoryType"))
        Catch ex As Exception
            cat.setCategoryType("")
        End Try
        Try
            cat.setRank(dr("Rank"))
        Catch ex As Exception
            cat.setRank(0F)
        End Try
        Try
            cat.setCreationDate(dr("CreationDate"))
        Catch ex As Exception
            ' A missing or unreadable CreationDate is reported as the moment of mapping, so its
            ' value differs on each read.
            cat.setCreationDate(Date.Now)
        End Try

        Return cat
    End Function
    'delete a category
    Public Sub DeleteCategory(ByVal categoryId As Integer)
        ' Only the Categories row is removed. Its QuestionsCategories rows are left in place.
        Dim sql As String = "DELETE * FROM Categories WHERE Id=" & categoryId
        ExecuteNonQuery(sql)
    End Sub
    'deletes ALL questions
    Public Sub DeleteAllQuestions()
        ' Removes every question row without touching QuestionsCategories. PurgeUnusedLinks clears
        ' that table as a separate call.
        Dim sql As String = "DELETE * FROM Questions"
        ExecuteNonQuery(sql)
    End Sub
    'deletes ALL QuestionsCategories
    Public Sub PurgeUnusedLinks()
        ' Deletes every row of QuestionsCategories with no condition, whether or not the linked
        ' question or category still exists.
        Dim sql As String = "DELETE * FROM QuestionsCategories"
        ExecuteNonQuery(sql)
    End Sub
    'delete a question and its QuestionsCategories
    Public Sub DeleteQuestion(ByVal questionId As Integer)
        ' The question's link rows are deleted first, then the question row itself, as two
        ' separate statements.
        Dim sql As String = "DELETE * FROM QuestionsCategories WHERE QuestionId=" & questionId
        ExecuteNonQuery(sql)
        sql = "DELETE * FROM Questions WHERE Id=" & questionId
        ExecuteNonQuery(sql)
    End Sub
    'delete QuestionsCategories based on numerous questionIds
    Public Sub DeleteQuestions(ByVal questionIds() As Integer)
        ' Only QuestionsCategories rows for these ids are deleted. The Questions rows themselves
        ' stay.
        Dim sql As String = "DELETE * FROM QuestionsCategories WHERE QuestionId IN (" & Join(AppUtility.FormatIntArray(questionIds), ",") & ")"
        ExecuteNonQuery(sql)
    End Sub

#End Region

#Region " Questions "

    'Adds a Question
    Public Function InsertQuestion(ByVal question As Question)
        ' Rank is always stored as 0 here, whatever the Question holds. BulkInsertQuestions and
        ' UpdateQuestion save the object's own rank.
        Dim sql As String = "INSERT INTO Questions (QuestionText, Answer, Note, QuestionType, Rank) VALUES (@Question, @Answer, @Note, @QuestionType, @Rank)"
        Dim params As New Hashtable()
        params.Add("Question", question.getText)
        params.Add("Note", question.getNote)
        params.Add("Answer", question.getAnswer)
        params.Add("QuestionType", question.getQuestionType)
        params.Add("Rank", 0)
        ' The value InsertRow returns is used as the new question's id, both for the link rows and
        ' for the caller.
        Dim id As Integer = InsertRow(sql, params)
        ' Links are written only when the question carries at least one category id. A question
        ' with none is stored unlinked.
        Dim hasCategoryIds = (question.getCategoryIds.Count > 0)
        If hasCategoryIds Then
            LinkQuestionToCategories(id, question.getCategoryIds)
        End If
        Return id
    End Function
    'get last question id
    Private Function getLastQuestionId() As Integer
        ' Yields 1 for an empty table, and otherwise one more than the highest Id. For example,
        ' Max(Id)=41 gives 42, the lowest Id a row added after this query can have if ids grow
        ' upward.
        Dim sql As String = "SELECT IIF(ISNULL(Max(Id)),1,Max(Id)+1) AS ID FROM Questions"
        Dim dr As DataRow = GetFirstRow(sql)
        Return dr(0)
    End Function
    'Adds many questions and links them to the given categories
    Public Function BulkInsertQuestions(ByVal questions() As Question, ByVal categoryIds() As Integer) As Integer()
        Dim lastQuestionId As Integer = 0
        Dim sql As String
        Dim ds As DataSet
        Dim dr As DataRow
        Dim questionIds() As Integer
        ' If the lookup throws, lastQuestionId stays 0, so getQuestionIdsFrom returns the id of
        ' every question in the table.
        Try
            lastQuestionId = getLastQuestionId()
        Catch ex As Exception
        End Try
        ' The full Questions table is loaded to get a DataTable with its columns. New rows are
        ' appended to it, and the DataSet is passed to SaveRecords in one call.
        sql = "SELECT * FROM Questions"
        ds = GetDataSet(sql)
        For Each q As Question In questions
            dr = ds.Tables(0).NewRow
            dr("QuestionText") = q.getText
            dr("Answer") = q.getAnswer
            dr("Note") = q.getNote
            dr("QuestionType") = q.getQuestionType
            dr("Rank") = q.getRank
            ds.Tables(0).Rows.Add(dr)
        Next
        SaveRecords(sql, ds)
        ' New ids are found by range, taking every Id at or above the value read before the
        ' insert. With the old maximum at 41 and three new rows, the result is 42, 43 and 44.
        questionIds = getQuestionIdsFrom(lastQuestionId)
        ' Every returned question is linked to every given category, giving questions × categories
        ' rows. An empty categoryIds adds no rows.
        If questionIds.Length > 0 Then updateQuestionsCategories(categoryIds, questionIds)
        Return questionIds
    End Function
    'gets the ids of the questions starting at the given id
    Private Function getQuestionIdsFrom(ByVal lastQuestionId As Integer) As Integer()
        Dim sql As String = "SELECT Id FROM Questions WHERE Id >= " & lastQuestionId
        Dim drc As DataRowCollection = GetRows(sql)
        Dim questionIds As New List(Of Integer)
        For Each dr As DataRow In drc
            questionIds.Add(dr(0))
        Next
        Return questionIds.ToArray()
    End Function
    'Get question
    Public Function GetQuestion(ByVal questionId As Integer, Optional ByVal includeAllCategoryIds As Boolean = True) As Question
        ' Passing includeAllCategoryIds = False skips the link-table query, leaving the Question's
        ' category ids at whatever a new Question holds.
        Dim sql As String = "SELECT * FROM Questions WHERE Id = " & questionId
        Dim dr As DataRow = GetFirstRow(sql)
        Dim q As Question = getQuestionFromDataRow(dr)
        If includeAllCategoryIds Then
            'set Category ids
            q.setCategoryIds(getCategoryIdsByQuestionId(questionId))
        End If
        Return q
    End Function

    Public Sub UpdateQuestion(ByVal question As Question)
        ' Category links are rewritten before the question row is updated, as separate statements.
        ' A question with no category ids loses all its existing links.
        Dim sql As String = "UPDATE Questions SET QuestionText=@Question, Note=@Note, QuestionType=@QuestionType, Answer=@Answer, Rank=@Rank " & _
            "WHERE Id = " & question.getId
        Dim params As New Hashtable
        params.Add("Question", question.getText)
        params.Add("Note", question.getNote)
        params.Add("Answer", question.getAnswer)
        params.Add("QuestionType", question.getQuestionType)
        params.Add("Rank", question.getRank)
        'update categories
        If question.getCategoryIds.Count > 0 Then
            LinkQuestionToCategories(question.getId, question.getCategoryIds)
        Else
            deleteQuestionsCategoriesByQuestionId(question.getId)
        End If
        'update
        UpdateFirstRow(sql, params)
    End Sub

    'gets question category ids
    Private Function getCategoryIdsByQuestionId(ByVal questionId As Integer) As List(Of Integer)
        ' Returns one id per link row, and an empty list when the question has no links.
        Dim sql As String = "SELECT * FROM QuestionsCategories WHERE QuestionId = " & questionId
        Dim drc As DataRowCollection = GetRows(sql)
        Dim categoryIds As New List(Of Integer)
        For Each dr As DataRow In drc
            categoryIds.Add(dr("CategoryId"))
        Next
        Return categoryIds
    End Function

    'Links a question to categories
    Public Sub LinkQuestionToCategories(ByVal questionId As Integer, ByVal categoryIds As List(Of Integer))
        'first delete existing category
        deleteQuestionsCategoriesByQuestionId(questionId)
        'update questions categories table
        Dim sql As String = "SELECT * FROM QuestionsCategories"
        ' This question's links were already deleted, so categoryIds fully replaces them.
        ' Duplicate ids in the list each produce their own row.
        Dim ds As DataSet = GetDataSet(sql)
        For Each categoryId As Integer In categoryIds
            Dim dr As DataRow = ds.Tables(0).NewRow
            dr("CategoryId") = categoryId
            dr("QuestionId") = questionId
            ds.Tables(0).Rows.Add(dr)
        Next
        SaveRecords(sql, ds)
    End Sub

    'Updates QuestionsCategories from questions and categories
    Private Sub updateQuestionsCategories(ByVal categoryIds() As Integer, ByVal questionIds() As Integer)
        'update questions categories table
        Dim sql As String = "SELECT * FROM QuestionsCategories"
        ' Unlike LinkQuestionToCategories, nothing is deleted first, so these rows add to any
        ' links the questions already had. For example, 3 questions and 2 categories append 6
        ' rows.
        Dim ds As DataSet = GetDataSet(sql)
        For Each questionId As Integer In questionIds
            For Each categoryId As Integer In categoryIds
                Dim dr As DataRow = ds.Tables(0).NewRow
                dr("CategoryId") = categoryId
                dr("QuestionId") = questionId
                ds.Tables(0).Rows.Add(dr)
            Next
        Next
        SaveRecords(sql, ds)
    End Sub

    ''' <summary>
    ''' Does the same work from the category side: all links of categoryId are deleted, then one row
    ''' per question id is appended and saved. An empty list therefore leaves the category with no
    ''' questions.
    ''' </summary>
    Public Sub LinkCategoryToQuestions(ByVal categoryId As Integer, ByVal questionIds As List(Of Integer))
        'first delete existing category
        deleteQuestionsCategoriesByCategoryId(categoryId)
        'update questions categories table
        Dim sql As String = "SELECT * FROM QuestionsCategories"
        Dim ds As DataSet = GetDataSet(sql)
        For Each questionId As Integer In questionIds
            Dim dr As DataRow = ds.Tables(0).NewRow
            dr("CategoryId") = categoryId
            dr("QuestionId") = questionId
            ds.Tables(0).Rows.Add(dr)
        Next
        SaveRecords(sql, ds)
    End Sub

    'delete QuestionsCategories based on categoryId
    Private Sub deleteQuestionsCategoriesByCategoryId(ByVal categoryId As Integer)
        Dim sql As String = "DELETE * FROM QuestionsCategories WHERE CategoryId=" & categoryId
        ExecuteNonQuery(sql)
    End Sub

    'delete QuestionsCategories based on questionId
    Private Sub deleteQuestionsCategoriesByQuestionId(ByVal questionId As Integer)
        Dim sql As String = "DELETE * FROM QuestionsCategories WHERE QuestionId=" & questionId
        ExecuteNonQuery(sql)
    End Sub

    'gets all questions
    Public Function GetAllQuestions(Optional ByVal asDataset As Boolean = False)
        ' Passes an empty type, which GetQuestionsByType turns into an unfiltered SELECT. The
        ' result is a DataSet or a List(Of Question), depending on asDataset, returned as Object.
        Return GetQuestionsByType("", asDataset)
    End Function

    Public Function GetQuestionsDataSet() As DataSet
        'Get all questions
        Dim sql As String = "SELECT * FROM Questions"
        Return GetDataSet(sql)
    End Function

    'gets the questions of a category
    Public Function GetQuestionsByCategory(ByVal categoryId As Integer, Optional ByVal asDataset As Boolean = False)
        ' Joins through QuestionsCategories, so a question appears once per matching link row.
        ' Questions built here have no category ids set.
        Dim sql As String = "SELECT q.* FROM Questions q INNER JOIN QuestionsCategories PQ ON q.Id = PQ.QuestionId WHERE PQ.CategoryId = " & categoryId & ""
        If asDataset Then
            Return GetDataSet(sql)
        Else
            Dim drc As DataRowCollection = GetRows(sql)
            Dim questions As New List(Of Question)
            For Each dr As DataRow In drc
                questions.Add(getQuestionFromDataRow(dr))
            Next
            Return questions
        End If
    End Function

    Public Function GetQuestionsByType(ByVal questionType As String, Optional ByVal asDataset As Boolean = False)
        ' The filtered statement is built first, then replaced by an unfiltered one when
        ' questionType is empty.
        Dim sql As String = "SELECT q.* FROM Questions q WHERE q.QuestionType = '" & Replace(questionType, "'", "''") & "'"
        If questionType = "" Then
            sql = "SELECT * FROM Questions"
        End If
        If asDataset Then
            Return GetDataSet(sql)
        Else
            Dim drc As DataRowCollection = GetRows(sql)
            Dim questions As New List(Of Question)
            For Each dr As DataRow In drc
                questions.Add(getQuestionFromDataRow(dr))
            Next
            Return questions
        End If
    End Function

    'gets Question From a DataRow
    Private Function getQuestionFromDataRow(ByVal dr As DataRow) As Question
        ' Every column is read directly with no fallback, so a missing column or a value a setter
        ' cannot take raises an exception. getCategoryFromDataRow, by contrast, falls back to
        ' defaults for some columns.
        Dim q As Question
        q = New Question
        q.setText(dr("QuestionText"))
        q.setRank(dr("Rank"))
        q.setAnswer(dr("Answer"))
        q.setId(dr("Id"))
        q.setNote(dr("Note"))
        q.setQuestionType(dr("QuestionType"))
        Return q
    End Function

    'gets total number of questions in a category
    Public Function GetCategoryQuestionCount(ByVal categoryId As Integer) As Integer
        ' Counts link rows rather than distinct questions, using a named parameter. Any exception,
        ' such as a failed query, is reported as a count of 0.
        Dim sql As String = "SELECT COUNT(*) AS TotalQuestions FROM QuestionsCategories WHERE CategoryId = @CategoryId"
        Try
            Dim dr As DataRow = GetDataSet(sql, New Hashtable From {{"CategoryId", categoryId}}).Tables(0).Rows(0)
            Return dr("TotalQuestions")
        Catch ex As Exception
            Return 0
        End Try
    End Function
    'gets all QuestionIds from QuestionsCategories table, based on categoryId
    Public Function GetQuestionIdsByCategory(ByVal categoryId As Integer) As List(Of Integer)
        ' Returns one question id per link row, in the order the rows come back.
        Dim sql As String = "SELECT * FROM QuestionsCategories WHERE categoryId = " & categoryId
        Dim drc As DataRowCollection = GetRows(sql)
        Dim questionIds As New List(Of Integer)
        For Each row As DataRow In drc
            questionIds.Add(row("QuestionId"))
        Next
        Return questionIds
    End Function

#End Region

End Class
End Namespace
