Namespace Support
Public Class ChatSession
    'private declarations 

    Dim Mcounter As ChatAutomation.r = Nothing

End Class
End Namespace
