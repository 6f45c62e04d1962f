Imports System.Globalization

''' <summary>
''' Jobs 9, 10, 11 and 16: set frequency, I2C address, write tables, send CAT command.
''' </summary>
<Collection("app")>
Public Class TablesTests

    ''' <summary>
    ''' Runs SetFrOLD on the form's thread with the frequency in kHz.
    ''' </summary>
    Private Shared Sub SetFr(kHz As Double)
        App.UI(Sub() App.F.SetFrOLD(kHz))
    End Sub

    <Fact>
    Public Sub Write_tables_stores_the_six_tables_page_by_page()
        ' Yes answers the confirmation asked before writing and OK closes the result message.
        Dim said As List(Of String) = App.Answering(Sub() App.F.grabarTablas(), DialogResult.Yes, DialogResult.OK)
        Assert.Contains("Write tables succeeded.", said)
        Dim m As Byte() = App.Memory()
        For k As Integer = 0 To 5
            Dim page(255) As Byte, i As Integer = 0
            ' Band files are named A to F, one per k, with Chr(65 + k).
            For Each l As String In File.ReadAllLines(Path.Combine(App.Root, "src", "tables", "table_BAND_" & Chr(65 + k) & ".txt"))
                Dim p As String() = l.Split(ControlChars.Tab)
                ' Frequency is read in MHz and kept in kHz, floored: 1.7 gives 1700.
                Dim c As Integer = Integer.Parse(p(0)), f As Integer = CInt(Math.Floor(Double.Parse(p(1), CultureInfo.InvariantCulture) * 1000))
                ' Each row takes 4 bytes, capacitor then frequency, each as a 16-bit value with
                ' the high byte first; 64 rows fill a 256-byte page.
                page(4 * i) = CByte(c >> 8) : page(4 * i + 1) = CByte(c And 255)
                page(4 * i + 2) = CByte(f >> 8) : page(4 * i + 3) = CByte(f And 255)
                i += 1
            Next
            ' Band k sits on page 120 + k, so band A starts at byte 30720 and band F at 32000.
            Assert.Equal(page, m.Skip((120 + k) * 256).Take(256).ToArray())
        Next
        ' A word that reads back other than written fails the write.
        said = App.WithFaultyDevice(Sub() App.F.grabarTablas(), DialogResult.Yes, DialogResult.OK)
        Assert.Contains("Error while writting tables.", said)
        Assert.DoesNotContain("Write tables succeeded.", said)
    End Sub

    <Fact>
    Public Sub Table_lines_need_a_TAB_and_two_numbers_or_are_skipped()
        ' Only "500<TAB>1.5" and "200<TAB>2.5" parse; the blank line, "400 2.0" without a TAB and
        ' "300<TAB>x" are skipped.
        File.WriteAllText(Path.Combine("tables", "parse_case.txt"), "500" & vbTab & "1.5" & vbCrLf & vbCrLf & "400 2.0" & vbCrLf &
                          "300" & vbTab & "x" & vbCrLf & "200" & vbTab & "2.5" & vbCrLf)
        Dim t As Tablas = App.UI(Function() New Tablas(App.F, 120))
        Assert.True(CBool(App.Call_(t, "open_and_getTable", 0, "parse_case.txt")))
        ' The file is closed once read.
        File.WriteAllText(Path.Combine("tables", "parse_case.txt"), "")
        ' The third entry stays 0, showing that just the two good lines were stored, in file
        ' order.
        Assert.Equal({500US, 200US, 0US}, DirectCast(App.Field(t, "C"), UInt16()())(0).Take(3).ToArray())
        ' Frequencies are kept in kHz: 1.5 MHz becomes 1500.
        Assert.Equal({1500US, 2500US, 0US}, DirectCast(App.Field(t, "Fr"), UInt16()())(0).Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub I2C_address_is_read_and_only_a_changed_one_is_sent()
        Dim reply As String = App.UI(Function() App.F.state.cat1.I2CAddress(" "))
        Assert.Equal("I2C5;", reply)
        App.ClearLog()
        ' The first pass leaves the shown address 5 as it is and must send nothing; the second
        ' types 7.
        For Each typed As String In {Nothing, "7"}
            App.UI(Sub()
                       Dim d As New dlg_I2C_Addresses()
                       d.bDspMsg = False
                       d.setAddresses(reply, App.F)
                       d.bDspMsg = True
                       Assert.Equal("5", d.tbAddress.Text)
                       d.Show()
                       If typed IsNot Nothing Then d.tbAddress.Text = typed
                       d.OK_Button.PerformClick()
                   End Sub)
        Next
        Assert.True(App.Received("I2C7;"))
        ' The log holds only I2C7;, so the unchanged address sent no command.
        Assert.Equal({"I2C7;"}, App.Commands().ToArray())
    End Sub

    <Fact>
    Public Sub Send_CAT_command_shows_a_querys_answer_and_carries_out_a_setting()
        ' A lower-case query is still answered, with the frequency as 11 digits.
        Dim said As List(Of String) = App.Answering(Sub() App.F.state.cat1.sendStringCmd("fa;", False))
        Assert.Matches("^Response: FA\d{11};$", said.Single())
        App.ClearLog()
        ' A command without a trailing semicolon gets one added before it is sent.
        App.UI(Sub() App.F.state.cat1.sendStringCmd("BN3"))
        Assert.True(App.Received("BN3;"))
    End Sub

    <Fact>
    Public Sub sendStringCmd_takes_settings_and_BU_BD_and_ignores_what_does_not_parse()
        App.ClearLog()
        Dim said As List(Of String) = App.Answering(Sub()
                                                        ' "cp12x", "zz1" and "BUX" send nothing; "fa7000000"
                                                        ' takes the value in Hz and pads it to 11 digits.
                                                        For Each c As String In {"cp12x", "zz1", "fa7000000", "an1", "ra12", "BU", "BD;", "BUX", "RA24"}
                                                            App.F.state.cat1.sendStringCmd(c)
                                                        Next
                                                    End Sub)
        Assert.True(App.Received("BD;"))
        ' An attenuation the device lacks is refused, and nothing is sent for it.
        Assert.Equal({"Error. Attenuator value=4"}, said.ToArray())
        Assert.Equal({"FA00007000000;", "AN1;", "RA12;", "BU;", "BD;"}, App.Commands().ToArray())
    End Sub

    <Fact>
    Public Sub Set_frequency_puts_the_panel_on_the_band_and_capacitor_of_the_tables()
        App.ClearLog()
        SetFr(7100)
        ' 7100 kHz falls in band 3.
        Assert.Equal(3, App.Band())
        ' The capacitor value is sent as three digits, padded with zeros.
        Assert.True(App.Received("CP" & App.CVal().ToString("000") & ";"))
        Assert.Contains("BN3;", App.Commands())
        Dim shown As String = App.UI(Function() App.F.getFr(App.CVal(), 3))
        ' Turning the chosen capacitor back into a frequency lands within 10 kHz of 7.1 MHz.
        Assert.InRange(Double.Parse(shown.Split(" "c)(0), CultureInfo.InvariantCulture), 7.09, 7.11)
        Assert.Equal("7.100 MHz", App.UI(Function() App.F.lblFr.Text))
    End Sub

    <Fact>
    Public Sub Set_frequency_takes_a_bands_top_edge_in_that_band_and_past_all_bands_the_last()
        ' 3000 kHz is band 1's top edge and stays in band 1, while 3001 moves to band 2; 60000
        ' kHz, above every band, takes band 6 with capacitor 0.
        SetFr(3000)
        Assert.Equal(1, App.Band())
        SetFr(3001)
        Assert.Equal(2, App.Band())
        SetFr(60000)
        Assert.Equal(6, App.Band())
        Assert.Equal(0, App.CVal())
    End Sub

    <Fact>
    Public Sub With_tables_missing_set_frequency_takes_the_last_band_loaded_or_fixed_ranges_up_to_30_MHz()
        ' Ticks make the folder name unique, so no tables from an earlier run can be there.
        Dim empty As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "no_tables" & Now.Ticks)).FullName
        Dim r As Object() = App.UI(Function()
                                       Dim was As String = Directory.GetCurrentDirectory(), tables As Decimal()()() = Form1.tblFr
                                       ' The timer stays stopped while the tables and current
                                       ' folder are swapped, and the Finally block restarts it.
                                       App.F.Timer1.Stop()
                                       Try
                                           ' getNomPath finds no table in the start folder's subfolders.
                                           Directory.SetCurrentDirectory(empty)
                                           ' Band F's table missing: in band E, the last one loaded, C comes from its table.
                                           Form1.tblFr = tables.Take(5).ToArray()
                                           App.F.SetFrOLD(20000)
                                           Dim shown As String = App.F.getFr(App.F.state.curState.CVal, 5)
                                           Form1.tblFr = tables.Take(4).ToArray()
                                           ' With four tables left, 12000 kHz is accepted in band
                                           ' 4 with capacitor 256, and 40000 kHz, above 30 MHz, is
                                           ' refused.
                                           Return New Object() {shown, App.F.SetFrOLD(12000), App.F.state.cur_iBand, App.F.state.curState.CVal, App.F.SetFrOLD(40000)}
                                       Finally
                                           Directory.SetCurrentDirectory(was)
                                           Form1.tblFr = tables
                                           ' The error flag is cleared along with the tables and
                                           ' folder, so later tests start clean.
                                           Form1.bError = False
                                           App.F.tmr1Start()
                                       End Try
                                   End Function)
        Assert.InRange(Double.Parse(CStr(r(0)).Split(" "c)(0), CultureInfo.InvariantCulture), 19.9, 20.1)
        ' 12 MHz lies halfway through band 4's 9 to 15 MHz.
        Assert.Equal({True, 4, 256, False}, r.Skip(1).ToArray())
    End Sub
End Class
