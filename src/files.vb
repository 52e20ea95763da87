Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' File readers for the viewer, the charset conversion for the host, and the cues of the last PAC
''' file read.
''' </summary>
Friend Module files

    Friend Structure Subtitle
        Dim TimeIn As String
        Dim TimeOut As String
        Dim Text As String
    End Structure

    ''' <summary>
    ''' Filled by clsPACReader.ReadPACFile, one entry per cue. The three arrays below are views of
    ''' its fields, so they always describe the same cues.
    ''' </summary>
    Friend m_Subtitle As Subtitle()

    Friend ReadOnly Property m_SubtitleTimeIn As String()
        Get
            Return If(m_Subtitle Is Nothing, Nothing, Array.ConvertAll(m_Subtitle, Function(s) s.TimeIn))
        End Get
    End Property

    Friend ReadOnly Property m_SubtitleTimeOut As String()
        Get
            Return If(m_Subtitle Is Nothing, Nothing, Array.ConvertAll(m_Subtitle, Function(s) s.TimeOut))
        End Get
    End Property

    Friend ReadOnly Property m_SubtitleText As String()
        Get
            Return If(m_Subtitle Is Nothing, Nothing, Array.ConvertAll(m_Subtitle, Function(s) s.Text))
        End Get
    End Property

    Public Function FileImportTextFile(ByVal fileName As String, ByVal encoding As Encoding) As String
        Return File.ReadAllText(fileName, encoding)
    End Function

    ''' <summary>
    ''' Maps the host's Windows font charset to a language name that
    ''' clsPACReader.RealNameToPACFontName knows. Any other charset is Latin.
    ''' </summary>
    Public Function CharsetToPACLanguage(ByVal charset As Integer) As String
        Select Case charset
            Case 161
                Return "Greek"
            Case 204
                Return "Cyrillic"
            Case 222
                Return "Thai"
            Case 178
                Return "Arabic"
            Case 177
                Return "Hebrew"
            Case 136
                Return "Chinese (Traditional)"
            Case 134
                Return "Chinese (Simplified)"
            Case 128
                Return "Japanese"
            Case 129
                Return "Korean"
        End Select
        Return "Latin"
    End Function

    ''' <summary>
    ''' Encodes the text in the Windows code page of the host's charset and returns it one character
    ''' per byte, each character's code being the byte's value. Any charset not listed, ANSI (0)
    ''' among them, takes code page 1252.
    ''' </summary>
    Public Function UnicodeToCharsetText(ByVal text As String, ByVal charset As Integer) As String
        Dim codePage As Integer
        Select Case charset
            Case 238
                codePage = 1250
            Case 204
                codePage = 1251
            Case 161
                codePage = 1253
            Case 162
                codePage = 1254
            Case 177
                codePage = 1255
            Case 178
                codePage = 1256
            Case 186
                codePage = 1257
            Case 163
                codePage = 1258
            Case 222
                codePage = 874
            Case 128
                codePage = 932
            Case 134
                codePage = 936
            Case 129
                codePage = 949
            Case 136
                codePage = 950
            Case Else
                codePage = 1252
        End Select
        Dim bytes As Byte() = Encoding.GetEncoding(codePage).GetBytes(text)
        Return New String(Array.ConvertAll(bytes, Function(b) ChrW(b)))
    End Function

#Region "EBU STL"

    ''' <summary>
    ''' ISO/IEC 6937 characters for bytes 0xA0-0xFF. The diacritical marks 0xC1-0xCF are composed
    ''' with the letter that follows them instead, and unassigned bytes show as a space.
    ''' </summary>
    Private Const ISO6937_UPPER_HALF As String = " ¡¢£$¥#§¤" + ChrW(&H2018) + ChrW(&H201C) + "«←↑→↓°±²³×µ¶·÷" + ChrW(&H2019) + ChrW(&H201D) + "»¼½¾¿                ―¹®©™♪¬¦    ⅛⅜⅝⅞ΩÆĐªĦ ĲĿŁØŒºÞŦŊŉĸæđðħıĳŀłøœßþŧŋ­"

    ''' <summary>
    ''' Unicode combining marks for the ISO/IEC 6937 diacritical bytes 0xC1-0xCF; 0 is unassigned.
    ''' </summary>
    Private ReadOnly ISO6937_DIACRITICS As Integer() = {&H300, &H301, &H302, &H303, &H304, &H306, &H307, &H308, 0, &H30A, &H327, 0, &H30B, &H328, &H30C}

    ''' <summary>
    ''' Reads an EBU STL file (EBU Tech 3264): the GSI block, then TNB text blocks of 128 bytes. Each
    ''' subtitle is laid out as ReadPACFile lays out a cue: its number, a tab, the in-time, a tab and
    ''' the out-time, then its text lines, then a blank line. Extension blocks continue the text of
    ''' the subtitle that the block with EBN 0xFF ends, and user data blocks are skipped.
    ''' </summary>
    Public Function FileImportEBUFile(ByVal fileName As String) As String
        Dim data As Byte() = File.ReadAllBytes(fileName)
        Dim characterCodeTable As String = Encoding.ASCII.GetString(data, 12, 2)
        Dim blockCount As Integer = CInt(Val(Encoding.ASCII.GetString(data, 238, 5)))
        Dim result As New StringBuilder
        Dim textField As New List(Of Byte)

        For block As Integer = 0 To blockCount - 1
            Dim tti As Integer = 1024 + block * 128
            If tti + 128 > data.Length Then Exit For
            Dim extensionBlockNumber As Byte = data(tti + 3)
            If extensionBlockNumber = &HFE Then Continue For

            ' 0x8F is unused space and ends the text of the block.
            For i As Integer = tti + 16 To tti + 127
                If data(i) = &H8F Then Exit For
                textField.Add(data(i))
            Next

            If extensionBlockNumber = &HFF Then
                result.AppendLine(CStr(data(tti + 1) + data(tti + 2) * 256) + vbTab + EBUTimeCode(data, tti + 5) + vbTab + EBUTimeCode(data, tti + 9))
                result.AppendLine(EBUText(textField.ToArray(), characterCodeTable))
                result.AppendLine()
                textField.Clear()
            End If
        Next
        Return result.ToString()
    End Function

    ''' <summary>
    ''' Hours, minutes, seconds and frames, one binary byte each, as hh:mm:ss:ff.
    ''' </summary>
    Private Function EBUTimeCode(ByVal data As Byte(), ByVal start As Integer) As String
        Return Format(data(start), "00") + ":" + Format(data(start + 1), "00") + ":" + Format(data(start + 2), "00") + ":" + Format(data(start + 3), "00")
    End Function

    ''' <summary>
    ''' 0x8A is a line break. Teletext control codes (0x00-0x1F) and the codes 0x80-0x9F, which
    ''' switch italics, underline and boxing, show as nothing. The table "00" is ISO/IEC 6937, and
    ''' "01" to "04" are ISO 8859-5 to 8859-8.
    ''' </summary>
    Private Function EBUText(ByVal textField As Byte(), ByVal characterCodeTable As String) As String
        Dim isoEncoding As Encoding = Nothing
        Select Case characterCodeTable
            Case "01"
                isoEncoding = Encoding.GetEncoding(28595)
            Case "02"
                isoEncoding = Encoding.GetEncoding(28596)
            Case "03"
                isoEncoding = Encoding.GetEncoding(28597)
            Case "04"
                isoEncoding = Encoding.GetEncoding(28598)
        End Select

        Dim text As New StringBuilder
        Dim diacritic As String = ""
        For Each b As Byte In textField
            If b = &H8A Then
                text.Append(vbCrLf)
            ElseIf b < &H20 OrElse (b >= &H80 AndAlso b < &HA0) Then
                Continue For
            ElseIf isoEncoding IsNot Nothing Then
                text.Append(isoEncoding.GetString({b}))
            ElseIf b >= &HC1 AndAlso b <= &HCF Then
                ' The mark precedes its letter, while Unicode's combining mark follows it.
                diacritic = ChrW(ISO6937_DIACRITICS(b - &HC1))
            Else
                text.Append(If(b < &H80, ChrW(b), ISO6937_UPPER_HALF(b - &HA0)))
                text.Append(diacritic)
                diacritic = ""
            End If
        Next
        Return text.ToString().Normalize(NormalizationForm.FormC)
    End Function

#End Region

#Region "SPT and SPTX"

    ''' <summary>
    ''' An SPT file's text runs, its bytes decoded in the system's default code page.
    ''' </summary>
    Public Function FileImportSpotFile(ByVal fileName As String) As String
        Return FileTextRuns(fileName, Encoding.Default)
    End Function

    ''' <summary>
    ''' An SPTX file's text runs, its bytes decoded as UTF-8.
    ''' </summary>
    Public Function FileImportSpotXFile(ByVal fileName As String) As String
        Return FileTextRuns(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Every run of printable characters in the file, one run to a line. Control and other
    ''' non-printing characters, and bytes that do not decode, separate the runs.
    ''' </summary>
    Private Function FileTextRuns(ByVal fileName As String, ByVal encoding As Encoding) As String
        Dim runs As MatchCollection = Regex.Matches(encoding.GetString(File.ReadAllBytes(fileName)), "[^\p{C}\uFFFD]+")
        Return String.Join(vbCrLf, runs.Cast(Of Match)().Select(Function(m) m.Value))
    End Function

#End Region

End Module
