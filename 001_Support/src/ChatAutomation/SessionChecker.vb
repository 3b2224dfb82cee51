' Downloads the page at AppResources.ann plus "dataSource" and reports a timeout (True) whenever
' the returned text is non-empty.
Imports Support
Imports Utilities

Namespace ChatAutomation
Public Class SessionChecker
	Public Sub New()
	End Sub
	
	Public Function IsTimedOut() As Boolean
		Dim path As String = AppResources.ann & "dataSource"

		Dim data As String = AppUtility.DownloadPage(path, 60, "")

		If (StrComp(data, "", CompareMethod.Binary) = 0) Then
			Return False
		Else
			Return True
		End If

	End Function
End Class
End Namespace
