' Runs a rich-text editor window that a caller first sets up through Configure with an action, a
' category, an existing entry, the list to refresh and the posting service, and then shows. On
' load, the stored settings decide whether the title panel and the Add as New button appear and
' whether the entry's text is loaded. The toolbar keeps bold, italic, underline and size as
' form-level state and reapplies all of them to the current selection on every click. Submit
' checks the title and text, sends the RTF through the service as a new or updated posting chosen
' by the action, refreshes the target list and closes the window.
Imports App.Chat
Imports ChatAutomation
Imports Errors
Imports Utilities

Namespace Support
Public Class EditorForm
    ''' <summary>
    ''' An empty action means an existing entry is being shown: load fills in its text and offers
    ''' Add as New. "EditItem" submits a new posting, "EditText" updates the entry, and any action
    ''' containing "WebBrowser" blocks submitting outside debug mode.
    ''' </summary>
    Private action As String = ""
    Private isBold As Boolean = False
    Private isItalic As Boolean = False
    Private isUnderline As Boolean = False
    ''' <summary>
    ''' Point size reapplied on every style toggle; the size buttons set it to 8, 10 or 12.
    ''' </summary>
    Private fontSize As Integer = 10
    Private language As LanguageEntry

    Private targetList As ListBox
    Private itemTable As Hashtable
    Private service As CategoryPostingService
    Private category As Integer
    ''' <summary>
    ''' A non-empty key shows the title panel prefilled with it; an empty one hides the panel unless
    ''' the entry has its own key.
    ''' </summary>
    Private key As String = ""
    Private entry As TextEntry
    Private noteText As String = ""
    Private comboList As System.Windows.Forms.ComboBox = Nothing

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must run before the form loads, because probLoad reads every field set here. targetList must
    ''' be set, since KeyDown reads its Name and a successful submit refills it.
    ''' </summary>
    Public Sub Configure(ByVal action As String, ByVal categoryId As Integer, ByVal posting As TextEntry, ByVal lstBox As ListBox, ByVal postingService As CategoryPostingService, Optional ByVal key As String = "", Optional ByVal note As String = "Please enter text then submit your information.", Optional ByVal cmbList As System.Windows.Forms.ComboBox = Nothing)
        service = postingService
        Me.action = action
        category = categoryId
        Me.key = key
        targetList = lstBox
        noteText = note
        entry = posting
        comboList = cmbList
    End Sub

    Private Sub EditorForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        probClose()
    End Sub

    Private Sub btnBold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBold.Click
        ' The flags live on the form rather than being read from the selection, so one toggle
        ' reapplies all three flags and the size to whatever is selected now.
        isBold = Not isBold
        applyFont(rtfBox, isBold, isItalic, isUnderline, fontSize)
    End Sub

    Private Sub applyFont(ByVal rtbChat As System.Windows.Forms.RichTextBox, Optional ByVal bold As Boolean = False, Optional ByVal italic As Boolean = False, Optional ByVal underline As Boolean = False, Optional ByVal size As Integer = 10)
        Dim style As FontStyle
        Try
            'apply bold style 
            If bold Then
                style = rtbChat.SelectionFont.Style Or FontStyle.Bold
            Else
                style = rtbChat.SelectionFont.Style And Not FontStyle.Bold
            End If
            ' Each of the three steps rebuilds the font from the current SelectionFont, so the
            ' earlier step's result carries into the next. With bold on, italic and underline off
            ' and size 12, the selection ends up Bold only at 12 points.
            rtbChat.SelectionFont = New Font(rtbChat.SelectionFont.Name, size, style)
            'apply italic style 
            If italic Then
                style = rtbChat.SelectionFont.Style Or FontStyle.Italic
            Else
                style = rtbChat.SelectionFont.Style And Not FontStyle.Italic
            End If
            rtbChat.SelectionFont = New Font(rtbChat.SelectionFont.Name, size, style)
            'apply underline style 
            If underline Then
                style = rtbChat.SelectionFont.Style Or FontStyle.Underline
            Else
                style = rtbChat.SelectionFont.Style And Not FontStyle.Underline
            End If
            rtbChat.SelectionFont = New Font(rtbChat.SelectionFont.Name, size, style)
        Catch ex As Exception
            ' SelectionFont is Nothing when the selection spans several fonts, which throws above;
            ' the catch then writes the selected text back in place instead.
            Dim errorText As String = rtbChat.SelectedText
            rtbChat.SelectedText = errorText
        End Try
    End Sub

    Private Sub btnItalic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnItalic.Click
        isItalic = Not isItalic
        applyFont(rtfBox, isBold, isItalic, isUnderline, fontSize)
    End Sub

    Private Sub btnUnderline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnderline.Click
        isUnderline = Not isUnderline
        applyFont(rtfBox, isBold, isItalic, isUnderline, fontSize)
    End Sub

    Private Sub rbtSmall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtSmall.Click
        fontSize = 8
        applyFont(rtfBox, isBold, isItalic, isUnderline, fontSize)
    End Sub

    Private Sub rbtMedium_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtMedium.Click
        fontSize = 10
        applyFont(rtfBox, isBold, isItalic, isUnderline, fontSize)
    End Sub

    Private Sub rdbLarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbLarge.Click
        fontSize = 12
        applyFont(rtfBox, isBold, isItalic, isUnderline, fontSize)
    End Sub

    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        Dim colorfrm As New ColorDialog
        ' The dialog opens on the last chosen colour held in the button's BackColor; cancelling
        ' leaves both the button and the text unchanged.
        colorfrm.Color = btnColor.BackColor
        If Not (colorfrm.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Exit Sub
        End If
        btnColor.BackColor = colorfrm.Color
        rtfBox.SelectionColor = btnColor.BackColor
    End Sub

    Private Sub probClose()
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub rtfBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtfBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter is swallowed so the text stays on one line, except when the target list's name
            ' contains "UserControl31".
            If Not targetList.Name.Contains("UserControl31") Then
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    Private Sub rtfBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtfBox.TextChanged
    End Sub

    Private Sub pnlFont_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlFont.Paint
    End Sub

    Private Sub probLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        TopMost = True
        ShowInTaskbar = False
        Text = AppInfo.ComName
        Me.Focus()

        ' Focus goes to the title box only when a key was supplied.
        If key <> "" Then
            txtKey.Text = key
            txtKey.Focus()
        Else
            Panel1.Visible = False
        End If

        lblNote.Text = noteText

        ' With an empty action the Add as New button appears and the entry's own key and text are
        ' loaded.
        If action.Equals("") Then
            btnAddAsNew.Visible = True
            Try
                ' If the entry or its key is Nothing, the failure is ignored and the panel keeps
                ' the visibility set above.
                If entry.GetKey().Trim() <> "" Then
                    txtKey.Text = entry.GetKey()
                    Panel1.Visible = True
                End If
            Catch ex As Exception
            End Try

            Try
                ' The Rtf setter rejects text that is not valid RTF, so stored plain text falls
                ' back to being shown as-is.
                rtfBox.Rtf = entry.GetText()
            Catch ex As Exception
                rtfBox.Text = entry.GetText()
            End Try
        Else
            btnAddAsNew.Visible = False
        End If

        ' The context menu is rebuilt on each load and attached to the editor only.
        Dim contextM As ContextMenu = New ContextMenu
        AddHandler contextM.MenuItems.Add("Clear All").Click, New System.EventHandler(AddressOf probClear)
        AddHandler contextM.MenuItems.Add("Copy All").Click, New System.EventHandler(AddressOf probCopy)
        AddHandler contextM.MenuItems.Add("Paste").Click, New System.EventHandler(AddressOf probPaste)
        AddHandler contextM.MenuItems.Add("Select All").Click, New System.EventHandler(AddressOf probSelect)
        rtfBox.ContextMenu = contextM
    End Sub

    Private Sub probSelect(ByVal sender As Object, ByVal e As EventArgs)
        rtfBox.SelectAll()
    End Sub

    Private Sub probClear(ByVal sender As Object, ByVal e As EventArgs)
        rtfBox.Clear()
    End Sub

    Private Sub probCopy(ByVal sender As Object, ByVal e As EventArgs)
        rtfBox.Copy()
    End Sub

    Private Sub probPaste(ByVal sender As Object, ByVal e As EventArgs)
        rtfBox.Paste()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        probClose()
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' The emptiness check uses the plain text, so RTF markup alone does not count as content.
        Dim content As String = rtfBox.Text.Trim()
        Dim title = txtKey.Text.Trim()
        Dim check As Boolean = False
        ' Panel1's visibility decides whether a title is required, and it is passed on to the
        ' service as the same flag.
        If Panel1.Visible = True Then
            check = True
        End If
        If check Then
            If title = "" Then
                MsgBox("", MsgBoxStyle.Critical, AppInfo.ComName)
                txtKey.Focus()
                Exit Sub
            End If
        End If
        If content = "" Then
            MsgBox("", MsgBoxStyle.Critical, AppInfo.ComName)
            rtfBox.Focus()
        Else
            ' In release builds, WebBrowser actions only show a message and keep the window open.
            If Not AppInfo.APP_DEBUG Then
                If action.Contains("WebBrowser") Then
                    AppUtility.ShowRtfMessage(Me, "UserControl31")
                    Exit Sub
                End If
            End If
            Try
                ' Any other action calls neither service method but still refreshes the list and
                ' closes the window.
                Select Case action
                    Case "EditItem"
                        service.SubmitPosting(category, rtfBox.Rtf, title, check)
                        If (comboList IsNot Nothing) Then
                            comboList.Visible = False
                        End If
                    Case "EditText"
                        service.UpdatePosting(entry.GetId(), rtfBox.Rtf, title, check)
                End Select

                ' Refresh and close happen only after the service call succeeds; an exception
                ' leaves the window open with the text intact.
                service.FillPostingList(category, targetList)
                probClose()

            Catch ex As Exception
                ' Chat window failures get their own message box and skip the generic one below.
                If TypeOf ex Is ChatWindowException Then
                    MsgBox("", MsgBoxStyle.Critical, AppInfo.ComName)
                    Exit Sub
                End If
                MsgBox(ex.Message, MsgBoxStyle.Critical, AppInfo.ComName)
            End Try
        End If
    End Sub

    Private Sub btnAddAsNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAsNew.Click
        ' Turns the shown entry into a new posting. The action stays "EditItem" afterwards, even
        ' if validation stops the submit.
        action = "EditItem"
        btnSubmit_Click(sender, e)
    End Sub
End Class
End Namespace
