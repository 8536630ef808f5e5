''' <summary>
''' One test a job of BP7_Moddule, one of the start, then the rules the jobs rest on.
''' The module's state is global: run with -parallel none.
''' </summary>
Public Class BP7_Tests

    ''' <summary>
    ''' Main reads Configs and Baza and writes BP.wyd and BP1.wyd under the startup folder, so each
    ''' test reads and writes files in the same place.
    ''' </summary>
    Private ReadOnly Folder As String = Application.StartupPath

    ''' <summary>Closes the files that a failed test left open on file numbers.</summary>
    Public Sub New()
        ' xUnit builds a new instance for each test, so the call with no arguments frees every
        ' FileOpen number, such as the 1 that a failed Przewin test leaves open.
        FileClose()
    End Sub

    ''' <summary>Runs a writer with kan open on a file of its own and returns the lines written.</summary>
    Private Function Zapis(Pisz As Action) As String()
        Dim Plik As String = IO.Path.Combine(Folder, "kan_test.wyd")
        kan = New IO.StreamWriter(Plik)
        Pisz()
        ' Closing flushes the writer's buffer; reading before it could give an empty or cut file.
        kan.Close()
        Return IO.File.ReadAllLines(Plik)
    End Function

    Private Sub Kultura(Nazwa As String)
        ' This sets only the current thread's culture, which is the one parsing and formatting
        ' follow; callers save the old culture and put it back in Finally.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(Nazwa)
    End Sub

    ' With either decimal sign under a comma and a dot culture, and empty text.
    <Theory>
    <InlineData("pl-PL", "2.5", 2.5F, True)>
    <InlineData("pl-PL", "2,5", 2.5F, True)>
    <InlineData("en-US", "2,5", 2.5F, True)>
    <InlineData("en-US", "2.5", 2.5F, True)>
    <InlineData("en-US", "", 0F, False)>
    Public Sub CzytajSng_reads_either_decimal_sign(Cult As String, Txt As String, Oczek As Single, Wyj As Boolean)
        Dim Stara = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Kultura(Cult)
            ' The flag is preset to the opposite of the expected value, so the next assertion
            ' proves that CzytajSng set it rather than passing on a leftover value.
            WyjscieSng = Not Wyj
            Assert.Equal(Oczek, CzytajSng(Txt))
            Assert.Equal(Wyj, WyjscieSng)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Stara
        End Try
    End Sub

    <Fact>
    Public Sub NaszFor_writes_a_dot_under_a_comma_culture()
        Dim Stara = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Kultura("pl-PL")
            ' Under pl-PL a culture-bound format would give "12,5"; the dot shows the report's
            ' numbers do not depend on the culture.
            Assert.Equal("12.5", NaszFor(12.5, "##0.0"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Stara
        End Try
    End Sub

    ' Both files get the header, BP1.wyd is closed and kan stays open on BP.wyd.
    <Fact>
    Public Sub Glowka_writes_the_header_to_both_files()
        ' The month in the version line, "ver. 7.6.1(październik)", comes from M_ce(Nr_m_ca,
        ' Jezyk) = M_ce(10, 0).
        JezykL = 2 : Jezyk = 0 : Nr_m_ca = 10 : M_ce(10, 0) = "październik" : Akty = 0
        Nagl4 = "  Title  " : Nagl6 = "Sub"
        Glowka()
        kan.WriteLine("after")
        kan.Close()
        Dim BP1 = IO.File.ReadAllLines(IO.Path.Combine(Folder, "BP1.wyd"))
        Dim BP = IO.File.ReadAllLines(IO.Path.Combine(Folder, "BP.wyd"))
        Assert.Equal(21, BP1.Length)
        ' BP.wyd is BP1.wyd plus "after", so kan stays open on BP.wyd right after the header.
        Assert.Equal(BP1.Concat({"after"}), BP)
        Assert.Equal("1,178.,0.,0,1", BP1(0))
        Assert.Equal(Folder + "\Logos\BPlogoU.bmp", BP1(10))
        Assert.Equal("Title", BP1(12))
        Assert.Equal("3,143.,12.0,1,1.7,3.5,1.,0.,0,0,0,400,5", BP1(17))
        Assert.Equal("ver. 7.6.1(październik)", BP1(18))
        Assert.Equal(".", BP1(20))
        ' Starting from Akty = 0, the header leaves Akty at 160.
        Assert.Equal(160.0F, Akty)
    End Sub

    ' Title laid out by length; Nagl6 cut at 47.
    <Theory>
    <InlineData("A short title of thirty-seven letters", "3,55.,6.,7,2.5,4.5,1.,0.,0,0,0,700,5|A short title of thirty-seven letters|3,55.,12.,7,1.8,4.0,1.,0.,0,0,0,700,5")>
    <InlineData("A middle title of thirty-eight letters", "3,55.,5.0,7,2.0,3.5,1.,0.,0,0,0,700,5|A middle title of thirty-eight letters|3,55.,12.0,7,1.8,4.0,1.,0.,0,0,0,700,5")>
    <InlineData("A split title of forty-three characters: ok", "3,55.,4.0,7,2.0,3.5,1.,0.,0,0,0,700,5|A split title of forty-three characters: |3,55.,8.5,7,2.0,3.5,1.,0.,0,0,0,700,5|ok|3,55.,13.0,7,1.8,4.0,1.,0.,0,0,0,700,5")>
    Public Sub Glowka_lays_out_the_title_by_length(Tytul As String, Uklad As String)
        JezykL = 0 : Nr_m_ca = 1
        ' A 50-character Nagl6 shows the cut, since only 47 x's are expected.
        Nagl4 = Tytul : Nagl6 = New String("x"c, 50)
        Glowka()
        kan.Close()
        Dim BP = IO.File.ReadAllLines(IO.Path.Combine(Folder, "BP.wyd"))
        Dim Oczek = Uklad.Split("|"c).Concat({New String("x"c, 47), "3,145.,7.5,1,1.7,3.5,1.,0.,0,0,0,400,5"})
        ' The title records start at index 12, after the eleven records that end with the logo
        ' path at index 10.
        Assert.Equal(Oczek, BP.Skip(11).Take(Oczek.Count))
        Assert.Equal(Folder + "\Logos\BPlogon.bmp", BP(10))
        Assert.Equal("3,145.,12.0,1,1.7,3.5,1.,0.,0,0,0,400,5", BP(BP.Length - 4))
    End Sub

    <Fact>
    Public Sub IndexL_and_Wykladnik_lower_and_raise_a_small_text()
        Dim Linie = Zapis(Sub()
                              IndexL("obl")
                              Wykladnik("2")
                          End Sub)
        ' Each call writes a small-size record with an @ shift, its text, then the opposite shift
        ' with a blank line, so the text that follows is back on the baseline.
        Assert.Equal({"3,,@1.0,1,1.37,2.6,1.,0.,0,0,0,400,5", "obl", "3,,@-1.,1,0.5,2.6,1.,0.,0,0,0,400,5", " ",
                      "3,,@-1.0,1,1.37,2.6,1.,0.,0,0,0,400,5", "2", "3,,@1.,1,0.5,2.6,1.,0.,0,0,0,400,5", " "}, Linie)
    End Sub

    ' With Norma 2010 and another; the frame spans Akty-4 to Akty+2.
    <Theory>
    <InlineData(2010, "Footer")>
    <InlineData(2023, "Footer & prPN-1993-1-3:2023")>
    Public Sub Nozka_writes_the_footer_in_a_frame(Nr As Integer, Tekst As String)
        ' With Akty = 100, the text goes at 104 and the frame runs from 100 to 106, so Nozka first
        ' raises Akty by 4. Any Norma other than 2010 adds the draft standard to the footer text.
        Norma = Nr : Msgtxt(24) = "Footer" : Akty = 100
        Dim Linie = Zapis(AddressOf Nozka)
        Assert.Equal({"3,5.,104.0,1,1.4,3.,1.,0.,0,0,0,400,5", Tekst,
                      "1,2.,100.0,0,1", "1,175.,100.0,1,1", "1,175.,106.0,1,1", "1,2.,106.0,1,1", "1,2.,100.0,1,1",
                      "3,10.,116.0,1,1.5,3.5,1.,0.,0,0,0,400,5", " "}, Linie)
        Assert.Equal(104.0F, Akty)
    End Sub

    <Fact>
    Public Sub Overlap_range_from_two_spans()
        ' Opty_Z reads Z_Zak from shared state. Span term: 0.1 × 6000 (the longer span) = 600. End
        ' minimum: max(100, 1.5 × 55 = 82.5) = 100. The larger value, 600, wins.
        Z_Zak = 0.1
        Zopt = Opty_Z(55, 6000, 4500)
        Assert.Equal(600, Zopt)
        Assert.Equal(540, Mini_Z(55))
        Assert.Equal(690, Maxi_Z())
    End Sub

    ' The span term (either span the longer) against the end minimum max(100, 1.5 hbl).
    <Theory>
    <InlineData(55, 4500, 6000.5F, 601)>
    <InlineData(135, 600, 450, 203)>
    <InlineData(10, 500, 500, 100)>
    Public Sub Opty_Z_takes_the_larger_of_span_term_and_end_minimum(hbl As Single, L1 As Single, L2 As Single, Oczek As Integer)
        ' Worked cases: 0.1 × 6000.5 = 600.05 gives 601, so the result is rounded up. For hbl 135,
        ' 1.5 × 135 = 202.5 beats the span term of 60 and gives 203. For hbl 10, the floor of 100
        ' beats both 50 and 15.
        Z_Zak = 0.1
        Assert.Equal(Oczek, Opty_Z(hbl, L1, L2))
    End Sub

    ' Mini_Z caps at 1000, but the end minimum may lie above the cap.
    <Theory>
    <InlineData(1500, 55, 1000)>
    <InlineData(1500, 800, 1200)>
    Public Sub Mini_Z_caps_at_1000_below_the_end_minimum(Z As Integer, hbl As Single, Oczek As Integer)
        ' Mini_Z takes Zopt from shared state, not from a parameter. With hbl 55 it caps at 1000;
        ' with hbl 800 the end minimum of 1200 lies above the cap and is returned.
        Zopt = Z
        Assert.Equal(Oczek, Mini_Z(hbl))
    End Sub

    ' Over 14, exactly 14, and an unlisted code.
    <Theory>
    <InlineData(2, 4680, False)>
    <InlineData(0, 14000, True)>
    <InlineData(9, 100000, True)>
    Public Sub Sprawdz_dlug_stops_over_14(Kod As Integer, Dlug As Integer, Oczek As Boolean)
        ' Kontynuacja is preset to the opposite value so the assertion shows that Sprawdz_dlug set
        ' it. Code 0 passes at exactly 14000, and code 9 passes even at 100000.
        Kod_przes = Kod : LKK = Dlug : Kontynuacja = Not Oczek
        Sprawdz_dlug()
        Assert.Equal(Oczek, Kontynuacja)
    End Sub

    <Fact>
    Public Sub Przewin_skips_lines_of_file_1()
        Dim Plik As String = IO.Path.Combine(Folder, "przewin.txt")
        ' After two lines are skipped, the next LineInput gets "c".
        IO.File.WriteAllLines(Plik, {"a", "b", "c"})
        FileOpen(1, Plik, OpenMode.Input)
        Przewin(2)
        Assert.Equal("c", LineInput(1))
        FileClose(1)
    End Sub

    ' Two reads stack after wsz_bla, each counting its own entries; empty fields are skipped.
    <Fact>
    Public Sub Czytaj_bl_stacks_catalogues()
        ' The empty field between the two commas is dropped, so the file gives three entries.
        IO.File.WriteAllText(IO.Path.Combine(Folder, "Baza", "test.txt"), "A 1,,B 2" + vbCrLf + "C 3" + vbCrLf)
        Dim Ile As Integer
        wsz_bla = 0
        Czytaj_bl(blstl, "test", wsz_bla, Ile)
        Assert.Equal(3, wsz_bla) : Assert.Equal(3, Ile)
        ' The second read appends at 4 to 6, while Ile counts only this read's 3 entries; blstl
        ' starts at index 1, hence Skip(1).
        Czytaj_bl(blstl, "test", wsz_bla, Ile)
        Assert.Equal(6, wsz_bla) : Assert.Equal(3, Ile)
        Assert.Equal({"A 1", "B 2", "C 3", "A 1", "B 2", "C 3"}, blstl.Skip(1).Take(6))
    End Sub

    <Fact>
    Public Sub Czytaj_blSty_reads_the_style_table_anew()
        ' nSty is preset to 7 so the result of 3 shows the count is replaced, not added to.
        nSty = 7
        Czytaj_blSty()
        Assert.Equal(3, nSty)
        Assert.Equal("T85", blaSty(2))
        ' Row 3 of oSty is the third value Wyroznik returns, which Main passes as hbl, so T85 gets
        ' hbl 85.
        Assert.Equal({45.0F, 72.0F, 85.0F}, {oSty(1, 2), oSty(2, 2), oSty(3, 2)})
    End Sub

    <Fact>
    Public Sub Wyroznik_gives_the_numbers_of_the_sheets_style()
        nSty = 2 : blaSty(1) = "A" : blaSty(2) = "B"
        oSty(1, 2) = 1 : oSty(2, 2) = 2 : oSty(3, 2) = 3
        Dim p, f, h As Single
        ' The text before the space, "B", is style 2, and its three values come back from column
        ' 2.
        Wyroznik("B 0.75", p, f, h)
        Assert.Equal({1.0F, 2.0F, 3.0F}, {p, f, h})
        ' An identifier with no space is the style's name itself.
        oSty(1, 1) = 4 : oSty(2, 1) = 5 : oSty(3, 1) = 6
        Wyroznik("A", p, f, h)
        Assert.Equal({4.0F, 5.0F, 6.0F}, {p, f, h})
    End Sub

    ' Read back as the start reads it; the shipped file is put back.
    <Fact>
    Public Sub Zapisz_B7cfg_writes_labelled_records()
        Dim Plik As String = IO.Path.Combine(Folder, "Configs", "BP7.cfg")
        ' Zapisz_B7cfg overwrites the shipped file that Main reads, so the bytes are restored in
        ' Finally.
        Dim Bylo = IO.File.ReadAllBytes(Plik)
        Try
            LKK = 7000 : Z_Zak = 0.12 : Obc_ob = 3.25 : Norma = 2010 : Nagl4 = "Head 4" : Nagl6 = "Head 6"
            Zapisz_B7cfg()
            Dim Linie = IO.File.ReadAllLines(Plik)
            Assert.Equal(17, Linie.Length)
            Assert.EndsWith("L", Linie(4))
            Dim Dlug As Integer, bb, Zak, Obc As Single, Nr As Integer
            FileOpen(1, Plik, OpenMode.Input)
            Przewin(4) : Input(1, Dlug) : Przewin(1)
            Input(1, bb) : Input(1, Zak) : Przewin(1)
            ' Przewin(4) skips the rest of the Obc_ob line, then the Obc_ch, Ugie and Poz lines,
            ' reaching the Nagl4 line.
            Input(1, Obc) : Przewin(4)
            Dim N4 As String = LineInput(1), N6 As String = LineInput(1)
            Przewin(4) : Input(1, Nr)
            FileClose(1)
            Assert.Equal({7000.0F, 0.12F, 3.25F, 2010.0F}, {Dlug, Zak, Obc, Nr})
            Assert.Equal({"Head 4", "Head 6"}, {N4, N6})
        Finally
            IO.File.WriteAllBytes(Plik, Bylo)
        End Try
    End Sub

    ' The start: two spans give a line per sheet on the console and in BP.wyd, and BP7.cfg keeps its values.
    <Fact>
    Public Sub Main_reports_the_overlap_of_each_sheet()
        Dim Plik As String = IO.Path.Combine(Folder, "Configs", "BP7.cfg")
        Dim Bylo = IO.File.ReadAllBytes(Plik)
        ' Console output is captured so the per-sheet lines can be compared.
        Dim Wyjscie As New IO.StringWriter, Stare = Console.Out
        Console.SetOut(Wyjscie)
        Dim Wynik As Integer
        Try
            ' T135 gets 203 because its end minimum, 1.5 × 135 = 202.5, rounds up above the span
            ' term that gives the other sheets 150.
            Wynik = BP7_Start.Main({"1500", "1000"})
        Finally
            Console.SetOut(Stare)
        End Try
        Dim Jest = IO.File.ReadAllBytes(Plik)
        ' The file is restored before the assertions, so a failing assertion still leaves the
        ' shipped file in place.
        IO.File.WriteAllBytes(Plik, Bylo)
        Dim Sheets = {"T55 0.75: Z = 150 mm (135 to 173)", "T55 1.00: Z = 150 mm (135 to 173)",
                      "T85 1.00: Z = 150 mm (135 to 173)", "T135 1.25: Z = 203 mm (203 to 234)"}
        Assert.Equal(0, Wynik)
        Dim Linie = Wyjscie.ToString.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(Sheets.Concat({"L = 12000 mm, Kod_przes 0: may go on", Folder + "\BP.wyd", Folder + "\Configs\BP7.cfg"}), Linie)
        Dim BP = IO.File.ReadAllLines(IO.Path.Combine(Folder, "BP.wyd"))
        Assert.Equal("Trapezoidal sheets: overlaps", BP(12))
        Assert.Contains(" = 2.50 kN/m", BP)
        Assert.Equal(Sheets, BP.Where(Function(s) s.Contains(": Z = ")))
        ' The draft standard appears in the footer, so the shipped Norma is not 2010.
        Assert.Equal("PN-EN 1993-1-3:2010 & prPN-1993-1-3:2023", BP(BP.Length - 8))
        ' Main loads and then saves the settings, and equal bytes show the round trip changes
        ' nothing.
        Assert.Equal(Bylo, Jest)
    End Sub

    <Fact>
    Public Sub Main_without_a_readable_span_prints_its_usage()
        Dim Wyjscie As New IO.StringWriter, Stare = Console.Out
        Console.SetOut(Wyjscie)
        Try
            ' An empty span leaves WyjscieSng False, so Main prints the usage and returns 1 before
            ' Zapisz_B7cfg rewrites the config.
            Assert.Equal(1, BP7_Start.Main({"", "4500"}))
        Finally
            Console.SetOut(Stare)
        End Try
        Assert.StartsWith("Usage: BP762 L1 L2", Wyjscie.ToString)
    End Sub

End Class
