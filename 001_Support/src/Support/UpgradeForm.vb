' Shows a topmost tool-window dialog with a message and clickable images that open an upgrade
' link. Callers set the text with ShowMessage or SetRtfMessage before the form loads, because the
' Load handler copies messageText into txtUpgrade once. Clicking either image opens the link, then
' closes and disposes the form.
Imports Support.AppResources


Namespace Support
Public Class UpgradeForm


#Region "COMMON LOCAL VARIABLE DECLARATION"
    ''' <summary>
    ''' Holds the caller's text until Load; it may be RTF or plain text.
    ''' </summary>
    Private messageText As String
#End Region

#Region "ALL EVENTS"

    Private Sub _FormForeColorChanged(sender As Object, e As EventArgs) Handles Me.ForeColorChanged
    End Sub

    Private Sub _FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub


    ''' <summary>
    ''' When is10Dollars is True, hides img and shows img10; both open the same link.
    ''' </summary>
    Public Sub ShowMessage(ByVal strMessage As String, Optional is10Dollars As Boolean = False)
        messageText = strMessage
        If is10Dollars = True Then
            img.Visible = False
            Me.img10.Visible = True
        End If
    End Sub


    Private Sub _FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        CloseForm()
    End Sub


    Public Sub SetRtfMessage(ByVal strRTFMessage As String)
        messageText = strRTFMessage
    End Sub

    Private Sub _FormLoad(sender As Object, e As EventArgs) Handles Me.Load
        Me.TopMost = True


        Utilities.AppUtility.FormatAsToolWindow(Me)

            ' Text that is not valid RTF makes the Rtf setter throw, so it is shown as plain text
            ' instead.
            Try

                txtUpgrade.Rtf = messageText


            Catch ex As Exception
                txtUpgrade.Text = messageText
            End Try

            img.Focus()

    End Sub

    Private Sub CloseForm()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub _btnCloseForm(sender As Object, e As EventArgs) Handles Button2.Click
        CloseForm()
    End Sub

    Private Sub _txtUpgradeText_Changed(sender As Object, e As EventArgs) Handles txtUpgrade.TextChanged
    End Sub
#End Region

#Region "DONT TOUCH"

    Private Sub _btnUpgrade(sender As Object, e As EventArgs) Handles img.Click
        openUpgradeSelection()
    End Sub

    Private Sub _btnUpgradeRelay(sender As Object, e As EventArgs)
        _btnUpgrade(sender, e)
    End Sub

    Private Sub openUpgradeSelection()
        ' The link is opened before the form closes.
        Utilities.AppUtility.OpenUrl(sel.sqlrs & AppResources.vipFreeManual)
        CloseForm()
    End Sub

    Private Sub _btn10DOllarsCloseForm(sender As Object, e As EventArgs) Handles img10.Click
        openUpgradeSelection()
    End Sub
    Private Sub _btnUpgradeSEelection(sender As Object, e As EventArgs)
        openUpgradeSelection()
    End Sub

#End Region
End Class
End Namespace
