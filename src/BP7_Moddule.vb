Module BP7_Moddule

    ''' <summary>
    ''' When True, Glowka appends the M_ce entry for Nr_m_ca and Jezyk to the version text in the
    ''' header.
    ''' </summary>
    Public BP761 As Boolean = True
#Region "Zmienne"

    ''' <summary>
    ''' Czytaj_bl fills this from index 1 upward through the running counter wsz_bla, so index 0
    ''' stays unused.
    ''' </summary>
    Public blstl(100) As String
    ''' <summary>
    ''' blaSty holds style names in slots 1 to nSty, filled by Czytaj_blSty and searched by
    ''' Wyroznik.
    ''' </summary>
    Public blstlV(50) As String, blaSty(50) As String, blstlP(50) As String
    ''' <summary>
    ''' For style k, rows 1 to 3 hold the three numbers read after its name, which Wyroznik returns
    ''' as po, fi and hbl.
    ''' </summary>
    Public oSty(3, 50) As Single

#End Region


#Region "Variables"
    Public Podwoj As Integer
    Public PodwojS As String
    ''' <summary>
    ''' JezykL chooses the logo in Glowka and Jezyk is the second index of M_ce. LKK is scaled in
    ''' Sprawdz_dlug and saved in the config.
    ''' </summary>
    Public Jezyk, JezykL, Liczba_przes, LKK As Integer
    ''' <summary>
    ''' Kod_przes selects the length factor used in Sprawdz_dlug.
    ''' </summary>
    Public Kod_przes, Ile_blach As Integer
    ' SKLAD
    Public Ile_blachzw, Ile_blachzakl As Integer
    ''' <summary>
    ''' Nozka compares Norma with 2010 to choose the footer text.
    ''' </summary>
    Public Norma, Perfo, Zadan, Ile_t, Ile_St, Ile_Z, Ister, Ister_ob, Ister_wyb, fyb As Integer
    Public Nr_obc_edy, Nr_prze_edy, StalWyb, Ugie, Uw_cwl, Wybr_bla_nr, Wybr_t_nr, Wybr_bla134, Wybr_bla117 As Integer
    ''' <summary>
    ''' Glowka uses this shared i as its loop counter, so i holds 3 after each call.
    ''' </summary>
    Public i, j, k, ilekka, ilekka2, ilekka3, Ile_L, Fireyes, nrOK, nrOK2, nrOK3 As Integer
    ''' <summary>
    ''' Akty is the running vertical position in the plot file: Glowka advances it and Nozka places
    ''' the footer relative to it.
    ''' </summary>
    Public Akty, b, Obc_ob, Obc_ch, TotalL1, Firelim, Fire_obl, GammaCwla, Gwyb, Gwyb2, Gwyb3 As Single
    ''' <summary>
    ''' CzytajSng clears WyjscieSng on empty or unparsable input, and Sprawdz_dlug sets Kontynuacja.
    ''' </summary>
    Public Kontynuacja, Pozytyw, Wyjscie_Czytaj_ekr, WyjscieSng As Boolean
    Public DL14Styl, Tryb_powrotu As Integer
    ''' <summary>
    ''' Nagl4 and Nagl6 are the two header lines. Glowka trims them and Zapisz_B7cfg saves them.
    ''' </summary>
    Public Ident, IdentGr, Nagl4, Nagl6, Nazwarob, Nr_plikuS, Nr_plikuV, UwagaS As String
    ''' <summary>
    ''' The shared plot writer. Glowka leaves it open on BP.wyd, and IndexL, Wykladnik and Nozka
    ''' write through it, so Glowka must run before them.
    ''' </summary>
    Public kan As System.IO.StreamWriter
    '  PODPARCIA
    Public Szuka As Integer

    'Dane_ur: DATA PROCEDUR, LISTA
    'MG_SW: DANE SWIEPIENIA; zastapiony: 1=Stal,2=P,3=L,4=V 5=r,6=r1 
    Public Ile_wars(9) As Integer
    Public MG_SW(29, 6) As Single
    'MG_DS: DANE SPODU, zastapiony: 1=Po, 2=Fi, 3=hbl, 4=tCwla
    Public MG_DS(25, 3) As Single
    'MG_MP: ILOSC PROFILI,
    Public MG_MP(25) As Single
    'MG_RE: REGISTER,
    Public MG_RE(50, 3) As Single
    'MG_UG: GRUBOSC B³achVar()
    Public MG_UG(25, 2) As Single, MG_UGP(25, 76, 2) As Single
    'MG_MPP : INNE PARAMETRY wars, zastapione   1=Fy,  2=gamF,  3=Dod, 4=D3 
    Public MG_MPP(25, 54, 3) As Single
    'MG_RR: UWAGI DO REGIST
    Public MG_RR(50) As Integer

    ''' <summary>
    ''' Nozka writes entry 24 as the footer text.
    ''' </summary>
    Public Msgtxt(60) As String

