''' <summary>
''' The advanced panel's developer tools and the EPD test suites.
''' </summary>
Public Class AvansertTester

    Public Sub New()
        Vindu().tbRandom.Text = "0"
    End Sub

    <Fact>
    Public Sub Lovlige_berørte_og_truede_ruter()
        Dim f = NyttSpill()
        f.tbFra.Text = "B1"
        Klikk("bbLovlig_Click")
        Assert.Equal(Color.DarkGreen, f.lA3.BackColor)
        Assert.Equal(Color.DarkGreen, f.lC3.BackColor)
        Assert.NotEqual(Color.DarkGreen, f.lD2.BackColor)
        Klikk("bbBerørt_Click")
        Assert.Equal(Color.DarkRed, f.lD2.BackColor)
        f.SlettRuter()
        Klikk("bbTruer_Click")
        Assert.Equal(Color.DarkRed, f.lD2.BackColor)
        Assert.Equal(Color.DarkRed, f.lA3.BackColor)
    End Sub

    <Fact>
    Public Sub Rå_trekk_tilbake_alle_trekk_og_bitbrett()
        Dim Start As bbBrettType
        Dim f = NyttSpill()
        KopierbbBrett(bbBrett, Start)
        f.tbFra.Text = "E2"
        f.tbTil.Text = "E4"
        Klikk("bbFlytt_Click")
        Assert.Equal(0, bbBrett.RuteFarge(S2Rute("E4")))
        Assert.Equal("Sort", f.tbTur.Text)
        Klikk("bbUFlytt_Click")
        BeregnAlleBrikker()
        Assert.True(LikebbBrett(Start, bbBrett))
        Assert.Equal("Hvit", f.tbTur.Text)
        f.tbLinje.Text = "E2E4 E7E5 "
        Klikk("bbFlyttAlle_Click")
        Assert.Equal(1, bbBrett.RuteFarge(S2Rute("E5")))
        Assert.Equal(2, bbBrett.Trekk)
        Klikk("bbUflyttAlle_Click")
        BeregnAlleBrikker()
        Assert.True(LikebbBrett(Start, bbBrett))
        f.SlettRuter()
        f.tbLinje.Text = "65280"
        Klikk("bbVisUlong_Click")
        Assert.Equal(Color.Purple, f.lA2.BackColor)
        Assert.Equal(Color.Purple, f.lH2.BackColor)
        Assert.NotEqual(Color.Purple, f.lA3.BackColor)
    End Sub

    <Fact>
    Public Sub Eval_SEE_spidd_PGN_og_tidtaking()
        Dim f = NyttSpill("4k3/8/8/3p4/4P3/8/8/4K3 w - - 0 40")
        Klikk("bbEval_Click")
        Assert.Equal(CStr(Eval(0)), f.tbVerdi.Text)
        f.tbFra.Text = "E4"
        f.tbTil.Text = "D5"
        MedDialog(Sub() Klikk("cbSEE_Click"))
        Assert.Equal(CStr(SEE(S2Rute("E4"), S2Rute("D5"))), f.tbLinje.Text)
        Assert.InRange(CInt(f.tbLinje.Text), 90, 110)
        ' With no from square it is the exchange on the piece on Til.
        f.tbFra.Text = ""
        Assert.Contains(CStr(SEERute(S2Rute("D5"))), MedDialog(Sub() Klikk("cbSEE_Click"))(0))
        f.tbFra.Text = "E4"
        f.tbTil.Text = "D5"
        Assert.Contains("exd5", MedDialog(Sub() Klikk("cbPGNTest_Click"))(0))
        NyttSpill("4r1k1/8/8/8/4N3/8/8/4K3 w - - 0 40")
        f.tbFra.Text = "E4"
        Assert.Contains("True 60", MedDialog(Sub() Klikk("bbSpidd_Click"))(0))
        Assert.Matches("\d", MedDialog(Sub() Klikk("cbBreak_Click"))(0))
    End Sub

    <Fact>
    Public Sub FEN_fra_brukeren_og_tømte_hashtabeller()
        Dim f = NyttSpill()
        TranspTabell(5).Zobrist = 123
        SpilteTrekk(7).Ant = 2
        MedDialog(Sub() Klikk("bbLesFen_Click"),
                  Sub(d)
                      d.Controls.OfType(Of TextBox)().First().Text = "r3k2r/8/8/8/8/8/8/R3K2R b KQkq - 0 1"
                      d.DialogResult = DialogResult.OK
                  End Sub)
        Assert.Equal("Sort", f.tbTur.Text)
        Assert.Equal(0, TranspTabell(5).Zobrist)
        Assert.NotNull(f.lA8.Image)
        Assert.Null(f.lB8.Image)
        TranspTabell(5).Zobrist = 123
        BondeStillinger(3).Verdi = 4
        Klikk("bbSlettHash_Click")
        Assert.Equal(0, TranspTabell(5).Zobrist)
        Assert.Equal(0, BondeStillinger(3).Verdi)
    End Sub

    <Fact>
    Public Sub Alle_trekk_til_en_dybde()
        Dim f = NyttSpill()
        f.tbDybden.Text = "2"
        Dim Melding = MedDialog(Sub() Klikk("cbAlleTrekkTest_Click"))
        Assert.Equal(420, AntTrekkAnal)
        Assert.Contains(" 420 ", Melding(0))
        ' Black to move counts black's moves: the colours swapped give the same counts.
        NyttSpill("8/4p1p1/8/1r3P1K/kp5R/3P4/2P5/8 b - - 0 1")
        f.tbDybden.Text = "3"
        MedDialog(Sub() Klikk("cbAlleTrekkTest_Click"))
        Assert.Equal(14 + 191 + 2812, AntTrekkAnal)
    End Sub

    <Fact>
    Public Sub Testsett_fra_EPD_fil()
        Dim f = NyttSpill()
        File.WriteAllText("Oppg.epd", "6k1/5ppp/8/8/8/8/5PPP/R5K1 w - - bm Ra8#;" & vbCrLf &
                                      "r5k1/5ppp/8/8/8/8/5PPP/6K1 b - - bm Ra1#;" & vbCrLf &
                                      "6k1/5ppp/8/8/8/8/5PPP/R5K1 w - - bm Kf1;" & vbCrLf)
        f.tbOppgFilNavn.Text = "Oppg.epd"
        Klikk("cbLesOppgaver_Click")
        Assert.Equal("3", f.tbOppgAnt.Text)
        Assert.Equal("Velg 1-3", f.lOppgave.Text)
        f.tbOppgaveNr.Text = "1"
        f.tbOppgaveNr.Text = ""
        f.tbOppgaveNr.Text = "2"
        Assert.Equal("Sort", f.tbTur.Text)
        Assert.Equal(4, bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(S2Rute("A8"))))
        Assert.Contains("Ra1#", MedDialog(Sub() Klikk("cbFasit_Click"))(0))

        f.obOppgDybde.Checked = True
        f.tbOppgDybde.Text = "3"
        Klikk("cbOppgStart_Click")
        Assert.Equal("2", f.tbOppgRiktige.Text)
        Assert.Equal("3", f.tbOppgLøst.Text)
        Dim Logg = File.ReadAllLines("Oppg.epd.Log")
        Assert.Single(Logg)
        Assert.StartsWith("3" & vbTab, Logg(0))
        Assert.Contains(vbTab & "Ra8#" & vbTab, Logg(0))

        Klikk("cbOppgStart3_Click")
        Assert.StartsWith("3" & vbTab, File.ReadAllText("Oppgave3-3.log"))
        Assert.Contains(vbTab & "2" & vbTab, File.ReadAllText("Oppgave3-3.log"))

        f.tbOppgDybde.Text = "0"
        Klikk("cbEPDEval_Click")
        Logg = File.ReadAllLines("Oppg.epd.Log")
        Assert.Equal(3, Logg.Length)
        Assert.Contains(vbTab & "Ra8#" & vbTab, Logg(0))
        Assert.Contains(vbTab & "Ra1#" & vbTab, Logg(1))
        Assert.Equal(CStr(Eval(bbBrett.Tur)), Logg(2).Split(vbTab).Last())

        File.WriteAllText("Oppg.epd", File.ReadAllText("Oppg.epd").Replace(vbCrLf, vbLf))
        Klikk("cbLesOppgaver_Click")
        Assert.Equal("3", f.tbOppgAnt.Text)
    End Sub

    <Fact>
    Public Sub Ett_xboard_kommando_fra_tbLinje()
        Dim f = NyttSpill()
        Dim Ut As New StringWriter
        Dim Før = Console.Out
        Console.SetOut(Ut)
        Try
            For Each Linje In {"force", "e2e4", "e7e4"}
                f.tbLinje.Text = Linje
                Klikk("cbxTolk_Click")
            Next
        Finally
            Console.SetOut(Før)
        End Try
        Assert.Equal(0, bbBrett.RuteFarge(S2Rute("E4")))
        Assert.Equal(1, bbBrett.Tur)
        Assert.Contains("Illegal move: e7e4", Ut.ToString())
    End Sub

End Class
