''' <summary>
''' The code's hidden strings pass through here. Nothing is decoded: each string comes back as it was given.
''' </summary>
Public Class StringDecryptor
    Public Shared Function Decrypt(ByVal text As String) As String
        Return text
    End Function
End Class
