''' <summary>
''' Exercises the viewer through its public surface: toolbar painting, find, clipboard menu, font
''' choice, the example host's buttons, and the string buffer with its UTF-8 save. Each test drives
''' the inherited Viewer by clicks, key presses or direct calls. It then checks pixels, selection,
''' clipboard, settings or file bytes. The font test changes shared application settings and
''' restores them in Finally, so later tests and new viewers start from the old font.
''' </summary>
Public Class ViewerTests
    Inherits ViewerTest

    <Fact>
    Public Sub HotToolbarButtonIsDrawnWithTheSelectionLook()
        Dim selection As Color = Color.FromArgb(194, 224, 255)
        Using canvas As New Bitmap(23, 22), g As Graphics = Graphics.FromImage(canvas)
            Dim button As ToolStripButton = Viewer.btnFind
            Viewer.ToolStripMain.Renderer.DrawButtonBackground(New ToolStripItemRenderEventArgs(g, button))
            ' The centre pixel must not already hold the fill colour before selection, or the
            ' later equality would prove nothing.
            Assert.NotEqual(selection, canvas.GetPixel(11, 11))
            button.Select()
            Viewer.ToolStripMain.Renderer.DrawButtonBackground(New ToolStripItemRenderEventArgs(g, button))
            Assert.Equal(selection, canvas.GetPixel(11, 11))
            ' The left-edge pixel must show a darker border colour distinct from the fill.
            Assert.Equal(Color.FromArgb(51, 153, 255), canvas.GetPixel(0, 11))
        End Using
    End Sub

    <Fact>
    Public Sub FindStepsThroughWholeWordMatchesAndWrapsToTheTop()
        Viewer.RichTextBox1.Text = "one two" + vbLf + "twofold two"
        Viewer.txtFind.Text = "two"
        PressKeys(Viewer.txtFind, Keys.Enter)
        ' Only whole words match: "two" at 4 is found, "twofold" at 8 is skipped, and the next hit
        ' is "two" at 16.
        Assert.Equal({4, 3}, {Viewer.RichTextBox1.SelectionStart, Viewer.RichTextBox1.SelectionLength})
        Viewer.btnFind.PerformClick()
        Assert.Equal({16, 3}, {Viewer.RichTextBox1.SelectionStart, Viewer.RichTextBox1.SelectionLength})
        Viewer.btnFind.PerformClick()
        ' With no match after 19, the search wraps and the selection lands at the start as an
        ' empty range.
        Assert.Equal({0, 0}, {Viewer.RichTextBox1.SelectionStart, Viewer.RichTextBox1.SelectionLength})

        PressKeys(Viewer.RichTextBox1, Keys.Control Or Keys.F)
        Assert.True(Viewer.txtFind.Focused)
    End Sub

    <Fact>
    Public Sub ContextMenuCopiesAndPastes()
        Viewer.RichTextBox1.Text = "copy me"
        SelectText(0, 4)
        Viewer.CopyToolStripMenuItem.PerformClick()
        Assert.Equal("copy", Clipboard.GetText())
        SelectText(7, 0)
        ' An empty selection at the end of the text disables Copy; Paste then inserts at that
        ' caret.
        Assert.False(Viewer.CopyToolStripMenuItem.Enabled)
        Viewer.PasteToolStripMenuItem.PerformClick()
        Assert.StartsWith("copy mecopy", Viewer.RichTextBox1.Text)
    End Sub

    <Fact>
    Public Sub ChosenFontIsAppliedKeptInTheSettingsAndGivenToANewViewer()
        Dim before As Font = Global.InteropBrowser.My.Settings.TextBoxFont
        Try
            WhenDialogShows(Sub(dialog)
                                ' The rightmost list box in the font dialog is taken to be the
                                ' size list.
                                Dim sizes As ListBox = dialog.Controls.OfType(Of ListBox)().OrderBy(Function(l) l.Left).Last()
                                sizes.SelectedItem = "20"
                                dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                            End Sub)
            Viewer.btnFont.PerformClick()
            Assert.Equal(20, Viewer.RichTextBox1.Font.Size)
            ' The settings hold the very font object applied, so a new viewer reads the chosen
            ' size from them.
            Assert.Same(Viewer.RichTextBox1.Font, Global.InteropBrowser.My.Settings.TextBoxFont)
            Dim another = NewViewer()
            Assert.Equal(20, another.RichTextBox1.Font.Size)
            another.ParentForm.Dispose()
        Finally
            Global.InteropBrowser.My.Settings.TextBoxFont = before
        End Try
    End Sub

    <Fact>
    Public Sub HostButtonsReachTheExampleHost()
        Using host As New Example.HostForm(0)
            host.Show()
            Dim browser = host.Controls.OfType(Of Global.InteropBrowser.InteropBrowser)().Single()
            browser.btnFileImportCurrent.PerformClick()
            Assert.StartsWith("1" + vbTab + "00:00:01:00", browser.RichTextBox1.Text)
            Dim output As New StringWriter
            ' Console output is redirected to capture what the host prints on Ctrl+B.
            Console.SetOut(output)
            PressKeys(browser.RichTextBox1, Keys.Control Or Keys.B)
            Assert.Equal("CtrlBKeyPress", output.ToString().Trim())
            browser.btnClose.PerformClick()
            Assert.True(host.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub HostFillsTheViewerAndSavesTheTextAsUtf8WithoutBom()
        Dim newLine As String = Environment.NewLine
        Viewer.BuildString("é")
        Viewer.BuildStringLine("1")
        Assert.Equal("é1" + newLine, Viewer.ReturnString())
        ' A save into a missing folder returns False and keeps the buffer.
        Assert.False(Viewer.SaveStringUTF8(Path.Combine(Folder, "missing", "out.txt")))
        Assert.Equal("é1" + newLine, Viewer.ReturnString())
        Dim fileName As String = Path.Combine(Folder, "out.txt")
        Assert.True(Viewer.SaveStringUTF8(fileName))
        ' GetBytes emits no BOM, so this also checks that none was written; the save adds one more
        ' newline and then empties the buffer.
        Assert.Equal(Encoding.UTF8.GetBytes("é1" + newLine + newLine), File.ReadAllBytes(fileName))
        Assert.Equal("", Viewer.ReturnString())

        Viewer.BuildStringLine("shown")
        ' SetText moves the buffer into the text box and clears it.
        Viewer.SetText()
        Assert.Equal("shown" + newLine, Viewer.RichTextBox1.Text)
        Assert.Equal("", Viewer.ReturnString())
    End Sub

End Class
