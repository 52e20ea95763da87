' Reads a binary PAC subtitle file into text and into a global subtitle array, using the native
' UniPAC library to turn encoded byte runs into Unicode. OpenUniPAC must run first to get the
' library handle held in the module. ReadPACFile then walks each subtitle block: it creates a
' transcoder whenever a row header names a font and sends plain byte runs through
' PACBytesToUnicode, which decodes with the most recently created transcoder. Row layout bytes are
' decoded bit by bit by GetRowAlignment and GetFont via ByteToBits. CloseUniPAC releases the
' library handle and clears PACIsOpen.
Imports System.Runtime.InteropServices

Public Module clsPACReader
    
    ''' <summary>
    ''' Encoding names passed to UniPACCreateTranscoder; RealNameToPACFontName chooses among them.
    ''' </summary>
    Private Const UNIPAC_ROMAN As String = "ROMANPAC"
    Private Const UNIPAC_GREEK As String = "GREEKPAC"
    Private Const UNIPAC_CYRILLIC As String = "CYRILLICPAC"
    Private Const UNIPAC_THAI As String = "THAIPAC"
    Private Const UNIPAC_ARABIC As String = "ARABICPAC"
    Private Const UNIPAC_HEBREW As String = "HEBREWPAC"
    Private Const UNIPAC_BIG5 As String = "Big5"
    Private Const UNIPAC_SJIS As String = "Shift-Jis"
    Private Const UNIPAC_KSC As String = "Korean"
    Private Const UNIPAC_GBK As String = "GBK"

#Region "UniPAC"
    'UniPAC function prototypes
    <DllImport("UniPAC.dll", EntryPoint:="UniPACOpen", CallingConvention:=CallingConvention.Cdecl)>
    Public Function UniPACOpen(ByRef uniPacHandle As Integer) As Integer
    End Function
    <DllImport("UniPAC.dll", EntryPoint:="UniPACClose", CallingConvention:=CallingConvention.Cdecl)>
    Public Function UniPACClose(ByVal uniPacHandle As Integer) As Integer
    End Function
    <DllImport("UniPAC.dll", EntryPoint:="UniPACCreateTranscoder", CallingConvention:=CallingConvention.Cdecl)>
    Public Function UniPACCreateTranscoder(ByVal uniPacHandle As Integer, ByRef transcoderHandle As Integer, ByVal encodingName As String) As Integer
    End Function
    ''' <summary>
    ''' The decoder behind PACBytesToUnicode: it is given srcCount source bytes and the byte passed
    ''' as toFill as the start of the output. It reports through the ByRef arguments how many source
    ''' bytes it consumed and how many characters it produced.
    ''' </summary>
    <DllImport("UniPAC.dll", EntryPoint:="UniPACTranscodeFrom", CallingConvention:=CallingConvention.Cdecl)>
    Public Function UniPACTranscodeFrom(ByVal uniPacHandle As Integer, ByVal transcoderHandle As Integer, ByVal srcData() As Byte, ByVal srcCount As Integer, ByRef toFill As Byte, ByVal maxChars As Integer, ByRef bytesEaten As Integer, ByRef charsMade As Integer, ByVal charSizes() As Byte) As Integer
    End Function
    <DllImport("UniPAC.dll", EntryPoint:="UniPACTranscodeTo", CallingConvention:=CallingConvention.Cdecl)>
    Public Function UniPACTranscodeTo(ByVal uniPacHandle As Integer, ByVal transcoderHandle As Integer, ByVal scrData() As Byte, ByVal srcCount As Integer, ByRef toFill As Byte, ByVal maxChars As Integer, ByRef bytesEaten As Integer, ByRef charsMade As Integer) As Integer
    End Function

    'VB-friendly UniPAC functions
    Private Declare Ansi Function stdUniPACOpen Lib "UniPAC.dll" (ByRef uniPacHandle As Integer) As Integer
    Private Declare Ansi Function stdUniPACClose Lib "UniPAC.dll" (ByVal uniPacHandle As Integer) As Integer
    Private Declare Ansi Function stdUniPACGetVersion Lib "UniPAC.dll" (ByRef version As Integer) As Integer
    Private Declare Ansi Function stdUniPACCreateTranscoder Lib "UniPAC.dll" (ByVal uniPacHandle As Integer, ByRef transcoderHandle As Integer, ByVal encodingName As String) As Integer
    Private Declare Ansi Function stdUniPACTranscodeFrom Lib "UniPAC.dll" (ByVal uniPacHandle As Integer, ByVal transcoderHandle As Integer, ByVal srcData() As Byte, ByVal srcCount As Integer, ByRef toFill As Byte, ByVal maxChars As Integer, ByRef bytesEaten As Integer, ByRef charsMade As Integer, ByVal charSizes As String) As Integer
    Private Declare Ansi Function stdUniPACTranscodeTo Lib "UniPAC.dll" (ByVal uniPacHandle As Integer, ByVal transcoderHandle As Integer, ByVal scrData() As Byte, ByVal srcCount As Integer, ByRef toFill As Byte, ByVal maxChars As Integer, ByRef bytesEaten As Integer, ByRef charsMade As Integer) As Integer
    Private Declare Ansi Function stdUniPACNormalise Lib "UniPAC.dll" (ByVal uniPacHandle As Integer, ByRef srcData() As Byte, ByVal srcCount As Integer, ByVal maxChars As Integer, ByVal normalForm As Integer) As Integer
