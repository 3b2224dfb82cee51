' Edits one language entry's id and rich text in a form that the caller prepares with
' BindLanguage, and for an edit also SetLanguage, before the form loads. On load, the action
' string decides whether the id box is filled and locked and the stored text is loaded. The format
' buttons and size radios keep bold, italic, underline and size in form fields, and reapply all of
' them to the current selection through one helper. Save checks both boxes, adds or updates
' through the bound service, reloads the bound list and map, and disposes the form.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports App.Chat
Imports ChatAutomation
Imports Utilities

Namespace Support
Public Class LanguageEditorForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Mode marker that BindLanguage replaces; Load and Save only test it for substrings, so the
    ''' caller's text chooses between add and edit.
    ''' </summary>
    Dim action As String = "الإضافة"
    ''' <summary>
    ''' Toggle states are kept on the form rather than read back from the selection, so every format
    ''' call reapplies all three together.
    ''' </summary>
    Dim isBold As Boolean = False
    Dim isItailc As Boolean = False
    Dim isUnderlined As Boolean = False
    ''' <summary>
    ''' Starts at 10, the same size the medium radio sets.
    ''' </summary>
    Dim fsize As Integer = 10
    Dim language As LanguageEntry
    Dim lstLanguage As ListBox
    Dim mapLanguage As Hashtable
    Dim ls As LanguageService

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub LanguageEditorForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        HideMe()

    End Sub


#Region "Bold Italic UnderLine"
    ''' <summary>
    ''' Rebuilds SelectionFont three times, once per flag, each time starting from the style just
    ''' set and always with the given size; bold on with italic and underline off on a plain
    ''' selection ends as Bold at that size. If SelectionFont is Nothing, as for a selection
    ''' spanning several fonts, the error lands in the catch, which only writes the selected text
    ''' back.
    ''' </summary>
    Private Sub FormatTextInRichBoxWithTag(ByVal rtbChat As System.Windows.Forms.RichTextBox, Optional ByVal bold As Boolean = False, Optional ByVal italic As Boolean = False, Optional ByVal underline As Boolean = False, Optional ByVal size As Integer = 10)
        Try
            Dim style As System.Drawing.FontStyle
            If bold Then
                style = rtbChat.SelectionFont.Style Or System.Drawing.FontStyle.Bold
            Else
                style = rtbChat.SelectionFont.Style And Not System.Drawing.FontStyle.Bold
            End If
            rtbChat.SelectionFont = New System.Drawing.Font(rtbChat.SelectionFont.Name, size, style)

            If italic Then
                style = rtbChat.SelectionFont.Style Or System.Drawing.FontStyle.Italic
            Else
                style = rtbChat.SelectionFont.Style And Not System.Drawing.FontStyle.Italic
            End If
            rtbChat.SelectionFont = New System.Drawing.Font(rtbChat.SelectionFont.Name, size, style)

            If underline Then
                style = rtbChat.SelectionFont.Style Or System.Drawing.FontStyle.Underline
            Else
                style = rtbChat.SelectionFont.Style And Not System.Drawing.FontStyle.Underline
            End If
            rtbChat.SelectionFont = New System.Drawing.Font(rtbChat.SelectionFont.Name, size, style)
        Catch ex As Exception
            Dim sSelectedText As String = rtbChat.SelectedText
            rtbChat.SelectedText = sSelectedText
        End Try

    End Sub

    Private Sub btnBold_Click(sender As Object, e As EventArgs) Handles btnBold.Click

        ' Because the flag is flipped and all flags are passed, clicking bold after italic leaves
        ' the selection bold and italic.
        isBold = Not isBold

        FormatTextInRichBoxWithTag(Me.rtfLanguage, isBold, isItailc, isUnderlined, fsize)

    End Sub

    Private Sub btnItalic_Click(sender As Object, e As EventArgs) Handles btnItalic.Click

        isItailc = Not isItailc
        Do
            FormatTextInRichBoxWithTag(Me.rtfLanguage, isBold, isItailc, isUnderlined, fsize)
        Loop While False
    End Sub

    Private Sub btnUnderline_Click(sender As Object, e As EventArgs) Handles btnUnderline.Click

        isUnderlined = Not isUnderlined
        Do
            FormatTextInRichBoxWithTag(Me.rtfLanguage, isBold, isItailc, isUnderlined, fsize)
        Loop While False
    End Sub

    Private Sub rbtSmall_CheckedChanged(sender As Object, e As EventArgs) Handles rbtSmall.CheckedChanged

        ' Runs on both check and uncheck because Checked is not tested, so fsize takes the value
        ' from whichever radio's event ran last.
        fsize = 8
        Do
            FormatTextInRichBoxWithTag(Me.rtfLanguage, isBold, isItailc, isUnderlined, fsize)
        Loop While False

    End Sub

    Private Sub rbtMedium_CheckedChanged(sender As Object, e As EventArgs) Handles rbtMedium.CheckedChanged

        fsize = 10
        Do
            FormatTextInRichBoxWithTag(Me.rtfLanguage, isBold, isItailc, isUnderlined, fsize)
        Loop While False


    End Sub

    Private Sub rdbLarge_CheckedChanged(sender As Object, e As EventArgs) Handles rdbLarge.CheckedChanged

        fsize = 12
        Do
            FormatTextInRichBoxWithTag(Me.rtfLanguage, isBold, isItailc, isUnderlined, fsize)
        Loop While False
    End Sub

    Private Sub btnColor_Click(sender As Object, e As EventArgs) Handles btnColor.Click

        Dim cdFore As Windows.Forms.ColorDialog = New System.Windows.Forms.ColorDialog
        ' The dialog opens on the button's current color, and the button keeps the chosen color as
        ' the last one used.
        cdFore.Color = Me.btnColor.BackColor
        If cdFore.ShowDialog = Windows.Forms.DialogResult.OK Then
            Do
                Me.btnColor.BackColor = cdFore.Color
                Me.rtfLanguage.SelectionColor = Me.btnColor.BackColor
            Loop While False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Shared exit path for FormClosing, the cancel button and a finished save; it disposes the
    ''' form before closing it.
    ''' </summary>
    Private Sub HideMe()
        Do
            Me.Dispose()
            Me.Close()
        Loop While False
    End Sub

    Private Sub btnLangCancel_Click(sender As Object, e As EventArgs) Handles Button1.Click

        HideMe()

    End Sub

    Private Sub txtLangId_KeyDown(sender As Object, e As KeyEventArgs)

        ' Enter is swallowed so the key press never reaches the id box.
        Dim enter = (e.KeyCode = Keys.Enter)
        If enter Then
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub btnLangShow_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub pnlFont_Paint(sender As Object, e As PaintEventArgs) Handles pnlFont.Paint

    End Sub

    ''' <summary>
    ''' Must run before the form loads, because Load reads action and Save uses the service, list
    ''' box and map stored here.
    ''' </summary>
    Public Sub BindLanguage(lstBox As ListBox, languageService As LanguageService, mapLanguage As Hashtable, action As String)
        Me.lstLanguage = lstBox
        Me.action = action
        Me.ls = languageService
        Me.mapLanguage = mapLanguage
    End Sub

    ''' <summary>
    ''' Needed before Load in edit mode, because Load reads the id and text from this entry.
    ''' </summary>
    Public Sub SetLanguage(language As LanguageEntry)
        Me.language = language
    End Sub


    Private Sub LanguageEditorForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = AppInfo.title
        Me.TopMost = True
        Me.ShowInTaskbar = False

        txtLangId.Visible = True
        ' Only in edit mode is the id filled and locked, since it is the key passed to Update.
        If (action.Contains("تعديل")) Then
            txtLangId.Text = language.GetLanguageId()
            txtLangId.Enabled = False
            Try
                ' Text that is not valid RTF makes the Rtf setter throw, so it is shown as plain
                ' text instead.
                rtfLanguage.Rtf = language.GetLanguageText()
            Catch ex As Exception
                rtfLanguage.Text = language.GetLanguageText()
            End Try
        End If
    End Sub

    Private Sub btnLangSave_Click(sender As Object, e As EventArgs) Handles btnLangSave.Click
        Dim langId As String = txtLangId.Text.Trim
        If langId <> "" Then
            If rtfLanguage.Text.Trim <> "" Then
                Dim rtfinfo As String
                ' Without a database nothing is saved, and the form stays open after the message.
                If Not AppInfo.bUseDB Then
                    AppUtility.ShowRtfMessage(Me, "الثقلين")
                Else
                    rtfinfo = rtfLanguage.Rtf.Trim
                    ' An id holding the Arabic question mark is stored as plain text rather than
                    ' RTF.
                    If langId.Contains("؟") Or langId = "" Then
                        rtfinfo = rtfLanguage.Text
                    End If
                    If action.Contains("اضاف") Then
                        ls.Add(langId, rtfinfo)
                    Else
                        ' A failed update shows an error and leaves the form open with its edits.
                        Try
                            ls.Update(langId, rtfinfo)
                        Catch ex As Exception
                            MsgBox("لعدم الإضافة وجود خطأ", MsgBoxStyle.Critical, AppInfo.title)
                            Exit Sub
                        End Try
                    End If
                    ' Reloading refills the bound list box and map from the service, so the caller
                    ' sees the change before the form is disposed.
                    LanguageManager.LoadLanguage(ls, lstLanguage, mapLanguage)
                    HideMe()
                End If
            Else
                MsgBox("الرجاء ادخال المعلومات", MsgBoxStyle.Critical, AppInfo.title)
            End If
        Else
            MsgBox("الرجاء ادخال اللغة", MsgBoxStyle.Critical, AppInfo.title)

        End If


    End Sub

    Private Sub rtfLanguage_TextChanged(sender As Object, e As EventArgs) Handles rtfLanguage.TextChanged


    End Sub
End Class
End Namespace