#End Region

#Region "Constants"
    ''' <summary>
    ''' Degrees per radian (180/π): multiplying an angle in radians by it gives degrees.
    ''' </summary>
    Public Const rad As Double = 57.29577951301523
    ''' <summary>
    ''' First index of M_ce. A value of 10 also moves the version line in Glowka from x 145 to 143.
    ''' </summary>
    Public Nr_m_ca As Integer
    Public Nr_Rok As Integer
    Public wer As String = "ver. 7.6.1"
    Public Nr_podp_edy As UInt16
    Public AktPZ, AktPU, AktPUuz, Ile_qc As Integer
    ''' <summary>
    ''' Number of styles loaded by Czytaj_blSty, and the upper bound of Wyroznik's search.
    ''' </summary>
    Public nrL As Object, NL, NP, NR, Nr_prze_edy1, nSty As Integer
    Public A_ram As Integer
    Public Nr_podp_Uc As Integer
    ''' <summary>
    ''' Maxi_Z and Mini_Z read Zopt, so it must hold the optimal overlap before they are called.
    ''' </summary>
    Public Ile_wkr, Ile_wkr2 As Integer, PrzypadZakl, PrzypadZak2, PrzypadUciag, PrzypadUci2, Zlok, ZlokL, ZlokP, Zopt, Zmax, Zmin As Integer
    Public NazwaWkr As String, LPLP As String
        Public Nos_lacz, Nos_lacz1, Nos_lacz2, Nos_lacz3, Muc, Quc, t_do_lacz, t_do_lacz2, t1A, t2B, t3P, t3L As Single  'zmiana styret i mimP
    Public MomZak, SipZak1, SipZak2 As Single
    Public NrParam, Licz_podp, Categ, Podpar As Integer
    Public bz, hw, l_end, l_bl, l_sb, po, t_supp As Single
    Public R_wRd2022 As Single
    ''' <summary>
    ''' Fraction of the longer span used by Opty_Z. Zapisz_B7cfg saves it with two decimals.
    ''' </summary>
    Public Z_Zak As Single
    Public wsz_bla, wsz_blaV, wsz_blaP, nbl250, nbl280, nbl320, nbl350, nblV320, nblV350, nblP320, nblP350 As Integer
#End Region

#Region "Arrays"

    Public b_poza(100) As Boolean

    Public L(8), L_old(8), Nr_doda(8), Nr_plus(8) As Integer
    Public StalW(4) As Integer
    Public TypDodaW(9), TypSzcze(8) As Integer
    Public StalBla(100) As Integer

    'oznaczenia stali (nie używane)
    Public Stal(4) As String

    Public Infol(100), TypPodp(9) As Integer

    Public TypPrzes(9) As Integer

    'Obcięcia wałcowni=albo standardowe (domyślne) albo wpisane przez użytkownika (tu na samym początku - żeby układ obliczeń nie zależał od wyboru użnytkownika)
    'function Procedura.Zakres_wyboruNr_blachy 2015
    Public Typobc(30) As Integer, tk(14) As Single

    Public Wspol_W(23) As Single, TypW(23) As Integer

    Public ML(25) As Integer


    Public WykorzU(100) As Single, WykorzU2(100) As Single, WykorzU3(100) As Single, WykorzW(100) As Single, WykorzW2(100) As Single, WykorzW3(100) As Single

    Public Wspqc(30) As Single, q1c(30) As Single, q2c(30) As Single, q1o(30) As Single, q2o(30) As Single, x1q(30) As Single, x2q(30) As Single

    Public DrukdodL1(100) As Integer, DrukdodL2(100) As Integer, DrukdodL3(100) As Integer


    Public ZnalW(100) As Integer, ZnalW2(100) As Integer, ZnalW3(100) As Integer

    Public bmax(100) As Single, bmax1(100) As Single, bmax2(100) As Single, bmax3(100) As Single
     Public JminOK(100) As Single, JmaxOK(100) As Single, JminOK2(100) As Single, JmaxOK2(100) As Single, JminOK3(100) As Single, JmaxOK3(100) As Single


    Public Kont_Hi(7) As Integer

    Public Jstat(22) As Single

    Public tOK(43) As Single, tOK2(43) As Single, tOK3(43) As Single


    Public gk(100) As Single, GOK(100) As Single, GOK2(100) As Single, GOK3(100) As Single


    Public Jk(15) As Single, Jy(15) As Single, tt(15) As Single

    Public Z(7) As Single, DoW2Z(8) As Single, Zakl_LP(2, 9) As Single, WspolCwla(5) As Single
    Public Nuc(3) As Single
    Public ListaPZ(7) As Integer, PW(9) As Integer
    Public ListaPSt(9) As Object, NazOKS(100) As String, NazOK2S(100) As String, NazOK3S(100) As String
    Public M_ce(12, 4) As String
    Public Zak_Mi As Single = 0.05, Zak_Ma As Single = 0.15

#End Region

#Region "Functions"
    ''' <summary>
    ''' Added to the end of the two header lines written to the config file.
    ''' </summary>
    Private Const Ctrl As String = vbCrLf

    ''' <summary>
    ''' Detects the culture's decimal sign by formatting 1.2 and checking its second character, then
    ''' swaps every separator of the other kind in Txt so that CSng can parse it. For example, under
    ''' a comma culture "2.5" becomes "2,5" and gives 2.5. WyjscieSng tells callers whether a real
    ''' value was read.
    ''' </summary>
    Public Function CzytajSng(Txt As Object) As Single
        'czyta poprawnie pliki
        ' txt-argument, wartość odczytywana (z kropką jako separatorem dziesiętnym 
        ' Odczytywane: czy z separatorem jest . czy , i w odpowiednie miejsce (. lub ,) wstawiane:,jeśli jest to kropka, to wymiana kropki na przecinek. test na błędy
        '(Txt = " " nie może być, bo "  " liczona jest jako "" - ? dla readlite!!! ) 
        'pdj_kr=0na nawet jeśli sep dz. w cutlurinfo jest kropką, to wszystkie warości są wyrażone przez przecinek)
        WyjscieSng = True
        ' Error 13 (type mismatch) shows "Decimal Sign Error" and returns 0. Any other error shows
        ' its number. Both paths clear WyjscieSng.
        On Error GoTo ToZero
        Dim Polozenie, St, Ile As Integer
        Dim Neww, ws As String
        Neww = Format(1.2, "#.#")
        ' Polozenie is 0 when the culture writes a dot and 1 for anything else.
        If Mid(Neww, 2, 1) = "." Then Polozenie = 0 Else Polozenie = 1
        ' Empty input returns 0 with WyjscieSng False and shows no message.
        If Txt = "" Or Neww = " " Then
            CzytajSng = 0 : WyjscieSng = False : Exit Function
        End If
        Ile = Len(Txt)
        For St = 1 To Ile
            Select Case Polozenie
                Case 0
                    ' The Mid statement overwrites one character in the copy ws, which then
                    ' replaces Txt.
                    If Mid(Txt, St, 1) = "," Then ws = Txt : Mid(ws, St, 1) = "." : Txt = ws
                Case 1
                    If Mid(Txt, St, 1) = "." Then ws = Txt : Mid(ws, St, 1) = "," : Txt = ws
            End Select
        Next St
        CzytajSng = CSng(Txt) : Exit Function