#End Region

    ''' <summary>
    ''' Native library handle; zero means none is held, which OpenUniPAC checks to decide whether to
    ''' close first.
    ''' </summary>
    Private uniPacHandle As Integer = 0
    ''' <summary>
    ''' Handle of the transcoder most recently created by ReadPACFile. Every PACBytesToUnicode call
    ''' decodes with it, so each row's font choice applies to the runs that follow that row header.
    ''' </summary>
    Private transcoderHandle As Integer
    ''' <summary>
    ''' One header buffer reused for every subtitle block; each pass of the read loop overwrites its
    ''' fields.
    ''' </summary>
    Private psh As PACSubtitleHeader
    Public PACIsOpen As Boolean = False

    Public Sub OpenUniPAC()

        ' Opening again while a handle is held closes the old one first, so at most one library
        ' handle is kept.
        If uniPacHandle <> 0 Then
            CloseUniPAC()
        End If

        ' The handle is filled in by reference. PACIsOpen becomes True whatever code is returned,
        ' and the code is only written to the console.
        Dim res As Integer = UniPACOpen(uniPacHandle)
        Console.WriteLine("OpenUniPAC returned " + CStr(res))
        PACIsOpen = True

    End Sub

    Public Sub CloseUniPAC()

        Try
            ' If the native call throws, the handle and PACIsOpen keep their values and only a
            ' message is printed.
            Dim res As Integer = UniPACClose(uniPacHandle)
            Console.WriteLine("CloseUniPAC returned " + CStr(res))
            uniPacHandle = 0
            PACIsOpen = False
        Catch ex As Exception
            Console.WriteLine("CloseUniPAC failed")
        End Try

    End Sub

    ''' <summary>
    ''' Needs OpenUniPAC to have run, since every transcoder is created against uniPacHandle.
    ''' Returns the subtitles as text, one per subtitle: the label, a tab, the in and out times, the
    ''' text, then a blank line. It also rebuilds files.m_Subtitle. The charset arguments are
    ''' display names mapped by RealNameToPACFontName; the first serves rows whose font is 1 and the
    ''' second rows whose font is 2. Returns early if the file cannot be opened or the header check
    ''' fails.
    ''' </summary>
    Public Function ReadPACFile(filename As String, fontOneCharset As String, fontTwoCharset As String) As String

        Const PAC_FONT_SKIP As Byte = 239                       'US char to be skipped in italic data (conversion from EBU data)
        Const PAC_FONT_ITALIC As Byte = 67                      'US char denotes italic font
        Const PAC_FONT_REGULAR As Byte = 87                     'US char denotes regular font (conversion from EBU data)

        Dim PACreader As System.IO.BinaryReader
        Dim header As Byte()
        Dim subData As System.Text.StringBuilder
        Dim textData As Byte()
        Dim subCount As Integer

        Try
            PACreader = New System.IO.BinaryReader(System.IO.File.OpenRead(filename))
        Catch ex As Exception
            Return False
        End Try

        ' Of the 20-byte file header, only the first byte is checked; the rest is skipped.
        header = PACreader.ReadBytes(20)

        'First byte should always be 1
        If header.Length = 0 OrElse header(0) <> 1 Then
            PACreader.Close()
            Return False
        Else
            ' Clears the results of any earlier read before the array grows one subtitle at a time
            ' below.
            files.m_Subtitle = Nothing
            subData = New System.Text.StringBuilder

            'Loop until end-of-file marker is found
            Do
                'Read data for one subtitle
                If PACreader.BaseStream.Position >= PACreader.BaseStream.Length Then
                    Exit Do
                End If
                ' Reading stops at the end of the stream or at a block type of 255, whichever
                ' comes first.
                psh.type = PACreader.ReadByte()
                If psh.type = 255 Then
                    Exit Do
                End If
                ' The fields below take 13 bytes: a 2-byte label, a 1-byte qualifier, four 2-byte
                ' times and a 2-byte length. A shorter remainder ends the read instead of
                ' throwing.
                If PACreader.BaseStream.Length - PACreader.BaseStream.Position < 13 Then
                    Exit Do
                End If
                psh.label = PACreader.ReadInt16()
                psh.qualifier = PACreader.ReadChar()
                psh.inTime1 = PACreader.ReadInt16()
                psh.inTime2 = PACreader.ReadInt16()
                psh.outTime1 = PACreader.ReadInt16()
                psh.outTime2 = PACreader.ReadInt16()
                psh.length = PACreader.ReadInt16()

                'Read text
                Dim bytesBeforeText As Integer = 0
                ' A block whose length is 0 or 1 ends the whole read, not just that subtitle.
                If psh.length <= 1 Then
                    Exit Do
                End If

                If PACreader.BaseStream.Length - PACreader.BaseStream.Position < 2 Then
                    Exit Do
                End If

                'Read initial row alignment byte
                Dim align As Byte = PACreader.ReadByte()
                ' bytesBeforeText counts the bytes of psh.length used before the text. These are
                ' the alignment byte, an optional padding byte 39, then three more, so 4 or 5 in all.
                bytesBeforeText += 1

                'Peek to see if initial padding byte is present
                If PACreader.ReadByte() = 39 Then
                    bytesBeforeText += 1
                Else
                    ' Not padding: the stream steps back one byte so that byte is read as the
                    ' first of the next three.
                    PACreader.BaseStream.Position = PACreader.BaseStream.Position - 1
                End If

                'Read next three bytes
                Dim bytesRead As Byte() = PACreader.ReadBytes(3)
                bytesBeforeText += 3

                'Read remainder of text
                If psh.length < bytesBeforeText Then
                    Exit Do
                End If
                ' Example: a length of 20 with the padding byte present means 5 bytes before the
                ' text, so 15 text bytes are read.
                textData = PACreader.ReadBytes(psh.length - bytesBeforeText)

                ' text collects the subtitle, with rows joined by vbNewLine; the per-row arrays
                ' grow each time a 254 byte is met.
                Dim text As String = ""
                Dim align_array() As Integer
                Dim font_array() As Integer
                ReDim align_array(0)
                ReDim font_array(0)

                Dim row_count As Integer = 0
                Dim transcoder_res As Integer

                'Loop through text bytes and find any carriage returns
                For i As Integer = 0 To textData.Length - 1

                    ' Each byte value picks a handler. The handlers move i themselves, so that
                    ' after the loop's own step the next byte examined is the first one not yet
                    ' consumed.
                    Select Case textData(i)

                        'New line
                        Case 254
                            ' A 254 at the very start opens the first row without a line break;
                            ' later ones start a new row. With the loop step, the handler moves
                            ' past the 254, the layout byte and one more byte.
                            If i <> 0 Then
                                text = text + vbNewLine
                                row_count = row_count + 1
                            End If

                            'Set up arrays ready to receive row alignment and font info
                            ReDim Preserve align_array(row_count)
                            ReDim Preserve font_array(row_count)

                            'Determine alignment and font of current row
                            If (i + 1) < textData.Length Then
                                ' The byte after 254 holds the row layout. For 0x0A, bits 0 and 1
                                ' read 0,1, so the alignment is 2 (right); bit 3 is set, so the
                                ' font is 2 and fontTwoCharset is used.
                                align_array(row_count) = GetRowAlignment(textData(i + 1))
                                font_array(row_count) = GetFont(textData(i + 1))

                                If font_array(row_count) = 1 Then
                                    'Need to convert Unicode to UniPAC encoding
                                    'Create a UniPAC transcoder for this text and store its handle
                                    Try
                                        ' Each row header creates a new transcoder into the shared
                                        ' transcoderHandle, replacing the previous one for all
                                        ' later runs. If the call throws, the file is closed and
                                        ' the function returns early.
                                        transcoder_res = UniPACCreateTranscoder(uniPacHandle, transcoderHandle, RealNameToPACFontName(fontOneCharset))
                                    Catch ex As Exception
                                        Console.WriteLine("Failed to create transcoder handle: " + ex.Message)
                                        PACreader.Close()
                                        Return False
                                    End Try
                                Else
                                    Try
                                        transcoder_res = UniPACCreateTranscoder(uniPacHandle, transcoderHandle, RealNameToPACFontName(fontTwoCharset))
                                    Catch ex As Exception
                                        Console.WriteLine("Failed to create transcoder handle: " + ex.Message)
                                        PACreader.Close()
                                        Return False
                                    End Try
                                End If


                            End If

                            'Skip to 2 bytes before new line (length code + alignment + font bytes)
                            i += 2

                        Case 31          'Underline toggle

                            ' A 31 as the last byte ends text processing for this subtitle.
                            If i + 1 >= textData.Length Then
                                Exit For
                            End If

                            ' The byte after 31 selects how the following run is decoded. Any
                            ' other value leaves that byte for the next pass, where it is handled
                            ' as ordinary text.
                            Select Case textData(i + 1)
                                Case PAC_FONT_SKIP

                                    ' Collects bytes from i+4 up to a '.' (46), storing any 255 as
                                    ' '.', and decodes the run as UTF-8 rather than through
                                    ' UniPAC. Example: with i=10 and '.' at 17, j ends at 3, i
                                    ' becomes 17, and the loop resumes at 18, past the terminator.
                                    Dim run_buf As Byte() = New Byte() {}
                                    Dim j As Integer = 0
                                    Do
                                        If i + j + 4 < textData.Length - 1 Then
                                            If textData(i + j + 4) <> 46 Then
                                                ReDim Preserve run_buf(j)
                                                If textData(i + j + 4) = 255 Then
                                                    textData(i + j + 4) = 46
                                                End If
                                                run_buf(j) = textData(i + j + 4)
                                                j += 1
                                            Else
                                                text = text + System.Text.Encoding.Unicode.GetString(System.Text.Encoding.Convert(System.Text.Encoding.UTF8, System.Text.Encoding.Unicode, run_buf))
                                                ReDim run_buf(0)
                                                i += j + 4
                                                Exit Do
                                            End If
                                        Else
                                            text = text + System.Text.Encoding.Unicode.GetString(System.Text.Encoding.Convert(System.Text.Encoding.UTF8, System.Text.Encoding.Unicode, run_buf))
                                            ReDim run_buf(0)
                                            i += j + 4
                                            Exit Do
                                        End If
                                    Loop

                                ' Italic run: bytes from i+2 up to a '.' are decoded as UTF-8.
                                Case PAC_FONT_ITALIC

                                    Dim run_buf As Byte() = New Byte() {}
                                    Dim j As Integer = 0
                                    Do
                                        If i + j + 2 < textData.Length Then
                                            If textData(i + j + 2) <> 46 Then
                                                ReDim Preserve run_buf(j)
                                                run_buf(j) = textData(i + j + 2)
                                                j += 1
                                            Else
                                                ' i is set to the '.' so the loop's step moves past
                                                ' it. At the end of the data i lands past the last
                                                ' byte and the For loop ends.
                                                text = text + System.Text.Encoding.Unicode.GetString(System.Text.Encoding.Convert(System.Text.Encoding.UTF8, System.Text.Encoding.Unicode, run_buf))
                                                ReDim run_buf(0)
                                                i += j + 2
                                                Exit Do
                                            End If
                                        Else
                                            text = text + System.Text.Encoding.Unicode.GetString(System.Text.Encoding.Convert(System.Text.Encoding.UTF8, System.Text.Encoding.Unicode, run_buf))
                                            ReDim run_buf(0)
                                            i += j + 2
                                            Exit Do
                                        End If

                                    Loop

                                ' Collects bytes from i+5 up to the next 254 or 31 and decodes
                                ' them with the current UniPAC transcoder. On a terminator, i is
                                ' left one byte before it so the next pass handles that 254 or 31.
                                ' With i=0, run bytes at 5 and 6 and a 254 at 7, j is 2, i becomes
                                ' 6, and the loop resumes at 7.
                                Case PAC_FONT_REGULAR

                                    Dim run_buf As Byte()
                                    Dim j As Integer = 0
                                    Do
                                        If i + j + 5 < textData.Length Then
                                            If textData(i + j + 5) <> 254 AndAlso textData(i + j + 5) <> 31 Then
                                                ReDim Preserve run_buf(j)
                                                run_buf(j) = textData(i + j + 5)
                                                j += 1
                                            Else
                                                text = text + PACBytesToUnicode(run_buf)
                                                ReDim run_buf(0)
                                                i += j + 4
                                                Exit Do
                                            End If
                                        Else
                                            text = text + PACBytesToUnicode(run_buf)
                                            ReDim run_buf(0)
                                            i += j + 5
                                            Exit Do
                                        End If
                                    Loop

                            End Select


                        ' Plain text: gathers bytes from i up to a 31, a 254 or the end of the
                        ' data, maps 255 to a space (32), and decodes the run through the current
                        ' transcoder.
                        Case Else
                            Dim run_buf As Byte()
                            Dim j As Integer = 0
                            Do
                                If i + j < textData.Length Then
                                    Select Case textData(i + j)

                                        Case 31, 254

                                            'Fix for text exported by Swift
                                            text = text + PACBytesToUnicode(run_buf)
                                            ReDim run_buf(0)

                                            ' i becomes the byte before the terminator, so the
                                            ' loop step lands on that 31 or 254 and its own
                                            ' handler runs next.
                                            i += j - 1
                                            Exit Do

                                        Case Else
                                            'Copy array and add new element containing current byte
                                            'in case this is the last byte of the text
                                            ReDim Preserve run_buf(j)
                                            If textData(i + j) = 255 Then
                                                run_buf(j) = 32
                                            Else
                                                run_buf(j) = textData(i + j)
                                            End If
                                            j += 1
                                    End Select
                                Else
                                    text = text + PACBytesToUnicode(run_buf)
                                    ReDim run_buf(0)
                                    ' At the end of the data i moves past the last byte, which
                                    ' ends the For loop.
                                    i += j

                                    Exit Do
                                End If
                            Loop

                    End Select

                Next

                'Store subtitle data in string stream for now
                subData.Append(CStr(psh.label) + vbTab)
                Dim time_in As String
                ' A time of -1 in either half marks it as absent and gives an empty string.
                ' Otherwise each Int16 is printed as two 2-digit groups: inTime1 1005 and inTime2
                ' 1215 give 10:05:12:15.
                If psh.inTime1 = -1 Or psh.inTime2 = -1 Then
                    time_in = ""
                Else
                    time_in = Format(psh.inTime1, "00:00:") + Format(psh.inTime2, "00:00")
                End If
                Dim time_out As String
                If psh.outTime1 = -1 Or psh.outTime2 = -1 Then
                    time_out = ""
                Else
                    time_out = Format(psh.outTime1, "00:00:") + Format(psh.outTime2, "00:00")
                End If

                'Store in global array
                ReDim Preserve files.m_Subtitle(subCount)
                files.m_Subtitle(subCount).TimeIn = time_in
                files.m_Subtitle(subCount).TimeOut = time_out
                files.m_Subtitle(subCount).Text = text
                subData.AppendLine(time_in + vbTab + time_out)
                subData.AppendLine(text)
                subData.AppendLine()

                subCount += 1

            Loop

        End If

        PACreader.Close()
        PACreader.Dispose()

        Return subData.ToString()

    End Function

    ''' <summary>
    ''' Maps a script display name to a UniPAC encoding name. Any name not listed, including
    ''' Nothing, falls back to ROMANPAC.
    ''' </summary>
    Public Function RealNameToPACFontName(realName As String) As String

        Select Case realName
            Case "Latin"
                Return UNIPAC_ROMAN
            Case "Greek"
                Return UNIPAC_GREEK
            Case "Cyrillic"
                Return UNIPAC_CYRILLIC
            Case "Thai"
                Return UNIPAC_THAI
            Case "Arabic"
                Return UNIPAC_ARABIC
            Case "Hebrew"
                Return UNIPAC_HEBREW
            Case "Chinese (Traditional)"
                Return UNIPAC_BIG5
            Case "Chinese (Simplified)"
                Return UNIPAC_GBK
            Case "Japanese"
                Return UNIPAC_SJIS
            Case "Korean"
                Return UNIPAC_KSC
        End Select
        Return UNIPAC_ROMAN

    End Function


    ''' <summary>
    ''' Decodes a byte run with the module's current transcoder. Output goes into a 512-byte buffer
    ''' (room for 255 UTF-16 characters plus spare), passed by its first element. The buffer is read
    ''' as UTF-16, cut to chars_made characters and stripped of null characters; with chars_made 3,
    ''' only the first 3 characters are kept. Nothing or an empty run returns an empty string
    ''' without calling the library.
    ''' </summary>
    Private Function PACBytesToUnicode(src As Byte()) As String

        Const bufferSize As Integer = 255
        If src Is Nothing OrElse src.Length = 0 Then
            Return ""
        End If
        Dim chars_made As Integer
        Dim bytes_eaten As Integer
        Dim temp_buf(bufferSize * 2 + 1) As Byte
        Dim transcoder_res As Integer = UniPACTranscodeFrom(uniPacHandle, transcoderHandle, src, src.Length, temp_buf(0), bufferSize, bytes_eaten, chars_made, src)
        Dim unicode_string As String = System.Text.Encoding.Unicode.GetString(temp_buf)
        Return Replace(Left(unicode_string, chars_made), vbNullChar, "")

    End Function

    Private Function UnicodeToPACBytes(Unicode As String) As Byte()

        Dim new_bytes As Byte()

        Return new_bytes

    End Function

    ''' <summary>
    ''' Fields in the order ReadPACFile reads them from each subtitle block. length counts the bytes
    ''' that follow it in the block: the layout bytes, then the text.
    ''' </summary>
    Private Structure PACSubtitleHeader
        Dim type As Byte
        Dim label As Short
        Dim qualifier As Char
        Dim inTime1, inTime2, outTime1, outTime2, length As Short
    End Structure

    ''' <summary>
    ''' Bit 3 of a row layout byte picks the font: clear gives 1 and set gives 2, so 0x08 gives 2
    ''' and 0x02 gives 1.
    ''' </summary>
    Private Function GetFont(b As Byte) As Integer

        Dim bits As Byte() = ByteToBits(b)
        If bits(3) = 0 Then
            Return 1
        Else : Return 2
        End If

    End Function

    ''' <summary>
    ''' Reads bits 0 and 1 of a row layout byte. Both clear gives 1 (centre), only bit 1 set gives 2
    ''' (right), and any value with bit 0 set gives 0 (left).
    ''' </summary>
    Private Function GetRowAlignment(b As Byte) As Integer

        Dim bits As Byte() = ByteToBits(b)
        If bits(0) = 0 AndAlso bits(1) = 0 Then
            'Centre aligned
            Return 1
        ElseIf bits(0) = 0 AndAlso bits(1) = 1 Then
            'Right aligned
            Return 2
        ElseIf bits(0) = 1 AndAlso bits(1) = 0 Then
            'Left aligned
            Return 0
        ElseIf bits(0) = 1 AndAlso bits(1) = 1 Then
            'Left aligned
            Return 0
        End If


    End Function

    ''' <summary>
    ''' Splits a byte into eight 0/1 values, with index 0 the least significant bit. Each masked
    ''' value is nonzero when its bit is set, and the loop turns it into 1. Example: 0x0A gives
    ''' 0,1,0,1,0,0,0,0.
    ''' </summary>
    Private Function ByteToBits(ByteIn As Byte) As Byte()

        Dim bits As Byte()
        ReDim bits(7)

        bits(0) = ByteIn And &H1
        bits(1) = ByteIn And &H2
        bits(2) = ByteIn And &H4
        bits(3) = ByteIn And &H8
        bits(4) = ByteIn And &H10
        bits(5) = ByteIn And &H20
        bits(6) = ByteIn And &H40
        bits(7) = ByteIn And &H80

        For i As Integer = 0 To 7
            If bits(i) > 0 Then
                bits(i) = 1
            End If
        Next

        Return bits

    End Function

End Module
