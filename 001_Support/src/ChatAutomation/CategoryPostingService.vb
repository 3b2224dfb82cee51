' Manages forum categories and the text postings filed under them through a ForumRepository, and
' loads postings into Windows Forms controls. The constructor builds the repository from the given
' connection string argument and runs its column check before any other call can run. Every later
' method then goes through that one repository instance. Name-based removal first looks the
' category up to get its id. The list methods fetch postings by category id and put the TextEntry
' objects themselves into a ListBox. Editing is handed to a new EditorForm, which receives the
' target list and a service instance.
Imports System.Windows.Forms
Imports CommonClass.domain
Imports App.Chat
Imports App.Data
Imports Support
Imports Utilities

Namespace ChatAutomation
    ''' <summary>
    ''' Service class for Category class.
    ''' </summary>
    Public Class CategoryPostingService

        ''' <summary>
        ''' Created once in the constructor and used by every public method; it is never replaced
        ''' afterwards.
        ''' </summary>
        Private forumDAO As ForumRepository

        ''' <summary>
        ''' The optional argument defaults to "DataConnectionString" and is passed unchanged to
        ''' ForumRepository; EnsureColumnExists runs once per service instance, before any query.
        ''' </summary>
        Public Sub New(Optional connectionString As String = "DataConnectionString")
            Me.forumDAO = New ForumRepository(connectionString)
            Me.forumDAO.EnsureColumnExists()
        End Sub

        ''' <summary>
        ''' The name is trimmed first, so "  News " is stored as "News" and a name of only spaces
        ''' counts as empty. An empty name returns 0 without touching the database; otherwise the
        ''' result is whatever InsertCategory returns. The description is not trimmed.
        ''' </summary>
        Public Function AddCategory(ByVal categoryName As String, ByVal categoryDescription As String) As Integer
            Dim newCategory As Category
            Dim nameIsEmpty As Boolean
            categoryName = Trim(categoryName)
            nameIsEmpty = (categoryName = EMPTY_STRING)
            If nameIsEmpty Then
                Return 0
            End If
            newCategory = New Category()
            newCategory.setDescription(categoryDescription)
            newCategory.setName(categoryName)
            Return Me.forumDAO.InsertCategory(newCategory)
        End Function

        ''' <summary>
        ''' The key and checkKey values are passed through untouched; with the defaults, an empty
        ''' key and False are sent.
        ''' </summary>
        Public Function SubmitPosting(ByVal categoryId As Integer, ByVal postingText As String, Optional key As String = "", Optional checkKey As Boolean = False) As Integer
            Return Me.forumDAO.InsertPosting(categoryId, postingText, key, checkKey)
        End Function

        ''' <summary>
        ''' An empty name returns without a repository call. The name is not trimmed here, unlike in
        ''' AddCategory, so " " still reaches DeleteCategoryByName.
        ''' </summary>
        Public Sub DeleteCategory(ByVal categoryName As String)
            If categoryName = EMPTY_STRING Then
                Return
            End If
            Me.forumDAO.DeleteCategoryByName(categoryName)
        End Sub 'DeleteCategory

        ''' <summary>
        ''' With deleteAllPostingToo set, the category is first resolved by name and deleted by id
        ''' through RemoveCategory; the delete by name then runs in both cases. selectedCategory
        ''' must not be Nothing, since getName is called on it.
        ''' </summary>
        Public Sub DeleteCategory(ByVal selectedCategory As Category, Optional deleteAllPostingToo As Boolean = False)
            If deleteAllPostingToo Then
                Me.RemoveCategory(selectedCategory.getName())
            End If
            Me.DeleteCategory(selectedCategory.getName())
        End Sub

        ''' <summary>
        ''' Only asks the repository to clear categories; nothing is reloaded here.
        ''' </summary>
        Public Sub Refresh()
            Me.forumDAO.ClearCategories()
        End Sub

        ''' <summary>
        ''' orderBy defaults to "name" and is handed to the repository as is.
        ''' </summary>
        Public Function GetCategories(Optional ByVal orderBy As String = "name") As List(Of Category)
            Return Me.forumDAO.GetCategories(orderBy)
        End Function

        ''' <summary>
        ''' The name must match an existing category, because the lookup result is used directly
        ''' without a Nothing check.
        ''' </summary>
        Public Sub RenameCategory(ByVal categoryName As String)
            Dim foundCategory As Category
            foundCategory = Me.FindCategory(categoryName)
            foundCategory.setName(categoryName)
            Me.forumDAO.UpdateCategory(foundCategory)
        End Sub

        ''' <summary>
        ''' Builds a fresh TextEntry carrying only the key, id and text, then saves it through
        ''' SavePosting with the same checkKey flag.
        ''' </summary>
        Public Sub UpdatePosting(ByVal postingId As Integer, ByVal postingText As String, Optional postingKey As String = "", Optional checkKey As Boolean = False)
            Dim posting As New TextEntry()
            posting.SetKey(postingKey)
            posting.SetId(postingId)
            posting.SetText(postingText)
            Me.SavePosting(posting, checkKey)
        End Sub

        Public Sub SavePosting(posting As TextEntry, Optional checkKey As Boolean = False)
            Me.forumDAO.UpdatePosting(posting, checkKey)
        End Sub

        Public Sub SaveCategory(ByVal selectedCategory As Category)
            Me.forumDAO.UpdateCategory(selectedCategory)
        End Sub

        Public Function FindCategory(ByVal categoryName As String) As Category
            Return Me.forumDAO.FindCategoryByName(categoryName)
        End Function

        Public Function FindCategory(ByVal categoryId As Integer) As Category
            Return Me.forumDAO.FindCategoryById(categoryId)
        End Function

        Public Function GetPostings(ByVal categoryName As String) As List(Of TextEntry)
            Return Me.forumDAO.GetPostingsByCategoryName(categoryName)
        End Function

        ''' <summary>
        ''' The repository result is returned typed as Object, so callers must cast it.
        ''' </summary>
        Public Function GetPosting(ByVal postingId As Integer) As Object
            Return Me.forumDAO.FindPostingById(postingId)
        End Function

        Public Function GetPostings(ByVal categoryId As Integer) As List(Of TextEntry)
            Return Me.forumDAO.GetPostingsByCategoryId(categoryId)
        End Function

        ''' <summary>
        ''' Resolves the name to an id via FindCategoryByName and deletes by that id. The category
        ''' must exist, since getId is called on the lookup result.
        ''' </summary>
        Public Sub RemoveCategory(ByVal categoryName As String)
            Dim foundCategory As Category
            foundCategory = Me.forumDAO.FindCategoryByName(categoryName)
            Me.RemoveCategory(foundCategory.getId())
        End Sub

        Public Sub RemoveCategory(ByVal categoryId As Integer)
            Me.forumDAO.DeleteCategoryById(categoryId)
        End Sub

        Public Sub DeletePosting(ByVal postingId As Integer)
            Me.forumDAO.DeletePosting(postingId)
        End Sub

        ''' <summary>
        ''' The list box is cleared before loading, so calling this twice still shows each posting
        ''' once. The items are the TextEntry objects themselves, so the ListBox gets their
        ''' displayed text from them.
        ''' </summary>
        Public Sub FillPostingList(ByVal categoryId As Integer, ByVal targetListBox As ListBox)
            Dim postings As List(Of TextEntry)
            Dim posting As TextEntry
            targetListBox.Items.Clear()
            postings = Me.GetPostings(categoryId)
            For Each posting In postings
                targetListBox.Items.Add(posting)
            Next
        End Sub

        ''' <summary>
        ''' Refreshing is the same full clear-and-reload as FillPostingList.
        ''' </summary>
        Public Sub RefreshPostingList(ByVal categoryId As Integer, ByVal targetListBox As ListBox)
            Me.FillPostingList(categoryId, targetListBox)
        End Sub

        ''' <summary>
        ''' Creates a new EditorForm on each call and passes every argument, including the optional
        ''' combo box, to Configure. AppUtility.CenterPopup then places it against parentForm. The
        ''' service used by the form is the postingService argument rather than Me.
        ''' </summary>
        Public Sub ShowPostingDialog(ByVal action As String,
                                     ByVal categoryId As Integer,
                                     ByVal targetListBox As ListBox,
                                     ByVal parentForm As Form,
                                     ByVal postingService As CategoryPostingService,
                                     Optional posting As TextEntry = Nothing,
                                     Optional key As String = "",
                                     Optional note As String = "Please enter text then submit your information.",
                                     Optional cmbList As ComboBox = Nothing)
            Dim postingForm As EditorForm
            postingForm = New EditorForm()
            postingForm.Configure(action, categoryId, posting, targetListBox, postingService, key, note, cmbList)
            AppUtility.CenterPopup(parentForm, postingForm)
        End Sub

    End Class
End Namespace