ToZero:
        Dim TMsg As String : TMsg = "Some error " + Format(Err.Number, "")
        Select Case Err.Number
            Case 13
                MsgBox("Decimal Sign Error", vbCritical, "Warning!") : CzytajSng = 0 : WyjscieSng = False : Exit Function
            Case Else
                MsgBox(TMsg, vbCritical, "Warning!") : WyjscieSng = False : Exit Function
        End Select

    End Function

    ''' <summary>
    ''' Writes the same header into BP1.wyd and BP.wyd in the startup folder, overwriting each as
    ''' Unicode. Only the first is closed, so the rest of the report is written through kan into
    ''' BP.wyd.
    ''' </summary>
    Public Sub Glowka()
        Dim Lit As String = ""
        For i = 1 To 2
            If i = 1 Then
                kan = New System.IO.StreamWriter(Application.StartupPath + "\BP1.wyd", False, System.Text.Encoding.Unicode)

            Else
                kan = New System.IO.StreamWriter(Application.StartupPath + "\BP.wyd", False, System.Text.Encoding.Unicode)

            End If


            kan.WriteLine("1,178.,0.,0,1")
            kan.WriteLine("1,178.,0.1,1")
            kan.WriteLine("1,0.,0.,0")
            kan.WriteLine("1,177.,0.,1")
            kan.WriteLine("1,177.,15.,1")
            kan.WriteLine("1,0.,15.,1")
            kan.WriteLine("1,0.,0.,1")
            kan.WriteLine("1,143.,15.,0")
            kan.WriteLine("1,143.,0.,1")
            kan.WriteLine("5,2.,2.,47.6,12.0")
            ' Any other JezykL leaves Lit empty, so the written path ends at the Logos folder.
            Select Case JezykL
                Case 0, 1 : Lit = "BPlogon.bmp"
                Case 2 : Lit = "BPlogoU.bmp"
                Case 3 : Lit = "BPlogow.bmp"
                Case 4 : Lit = "SATJAMPR4.bmp"
            End Select
            kan.WriteLine(Application.StartupPath + "\Logos\" + Lit)
            ' Both lines are trimmed before their lengths are measured, and Nagl6 is then cut to
            ' 47 characters.
            Nagl4 = Nagl4.Trim : Nagl6 = Nagl6.Trim
            Dim NZ1, NZ2 As String
            Dim LNagl4 As Integer = Len(Nagl4), LNagl6 As Integer = Len(Nagl6)
            If LNagl6 > 47 Then LNagl6 = 47
            ' Under 38 characters Nagl4 goes on one line in a larger font, and from 38 to 42 on
            ' one line in a smaller font. At 43 or more it is split over two lines.
            Select Case LNagl4
                Case Is < 38
                    kan.WriteLine("3,55.,6.,7,2.5,4.5,1.,0.,0,0,0,700,5")
                    kan.WriteLine(Nagl4)
                    kan.WriteLine("3,55.,12.,7,1.8,4.0,1.,0.,0,0,0,700,5")
                    kan.WriteLine(Mid(Nagl6, 1, LNagl6))
                Case Is < 43

                    kan.WriteLine("3,55.,5.0,7,2.0,3.5,1.,0.,0,0,0,700,5")
                    NZ1 = (Mid(Nagl4, 1, LNagl4))
                    kan.WriteLine(NZ1)
                    kan.WriteLine("3,55.,12.0,7,1.8,4.0,1.,0.,0,0,0,700,5")
                    kan.WriteLine(Mid(Nagl6, 1, LNagl6))
                Case Else

                    ' Split at the last space within the first 42 characters, or at 42 if there is
                    ' none. For example, a 50-character title with that space at 30 gives
                    ' characters 1 to 30 on the first line and 31 to 50 on the second. A second
                    ' part longer than 42 is cut again the same way and the rest is dropped.
                    NZ1 = Mid(Nagl4, 1, 42)
                    Dim ip As Integer = InStrRev(NZ1, " ")
                    If ip = 0 Then ip = 42
                    kan.WriteLine("3,55.,4.0,7,2.0,3.5,1.,0.,0,0,0,700,5")
                    NZ1 = Mid(Nagl4, 1, ip)
                    kan.WriteLine(NZ1)
                    Dim il As Integer = LNagl4 - ip
                    NZ2 = Mid(Nagl4, ip + 1, il)

                    If il > 42 Then
                        NZ2 = Mid(NZ2, 1, 42)
                        il = InStrRev(NZ2, " ") : If il = 0 Then il = 42
                        NZ2 = Mid(NZ2, 1, il)
                    End If
                    kan.WriteLine("3,55.,8.5,7,2.0,3.5,1.,0.,0,0,0,700,5")
                    kan.WriteLine(NZ2)
                    kan.WriteLine("3,55.,13.0,7,1.8,4.0,1.,0.,0,0,0,700,5")
                    kan.WriteLine(Mid(Nagl6, 1, LNagl6))
            End Select
            kan.WriteLine("3,145.,7.5,1,1.7,3.5,1.,0.,0,0,0,400,5")
            ' Writes the date as dd/MM/yy, then TimeString without its last three characters (the
            ' seconds).
            kan.WriteLine(Format(Now, "dd/MM/yy") + "   " + Mid(TimeString, 1, Len(TimeString) - 3))
            If Nr_m_ca = 10 Then
                kan.WriteLine("3,143.,12.0,1,1.7,3.5,1.,0.,0,0,0,400,5")
            Else
                kan.WriteLine("3,145.,12.0,1,1.7,3.5,1.,0.,0,0,0,400,5")
            End If
            If BP761 Then kan.WriteLine(wer + "(" + M_ce(Nr_m_ca, Jezyk) + ")") Else kan.WriteLine(wer)

            kan.WriteLine("3,1.,20.0,1,1.7,3.5,1.,0.,0,0,0,400,5")
            kan.WriteLine(".")
            ' This runs in both passes, so one call raises Akty by 160.
            Akty = Akty + 80
            ' Only BP1.wyd is closed here, and BP.wyd stays open in kan.
            If i = 1 Then kan.Close()
        Next
    End Sub

    Public Sub IndexL(Litera As String)
        kan.WriteLine("3,,@1.0,1,1.37,2.6,1.,0.,0,0,0,400,5")
        kan.WriteLine(Litera)
        kan.WriteLine("3,,@-1.,1,0.5,2.6,1.,0.,0,0,0,400,5")
        kan.WriteLine(" ")
    End Sub

    ''' <summary>
    ''' Formats with the given pattern, then turns every comma into a dot so that plot and config
    ''' numbers use a dot under any culture. For example, 12.5 with "##0.0" under a comma culture
    ''' gives "12,5", which becomes "12.5".
    ''' </summary>
    Public Function NaszFor(liczba As Object, ByRef ASt As Object) As String
        Dim St As String = Format(liczba, ASt)
        NaszFor = Replace(St, ",", ".")
    End Function

    ''' <summary>
    ''' Raises Akty by 4 and writes the footer text at that height. It then draws a closed
    ''' five-point path from x 2 to 175 between Akty-4 and Akty+2 and ends with a blank text at
    ''' Akty+12. For example, Akty 100 becomes 104, the frame spans 100 to 106 and the blank is at
    ''' 116.
    ''' </summary>
    Public Sub Nozka()
        Akty = Akty + 4

        kan.WriteLine("3,5.," + (NaszFor(Akty, "##0.0")) + ",1,1.4,3.,1.,0.,0,0,0,400,5")
        ' Norma 2010 writes Msgtxt(24) alone, and any other value appends the 2023 standard
        ' reference.
        If Norma = 2010 Then kan.WriteLine(Msgtxt(24)) Else kan.WriteLine(Msgtxt(24) & " & prPN-1993-1-3:2023")
        kan.WriteLine("1,2.," + (NaszFor((Akty - 4), "###0.0")) + ",0,1")
        kan.WriteLine("1,175.," + (NaszFor((Akty - 4), "###0.0")) + ",1,1")
        kan.WriteLine("1,175.," + (NaszFor((Akty + 2), "###0.0")) + ",1,1")
        kan.WriteLine("1,2.," + (NaszFor((Akty + 2), "###0.0")) + ",1,1")
        kan.WriteLine("1,2.," + (NaszFor((Akty - 4), "###0.0")) + ",1,1")
        kan.WriteLine("3,10.," + (NaszFor((Akty + 12), "##0.0")) + ",1,1.5,3.5,1.,0.,0,0,0,400,5") : kan.WriteLine(" ")

    End Sub

    ''' <summary>
    ''' Returns the larger of two values. The first is Z_Zak times the longer of L1 and L2. The
    ''' second is the end minimum, max(100, 1.5·hbl). Adding 0.99 before Int rounds up. For example,
    ''' Z_Zak 0.1, L1 6000, L2 4500 and hbl 55 give 600 against max(100, 83), so the result is 600.
    ''' </summary>
    Public Function Opty_Z(hbl As Object, L1 As Object, L2 As Object) As Integer
        Dim z_pocz, z_end As Integer
        z_pocz = Int(Z_Zak * (Math.Max(L1, L2)) + 0.99)
        z_end = Math.Max(100, Int(1.5 * hbl + 0.99))
        Opty_Z = Math.Max(z_pocz, z_end)
    End Function

    ''' <summary>
    ''' 15% above Zopt, rounded up. For example, Zopt 600 gives 690.
    ''' </summary>
    Public Function Maxi_Z() As Integer
        Maxi_Z = Int(1.15 * Zopt + 0.99)
    End Function

    ''' <summary>
    ''' 90% of Zopt rounded up and capped at 1000, but never below max(100, 1.5·hbl). Because the
    ''' cap comes first, a large hbl can still push the result above 1000. For example, Zopt 600
    ''' with hbl 55 gives 540.
    ''' </summary>
    Public Function Mini_Z(hbl As Object) As Integer
        Dim z_min, z_end As Integer
        z_min = Math.Min(Int(0.9 * Zopt + 0.99), 1000)
        z_end = Math.Max(100, Int(1.5 * hbl + 0.99))
        Mini_Z = Math.Max(z_min, z_end)
    End Function

    ''' <summary>
    ''' Reads and discards Ile_rek lines from file number 1, which must already be open for input.
    ''' It uses its own local j.
    ''' </summary>
    Public Sub Przewin(Ile_rek As Object)
        Dim Skip As String
        For j As Integer = 1 To Ile_rek
            Skip = LineInput(1)
        Next
    End Sub

    ''' <summary>
    ''' Clears Kontynuacja when the factor for Kod_przes times LKK exceeds 14. For example,
    ''' Kod_przes 2 with LKK 5000 gives 15 and stops. Codes not listed leave the factor at 0, so
    ''' they always continue.
    ''' </summary>
    Public Sub Sprawdz_dlug()
        Kontynuacja = True
        Dim Newz As Double
        Select Case Kod_przes
            Case 0 : Newz = 0.001
            Case 1 : Newz = 0.002
            Case 2, 5 : Newz = 0.003
            Case 3 : Newz = 0.0011
            Case 4 : Newz = 0.0012
        End Select
        If Newz * LKK > 14 Then
            Kontynuacja = False : Exit Sub
        End If
    End Sub

    Public Sub Wykladnik(Litera As String)
        kan.WriteLine("3,,@-1.0,1,1.37,2.6,1.,0.,0,0,0,400,5")
        kan.WriteLine(Litera)
        kan.WriteLine("3,,@1.,1,0.5,2.6,1.,0.,0,0,0,400,5")
        kan.WriteLine(" ")
    End Sub

    ''' <summary>
    ''' Takes the text before the first space of Ident (all of it when it has none) and searches
    ''' blaSty from 1 to nSty. On a match it sets po, fi and hbl from oSty. Otherwise it shows the
    ''' message and leaves those ByRef arguments unchanged.
    ''' </summary>
    Public Sub Wyroznik(Ident As Object, ByRef po As Object, ByRef fi As Object, ByRef hbl As Object)
        Dim NA, TMsg As String
        Dim LN As Integer = InStr(Ident & " ", " ") - 1
        NA = Mid(Ident, 1, LN)
        Dim k As Integer
        For k = 1 To nSty
            If NA = blaSty(k) Then GoTo UwagaSty
        Next k
        TMsg = "Nie ma rozwiązania/No solution/Нет решения"
        MsgBox(TMsg, vbOKOnly, "Uwaga/Attention/Внимание")
        Return
UwagaSty:
        po = oSty(1, k) : fi = oSty(2, k) : hbl = oSty(3, k)

    End Sub

    ''' <summary>
    ''' Overwrites Configs\BP7.cfg with one labelled record per line, using file number 1. Print
    ''' separates comma-listed items into print zones, and NaszFor keeps decimals as dots. Whatever
    ''' reads this file must follow the same line order.
    ''' </summary>
    Public Sub Zapisz_B7cfg()
        FileOpen(1, Application.StartupPath + "\Configs\BP7.cfg", OpenMode.Output)
        Print(1, Jezyk, JezykL, "jezyki" & vbCrLf)
        Print(1, Ile_blachzw, Ile_blachzakl, "Ileblachzw/zakl" & vbCrLf)
        Print(1, Perfo, Zadan, "Perfo/Zadan" & vbCrLf)
        Print(1, Kod_przes, Liczba_przes, "Kod_przes|Liczba_prxes" & vbCrLf)
        Print(1, LKK, "L" & vbCrLf)
        Print(1, NaszFor(b, "##0.") & "   " & NaszFor(Z_Zak, "0.00") & "   b Z_Zak" + vbCrLf)
        Print(1, NaszFor(Obc_ob, "###0.00"), "Obci_obl" & vbCrLf)
        Print(1, NaszFor(Obc_ch, "###0.00"), "Obci_chr" & vbCrLf)
        Print(1, Ugie, "Ugie" & vbCrLf)
        ' Pozytyw is stored as "1" or "0", each followed by its own label.
        If Pozytyw Then Print(1, "1", "Pozytyw" & vbCrLf) Else Print(1, "0", "Negatyw" & vbCrLf)
        Print(1, Nagl4 + Ctrl)
        Print(1, Nagl6 + Ctrl)
        Print(1, Fireyes, NaszFor(Firelim, "###0.0"), "Fire" + vbCrLf)
        Print(1, Wybr_bla_nr, Wybr_t_nr, "Wybrana_blacha&grub" + vbCrLf)
        Print(1, StalW(1), StalW(2), StalW(3), StalW(4), "Stal" + vbCrLf)
        Print(1, Uw_cwl, NaszFor(GammaCwla, "0.00"), "Ciezar_wla" + vbCrLf)
        Print(1, Norma, "Norma" & vbCrLf)
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Reads comma-delimited fields from Baza\&lt;blname&gt;.txt and skips empty ones. Each field
    ''' is appended after the current wsz_bla, which is not reset here, so several catalogues can
    ''' stack in one array. i_bla counts only this file's entries.
    ''' </summary>
    Public Sub Czytaj_bl(ByRef blstl() As String, blname As String, ByRef wsz_bla As Integer, ByRef i_bla As Integer)
        FileOpen(1, Application.StartupPath + "\Baza\" + blname + ".txt", OpenMode.Input)
        Dim bla As String
        i_bla = 0
        While Not EOF(1)
            Input(1, bla)
            If bla = "" Then Continue While
            wsz_bla = wsz_bla + 1
            i_bla = i_bla + 1
            blstl(wsz_bla) = bla
        End While
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Resets nSty and reads records from Baza\blSty.txt, each made of a name followed by three
    ''' numbers stored in oSty.
    ''' </summary>
    Public Sub Czytaj_blSty()
        FileOpen(1, Application.StartupPath + "\Baza\blSty.txt", OpenMode.Input)
        Dim bla As String
        nSty = 0
        While Not EOF(1)
            Input(1, bla)
            If bla = "" Then Continue While
            ' An empty name is skipped before its numbers are read.
            nSty = nSty + 1 : blaSty(nSty) = bla : Input(1, oSty(1, nSty)) : Input(1, oSty(2, nSty)) : Input(1, oSty(3, nSty))
        End While
        FileClose(1)

    End Sub

#End Region

End Module
