''' <summary>
''' The example host: a Form holding one InteropBrowser, doing the host program's part and no more.
''' The first argument, if given, is the host's charset (0 when absent).
''' </summary>
Public Class HostForm
    Inherits Form

    Private WithEvents Browser As New InteropBrowser.InteropBrowser

    Public Sub New(ByVal charset As Integer)
        Me.Text = "InteropBrowser example host"
        Me.ClientSize = New Size(1000, 600)
        Browser.Dock = DockStyle.Fill
        Browser.Charset = charset
        Me.Controls.Add(Browser)
    End Sub

    ''' <summary>
    ''' The host's current subtitle file, handed to the viewer.
    ''' </summary>
    Private Sub Browser_ImportCurrentFile() Handles Browser.ImportCurrentFile
        Browser.BuildStringLine("1" + vbTab + "00:00:01:00" + vbTab + "00:00:03:12")
        Browser.BuildStringLine("The host's first subtitle")
        Browser.BuildStringLine("")
        Browser.BuildStringLine("2" + vbTab + "00:00:04:00" + vbTab + "00:00:06:00")
        Browser.BuildStringLine("and its second")
        Browser.SetText()
    End Sub

    Private Sub Browser_CloseButtonClicked() Handles Browser.CloseButtonClicked
        Me.Close()
    End Sub

    Private Sub Browser_CopyButtonClicked(ByVal selectedText As String) Handles Browser.CopyButtonClicked
        Console.WriteLine("CopyButtonClicked: " + selectedText)
    End Sub

    Private Sub Browser_ReplaceButtonClicked(ByVal selectedText As String) Handles Browser.ReplaceButtonClicked
        Console.WriteLine("ReplaceButtonClicked: " + selectedText)
    End Sub

    Private Sub Browser_CtrlBKeyPress() Handles Browser.CtrlBKeyPress
        Console.WriteLine("CtrlBKeyPress")
    End Sub

    <STAThread>
    Public Shared Sub Main(ByVal args As String())
        Application.Run(New HostForm(If(args.Length > 0, CInt(args(0)), 0)))
    End Sub

End Class
