' A startup dialog that keeps the user from the main window until the program is activated.
' SetOwnerForm disables the owner form, and the dialog cannot be closed until the licensed flag is
' set. Load fills the boxes with stored credentials. Activate sends the order id, serial and
' machine code to a server, splits the reply, saves the license if the reply says so, and then
' re-enables the owner form.
Imports ChatAutomation
Imports Utilities

Namespace Support
Public Class ActivationForm
    Dim callingForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Only a successful server reply sets this; FormClosing checks it, so until then the Exit
    ''' button, which kills the process, is the only way out.
    ''' </summary>
    Dim licensed As Boolean = False

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub ActivationWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not licensed Then
            ' Cancelling blocks every close attempt before activation, including Alt+F4; Load also
            ' hides the control box.
            e.Cancel = True
        End If
    End Sub

    Private Sub ActivationWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sDayz As String
        Dim orderEmail As String

        Me.ControlBox = False

        WindowTools.SetForegroundWindow(Me.Handle)

        Me.TopMost = True
        Me.Text = AppResources.anl

        orderEmail = ""

        sDayz = ""
        LicenseManager.GetStoredCredentials(orderEmail, sDayz)
        txtSerial.Text = sDayz

        txtOrderId.Text = orderEmail
        lblError.Text = "Get the order Id and Serial No. from the purchase email you received."
    End Sub

    ''' <summary>
    ''' This must be called before activation can succeed, because a successful reply re-enables
    ''' callingForm.
    ''' </summary>
    Public Sub SetOwnerForm(ByVal mainForm As Form)
        callingForm = mainForm
        callingForm.Enabled = False
        Me.Icon = callingForm.Icon
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        AppUtility.KillCurrentProcess()
    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        Dim response_Activate As String()
        If txtOrderId.Text.Trim() = "" Then
            MsgBox("", MsgBoxStyle.Critical, AppResources.anl)
            Exit Sub
        End If
        If (Len(txtSerial.Text) < 10) Then
            MsgBox("Serial No. should be at least 20 characters long", MsgBoxStyle.Critical, AppResources.anl)
            Exit Sub
        End If

        If (txtOrderId.Text.Contains("")) Then
            MsgBox("Cannot contain ()", MsgBoxStyle.Critical, AppResources.anl)
            Exit Sub
        End If

        ' The button stays disabled while the request blocks, so the user cannot send it twice;
        ' the last line of the handler enables it again.
        btnActivate.Enabled = False
        lblError.Text = ""

        Dim strClientId As String = LicenseManager.BuildMachineCode()
        Dim dataString As String = AppResources.anq & "" & AppResources.ank & "" & txtOrderId.Text & "" & txtSerial.Text & "" & strClientId

        Dim response As String = AppUtility.DownloadPage(dataString, 60, "")

        If response.Contains("") Then
            response_Activate = AppUtility.SplitByDelimiter(response)
            ' CBool reads field 1 of the split reply, and field 2 holds the message shown for
            ' either outcome; for example, fields {x, "True", "Done"} show "Done" and save the
            ' license.
            If CBool(response_Activate(1)) Then
                MsgBox(response_Activate(2), MsgBoxStyle.Information, AppResources.anl)

                LicenseManager.SaveLicense(AppResources.ano, AppResources.ank, txtOrderId.Text, txtSerial.Text)

                licensed = True
                callingForm.Enabled = True
                Me.Close()
            Else
                ' A rejected serial shorter than 30 characters opens a site and ends the process,
                ' while a longer one shows the server message and allows another try.
                If Len(txtSerial.Text) < 30 Then
                    AppUtility.OpenSite("")
                    AppUtility.KillCurrentProcess()
                End If
                lblError.Text = response_Activate(2)
            End If
        Else
            lblError.Text = ""
        End If
        btnActivate.Enabled = True
    End Sub

    Private Sub btn_ResetWizard(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        AppUtility.OpenUrl("")
    End Sub

    Private Sub lblNewSerialNumber_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblNewSerialNumber.LinkClicked
        AppUtility.OpenUrl("" & AppResources.ank)
    End Sub
End Class
End Namespace
