' Drives the chess window ufSjakk through its real controls and private click handlers, and checks
' the board in bbBrett, the move list and the messages it shows. The covered ground is start and
' restart, typed and clicked moves, promotion, game endings, clocks, hint search, replaying the
' move list, saved games, the opening book and settings. Helpers such as NyttSpill, Flytt, Klikk
' and MedDialog set up a game, make moves and press handlers by name. MedDialog's optional second
' argument answers any dialog that opens during the action. All tests share one window and the
' global engine state, and test parallelization is turned off, so each test restores the
' checkboxes and time fields it changed before it ends.
Imports System.Reflection

''' <summary>
''' The main window, through its own controls and handlers.
''' </summary>
Public Class VinduTester

    ''' <summary>
    ''' Reads a private instance field of ufSjakk by name from the shared window. If the name is
    ''' wrong, GetField returns Nothing and GetValue then throws a NullReferenceException.
    ''' </summary>
    Private Shared Function Felt(Navn As String) As Object
        Return GetType(ufSjakk).GetField(Navn, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Vindu())
    End Function

    <Fact>
    Public Sub Vinduet_tegner_startstillingen_og_starter_spill()
        ' Load draws the start position; the program's own window is the default instance.
        Using Ny As New ufSjakk
            ' Showing the separate window runs its Load. At the start position E1 and D8 hold
            ' pieces and E4 is empty.
            Ny.Show()
            Assert.NotNull(Ny.lE1.Image)
            Assert.NotNull(Ny.lD8.Image)
            Assert.Null(Ny.lE4.Image)
        End Using
        Dim f = NyttSpill()
        Assert.Equal("Hvit", f.tbTur.Text)
        Assert.True(f.SpillStartet)
        Flytt("E2", "E4")
        ' A restart asks first; No keeps the game, Yes starts again.
        Dim Spørsmål = MedDialog(Sub() Klikk("cbStartSpill_Click"), Sub(d) d.DialogResult = DialogResult.No)
        Assert.Contains("Vil du starte på nytt?", Spørsmål(0))
        Assert.Equal(1, bbBrett.Trekk)
        ' With no handler given, the restart goes ahead: the move count drops to 0 and the move
        ' list empties.
        MedDialog(Sub() Klikk("cbStartSpill_Click"))
        Assert.Equal(0, bbBrett.Trekk)
        Assert.Empty(f.lbTrekk.Items)
    End Sub

    <Fact>
    Public Sub Maskinen_spiller_hvit_og_begge_sider_til_slutt()
        Dim f = Vindu()
        ' Clearing SpillStartet lets the start button begin at once, without the restart question.
        f.SpillStartet = False
        f.chbMaskinSort.Checked = False
        f.chbMaskinHvit.Checked = True
        f.tbDybden.Text = "1"
        Klikk("cbStartSpill_Click")
        ' As white, the engine moves as soon as the game starts. One move is made, the list holds
        ' it, and it is Black's turn.
        Assert.Equal(1, bbBrett.Trekk)
        Assert.Equal("Sort", f.tbTur.Text)
        Assert.Single(f.lbTrekk.Items)
        ' Both sides: the whole game runs until SjekkSlutt ends it; a draw by repetition or the
        ' 50-move rule asks whether to go on, and the answer is No.
        f.SpillStartet = False
        f.chbMaskinSort.Checked = True
        MedDialog(Sub() Klikk("cbStartSpill_Click"), Sub(d) d.DialogResult = DialogResult.No)
        Assert.Matches("^(Seier til (hvit|sort)|Remis - .+)$", f.lMelding.Text)
        Assert.True(f.lbTrekk.Items.Count > 4)
        ' Both engine boxes are cleared so that later tests on the shared window begin with no
        ' engine side.
        f.chbMaskinHvit.Checked = False
        f.chbMaskinSort.Checked = False
    End Sub

    <Fact>
    Public Sub Skrevet_trekk_ulovlig_trekk_og_maskinens_svar()
        Dim f = NyttSpill()
        f.chbMaskinSort.Checked = True
        f.tbDybden.Text = "2"
        ' A pawn cannot go three squares, so the move is refused and the move count stays at 0.
        Flytt("E2", "E5")
        Assert.Equal("Ulovlig trekk", f.lMelding.Text)
        ' The message is drawn on the screen, not only set: its box holds dark text pixels.
        f.Activate()
        f.Refresh()
        Application.DoEvents()
        Using Bilde As New Bitmap(f.lMelding.Width, f.lMelding.Height), g = Graphics.FromImage(Bilde)
            g.CopyFromScreen(f.lMelding.PointToScreen(Point.Empty), Point.Empty, Bilde.Size)
            ' Each index i maps to x = i Mod Width, y = i \ Width; with width 100, i = 250 gives
            ' (50, 2). A pixel with brightness below 0.3 counts as dark text.
            Assert.Contains(Enumerable.Range(0, Bilde.Width * Bilde.Height).Select(Function(i) Bilde.GetPixel(i Mod Bilde.Width, i \ Bilde.Width).GetBrightness()), Function(b) b < 0.3)
        End Using
        Assert.Equal(0, bbBrett.Trekk)
        Flytt("E2", "E4")
        ' Two entries: the player's E2E4 and the engine's reply at depth 2.
        Assert.Equal(2, f.lbTrekk.Items.Count)
        Assert.Equal(0, bbBrett.Tur)
        Assert.Equal("Hvit", f.tbTur.Text)
        ' The last two characters of the engine's list entry are its target square. Colour 1 there
        ' means a black piece now stands on it, as with E5 elsewhere.
        Assert.Equal(1, bbBrett.RuteFarge(S2Rute(Right(CStr(f.lbTrekk.Items(1)), 2))))
        f.chbMaskinSort.Checked = False
    End Sub

    <Fact>
    Public Sub Trekk_med_to_klikk_på_brettet()
        Dim f = NyttSpill()
        ' The first click only puts the square in tbFra; the second click on F3 makes the move.
        Klikk("lG1_Click")
        Assert.Equal("G1", f.tbFra.Text)
        Klikk("lF3_Click")
        ' Type 2 is what the G1 piece has, and C3 shows the same type after B1C3.
        Assert.Equal(2, bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(S2Rute("F3"))))
        Assert.Equal("Sort", f.tbTur.Text)
        Assert.NotNull(f.lF3.Image)
        Assert.Null(f.lG1.Image)
    End Sub

    <Fact>
    Public Sub Bondeforvandling_til_valgt_brikke()
        ' White pawn on B7, black king on E8, white king on E1, with White to move.
        Dim f = NyttSpill("4k3/1P6/8/8/8/8/8/4K3 w - - 0 1")
        Dim Valg = MedDialog(Sub() Flytt("B7", "B8"),
                             Sub(d) d.GetType().GetMethod("lTårn_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d, {d, EventArgs.Empty}))
        Assert.Contains("Velg brikke", Valg(0))
        Assert.Equal(4, bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(S2Rute("B8"))))
        Assert.Equal(15525, bbBrett.Poeng(0))
        Assert.Equal(0, bbBrett.AntBrikker(0, 5))
        ' The new rook on B8 checks the king on E8 along the eighth rank, since C8 and D8 are
        ' empty.
        Assert.True(bbBrett.Sjakk)
        Assert.Equal("Sjakk!!", f.lMelding.Text)
    End Sub

    ''' <summary>
    ''' A rook or knight gives check or not by itself, not by the queen that Flytt2 put there.
    ''' </summary>
    <Theory>
    <InlineData("lTårn_Click", "Remis - Patt")>
    <InlineData("lSpringer_Click", "")>
    Public Sub Underforvandling_gir_sjakk_bare_fra_den_nye_brikken(Knapp As String, Melding As String)
        ' Black king A7, white pawn B7, white king C7, white pawn B5. A rook on B8 leaves the king
        ' no square: A8 is on its rank, B8 and B7 are covered by the C7 king, A6 by the B5 pawn,
        ' and B6 by the king. That is stalemate. A knight on B8 leaves A8 free, so no message is
        ' shown.
        Dim f = NyttSpill("8/kPK5/8/1P6/8/8/8/8 w - - 0 1")
        MedDialog(Sub() Flytt("B7", "B8"),
                  Sub(d) d.GetType().GetMethod(Knapp, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d, {d, EventArgs.Empty}))
        Assert.False(bbBrett.Sjakk)
        Assert.Equal(Melding, f.lMelding.Text)
    End Sub

    ''' <summary>
    ''' Cases in order: the queen mates on H4; the queen on G6 stalemates the king on H8; the king
    ''' takes the last knight, leaving bare kings; A1A2 lifts the halfmove count from 99 to 100; the
    ''' rook on A8 checks E8 along the eighth rank.
    ''' </summary>
    <Theory>
    <InlineData("rnbqkbnr/pppp1ppp/8/4p3/6P1/5P2/PPPPP2P/RNBQKBNR b KQkq - 0 2", "D8", "H4", "Seier til sort")>
    <InlineData("7k/8/8/6Q1/8/8/8/K7 w - - 0 1", "G5", "G6", "Remis - Patt")>
    <InlineData("8/8/8/3k4/8/8/3n4/4K3 w - - 0 1", "E1", "D2", "Remis - For lite materiell")>
    <InlineData("4k3/8/8/8/8/8/8/R3K3 w - - 99 80", "A1", "A2", "Remis - 50-trekk regel")>
    <InlineData("4k3/8/8/8/8/8/8/R3K3 w - - 0 1", "A1", "A8", "Sjakk!!")>
    Public Sub Slutten_av_spillet_og_sjakk(FEN As String, Fra As String, Til As String, Melding As String)
        Dim f = NyttSpill(FEN)
        ' Draws ask whether to go on, and No ends the game so the result message stays.
        MedDialog(Sub() Flytt(Fra, Til), Sub(d) d.DialogResult = DialogResult.No)
        Assert.Equal(Melding, f.lMelding.Text)
    End Sub

    <Fact>
    Public Sub Trekkgjentakelse_og_tap_på_tid()
        Dim f = NyttSpill()
        ' Each pass sends both knights out and back, so the start position recurs. The position
        ' after G1F3 arises after plies 1 and 5, and the third G1F3 makes it occur a third time.
        For i = 1 To 2
            Flytt("G1", "F3") : Flytt("G8", "F6") : Flytt("F3", "G1") : Flytt("F6", "G8")
        Next
        Dim Spørsmål = MedDialog(Sub() Flytt("G1", "F3"), Sub(d) d.DialogResult = DialogResult.No)
        Assert.Contains("Vil du fortsette?", Spørsmål(0))
        Assert.Equal("Remis - Trekkgjentakelse", f.lMelding.Text)
        NyttSpill()
        ' With White's move time and total time both at 0, the 50 ms pause uses up the clock, so
        ' White's move loses on time.
        f.tbHTrekkTid.Text = "0"
        f.tbHTotTid.Text = "0"
        Threading.Thread.Sleep(50)
        MedDialog(Sub() Flytt("E2", "E4"), Sub(d) d.DialogResult = DialogResult.No)
        Assert.Equal("Seier til sort", f.lMelding.Text)
        ' The time fields are put back for later tests.
        f.tbHTrekkTid.Text = "2"
        f.tbHTotTid.Text = "999"
    End Sub

    <Fact>
    Public Sub Hint_viser_linje_verdi_tid_og_antall()
        ' A1A8 mates, since the pawns on F7, G7 and H7 shut in the king on G8.
        Dim f = NyttSpill("6k1/5ppp/8/8/8/8/5PPP/R5K1 w - - 0 30")
        f.tbTur.Text = "Hvit"
        f.tbDybden.Text = "3"
        Klikk("cbHint_Click")
        Assert.StartsWith("A1A8", f.tbLinje.Text)
        Assert.True(CInt(f.tbVerdi.Text) > 29000)
        Assert.True(CLng(f.tbAntAnal.Text) > 0)
        Assert.True(IsNumeric(f.tbTid.Text))
        ' The Analyse window's button stops a search that would otherwise run on and on. It is
        ' pressed every 300 ms, since the search clears Break when it starts.
        NyttSpill()
        ' Depth 40 keeps the search running until it is stopped.
        f.tbDybden.Text = "40"
        ' This Timer's Tick runs on the UI thread, so the presses only land while the hint search
        ' lets window messages through.
        Dim Klokke As New Timer With {.Interval = 300}
        AddHandler Klokke.Tick, Sub()
                                    Dim a = Global.Sjakk.My.MyProject.Forms.Analyse
                                    a.GetType().GetMethod("cbAvbryt_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(a, {a, EventArgs.Empty})
                                End Sub
        Klokke.Start()
        Dim Start = Environment.TickCount
        Klikk("cbHint_Click")
        Klokke.Stop()
        ' The search must end well inside a minute, which shows the button stopped it.
        Assert.True(Environment.TickCount - Start < 60000)
        Assert.True(Break)
        Assert.Matches("^[A-H][1-8][A-H][1-8]", f.tbLinje.Text)
        f.tbDybden.Text = "2"
    End Sub

    <Fact>
    Public Sub Trekklisten_spilles_av_og_spillet_fortsetter()
        Dim f = NyttSpill()
        Flytt("E2", "E4") : Flytt("E7", "E5") : Flytt("G1", "F3")
        ' Going back to the first position undoes every move, so the white pawn is on E2 again.
        Klikk("cbFørste_Click")
        Assert.Equal(0, bbBrett.Trekk)
        Assert.Equal(0, bbBrett.RuteFarge(S2Rute("E2")))
        Klikk("cbNeste_Click")
        Assert.Equal(0, bbBrett.RuteFarge(S2Rute("E4")))
        Assert.Equal("Sort", f.tbTur.Text)
        Klikk("cbSiste_Click")
        Assert.Equal(0, bbBrett.RuteFarge(S2Rute("F3")))
        Klikk("cbForrige_Click")
        ' One step back from the last position empties F3 (colour 2) while the black pawn stays on
        ' E5.
        Assert.Equal(2, bbBrett.RuteFarge(S2Rute("F3")))
        Assert.Equal(1, bbBrett.RuteFarge(S2Rute("E5")))
        ' Browsing the list stops the game until Continue is pressed.
        Assert.False(f.SpillStartet)
        MedDialog(Sub() Klikk("cbFortsett_Click"))
        Assert.True(f.SpillStartet)
        ' Continuing from the shown position cuts the list to its two moves, and the next move
        ' becomes the third entry.
        Assert.Equal(2, f.lbTrekk.Items.Count)
        Flytt("B1", "C3")
        Assert.Equal(3, f.lbTrekk.Items.Count)
        Assert.Equal(2, bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(S2Rute("C3"))))
    End Sub

    <Fact>
    Public Sub Brettet_snus()
        Dim f = NyttSpill()
        ' E1's place is kept so the test can check that flipping twice restores it exactly.
        Dim Før = f.lE1.Location
        f.chbSnuddBrett.Checked = True
        Assert.Equal("H", f.lx1.Text)
        Assert.Equal("8", f.ly1.Text)
        Assert.NotEqual(Før, f.lE1.Location)
        Assert.NotNull(f.lE1.Image)
        f.chbSnuddBrett.Checked = False
        Assert.Equal(Før, f.lE1.Location)
    End Sub

    <Fact>
    Public Sub Spill_lagres_velges_og_leses_ved_start()
        Dim f = NyttSpill()
        Flytt("D2", "D4") : Flytt("D7", "D5")
        ' TickCount makes the name differ between runs, so an entry saved by an earlier run cannot
        ' pass the file check.
        Dim Navn = "Parti" & Environment.TickCount
        MedDialog(Sub() Klikk("cbLagreSpill_Click"),
                  Sub(d)
                      d.Controls.OfType(Of TextBox)().First().Text = Navn
                      d.DialogResult = DialogResult.OK
                  End Sub)
        ' A game is saved as its name, a bar, the moves written end to end and a line break.
        Assert.Contains(Navn & "|D2D4D7D5" & vbCrLf, File.ReadAllText("Historikk.Txt"))
        Klikk("cbFørste_Click")
        ' Choosing the saved name loads its moves into the list.
        f.combHistorikk.SelectedIndex = f.combHistorikk.Items.IndexOf(Navn)
        Assert.Equal(2, f.lbTrekk.Items.Count)
        Klikk("cbSiste_Click")
        Assert.Equal(1, bbBrett.RuteFarge(S2Rute("D5")))
        ' A window that starts afterwards reads the saved games.
        Using Ny As New ufSjakk
            Ny.Show()
            Assert.Contains(Navn, Ny.combHistorikk.Items.Cast(Of String))
        End Using
        Vindu()
    End Sub

    <Fact>
    Public Sub Åpningsboka_og_når_den_mangler()
        Dim f = NyttSpill()
        ' With the book file gone, ticking the box shows a message and the box is unticked again.
        File.Delete("Openings.txt")
        f.chbÅpningsBok.Checked = False
        Dim Melding = MedDialog(Sub() f.chbÅpningsBok.Checked = True)
        Assert.Contains("Du har ikke lastet ned åpningsboken", Melding(0))
        Assert.False(f.chbÅpningsBok.Checked)

        ' Each line is one book game with its moves separated by spaces; the leading empty line is
        ' part of the file content.
        File.WriteAllText("Openings.txt", vbCrLf & "E2E4 H7H5 G1F3 " & vbCrLf & "D2D4 A7A6 " & vbCrLf)
        ' ReDim without Preserve throws away the old book entries, so LesÅpningsBok fills the
        ' array from the new file only.
        ReDim ÅpnBok(10000)
        LesÅpningsBok()
        f.chbÅpningsBok.Checked = True
        f.chbMaskinSort.Checked = True
        f.chbVisMaskin.Checked = True
        f.chbKunVerdi.Checked = False
        f.chbVis1Trekk.Checked = False
        NyttSpill()
        f.chbMaskinSort.Checked = True
        Flytt("E2", "E4")
        ' After E2E4 only the first book line matches, so the reply is H7H5 and the line box ends
        ' in "Bok".
        Assert.EndsWith("H7H5", CStr(f.lbTrekk.Items(1)))
        Assert.EndsWith(" Bok", f.tbLinje.Text)
        ' A new game starts from the whole book again.
        NyttSpill()
        f.chbMaskinSort.Checked = True
        Flytt("D2", "D4")
        ' D2D4 finds the second line, so the book is searched in full again rather than from where
        ' the last game left off.
        Assert.EndsWith("A7A6", CStr(f.lbTrekk.Items(1)))
        ' The engine as white opens from the book as well.
        f.chbMaskinSort.Checked = False
        f.chbMaskinHvit.Checked = True
        f.SpillStartet = False
        Klikk("cbStartSpill_Click")
        ' As white, the engine opens with one of the two first moves in the book.
        Assert.Matches("(E2E4|D2D4)$", CStr(f.lbTrekk.Items(0)))
        Assert.EndsWith(" Bok", f.tbLinje.Text)
        f.chbMaskinHvit.Checked = False
        f.chbÅpningsBok.Checked = False
    End Sub

    <Fact>
    Public Sub Klokkene_og_spilleform()
        Dim f = Vindu()
        f.obTid.Checked = True
        Assert.False(f.obFastDybde.Checked)
        ' Total times are in minutes: 1 shows as 01:00, and 0.1 gives Black six seconds.
        f.tbHTotTid.Text = "1"
        f.tbSTotTid.Text = "0.1"
        f.tbHTrekkTid.Text = "0"
        f.tbSTrekkTid.Text = "0"
        f.SpillStartet = False
        f.chbMaskinHvit.Checked = False
        f.chbMaskinSort.Checked = True
        Klikk("cbStartSpill_Click")
        Assert.Equal("01:00", f.tbHTidIgjen.Text)
        Threading.Thread.Sleep(1600)
        Flytt("E2", "E4")
        ' HTid is in seconds. Sixty seconds minus the 1.6 s pause leaves about 58.4, so 58.5 is
        ' the upper bound and 50 allows for a slow machine.
        Assert.InRange(CDbl(Felt("HTid")), 50, 58.5)
        ' The field shows HTid as formatted by LagTid.
        Assert.Equal(LagTid(CDbl(Felt("HTid"))), f.tbHTidIgjen.Text)
        ' The engine plays on time: with six seconds on its clock it answers within them.
        Assert.Equal(2, f.lbTrekk.Items.Count)
        Assert.True(CDbl(Felt("STid")) < 6)
        ' With no time left, and no earlier search in the hash, the engine still answers with a
        ' move, then loses on time.
        f.tbSTotTid.Text = "0"
        f.SpillStartet = False
        Klikk("cbStartSpill_Click")
        ' Clearing the hash leaves no stored search for the engine to fall back on.
        Klikk("bbSlettHash_Click")
        MedDialog(Sub() Flytt("E2", "E4"), Sub(d) d.DialogResult = DialogResult.No)
        Assert.Equal(2, f.lbTrekk.Items.Count)
        ' The engine's last move lands a black piece on its target square.
        Assert.Equal(1, bbBrett.RuteFarge(S2Rute(Right(CStr(f.lbTrekk.Items(1)), 2))))
        Assert.Equal("Seier til hvit", f.lMelding.Text)
        f.obFastDybde.Checked = True
        ' Switching back to fixed depth sets White's total time to 999.
        Assert.Equal("999", f.tbHTotTid.Text)
        f.tbHTrekkTid.Text = "2"
        f.tbSTrekkTid.Text = "2"
        f.chbMaskinSort.Checked = False
    End Sub

    <Fact>
    Public Sub Innstillinger_og_visning_av_analysen()
        Dim f = Vindu()
        f.tbHashSize.Text = "1"
        ' A size of 1 gives 1000000 / 18 = 55555.55…, which CULng rounds to 55556 entries.
        Assert.Equal(CULng(1000000 / 18), HashSize)
        ' The table holds HashSize + 1 entries, indexes 0 to HashSize.
        Assert.Equal(CLng(HashSize) + 1, TranspTabell.LongLength)
        Klikk("bbSlettHash_Click")
        f.tbHashSize.Text = "2"
        Assert.Equal(CLng(HashSize) + 1, TranspTabell2.LongLength)
        f.tbRandom.Text = "3"
        ' A value of 3 gives gRandom 6; an empty box leaves it unchanged.
        Assert.Equal(6, gRandom)
        f.tbRandom.Text = ""
        Assert.Equal(6, gRandom)
        f.tbRandom.Text = "0"
        f.tbAntMulti.Text = "9"
        ' A value of 9 is capped to 5, both in the box and in AntMulti.
        Assert.Equal("5", f.tbAntMulti.Text)
        Assert.Equal(5, AntMulti)
        f.tbAntMulti.Text = ""
        f.tbAntMulti.Text = "3"
        Assert.Equal(3, AntMulti)
        f.chbVisMaskin.Checked = False
        Assert.False(VisAnalyse)
        f.chbVisMaskin.Checked = True
        Assert.True(VisAnalyse)

        ' Each pass turns on exactly one of the three display options and checks what that option
        ' shows.
        For Each Vis In {"Vis1Trekk", "KunVerdi", "DelAnalyser"}
            NyttSpill()
            f.chbMaskinSort.Checked = True
            f.chbVis1Trekk.Checked = (Vis = "Vis1Trekk")
            f.chbKunVerdi.Checked = (Vis = "KunVerdi")
            f.chbDelAnalyser.Checked = (Vis = "DelAnalyser")
            ' The box is emptied so the DelAnalyser case can show this search filled it.
            f.tbTrekkPrSek.Text = ""
            Flytt("E2", "E4")
            Select Case Vis
                Case "Vis1Trekk" : Assert.Matches("^[A-H][1-8][A-H][1-8]$", f.tbLinje.Text)
                Case "KunVerdi" : Assert.Equal("", f.tbLinje.Text)
                Case Else : Assert.NotEqual("", f.tbTrekkPrSek.Text)
            End Select
        Next
        f.chbKunVerdi.Checked = False
        f.chbDelAnalyser.Checked = False

        ' Thinking on the opponent's time: after its answer the engine thinks on until the next
        ' move stops it.
        NyttSpill()
        f.chbMaskinSort.Checked = True
        f.chbPermBrain.Checked = True
        Flytt("E2", "E4")
        Dim Start = Environment.TickCount
        ' Waits up to five seconds for thinking on the opponent's time to begin.
        Do While CBool(Felt("TenkFerdig")) And Environment.TickCount - Start < 5000
            Threading.Thread.Sleep(10)
        Loop
        Assert.False(CBool(Felt("TenkFerdig")))
        ' Break is set again and again, since each new depth of the search clears it.
        Start = Environment.TickCount
        Do Until CBool(Felt("TenkFerdig")) Or Environment.TickCount - Start > 20000
            Break = True
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(CBool(Felt("TenkFerdig")))
        ' Thinking does not move: the count is still White's move plus the engine's answer.
        Assert.Equal(2, bbBrett.Trekk)
        f.chbPermBrain.Checked = False
        f.chbMaskinSort.Checked = False

        ' The text is set first so the two presses start from a known state.
        f.cbAlternativer.Text = "Vis alternativer"
        Klikk("cbAlternativer_Click")
        Assert.Equal("Skjul alternativer", f.cbAlternativer.Text)
        Klikk("cbAlternativer_Click")
        Assert.Equal("Vis alternativer", f.cbAlternativer.Text)
        Assert.Equal(525, f.Width)
        ' On the 1920-wide screen the advanced panel takes the large layout.
        f.chbAvansert.Checked = True
        Assert.Equal(1380, f.Width)
        f.chbAvansert.Checked = False
        ' Turning the advanced panel off leaves the window at 1200 wide, not the 525 it had
        ' before.
        Assert.Equal(1200, f.Width)
    End Sub

End Class
