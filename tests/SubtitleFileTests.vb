''' <summary>
''' The subtitle file formats, built byte by byte from their layouts and opened as a user opens them.
''' </summary>
Public Class SubtitleFileTests
    Inherits ViewerTest

#Region "EBU STL"

    ''' <summary>
    ''' A GSI block with its code page, format, character code table and block count, then the blocks.
    ''' </summary>
    Private Function StlFile(ByVal characterCodeTable As String, ByVal ParamArray blocks As Byte()()) As String
        Dim gsi As Byte() = Enumerable.Repeat(CByte(32), 1024).ToArray()
        Encoding.ASCII.GetBytes("850STL25.01").CopyTo(gsi, 0)
        Encoding.ASCII.GetBytes(characterCodeTable).CopyTo(gsi, 12)
        Encoding.ASCII.GetBytes(blocks.Length.ToString("00000")).CopyTo(gsi, 238)
        Return MakeFile("test.stl", gsi.Concat(blocks.SelectMany(Function(b) b)).ToArray())
    End Function

    ''' <summary>
    ''' A TTI block: group, number, extension block number, cumulative status, times in and out as
    ''' hours, minutes, seconds and frames, three layout bytes, and the text field filled with 0x8F.
    ''' </summary>
    Private Shared Function Tti(ByVal number As Integer, ByVal extension As Byte, ByVal timeIn As Byte(), ByVal timeOut As Byte(), ByVal text As Byte()) As Byte()
        Dim block As Byte() = New Byte() {0, CByte(number Mod 256), CByte(number \ 256), extension, 0}.Concat(timeIn).Concat(timeOut).Concat({20, 2, 0}).Concat(text).ToArray()
        Return block.Concat(Enumerable.Repeat(CByte(&H8F), 128 - block.Length)).ToArray()
    End Function

    Private Shared Function Ascii(ByVal text As String) As Byte()
        Return Encoding.ASCII.GetBytes(text)
    End Function

    <Fact>
    Public Sub EbuStlSubtitlesShowNumberTimesAndText()
        OpenFile(StlFile("00",
            Tti(1, &HFF, {0, 0, 1, 0}, {0, 0, 2, 12}, Ascii("Caf").Concat({&HC2}).Concat(Ascii("e")).Concat({&H8A}).Concat(Ascii("two")).ToArray()),
            Tti(2, &H0, {0, 1, 0, 0}, {0, 1, 3, 0}, Ascii("Spread over ")),
            Tti(2, &HFF, {0, 1, 0, 0}, {0, 1, 3, 0}, Ascii("two blocks")),
            Tti(300, &HFF, {1, 0, 0, 24}, {1, 0, 1, 0}, Ascii("Third"))))
        Assert.Equal({"1" + vbTab + "00:00:01:00" + vbTab + "00:00:02:12", "Café", "two", "",
                      "2" + vbTab + "00:01:00:00" + vbTab + "00:01:03:00", "Spread over two blocks", "",
                      "300" + vbTab + "01:00:00:24" + vbTab + "01:00:01:00", "Third", "", ""}, Viewer.RichTextBox1.Lines)
    End Sub

    <Fact>
    Public Sub EbuTextSkipsUserDataAndControlCodesAndDecodesItsCharacterTables()
        Dim times As Byte() = {0, 0, 0, 0}
        OpenFile(StlFile("00",
            Tti(1, &HFE, times, times, Ascii("user data")),
            Tti(2, &HFF, times, times, {&H80, &HCF, Asc("s"), &HFB, &H81, &HB, &HB, &HC8, Asc("u"), &H8F, Asc("x")})))
        Assert.Equal("2" + vbTab + "00:00:00:00" + vbTab + "00:00:00:00", Viewer.RichTextBox1.Lines(0))
        Assert.Equal("šßü", Viewer.RichTextBox1.Lines(1))

        OpenFile(StlFile("03", Tti(1, &HFF, times, times, {&HCA, &HE1, &HEB, &HE7})))
        Assert.Equal("Καλη", Viewer.RichTextBox1.Lines(1))
    End Sub

#End Region

    <Fact>
    Public Sub SptAndSptxFilesShowTheirTextRuns()
        OpenFile(MakeFile("test.spt", New Byte() {0, 0}.Concat(Ascii("First run")).Concat({1, 2, &HFF}).Concat(Ascii("Second")).Concat({0}).ToArray()))
        Assert.Equal({"First run", "Second"}, Viewer.RichTextBox1.Lines)
        OpenFile(MakeFile("test.sptx", New Byte() {3}.Concat(Encoding.UTF8.GetBytes("Grüße")).Concat({0, &H1F}).Concat(Encoding.UTF8.GetBytes("Καλη")).ToArray()))
        Assert.Equal({"Grüße", "Καλη"}, Viewer.RichTextBox1.Lines)
    End Sub

