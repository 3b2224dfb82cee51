' Manages quiz questions and their categories through one QuizRepository, returning reads either
' as typed lists or as DataSets. Most read methods come in pairs that call the same repository
' method with a final Boolean: False where a List of Question is returned, True where a DataSet is
' returned. Category-wide deletion and random picking both start from GetQuestionIds, the list of
' question ids linked to a category. RemoveQuestions deletes those ids in one call, while
' GetRandomQuestion picks one id and loads that question without its full category list. Questions
' and categories are built from plain values and then inserted, and the repository's integer
' results are returned.
Imports CommonClass.domain
Imports App.Data
Imports Utilities

Namespace ChatAutomation
    Public Class QuestionService

        ''' <summary>
        ''' Created with no arguments in the constructor and used by every method.
        ''' </summary>
        Private questionDAO As QuizRepository

        Public Sub New()
            Me.questionDAO = New QuizRepository()
        End Sub

        ''' <summary>
        ''' False here and True in GetQuestionData pick the return shape from the same repository
        ''' call.
        ''' </summary>
        Public Function GetQuestions(ByVal questionType As String) As List(Of Question)
            Return Me.questionDAO.GetQuestionsByType(questionType, False)
        End Function

        ''' <summary>
        ''' The result is returned typed as Object, so callers must cast it.
        ''' </summary>
        Public Function GetAllQuestions() As Object
            Return Me.questionDAO.GetAllQuestions(False)
        End Function

        Public Function GetQuestionsByCategory(categoryId As Integer) As List(Of Question)
            Return Me.questionDAO.GetQuestionsByCategory(categoryId, False)
        End Function

        Public Function GetQuestionDataSet(ByVal categoryId As Integer) As DataSet
            Return Me.questionDAO.GetQuestionsByCategory(categoryId, True)
        End Function

        Public Function GetAllQuestionData() As DataSet
            Return Me.questionDAO.GetAllQuestions(True)
        End Function

        ''' <summary>
        ''' Uses a separate repository method that takes no type or category filter.
        ''' </summary>
        Public Function LoadQuestionTable() As DataSet
            Return Me.questionDAO.GetQuestionsDataSet()
        End Function

        Public Function GetQuestionData(ByVal questionType As String) As DataSet
            Return Me.questionDAO.GetQuestionsByType(questionType, True)
        End Function

        ''' <summary>
        ''' Delegates to the id overload; selectedQuestion must not be Nothing.
        ''' </summary>
        Public Sub RemoveQuestion(ByVal selectedQuestion As Question)
            Me.RemoveQuestion(selectedQuestion.getId())
        End Sub 'RemoveQuestion

        ''' <summary>
        ''' Nothing or an empty array returns early, so clearing a category with no questions makes
        ''' no repository call.
        ''' </summary>
        Public Sub RemoveQuestions(ByVal questionIds As Integer())
            If IsNothing(questionIds) OrElse questionIds.Length < 1 Then
                Return
            End If
            Me.questionDAO.DeleteQuestions(questionIds)
        End Sub 'RemoveQuestions

        ''' <summary>
        ''' Collects the ids first and then deletes them as one batch. The list from GetQuestionIds
        ''' must not be Nothing, because ToArray is called on it.
        ''' </summary>
        Public Sub ClearCategoryQuestions(ByVal categoryId As Integer)
            Dim questionIds As List(Of Integer)
            questionIds = GetQuestionIds(categoryId)
            Me.RemoveQuestions(questionIds.ToArray())
        End Sub

        Public Sub PurgeQuestions()
            Me.questionDAO.PurgeUnusedLinks()
        End Sub

        Public Sub DeleteQuestionsOfCategory(ByVal selectedCategory As Category)
            Me.DeleteQuestionsOfCategory(selectedCategory.getId())
        End Sub

        ''' <summary>
        ''' Passes the id to the repository's DeleteCategory; the Category overload above funnels
        ''' into this one.
        ''' </summary>
        Public Sub DeleteQuestionsOfCategory(ByVal categoryId As Integer)
            Me.questionDAO.DeleteCategory(categoryId)
        End Sub

        Public Sub ResetQuestions()
            Me.questionDAO.DeleteAllQuestions()
        End Sub

        Public Sub RemoveQuestion(ByVal questionId As Integer)
            Me.questionDAO.DeleteQuestion(questionId)
        End Sub 'RemoveQuestion

        ''' <summary>
        ''' The result of InsertQuestion is converted with CInt, so a value that cannot be converted
        ''' to Integer throws InvalidCastException here.
        ''' </summary>
        Public Function SaveQuestion(ByVal selectedQuestion As Question) As Integer
            Return CInt(Me.questionDAO.InsertQuestion(selectedQuestion))
        End Function

        ''' <summary>
        ''' All questions and the categoryIds array go to a single bulk insert; the returned array
        ''' comes straight from the repository.
        ''' </summary>
        Public Function AssignQuestionCategories(ByVal questions As Question(), ByVal categoryIds() As Integer) As Integer()
            Return Me.questionDAO.BulkInsertQuestions(questions, categoryIds)
        End Function

        Public Sub LinkQuestions(ByVal categoryId As Integer, ByVal questionIds As List(Of Integer))
            Me.questionDAO.LinkCategoryToQuestions(categoryId, questionIds)
        End Sub

        Public Function GetQuestion(ByVal questionId As Integer, Optional includeAllCategoryIds As Boolean = True) As Question
            Return Me.questionDAO.GetQuestion(questionId, includeAllCategoryIds)
        End Function

        ''' <summary>
        ''' Sets the type, text, answer, note (empty by default) and category ids before calling
        ''' SaveQuestion. The Integer from SaveQuestion is returned typed as Object.
        ''' </summary>
        Public Function CreateQuestion(ByVal text As String,
                                       ByVal answer As String,
                                       ByVal categoryIds As List(Of Integer),
                                       ByVal questionType As String,
                                       Optional note As String = "") As Object
            Dim newQuestion As Question
            newQuestion = New Question()
            newQuestion.setQuestionType(questionType)
            newQuestion.setText(text)
            newQuestion.setAnswer(answer)
            newQuestion.setNote(note)
            newQuestion.setCategoryIds(categoryIds)
            Return Me.SaveQuestion(newQuestion)
        End Function

        Public Sub UpdateQuestion(ByVal selectedQuestion As Question)
            Me.questionDAO.UpdateQuestion(selectedQuestion)
        End Sub 'UpdateQuestion

        ''' <summary>
        ''' Uses the same trimming rule as the forum service: "  " becomes empty and returns 0
        ''' without an insert. Otherwise the result of SaveCategory is returned, and categoryType is
        ''' stored unchanged.
        ''' </summary>
        Public Function CreateCategory(ByVal categoryName As String, ByVal categoryDescription As String, ByVal categoryType As String) As Integer
            Dim newCategory As Category
            categoryName = Trim(categoryName)
            If categoryName = EMPTY_STRING Then
                Return 0
            End If
            newCategory = New Category()
            newCategory.setDescription(categoryDescription)
            newCategory.setName(categoryName)
            newCategory.setCategoryType(categoryType)
            Return Me.SaveCategory(newCategory)
        End Function

        Public Function SaveCategory(ByVal selectedCategory As Category) As Integer
            Return Me.questionDAO.InsertCategory(selectedCategory)
        End Function

        ''' <summary>
        ''' By default, lists "trivia" categories ordered by "name".
        ''' </summary>
        Public Function GetCategories(Optional ByVal categoryType As String = "trivia", Optional ByVal orderBy As String = "name") As List(Of Category)
            Return Me.questionDAO.ListCategories(categoryType, orderBy)
        End Function

        Public Function GetCategoryData(ByVal categoryId As Integer) As Object
            Return Me.questionDAO.GetCategory(categoryId)
        End Function

        ''' <summary>
        ''' Writes selectedCategory through UpdateCategory exactly as given; nothing on it is
        ''' changed here.
        ''' </summary>
        Public Sub ArchiveCategory(ByVal selectedCategory As Category)
            Me.questionDAO.UpdateCategory(selectedCategory)
        End Sub

        Public Function GetQuestionIds(ByVal categoryId As Integer) As List(Of Integer)
            Return Me.questionDAO.GetQuestionIdsByCategory(categoryId)
        End Function

        ''' <summary>
        ''' The id is turned into a String with CStr, and the other overload turns it back with
        ''' CInt, so both overloads share one path.
        ''' </summary>
        Public Function GetRandomQuestion(selectedCategory As Category) As Question
            Return Me.GetRandomQuestion(CStr(selectedCategory.getId()))
        End Function

        ''' <summary>
        ''' The id arrives as a string, so a non-numeric value such as "abc" makes the CInt call
        ''' below throw.
        ''' </summary>
        Public Function GetRandomQuestion(ByVal categoryId As String) As Question
            Dim questionIds As List(Of Integer)
            Dim randomNumber As Integer

            questionIds = Me.GetQuestionIds(CInt(categoryId))

            'Found no question in question stack. No need to continue to get
            'one random question to display.
            If 1 > questionIds.Count() Then
                Return Nothing
            End If
            ' The random value is used directly as an index into questionIds. For a category with
            ' 3 ids, the bounds passed are 0 and 3.
            randomNumber = AppUtility.RandomInt(0, questionIds.Count())

            ' False skips loading all category ids, so the returned Question carries less category
            ' data than it would with GetQuestion's default of True.
            Return Me.GetQuestion(questionIds(randomNumber), False)
        End Function

    End Class
End Namespace
