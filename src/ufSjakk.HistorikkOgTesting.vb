' Handles the chess form's saved-game history, its debug and test buttons, and the drawing of the
' board. Games are kept in Historikk.Txt as "name|moves" lines. They are loaded into the parallel
' 1-based arrays SpillNavn/SpillTrekk and the combo box, listed as 4-character moves in lbTrekk,
' and appended to when saved. The test buttons read squares from tbFra/tbTil and find the piece
' there by scanning bbBrett.BrikkePlass. They turn a board bitmask into a square list with
' Trekk2Tabell and highlight it with VisRuter. TegnbbBrett first positions the square labels
' through SnuBrett, then clears them, then draws every piece.
Imports Sjakk.Mod_BitBoard
Imports Sjakk.Mod_Funksjoner
Imports Sjakk.Mod_Init
Imports Sjakk.Mod_Spill
Imports Sjakk.Mod_FEN
Imports Sjakk.Mod_Eval
Imports System.IO


Partial Public Class ufSjakk
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Continues play from the move selected in lbTrekk. It stops the search, rebuilds piece data,
    ''' empties the transposition table and deletes the later moves. It then lets the machine move
    ''' if it plays the side to move.
    ''' </summary>
    Private Sub cbFortsett_Click(sender As System.Object, e As System.EventArgs) Handles cbFortsett.Click

        Dim Respons
        Respons = MsgBox("Er du sikker på at du vil fortsette fra valgt posisjon?", MsgBoxStyle.YesNo)
        If Respons = MsgBoxResult.Yes Then

            ' Raises the stop flag before waiting, so the loop below can finish once TenkFerdig
            ' turns True. The loop spins on this thread until then.
            Mod_Funksjoner.Break = True

            Do Until TenkFerdig = True
                'Vent til maskinen er ferdig
            Loop

            BeregnAlleBrikker()
            ' ReDim without Preserve leaves an empty table, so entries from the abandoned line are
            ' not reused.
            ReDim TranspTabell(HashSize)
            lMelding.Text = ""
            Tid1 = My.Computer.Clock.TickCount()

            ' With no selection SelectedIndex is -1, so SlettTrekk receives 0. Selecting the third
            ' entry (index 2) passes 3.
            Dim Linje As Integer = lbTrekk.SelectedIndex

            SlettTrekk(Linje + 1)

            If bbBrett.Tur = 0 Then
                tbTur.Text = "Hvit"
            Else
                tbTur.Text = "Sort"
            End If

            If MaskinSpill(bbBrett.Tur) Then
                MaskinFlytt()
            End If

        End If

        ' The selection is cleared whether or not the user confirmed.
        lbTrekk.SelectedIndex = -1


        If Respons = MsgBoxResult.Yes Then
            SpillStartet = True
        End If

    End Sub


    ''' <summary>
    ''' Moves the square labels for the new orientation, then redraws the pieces on them.
    ''' </summary>
    Private Sub chbSnuddBrett_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbSnuddBrett.CheckedChanged

        SnuBrett()
        TegnbbBrett()

    End Sub

    ''' <summary>
    ''' Fills SpillNavn, SpillTrekk and the combo box from Historikk.Txt in the current directory.
    ''' </summary>
    Private Sub LesHistorikk()

        ' Any error, such as a missing file, is skipped. With nothing read, InStr finds no line
        ' break, AntSpill stays 0 and the combo box gets no items.
        On Error Resume Next

        Dim Fil As String
        Fil = "Historikk.Txt"

        Dim FilTekst As String
        Dim i As Integer
        Dim AntSpill As Integer
        Dim BareSpill() As String = New String(0) {}

        FilTekst = My.Computer.FileSystem.ReadAllText(Fil)

        AntSpill = 0
        Dim PP As Integer


        ' Cuts the text at each CRLF. Text after the last CRLF is dropped, so "A|e2e4" + CRLF +
        ' "B|d2d4" yields only A. Slot 0 of BareSpill is never filled.
        Do While InStr(FilTekst, vbCrLf) > 0
            AntSpill = AntSpill + 1
            ReDim Preserve BareSpill(AntSpill)
            PP = InStr(FilTekst, vbCrLf)
            BareSpill(AntSpill) = Mid(FilTekst, 1, PP - 1)
            FilTekst = Mid(FilTekst, PP + 2)
        Loop

        ' Sized to AntSpill with slot 0 unused, so game i sits at combo index i - 1.
        ReDim SpillNavn(AntSpill)
        ReDim SpillTrekk(AntSpill)

        For i = 1 To AntSpill

            ' Each line is "name|moves", split at the first "|". For example, "Parti|e2e4e7e5"
            ' gives name "Parti" and moves "e2e4e7e5". A line without "|" is a name with no moves,
            ' so the list stays in step with the arrays.
            PP = InStr(BareSpill(i), "|")
            If PP = 0 Then PP = Len(BareSpill(i)) + 1
            SpillNavn(i) = Mid(BareSpill(i), 1, PP - 1)
            SpillTrekk(i) = Mid(BareSpill(i), PP + 1)
            combHistorikk.Items.Add(SpillNavn(i))

        Next

    End Sub

    ''' <summary>
    ''' Lists the chosen game's moves and resets the board to the start position. Combo indices
    ''' start at 0 and the arrays at 1, hence the + 1.
    ''' </summary>
    Private Sub combHistorikk_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles combHistorikk.SelectedIndexChanged

        Dim Spillnr As Integer
        Spillnr = combHistorikk.SelectedIndex + 1

        lbTrekk.Items.Clear()
        Dim i As Integer

        ' Moves are stored as 4 characters each with no separator, so "e2e4e7e5" gives two list
        ' lines.
        For i = 1 To Math.Round(Len(SpillTrekk(Spillnr)) / 4)

            ' Pairs moves under one move number: i = 1 gives Round(0.9995) = 1, i = 2 gives
            ' Round(1.4995) = 1 and i = 3 gives Round(1.9995) = 2. Each line reads like "1
            ' e2e4".
            lbTrekk.Items.Add(Math.Round((i + 0.999) / 2) & "   " & Mid(SpillTrekk(Spillnr), (i - 1) * 4 + 1, 4))

        Next

        lbTrekk.SelectedIndex = -1

        InitierbbBrett()

        InitFEN = "rnbqkbnr/pppppppp/8/8/8/8/PPPPPPPP/RNBQKBNR w KQkq"
        SlettRuter()
        TegnbbBrett()

    End Sub

    ''' <summary>
    ''' Saves the listed moves under a name the user types. It adds the game to the arrays and combo
    ''' box and appends it to Historikk.Txt in the format LesHistorikk reads.
    ''' </summary>
    Private Sub cbLagreSpill_Click(sender As System.Object, e As System.EventArgs) Handles cbLagreSpill.Click

        Dim i As Integer
        Dim Fil As String
        Dim Linjer As String
        Dim Navn As String
        Dim AntTrekk As Integer
        Dim Trekk As String

        Trekk = ""
        Navn = InputBox("Navn på spill")

        For i = 1 To lbTrekk.Items.Count
            Linjer = lbTrekk.Items(i - 1)
            ' Takes the last 4 characters of each list line, the move written by
            ' combHistorikk_SelectedIndexChanged. For example, "1   e2e4" gives "e2e4".
            Trekk = Trekk & Mid(Linjer, Len(Linjer) - 3, 4)
        Next

        AntTrekk = combHistorikk.Items.Count

        ' Preserve keeps earlier games, and the new one lands at combo count + 1, matching the
        ' 1-based layout.
        ReDim Preserve SpillTrekk(AntTrekk + 1)
        ReDim Preserve SpillNavn(AntTrekk + 1)

        SpillNavn(AntTrekk + 1) = Navn
        SpillTrekk(AntTrekk + 1) = Trekk

        combHistorikk.Items.Add(Navn)

        Fil = "Historikk.Txt"

        ' The final True appends, and the trailing CRLF is needed because LesHistorikk drops any
        ' line without one.
        My.Computer.FileSystem.WriteAllText(Fil, Navn & "|" & Trekk & vbCrLf, True)

    End Sub

    Private Sub tbHTotTid_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbHTotTid.TextChanged

        If IsNumeric(tbHTotTid.Text) Then

            ' Stores the box value times 60: 5 gives 300. Non-numeric text leaves HTid unchanged.
            HTid = tbHTotTid.Text * 60
            tbHTidIgjen.Text = LagTid(HTid)

        End If

    End Sub

    Private Sub tbSTotTid_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbSTotTid.TextChanged

        If IsNumeric(tbSTotTid.Text) Then

            ' Same conversion for the other side: 10 gives 600.
            STid = tbSTotTid.Text * 60
            tbSTidIgjen.Text = LagTid(STid)

        End If

    End Sub

    ''' <summary>
    ''' Highlights in green the squares in the Lovlig mask of the piece on tbFra, after recomputing
    ''' that piece's moves.
    ''' </summary>
    Private Sub bbLovlig_Click(sender As System.Object, e As System.EventArgs) Handles bbLovlig.Click

        Dim Linje(40) As Short
        Dim i As Short
        Dim Type As Short
        Dim Brikke As Short
        Dim Farge As Short
        Dim AntTrekk As Byte
        Dim Rute As Short
        Dim j As Short
        Dim Runde As Long

        ' Fills the list with -1 in every slot that Trekk2Tabell leaves unfilled.
        For i = 0 To 40
            Linje(i) = -1
        Next

        TegnbbBrett()

        Rute = S2Rute(tbFra.Text)

        ' Searches both colours' 16 slots for the piece on that square. If none stands there,
        ' Farge and Brikke keep 0.
        For i = 0 To 1
            For j = 1 To 16
                If bbBrett.BrikkePlass(i, j) = Rute Then
                    Farge = i
                    Brikke = j
                End If
            Next
        Next

        Type = bbBrett.BrikkeType(Farge, Brikke)


        If Farge = 0 Then

            ' This loop runs exactly once.
            For Runde = 1 To 1
                OppdaterHBrikkeTrekk(Brikke, Type)
            Next
            Trekk2Tabell(bbBrett.Lovlig(Farge, Brikke), Linje, AntTrekk)
        Else

            For Runde = 1 To 1
                OppdaterSBrikkeTrekk(Brikke, Type)
            Next
            Trekk2Tabell(bbBrett.Lovlig(Farge, Brikke), Linje, AntTrekk)
        End If

        VisRuter(Linje, Color.DarkGreen, AntTrekk)

    End Sub

    ''' <summary>
    ''' Same lookup as bbLovlig_Click, but it shows the Berørte mask in dark red.
    ''' </summary>
    Private Sub bbBerørt_Click(sender As System.Object, e As System.EventArgs) Handles bbBerørt.Click

        Dim Linje(40) As Short
        Dim i As Short
        Dim Type As Short
        Dim Brikke As Short
        Dim Farge As Short
        Dim AntTrekk As Byte
        Dim Rute As Short
        Dim j As Short


        For i = 0 To 40
            Linje(i) = -1
        Next

        TegnbbBrett()

        Rute = S2Rute(tbFra.Text)

        For i = 0 To 1
            For j = 1 To 16
                If bbBrett.BrikkePlass(i, j) = Rute Then
                    Farge = i
                    Brikke = j
                End If
            Next
        Next

        Type = bbBrett.BrikkeType(Farge, Brikke)

        If Farge = 0 Then
            OppdaterHBrikkeTrekk(Brikke, Type)
            Trekk2Tabell(bbBrett.Berørte(Farge, Brikke), Linje, AntTrekk)
        Else

            OppdaterSBrikkeTrekk(Brikke, Type)

            Trekk2Tabell(bbBrett.Berørte(Farge, Brikke), Linje, AntTrekk)
        End If


        VisRuter(Linje, Color.DarkRed, AntTrekk)

    End Sub

    ''' <summary>
    ''' Makes the move typed in tbFra/tbTil. Flytt2 returns False when it refuses the move. lUflytt
    ''' receives the record that bbUFlytt_Click later undoes.
    ''' </summary>
    Private Sub bbFlytt_Click(sender As System.Object, e As System.EventArgs) Handles bbFlytt.Click

        Dim i As Long
        Dim Fra As Byte
        Dim Til As Byte

        Fra = S2Rute(tbFra.Text)
        Til = S2Rute(tbTil.Text)

        For i = 1 To 1
            If Flytt2(Fra, Til, lUflytt) = False Then
                MsgBox("Ulovlig")
            End If
        Next

        If bbBrett.Tur = 0 Then
            tbTur.Text = "Hvit"
        Else
            tbTur.Text = "Sort"
        End If

        SlettbbBrett()
        TegnbbBrett()

        tbFra.Text = ""
        tbTil.Text = ""

    End Sub

    ''' <summary>
    ''' Shows the Truer mask of the piece on tbFra. No move update runs first, so the mask is
    ''' whatever was last computed for that piece.
    ''' </summary>
    Private Sub bbTruer_Click(sender As System.Object, e As System.EventArgs) Handles bbTruer.Click

        Dim Linje(40) As Short
        Dim i As Short
        Dim Brikke As Short
        Dim Farge As Short
        Dim AntTrekk As Byte
        Dim Rute As Short
        Dim j As Short

        For i = 0 To 40
            Linje(i) = -1
        Next

        TegnbbBrett()

        Rute = S2Rute(tbFra.Text)

        For i = 0 To 1
            For j = 1 To 16
                If bbBrett.BrikkePlass(i, j) = Rute Then
                    Farge = i
                    Brikke = j
                End If
            Next
        Next

        Trekk2Tabell(bbBrett.Truer(Farge, Brikke), Linje, AntTrekk)
        Trekk2Tabell(bbBrett.Truer(Farge, Brikke), Linje, AntTrekk)
        VisRuter(Linje, Color.DarkRed, AntTrekk)

    End Sub


    ''' <summary>
    ''' Undoes the single move recorded in lUflytt by bbFlytt_Click, then refreshes the turn label
    ''' and the board.
    ''' </summary>
    Private Sub bbUFlytt_Click(sender As System.Object, e As System.EventArgs) Handles bbUFlytt.Click

        FlyttTilbake2(lUflytt)


        If bbBrett.Tur = 0 Then
            tbTur.Text = "Hvit"
        Else
            tbTur.Text = "Sort"
        End If

        SlettbbBrett()
        TegnbbBrett()


    End Sub

    ''' <summary>
    ''' Treats tbLinje as a 64-bit mask and shows its squares in purple. CULng throws on text that
    ''' is not a number.
    ''' </summary>
    Private Sub bbVisUlong_Click(sender As System.Object, e As System.EventArgs) Handles bbVisUlong.Click

        Dim Linje(50) As Short
        Dim AntTrekk As Byte


        Trekk2Tabell(CULng(tbLinje.Text), Linje, AntTrekk)
        VisRuter(Linje, Color.Purple, AntTrekk)

    End Sub

    Private Sub bbEval_Click(sender As System.Object, e As System.EventArgs) Handles bbEval.Click

        ' When Tur is 1 the box shows Eval's result with the sign flipped.
        If bbBrett.Tur = 0 Then
            tbVerdi.Text = Eval(bbBrett.Tur)
        Else
            tbVerdi.Text = -Eval(bbBrett.Tur)
        End If

    End Sub

    ''' <summary>
    ''' Loads a typed FEN position. Both tables are reallocated empty so entries from the previous
    ''' position are not reused.
    ''' </summary>
    Private Sub bbLesFen_Click(sender As System.Object, e As System.EventArgs) Handles bbLesFen.Click

        Dim FEN As String


        FEN = InputBox("Skriv inn FEN:")

        LesFEN(FEN)

        TegnbbBrett()

        ReDim TranspTabell(HashSize)
        ReDim SpilteTrekk(LitenHash)

        If bbBrett.Tur = 0 Then
            tbTur.Text = "Hvit"
        Else
            tbTur.Text = "Sort"
        End If

    End Sub

    ''' <summary>
    ''' Reallocates all four tables empty at their configured sizes.
    ''' </summary>
    Private Sub bbSlettHash_Click(sender As System.Object, e As System.EventArgs) Handles bbSlettHash.Click

        ReDim TranspTabell(HashSize)
        ReDim TranspTabell2(HashSize)
        ReDim BondeStillinger(BondeHash)
        ReDim SpilteTrekk(LitenHash)


    End Sub

    ''' <summary>
    ''' Plays the moves in tbLinje one by one with a one-second pause between them. Each move is a
    ''' 5-character group: from-square, to-square, separator.
    ''' </summary>
    Private Sub bbFlyttAlle_Click(sender As System.Object, e As System.EventArgs) Handles bbFlyttAlle.Click

        Dim i As Byte
        Dim Fra As Byte
        Dim Til As Byte
        Dim j As ULong
        Dim AntFlyttet As Byte
        Const FlyttDelay As ULong = 1000

        ' Len / 5 is rounded when converted to a Byte bound, so "e2e4 e7e5" (length 9, 1.8) still
        ' gives 2 groups.
        For i = 1 To Len(tbLinje.Text) / 5

            ' Groups whose to-part is "tt" are skipped.
            If Mid(tbLinje.Text, (i - 1) * 5 + 3, 2) <> "tt" Then

                Fra = S2Rute(Mid(tbLinje.Text, (i - 1) * 5 + 1, 2))
                Til = S2Rute(Mid(tbLinje.Text, (i - 1) * 5 + 3, 2))

                BeregnAlleBrikker()

                ' Illegal moves are skipped silently. Only played moves get an undo record,
                ' starting at index 1.
                If LovligTrekk(bbBrett, Fra, Til) = True Then


                    AntFlyttet = AntFlyttet + 1
                    Flytt2(Fra, Til, lUflyttAlle(AntFlyttet))
                    BeregnAlleBrikker()

                    j = My.Computer.Clock.TickCount

                    ' Paints before the busy wait, because the wait loop never yields to the
                    ' message queue.
                    TegnbbBrett()
                    Me.Refresh()
                    Application.DoEvents()

                    ' TickCount is in milliseconds, so the wait lasts 1000 ms.
                    Do Until My.Computer.Clock.TickCount - j >= FlyttDelay
                        ' Vent
                    Loop


                End If

            End If

        Next

        ' Saves the count that bbUflyttAlle_Click steps back through.
        AntUflyttAlle = AntFlyttet

    End Sub

    ''' <summary>
    ''' Undoes newest first, because each record restores the position that existed just before its
    ''' move.
    ''' </summary>
    Private Sub bbUflyttAlle_Click(sender As System.Object, e As System.EventArgs) Handles bbUflyttAlle.Click

        Dim i As Integer

        For i = AntUflyttAlle To 1 Step -1
            FlyttTilbake2(lUflyttAlle(i))
        Next

        TegnbbBrett()
        Me.Refresh()

    End Sub


    Private Sub chbÅpningsBok_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbÅpningsBok.CheckedChanged


        ' Refuses the opening-book option when Openings.txt is missing from the current directory.
        ' Unchecking raises this handler again, and the unchecked path does nothing.
        If chbÅpningsBok.Checked = True Then

            If File.Exists("Openings.txt") = False Then
                MsgBox("Du har ikke lastet ned åpningsboken, og kan ikke bruke dette valget")
                chbÅpningsBok.Checked = False
            End If


        End If

    End Sub

    ''' <summary>
    ''' Times 50,000,000 calls of HoldeIgjenKonge, shows the elapsed milliseconds and resets both
    ''' move counters.
    ''' </summary>
    Private Sub cbBreak_Click(sender As System.Object, e As System.EventArgs) Handles cbBreak.Click

        Dim T1 As Double
        Dim T2 As Double

        T1 = My.Computer.Clock.TickCount
        Dim i As Long
        Dim hh As Integer

        For i = 1 To 50000000
            hh = HoldeIgjenKonge()

        Next

        T2 = My.Computer.Clock.TickCount

        MsgBox(T2 - T1)

        AntTrekkAnal = 0
        AntTrekkQuis = 0

    End Sub

    Private Sub chbMaskinHvit_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbMaskinHvit.CheckedChanged
        ' Index 0 is White and 1 is Black, the same convention as bbBrett.Tur.
        MaskinSpill(0) = chbMaskinHvit.Checked
    End Sub

    Private Sub chbMaskinSort_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbMaskinSort.CheckedChanged
        MaskinSpill(1) = chbMaskinSort.Checked
    End Sub

    ''' <summary>
    ''' Shows the exchange value for the move in tbFra/tbTil together with the milliseconds one SEE
    ''' call took. It then writes SEE's value again into tbLinje.
    ''' </summary>
    Private Sub cbSEE_Click(sender As System.Object, e As System.EventArgs) Handles cbSEE.Click

        If tbFra.Text = "" Then
            ' An empty from box gives the exchange on the piece standing on Til.
            MsgBox(SEERute(S2Rute(tbTil.Text)))
        Else

            Dim i As Long
            Dim Fra As Byte
            Dim Til As Byte
            Dim Verdi As Integer
            Dim t As Double

            Fra = S2Rute(tbFra.Text)
            Til = S2Rute(tbTil.Text)
            t = My.Computer.Clock.TickCount

            For i = 1 To 1
                Verdi = SEE(Fra, Til)
            Next
            MsgBox(Verdi & " " & My.Computer.Clock.TickCount - t)

            tbLinje.Text = SEE(S2Rute(tbFra.Text), S2Rute(tbTil.Text))
        End If

    End Sub

    ''' <summary>
    ''' Setting both boxes to 999 raises their TextChanged handlers, which set HTid and STid to 999
    ''' × 60 = 59940.
    ''' </summary>
    Private Sub obFastDybde_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles obFastDybde.CheckedChanged

        If obFastDybde.Checked = True Then
            tbSTotTid.Text = 999
            tbHTotTid.Text = 999
        End If

    End Sub

    ''' <summary>
    ''' Resizes both transposition tables from the number in the box. For example, 36 gives
    ''' 36,000,000 / 18 = 2,000,000 slots, and 0 gives 1.
    ''' </summary>
    Private Sub tbHashSize_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbHashSize.TextChanged

        If IsNumeric(tbHashSize.Text) = True Then

            If tbHashSize.Text = 0 Then
                HashSize = 1
            Else
                HashSize = (tbHashSize.Text * 1000 ^ 2) / 18
            End If
            ' Preserve keeps entries below the new bound, and shrinking drops the rest. Both tables
            ' keep the same size, as Load gives them.
            ReDim Preserve TranspTabell(HashSize)
            ReDim Preserve TranspTabell2(HashSize)

        End If

    End Sub


    ''' <summary>
    ''' Typing a depth switches to fixed-depth mode. Checking obFastDybde in turn raises
    ''' obFastDybde_CheckedChanged.
    ''' </summary>
    Private Sub tbDybden_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbDybden.TextChanged
        obFastDybde.Checked = True
        obTid.Checked = False
    End Sub

    ''' <summary>
    ''' Uses the button's own caption as the state. Expanding sets the taller height only when
    ''' chbAvansert is checked, and collapsing always restores 525 × 548.
    ''' </summary>
    Private Sub cbAlternativer_Click(sender As System.Object, e As System.EventArgs) Handles cbAlternativer.Click

        If cbAlternativer.Text = "Vis alternativer" Then

            cbAlternativer.Text = "Skjul alternativer"
            Me.Width = 900

            If chbAvansert.Checked = True Then
                Me.Height = 732
            End If


        Else

            cbAlternativer.Text = "Vis alternativer"
            Me.Width = 525
            Me.Height = 548

        End If

    End Sub

    ''' <summary>
    ''' Positions the labels for the current orientation, blanks them and draws every piece whose
    ''' BrikkePlass is not 64. Pieces with the value 64 are skipped.
    ''' </summary>
    Public Sub TegnbbBrett()

        SnuBrett()
        SlettbbBrett()

        For i As Short = 0 To 1
            For j As Short = 1 To 16
                If bbBrett.BrikkePlass(i, j) <> 64 Then
                    Dim Rute As Label
                    Dim RuteNavn As String = Rute2S(bbBrett.BrikkePlass(i, j))
                    Dim BrikkeNavn As String = Type2S(bbBrett.BrikkeType(i, j))
                    Rute = FinnRute(RuteNavn)
                    SetBilde(Rute, i, BrikkeNavn)
                End If
            Next
        Next

        ' Flipped, the coordinate labels run in reverse: lx1 shows H and ly1 shows 8.
        If chbSnuddBrett.Checked Then
            lx8.Text = "A"
            lx7.Text = "B"
            lx6.Text = "C"
            lx5.Text = "D"
            lx4.Text = "E"
            lx3.Text = "F"
            lx2.Text = "G"
            lx1.Text = "H"
            ly8.Text = "1"
            ly7.Text = "2"
            ly6.Text = "3"
            ly5.Text = "4"
            ly4.Text = "5"
            ly3.Text = "6"
            ly2.Text = "7"
            ly1.Text = "8"
        Else
            lx1.Text = "A"
            lx2.Text = "B"
            lx3.Text = "C"
            lx4.Text = "D"
            lx5.Text = "E"
            lx6.Text = "F"
            lx7.Text = "G"
            lx8.Text = "H"
            ly1.Text = "1"
            ly2.Text = "2"
            ly3.Text = "3"
            ly4.Text = "4"
            ly5.Text = "5"
            ly6.Text = "6"
            ly7.Text = "7"
            ly8.Text = "8"
        End If

    End Sub

    ''' <summary>
    ''' Blanks all 64 square labels by passing colour 0 and an empty piece name.
    ''' </summary>
    Private Sub SlettbbBrett()

        SetBilde(lA1, 0, "")
        SetBilde(lB1, 0, "")
        SetBilde(lC1, 0, "")
        SetBilde(lD1, 0, "")
        SetBilde(lE1, 0, "")
        SetBilde(lF1, 0, "")
        SetBilde(lG1, 0, "")
        SetBilde(lH1, 0, "")
        SetBilde(lA2, 0, "")
        SetBilde(lB2, 0, "")
        SetBilde(lC2, 0, "")
        SetBilde(lD2, 0, "")
        SetBilde(lE2, 0, "")
        SetBilde(lF2, 0, "")
        SetBilde(lG2, 0, "")
        SetBilde(lH2, 0, "")
        SetBilde(lA3, 0, "")
        SetBilde(lB3, 0, "")
        SetBilde(lC3, 0, "")
        SetBilde(lD3, 0, "")
        SetBilde(lE3, 0, "")
        SetBilde(lF3, 0, "")
        SetBilde(lG3, 0, "")
        SetBilde(lH3, 0, "")
        SetBilde(lA4, 0, "")
        SetBilde(lB4, 0, "")
        SetBilde(lC4, 0, "")
        SetBilde(lD4, 0, "")
        SetBilde(lE4, 0, "")
        SetBilde(lF4, 0, "")
        SetBilde(lG4, 0, "")
        SetBilde(lH4, 0, "")
        SetBilde(lA5, 0, "")
        SetBilde(lB5, 0, "")
        SetBilde(lC5, 0, "")
        SetBilde(lD5, 0, "")
        SetBilde(lE5, 0, "")
        SetBilde(lF5, 0, "")
        SetBilde(lG5, 0, "")
        SetBilde(lH5, 0, "")
        SetBilde(lA6, 0, "")
        SetBilde(lB6, 0, "")
        SetBilde(lC6, 0, "")
        SetBilde(lD6, 0, "")
        SetBilde(lE6, 0, "")
        SetBilde(lF6, 0, "")
        SetBilde(lG6, 0, "")
        SetBilde(lH6, 0, "")
        SetBilde(lA7, 0, "")
        SetBilde(lB7, 0, "")
        SetBilde(lC7, 0, "")
        SetBilde(lD7, 0, "")
        SetBilde(lE7, 0, "")
        SetBilde(lF7, 0, "")
        SetBilde(lG7, 0, "")
        SetBilde(lH7, 0, "")
        SetBilde(lA8, 0, "")
        SetBilde(lB8, 0, "")
        SetBilde(lC8, 0, "")
        SetBilde(lD8, 0, "")
        SetBilde(lE8, 0, "")
        SetBilde(lF8, 0, "")
        SetBilde(lG8, 0, "")
        SetBilde(lH8, 0, "")

    End Sub

    ''' <summary>
    ''' Moves each square label to its spot on the screen. Steps are 45 px, or 60 × 55 px when the
    ''' primary screen is 1920 wide.
    ''' </summary>
    Public Sub SnuBrett()

        Dim i As Integer
        Dim j As Integer
        Dim Rute As Label
        Dim Punkt As Point
        Dim RuteNavn As String
        Dim PosX As Integer
        Dim PosY As Integer

        If chbSnuddBrett.Checked Then

            For i = 1 To 8
                For j = 1 To 8
                    RuteNavn = LagTrekk(i, j)
                    Rute = FinnRute(RuteNavn)

                    If Screen.PrimaryScreen.Bounds.Width <> 1920 Then
                        ' Flipping mirrors both axes. On a non-1920 screen (1, 1) goes to X 345, Y
                        ' 10 instead of X 30, Y 325.
                        PosX = (8 - i) * 45 + 30
                        PosY = (j - 1) * 45 + 10
                    Else
                        PosX = (8 - i) * 60 + 35
                        PosY = (j - 1) * 55 + 10
                    End If

                    Punkt.X = PosX
                    Punkt.Y = PosY
                    Rute.Location = Punkt
                Next
            Next

        Else

            For i = 1 To 8
                For j = 1 To 8
                    RuteNavn = LagTrekk(i, j)
                    Rute = FinnRute(RuteNavn)

                    If Screen.PrimaryScreen.Bounds.Width <> 1920 Then
                        ' Unflipped, the row with j = 8 sits at the top: (1, 1) gives X 30, Y 7 ×
                        ' 45 + 10 = 325.
                        PosX = (i - 1) * 45 + 30
                        PosY = (8 - j) * 45 + 10
                    Else
                        PosX = (i - 1) * 60 + 35
                        PosY = (8 - j) * 55 + 10
                    End If

                    Punkt.X = PosX
                    Punkt.Y = PosY
                    Rute.Location = Punkt
                Next
            Next

        End If

    End Sub


End Class
