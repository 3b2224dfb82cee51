' Declares a contract for any type that can supply a text label.
Namespace ChatAutomation
Public Interface IDisplayable
    Function GetLabel() As String
End Interface
End Namespace
