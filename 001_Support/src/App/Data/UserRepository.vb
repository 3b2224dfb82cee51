Imports System.Data.OleDb
Imports Support
Imports Utilities
Imports CommonClass.domain
Imports ChatAutomation

Namespace App.Data
    ''' <summary>
    ''' The chat users of the Users table
    ''' </summary>
    Public Class UserRepository
        Inherits OleDbRepositoryBase

        ''' <summary>
        ''' The argument is the name of a connection-string setting, not the connection text itself.
        ''' AppUtility.GetConnectionString turns that name into the text that opens the OleDb
        ''' connection, and the name is kept in ConnectionString2.
        ''' </summary>
        Public Sub New(Optional ByVal connectionString As String = "DataConnectionString")
            Me.ConnectionString2 = connectionString
            Me.Connection2 = New OleDbConnection(AppUtility.GetConnectionString(connectionString))
        End Sub

        Public Function GetUsernames() As List(Of String)
            Dim usernames As New List(Of String)
            ' Only the Username column is read; CStr throws on a NULL username instead of skipping
            ' the row.
            For Each row As DataRow In GetRows("SELECT Username FROM Users")
                usernames.Add(CStr(row("Username")))
            Next
            Return usernames
        End Function

        Public Function GetAllUsers() As List(Of User)
            Return ToUsers(GetRows("SELECT * FROM Users"))
        End Function

        Public Function GetUsersTable() As DataSet
            Return GetDataSet("SELECT * FROM Users")
        End Function

        'gets the user of that name, Nothing when there is none
        Public Function FindUserByName(ByVal username As String, ByVal rank As String) As User
            ' The name is matched by the database's own text comparison. When several rows match,
            ' the first row the query returns is the one used.
            Dim users As List(Of User) = ToUsers(GetDataSet("SELECT * FROM Users WHERE Username = @Username", NameOnly(username)).Tables(0).Rows)
            ' An empty result yields Nothing, so callers must check before using the user.
            If users.Count = 0 Then
                Return Nothing
            End If
            Return users(0)
        End Function

        Public Function AddUser(ByVal user As User) As Integer
            ' The hashtable keys from ValuesOf match the @-names in the statement, and
            ' CreationDate is taken from the user object rather than set by the database.
            Return InsertRow("INSERT INTO Users (Username, Role, IsBanned, Score, Bank, CreationDate) VALUES (@Username, @Role, @IsBanned, @Score, @Bank, @CreationDate)", ValuesOf(user))
        End Function

        'updates the user of that name; throws when there is none
        Public Sub UpdateUser(ByVal user As User)
            ' Every column except Username and CreationDate is overwritten from the user object.
            ' The name only selects the row, so a user can't be renamed here.
            UpdateFirstRow("UPDATE Users SET Role = @Role, IsBanned = @IsBanned, Score = @Score, Bank = @Bank WHERE Username = @Username", ValuesOf(user))
        End Sub

        Public Sub DeleteUser(ByVal username As String)
            ' A name that matches no row deletes nothing.
            ExecuteWithValues("DELETE FROM Users WHERE Username = @Username", NameOnly(username))
        End Sub

        Public Sub DeleteAllUsers()
            ' No condition, so the whole Users table is emptied.
            ExecuteNonQuery("DELETE FROM Users")
        End Sub

        Public Sub DeleteUsersWithScore(ByVal score As Integer)
            ' Removes every user whose score equals the value exactly; for example, 0 removes all
            ' users at score 0.
            ExecuteWithValues("DELETE FROM Users WHERE Score = @Score", New Hashtable From {{"Score", score}})
        End Sub

        Public Sub SetBank(ByVal username As String, ByVal amount As Double)
            ' Only the named user's Bank changes; an unknown name matches no row and changes
            ' nothing.
            ExecuteWithValues("UPDATE Users SET Bank = @Bank WHERE Username = @Username", New Hashtable From {{"Bank", amount}, {"Username", username}})
        End Sub

        Public Sub SetScore(ByVal username As String, ByVal score As Integer)
            ' Same pattern as SetBank, for the Score column.
            ExecuteWithValues("UPDATE Users SET Score = @Score WHERE Username = @Username", New Hashtable From {{"Score", score}, {"Username", username}})
        End Sub

        'gets the first users by score (GENERAL_SCORE) or by bank (GENERAL_BANK)
        Public Function GetTopUsers(ByVal number As Integer, ByVal sortBy As String) As List(Of User)
            ' Score is the order for any sortBy other than GENERAL_BANK, including GENERAL_SCORE,
            ' Nothing or an unknown text.
            Dim column As String = "Score"
            If sortBy = GENERAL_BANK Then
                column = "Bank"
            End If
            ' The concatenated column can only be Score or Bank, never caller text. Every row is
            ' read, with the highest value first.
            Dim users As List(Of User) = ToUsers(GetRows("SELECT * FROM Users ORDER BY " & column & " DESC"))
            ' Trims in memory to the first number users. With 10 rows and number 3, RemoveRange(3,
            ' 7) leaves indexes 0 to 2; a number at or above the count keeps everything, 0 leaves
            ' an empty list, and a negative number makes RemoveRange throw.
            If users.Count > number Then
                users.RemoveRange(number, users.Count - number)
            End If
            Return users
        End Function

        Private Shared Function NameOnly(ByVal username As String) As Hashtable
            Return New Hashtable From {{"Username", username}}
        End Function

        ''' <summary>
        ''' Keys are the parameter names without the @ sign, and the same table feeds both the
        ''' insert and the update statements.
        ''' </summary>
        Private Shared Function ValuesOf(ByVal user As User) As Hashtable
            Dim values As New Hashtable
            values.Add("Username", user.getUsername())
            values.Add("Role", user.getRole())
            values.Add("IsBanned", user.getIsBanned())
            values.Add("Score", user.getScore())
            values.Add("Bank", user.getBank())
            values.Add("CreationDate", user.getCreationDate())
            Return values
        End Function

        ''' <summary>
        ''' A NULL Role becomes "", and a NULL CreationDate leaves the user's default date. A NULL
        ''' Username, IsBanned, Score or Bank makes its conversion throw.
        ''' </summary>
        Private Shared Function ToUsers(ByVal rows As DataRowCollection) As List(Of User)
            Dim users As New List(Of User)
            For Each row As DataRow In rows
                Dim user As New User
                user.setUsername(CStr(row("Username")))
                user.setRole(If(IsDBNull(row("Role")), "", CStr(row("Role"))))
                user.setIsBanned(CBool(row("IsBanned")))
                user.setScore(CInt(row("Score")))
                user.setBank(CDbl(row("Bank")))
                If Not IsDBNull(row("CreationDate")) Then
                    user.setCreationDate(CDate(row("CreationDate")))
                End If
                users.Add(user)
            Next
            Return users
        End Function
    End Class
End Namespace
