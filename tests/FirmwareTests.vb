''' <summary>
''' Job 13: an Intel hex file read by fileOpen (HexPic, fillRows) and sent by reprogram into the
''' stand-in's bootloader; then HexPic's rules.
''' </summary>
<Collection("app")>
Public Class FirmwareTests

    ''' <summary>
    ''' Builds one Intel hex record: count, address high byte, address low byte, type, the data,
    ''' then a checksum that brings the sum of all bytes to 0 mod 256. Mod binds tighter than minus,
    ''' so for Rec(0, 1) the bytes 00 00 00 01 sum to 1 and the checksum is (256 - 1) Mod 256 = 255,
    ''' giving ":00000001FF", the end-of-file record. The outer Mod turns a sum of 0 mod 256 into 0
    ''' rather than 256, which CByte would refuse.
    ''' </summary>
    Private Shared Function Rec(addr As Integer, type As Integer, ParamArray data As Byte()) As String
        Dim b As New List(Of Byte) From {CByte(data.Length), CByte(addr >> 8), CByte(addr And &HFF), CByte(type)}
        b.AddRange(data)
        b.Add(CByte((256 - b.Sum(Function(x) CInt(x)) Mod 256) Mod 256))
        Return ":" & String.Concat(b.Select(Function(x) x.ToString("X2")))
    End Function

    ''' <summary>
    ''' Writes the records to a new temporary file, each line ended by CRLF, and returns its path;
    ''' the file is left behind.
    ''' </summary>
    Private Shared Function HexFile(ParamArray lines As String()) As String
        Dim p As String = Path.GetTempFileName()
        File.WriteAllText(p, String.Join(vbCrLf, lines) & vbCrLf)
        Return p
    End Function

    ''' <summary>
    ''' Runs fileOpen on the UI thread through Answering, so any window it opens is closed with OK;
    ''' an empty list means the file opened without a message.
    ''' </summary>
    Private Shared Function Opened(p As String) As List(Of String)
        Return App.Answering(Sub() App.F.fileOpen(New FileStream(p, FileMode.Open, FileAccess.Read)))
    End Function

    ''' <summary>
    ''' The private table that fileOpen fills, one row per group of addresses shown.
    ''' </summary>
    Private Shared Function Rows() As DataTable
        Return DirectCast(App.Field(App.F, "DT1"), DataTable)
    End Function

    <Fact>
    Public Sub Update_writes_the_hex_file_into_the_device_from_0x2000()
        ' 48 bytes of 1, 6, 11 … 236, split below into three 16-byte records at 0x2000, 0x2010 and
        ' 0x2020, closed by an end-of-file record.
        Dim data As Byte() = Enumerable.Range(0, 48).Select(Function(i) CByte(i * 5 + 1)).ToArray()
        Assert.Empty(Opened(HexFile(Rec(&H2000, 0, data.Take(16).ToArray()), Rec(&H2010, 0, data.Skip(16).Take(16).ToArray()),
                                    Rec(&H2020, 0, data.Skip(32).ToArray()), Rec(0, 1))))
        ' Yes answers the first message box; OK then answers every later one, since Answering
        ' reuses the last result.
        Dim said As List(Of String) = App.Answering(Sub() App.F.reprogram(), DialogResult.Yes, DialogResult.OK)
        Assert.Contains("UPDATE SUCCEEDED.", said)
        Assert.Contains(said, Function(s) s.Contains("upload inmediately the frequency tables"))
        Dim m As Byte() = App.Memory()
        Assert.Equal(data, m.Skip(&H2000).Take(48).ToArray())
        ' Everything before 0x2000 and from 0x2030 up to 0x8000 must read 0xFF.
        Assert.True(m.Take(&H2000).All(Function(b) b = &HFF))
        Assert.True(m.Skip(&H2030).Take(&H8000 - &H2030).All(Function(b) b = &HFF))
        ' The update ends by closing the port; the device is found again as after a device change.
        App.UI(Sub() App.F.deviceChanged())
        Assert.True(App.UI(Function() App.F.bIsConnected))
        Thread.Sleep(2500)
        ' A byte that reads back other than written fails the update.
        Assert.Empty(Opened(HexFile(Rec(&H2000, 0, data))))
        said = App.WithFaultyDevice(Sub() App.F.reprogram(), DialogResult.Yes, DialogResult.OK)
        Assert.Contains("Update has failed.", said)
        Assert.DoesNotContain("UPDATE SUCCEEDED.", said)
    End Sub

    <Fact>
    Public Sub A_file_not_starting_at_0x2000_is_incompatible_and_a_bad_line_is_reported()
        ' Opening an image at 0x1000 shows nothing; only reprogram refuses it, with a single
        ' message.
        Assert.Empty(Opened(HexFile(Rec(&H1000, 0, 1, 2, 3, 4), Rec(0, 1))))
        Assert.Equal({"Imcompatible file."}, App.Answering(Sub() App.F.reprogram()).ToArray())
        Dim bad As String = Rec(&H2000, 0, 1, 2)
        ' For Rec(&H2000, 0, 1, 2) the bytes 02 20 00 00 01 02 sum to 37, so the true checksum is
        ' DB; replacing it with 00 makes the line wrong.
        bad = bad.Substring(0, bad.Length - 2) & "00"
        Assert.StartsWith("Checksum error", Opened(HexFile(bad, Rec(0, 1))).Single())
        ' A file with no data is reported.
        Assert.Single(Opened(HexFile(Rec(0, 1))))
    End Sub

    <Fact>
    Public Sub Out_of_order_records_come_out_in_rows_of_four_words()
        Dim letters As Byte() = System.Text.Encoding.ASCII.GetBytes("ABCDEFGHIJKLMNOP")
        ' The record for 0x2010 comes before the 8 bytes at 0x2000.
        Assert.Empty(Opened(HexFile(Rec(&H2010, 0, letters), Rec(&H2000, 0, letters.Take(8).ToArray()), Rec(0, 1))))
        Dim dt As DataTable = Rows()
        ' 0x2008..0x200F holds nothing, so it gets no row.
        Assert.Equal({"002000", "002010", "002018"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        ' Each word shows its high byte first; the last column shows the bytes as text.
        Assert.Equal({"4241", "4443", "4645", "4847", "ABCDEFGH"}, Enumerable.Range(1, 5).Select(Function(c) CStr(dt.Rows(0)(c))).ToArray())
        Assert.Equal("IJKLMNOP", CStr(dt.Rows(2)(5)))
    End Sub

    <Fact>
    Public Sub HexPic_checks_each_line()
        Dim h As New HexPic(), msg As String = ""
        Dim good As String = Rec(&H2000, 0, 1, 2)
        ' Same line with its checksum replaced by 00.
        Assert.False(h.Add(good.Substring(0, good.Length - 2) & "00", "18F4455", False, &H300000, &H300000, False, msg))
        Assert.StartsWith("Checksum error", msg)
        ' Same line without its leading colon.
        Assert.False(h.Add(good.Substring(1), "18F4455", False, &H300000, &H300000, False, msg))
        Assert.Contains("':'", msg)
        Assert.True(h.Add(good, "18F4455", False, &H300000, &H300000, False, msg))
        Assert.Equal("", msg)
    End Sub

    <Fact>
    Public Sub HexPic_words_follow_extended_addresses_and_mark_configuration()
        Dim h As New HexPic(), msg As String = ""
        ' initCero is set beforehand so that it can be seen cleared once a word lands away from
        ' address 0.
        h.initCero = True
        ' A type 4 record sets the upper 16 address bits to 0x0001, so the data at 0x10 lands at
        ' 0x10010.
        h.Add(Rec(0, 4, 0, 1), "18F4455", False, &H300000, &H300000, False, msg)
        h.Add(Rec(&H10, 0, &HAB, &H3F), "18F4455", False, &H300000, &H300000, False, msg)
        Assert.Equal({0, &H10010}, h.dir)
        ' Two data bytes AB 3F form the word 0x3FAB, low byte first.
        Assert.Equal(&H3FAB, h.val(1))
        Assert.False(h.initCero)
        Assert.False(h.confPresent)
        ' Upper bits 0x0030 put the next data at 0x300000, the configuration address passed to
        ' Add, which sets confPresent.
        h.Add(Rec(0, 4, 0, &H30), "18F4455", False, &H300000, &H300000, False, msg)
        h.Add(Rec(0, 0, 1), "18F4455", False, &H300000, &H300000, False, msg)
        Assert.True(h.confPresent)
        h.Add(Rec(0, 4, 0, 0), "18F4455", False, &H300000, &H300000, False, msg)
        ' Back at address 0, the word 0x0605 replaces val(0) and sets initCero again.
        h.Add(Rec(0, 0, 5, 6), "18F4455", False, &H300000, &H300000, False, msg)
        Assert.True(h.initCero)
        Assert.Equal(&H605, h.val(0))
    End Sub
End Class
