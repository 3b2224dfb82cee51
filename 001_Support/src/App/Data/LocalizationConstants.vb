' Declares an empty LocalizationConstants class in the App.Data namespace.
Namespace App.Data
    Public Class LocalizationConstants
    End Class
End Namespace
