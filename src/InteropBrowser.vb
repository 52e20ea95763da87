' Shows subtitle and text files in a rich text box inside a COM-visible WinForms user control, and
' passes selected text to its host through parameterless or string events. Opening a file, by
' dialog or by dropping it onto the text box, goes through LoadNewFile. LoadNewFile picks a reader
' by the end of the file name and hands the resulting string to RefreshTextBox. Saving writes the
' box's lines with the encoding chosen in the output combo box. The host can also build text in a
' shared StringBuilder and then push it into the box or write it to disk. Both encoding selections
' and the text font are kept in My.Settings between sessions.
Imports System.IO
Imports System.Text

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

<ComClass(InteropBrowser.ClassId, InteropBrowser.InterfaceId, InteropBrowser.EventsId)>
Partial Public Class InteropBrowser

    ''' <summary>
    ''' Runs when the assembly is registered for COM interop; the work is handed to ComRegistration
    ''' with this control's type.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    <ComRegisterFunction()>
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    ''' <summary>
    ''' Counterpart of Register, run when the assembly is unregistered for COM interop.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    <ComUnregisterFunction()>
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    ''' <summary>
    ''' These three values feed the ComClass attribute on the class and fix the COM class, its
    ''' default interface and its event interface; COM clients refer to the control by them, so they
    ''' must stay stable.
    ''' </summary>
    Public Const ClassId As String = "e2819554-836d-4d80-8706-9a6521c1db28"
    Public Const InterfaceId As String = "43245c1d-4a46-42b4-a449-b0da516ceb9b"
    Public Const EventsId As String = "33602db5-db04-457a-b14e-1066faa865ca"

#Region "ActiveX Control Code"

#Region "Events"

    ''' <summary>
    ''' Parameterless events that a COM host can sink; the handlers below raise them from the base
    ''' WinForms Click and DoubleClick events.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

#End Region

#Region "Event Wiring"

    ''' <summary>
    ''' Re-raises the base Click as the shadowing COM Click event, which carries no sender or
    ''' arguments.
    ''' </summary>
    Private Sub InteropUserControl_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Visible and Enabled are shadowed only so that they appear on the COM interface; both forward
    ''' straight to the base control.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The host exchanges colours as integer OLE colours, which ActiveXControlHelpers converts to
    ''' and from System.Drawing.Color in each direction; BackgroundColor below works the same way.
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter always clears the base image, so no
    ''' background image is ever kept; a non-null value only produces an information message box.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

#End Region

