' Turns RTF into text interleaved with markup fragments by loading it into an off-screen
' RichTextBox and selecting one character at a time to read its formatting. ConvertRtfToMarkup
' opens with the first character's font, size and color, then emits fragments wherever a character
' differs from the one before it; ExtractRangeMarkup does the same over a chosen range for bold,
' underline, italic and color. Both return the input unchanged when setting Rtf fails. SplitToList
' is a separate string-splitting helper.
Namespace Utilities
Public Class RichTextHelper

    Public Shared Function ConvertRtfToMarkup(ByVal richText As String) As String
        Dim rtb As New System.Windows.Forms.RichTextBox
        Try
            rtb.Rtf = richText
        Catch ex As Exception
            rtb.Dispose()
            Return richText
        End Try

        If rtb.Text.Length = 0 Then
            rtb.Dispose()
            Return StringDecryptor.Decrypt("")
        End If

        Dim intStartPosition As Long = 0
        Dim intEndPosition As Long = rtb.TextLength

        ' Selecting the first character makes the Selection properties report its formatting,
        ' which seeds the opening fragment and the running comparison values.
        rtb.Select(0, 1)

        Dim font_xml As String = StringDecryptor.Decrypt("")

        Dim first_char_color As String = ColorTranslator.ToHtml(rtb.SelectionColor)
        Dim first_char_bold As Boolean = rtb.SelectionFont.Bold
        Dim first_char_italic As Boolean = rtb.SelectionFont.Italic
        Dim first_char_fontName As String = rtb.SelectionFont.FontFamily.Name
        ' CShort rounds ties to even, so 10.5 is kept as 10 and 11.5 as 12; a size change that
        ' rounds to the same value does not register.
        Dim first_char_fontSize As Short = CShort(rtb.SelectionFont.Size)

        font_xml = font_xml & StringDecryptor.Decrypt("<«¦ÎØ ÐÞ=¢") & first_char_fontName & StringDecryptor.Decrypt("¢ ÓÞ=¢") & CStr(first_char_fontSize) & StringDecryptor.Decrypt("¢ ÏÜÑÜÙ=¢") & first_char_color & StringDecryptor.Decrypt("¢>")

        If first_char_bold Then font_xml = font_xml & StringDecryptor.Decrypt(ChrW(&HAD) & "Ý" & vbCr)            'Bold 
        If first_char_italic Then font_xml = font_xml & StringDecryptor.Decrypt(ChrW(&HAD) & "Ö" & vbCr)          'Italic
        font_xml = font_xml & rtb.Text.Substring(0, 1)


        ' xx is 1-based for Mid while Select and Substring are 0-based, hence xx - 1: for text
        ' "ab", xx = 2 selects and appends "b".
        For xx As Integer = 2 To rtb.Text.Length
            rtb.Select(xx - 1, 1)
            ' A line-feed character gets an extra fragment in front of it, and the character
            ' itself is still appended below.
            If rtb.Text.Substring(xx - 1, 1) = Chr(10) Then font_xml = font_xml & StringDecryptor.Decrypt(ChrW(&HAD) & "ÝAN")

            If (ColorTranslator.ToHtml(rtb.SelectionColor) <> first_char_color) Or (rtb.SelectionFont.FontFamily.Name <> first_char_fontName) Or CShort(rtb.SelectionFont.Size) <> first_char_fontSize Then
                ' The size compared above is rounded by CShort, but CStr(Size) here writes the
                ' unrounded value, for example 10.5.
                font_xml = font_xml & StringDecryptor.Decrypt("</«Ò>§«¦ÎØ ÐÞ=¢") & rtb.SelectionFont.FontFamily.Name & StringDecryptor.Decrypt("¢ ÓÞ=¢") & CStr(rtb.SelectionFont.Size) & StringDecryptor.Decrypt("¢ ÏÜÑÜÙ=¢") & ColorTranslator.ToHtml(rtb.SelectionColor) & StringDecryptor.Decrypt("¢>")
            End If

            ' Bold and italic emit only on a change from the previous character, opening on a
            ' switch to on and closing on a switch to off.
            If rtb.SelectionFont.Bold <> first_char_bold Then
                'Highlight the bold text
                If rtb.SelectionFont.Bold = True Then font_xml = font_xml & StringDecryptor.Decrypt(ChrW(&HAD) & "Ý" & vbCr) Else font_xml = font_xml & StringDecryptor.Decrypt("§")          'Bold                
            End If

            If rtb.SelectionFont.Italic <> first_char_italic Then
                'Highlight the Italic text
                If rtb.SelectionFont.Italic = True Then font_xml = font_xml & StringDecryptor.Decrypt(ChrW(&HAD) & "Ö" & vbCr) Else font_xml = font_xml & StringDecryptor.Decrypt("§") 'Italic                
            End If


            font_xml = font_xml & Mid(rtb.Text, xx, 1)

            ' These variables now hold the current character's formatting, so every comparison is
            ' with the immediately preceding character, not the first.
            first_char_color = ColorTranslator.ToHtml(rtb.SelectionColor)
            first_char_bold = rtb.SelectionFont.Bold
            first_char_italic = rtb.SelectionFont.Italic
            first_char_fontName = rtb.SelectionFont.FontFamily.Name
            first_char_fontSize = CShort(rtb.SelectionFont.Size)

        Next

        If first_char_bold Then font_xml &= ""      'Bold 應該要結束            
        If first_char_italic Then font_xml &= ""    '應該要結束 Italic


        font_xml &= StringDecryptor.Decrypt("§")

        rtb.Select(intStartPosition, intEndPosition)
        rtb.Dispose()

        Return font_xml
    End Function

    ''' <summary>
    ''' lngEndPosition of 0 means the whole text; the start index is 0-based and the loop includes
    ''' lngEndPosition itself.
    ''' </summary>
    Public Shared Function ExtractRangeMarkup(ByVal rtfText As String, Optional ByVal lngStartPosition As Long = 0, Optional ByVal lngEndPosition As Long = 0) As String
        Dim rtb As New System.Windows.Forms.RichTextBox, bolBold, bolUnderline, bolItalic As Boolean
        Try
            rtb.Rtf = rtfText
        Catch ex As Exception
            Return rtfText
        End Try

        Dim fmtString As String = StringDecryptor.Decrypt("")

        '==== 預設值設為全文
        If lngEndPosition = 0 Then lngEndPosition = Len(rtb.Text)

        Dim intLastColor As Long = -1

        For xx As Long = lngStartPosition To lngEndPosition
            rtb.SelectionStart = xx
            rtb.SelectionLength = 1

            ' The style flags start False, so the first bold, underlined or italic character opens
            ' its fragment; each flag is updated after every change.
            If bolBold <> rtb.SelectionFont.Bold Then
                If rtb.SelectionFont.Bold Then
                    fmtString = fmtString & StringDecryptor.Decrypt(ChrW(&HAD) & "Ý" & vbCr)          'Bold
                Else
                    fmtString = fmtString & StringDecryptor.Decrypt("§")          'Bold
                End If
                bolBold = rtb.SelectionFont.Bold
            End If

            If bolUnderline <> rtb.SelectionFont.Underline Then
                If rtb.SelectionFont.Underline Then
                    fmtString = fmtString & StringDecryptor.Decrypt(ChrW(&HAD) & "Ê" & vbCr)      'Underline
                Else
                    fmtString = fmtString & StringDecryptor.Decrypt("§")      'Underline
                End If
                bolUnderline = rtb.SelectionFont.Underline
            End If

            If bolItalic <> rtb.SelectionFont.Italic Then
                If rtb.SelectionFont.Italic Then
                    fmtString = fmtString & StringDecryptor.Decrypt(ChrW(&HAD) & "Ö" & vbCr)          'Italic
                Else
                    fmtString = fmtString & StringDecryptor.Decrypt("§")          'Italic
                End If
                bolItalic = rtb.SelectionFont.Italic
            End If

            ' intLastColor starts at -1, which no RGB color's OLE value (0 to &HFFFFFF) can equal,
            ' so the first such character emits a color fragment.
            If intLastColor <> System.Drawing.ColorTranslator.ToOle(rtb.SelectionColor) Then
                intLastColor = System.Drawing.ColorTranslator.ToOle(rtb.SelectionColor)
                Dim strColor As String = Hex(System.Drawing.ColorTranslator.ToOle(rtb.SelectionColor))
                strColor = New String(CChar("0"), 6 - Len(strColor)) & strColor
                ' ToOle keeps red in the low byte, so the padded hex reads BGR and the outer pairs
                ' are swapped: pure red gives &HFF, padded to 0000FF and reordered to FF0000.
                strColor = Right(strColor, 2) & Mid(strColor, 3, 2) & Left(strColor, 2)
                fmtString = fmtString & StringDecryptor.Decrypt("<è·Ò§«ÎÌÓ ÐÞ=¢Ä¢ ²¾Ø=¢") & strColor & StringDecryptor.Decrypt("¯")
            End If
            fmtString = fmtString & rtb.SelectedText

        Next
        rtb.Dispose()
        Return fmtString

    End Function

    ' 把 text 用指定的值, 分割到 List 之中
    Public Shared Function SplitToList(ByVal textString As String, ByVal splitBy As String) As List(Of String)
        ' A Nothing or empty separator falls back to a comma; None keeps empty entries, so "a,,b"
        ' gives "a", "" and "b". A Nothing textString throws.
        If String.IsNullOrEmpty(splitBy) Then splitBy = ","
        Dim strArr() As String = textString.Split(New String() {splitBy}, StringSplitOptions.None)
        Return New List(Of String)(strArr)
    End Function


End Class
End Namespace
