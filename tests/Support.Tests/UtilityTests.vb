Imports CommonClass.domain
Imports Utilities

''' <summary>
''' Each test calls the shared helpers directly and checks their results against values written out
''' in the test.
''' </summary>
Public Class UtilityTests

    <Fact>
    Sub DesRoundTrip()
        ' The key is eight characters long, which is the DES key size.
        Dim secret As String = CryptoHelper.EncryptDes("meet at noon", "key12345")
        Assert.NotEqual("meet at noon", secret)
        Assert.Equal("meet at noon", CryptoHelper.DecryptDes(secret, "key12345"))
        Assert.NotEqual("meet at noon", CryptoHelper.DecryptDes(secret, "otherkey"))
        ' a failure gives no text that could pass for cipher or plain text
        Assert.ThrowsAny(Of Exception)(Sub() CryptoHelper.EncryptDes("meet at noon", "key"))
        ' Decrypting text that was never encrypted returns Nothing instead of throwing.
        Assert.Null(CryptoHelper.DecryptDes("meet at noon", "key12345"))
    End Sub

    <Fact>
    Sub FilesAndSearch()
        ' The "N" format gives a GUID with no hyphens, so each run gets its own empty folder.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "support-files-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        Dim user As New User()
        user.setUsername("alice")
        user.setScore(3)
        FileHelper.SerializeToFile(user, Path.Combine(folder, "user.bin"))
        Dim back As User = CType(FileHelper.DeserializeFromFile(Path.Combine(folder, "user.bin")), User)
        Assert.Equal("alice", back.getUsername())
        Assert.Equal(3, back.getScore())
        ' A missing file gives Nothing.
        Assert.Null(FileHelper.DeserializeFromFile(Path.Combine(folder, "missing.bin")))

        File.WriteAllText(Path.Combine(folder, "sub", "notes.TXT"), "")
        File.WriteAllText(Path.Combine(folder, "run.log"), "")
        ' The match ignores case, since ".txt" finds "notes.TXT", and the True flag makes the
        ' search include the subfolder.
        Assert.Equal({"notes.TXT"}, FileHelper.SearchFilesByExtension(folder, True, ".txt").Select(Function(f) f.Name).ToArray())
        ' With the flag False only the top folder is searched, and it holds only run.log.
        Assert.Empty(FileHelper.SearchFilesByExtension(folder, False, ".txt"))
    End Sub

    <Fact>
    Sub TextHelpers()
        Assert.True(AppUtility.IsValidEmail("ann.lee@mail.example"))
        Assert.False(AppUtility.IsValidEmail("ann@localhost"))
        Assert.Equal("bold text", AppUtility.StripHtml("<b>bold</b> <i>text</i>"))
        ' the separator and the padding digit are literals as the code has them
        Assert.Equal("1«12«34", AppUtility.FormatDuration(4354))
        ' 754 is 12 minutes and 34 seconds, and the zero hour part is left out.
        Assert.Equal("12«34", AppUtility.FormatDuration(754))
        Dim names() As String = {" ann", "bob", "ann ", "bob"}
        ' Entries are compared after trimming, so " ann" and "ann " count as one, and the first
        ' occurrences stay in their order.
        AppUtility.RemoveDuplicates(names)
        Assert.Equal({"ann", "bob"}, names)
        ' Items of the first list that are absent from the second keep their original order.
        Assert.Equal({"ann", "cy"}, AppUtility.ListDifference(New List(Of String) From {"ann", "bob", "cy"}, New List(Of String) From {"bob"}).ToArray())

        ' every format of the captured clipboard comes back
        Dim data As New DataObject()
        data.SetData("first", "one")
        data.SetData("second", "two")
        Clipboard.SetDataObject(data, True)
        ' The capture must happen before Clear, since restoring needs what was saved.
        AppUtility.CaptureClipboard()
        Clipboard.Clear()
        AppUtility.RestoreClipboard()
        Assert.Equal({"one", "two"}, {Clipboard.GetData("first"), Clipboard.GetData("second")})
    End Sub

    <Fact>
    Sub RichText()
        Dim box As New RichTextBox()
        box.Text = "plain"
        Assert.Contains("plain", RichTextHelper.ConvertRtfToMarkup(box.Rtf))
        box.Select(0, 2)
        box.SelectionFont = New Font(box.Font, FontStyle.Bold)
        Dim markup As String = RichTextHelper.ConvertRtfToMarkup(box.Rtf)
        ' Bolding "pl" splits the run, so a tag sits between "pl" and "ain".
        Assert.Matches("pl.+ain", markup)
        Assert.DoesNotContain("plain", markup)
        box.Select(3, 2)
        box.SelectionColor = Color.FromArgb(0, 0, 255)
        Assert.Contains("#0000FF", RichTextHelper.ConvertRtfToMarkup(box.Rtf))

        Dim gradient As New RichTextBox()
        Assert.StartsWith("{\rtf", RichTextFormatter.CreateGradientText("Gradient text", Color.Red, Color.Blue, True, False, False, 12, gradient))
        Assert.Equal("Gradient text", gradient.Text)
        ' Without a box, the overload still returns RTF.
        Assert.StartsWith("{\rtf", RichTextFormatter.CreateGradientText("Gradient text", Color.Red, Color.Blue, True, False, False, 12))
        Assert.True(gradient.SelectionFont.Bold)
        Assert.Equal(12.0F, gradient.SelectionFont.Size)
    End Sub
End Class