#Region "Methods"

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Losing focus is handed to ActiveXControlHelpers.HandleFocus with this control.
    ''' </summary>
    Private Sub UserControl_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

#End Region

#Region "Constructor and Base Member Overrides"


    ''' <summary>
    ''' InitializeComponent must run first because it creates the tool strip, find box, text box and
    ''' combo boxes that the following lines configure.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Application.EnableVisualStyles()

        Me.OnCreateControl()
        ' The cast on the next line needs clsMyToolStripRenderer to be a
        ' ToolStripProfessionalRenderer, or the constructor throws InvalidCastException.
        Me.ToolStripMain.Renderer = New clsMyToolStripRenderer
        CType(Me.ToolStripMain.Renderer, ToolStripProfessionalRenderer).RoundedEdges = False
        ' Mono lays out a ToolStripTextBox at its preferred width, which is 0 while it is empty, so
        ' the find box is given its designed width as a minimum.
        txtFind.TextBox.MinimumSize = New Size(100, 0)
        ' Mono gives a text box a fixed WindowText colour; reset it so that the text follows the
        ' control's ForeColor, which the host sets through ForegroundColor.
        RichTextBox1.ResetForeColor()
        RichTextBox1.Font = My.Settings.TextBoxFont
        RichTextBox1.AllowDrop = True
        RichTextBox1.EnableAutoDragDrop = True
        ' Setting SelectedIndex raises the SelectedIndexChanged handlers below, which write the
        ' index back to My.Settings; a stored index outside the item range makes SelectedIndex
        ' throw ArgumentOutOfRangeException.
        cboEncoding.SelectedIndex = My.Settings.SelectedEncoding
        cboEncodingOut.SelectedIndex = My.Settings.SelectedEncodingOut
    End Sub

    ''' <summary>
    ''' Makes the control's Enter event fire for a COM host. WM_SETFOCUS calls OnEnter directly. A
    ''' WM_PARENTNOTIFY for a left or right button-down on a child window calls OnEnter only when
    ''' focus is not already inside the control, so a click between children does not raise Enter
    ''' again. WM_DESTROY disposes the control, guarded so that a dispose already under way is not
    ''' re-entered. Every message still reaches the base WndProc afterwards.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &H7 Then ' WM_SETFOCUS
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 Then ' WM_PARENTNOTIFY
            Select Case m.WParam.ToInt32
                Case &H201, &H204
                    If Not Me.ContainsFocus Then
                        Me.OnEnter(New EventArgs)
                    End If
            End Select
        ElseIf m.Msg = &H2 Then  '// WM_DESTROY
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                Me.Dispose()
            End If

        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Each child control added is passed to ActiveXControlHelpers.WireUpHandlers together with
    ''' ValidationHandler.
    ''' </summary>
    Private Sub InteropUserControl_ControlAdded(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    ''' <summary>
    ''' Produces the Leave, Validating and Validated sequence for the user control itself, but only
    ''' once focus has left it entirely; while focus is still on any child it returns at once. With
    ''' CausesValidation False only Leave is raised. If a Validating handler cancels, focus goes
    ''' back to the active child and Validated is not raised.
    ''' </summary>
    Friend Sub ValidationHandler(sender As Object, e As EventArgs)
        If Me.ContainsFocus Then Exit Sub
        Me.OnLeave(e)

        If Me.CausesValidation Then
            Dim args As New System.ComponentModel.CancelEventArgs()
            Me.OnValidating(args)
            If args.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region

#End Region

#Region "My Code"

#Region "Public Attributes"

    ''' <summary>
    ''' Charset picks the PAC language in GetPACFile and the target character set used to convert
    ''' selected text before the copy and replace events are raised.
    ''' </summary>
    Private m_Charset As Integer
    Public Property Charset() As Integer
        Get
            Return m_Charset
        End Get
        Set(ByVal value As Integer)
            m_Charset = value
        End Set
    End Property

    ''' <summary>
    ''' PACTimeIn and the other subtitle properties return the arrays held by files themselves;
    ''' arrays are reference types, so the host receives the same instances and not copies.
    ''' </summary>
    Public ReadOnly Property PACTimeIn() As String()
        Get
            Return files.m_SubtitleTimeIn
        End Get
    End Property

    ''' <summary>
    ''' The getter reflects only the Save button, while the setter enables or disables both Save and
    ''' Save As. Setting False also sets NO_SAVE_ENABLE to True, and setting True later leaves that
    ''' flag as it is.
    ''' </summary>
    Public Property SaveEnabled() As Boolean
        Get
            Return Me.btnFileSave.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.btnFileSave.Enabled = value
            Me.btnFileSaveAs.Enabled = value
            If value = False Then
                NO_SAVE_ENABLE = True
            End If
        End Set
    End Property


    Public ReadOnly Property PACTimeOut() As String()
        Get
            Return files.m_SubtitleTimeOut
        End Get
    End Property

    Public ReadOnly Property PACSubtitle() As String()
        Get
            Return files.m_SubtitleText
        End Get
    End Property

    ''' <summary>
    ''' Returns the same array as PACSubtitle.
    ''' </summary>
    Public ReadOnly Property SubtitlesFromText() As String()
        Get
            Return files.m_SubtitleText
        End Get
    End Property

    ''' <summary>
    ''' Reports one less than the array length: an array of 11 entries gives 10 and an empty array
    ''' gives -1. If the array is Nothing, reading Length throws NullReferenceException.
    ''' </summary>
    Public ReadOnly Property PACSubtitleCount() As Integer
        Get
            Return files.m_SubtitleText.Length - 1
        End Get
    End Property

#End Region

#Region "Custom Events"
    'as per http://www.codeproject.com/Articles/25304/Creating-Custom-Events-in-VB-NET
    Public Event ImportCurrentFile()
    ''' <summary>
    ''' CopyButtonClicked and ReplaceButtonClicked carry the selection after it has been converted
    ''' with UnicodeToCharsetText and Charset, not the raw text in the box.
    ''' </summary>
    Public Event CopyButtonClicked(ByVal selectedText As [String])
    Public Event ReplaceButtonClicked(ByVal selectedText As [String])
    Public Event CloseButtonClicked()
    Public Event FindButtonClicked()
    Public Event CtrlBKeyPress()

#End Region

#Region "String Builder"
    ''' <summary>
    ''' A single builder is shared by BuildString, BuildStringLine, ReturnString, SaveStringUTF8 and
    ''' SetText. Text accumulates across calls until SaveStringUTF8 or SetText empties it;
    ''' ReturnString reads it without clearing.
    ''' </summary>
    Private sb As New StringBuilder
    Public Sub BuildString(ByVal txt As String)
        sb.Append(txt)
    End Sub

    Public Sub BuildStringLine(ByVal txt As String)
        sb.AppendLine(txt)
    End Sub

    Public Function ReturnString() As String
        Return sb.ToString
    End Function

    ''' <summary>
    ''' UTF8Encoding(False) writes no byte-order mark, the append flag False overwrites any existing
    ''' file, and WriteLine adds one newline after the text. The builder is cleared only after
    ''' WriteLine returns, so an exception thrown before that point returns False and keeps the text
    ''' in place.
    ''' </summary>
    Public Function SaveStringUTF8(ByVal fileName As String) As Boolean
        'this saves the string builder to a file encoded as UTF-8 and clears the stringbuilder
        Try
            Dim encoding As Encoding = New UTF8Encoding(False)
            Using swriter As New StreamWriter(fileName, False, encoding)
                swriter.WriteLine(sb.ToString)
                sb.Length = 0
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The builder is emptied before RefreshTextBox runs, so its text is consumed even if the
    ''' refresh throws; any exception there is swallowed.
    ''' </summary>
    Public Sub SetText()
        'this populates the textbox from the string builder
        Dim fileContent As String = sb.ToString
        sb.Length = 0
        Try
            RefreshTextBox(fileContent)
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The filter lists the suffixes that LoadNewFile can read, and the chosen file goes through
    ''' the same path as a dropped file.
    ''' </summary>
    Private Sub btnFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOpen.Click
        'Open a file dialog and choose a file from the file system to show in the file viewer
        Dim filedialog As New OpenFileDialog
        filedialog.Filter = "Subtitle Files|*.sptx;*.spt;*.pac;*.stl;*.txt;*.xml;*.itt;*.srt;*.sub"
        If filedialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            LoadNewFile(filedialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Selects a reader by suffix, tested without a dot, so any name whose last letters match is
    ''' accepted. A name that matches none of the branches leaves the content empty: the box is
    ''' cleared and the label still shows the name. Only the text-type branch uses the encoding
    ''' chosen in cboEncoding.
    ''' </summary>
    Private Sub LoadNewFile(ByVal filename As String)
        Dim fileContent As String = ""
        If filename.ToLower.EndsWith("stl") Then
            fileContent = GetSTLFIle(filename)
        ElseIf filename.ToLower.EndsWith("sptx") Then
            fileContent = GetSPTXFile(filename)
        ElseIf filename.ToLower.EndsWith("spt") Then
            fileContent = GetSPTFile(filename)
        ElseIf filename.ToLower.EndsWith("pac") Then
            fileContent = GetPACFile(filename)
        ElseIf filename.ToLower.EndsWith("txt") Or filename.ToLower.EndsWith("xml") Or filename.ToLower.EndsWith("itt") Or filename.ToLower.EndsWith("srt") Or filename.ToLower.EndsWith("tt") Or filename.ToLower.EndsWith("sub") Then
            fileContent = GetTextFile(filename, EncodingFromSelectedComboItem(cboEncoding))

            If filename.ToLower.EndsWith("srt") Then
                ' Replace does not rescan its own output, so three CRLFs become two but a run of
                ' four becomes three, after which FixCarriageReturns normalises the line endings.
                fileContent = Replace(fileContent, vbCrLf & vbCrLf & vbCrLf, vbCrLf & vbCrLf)
                fileContent = FixCarriageReturns(fileContent)
            End If
        End If
        RefreshTextBox(fileContent)
        LabelFileName.Text = filename
    End Sub

    ''' <summary>
    ''' The checks run in order and only one branch applies. Content already holding a CRLF pair is
    ''' returned unchanged. Otherwise only doubled LFs are converted, for example "a" LF LF "b"
    ''' becomes "a" CRLF CRLF "b", while single LFs stay as they are. Lone CRs become CRLF, and CRLFs
    ''' stay CRLF.
    ''' </summary>
    Private Function FixCarriageReturns(ByVal content As String) As String
        If content.Contains(vbCrLf & vbCrLf) Then
            Return content
        ElseIf content.Contains(vbLf & vbLf) Then
            Return content.Replace(vbLf & vbLf, vbCrLf & vbCrLf)
        ElseIf content.Contains(vbCr) Then
            ' Collapsing CRLF to CR first stops the second Replace from turning CRLF into CR CR
            ' LF; for example "a" CRLF "b" CR "c" becomes "a" CR "b" CR "c" and then "a" CRLF "b"
            ' CRLF "c".
            Return content.Replace(vbCrLf, vbCr).Replace(vbCr, vbCrLf)
        ElseIf content.Contains(vbLf) Then
            Return content.Replace(vbLf, vbCrLf)
        End If
        Return content
    End Function

    ''' <summary>
    ''' After replacing the text, the caret is moved to position 0 and scrolled into view so that a
    ''' newly loaded file is shown from its first line.
    ''' </summary>
    Private Sub RefreshTextBox(ByVal fileContent As String)
        'clears and populates the textbox with the input string
        RichTextBox1.Clear()
        RichTextBox1.Text = fileContent
        '---------------------------- fix dated font bug in windows forms
        RichTextBox1.SelectionStart = 0
        Me.RichTextBox1.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Both font charsets come from the same Charset value. clsPACReader.OpenUniPAC runs before
    ''' every read, ahead of ReadPACFile. The suffix guard returns an empty string for any other
    ''' name.
    ''' </summary>
    Private Function GetPACFile(ByVal fileName As String) As String
        'Opens a PAC file and returns the string content for display in the file viewer
        If Not fileName.ToLower.EndsWith("pac") Then Return ""
        Dim fontOneCharset As String = files.CharsetToPACLanguage(m_Charset)
        Dim fontTwoCharset As String = fontOneCharset
        'fontTwoCharset is the displayed language encoding - char set will be used for link text
        '===============================  Read PAC file
        clsPACReader.OpenUniPAC()
        Return clsPACReader.ReadPACFile(fileName, fontOneCharset, fontTwoCharset)
    End Function

    ''' <summary>
    ''' The suffix guards in this reader and the SPT and SPTX readers repeat the checks that
    ''' LoadNewFile already made, and return an empty string on a mismatch.
    ''' </summary>
    Private Function GetSTLFIle(ByVal fileName As String) As String
        'Opens a STL file and returns the string content for display in the file viewer
        If Not fileName.ToLower.EndsWith("stl") Then Return ""
        Return files.FileImportEBUFile(fileName)
    End Function

    Private Function GetSPTFile(ByVal fileName As String) As String
        'Opens a SPT file and returns the string content for display in the file viewer
        If Not fileName.ToLower.EndsWith("spt") Then Return ""
        Return files.FileImportSpotFile(fileName)
    End Function

    Private Function GetSPTXFile(ByVal fileName As String) As String
        'Opens a SPTX file and returns the string content for display in the file viewer
        If Not fileName.ToLower.EndsWith("sptx") Then Return ""
        Return files.FileImportSpotXFile(fileName)
    End Function

    Private Function GetTextFile(ByVal fileName As String, encoding As Encoding) As String
        Return files.FileImportTextFile(fileName, encoding)
    End Function

    ''' <summary>
    ''' Matches the combo box's displayed text exactly. Any other text, including an empty
    ''' selection, returns Nothing, and that Nothing is passed on unchanged to the text reader or to
    ''' File.WriteAllLines.
    ''' </summary>
    Private Function EncodingFromSelectedComboItem(ByVal cbo As ToolStripComboBox) As Encoding
        Select Case cbo.Text
            Case "Default"
                Return Encoding.Default
            Case "UTF-8"
                Return Encoding.UTF8
            Case "Unicode"
                Return Encoding.Unicode
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the first dropped path is loaded and any further paths are ignored. Loading goes
    ''' through LoadNewFile, so a drop behaves like choosing the file in the open dialog.
    ''' </summary>
    Private Sub RichTextBox1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) _
                Handles RichTextBox1.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop, True) = True Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim filePaths As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())

            If filePaths.Length() > 0 Then
                If System.IO.File.Exists(filePaths(0)) Then
                    LoadNewFile(filePaths(0))
                End If
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' For a file drop whose first path exists and has an accepted suffix, the rich text box's own
    ''' drag-drop handling is turned off so that DragDrop loads the file instead of inserting it.
    ''' Drag data other than files turns that handling back on, so ordinary text drags keep working.
    ''' </summary>
    Private Sub RichTextBox1_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) _
                Handles RichTextBox1.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            Dim filePaths As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            If filePaths.Length() > 0 Then

                If IO.File.Exists(filePaths(0)) Then
                    If filePaths(0).ToLower.EndsWith(".sptx") _
                        Or filePaths(0).ToLower.EndsWith(".spt") _
                        Or filePaths(0).ToLower.EndsWith(".pac") _
                        Or filePaths(0).ToLower.EndsWith(".stl") _
                        Or filePaths(0).ToLower.EndsWith(".txt") _
                        Or filePaths(0).ToLower.EndsWith(".xml") _
                        Or filePaths(0).ToLower.EndsWith(".tt") _
                        Or filePaths(0).ToLower.EndsWith(".itt") _
                        Or filePaths(0).ToLower.EndsWith(".srt") _
                        Or filePaths(0).ToLower.EndsWith(".sub") Then
                        RichTextBox1.EnableAutoDragDrop = False
                        e.Effect = DragDropEffects.Copy
                    Else
                        e.Effect = DragDropEffects.None
                    End If

                End If
            End If

        Else
            RichTextBox1.EnableAutoDragDrop = True
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+B only raises CtrlBKeyPress for the host, and Ctrl+F moves focus to the find box.
    ''' Handled is never set, so the text box still receives both keys.
    ''' </summary>
    Private Sub RichTextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles RichTextBox1.KeyDown
        If e.Control = True Then
            If e.KeyCode = Keys.B Then
                RaiseEvent CtrlBKeyPress()
            ElseIf e.KeyCode = Keys.F Then
                txtFind.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The two subtitle menu items and Copy are enabled only while some text is selected, so their
    ''' handlers never send an empty selection.
    ''' </summary>
    Private Sub RichTextBox1_SelectionChanged(sender As Object, e As EventArgs) Handles RichTextBox1.SelectionChanged
        Me.CopyToCurrentSubtitleToolStripMenuItem.Enabled = (Me.RichTextBox1.SelectionLength > 0)
        Me.ReplaceCurrentSubtitleToolStripMenuItem.Enabled = (Me.RichTextBox1.SelectionLength > 0)
        Me.CopyToolStripMenuItem.Enabled = (Me.RichTextBox1.SelectionLength > 0)
    End Sub

    ''' <summary>
    ''' Tests for the UTF-16 little-endian byte-order mark, FF FE, in the first two bytes. A file
    ''' shorter than two bytes leaves the unread bytes at zero, which returns False.
    ''' </summary>
    Private Function IsUnicode(ByVal fileName As String) As Boolean
        Dim FS As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim B(3) As Byte
        FS.Read(B, 0, 4)
        FS.Close()
        If (B(0) = &HFF) AndAlso (B(1) = &HFE) _
           Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Label text of five characters or fewer does nothing. A name that no longer exists on disk
    ''' falls back to Save As. Any exception thrown here is swallowed.
    ''' </summary>
    Private Sub btnFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileSave.Click
        Try
            If Me.LabelFileName.Text.Length > 5 Then
                If System.IO.File.Exists(Me.LabelFileName.Text) Then
                    SaveFile(LabelFileName.Text, EncodingFromSelectedComboItem(cboEncodingOut))
                Else
                    SaveFileAs()
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' File.WriteAllLines ends every line, including the last, with a newline. Encoding.UTF8 and
    ''' Encoding.Unicode write a byte-order mark. The label changes only when the write succeeds;
    ''' a failed write is reported in a message box.
    ''' </summary>
    Private Sub SaveFile(fileName As String, encoding As Encoding)
        Try
            File.WriteAllLines(fileName, RichTextBox1.Lines, encoding)
            LabelFileName.Text = fileName
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub btnFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileSaveAs.Click
        'displays a save dialog and enables saving to a user specified file
        SaveFileAs()
    End Sub

    ''' <summary>
    ''' AddExtension appends the extension of the selected filter when the user types a name without
    ''' one. The output encoding comes from cboEncodingOut, the same combo box that direct saves
    ''' use.
    ''' </summary>
    Private Sub SaveFileAs()
        Dim savefiledialog As New SaveFileDialog
        savefiledialog.Filter = "srt|*.srt|txt|*.txt|xml|*.xml|itt|*.itt|tt|*.tt"
        savefiledialog.AddExtension = True
        If savefiledialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveFile(savefiledialog.FileName, EncodingFromSelectedComboItem(cboEncodingOut))
        End If
    End Sub


    ''' <summary>
    ''' The selection is converted to the host's character set before CopyButtonClicked is raised;
    ''' ReplaceCurrentSubtitleToolStripMenuItem_Click below does the same for ReplaceButtonClicked.
    ''' </summary>
    Private Sub CopyToCurrentSubtitleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToCurrentSubtitleToolStripMenuItem.Click
        Dim selectedText As String = Me.RichTextBox1.SelectedText
        selectedText = files.UnicodeToCharsetText(selectedText, Me.m_Charset)
        RaiseEvent CopyButtonClicked(selectedText)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        'copies the selected text to the clipboard
        RichTextBox1.Copy()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        RichTextBox1.Paste()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ''User Control close , so hide
        RaiseEvent CloseButtonClicked()
    End Sub

    Private Sub ReplaceCurrentSubtitleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplaceCurrentSubtitleToolStripMenuItem.Click
        Dim selectedText As String = Me.RichTextBox1.SelectedText
        selectedText = files.UnicodeToCharsetText(selectedText, Me.m_Charset)
        RaiseEvent ReplaceButtonClicked(selectedText)
    End Sub

    Private Sub cboTextEncoding_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The chosen font is stored in My.Settings, which the constructor reads back for the next
    ''' session.
    ''' </summary>
    Private Sub btnFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont.Click
        Dim fontd As New FontDialog
        fontd.Font = RichTextBox1.Font
        If fontd.ShowDialog = Windows.Forms.DialogResult.OK Then
            RichTextBox1.Font = fontd.Font
            My.Settings.TextBoxFont = RichTextBox1.Font
        End If
    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Find()
    End Sub
    ''' <summary>
    ''' Searches whole words starting from the end of the current selection, so repeated searches
    ''' step forward. With "cat cat" and "cat", the first search selects 0 to 3 and the next one
    ''' selects 4 to 7. The search after that starts at 7, finds nothing and returns -1, which
    ''' resets the caret to 0, so the following search wraps back to the first match.
    ''' </summary>
    Private Sub Find()
        If Me.txtFind.Text.Length = 0 Then Exit Sub
        Dim i As Integer = RichTextBox1.Find(Me.txtFind.Text, RichTextBox1.SelectionStart + RichTextBox1.SelectionLength, RichTextBoxFinds.WholeWord)

        Select Case i
            Case Is > -1
                RichTextBox1.SelectionStart = i
                ' Mono's RichTextBox.Find returns the match without selecting it.
                RichTextBox1.SelectionLength = Me.txtFind.Text.Length
            Case -1
                RichTextBox1.SelectionStart = 0
                RichTextBox1.SelectionLength = 0
            Case Else
                Exit Select
        End Select


    End Sub

    Private Sub txtFind_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFind.KeyDown
        If e.KeyCode = Keys.Enter Then Find()
    End Sub
    Private Sub cboEncoding_DropDownClosed(sender As Object, e As EventArgs) Handles cboEncoding.DropDownClosed
        RichTextBox1.Focus()
    End Sub

    ''' <summary>
    ''' The index is saved before the loading check, unlike in cboEncodingOut. The shown file is
    ''' then re-read with GetTextFile directly, whatever its suffix, so LoadNewFile's suffix
    ''' dispatch and its .srt line-ending handling are not applied.
    ''' </summary>
    Private Sub cboEncoding_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEncoding.SelectedIndexChanged
        My.Settings.SelectedEncoding = cboEncoding.SelectedIndex
        If loading Then Exit Sub
        If LabelFileName.Text Is Nothing Then Exit Sub
        If LabelFileName.Text = "" Then Exit Sub
        If Not System.IO.File.Exists(LabelFileName.Text) Then Exit Sub
        RefreshTextBox(GetTextFile(LabelFileName.Text, EncodingFromSelectedComboItem(cboEncoding)))
        RichTextBox1.Focus()

    End Sub

    Private Sub btnFileImportCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileImportCurrent.Click
        RaiseEvent ImportCurrentFile()
    End Sub

    Private Sub cboEncodingOut_DropDownClosed(sender As Object, e As EventArgs) Handles cboEncodingOut.DropDownClosed
        RichTextBox1.Focus()
    End Sub

    ''' <summary>
    ''' The output encoding index is stored only when loading is False, and it takes effect at the
    ''' next save.
    ''' </summary>
    Private Sub cboEncodingOut_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEncodingOut.SelectedIndexChanged
        If loading Then Exit Sub
        My.Settings.SelectedEncodingOut = cboEncodingOut.SelectedIndex
        RichTextBox1.Focus()
    End Sub

    ''' <summary>
    ''' NO_SAVE_ENABLE is set by SaveEnabled. While loading is True, both encoding change handlers
    ''' return early.
    ''' </summary>
    Private NO_SAVE_ENABLE As Boolean
    Private loading As Boolean
#End Region

End Class
