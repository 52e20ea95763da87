''' <summary>
''' Tests the viewer's file handling as a user drives it: opening through the toolbar Open button
''' and its file dialog, dropping files on the text box, choosing the In and Out encodings, saving,
''' and sending a selection to the host. Each test gets a fresh viewer and temporary folder from
''' ViewerTest. ViewerTest's Dispose resets both encoding settings, so a selected index set here
''' does not carry into the next test. Results are checked on the text box, on the file name label,
''' on the bytes written and on what the host events receive.
''' </summary>
Public Class FilesTests
    Inherits ViewerTest

    ''' <summary>
    ''' This text is non-ASCII, so a wrong decoding shows as other characters, and its UTF-8 and
    ''' UTF-16 bytes differ.
    ''' </summary>
    Private Const Greek As String = "Καλημέρα"

    <Fact>
    Public Sub TextFilesAreDecodedInTheInEncodingAndSrtBlankLinesAreFixed()
        ' Index 1 reads UTF-8 and index 2 reads UTF-16, as the files opened after each choice
        ' show.
        Viewer.cboEncoding.SelectedIndex = 1
        OpenFile(MakeFile("utf8.txt", Encoding.UTF8.GetBytes(Greek)))
        Assert.Equal(Greek, Viewer.RichTextBox1.Text)
        Viewer.cboEncoding.SelectedIndex = 2
        OpenFile(MakeFile("utf16.xml", Encoding.Unicode.GetBytes(Greek)))
        Assert.Equal(Greek, Viewer.RichTextBox1.Text)

        Viewer.cboEncoding.SelectedIndex = 1
        ' In .srt files three line breaks shrink to one blank line, and a bare LF or a lone CR
        ' becomes CRLF.
        OpenFile(MakeFile("three.srt", Encoding.UTF8.GetBytes("a" + vbCrLf + vbCrLf + vbCrLf + "b")))
        Assert.Equal("a" + vbCrLf + vbCrLf + "b", Viewer.RichTextBox1.Text)
        OpenFile(MakeFile("bare.srt", Encoding.UTF8.GetBytes("a" + vbLf + vbLf + "b")))
        Assert.Equal("a" + vbCrLf + vbCrLf + "b", Viewer.RichTextBox1.Text)
        OpenFile(MakeFile("one.srt", Encoding.UTF8.GetBytes("1" + vbCrLf + "a" + vbCr + "b")))
        Assert.Equal("1" + vbCrLf + "a" + vbCrLf + "b", Viewer.RichTextBox1.Text)

        Dim unknown As String = MakeFile("notes.doc", Encoding.UTF8.GetBytes("text"))
        OpenFile(unknown)
        ' A file with an unlisted extension loads no text, yet its name is still shown.
        Assert.Equal("", Viewer.RichTextBox1.Text)
        Assert.Equal(unknown, Viewer.LabelFileName.Text)
    End Sub

    <Fact>
    Public Sub DroppedFilesOfListedTypesLoadAndOthersAreRefused()
        Dim drop = Function(fileName As String)
                       Return New DragEventArgs(New DataObject(DataFormats.FileDrop, {fileName}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                   End Function
        Dim refused = drop(MakeFile("image.png", {1, 2}))
        Raise(Viewer.RichTextBox1, "OnDragEnter", refused)
        ' An unlisted .png leaves the effect at None, while a .sub file is accepted as Copy.
        Assert.Equal(DragDropEffects.None, refused.Effect)

        Dim listed = drop(MakeFile("dropped.sub", Encoding.UTF8.GetBytes("dropped text")))
        Raise(Viewer.RichTextBox1, "OnDragEnter", listed)
        Assert.Equal(DragDropEffects.Copy, listed.Effect)
        Raise(Viewer.RichTextBox1, "OnDragDrop", listed)
        Assert.Equal("dropped text", Viewer.RichTextBox1.Text)
    End Sub

    <Fact>
    Public Sub ChangingTheInEncodingRereadsTheFileAndIsKept()
        OpenFile(MakeFile("utf16.txt", Encoding.Unicode.GetBytes(Greek)))
        ' Read at the default index 0, the UTF-16 bytes do not give the Greek text; changing the
        ' index rereads the same file without opening it again.
        Assert.NotEqual(Greek, Viewer.RichTextBox1.Text)
        Viewer.cboEncoding.SelectedIndex = 2
        Assert.Equal(Greek, Viewer.RichTextBox1.Text)
        Assert.Equal(2, Global.InteropBrowser.My.Settings.SelectedEncoding)
    End Sub

    <Fact>
    Public Sub SaveWritesTheOutEncodingAndSaveAsWritesTheChosenFile()
        Dim fileName As String = MakeFile("save.txt", Encoding.UTF8.GetBytes("old"))
        OpenFile(fileName)
        Viewer.RichTextBox1.Text = Greek
        Viewer.cboEncodingOut.SelectedIndex = 1
        Assert.Equal(1, Global.InteropBrowser.My.Settings.SelectedEncodingOut)
        Viewer.btnFileSave.PerformClick()
        ' Save writes the Out encoding's preamble, then the text with Environment.NewLine
        ' appended.
        Assert.Equal(Encoding.UTF8.GetPreamble().Concat(Encoding.UTF8.GetBytes(Greek + Environment.NewLine)), File.ReadAllBytes(fileName))

        Dim chosen As String = Path.Combine(Folder, "chosen.srt")
        Viewer.cboEncodingOut.SelectedIndex = 2
        WhenDialogShows(Sub(dialog) ChooseFile(dialog, chosen))
        Viewer.btnFileSaveAs.PerformClick()
        Assert.Equal(Encoding.Unicode.GetPreamble().Concat(Encoding.Unicode.GetBytes(Greek + Environment.NewLine)), File.ReadAllBytes(chosen))
        Assert.Equal(chosen, Viewer.LabelFileName.Text)

        ' A failed write is reported, not passed over.
        Dim message As Form = Nothing
        ' FileShare.None locks the file, so the save fails and its message must appear; leaving
        ' the Using block disposes the timer even if no dialog showed.
        Using held As New FileStream(chosen, FileMode.Open, FileAccess.Read, FileShare.None),
              wait As Timer = WhenDialogShows(Sub(dialog)
                                                  message = dialog
                                                  dialog.Close()
                                              End Sub)
            Viewer.btnFileSave.PerformClick()
        End Using
        Assert.NotNull(message)

        Viewer.SaveEnabled = False
        Assert.False(Viewer.btnFileSave.Enabled OrElse Viewer.btnFileSaveAs.Enabled)
    End Sub

    <Fact>
    Public Sub SelectedTextReachesTheHostInItsCharset()
        Dim received As New List(Of String)
        AddHandler Viewer.CopyButtonClicked, Sub(text) received.Add("copy " + text)
        AddHandler Viewer.ReplaceButtonClicked, Sub(text) received.Add("replace " + text)
        Viewer.Charset = 161
        Viewer.RichTextBox1.Text = Greek
        ' An empty selection leaves both menu items disabled.
        SelectText(0, 0)
        Assert.False(Viewer.CopyToCurrentSubtitleToolStripMenuItem.Enabled OrElse Viewer.ReplaceCurrentSubtitleToolStripMenuItem.Enabled)
        SelectText(0, 4)
        Viewer.CopyToCurrentSubtitleToolStripMenuItem.PerformClick()
        Viewer.ReplaceCurrentSubtitleToolStripMenuItem.PerformClick()
        ' Καλη in code page 1253, one character per byte value, as charset 161 gives it.
        Dim codePage1253 As String = ChrW(&HCA) + ChrW(&HE1) + ChrW(&HEB) + ChrW(&HE7)
        Assert.Equal({"copy " + codePage1253, "replace " + codePage1253}, received)
    End Sub

End Class
