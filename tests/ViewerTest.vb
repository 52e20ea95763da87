Imports System.Reflection

''' <summary>
''' Base of the tests: a viewer docked on a shown Form, as a host places it, a folder for the
''' test's files, and ways to do what a user does: answer a modal dialog, press keys and drop files.
''' </summary>
Public MustInherit Class ViewerTest
    Implements IDisposable

    Protected ReadOnly Viewer As Global.InteropBrowser.InteropBrowser = NewViewer()
    Protected ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Protected Shared Function NewViewer() As Global.InteropBrowser.InteropBrowser
        Dim form As New Form With {.ClientSize = New Size(900, 400)}
        Dim browser As New Global.InteropBrowser.InteropBrowser With {.Dock = DockStyle.Fill}
        form.Controls.Add(browser)
        form.Show()
        Application.DoEvents()
        Return browser
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Viewer.ParentForm.Dispose()
        Directory.Delete(Folder, True)
        Global.InteropBrowser.My.Settings.SelectedEncoding = 0
        Global.InteropBrowser.My.Settings.SelectedEncodingOut = 0
    End Sub

    Protected Function MakeFile(ByVal name As String, ByVal bytes As Byte()) As String
        Dim fileName As String = Path.Combine(Folder, name)
        File.WriteAllBytes(fileName, bytes)
        Return fileName
    End Function

    ''' <summary>
    ''' Answers the next modal dialog from a timer tick that runs inside the dialog's message loop.
    ''' Disposing the returned timer stops the wait.
    ''' </summary>
    Protected Shared Function WhenDialogShows(ByVal answer As Action(Of Form)) As Timer
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                   If dialog Is Nothing Then Return
                                   timer.Dispose()
                                   answer(dialog)
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>
    ''' Types the file name into a file dialog and presses its Open or Save button.
    ''' </summary>
    Protected Shared Sub ChooseFile(ByVal dialog As Form, ByVal fileName As String)
        dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
    End Sub

    ''' <summary>
    ''' Opens the file with the toolbar's Open button and its dialog.
    ''' </summary>
    Protected Sub OpenFile(ByVal fileName As String)
        WhenDialogShows(Sub(dialog) ChooseFile(dialog, fileName))
        Viewer.btnFileOpen.PerformClick()
    End Sub

    ''' <summary>
    ''' Raises one of a control's events through its protected On... method, as input would.
    ''' </summary>
    Protected Shared Sub Raise(ByVal target As Object, ByVal onEvent As String, ByVal args As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    ''' <summary>
    ''' Selects text as a user does; Mono raises SelectionChanged for input only.
    ''' </summary>
    Protected Sub SelectText(ByVal start As Integer, ByVal length As Integer)
        Viewer.RichTextBox1.Select(start, length)
        Raise(Viewer.RichTextBox1, "OnSelectionChanged", EventArgs.Empty)
    End Sub

    Protected Shared Sub PressKeys(ByVal target As Object, ByVal keys As Keys)
        Raise(target, "OnKeyDown", New KeyEventArgs(keys))
    End Sub

End Class
