' Builds rich-text gradient strings and gives small RichTextBox helpers: font styling, picking a
' colour, and deleting or selecting a line. CreateGradientText turns both colours into padded
' six-character hex strings with GetHtmlColor and reads their channels back. It then writes the
' text in up to six coloured chunks and returns the box's Rtf. HexToDecimal and HexDigitValue
' convert the hex pairs back to channel numbers. The style, delete and select helpers act on
' whatever box the caller passes.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Namespace Utilities
''' <summary>
''' RichTextBox预设
''' </summary>
Public Class RichTextFormatter
    ''' <summary>
    ''' 人性化使用RichTextBox控件的一些方法
    ''' </summary>

    Private Shared Function GetHtmlColor(RGB) As String
        Dim strColor As String
        Dim lenColor As Integer
        Dim blBit7 As Boolean

        ' Val accepts the untyped argument and Hex gives uppercase digits, so Win32 red (255)
        ' becomes "FF".
        strColor = Hex(Val(RGB))
        lenColor = Len(strColor)

        ' Pads to six characters, so "FF" becomes "0000FF"; a length of five gets its own prefix
        ' instead.
        If lenColor = 5 Then strColor = "¡" & strColor
        If lenColor = 4 Then strColor = "00" & strColor
        blBit7 = lenColor = 3
        If blBit7 Then strColor = "000" & strColor
        If lenColor = 2 Then strColor = "0000" & strColor
        If lenColor = 1 Then strColor = "00000" & strColor

        Return strColor
    End Function

    ''' <summary>
    ''' An empty text returns "" before any box is created; without rtBox a temporary box is made
    ''' and disposed at the end.
    ''' </summary>
    Public Shared Function CreateGradientText(ByVal text As String, ByVal initColor As Color, ByVal finalColor As Color, ByVal bold As Boolean, ByVal italic As Boolean, ByVal underline As Boolean, ByVal size As Integer, Optional ByVal rtBox As RichTextBox = Nothing) As String
        Dim TextLenght As Integer = Len(text)

        If TextLenght < 1 Then Return ""

        Dim ownBox As Boolean = rtBox Is Nothing
        If ownBox Then rtBox = New RichTextBox

        Dim iHex As String = GetHtmlColor(ColorTranslator.ToWin32(initColor))
        Dim fHex As String = GetHtmlColor(ColorTranslator.ToWin32(finalColor))

        ' Win32 colours keep red in the low byte, so in the padded string Left gives blue and
        ' Right gives red.
        Dim iB As Long = Val("·÷" & Left(iHex, 2))
        Dim iG As Long = Val("·÷" & Mid(iHex, 3, 2))
        Dim iR As Long = Val("·÷" & Right(iHex, 2))

        Dim fB As Long = Val("·÷" & Left(fHex, 2))
        Dim fG As Long = Val("·÷" & Mid(fHex, 3, 2))
        Dim fR As Long = Val("·÷" & Right(fHex, 2))

        Dim sizepart As Integer
        Dim part As Integer

        Dim red, green, blue As Long
        Dim fila As Integer

        Dim textPart As String
        Dim strColor As String
        Dim sRed As String
        Dim sGreen As String
        Dim sBlue As String

        Dim style As FontStyle

        ' Clearing the box puts the caret at the start, so the font set below applies to each
        ' SelectedText insert.
        rtBox.Text = ""

        Try
            If bold Then
                ' Each step reads back SelectionFont, so flags set by earlier steps are kept when
                ' the next Font is built at the given size.
                style = rtBox.SelectionFont.Style Or FontStyle.Bold
            Else
                style = rtBox.SelectionFont.Style And Not FontStyle.Bold
            End If
            rtBox.SelectionFont = New Font(rtBox.SelectionFont.Name, size, style)
            If italic Then
                style = rtBox.SelectionFont.Style Or FontStyle.Italic
            Else
                style = rtBox.SelectionFont.Style And Not FontStyle.Italic
            End If
            rtBox.SelectionFont = New Font(rtBox.SelectionFont.Name, size, style)
            If underline Then
                style = rtBox.SelectionFont.Style Or FontStyle.Underline
            Else
                style = rtBox.SelectionFont.Style And Not FontStyle.Underline
            End If
            rtBox.SelectionFont = New Font(rtBox.SelectionFont.Name, size, style)
        Catch ex As Exception
            ' On any failure here the text is assigned to itself and the gradient is still written
            ' with the existing font.
            Dim varFont As String = rtBox.Text
            rtBox.Text = varFont
        End Try

        ' Splits the text into at most six chunks; for length 14, sizepart is Int(14/6)=2, chunks
        ' 1 to 5 hold two characters each, and the sixth takes everything from position 11.
        fila = 6

        If TextLenght < 6 Then fila = TextLenght

        sizepart = Int(TextLenght / 6)
        ' Texts shorter than six characters would give sizepart 0, so each of their characters
        ' becomes a one-character chunk.
        If sizepart < 1 Then sizepart = 1
        part = sizepart

        For i As Integer = 1 To fila
            ' Only the sixth chunk is widened to take the remainder that integer division leaves
            ' over.
            If i = 6 And 6 * sizepart < TextLenght Then part = TextLenght

            textPart = Mid(text, (i * sizepart - sizepart) + 1, part)

            ' Each channel moves from the initial to the final value by the fraction
            ' i*sizepart/TextLenght; for length 14 and i=3 that is 6/14 of the way.
            strColor = GetHtmlColor(RGB(CInt((fR - iR) / TextLenght * i * sizepart + iR), CInt((fG - iG) / TextLenght * i * sizepart + iG), CInt((fB - iB) / TextLenght * i * sizepart + iB)))
            sRed = Right(strColor, 2)
            sGreen = Mid(strColor, 3, 2)
            sBlue = Left(strColor, 2)

            red = CLng(HexToDecimal(sRed))
            green = CLng(HexToDecimal(sGreen))
            blue = CLng(HexToDecimal(sBlue))

            rtBox.SelectionColor = Color.FromArgb(red, green, blue)
            rtBox.SelectedText = textPart
        Next

        ' The Rtf is read before disposal; a caller-supplied box is left holding the coloured
        ' text.
        CreateGradientText = rtBox.Rtf
        If ownBox Then rtBox.Dispose()
    End Function

    Private Shared Function HexToDecimal(ByVal strHex As String) As Single
        Dim i As Integer
        Dim n As Integer
        Dim digit As Integer

        ' Only the last eight characters are kept, so the value fits in eight hex digits.
        If Len(strHex) > 8 Then strHex = Right(strHex, 8)

        HexToDecimal = 0
        n = Len(strHex)

        For i = n To 1 Step -1
            digit = HexDigitValue(Mid(UCase(strHex), i, 1))

            ' Each character is weighted by 16 raised to its distance from the right end;
            ' characters missing from HexDigitValue's table add 0.
            HexToDecimal = HexToDecimal + digit * (16 ^ (Len(strHex) - i))

        Next i
    End Function

    ''' <summary>
    ''' Maps one character to 0 to 15 through the table below; any other character returns Nothing,
    ''' which is 0 for an Integer.
    ''' </summary>
    Private Shared Function HexDigitValue(ByVal strLetter As String) As Integer
        '将一个十六进制的字母转换为十进制的数字

        Select Case strLetter
            Case "¡" : Return 0
            Case " " : Return 1
            Case "£" : Return 2
            Case "¢" : Return 3
            Case "¥" : Return 4
            Case "¤" : Return 5
            Case "§" : Return 6
            Case "¦" : Return 7
            Case "©" : Return 8
            Case "¨" : Return 9
            Case "Ð" : Return 10
            Case "Ó" : Return 11
            Case "Ò" : Return 12
            Case "Õ" : Return 13
            Case "Ô" : Return 14
            Case "×" : Return 15
            Case Else : Return Nothing
        End Select
    End Function

    Public Shared Function PickColor() As System.Drawing.Color
        Dim dialog As New ColorDialog
        If (dialog.ShowDialog() = DialogResult.OK) Then
            Return dialog.Color
        End If
        ' Cancelling the dialog returns Color.Empty, which callers can test with IsEmpty.
        Return Color.Empty
    End Function

    Public Shared Sub ApplyFontStyle(rtbChat As RichTextBox, Optional ByVal bold As Boolean = False, Optional ByVal italic As Boolean = False, Optional ByVal underline As Boolean = False, Optional ByVal size As Integer = 10)
        Dim style As FontStyle
        ' SelectionFont is Nothing when the selection mixes fonts, and that failure is handled by
        ' the Catch below.
        Try
            If bold Then
                style = rtbChat.SelectionFont.Style Or FontStyle.Bold
            Else
                style = rtbChat.SelectionFont.Style And Not FontStyle.Bold
            End If
            rtbChat.SelectionFont = New System.Drawing.Font(rtbChat.SelectionFont.Name, size, style)
            If italic Then
                style = rtbChat.SelectionFont.Style Or FontStyle.Italic
            Else
                style = rtbChat.SelectionFont.Style And Not FontStyle.Italic
            End If
            rtbChat.SelectionFont = New System.Drawing.Font(rtbChat.SelectionFont.Name, size, style)
            If underline Then
                style = rtbChat.SelectionFont.Style Or FontStyle.Underline
            Else
                style = rtbChat.SelectionFont.Style And Not FontStyle.Underline
            End If
            rtbChat.SelectionFont = New System.Drawing.Font(rtbChat.SelectionFont.Name, size, style)
        Catch ex As Exception
            Dim varFont As String = rtbChat.Text
            rtbChat.Text = varFont
        End Try
    End Sub

    Public Shared Sub DeleteLine(ByVal lineNumber As Integer, ByVal richTextBox As System.Windows.Forms.RichTextBox)
        richTextBox.AcceptsTab = True
        ' Line numbers are zero-based; a line past the end gives -1, the Remove call throws, and
        ' the error is swallowed.
        Dim startIndex As Integer = richTextBox.GetFirstCharIndexFromLine(lineNumber)
        Dim endIndex As Integer = 0
        endIndex = richTextBox.GetFirstCharIndexFromLine(lineNumber + 1)
        ' For the last line there is no next line, so deletion runs to the end of the text.
        If endIndex = -1 Then endIndex = richTextBox.Text.Length
        Try
            ' Assigning Text rewrites the whole box as plain text, so existing formatting is
            ' replaced.
            richTextBox.Text = richTextBox.Text.Remove(startIndex, endIndex - startIndex)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub SelectLine(ByRef lineNum As Long, ByRef rtb As RichTextBox)
        With rtb
            ' EM_GETLINECOUNT=186
            Dim lLineCount As Long = ChatAutomation.WindowTools.SendMessage(.Handle, 186, 0, 0)
            ' Lines past the last one return without changing the selection.
            If lineNum > (lLineCount - 1) Then Exit Sub
            ' EM_LINEINDEX=187
            Dim lCharacterIndexStart As Long = ChatAutomation.WindowTools.SendMessage(.Handle, 187, CInt(lineNum), 0)
            ' The end index is the first character of the next line, so the selection includes the
            ' line break.
            Dim lCharacterIndexEnd As Long = ChatAutomation.WindowTools.SendMessage(.Handle, 187, CInt(lineNum + 1), 0)
            .Focus()
            ' EM_SETSEL=177
            ChatAutomation.WindowTools.SendMessage(.Handle, 177, CInt(lCharacterIndexStart), CInt(lCharacterIndexEnd))
        End With
    End Sub

End Class
End Namespace
