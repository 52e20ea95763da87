Imports Microsoft.Win32

Public Class ActiveXTests
    Inherits ViewerTest

    <Fact>
    Public Sub ColoursRoundTripAsOleColours()
        ' OLE colours put red in the low byte, so &HFF is pure red and &HFF0000 is pure blue, and
        ' each getter must give back the same integer.
        Viewer.ForegroundColor = &HFF
        Assert.Equal(Color.Red.ToArgb(), Viewer.RichTextBox1.ForeColor.ToArgb())
        Assert.Equal(&HFF, Viewer.ForegroundColor)
        ' The background is checked on the viewer itself, and the foreground on its text box.
        Viewer.BackgroundColor = &HFF0000
        Assert.Equal(Color.Blue.ToArgb(), Viewer.BackColor.ToArgb())
        Assert.Equal(&HFF0000, Viewer.BackgroundColor)
    End Sub

    <Fact>
    Public Sub VisibleAndEnabledActAndABackgroundImageIsRefused()
        Viewer.Enabled = False
        Assert.False(Viewer.RichTextBox1.Enabled)
        Viewer.Visible = False
        Assert.False(Viewer.RichTextBox1.Visible)

        Dim message As Form = Nothing
        ' The refusal message is modal, so the timer must be started before the assignment that
        ' shows it, or the test would block.
        WhenDialogShows(Sub(dialog)
                            message = dialog
                            dialog.Close()
                        End Sub)
        Viewer.BackgroundImage = New Bitmap(4, 4)
        Assert.Contains("MessageBox", message.GetType().Name)
        Assert.Null(Viewer.BackgroundImage)
        ' The image is read both through the viewer and through its UserControl type, so neither
        ' may keep it.
        Assert.Null(CType(Viewer, UserControl).BackgroundImage)
    End Sub

    <Fact>
    Public Sub LeavingTheControlRaisesLeaveValidatingAndValidated()
        Dim other As New TextBox
        Viewer.ParentForm.Controls.Add(other)
        Dim raised As New List(Of String)
        Dim cancel As Boolean = False
        AddHandler Viewer.Leave, Sub() raised.Add("Leave")
        AddHandler Viewer.Validating, Sub(sender, e)
                                          raised.Add("Validating")
                                          e.Cancel = cancel
                                      End Sub
        AddHandler Viewer.Validated, Sub() raised.Add("Validated")
        Viewer.RichTextBox1.Focus()
        other.Focus()
        ' Distinct lets a real focus change raise an event more than once, while still requiring
        ' the first occurrences in this order.
        Assert.Equal({"Leave", "Validating", "Validated"}, raised.Distinct())

        ' An ActiveX host has no Form to raise them: the control does, on its own LostFocus and
        ' on a child's, once focus is outside.
        For Each losing As Control In {Viewer, Viewer.RichTextBox1}
            raised.Clear()
            ' Focus is already outside, so each direct LostFocus, from the viewer or from its text
            ' box, must give the sequence exactly once.
            Raise(losing, "OnLostFocus", EventArgs.Empty)
            Assert.Equal({"Leave", "Validating", "Validated"}, raised)
        Next

        ' Cancelling Validating keeps focus inside the viewer even after the other box is focused.
        cancel = True
        Viewer.RichTextBox1.Focus()
        other.Focus()
        Assert.True(Viewer.ContainsFocus)
    End Sub

    <Fact>
    Public Sub RegistrationWritesAndRemovesTheActiveXKeys()
        Dim control As Type = GetType(Global.InteropBrowser.InteropBrowser)
        Dim classKey As String = "CLSID\{" + Global.InteropBrowser.InteropBrowser.ClassId + "}"
        ' Register and Unregister are non-public shared methods, so they are reached by reflection
        ' with the control type as their argument. Their keys are then read back from
        ' HKEY_CLASSES_ROOT.
        control.GetMethod("Register", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, {control})
        Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey(classKey)
            Assert.NotNull(key.OpenSubKey("Control"))
            Assert.Equal("131457", key.OpenSubKey("MiscStatus").GetValue(""))
            Assert.Equal("{a08a6d77-102f-4ef5-af54-bfdb5ef8b3dc}", key.OpenSubKey("TypeLib").GetValue(""))
            Assert.Equal("1.0", key.OpenSubKey("Version").GetValue(""))
        End Using
        control.GetMethod("Unregister", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, {control})
        Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey(classKey)
            ' After unregistering, the class key remains but holds no subkeys.
            Assert.Empty(key.GetSubKeyNames())
        End Using
    End Sub

End Class
