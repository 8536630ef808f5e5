Module BP7_Start

    ''' <summary>
    ''' The program's start: loads Configs\BP7.cfg, reads the spans L1 and L2 (mm) from its two
    ''' arguments, writes the report BP.wyd with the overlap of each sheet of the bl250 catalogue,
    ''' checks the length LKK and saves the settings back. Returns 1 when a span is missing or
    ''' unreadable.
    ''' </summary>
    Public Function Main(args As String()) As Integer
        ' Settings, in the order that Zapisz_B7cfg writes them; Przewin(1) skips each label.
        FileOpen(1, Application.StartupPath + "\Configs\BP7.cfg", OpenMode.Input)
        Input(1, Jezyk) : Input(1, JezykL) : Przewin(1)
        Input(1, Ile_blachzw) : Input(1, Ile_blachzakl) : Przewin(1)
        Input(1, Perfo) : Input(1, Zadan) : Przewin(1)
        Input(1, Kod_przes) : Input(1, Liczba_przes) : Przewin(1)
        Input(1, LKK) : Przewin(1)
        Input(1, b) : Input(1, Z_Zak) : Przewin(1)
        Input(1, Obc_ob) : Przewin(1)
        Input(1, Obc_ch) : Przewin(1)
        Input(1, Ugie) : Przewin(1)
        Dim Poz As Integer : Input(1, Poz) : Pozytyw = (Poz = 1) : Przewin(1)
        Nagl4 = LineInput(1) : Nagl6 = LineInput(1)
        Input(1, Fireyes) : Input(1, Firelim) : Przewin(1)
        Input(1, Wybr_bla_nr) : Input(1, Wybr_t_nr) : Przewin(1)
        For k = 1 To 4 : Input(1, StalW(k)) : Next k
        Przewin(1)
        Input(1, Uw_cwl) : Input(1, GammaCwla) : Przewin(1)
        Input(1, Norma)
        FileClose(1)

        Dim L1, L2 As Single
        WyjscieSng = False
        If args.Length = 2 Then L1 = CzytajSng(args(0)) : If WyjscieSng Then L2 = CzytajSng(args(1))
        If Not WyjscieSng Then
            Console.WriteLine("Usage: BP762 L1 L2   (the two spans in mm, e.g. 6000 4500)")
            Return 1
        End If

        ' Month names by language (0 Polish, 1 English, 2 Russian) and the footer text.
        Dim Kultury() As String = {"pl-PL", "en-GB", "ru-RU"}
        For Jz As Integer = 0 To 2
            Dim Miesiace() As String = New System.Globalization.CultureInfo(Kultury(Jz)).DateTimeFormat.MonthNames
            For m As Integer = 1 To 12 : M_ce(m, Jz) = Miesiace(m - 1) : Next m
        Next Jz
        Nr_m_ca = Now.Month
        Msgtxt(24) = "PN-EN 1993-1-3:2010"

        Czytaj_blSty()
        Czytaj_bl(blstl, "bl250", wsz_bla, nbl250)

        Glowka()
        Wiersz("q") : IndexL("obl")
        kan.WriteLine("3,,@0.,1,1.5,3.5,1.,0.,0,0,0,400,5") : kan.WriteLine(" = " + NaszFor(Obc_ob, "###0.00") + " kN/m")
        Wykladnik("2")
        Dim fi, hbl As Single, Linia As String
        For n As Integer = wsz_bla - nbl250 + 1 To wsz_bla
            Wyroznik(blstl(n), po, fi, hbl)
            Zopt = Opty_Z(hbl, L1, L2)
            Linia = blstl(n) + ": Z = " & Zopt & " mm (" & Mini_Z(hbl) & " to " & Maxi_Z() & ")"
            Wiersz(Linia) : Console.WriteLine(Linia)
        Next n
        Nozka()
        kan.Close()

        Sprawdz_dlug()
        Console.WriteLine("L = " & LKK & " mm, Kod_przes " & Kod_przes & ": " + If(Kontynuacja, "may go on", "too long"))
        Zapisz_B7cfg()
        Console.WriteLine(Application.StartupPath + "\BP.wyd")
        Console.WriteLine(Application.StartupPath + "\Configs\BP7.cfg")
        Return 0
    End Function

    ''' <summary>
    ''' Writes one text line of the report at Akty, then raises Akty by 5.
    ''' </summary>
    Private Sub Wiersz(Tekst As String)
        kan.WriteLine("3,5.," + NaszFor(Akty, "##0.0") + ",1,1.5,3.5,1.,0.,0,0,0,400,5")
        kan.WriteLine(Tekst)
        Akty = Akty + 5
    End Sub

End Module
