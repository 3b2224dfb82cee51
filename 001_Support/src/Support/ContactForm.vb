Imports Utilities

Namespace Support
''' <summary>
''' The popup that leads to the page of a program
''' </summary>
Public Class ContactForm
    Inherits Form

    ''' <summary>
    ''' Stays 0 until SetProgramId is called, so a click before that passes 0 to OpenProjectPage.
    ''' </summary>
    Private programId As Integer
    Private WithEvents lnkProgram As New LinkLabel()

    Public Sub New()
        Text = AppResources.AppTitle
        ClientSize = New Size(260, 60)
        ' With Manual positioning the form appears at its Location, which is (0,0) unless the
        ' caller sets it.
        StartPosition = FormStartPosition.Manual
        lnkProgram.Text = "Open the program's page"
        lnkProgram.Dock = DockStyle.Fill
        lnkProgram.TextAlign = ContentAlignment.MiddleCenter
        Controls.Add(lnkProgram)
    End Sub

    Public Sub SetProgramId(ByVal programId As Integer)
        Me.programId = programId
    End Sub

    Private Sub lnkProgram_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkProgram.LinkClicked
        ' The second argument passed is always 0.
        AppUtility.OpenProjectPage(programId, 0)
    End Sub
End Class
End Namespace
