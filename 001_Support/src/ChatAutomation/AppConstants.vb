Namespace ChatAutomation
''' <summary>
''' Values and checks shared by the services
''' </summary>
Public Module AppConstants
    Public Const EMPTY_STRING As String = ""
    'the role and name of a user nobody has set
    Public Const DEFAULT_STR As String = "default"
    'the orders of GetTopUsers
    Public Const GENERAL_SCORE As String = "score"
    Public Const GENERAL_BANK As String = "bank"

    'a role as the services compare it
    Public Function NormalizeRole(ByVal role As String) As String
        Return LCase(Trim(role))
    End Function

    Public Function IsEmpty(ByVal text As String) As Boolean
        Return String.IsNullOrEmpty(text)
    End Function
End Module
End Namespace
