' Runs a chess game on this form: it starts a game, takes human moves typed or clicked, has the
' engine answer, and replays the move list on demand. A move goes through Flytt2 on the shared
' board bbBrett. The code then records the new position in the SpilteTrekk repetition table,
' charges the mover's clock (HTid or STid), redraws the board and appends the move to lbTrekk.
' SjekkSlutt runs after each move and decides whether play stops. Break and TenkFerdig coordinate
' with the background thinking routine, which must finish before the board is touched. The lbTrekk
' items, whose last four characters are the from and to squares, are the only move history; replay
' and FinnSisteTrekk read them.
Partial Public Class ufSjakk
    Inherits System.Windows.Forms.Form

    Private Sub cbStartSpill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStartSpill.Click
        Dim B As Integer
        Dim Start As Boolean = True
        If SpillStartet Then
            'Vil du starte på nytt?
            If MsgBox("Vil du starte på nytt?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Start = False
        End If
        If Start Then
            ' Break is set and the thread sleeps briefly so any running search can stop before the
            ' board and tables are rebuilt under it.
            Break = True
            Sleep(100)
            lMelding.Text = ""
            'Bitboard opp sett opp nytt brett
            InitierbbBrett()
            'Init.ÅpningsBok
            If (IO.File.Exists("Openings.txt")) Then
                ' The book is loaded only when Openings.txt exists. It fills slots 1 to 10000 of
                ' book 0, and BokFerdig is cleared so the engine consults it.
                For B = 1 To 10000
                    Bok(0, B) = ÅpnBok(B)
                Next B
                AktivBok = 0
                BokFerdig = False
                Application.DoEvents()
            End If
            tbTur.Text = "Hvit"
            lbTrekk.Items.Clear()
            ReDim SpilteTrekk(LitenHash)  'Nullstiller tabellen
            ReDim BondeStillinger(BondeHash)  'Nullstill tabellen
            InitFEN = "rnbqkbnr/pppppppp/8/8/8/8/PPPPPPPP/RNBQKBNR w KQkq"
            SlettRuter()
            TegnbbBrett()
            'Stille klokka til standard verdier
            HTid = CDbl(tbHTotTid.Text) * 60
            STid = CDbl(tbSTotTid.Text) * 60
            tbHTidIgjen.Text = LagTid(HTid)
            tbSTidIgjen.Text = LagTid(STid)
            'Beregne bitboard alle brikker
            BeregnAlleBrikker()
            ' With both sides set to machine, the whole game runs in this loop on the UI thread
            ' until SjekkSlutt reports an end. SpillStartet is left unset on this path.
            If chbMaskinHvit.Checked And chbMaskinSort.Checked Then
                Do While Start
                    MaskinFlytt()
                    Start = Not SjekkSlutt()
                    If Start AndAlso ErSjakk(bbBrett.Tur, bbBrett) Then
                        lMelding.Text = "Sjakk!!"
                        Refresh()
                    End If
                Loop
            Else
                ' When the machine plays white it makes the first move now. Tid1 then starts the
                ' human's clock.
                If chbMaskinHvit.Checked Then MaskinFlytt()
                SpillStartet = True
                tbFra.Select()
                Tid1 = My.Computer.Clock.TickCount
            End If
        End If
    End Sub

    ''' <summary>
    ''' Farge 0 asks for white's previous move and 1 for black's. The result is the last four
    ''' characters of that lbTrekk item, or "" if there is none.
    ''' </summary>
    Public Function FinnSisteTrekk(ByVal Farge As Byte) As String
        'Skal peke på det forrige trekket
        'c = 0 foregående trekk hvit; c = 1 foregående trekk sort
        Dim T As String, A, C As Integer
        A = lbTrekk.Items.Count
        ' Items alternate white and black from index 0. With 4 items, Farge 0 gives C = 2 and
        ' Farge 1 gives C = 3. With 5 items, they give C = 4 and C = 3.
        If A Mod 2 = 0 Then
            C = A - 2 + Farge
        Else
            C = A - 1 - Farge
        End If
        If C >= 0 Then
            T = lbTrekk.Items(C)
            T = Mid(T, Len(T) - 3, 4)
        Else
            T = ""
        End If
        FinnSisteTrekk = T
    End Function

    ''' <summary>
    ''' Appends one line "Navn|" followed by every move's four characters, with no separators (for
    ''' example E2E4E7E5), to Filnavn.
    ''' </summary>
    Private Sub SkrivHistorikk(ByVal Navn As String, ByVal Filnavn As String)

        Dim A As Integer
        Dim T As String
        Dim B As String = ""
        For A = 1 To lbTrekk.Items.Count
            T = lbTrekk.Items(A - 1)
            B = B & Mid(T, Len(T) - 3, 4)
        Next A
        My.Computer.FileSystem.WriteAllText(Filnavn, Navn & "|" & B & vbNewLine, True)

    End Sub

    Private Sub cbFlytt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFlytt.Click
        Dim ForrigeTur As Byte
        Dim Slutt As Boolean
        ' A new thread object is made on every click, but it is started only when the machine
        ' replied and chbPermBrain is checked.
        Dim Tenker As New System.Threading.Thread(AddressOf TenkThread)
        Slutt = False
        If SpillStartet And Not Slutt Then
            ForrigeTur = bbBrett.Tur
            MenneskeFlytt()
            'Sjekke om spillet er slutt
            Slutt = SjekkSlutt()
            ' The machine answers only if the side now to move is machine-controlled, the game did
            ' not end, and the turn actually changed. An illegal human move leaves Tur unchanged
            ' and so gets no reply.
            If MaskinSpill(bbBrett.Tur) AndAlso (Not Slutt And Not (bbBrett.Tur = ForrigeTur)) Then
                MaskinFlytt()
                Slutt = SjekkSlutt()
                If Not Slutt AndAlso ErSjakk(bbBrett.Tur, bbBrett) Then
                    lMelding.Text = "Sjakk!!"
                    Refresh()
                End If
                If chbPermBrain.Checked Then
                    Tenker.Start()
                End If
            End If
        End If
    End Sub

    Private Sub MenneskeFlytt()
        Dim Lovlig, Slutt As Boolean
        Dim Svar As String
        Dim Fra, Til As Byte
        Fra = S2Rute(tbFra.Text)
        Til = S2Rute(tbTil.Text)
        ' Break is raised and the loop spins until TenkFerdig is true, so the background search is
        ' finished before the board is read or changed.
        Break = True
        Do While Not TenkFerdig
        Loop
        ' LovligTrekk screens the move first. Flytt2 can still reject it, for example when it
        ' leaves the own king in check, and then FlyttTilbake2 undoes the partial move.
        Lovlig = LovligTrekk(bbBrett, Fra, Til)
        If Lovlig Then
            BeregnAlleBrikker()
            If Flytt2(Fra, Til, lUflytt) Then
                'Sjekke bondeforvandling
                If lUflytt.NyDronning Then
                    ' dNyDronning puts the choice into tbValgtBrikke. The box is cleared before
                    ' Forvandle so a stale answer is not reused.
                    dNyDronning.ShowDialog()
                    Svar = tbValgtBrikke.Text
                    tbValgtBrikke.Text = ""
                    Forvandle(Til, Svar)
                End If
                ' The repetition slot is the Zobrist hash mod LitenHash. It stores the hash and
                ' counts visits, and SjekkSlutt reads this count to detect threefold repetition.
                SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Zobrist = bbBrett.Zobrist
                SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Ant += 1
                Tid2 = My.Computer.Clock.TickCount
                ' The move has already been made, so Tur is the opponent. Tur = 0 means black just
                ' moved and STid is charged. For example, 5000 ms of thinking with a 2-second
                ' increment lowers STid by 5 and adds 2.
                If bbBrett.Tur = 0 Then
                    STid = STid - (Tid2 - Tid1) / 1000 + CDbl(tbSTrekkTid.Text)
                    tbSTidIgjen.Text = LagTid(STid)
                    Refresh()
                Else
                    HTid = HTid - (Tid2 - Tid1) / 1000 + CDbl(tbHTrekkTid.Text)
                    tbHTidIgjen.Text = LagTid(HTid)
                    Refresh()
                End If
                TegnbbBrett()
                If bbBrett.Tur = 0 Then tbTur.Text = "Hvit" Else tbTur.Text = "Sort"
                LeggTilTrekk(tbFra.Text & tbTil.Text, bbBrett.Trekk)
                tbFra.Text = ""
                tbTil.Text = ""
                tbFra.Select()
                Refresh()
                lMelding.Text = ""
                Refresh()
                'Sjakk eller matt?
                Slutt = SjekkSlutt()
                If Not Slutt Then
                    If ErSjakk(bbBrett.Tur, bbBrett) Then
                        lMelding.Text = "Sjakk!!"
                    End If
                    Refresh()
                End If
            Else
                FlyttTilbake2(lUflytt)
                lMelding.Text = "Ulovlig trekk"
                tbFra.Text = ""
                tbTil.Text = ""
                tbFra.Select()
                Refresh()
            End If
        Else
            lMelding.Text = "Ulovlig trekk"
            tbFra.Text = ""
            tbTil.Text = ""
            tbFra.Select()
            Refresh()
        End If
        ' Tid1 is reset on every path, legal or not, so the next clock charge starts from here.
        Tid1 = My.Computer.Clock.TickCount
        BeregnAlleBrikker()
    End Sub

    ''' <summary>
    ''' Turns the queen that Flytt2 left on Til into the piece chosen in Svar ("4" rook, "3"
    ''' bishop, "2" knight); "5" keeps the queen.
    ''' </summary>
    Friend Sub Forvandle(ByVal Til As Byte, ByVal Svar As String)
        ' Svar must be numeric text, because CDbl raises an error on anything else.
        Dim Brikke As Integer
        Dim H As Byte
        If CDbl(Svar) <> 5 Then
            Brikke = bbBrett.RuteBrikkeNr(Til)
            H = bbBrett.RuteFarge(Til)
            'Rett Zobrist verdien
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(H, Brikke, 5, Til)
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(H, Brikke, CInt(Svar), Til)
            'Rett bitboardet
            bbBrett.Brikker(H, 5) = bbBrett.Brikker(H, 5) Xor (En << Til)
            bbBrett.Brikker(H, CInt(Svar)) = bbBrett.Brikker(H, CInt(Svar)) Xor (En << Til)
            'Fra bonde til Dronning
            bbBrett.BrikkeType(H, Brikke) = CShort(Svar)
            ' Piece counts are clamped to 0 below and to 2 above.
            If bbBrett.AntBrikker(H, 5) > 0 Then bbBrett.AntBrikker(H, 5) = bbBrett.AntBrikker(H, 5) - 1
            bbBrett.AntBrikker(H, CInt(Svar)) = bbBrett.AntBrikker(H, CInt(Svar)) + 1
            If bbBrett.AntBrikker(H, CInt(Svar)) > 2 Then bbBrett.AntBrikker(H, CInt(Svar)) = 2
            'Rett Brikkepoengene
            bbBrett.Poeng(H) = bbBrett.Poeng(H) - (BrikkePoeng(5) - BrikkePoeng(CInt(Svar)))
            ' The new piece gives check or not by itself, whatever the queen did.
            bbBrett.Sjakk = Not FullSjakkSjekk(bbBrett, bbBrett.BrikkePlass(bbBrett.Tur, 13), bbBrett.Tur)
            ' The move tables of the side that owns the piece are updated, so BeregnAlleBrikker
            ' generates moves for the new type.
            If H = 0 Then
                OppdaterHBrikkeTrekk(Brikke, CShort(Svar))
            Else
                OppdaterSBrikkeTrekk(Brikke, CShort(Svar))
            End If
            BeregnAlleBrikker()
        End If
    End Sub

    Private Sub MaskinFlytt()
        Dim Verdi As Double
        Dim Lovlig As Boolean
        Dim T As Byte
        Dim Fra, Til, TrekkL As String
        TrekkL = ""
        lMelding.Text = "Tenker...."
        Update()
        ' Tid1 is reset here, so the charge below covers only the search time, measured before the
        ' move is made while Tur is still the mover.
        Tid1 = My.Computer.Clock.TickCount
        AntTrekkAnal = 0
        AntTrekkQuis = 0
        Break = False
        If bbBrett.Tur = 0 Then
            ' Each side searches with its own remaining time and increment. The returned TrekkL
            ' starts with the four-character move, and T receives the reached depth.
            Verdi = FinnTrekkbbIterativ(bbBrett.Tur, CInt(tbDybden.Text), TrekkL, obTid.Checked, HTid, CDbl(tbHTrekkTid.Text), T, False, 0)
        Else
            Verdi = FinnTrekkbbIterativ(bbBrett.Tur, CInt(tbDybden.Text), TrekkL, obTid.Checked, STid, CDbl(tbSTrekkTid.Text), T, False, 0)
        End If
        Fra = Mid(TrekkL, 1, 2)
        Til = Mid(TrekkL, 3, 2)
        Tid2 = My.Computer.Clock.TickCount
        If bbBrett.Tur = 1 Then
            STid = STid - (Tid2 - Tid1) / 1000 + CDbl(tbSTrekkTid.Text)
            tbSTidIgjen.Text = LagTid(STid)
        Else
            HTid = HTid - (Tid2 - Tid1) / 1000 + CDbl(tbHTrekkTid.Text)
            tbHTidIgjen.Text = LagTid(HTid)
        End If
        If chbVisMaskin.Checked Then VisMaskinTrekk(TrekkL, Verdi, (Tid2 - Tid1) / 1000, T)
        BeregnAlleBrikker()
        Lovlig = Flytt2(S2Rute(Fra), S2Rute(Til), lUflytt)
        BeregnAlleBrikker()
        ' MFlytt is the two square numbers joined as text, not the letter-digit notation.
        MFlytt = S2Rute(Fra) & S2Rute(Til)
        SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Zobrist = bbBrett.Zobrist
        SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Ant += 1
        SlettRuter()
        VisRute(S2Rute(Fra), System.Drawing.Color.ForestGreen)
        VisRute(S2Rute(Til), System.Drawing.Color.ForestGreen)
        TegnbbBrett()
        If bbBrett.Tur = 0 Then tbTur.Text = "Hvit" Else tbTur.Text = "Sort"
        LeggTilTrekk(Fra & Til, bbBrett.Trekk)
        Tid1 = My.Computer.Clock.TickCount
        lMelding.Text = ""
        Update()
    End Sub

    ''' <summary>
    ''' Plays a move already given as square numbers. It charges the mover's clock with the time
    ''' since Tid1, then makes and records the move the same way MaskinFlytt does.
    ''' </summary>
    Private Sub MaskinMotMaskinFlytt(ByVal Fra As Byte, ByVal Til As Byte)
        Dim Lovlig As Boolean
        AntTrekkAnal = 0
        AntTrekkQuis = 0
        Break = False
        Tid2 = My.Computer.Clock.TickCount
        If bbBrett.Tur = 1 Then
            STid = STid - (Tid2 - Tid1) / 1000 + CDbl(tbSTrekkTid.Text)
            tbSTidIgjen.Text = LagTid(STid)
        Else
            HTid = HTid - (Tid2 - Tid1) / 1000 + CDbl(tbHTrekkTid.Text)
            tbHTidIgjen.Text = LagTid(HTid)
        End If
        Lovlig = Flytt2(Fra, Til, lUflytt)
        SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Zobrist = bbBrett.Zobrist
        SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Ant += 1
        SlettRuter()
        VisRute(Fra, System.Drawing.Color.ForestGreen)
        VisRute(Til, System.Drawing.Color.ForestGreen)
        TegnbbBrett()
        If bbBrett.Tur = 0 Then tbTur.Text = "Hvit" Else tbTur.Text = "Sort"
        LeggTilTrekk(Rute2S(Fra) & Rute2S(Til), bbBrett.Trekk)
        Tid1 = My.Computer.Clock.TickCount
        lMelding.Text = ""
        Update()
    End Sub

    ''' <summary>
    ''' Returns True when the game should stop. As a side effect it sets HMatt, SMatt, Patt and
    ''' Seier and writes the result to lMelding.
    ''' </summary>
    Private Function SjekkSlutt() As Boolean
        Dim Ant As Integer
        Dim A As Integer
        Dim B As Integer
        Dim Trekk50 As Boolean
        Dim Burde As Boolean = False
        Dim Ja As Boolean
        Dim I, J As Integer
        Dim HTidTom, STidTom As Boolean
        Dim Svar As String
        HMatt = False
        SMatt = False
        Patt = False
        Ja = False
        Svar = ""
        ' A negative clock means that side has lost on time. Burde then skips the mate search.
        If HTid < 0 Then
            HTidTom = True
            Burde = True
        End If
        If STid < 0 Then
            STidTom = True
            Burde = True
        End If
        BeregnAlleBrikker()
        If Not Burde Then
            If bbBrett.Tur = 0 Then
                Ant = 0
                ' Each generated move of the side to move is tried with Flytt2 and undone,
                ' counting those Flytt2 accepts. Zero accepted moves means mate if in check,
                ' otherwise stalemate.
                For I = 1 To 16
                    For J = 1 To bbBrett.AntTrekk(0, I)
                        B = bbBrett.BrikkePlass(0, I)
                        A = bbBrett.LovligTabell(0, I).Tabell(J)
                        BeregnAlleBrikker()
                        If Flytt2(B, A, lUflytt) Then Ant += 1
                        FlyttTilbake2(lUflytt)
                    Next J
                Next I
                If Ant = 0 Then
                    If bbBrett.Sjakk Then
                        HMatt = True
                    Else
                        Patt = True
                    End If
                End If
            Else
                Ant = 0
                For I = 1 To 16
                    For J = 1 To bbBrett.AntTrekk(1, I)
                        B = bbBrett.BrikkePlass(1, I)
                        A = bbBrett.LovligTabell(1, I).Tabell(J)
                        BeregnAlleBrikker()
                        If Flytt2(B, A, lUflytt) Then Ant += 1
                        FlyttTilbake2(lUflytt)
                    Next J
                Next I
                If Ant = 0 Then
                    If bbBrett.Sjakk Then
                        SMatt = True
                    Else
                        Patt = True
                    End If
                End If
            End If
        End If
        ' Mate reuses the time-loss flags to pick the winner. White mated sets HTidTom, so black
        ' is declared the winner below.
        If Not Burde And HMatt Then
            Burde = True
            HTidTom = True
        End If
        If Not Burde And SMatt Then
            Burde = True
            STidTom = True
        End If
        If Not Burde And Patt Then
            Burde = True
            Svar = " - Patt"
        End If
        'Sjekke 50-trekkregelen eller Trekkgjentakelse
        Trekk50 = False
        ' Threefold repetition is detected when the slot for the current hash holds this hash with
        ' a count of exactly 3.
        If SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Zobrist = bbBrett.Zobrist And SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Ant = 3 Then
            Trekk50 = True
            Svar = " - Trekkgjentakelse"
            Burde = True
        End If
        ' Trekk50 on the board counts half-moves, so more than 99 means 50 full moves by each
        ' side.
        If Not Burde And bbBrett.Trekk50 > 99 Then
            Trekk50 = True
            Svar = " - 50-trekk regel"
            Burde = True
        End If
        'Sjekke insuffisient materiell
        'Konge mot konge
        'K + L eller S
        If bbBrett.Poeng(0) < 15400 And bbBrett.Brikker(0, 1) = 0 And bbBrett.Poeng(1) < 15400 And bbBrett.Brikker(1, 1) = 0 Then
            Burde = True
            Svar = " - For lite materiell"
        End If
        If Burde Then
            'Seier til hvem?
            If STidTom Then
                lMelding.Text = "Seier til hvit"
                Seier = 1
            ElseIf HTidTom Then
                lMelding.Text = "Seier til sort"
                Seier = -1
            Else
                lMelding.Text = "Remis" & Svar
                Seier = 0
            End If
            Ja = True
        End If
        ' Only a time loss, repetition or the 50-move rule offers to continue. Yes clears the
        ' repetition table or refills both clocks, and the game goes on because False is returned.
        If (HTid < 0 Or STid < 0 Or Trekk50) AndAlso MsgBox("Vil du fortsette?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If Trekk50 Then
                ReDim SpilteTrekk(LitenHash)  'Nullstiller tabellen
            Else
                HTid = CDbl(tbHTotTid.Text) * 60
                STid = CDbl(tbSTotTid.Text) * 60
            End If
            Ja = False
        End If
        SjekkSlutt = Ja
    End Function

    Private Sub tbFra_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFra.TextChanged
        ' After two characters, for example "e2", the text is uppercased to "E2" and focus moves
        ' on, so squares can be typed without extra keys.
        If Len(tbFra.Text) = 2 Then
            tbFra.Text = UCase(tbFra.Text)
            tbTil.Select()
        End If
    End Sub


    Private Sub tbTil_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbTil.TextChanged
        If Len(tbTil.Text) = 2 Then
            tbTil.Text = UCase(tbTil.Text)
            cbFlytt.Select()
        End If
    End Sub

    ''' <summary>
    ''' The square name is characters 2 and 3 of the label's name. The first click sets Fra,
    ''' clicking the same square again cancels, and any other square sets Til and submits the move.
    ''' </summary>
    Public Sub RuteKlikk(ByVal ll As Label)
        Break = True
        If tbFra.Text = "" Then
            SlettRuter()
            tbFra.Text = Mid(ll.Name, 2, 2)
            ll.BackColor = System.Drawing.Color.ForestGreen
        Else
            If tbFra.Text = Mid(ll.Name, 2, 2) Then
                SlettRuter()
                tbFra.Text = ""
                tbTil.Text = ""
            Else
                tbTil.Text = Mid(ll.Name, 2, 2)
                SlettRuter()
                VisRute(S2Rute(tbFra.Text), System.Drawing.Color.ForestGreen)
                ll.BackColor = System.Drawing.Color.ForestGreen
                Break = True
                ' The handler is called directly, with dummy arguments, to run the move as if
                ' cbFlytt had been pressed.
                If SpillStartet Then cbFlytt_Click(0, Nothing) Else lMelding.Text = "Spillet er ikke startet"
            End If
        End If
    End Sub

    Public Sub VisMaskinTrekk(ByVal TrekkListe As String, ByVal Verdi As Double, ByVal Tid As Double, Optional ByVal Dybde As Byte = 0)
        tbTid.Text = Format(Tid, "0.00")
        If Not chbKunVerdi.Checked Then
            If chbVis1Trekk.Checked Then
                If Len(TrekkListe) > 0 Then tbLinje.Text = Mid(TrekkListe, 1, 4)
            Else
                'Hente ut verdien fra hashtabellen
                tbLinje.Text = ""
                ' The line comes from the hash table first and falls back to the first four
                ' characters of TrekkListe when that is empty.
                tbLinje.Text = FinnHashLinje()
                If tbLinje.Text = "" And Len(TrekkListe) >= 4 Then tbLinje.Text = Mid(TrekkListe, 1, 4)
                If Not BokFerdig And (chbÅpningsBok.Checked Or xBok) Then tbLinje.Text = tbLinje.Text & " Bok"
                'Viser om det er funnet matt
                If Math.Abs(Verdi) > 29000 And Math.Abs(Verdi) < 31000 Then tbLinje.Text = tbLinje.Text + "Matt"
                'Annen info
                tbDybde.Text = CStr(Dybde)
            End If
        Else
            tbLinje.Text = ""
        End If
        If bbBrett.Tur = 1 Then
            ' The score's sign is flipped when Tur is 1.
            tbVerdi.Text = CStr(-Verdi)
        Else
            tbVerdi.Text = CStr(Verdi)
        End If
        tbAntAnal.Text = CStr(AntTrekkAnal + AntTrekkQuis)
    End Sub

    Public Sub LeggTilTrekk(ByVal Trekk As String, ByVal Nr As Integer)
        ' Nr is a half-move count converted to a move number. Nr 1 gives 1.9995 / 2, which rounds
        ' to 1; Nr 2 gives 1; Nr 3 gives 2.
        lbTrekk.Items.Add(CStr(Math.Round((Nr + 0.999) / 2)) & "   " & Trekk)
    End Sub

    Public Sub SlettTrekk(ByVal Nr As Integer)
        Dim A As Integer
        Dim B As Integer
        B = lbTrekk.Items.Count
        ' Removing at Nr repeatedly drops every item from index Nr to the end, because the list
        ' shifts down after each removal.
        For A = Nr To B - 1
            lbTrekk.Items.RemoveAt(Nr)
        Next A
    End Sub

    Private Sub cbFørste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFørste.Click
        ' This clears the selection first. The selection handler does not reset the board when the
        ' index is -1, so the board is rebuilt here from InitFEN.
        lbTrekk.SelectedIndex = -1
        InitierbbBrett()
        LesFEN(InitFEN)
        If bbBrett.Tur = 0 Then tbTur.Text = "Hvit" Else tbTur.Text = "Sort"
        SlettRuter()
        TegnbbBrett()
    End Sub

    Private Sub cbForrige_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbForrige.Click
        If lbTrekk.Items.Count > 0 Then
            If lbTrekk.SelectedIndex = -1 Then
                ' With nothing selected, stepping back goes to the position before the last move.
                ' With one move this is -1, which clears the selection.
                lbTrekk.SelectedIndex = lbTrekk.Items.Count - 2
            ElseIf lbTrekk.SelectedIndex > 0 Then
                lbTrekk.SelectedIndex = lbTrekk.SelectedIndex - 1
            End If
        End If
    End Sub

    Private Sub cbNeste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNeste.Click
        If lbTrekk.Items.Count > 0 Then
            If lbTrekk.SelectedIndex = -1 Then
                lbTrekk.SelectedIndex = 0
            ElseIf lbTrekk.SelectedIndex < lbTrekk.Items.Count - 1 Then
                lbTrekk.SelectedIndex = lbTrekk.SelectedIndex + 1
            End If
        End If
    End Sub

    Private Sub cbSiste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSiste.Click
        If lbTrekk.Items.Count > 0 Then
            lbTrekk.SelectedIndex = lbTrekk.Items.Count - 1
        End If
    End Sub

    Private Sub lbTrekk_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbTrekk.SelectedIndexChanged

        Dim Til, Fra As Byte
        Dim I As Integer
        Dim Lovlig As Boolean
        Dim LFlytt As UFlyttType
        Dim S As String

        ' Viewing history stops the search and clears SpillStartet, so cbFlytt ignores moves until
        ' a new game is started.
        Break = True
        Do While Not TenkFerdig
        Loop
        SpillStartet = False
        If lbTrekk.SelectedIndex > -1 Then
            InitierbbBrett()
            LesFEN(InitFEN)
        End If
        ' The position is rebuilt by replaying moves 0 through the selected index from InitFEN.
        ' Fra and Til keep the last replayed move, which is highlighted afterwards.
        For I = 0 To lbTrekk.SelectedIndex
            S = lbTrekk.Items(I)
            S = Mid(S, Len(S) - 3, 4)
            Fra = S2Rute(Mid(S, 1, 2))
            Til = S2Rute(Mid(S, 3, 2))
            Lovlig = Flytt2(Fra, Til, LFlytt)
            BeregnAlleBrikker()
        Next I
        If lbTrekk.SelectedIndex > -1 Then
            SlettRuter()
            VisRute(Fra, System.Drawing.Color.ForestGreen)
            VisRute(Til, System.Drawing.Color.ForestGreen)
            TegnbbBrett()
        End If
        If bbBrett.Tur = 0 Then tbTur.Text = "Hvit" Else tbTur.Text = "Sort"
    End Sub

End Class
