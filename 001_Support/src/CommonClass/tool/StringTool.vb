Imports Utilities

Namespace CommonClass.tool
Public Class StringTool
    Public Shared Function ToLower(ByVal text As String) As String
        ' Lowercases with VB's LCase.
        Return LCase(text)
    End Function

    Public Shared Function ConvertToTitle(ByVal text As String) As String
        ' A new AppUtility is built on every call, and the casing itself is done by its
        ' ToProperCase.
        Return New AppUtility().ToProperCase(text)
    End Function
End Class
End Namespace
