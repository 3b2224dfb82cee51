' Declares a chat session class whose only state is a counter field, initially Nothing.
Namespace Support
Public Class ChatSession
    'private declarations 

    Dim counter As ChatAutomation.Counter = Nothing

End Class
End Namespace
