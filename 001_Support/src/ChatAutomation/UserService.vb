' Wraps a UserRepository to look up, create, update and delete user accounts, and to adjust their
' bank and score values. Every public method goes through the repository held in the database
' field. Bank and score additions read the current value, add to it and write the sum back, so
' each addition takes two separate repository calls. GetScore and GetBank create a zero-valued
' account when the lookup throws, so the first read for an unknown name also registers that user.
' Rank checks turn the stored role into an integer and compare it with a threshold.
Imports App.Data
Imports CommonClass.domain

Namespace ChatAutomation
	Public Class UserService
		''' <summary>
		''' The constructor replaces this repository with one built from its connection string
		''' argument, so every method uses the constructor's repository.
		''' </summary>
		Private database As UserRepository = New UserRepository("")
		
		Private Const BLACK_LIST_COL As Integer = 0
		Private Const NAME_COL As Integer = 1
		Private Const role_COL As Integer = 2
		Private Const SCORE_COL As Integer = 3
		
		Public Sub New(Optional connectionString As String = "DataConnectionString")
			database = New UserRepository(connectionString)
		End Sub
		
		Public Function GetUserNames() As List(Of String)
			Return database.GetUsernames()
		End Function
		
		Public Function GetUsers() As List(Of User)
			Return database.GetAllUsers()
		End Function
		
		Public Function SaveUsers(users As User()) As Boolean
			
		End Function
		
		Public Function GetUser(username As String, Optional rank As String = "score or bank") As User
			Return database.FindUserByName(username, rank)
		End Function
		
		Public Function GetUserDataSet() As DataSet
			Return database.GetUsersTable()
		End Function
		
		''' <summary>
		''' Builds the account in memory only: unlike CreateUser, it never calls AddUser, so nothing
		''' is stored.
		''' </summary>
		Public Function CreateDefaultUser()
			Dim account As User = New User()
			account.setUsername(DEFAULT_STR)
			account.setRole(DEFAULT_STR)
			account.setIsBanned(False)
			account.setScore(0)
			account.setCreationDate(Date.Now())
			account.setBank(0)
			Return account
		End Function
		
		''' <summary>
		''' Stamps the creation date with the current time and returns the repository's AddUser
		''' result.
		''' </summary>
		Public Function CreateUser(username As String, role As String, isBanned As Boolean, score As Integer, bank As Double)
			Dim account As User = New User()
			account.setUsername(username)
			account.setRole(role)
			account.setIsBanned(isBanned)
			account.setScore(score)
			account.setCreationDate(Date.Now())
			account.setBank(bank)
			Return AddUser(account)
		End Function
		
		Public Function AddUser(user As User) As Integer
			Return database.AddUser(user)
		End Function
		
		''' <summary>
		''' No creation date is set here, so the repository receives whatever value New User()
		''' leaves in that field.
		''' </summary>
		Public Sub UpdateUser(username As String, role As String, isBanned As Boolean, score As Integer, bank As Double)
			Dim account As User = New User()
			account.setUsername(username)
			account.setRole(role)
			account.setIsBanned(isBanned)
			account.setScore(score)
			account.setBank(bank)
			SaveUser(account)
		End Sub
		
		Public Sub SaveUser(user As User)
			database.UpdateUser(user)
		End Sub
		
		Public Function CheckUserExists(username As String)
			Return UserExists(username)
		End Function
		
		''' <summary>
		''' An unknown name counts as missing only if FindUserByName returns Nothing; an exception
		''' from the repository propagates to the caller.
		''' </summary>
		Public Function UserExists(username As String)
			Dim account As User
			account = GetUser(username)
			If account Is Nothing Then
				Return False
			End If
			Return True
		End Function
		
		Public Sub DeleteUser(username As String)
			database.DeleteUser(username)
		End Sub
		
		Public Sub ResetStore()
			database.DeleteAllUsers()
		End Sub
		
		''' <summary>
		''' Example: a stored bank of 10 plus an amount of 5.5 writes and returns 15.5. A missing
		''' user is first created by GetBank with a bank of 0.
		''' </summary>
		Public Function AddToBank(username As String, ByVal amount As Double) As Double
			amount = GetBank(username) + amount
			UpdateBank(username, amount)
			Return amount
		End Function
		
		''' <summary>
		''' GetScore returns a Double, so the sum is converted back with CInt. A stored 7 plus 3
		''' writes and returns 10.
		''' </summary>
		Public Function AddScore(username As String, ByVal score As Integer) As Integer
			score = CInt(score + GetScore(username))
			UpdateScore(username, score)
			Return score
		End Function
		
		Public Function RecordScore(score As Integer) As Integer
			database.DeleteUsersWithScore(score)
		End Function
		
		''' <summary>
		''' Any exception, including the NullReferenceException from calling getScore on Nothing,
		''' triggers CreateUser, and the method returns 0.
		''' </summary>
		Public Function GetScore(username As String) As Double
			Dim score As Integer = 0
			Dim account As User
			Try
				account = database.FindUserByName(username, DEFAULT_STR)
				score = account.getScore()
			Catch ex As Exception
				CreateUser(username, DEFAULT_STR, False, 0, 0)
			End Try
			Return score
		End Function
		
		Public Function GetBank(username As String) As Double
			Dim bank As Double = 0
			Dim account As User
			Try
				account = database.FindUserByName(username, DEFAULT_STR)
				bank = account.getBank()
			Catch ex As Exception
				CreateUser(username, DEFAULT_STR, False, 0, 0)
			End Try
			Return bank
		End Function
		
		Public Sub UpdateBank(username As String, amount As Double)
			database.SetBank(username, amount)
		End Sub
		
		''' <summary>
		''' CInt rounds to the nearest integer and sends halves to the even neighbor, so 2.5 is
		''' stored as 2 and 3.5 as 4.
		''' </summary>
		Public Sub UpdateScore(username As String, amount As Double)
			database.SetScore(username, CInt(amount))
		End Sub
		
		''' <summary>
		''' A missing user is ranked as if its role were DEFAULT_STR, without storing any account.
		''' </summary>
		Public Function GetRank(username As String) As Integer
			Dim account As User = GetUser(username)
			Dim isMissing As Boolean = account Is Nothing
			If isMissing Then
				account = New User()
				account.setUsername(username)
				account.setRole(DEFAULT_STR)
			End If
			Return GetRank(account)
		End Function
		
		Public Function GetRank(user As User) As Integer
			Return GetRoleRank(user.getRole())
		End Function

		''' <summary>
		''' Roles are normalized before matching, and any role that no case matches ranks 0.
		''' </summary>
		Private Function GetRoleRank(role As String) As Integer
			Dim userRole As Integer = Nothing
			role = NormalizeRole(role)
			Select Case role
				Case ""
					userRole = 3
				Case DEFAULT_STR
					userRole = 2
				Case ""
					userRole = 1
				Case Else
					userRole = 0
			End Select
			
			Return userRole
		End Function
		
		''' <summary>
		''' The thresholds are cumulative: a rank of 3 passes IsRanked, IsAdvanced and IsExpert
		''' alike.
		''' </summary>
		Public Function IsRanked(username As String)
			Return GetRank(username) >= 1
		End Function
		
		Public Function IsAdvanced(username As String)
			Return GetRank(username) >= 2
		End Function
		
		Public Function IsExpert(username As String)
			Return GetRank(username) >= 3
		End Function
		
		''' <summary>
		''' This checks only the supplied list, not the stored banned flag. List.Contains compares
		''' names with default string equality, which is case-sensitive.
		''' </summary>
		Public Function isBanned(userList As List(Of String), username As String) As Boolean
			Dim banned As Boolean = userList.Contains(username)
			If banned Then
				Return True
			Else
				Return False
			End If
		End Function
		
		Public Function GetTopUsers(number As Integer, sortBy As String) As List(Of User)
			Return database.GetTopUsers(number, sortBy)
		End Function
		
		Public Function GetTopUsersArray(number As Integer) As User()
			Return database.GetTopUsers(number, GENERAL_SCORE).ToArray
		End Function
		
		''' <summary>
		''' Sorts by GENERAL_BANK, whereas GetTopUsersArray sorts by GENERAL_SCORE.
		''' </summary>
		Public Function GetTopUsersCopy(number As Integer) As User()
			Return database.GetTopUsers(number, GENERAL_BANK).ToArray
		End Function

	End Class
End Namespace
