Namespace CommonClass.tool
Public Class ErrorMessager
    ''' <summary>
    ''' Called from a Catch block: traces the error being handled (VB's Err holds it there).
    ''' </summary>
    Public Shared Sub ReportError()
        Trace.TraceError(Err.Description)
    End Sub
End Class
End Namespace
