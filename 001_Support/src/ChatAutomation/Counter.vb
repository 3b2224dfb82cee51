Namespace ChatAutomation
''' <summary>
''' The type of ChatSession's counter field; no member of it is used.
''' </summary>
Public Class Counter
End Class
End Namespace