#Region "PAC"

    Private Function PacFile(ByVal firstByte As Byte, ByVal ParamArray cues As Byte()()) As String
        Return MakeFile("test.pac", {firstByte}.Concat(New Byte(18) {}).Concat(cues.SelectMany(Function(c) c)).ToArray())
    End Function

    ''' <summary>
    ''' A cue: type, label, qualifier, the in and out times as two words each, the length, then the
    ''' alignment byte and three more before the text. The length counts from the alignment byte on.
    ''' </summary>
    Private Shared Function Cue(ByVal label As Short, ByVal times As Short(), ByVal text As Byte(), Optional ByVal length As Short = -1) As Byte()
        If length = -1 Then length = CShort(4 + text.Length)
        Return {CByte(0)}.Concat(BitConverter.GetBytes(label)).Concat({CByte(Asc("A"))}).
            Concat(times.SelectMany(Function(t) BitConverter.GetBytes(t))).Concat(BitConverter.GetBytes(length)).
            Concat({CByte(2), CByte(0), CByte(0), CByte(0)}).Concat(text).ToArray()
    End Function

    ''' <summary>
    ''' A row: 254, the alignment and font byte, one more byte, then the text.
    ''' </summary>
    Private Shared Function Row(ByVal alignmentAndFont As Byte, ByVal text As Byte()) As Byte()
        Return {CByte(254), alignmentAndFont, CByte(3)}.Concat(text).ToArray()
    End Function

    <Fact>
    Public Sub PacCuesAreShownAndHandedToTheHost()
        Dim latin1 As Encoding = Encoding.GetEncoding(28591)
        OpenFile(PacFile(1,
            Cue(1, {1030, 1512, 1030, 1700}, Row(2, latin1.GetBytes("Café")).Concat(Row(2, latin1.GetBytes("two rows"))).ToArray()),
            Cue(2, {1031, 0, 1031, 200}, Row(2, latin1.GetBytes("Second")))))
        Assert.Equal({"1" + vbTab + "10:30:15:12" + vbTab + "10:30:17:00", "Café", "two rows", "",
                      "2" + vbTab + "10:31:00:00" + vbTab + "10:31:02:00", "Second", "", ""}, Viewer.RichTextBox1.Lines)
        Assert.Equal({"10:30:15:12", "10:31:00:00"}, Viewer.PACTimeIn)
        Assert.Equal({"10:30:17:00", "10:31:02:00"}, Viewer.PACTimeOut)
        Assert.Equal({"Café" + vbCrLf + "two rows", "Second"}, Viewer.PACSubtitle)
        Assert.Equal(1, Viewer.PACSubtitleCount)

        Viewer.Charset = 161
        OpenFile(PacFile(1, Cue(7, {0, 100, 0, 300}, Row(2, {&HCA, &HE1, &HEB, &HE7}))))
        Assert.Equal("Καλη", Viewer.RichTextBox1.Lines(1))
        Assert.Equal({"Καλη"}, Viewer.SubtitlesFromText)
    End Sub

    <Fact>
    Public Sub PacReaderRules()
        Dim cues As String = PacFile(1,
            Cue(1, {-1, 0, 0, 200}, Row(2, New Byte() {&HE1, 255, &HE9, 31, 67}.Concat(Encoding.UTF8.GetBytes(" ítalic")).Concat({CByte(46)}).ToArray()).Concat(Row(&HA, {&HE1, 255, &HE9})).ToArray()),
            Cue(2, {0, 0, 0, 0}, {}, length:=1),
            Cue(3, {0, 0, 0, 0}, Row(2, Ascii("never read"))))
        clsPACReader.OpenUniPAC()
        ' Font 1 rows take the first charset and font 2 rows the second; 255 is a space. An italic
        ' run is UTF-8 up to a '.', and a file another reader holds open can still be read.
        Using held As FileStream = File.OpenRead(cues)
            Assert.Equal("1" + vbTab + vbTab + "00:00:02:00" + Environment.NewLine + "á é ítalic" + vbCrLf + "α ι" + Environment.NewLine + Environment.NewLine,
                         clsPACReader.ReadPACFile(cues, "Latin", "Greek"))
        End Using
        Assert.Equal("False", clsPACReader.ReadPACFile(PacFile(0, Cue(1, {0, 0, 0, 0}, Row(2, Ascii("x")))), "Latin", "Latin"))
    End Sub

#End Region

End Class
