''' <summary>
''' Searches a chess position with recursive negamax alpha-beta and keeps one bitboard position in
''' step by making and unmaking moves on it. FinnTrekkbb2 first probes the shared transposition
''' table and hands the leaves to Quis. It then tries a null move and scores and sorts the generated
''' moves. For each move it calls Flytt2, searches the child with the window negated and calls
''' FlyttTilbake2 before trying the next. Flytt2 updates bitboards, rotated occupancy boards,
''' Zobrist keys, castling and en passant state, reports legality and saves an undo record that
''' FlyttTilbake2 consumes. Module-level tables carry state across calls: TranspTabell, killer and
''' history counters, SubTre and the node count. The global Break flag, set from the clock, unwinds
''' the whole search.
''' </summary>
Module Mod_Backup

    ''' <summary>
    ''' Returns the score of lBrett for side Farge within window a..b, searched to Dybde plies
    ''' (fractional extensions allowed), and passes the best move back in BFra/BTil. On entry
    ''' BFra/BTil hold the previous iteration's best move for ordering. RDybde is the distance from
    ''' the root and indexes the killer, history and path tables. OK0 allows a null move, and
    ''' lSlagtrekk and InnRute tell whether the parent move captured and where it landed. 64 in
    ''' BFra/BTil means no move; 64 and 65 in BFra also mark mate and stalemate.
    ''' </summary>
    Public Function FinnTrekkbb2(ByRef BFra As Byte, ByRef BTil As Byte, ByVal OK0 As Boolean, ByVal Farge As Integer, ByVal lBrett As bbBrettType, ByVal Dybde As Single, ByVal MaxDybde As Integer, ByVal TidlTrekk() As ULong, Optional ByVal a As Integer = -31000, Optional ByVal b As Integer = 31000, Optional ByVal InnRute As Byte = 64, Optional ByVal lSlagtrekk As Boolean = False, Optional ByVal VarSjakk1 As Boolean = False, Optional ByVal VarSjakk2 As Boolean = False, Optional ByVal RDybde As Byte = 0, Optional ByVal Multi As Boolean = False) As Integer
        Dim t1 As Boolean
        Dim x As Byte
        Dim y As Byte
        Dim FlyttInfo As UFlyttType
        Dim lSVerdi As Byte
        Dim Fra As Byte
        Dim Til As Byte
        Dim NyFra As Byte
        Dim NyTil As Byte
        Dim lVerdi1 As Integer
        Dim lv As Integer
        Dim Hashnummer As ULong
        Dim Teller As Byte
        Dim Teller1 As Byte
        Dim Teller2 As Integer
        Dim AntLovlige As Byte
        Dim Ant1 As Integer
        Dim Ant2 As Integer
        Dim bbFra(90) As Byte
        Dim bbTil(90) As Byte
        Dim FPoeng As Single
        Dim TidlForste As Integer
        Dim MattSann As Boolean
        Dim lsjakk As Boolean
        Dim lZobrist As ULong
        Dim ByttATillat As Boolean
        Dim ByttB As Boolean
        Dim Ekte As Boolean
        Dim Sav As Integer
        Dim FraH As Byte
        Dim TilH As Byte
        Dim SFraTrekk(90) As Byte
        Dim BSort1(90) As Boolean
        Dim STilTrekk(90) As Byte
        Dim lTidlTrekk(50) As ULong
        Dim SVerdi(90) As Integer

        lv = -9999
        lVerdi1 = -31500
        ' Table slot taken as the key's remainder by HashSize; different keys can share a slot, so
        ' every probe also compares the stored Zobrist.
        Hashnummer = lBrett.Zobrist Mod HashSize

        'Transpositions tabell:
        If TranspTabell(Hashnummer).Zobrist = lBrett.Zobrist And Dybde <= TranspTabell(Hashnummer).Dybde And RDybde > 1 Then
            ' An entry is used only when keys match, it was searched at least as deep, and RDybde
            ' > 1, so the root and its direct replies are always searched. An exact entry (type 1)
            ' returns only if its value lies inside a..b: with a = 0 and b = 100, a stored 40
            ' returns 40 with its move, a stored 150 does not.
            If TranspTabell(Hashnummer).Type = 1 And TranspTabell(Hashnummer).Verdi >= a And TranspTabell(Hashnummer).Verdi <= b Then
                lv = TranspTabell(Hashnummer).Verdi
                BFra = TranspTabell(Hashnummer).Fra
                BTil = TranspTabell(Hashnummer).Til
                GoTo ReturnA
            End If
            ' Type 2 is an upper bound: a stored 30 with a = 50 proves this node cannot beat a, so
            ' it returns 30 as a fail-low.
            If TranspTabell(Hashnummer).Type = 2 And TranspTabell(Hashnummer).Verdi <= a Then
                lv = TranspTabell(Hashnummer).Verdi
                BFra = TranspTabell(Hashnummer).Fra
                BTil = TranspTabell(Hashnummer).Til
                GoTo ReturnA
            End If
            ' Type 3 is a lower bound: a stored 120 with b = 100 already reaches b, so the node
            ' fails high without searching.
            If TranspTabell(Hashnummer).Type = 3 And TranspTabell(Hashnummer).Verdi >= b Then
                lv = TranspTabell(Hashnummer).Verdi
                BFra = TranspTabell(Hashnummer).Fra
                BTil = TranspTabell(Hashnummer).Til
                GoTo ReturnA
            End If
        End If

        'Kalle QSearch
        If Dybde < 0.5 Or RDybde = 49 Then
            ' Below half a ply the capture search Quis takes over. RDybde 49 also stops here,
            ' which keeps the later write to lTidlTrekk(RDybde + 1) within its upper index of 50.
            lv = Quis(16, Farge, lBrett, a, b, BFra, BTil)
            GoTo ReturnA
        End If

        lSVerdi = 2

        ' Fra/Til keep the move the caller passed in, used below to rank the previous iteration's
        ' move, so BFra/BTil are free to receive results.
        Fra = BFra
        Til = BTil
        ' Check state of the side to move here; it blocks the null move and the futility tests,
        ' and is reused later for each child's check state.
        lsjakk = lBrett.Sjakk

        'FutileMove-pruning:

        If False And Dybde = 1 And lsjakk = False And lSlagtrekk = False Then
            Sav = Eval(lBrett, Farge)
            If Sav + 151 < a Then
                lv = Sav
                GoTo ReturnA
            End If
        End If
        If False And Dybde = 2 And lsjakk = False And lSlagtrekk = False Then
            Sav = Eval(lBrett, Farge)
            If Sav + 301 < a Then
                lv = Sav
                GoTo ReturnA
            End If
        End If
        If False And Dybde = 3 And lsjakk = False And lSlagtrekk = False Then
            Sav = Eval(lBrett, Farge)
            If Sav + 501 < a Then
                lv = Sav
                GoTo ReturnA
            End If
        End If

        '**************
        ' Null Move
        '**************
        BFra = 64
        ' Both 64 means no move yet, so a null-move cutoff reports no move.
        BTil = 64
        ' The null move needs both Poeng values above 16250, no en passant file, the caller's
        ' permission, depth above Tre and no check. Children from the move loop pass True for OK0,
        ' but the null-move child passes False, so two null moves never follow each other.
        If lBrett.Poeng(0) > 16250 And lBrett.Poeng(1) > 16250 And lBrett.Pessent = 0 And OK0 = True And Dybde > Tre And lsjakk = False Then
            ' Passing the turn flips the same key bit Flytt2 flips on every move, so the child key
            ' differs from this node's only in the side to move; turn and key are restored right
            ' after the call.
            lBrett.Zobrist = (lBrett.Zobrist Xor 1UL)
            lBrett.Tur = ByttFarge(lBrett.Tur)
            Dim R As Byte
            If Dybde > 7 Then
                R = 2
            Else
                R = 2
            End If
            ' Zero-width window (-b, -b + 1) at Dybde - 1 - R tells only whether the score reaches
            ' b; Dybde 6 gives a child depth of 3.
            lVerdi1 = -FinnTrekkbb2(x, y, False, ByttFarge(Farge), lBrett, Dybde - 1 - R, MaxDybde, TidlTrekk, -b, -b + 1, 64, False, False, False, RDybde + 1)
            lBrett.Tur = ByttFarge(lBrett.Tur)
            lBrett.Zobrist = (lBrett.Zobrist Xor 1UL)
            ' If even passing scores at least b, the node returns b without generating moves.
            If lVerdi1 >= b Then
                lv = b
                GoTo ReturnA
            End If
        End If

        ' 64 is no move, until a move beats a. The null-move search above left its own move in x, y.
        x = 64 : y = 64
        ' Teller counts unscored moves kept in bbFra/bbTil; Teller1 counts scored moves kept in
        ' SFraTrekk/STilTrekk/SVerdi.
        Teller = 0
        Teller1 = 0
        Dim TFra As Byte
        Dim TTil As Byte
        ' The table move is used for ordering whenever the key matches, even from entries too
        ' shallow for a cutoff and from type 4 entries, which the probe above never returns.
        If lBrett.Zobrist = TranspTabell(Hashnummer).Zobrist Then
            TFra = TranspTabell(Hashnummer).Fra
            TTil = TranspTabell(Hashnummer).Til
        Else
            TFra = 64 : TTil = 64
        End If

        'Skal det genereres trekk?
        For Ant1 = 1 To 16
            ' For each of 16 piece numbers, BrikkePlass gives the start square and AntTrekk how
            ' many targets LovligTabell lists. Flytt2 decides legality later, so a listed move can
            ' still be rejected.
            For Ant2 = 1 To lBrett.AntTrekk(Farge, Ant1)
                NyFra = lBrett.BrikkePlass(Farge, Ant1)
                NyTil = lBrett.LovligTabell(Farge, Ant1).Tabell(Ant2)
                ' At the root with Multi set, moves at indices 1 to AktivMulti - 1 of nFra/nTil
                ' are left out of the search. Those from AktivMulti to AntMulti score 9000 + (10 -
                ' index) * 100, so with AktivMulti 2, index 1 is skipped and index 3 scores 9700.
                If Multi And RDybde = 0 Then
                    For Teller2 = 1 To AktivMulti - 1
                        If NyFra = nFra(Teller2) And NyTil = nTil(Teller2) Then
                            GoTo Eoq
                        End If
                    Next
                    For Teller2 = AktivMulti To AntMulti
                        If NyFra = nFra(Teller2) And NyTil = nTil(Teller2) Then
                            Teller1 += 1
                            SVerdi(Teller1) = 9000 + (10 - Teller2) * 100
                            SFraTrekk(Teller1) = NyFra
                            STilTrekk(Teller1) = NyTil
                            BSort1(Teller1) = True
                            GoTo Eoq
                        End If
                    Next
                End If
                ' Ranking ladder, tested in this order: table move 10000, previous iteration's
                ' move 9990, root node share, captures at SEE + 7950, killers 8001 down to 7984,
                ' history from 2000, history killers from 1. Moves matching nothing stay unscored.
                If NyFra = TFra And NyTil = TTil Then    'Trekket fra Transpisjonstablellen
                    Teller1 += 1
                    SVerdi(Teller1) = 10000
                    SFraTrekk(Teller1) = NyFra
                    STilTrekk(Teller1) = NyTil
                    BSort1(Teller1) = True
                ElseIf NyFra = Fra And NyTil = Til Then    'Trekket fra forrige iterasjon
                    ' Fra/Til is the move the caller passed in BFra/BTil.
                    Teller1 += 1
                    SVerdi(Teller1) = 9990
                    SFraTrekk(Teller1) = NyFra
                    STilTrekk(Teller1) = NyTil
                    BSort1(Teller1) = True
                ElseIf RDybde = 0 AndAlso SubTre(NyFra, NyTil) > 0 Then
                    Teller1 += 1
                    ' At the root, the move's node count from the last root search, in thousandths
                    ' of the running AntTrekkAnal total, is its score: 30000 of 300000 gives 100.
                    ' Such moves skip the capture and killer tests.
                    SVerdi(Teller1) = CInt(SubTre(NyFra, NyTil) * 1000 / AntTrekkAnal)
                    SFraTrekk(Teller1) = NyFra
                    STilTrekk(Teller1) = NyTil
                Else
                    ' A target that is neither empty (2) nor own colour holds an enemy piece. A
                    ' SEE of 200 scores 8150 and outranks the killers, while -40 scores 7910 and
                    ' falls below them. Captures with SEE of -50 or lower are ranked by the killer
                    ' and history tests like quiet moves.
                    If lBrett.RuteFarge(NyTil) <> 2 And lBrett.RuteFarge(NyTil) <> Farge Then
                        Sav = SEE(lBrett, NyFra, NyTil, 64)
                        If Sav > -50 Then
                            Teller1 += 1
                            SVerdi(Teller1) = Sav + 7950
                            SFraTrekk(Teller1) = NyFra
                            STilTrekk(Teller1) = NyTil
                            If Sav > 50 Then
                                BSort1(Teller1) = True
                            End If
                            GoTo Eoq
                        End If
                    End If
                    ' The two killer slots at this ply score 8001 and 8000, the two at RDybde + 2
                    ' (same side to move, two plies deeper) 7991 and 7990, then the MaxKillerFra2
                    ' pair 7985 and 7984.
                    If NyFra = MaxKillerFra(RDybde, 1) And NyTil = MaxKillerTil(RDybde, 1) Then
                        Teller1 += 1
                        SVerdi(Teller1) = 8001
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    ElseIf NyFra = MaxKillerFra(RDybde, 2) And NyTil = MaxKillerTil(RDybde, 2) Then
                        Teller1 += 1
                        SVerdi(Teller1) = 8000
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    ElseIf NyFra = MaxKillerFra(RDybde + 2, 1) And NyTil = MaxKillerTil(RDybde + 2, 1) Then
                        Teller1 += 1
                        SVerdi(Teller1) = 7991
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    ElseIf NyFra = MaxKillerFra(RDybde + 2, 2) And NyTil = MaxKillerTil(RDybde + 2, 2) Then
                        Teller1 += 1
                        SVerdi(Teller1) = 7990
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    ElseIf NyFra = MaxKillerFra2(RDybde, 1) And NyTil = MaxKillerTil2(RDybde, 1) Then
                        Teller1 += 1
                        SVerdi(Teller1) = 7985
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    ElseIf NyFra = MaxKillerFra2(RDybde, 2) And NyTil = MaxKillerTil2(RDybde, 2) Then
                        Teller1 += 1
                        SVerdi(Teller1) = 7984
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    ElseIf HistHeur(NyFra, NyTil) / (HistHeur(0, 0) + 1) > 0 Then
                        ' HistHeur(0, 0) rises together with each cell and serves as their total.
                        ' The score is 2000 plus the cell's share in thousandths: 50 of 500 gives
                        ' 2100. The test divides by total + 1 so a zero total cannot divide by
                        ' zero.
                        Teller1 += 1
                        SVerdi(Teller1) = CInt(HistHeur(NyFra, NyTil) / HistHeur(0, 0) * 1000) + 2000
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    ElseIf HistKiller(RDybde, NyFra, NyTil) / (HistKiller(RDybde, 0, 0) + 1) > 0 Then
                        Teller1 += 1
                        ' Same share over the per-ply HistKiller counts but offset by 1 instead of
                        ' 2000, so these rank below the HistHeur group: 3 of 12 gives 251.
                        SVerdi(Teller1) = CInt(HistKiller(RDybde, NyFra, NyTil) / HistKiller(RDybde, 0, 0) * 1000) + 1
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    ElseIf False And GodeTrekk(RDybde, NyFra, NyTil) <> 0 Then
                        Teller1 += 1
                        SVerdi(Teller1) = GodeTrekk(RDybde, NyFra, NyTil) - 5500
                        SFraTrekk(Teller1) = NyFra
                        STilTrekk(Teller1) = NyTil
                    Else
                        ' Unscored moves keep generation order and are searched after every scored
                        ' move.
                        Teller += 1
                        bbFra(Teller) = NyFra
                        bbTil(Teller) = NyTil
                    End If
                End If
Eoq:
            Next Ant2
        Next Ant1

        '*Blir trekk fra/til bordet sortert*
        If Teller1 > 1 Then
            ' BBSort2 orders the first Teller1 entries by SVerdi; a single scored move needs no
            ' sort.
            BBSort2(SFraTrekk, STilTrekk, SVerdi, Teller1)
        End If

        ' Unscored moves are copied behind the Teller1 sorted ones, so the search list runs from 1
        ' to Teller1 + Teller.
        For Ant1 = 1 To Teller
            SFraTrekk(Teller1 + Ant1) = bbFra(Ant1)
            STilTrekk(Teller1 + Ant1) = bbTil(Ant1)
        Next
        AntLovlige = 0

        MattSann = False

        Ekte = False
        FPoeng = 0
        t1 = False

        ' lTidlTrekk carries one position key per ply from the root. Slot RDybde + 1 is filled
        ' with each child key before the child search, so the child sees the whole path.
        For Ant1 = 1 To RDybde
            lTidlTrekk(Ant1) = TidlTrekk(Ant1)
        Next
        ' Hashnummer is reused below for each child position, so this node's own table slot is kept here
        ' for the cutoff write and the final write.
        lZobrist = Hashnummer
        TidlForste = b

        For Ant1 = 1 To Teller1 + Teller
            ' Progress shows only for the root and its children, only when MaxDybde is above 6 and
            ' the form's checkbox is ticked. It shows depth, move number out of total, and the
            ' move through Rute2S.
            If RDybde <= 1 And MaxDybde > 6 And ufSjakk.chbVisMaskin.Checked Then
                If RDybde = 0 Then
                    ufSjakk.tbDybdeTmp.Text = CStr(MaxDybde) & " - " & CStr(Ant1) & "/" & CStr(Teller1 + Teller) & " " & Rute2S(SFraTrekk(Ant1)) & Rute2S(STilTrekk(Ant1))
                    ufSjakk.tbDybdeTmp.Refresh()
                    ' DoEvents lets the form handle pending messages while the search runs.
                    System.Windows.Forms.Application.DoEvents()
                Else
                    ufSjakk.tbDybdeTmp2.Text = CStr(MaxDybde - 1) & " - " & CStr(Ant1) & "/" & CStr(Teller1 + Teller) & " " & Rute2S(SFraTrekk(Ant1)) & Rute2S(STilTrekk(Ant1))
                    ufSjakk.tbDybdeTmp2.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If

            FraH = SFraTrekk(Ant1)
            TilH = STilTrekk(Ant1)

            ByttATillat = False
            ByttB = False
            ' lVerdi1 holds the last child score. Its start of -31500 makes sure the first move
            ' is searched. Once a child reaches b, every later move goes to the Else branch, which
            ' stores a lower bound once.
            If lVerdi1 < b Then
                ' ByttATillat marks a capture (target not empty). Captures are never reduced
                ' below, and they count for the recapture extension.
                If lBrett.RuteFarge(TilH) <> 2 Then
                    ByttATillat = True
                End If
                If ByttATillat = True Then
                    ' ByttB is set when the capturer's Brikkepoeng is more than 50 below its
                    ' victim's, e.g. 100 taking 300 gives -200. Such captures earn no
                    ' history-killer credit.
                    If Brikkepoeng(lBrett.BrikkeType(Farge, lBrett.RuteBrikkeNr(FraH))) - (Brikkepoeng(lBrett.BrikkeType(ByttFarge(Farge), lBrett.RuteBrikkeNr(TilH)))) < -50 Then
                        ByttB = True
                    End If
                End If
                FPoeng = 0
                ' Flytt2 changes lBrett in place and returns False when a test on the mover's own
                ' king fails. Such moves are neither counted nor searched, but they are still
                ' undone below.
                If Flytt2(lBrett, FraH, TilH, FlyttInfo) Then
                    lTidlTrekk(RDybde + 1) = lBrett.Zobrist
                    ' AntTrekkAnal counts every legal move played in the whole search, and the
                    ' root SubTre figures are differences of it. AntLovlige counts legal moves
                    ' here to tell mate and stalemate from a normal result.
                    AntTrekkAnal += 1
                    AntLovlige += 1

                    BFra = &H40
                    BTil = &H40
                    ' Hashnummer now indexes the child's slot, used by the type 4 writes below.
                    Hashnummer = lBrett.Zobrist Mod HashSize
                    Ekte = False
                    ' Slots 1 to RDybde hold the positions before this child, so a match is a
                    ' repetition on the path. The child's own slot, RDybde + 1, is not checked.
                    For Ant2 = 1 To RDybde
                        If lBrett.Zobrist = lTidlTrekk(Ant2) Then
                            Ekte = True
                        End If
                    Next
                    ' A repeat on the path, or a key found in SpilteTrekk at its LitenHash slot,
                    ' scores 0 without a search and leaves BFra/BTil at 64.
                    If Ekte Or SpilteTrekk(CInt(lBrett.Zobrist Mod LitenHash)).Zobrist = lBrett.Zobrist Then
                        lVerdi1 = 0
                    ElseIf False And TranspTabell(Hashnummer).Zobrist = lBrett.Zobrist And TranspTabell(Hashnummer).Dybde >= Dybde And TranspTabell(Hashnummer).Type = 1 Then
                        lVerdi1 = TranspTabell(Hashnummer).Verdi
                    Else
                        ' Recapture extension of 0.2 ply: only when the parent move captured and
                        ' this capture lands on InnRute, the parent's target, as the first move in
                        ' the list.
                        If lSlagtrekk = True Then
                            If ByttATillat Then
                                ' SVerdi is read at index Ant1 after sorting, so this relies on
                                ' BBSort2 permuting SVerdi together with the move arrays.
                                If SVerdi(Ant1) > 7930 AndAlso InnRute = STilTrekk(Ant1) Then 'Forsterk god reply
                                    If Ant1 = 1 Then
                                        FPoeng = FPoeng + 0.2
                                    End If
                                End If
                            End If
                        End If

                        ' After Flytt2, lBrett.Sjakk is the check state of the opponent, now to
                        ' move. A checking move gains a full ply, plus 0.34 with VarSjakk2 when
                        ' the mover's Poeng is lower and Dybde is 4 or less. Dybde 3 with a check
                        ' searches the child at 3 instead of 2.
                        lsjakk = lBrett.Sjakk
                        If lsjakk = True Then
                            FPoeng = FPoeng + 1
                            If VarSjakk2 = True Then  'Extendere sjakk
                                If lBrett.Poeng(Farge) < lBrett.Poeng(ByttFarge(Farge)) Then  'Er du i undertall
                                    If Dybde <= 4 Then
                                        FPoeng = FPoeng + 0.34
                                    End If
                                End If
                            End If
                        End If

                        'LMR
                        If Dybde >= 3 AndAlso (Ant1 > Teller1 OrElse Ant1 > 3) AndAlso Ant1 > 1 AndAlso lsjakk = False AndAlso ByttATillat = False Then
                            ' Late move reduction needs Dybde 3 or more and a quiet, non-checking
                            ' move that is not first and is either unscored or past the third in
                            ' the list. Such a move is searched one ply shallower first.
                            Dim LMRReduksjon As Single
                            LMRReduksjon = 1
                            If RDybde < 3 AndAlso MattSann = True Then
                                TidlForste = a
                                lv = a + 1

                                lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), lBrett, Dybde - 1 - LMRReduksjon + FPoeng, MaxDybde, lTidlTrekk, -lv, -TidlForste, STilTrekk(Ant1), ByttATillat, lsjakk, VarSjakk1, RDybde + 1)
                                If lVerdi1 > a AndAlso lVerdi1 < b Then
                                    lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), lBrett, Dybde - 1 - LMRReduksjon + FPoeng, MaxDybde, lTidlTrekk, -b, -a, STilTrekk(Ant1), ByttATillat, lsjakk, VarSjakk1, RDybde + 1)
                                End If
                            Else
                                ' Reduced search at Dybde - 2 + FPoeng with the full window (Dybde
                                ' 5 gives 3). The child writes its best move into BFra/BTil.
                                lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), lBrett, Dybde - 1 - LMRReduksjon + FPoeng, MaxDybde, lTidlTrekk, -b, -a, STilTrekk(Ant1), ByttATillat, lsjakk, VarSjakk1, RDybde + 1)
                            End If
                            ' Stores the child's best move under the child's key with type 4 when
                            ' this depth beats the stored one. Type 4 never satisfies the cutoff
                            ' tests, but the child's move ordering picks the move up. CShort
                            ' rounds, so 4.2 stores 4.
                            If Dybde + FPoeng - 1 > TranspTabell(Hashnummer).Dybde Then
                                TranspTabell(Hashnummer).Dybde = CShort(Dybde + FPoeng - 1)
                                TranspTabell(Hashnummer).Zobrist = lBrett.Zobrist
                                TranspTabell(Hashnummer).Fra = BFra
                                TranspTabell(Hashnummer).Til = BTil
                                TranspTabell(Hashnummer).Type = 4
                            End If
                        Else
                            ' Moves not eligible for reduction get a + 1 so the test below sends
                            ' them straight to the full-depth search.
                            lVerdi1 = a + 1
                        End If
                        ' A reduced move is searched again at full depth when it scored above a,
                        ' or beyond 29000 either way, which covers mate scores such as -29997 and
                        ' 29995.
                        If lVerdi1 > a OrElse Math.Abs(lVerdi1) > 29000 Then
                            If t1 = True AndAlso MattSann = True AndAlso RDybde < 5 AndAlso MaxDybde > 5 Then
                                TidlForste = a
                                lv = a + 1
                                lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), lBrett, Dybde - 1 + FPoeng, MaxDybde, lTidlTrekk, -lv, -TidlForste, STilTrekk(Ant1), ByttATillat, lsjakk, VarSjakk1, RDybde + 1)
                                If lVerdi1 > a AndAlso lVerdi1 < b Then
                                    lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), lBrett, Dybde - 1 + FPoeng, MaxDybde, lTidlTrekk, -b, -a, STilTrekk(Ant1), ByttATillat, lsjakk, VarSjakk1, RDybde + 1)
                                End If
                            Else
                                ' Full-depth search at Dybde - 1 + FPoeng with the negated window
                                ' (-b, -a).
                                lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), lBrett, Dybde - 1 + FPoeng, MaxDybde, lTidlTrekk, -b, -a, STilTrekk(Ant1), ByttATillat, lsjakk, VarSjakk1, RDybde + 1)
                            End If
                            If Dybde + FPoeng - 1 > TranspTabell(Hashnummer).Dybde Then
                                TranspTabell(Hashnummer).Dybde = CShort(Dybde + FPoeng - 1)
                                TranspTabell(Hashnummer).Zobrist = lBrett.Zobrist
                                TranspTabell(Hashnummer).Fra = BFra
                                TranspTabell(Hashnummer).Til = BTil
                                TranspTabell(Hashnummer).Type = 4
                            End If
                        End If
                    End If
                    ' At the root this records the nodes counted under this move, since the
                    ' previous root move was searched. The root ordering above reads it on a
                    ' later root search.
                    If RDybde = 0 Then
                        SubTre(FraH, TilH) = AntTrekkAnal - OldAntTrekkAnal
                        OldAntTrekkAnal = AntTrekkAnal
                    End If
                    ' lSVerdi is the bound for this node: 2 (upper) until a move beats a, then 1
                    ' (exact), 3 (lower) once a move reaches b, so the last move in the list also
                    ' stores a lower bound, and 4 once the cutoff has stored one, which blocks the
                    ' final write.
                    If lVerdi1 > a Then    'HistHeur
                        t1 = True
                        ' The new best move: a rises to its score so later children search a
                        ' narrower window, and x, y keep the move for the return and the table.
                        lSVerdi = 1
                        a = lVerdi1
                        x = FraH
                        y = TilH

                        'History Heuristic(fast):
                        HistHeur(FraH, TilH) = HistHeur(FraH, TilH) + 1
                        ' Both rise by 1 for every move that beats a, captures included, so the
                        ' ordering share above stays a fraction of this total.
                        HistHeur(0, 0) = HistHeur(0, 0) + 1

                        'Non-Captures (History Killers)
                        If ByttB = False AndAlso a > -30500 AndAlso Ant1 > 1 Then
                            ' History killers are credited only to moves that are not first in the
                            ' list, lift a above -30500 and are not ByttB captures. Each ply keeps
                            ' its own counts, with (RDybde, 0, 0) as their total.
                            HistKiller(RDybde, FraH, TilH) = HistKiller(RDybde, FraH, TilH) + 1
                            HistKiller(RDybde, 0, 0) = HistKiller(RDybde, 0, 0) + 1

                            ' MaxKiller keeps the two highest counts per ply. A count above slot 1
                            ' pushes slot 1 down into slot 2; one only above slot 2 replaces it.
                            ' With counts 7 and 4, a move reaching 5 replaces slot 2.
                            If HistKiller(RDybde, FraH, TilH) > MaxKiller(RDybde, 1) Then
                                MaxKiller(RDybde, 2) = MaxKiller(RDybde, 1)
                                MaxKillerFra(RDybde, 2) = MaxKillerFra(RDybde, 1)
                                MaxKillerTil(RDybde, 2) = MaxKillerTil(RDybde, 1)
                                MaxKiller(RDybde, 1) = HistKiller(RDybde, FraH, TilH)
                                MaxKillerFra(RDybde, 1) = FraH
                                MaxKillerTil(RDybde, 1) = TilH
                                MaxKillerFra2(RDybde, 2) = MaxKillerFra2(RDybde, 1)
                                MaxKillerTil2(RDybde, 2) = MaxKillerTil2(RDybde, 1)
                                MaxKillerFra2(RDybde, 1) = FraH
                                MaxKillerTil2(RDybde, 1) = TilH
                            ElseIf HistKiller(RDybde, FraH, TilH) > MaxKiller(RDybde, 2) Then
                                MaxKiller(RDybde, 2) = HistKiller(RDybde, FraH, TilH)
                                MaxKillerFra(RDybde, 2) = FraH
                                MaxKillerTil(RDybde, 2) = TilH
                                MaxKillerFra2(RDybde, 2) = FraH
                                MaxKillerTil2(RDybde, 2) = TilH
                            End If
                        End If
                    End If
                    ' A fail-high: lv is set to b and lSVerdi to 3. Since lVerdi1 is now at least
                    ' b, the remaining moves go to the Else branch.
                    If a >= b Then
                        lv = b
                        lSVerdi = 3

                    End If
                End If  'IF flytt
                ' Each Flytt2 is paired with this undo, legal or not, so every move starts from
                ' the same board.
                FlyttTilbake2(lBrett, FlyttInfo)
                ' Break ends the search once the board is restored and reports no move; each
                ' caller meets the same test after its own undo.
                If Break Then
                    BFra = 64
                    BTil = 64
                    GoTo ReturnA
                End If
            Else  'Hvis A>Ny beta
                ' Replacement rule shared with the final write: a slot is overwritten when its
                ' Dybde + Trekk is at most this Dybde + HovedTrekk. Depth 6 stored at Trekk 10
                ' yields to depth 4 at HovedTrekk 12, since 16 <= 16. lZobrist is this node's slot
                ' index.
                If lSVerdi < 4 AndAlso CShort(TranspTabell(lZobrist).Dybde + TranspTabell(lZobrist).Trekk) <= Dybde + HovedTrekk Then
                    SkrivHash(lZobrist, lBrett.Zobrist, CShort(Dybde), &H40, &H40, b, 3, HovedTrekk)
                    lSVerdi = 4
                End If
            End If

        Next Ant1
        ' The result is a: the caller's a when no move beat it (fail-low), the best score when one
        ' did, and at least b after a cutoff.
        lv = a

        ' No legal move: checkmate if in check, stalemate otherwise. Both colours are scored the
        ' same way.
        If AntLovlige = 0 Then
            If Farge = 0 Then
                If lBrett.Sjakk = True Then
                    ' Adding RDybde makes nearer mates worse for the mated side: a mate at ply 3
                    ' scores -29997, and the parent sees 29997, more than the 29995 of a mate at
                    ' ply 5.
                    lv = -30000 + RDybde
                    x = &H40
                Else
                    lv = 0
                    ' x of 65 for stalemate (64 for mate) reaches the table and BFra as a marker,
                    ' with y still 64.
                    x = &H41
                End If
            Else
                If lBrett.Sjakk = True Then
                    lv = -30000 + RDybde
                    x = &H40
                Else
                    lv = 0
                    x = &H41
                End If
            End If
        End If
        ' Final store of this node's move, score and lSVerdi type, skipped at 4 because the cutoff
        ' branch already stored b.
        If CShort(TranspTabell(lZobrist).Dybde + TranspTabell(lZobrist).Trekk) <= Dybde + HovedTrekk AndAlso lSVerdi < 4 Then
            SkrivHash(lZobrist, lBrett.Zobrist, CShort(Dybde), x, y, lv, lSVerdi, HovedTrekk)
        End If
        ' Best move, or the 64/65 markers, back to the caller through the ByRef arguments.
        BFra = x
        BTil = y

ReturnA:
        ' Checked on every exit with Dybde above -1. Once TickCount passes TidHardStop, Break is
        ' set and each caller unwinds.
        If Dybde > -1 Then
            If My.Computer.Clock.TickCount > TidHardStop Then
                Break = True
            End If
        End If
        Return lv
    End Function


    ''' <summary>
    ''' Plays Fra to Til on lbrett in place and fills lUFlytt for FlyttTilbake2. It keeps Zobrist,
    ''' BondeZobrist, Poeng and the positional sums in step, then recomputes check for both kings.
    ''' Returns True when the mover's king is not attacked and no opposing type 6 piece lies in
    ''' KongeFlyttTabell of that king. The board changes either way, so every call must be undone.
    ''' </summary>
    Private Function Flytt2(ByRef lbrett As bbBrettType, ByVal Fra As Byte, ByVal Til As Byte, ByRef lUFlytt As UFlyttType) As Boolean
        Dim bbOwnKonge As Byte
        Dim bbPass As ULong
        Dim bbRad As ULong
        Dim bbKol As ULong
        Dim bbDiag1 As ULong
        Dim bbDiag2 As ULong
        Dim Sjakk(1) As Boolean
        Dim FlytteBrett As ULong
        Dim Sjakktest As Boolean
        Dim TilBrett As ULong
        Dim FraBrett90 As ULong
        Dim TilBrett90 As ULong
        Dim FraBrettDiag1 As ULong
        Dim TilBrettDiag1 As ULong
        Dim FraBrettDiag2 As ULong
        Dim TilBrettDiag2 As ULong
        Dim BFarge As Byte
        Dim Nr As Byte
        Dim BType As Byte
        Dim SlagType As Byte
        Dim DFarge As Byte
        Dim BPlass As Byte

        ' Everything FlyttTilbake2 restores by plain copy is saved before any change: counters, en
        ' passant file, castling state, rotated boards, both keys and positional sums.
        lUFlytt.Fra = Fra
        lUFlytt.Til = Til

        TilBrett = En << Til

        lbrett.Trekk += 1

        lUFlytt.Trekk50 = lbrett.Trekk50
        ' Trekk50 was saved above; captures and type 1 moves set it back to 0 below.
        lbrett.Trekk50 += 1

        lbrett.Tur = ByttFarge(lbrett.Tur)
        lUFlytt.Pessent = lbrett.Pessent

        lUFlytt.Rokade0 = lbrett.Rokade(0)
        lUFlytt.Rokade1 = lbrett.Rokade(1)
        lUFlytt.Rokert0 = lbrett.Rokert(0)
        lUFlytt.Rokert1 = lbrett.Rokert(1)

        lUFlytt.Brikker90 = lbrett.Brikker90
        lUFlytt.BrikkerDiag1 = lbrett.BrikkerDiag1
        lUFlytt.BrikkerDiag2 = lbrett.BrikkerDiag2

        lUFlytt.Zobrist = lbrett.Zobrist
        lUFlytt.BondeZobrist = lbrett.BondeZobrist

        lUFlytt.TilleggsPoeng0 = lbrett.TilleggsPoeng(0)
        lUFlytt.TilleggsPoeng1 = lbrett.TilleggsPoeng(1)
        lUFlytt.TilleggsBPoeng0 = lbrett.TilleggsBPoeng(0)
        lUFlytt.TilleggsBPoeng1 = lbrett.TilleggsBPoeng(1)

        ' Holds the from and to bits, later matched against fixed masks to recognise a king's
        ' castling step.
        FlytteBrett = En << Fra Or En << Til
        DFarge = lbrett.RuteFarge(Fra)
        Nr = lbrett.RuteBrikkeNr(Fra)
        BType = lbrett.BrikkeType(DFarge, Nr)
        BFarge = lbrett.RuteFarge(Til)
        ' Flips the side-to-move bit in the key, the same toggle the null move uses.
        lbrett.Zobrist = (lbrett.Zobrist Xor 1UL)
        ' Bit of each square in the three rotated occupancy boards, located through Mask90,
        ' MaskDiag1 and MaskDiag2.
        FraBrett90 = En << Mask90(Fra)
        TilBrett90 = En << Mask90(Til)
        FraBrettDiag1 = En << MaskDiag1(Fra)
        TilBrettDiag1 = En << MaskDiag1(Til)
        FraBrettDiag2 = En << MaskDiag2(Fra)
        TilBrettDiag2 = En << MaskDiag2(Til)

        'Forflytt brikke 
        lbrett.BrikkePlass(DFarge, Nr) = Til
        ' Xor moves the piece from Fra to Til in its type board and in its colour's all-pieces
        ' board (type 0).
        lbrett.Brikker(DFarge, BType) = lbrett.Brikker(DFarge, BType) Xor En << Fra
        lbrett.Brikker(DFarge, 0) = lbrett.Brikker(DFarge, 0) Xor En << Fra
        lbrett.Brikker(DFarge, BType) = lbrett.Brikker(DFarge, BType) Xor En << Til
        lbrett.Brikker(DFarge, 0) = lbrett.Brikker(DFarge, 0) Xor En << Til
        ' The rotated boards hold only occupancy, so Fra is cleared now and Til is set only on a
        ' non-capture, since a captured square stays occupied.
        lbrett.Brikker90 = lbrett.Brikker90 Xor FraBrett90
        lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor FraBrettDiag1
        lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor FraBrettDiag2
        ' The piece's key leaves Fra here and is added on Til after the promotion test.
        lbrett.Zobrist = lbrett.Zobrist Xor ZBrikke(DFarge, Nr, BType, Fra)
        ' A colour other than 2 on Til means a capture of the opposing piece there.
        If BFarge <> 2 Then     'Ta brikke
            lbrett.Trekk50 = 0
            BPlass = lbrett.RuteBrikkeNr(Til)
            SlagType = lbrett.BrikkeType(BFarge, BPlass)
            ' The captured piece stays in the list with square 64 and type 0, and its key term
            ' moves from Til to square 64 by two xors.
            lbrett.BrikkePlass(BFarge, BPlass) = 64
            lbrett.BrikkeType(BFarge, BPlass) = 0
            lbrett.Brikker(BFarge, SlagType) = lbrett.Brikker(BFarge, SlagType) Xor En << Til
            lbrett.Brikker(BFarge, 0) = lbrett.Brikker(BFarge, 0) Xor En << Til
            lUFlytt.BrikkeTypeSlått = SlagType
            lUFlytt.BrikkeNrTil = BPlass
            lbrett.Poeng(BFarge) -= Brikkepoeng(SlagType)
            ' Type 1 pieces are tracked in BondeZobrist and TilleggsBPoeng, all other types in
            ' TilleggsPoeng.
            If SlagType = 1 Then
                lbrett.TilleggsBPoeng(BFarge) = lbrett.TilleggsBPoeng(BFarge) - BrikkeEval(BFarge, 1, Til)
                lbrett.BondeZobrist = lbrett.BondeZobrist Xor ZBrikke(BFarge, BPlass, SlagType, Til)
                lbrett.BondeZobrist = lbrett.BondeZobrist Xor ZBrikke(BFarge, BPlass, SlagType, 64)
            Else
                lbrett.TilleggsPoeng(BFarge) = lbrett.TilleggsPoeng(BFarge) - BrikkeEval(BFarge, SlagType, Til)
            End If
            lbrett.Zobrist = lbrett.Zobrist Xor ZBrikke(BFarge, BPlass, SlagType, Til)
            lbrett.Zobrist = lbrett.Zobrist Xor ZBrikke(BFarge, BPlass, SlagType, 64)

            IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
            IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)
            If BFarge = 0 Then
                OppdaterHBrikkeTrekk(lbrett, BPlass, 0)
            Else
                OppdaterSBrikkeTrekk(lbrett, BPlass, 0)
            End If
        Else    'Ikke ta
            ' A non-capture makes Til occupied in the rotated boards. BrikkeTypeSlått 0 tells
            ' FlyttTilbake2 nothing was taken.
            lbrett.Brikker90 = lbrett.Brikker90 Xor TilBrett90
            lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor TilBrettDiag1
            lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor TilBrettDiag2
            lUFlytt.BrikkeTypeSlått = 0
            lUFlytt.BrikkeNrTil = 0
        End If
        ' RuteFarge uses 0 and 1 for the colours and 2 for empty.
        lbrett.RuteBrikkeNr(Til) = Nr
        lbrett.RuteFarge(Til) = DFarge
        lbrett.RuteBrikkeNr(Fra) = 0
        lbrett.RuteFarge(Fra) = 2
        'Ut fra "BrettFlytt"
        'Skal en av kongene rokere?
        lUFlytt.Rokering = 0
        ' Capturing the other side's piece 9 or 16 trims that side's castling bits. On a
        ' non-capture BPlass is still 0, so no case matches.
        If lbrett.Rokade(ByttFarge(DFarge)) > 0 Then
            Select Case BPlass
                Case 9
                    ' Each rights change xors the old Zrokade term out and the new one in, so the
                    ' key tracks the new state. Piece 9 keeps only bit value 1, piece 16 only bit
                    ' value 2.
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(ByttFarge(DFarge), lbrett.Rokade(ByttFarge(DFarge)))
                    lbrett.Rokade(ByttFarge(DFarge)) = lbrett.Rokade(ByttFarge(DFarge)) And 1
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(ByttFarge(DFarge), lbrett.Rokade(ByttFarge(DFarge)))
                Case 16
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(ByttFarge(DFarge), lbrett.Rokade(ByttFarge(DFarge)))
                    lbrett.Rokade(ByttFarge(DFarge)) = lbrett.Rokade(ByttFarge(DFarge)) And 2
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(ByttFarge(DFarge), lbrett.Rokade(ByttFarge(DFarge)))
            End Select
        End If
        ' Moving piece 9 or 16 trims the mover's own rights and skips the castling test; every
        ' other piece except 13 skips it too.
        If lbrett.Rokade(DFarge) > 0 Then
            Select Case Nr
                Case 9
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(DFarge, lbrett.Rokade(DFarge))
                    lbrett.Rokade(DFarge) = lbrett.Rokade(DFarge) And 1
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(DFarge, lbrett.Rokade(DFarge))
                    GoTo Eoq
                Case 16
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(DFarge, lbrett.Rokade(DFarge))
                    lbrett.Rokade(DFarge) = lbrett.Rokade(DFarge) And 2
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(DFarge, lbrett.Rokade(DFarge))
                    GoTo Eoq
                ' Moving piece 13 clears every right, then FlytteBrett tells whether this was a
                ' castling step that also moves a rook.
                Case 13                 'Konge
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(DFarge, lbrett.Rokade(DFarge))
                    lbrett.Rokade(DFarge) = 0
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokade(DFarge, lbrett.Rokade(DFarge))
                Case Else
                    GoTo Eoq
            End Select

            ' White castling is recognised by FlytteBrett of 20 or 80. Rokering 2 or 1 tells
            ' FlyttTilbake2 which rook to put back.
            If DFarge = 0 Then                    'Hvit
                If FlytteBrett = 20 Then  'Kort rokade
                    lUFlytt.Rokering = 2
                    'Oppdatering av Rochert
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokert(DFarge, lbrett.Rokert(DFarge))
                    lbrett.Rokert(DFarge) = 2
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokert(DFarge, lbrett.Rokert(DFarge))
                    ' Piece 9 moves from square 0 to 3 in the piece list, the type 4 and colour
                    ' boards, the rotated boards and the square arrays.
                    lbrett.BrikkePlass(0, 9) = 3
                    FraBrett90 = En << Mask90(0)
                    TilBrett90 = En << Mask90(3)
                    FraBrettDiag1 = En << MaskDiag1(0)
                    TilBrettDiag1 = En << MaskDiag1(3)
                    FraBrettDiag2 = En << MaskDiag2(0)
                    TilBrettDiag2 = En << MaskDiag2(3)
                    lbrett.Brikker(DFarge, 4) = lbrett.Brikker(DFarge, 4) Xor (En << 0 Or En << 3)
                    lbrett.Brikker(DFarge, 0) = lbrett.Brikker(DFarge, 0) Xor (En << 0 Or En << 3)
                    lbrett.Brikker90 = lbrett.Brikker90 Xor FraBrett90
                    lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor FraBrettDiag1
                    lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor FraBrettDiag2
                    lbrett.Brikker90 = lbrett.Brikker90 Xor TilBrett90
                    lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor TilBrettDiag1
                    lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor TilBrettDiag2
                    lbrett.RuteBrikkeNr(3) = 9
                    lbrett.RuteFarge(3) = 0
                    lbrett.RuteBrikkeNr(0) = 0
                    lbrett.RuteFarge(0) = 2
                ElseIf FlytteBrett = 80 Then    'Lang rokade
                    lUFlytt.Rokering = 1
                    'Oppdatering av Rochert
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokert(DFarge, lbrett.Rokert(DFarge))
                    lbrett.Rokert(DFarge) = 1
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokert(DFarge, lbrett.Rokert(DFarge))
                    lbrett.BrikkePlass(0, 16) = 5
                    FraBrett90 = En << Mask90(7)
                    TilBrett90 = En << Mask90(5)
                    FraBrettDiag1 = En << MaskDiag1(7)
                    TilBrettDiag1 = En << MaskDiag1(5)
                    FraBrettDiag2 = En << MaskDiag2(7)
                    TilBrettDiag2 = En << MaskDiag2(5)
                    lbrett.Brikker(DFarge, 4) = lbrett.Brikker(DFarge, 4) Xor (En << 7 Or En << 5)
                    lbrett.Brikker(DFarge, 0) = lbrett.Brikker(DFarge, 0) Xor (En << 7 Or En << 5)
                    lbrett.Brikker90 = lbrett.Brikker90 Xor FraBrett90
                    lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor FraBrettDiag1
                    lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor FraBrettDiag2
                    lbrett.Brikker90 = lbrett.Brikker90 Xor TilBrett90
                    lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor TilBrettDiag1
                    lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor TilBrettDiag2
                    lbrett.RuteBrikkeNr(5) = 16
                    lbrett.RuteFarge(5) = 0
                    lbrett.RuteBrikkeNr(7) = 0
                    lbrett.RuteFarge(7) = 2
                End If
            Else
                ' Black follows the same pattern with the masks written as shifts; its rooks move
                ' from 56 to 59 and from 63 to 61.
                If FlytteBrett = (En << 58 Or En << 60) Then    'Kort rokade
                    lUFlytt.Rokering = 2
                    'Oppdatering av Rochert
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokert(DFarge, lbrett.Rokert(DFarge))
                    lbrett.Rokert(DFarge) = 2
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokert(DFarge, lbrett.Rokert(DFarge))
                    lbrett.BrikkePlass(1, 9) = 59
                    FraBrett90 = En << Mask90(56)
                    TilBrett90 = En << Mask90(59)
                    FraBrettDiag1 = En << MaskDiag1(56)
                    TilBrettDiag1 = En << MaskDiag1(59)
                    FraBrettDiag2 = En << MaskDiag2(56)
                    TilBrettDiag2 = En << MaskDiag2(59)
                    lbrett.Brikker(DFarge, 4) = lbrett.Brikker(DFarge, 4) Xor (En << 56 Or En << 59)
                    lbrett.Brikker(DFarge, 0) = lbrett.Brikker(DFarge, 0) Xor (En << 56 Or En << 59)
                    lbrett.Brikker90 = lbrett.Brikker90 Xor FraBrett90
                    lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor FraBrettDiag1
                    lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor FraBrettDiag2
                    lbrett.Brikker90 = lbrett.Brikker90 Xor TilBrett90
                    lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor TilBrettDiag1
                    lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor TilBrettDiag2
                    lbrett.RuteBrikkeNr(59) = 9
                    lbrett.RuteFarge(59) = 1
                    lbrett.RuteBrikkeNr(56) = 0
                    lbrett.RuteFarge(56) = 2
                ElseIf FlytteBrett = (En << 60 Or En << 62) Then    'Lang rokade
                    lUFlytt.Rokering = 1
                    'Oppdatering av Rochert
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokert(DFarge, lbrett.Rokert(DFarge))
                    lbrett.Rokert(DFarge) = 1
                    lbrett.Zobrist = lbrett.Zobrist Xor Zrokert(DFarge, lbrett.Rokert(DFarge))
                    lbrett.BrikkePlass(1, 16) = 61
                    FraBrett90 = En << Mask90(63)
                    TilBrett90 = En << Mask90(61)
                    FraBrettDiag1 = En << MaskDiag1(63)
                    TilBrettDiag1 = En << MaskDiag1(61)
                    FraBrettDiag2 = En << MaskDiag2(63)
                    TilBrettDiag2 = En << MaskDiag2(61)
                    lbrett.Brikker(DFarge, 4) = lbrett.Brikker(DFarge, 4) Xor (En << 61 Or En << 63)
                    lbrett.Brikker(DFarge, 0) = lbrett.Brikker(DFarge, 0) Xor (En << 61 Or En << 63)
                    lbrett.Brikker90 = lbrett.Brikker90 Xor FraBrett90
                    lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor FraBrettDiag1
                    lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor FraBrettDiag2
                    lbrett.Brikker90 = lbrett.Brikker90 Xor TilBrett90
                    lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor TilBrettDiag1
                    lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor TilBrettDiag2
                    lbrett.RuteBrikkeNr(61) = 16
                    lbrett.RuteFarge(61) = 1
                    lbrett.RuteBrikkeNr(63) = 0
                    lbrett.RuteFarge(63) = 2
                End If
            End If
        End If
Eoq:
        'UT fra "FlyttBrett"
        'Test for ny dronning
        If DFarge = 0 Then
            ' Promotion: white tests Til against Full(8), black against Full(1). The piece becomes
            ' type 5 in BrikkeType and the bitboards, its side's Poeng rises by 800, and
            ' NyDronning tells FlyttTilbake2 to reverse it.
            If (Full(8) And TilBrett) > 0 And BType = En Then
                lUFlytt.NyDronning = True
                lbrett.Brikker(0, 1) = lbrett.Brikker(0, 1) Xor TilBrett
                lbrett.Brikker(0, 5) = lbrett.Brikker(0, 5) Xor TilBrett
                lbrett.BrikkeType(0, Nr) = 5
                lbrett.Poeng(0) = lbrett.Poeng(0) + 800
            Else
                lUFlytt.NyDronning = False
            End If
        Else
            If Full(1) And TilBrett And BType = 1 Then
                lUFlytt.NyDronning = True
                lbrett.Brikker(1, 1) = lbrett.Brikker(1, 1) Xor TilBrett
                lbrett.Brikker(1, 5) = lbrett.Brikker(1, 5) Xor TilBrett
                lbrett.BrikkeType(1, Nr) = 5
                lbrett.Poeng(1) = lbrett.Poeng(1) + 800
            Else
                lUFlytt.NyDronning = False
            End If
        End If
        'Slutt "FlyttBrett"
        lbrett.Zobrist = lbrett.Zobrist Xor ZBrikke(DFarge, Nr, BType, Til)
        ' The old en passant file's key term leaves before Pessent is cleared; the new one is
        ' added once the type 1 logic has run.
        lbrett.Zobrist = lbrett.Zobrist Xor ZPessent(lbrett.Pessent)
        lUFlytt.SPessent = False
        If lbrett.Pessent > 0 Then
            lbrett.Pessent = 0
        End If
        If BType = 1 Then
            lbrett.Trekk50 = 0
            Dim x As Byte
            If DFarge = 0 Then
                ' A white double step sets Pessent to Rute2X of Fra only when a black type 1 piece
                ' stands beside Til, so the key changes only when an en passant capture could
                ' follow.
                If Til - Fra = 16 Then    'Blir Pessent?
                    x = Rute2X(Fra)
                    If lbrett.RuteFarge(Til - 1) = 1 Then
                        If lbrett.BrikkeType(1, lbrett.RuteBrikkeNr(Til - 1)) = 1 Then
                            ' x > 1 and x < 8 stop a neighbour that Til - 1 or Til + 1 reaches by
                            ' wrapping across a row end from counting.
                            If x > 1 Then
                                lbrett.Pessent = x
                            End If
                        End If
                    End If
                    If lbrett.RuteFarge(Til + 1) = 1 Then
                        If lbrett.BrikkeType(1, lbrett.RuteBrikkeNr(Til + 1)) = 1 Then
                            If x < 8 Then
                                lbrett.Pessent = x
                            End If
                        End If
                    End If
                ElseIf Til - Fra <> 8 Then    'En spesialstreif
                    ' A step of neither 8 nor 16 onto an empty square is an en passant capture.
                    ' The black piece on Til - 8 leaves every board, key and sum, and PBrikkeNr
                    ' keeps its number for the undo.
                    If BFarge = 2 Then
                        lUFlytt.SPessent = True
                        BPlass = lbrett.RuteBrikkeNr(Til - 8)
                        lUFlytt.PBrikkeNr = BPlass
                        TilBrett = En << (Til - Åtte)
                        '90
                        lbrett.Brikker90 = lbrett.Brikker90 Xor En << Mask90(Til - 8)
                        'Diag1
                        lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor En << MaskDiag1(Til - 8)
                        'Diag2
                        lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor En << MaskDiag2(Til - 8)
                        lbrett.Brikker(1, 0) = lbrett.Brikker(1, 0) Xor TilBrett
                        lbrett.Brikker(1, 1) = lbrett.Brikker(1, 1) Xor TilBrett
                        lbrett.BrikkePlass(1, BPlass) = 64
                        lbrett.BrikkeType(1, BPlass) = 0
                        lbrett.Poeng(1) = lbrett.Poeng(1) - 100
                        lbrett.TilleggsBPoeng(1) = lbrett.TilleggsBPoeng(1) - BrikkeEval(1, 1, Til - 8)
                        lbrett.Zobrist = lbrett.Zobrist Xor ZBrikke(1, BPlass, 1, Til - 8)
                        lbrett.Zobrist = lbrett.Zobrist Xor ZBrikke(1, BPlass, 1, 64)
                        lbrett.BondeZobrist = lbrett.BondeZobrist Xor ZBrikke(1, BPlass, 1, Til - 8)
                        lbrett.BondeZobrist = lbrett.BondeZobrist Xor ZBrikke(1, BPlass, 1, 64)
                        lbrett.RuteFarge(Til - 8) = 2
                        lbrett.RuteBrikkeNr(Til - 8) = 0
                        OppdaterSBrikkeTrekk(lbrett, BPlass, 0)
                    End If
                End If
            Else
                ' Black mirrors the white case with Fra - Til, and the captured piece on Til + 8.
                If Fra - Til = 16 Then    'Blir Pessent?
                    x = Rute2X(Fra)
                    If lbrett.RuteFarge(Til - 1) = 0 Then
                        If lbrett.BrikkeType(0, lbrett.RuteBrikkeNr(Til - 1)) = 1 Then
                            If x > 1 Then
                                lbrett.Pessent = x
                            End If
                        End If
                    End If
                    If lbrett.RuteFarge(Til + 1) = 0 Then
                        If lbrett.BrikkeType(0, lbrett.RuteBrikkeNr(Til + 1)) = 1 Then
                            If x < 8 Then
                                lbrett.Pessent = x
                            End If
                        End If
                    End If
                ElseIf Fra - Til <> 8 Then    'En spesialstreif
                    If BFarge = 2 Then
                        lUFlytt.SPessent = True
                        BPlass = lbrett.RuteBrikkeNr(Til + 8)
                        lUFlytt.PBrikkeNr = BPlass
                        TilBrett = En << (Til + Åtte)
                        lbrett.Brikker90 = lbrett.Brikker90 Xor En << Mask90(Til + 8)
                        lbrett.BrikkerDiag1 = lbrett.BrikkerDiag1 Xor En << MaskDiag1(Til + 8)
                        lbrett.BrikkerDiag2 = lbrett.BrikkerDiag2 Xor En << MaskDiag2(Til + 8)
                        lbrett.Brikker(0, 0) = lbrett.Brikker(0, 0) Xor TilBrett
                        lbrett.Brikker(0, 1) = lbrett.Brikker(0, 1) Xor TilBrett
                        lbrett.BrikkePlass(0, BPlass) = 64
                        lbrett.BrikkeType(0, BPlass) = 0
                        lbrett.Poeng(0) = lbrett.Poeng(0) - 100
                        lbrett.TilleggsBPoeng(0) = lbrett.TilleggsBPoeng(0) - BrikkeEval(0, 1, Til + 8)
                        lbrett.Zobrist = lbrett.Zobrist Xor ZBrikke(0, BPlass, 1, Til + 8)
                        lbrett.Zobrist = lbrett.Zobrist Xor ZBrikke(0, BPlass, 1, 64)
                        lbrett.BondeZobrist = lbrett.BondeZobrist Xor ZBrikke(0, BPlass, 1, Til + 8)
                        lbrett.BondeZobrist = lbrett.BondeZobrist Xor ZBrikke(0, BPlass, 1, 64)
                        lbrett.RuteFarge(Til + 8) = 2
                        lbrett.RuteBrikkeNr(Til + 8) = 0
                        OppdaterHBrikkeTrekk(lbrett, BPlass, 0)
                    End If
                End If
            End If
        End If
        lbrett.Zobrist = lbrett.Zobrist Xor ZPessent(lbrett.Pessent)
        If BType = 1 Then
            ' Positional sums change by the BrikkeEval difference between Til and Fra for the
            ' mover's type; type 1 also moves its BondeZobrist term.
            lbrett.TilleggsBPoeng(DFarge) = lbrett.TilleggsBPoeng(DFarge) + BrikkeEval(DFarge, BType, Til) - BrikkeEval(DFarge, BType, Fra)
            lbrett.BondeZobrist = lbrett.BondeZobrist Xor ZBrikke(DFarge, Nr, BType, Fra)
            lbrett.BondeZobrist = lbrett.BondeZobrist Xor ZBrikke(DFarge, Nr, BType, Til)
        Else
            lbrett.TilleggsPoeng(DFarge) = lbrett.TilleggsPoeng(DFarge) + BrikkeEval(DFarge, BType, Til) - BrikkeEval(DFarge, BType, Fra)
        End If
        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)
        ' Piece 13 on square 64 means a king was captured, which is only logged.
        If lbrett.BrikkePlass(1, 13) = 64 Or lbrett.BrikkePlass(0, 13) = 64 Then
            LogWrite(My.Computer.Clock.LocalTime & " Konge borte i flytt2")
        End If

        ' The check flag from before the move is kept so FlyttTilbake2 can restore it.
        lUFlytt.Sjakk = lbrett.Sjakk

        'Ut fra "Sjakk"
        Dim BBrett As ULong
        Dim BSjakktest As ULong
        ' Attacks on the black king by white pieces. Rank, file and both diagonal rays come from
        ' lookup tables indexed by the king square and six occupancy bits shifted out of the
        ' normal and rotated boards. The Diag2 bits pass through SnuddSisteLinje first.
        bbOwnKonge = lbrett.BrikkePlass(1, 13)             ' Finn sort konges plass
        bbPass = lbrett.Brikker(0, 0) Or lbrett.Brikker(1, 0)               'Og hele brettet
        bbPass = (bbPass >> RadSkift(bbOwnKonge)) And 63UL       'Shift og mask
        bbRad = (RadTabell(bbOwnKonge, bbPass))          'Hent tabellverdi
        bbPass = (lbrett.Brikker90 >> KolSkift(bbOwnKonge)) And 63UL  'Shift og mask
        bbKol = KolTabell(bbOwnKonge, bbPass)            'Hent tabellverdi
        bbPass = (lbrett.BrikkerDiag1 >> Diag1Skift(bbOwnKonge)) And 63UL 'Shift og mask
        bbDiag1 = Diag1Tabell(bbOwnKonge, bbPass)        'Hent tabellverdi
        bbPass = (lbrett.BrikkerDiag2 >> Diag2Skift(bbOwnKonge)) And 63UL 'Shift og mask
        bbDiag2 = Diag2Tabell(bbOwnKonge, (SnuddSisteLinje(bbPass)))
        'Test på trussel
        BBrett = SpringerTabell(bbOwnKonge) And lbrett.Brikker(0, 2)
        ' Short-range attackers: SpringerTabell against white type 2, BondeTabellSSkrå against
        ' white type 1.
        BBrett = BBrett Or (BondeTabellSSkrå(bbOwnKonge) And lbrett.Brikker(0, 1))
        BSjakktest = (bbRad Or bbKol) And (lbrett.Brikker(0, 4) Or lbrett.Brikker(0, 5))
        ' And binds tighter than Or in VB, so diagonal rays are masked to types 3 and 5 before
        ' merging, while rank and file rays take types 4 and 5.
        BSjakktest = BSjakktest Or (bbDiag1 Or bbDiag2) And (lbrett.Brikker(0, 3) Or lbrett.Brikker(0, 5))
        If BBrett > 0 Or BSjakktest > 0 Then
            Sjakk(0) = True
        Else
            Sjakk(0) = False
        End If

        ' Same test for the white king against black pieces, with BondeTabellHSkrå for type 1
        ' attackers.
        bbOwnKonge = lbrett.BrikkePlass(0, 13)             ' Finn hvit konges plass
        bbPass = lbrett.Brikker(0, 0) Or lbrett.Brikker(1, 0)               'Og hele brettet
        bbPass = (bbPass >> RadSkift(bbOwnKonge)) And 63UL       'Shift og mask
        bbRad = (RadTabell(bbOwnKonge, bbPass))          'Hent tabellverdi
        bbPass = (lbrett.Brikker90 >> KolSkift(bbOwnKonge)) And 63UL  'Shift og mask
        bbKol = KolTabell(bbOwnKonge, bbPass)            'Hent tabellverdi
        bbPass = (lbrett.BrikkerDiag1 >> Diag1Skift(bbOwnKonge)) And 63UL 'Shift og mask
        bbDiag1 = Diag1Tabell(bbOwnKonge, bbPass)        'Hent tabellverdi
        bbPass = (lbrett.BrikkerDiag2 >> Diag2Skift(bbOwnKonge)) And 63UL 'Shift og mask
        bbDiag2 = Diag2Tabell(bbOwnKonge, (SnuddSisteLinje(bbPass)))
        'Test på trussel
        BBrett = SpringerTabell(bbOwnKonge) And lbrett.Brikker(1, 2)
        BBrett = BBrett Or (BondeTabellHSkrå(bbOwnKonge) And lbrett.Brikker(1, 1))
        BSjakktest = (bbRad Or bbKol) And (lbrett.Brikker(1, 4) Or lbrett.Brikker(1, 5))
        BSjakktest = BSjakktest Or (bbDiag1 Or bbDiag2) And (lbrett.Brikker(1, 3) Or lbrett.Brikker(1, 5))
        If BBrett > 0 Or BSjakktest > 0 Then
            Sjakk(1) = True
        Else
            Sjakk(1) = False
        End If

        ' lbrett.Sjakk becomes the check state of the side now to move, while the return value
        ' judges the mover's own king.
        If DFarge = 0 Then    'Hvit
            lbrett.Sjakk = Sjakk(0)
            If Sjakk(1) = True Or (KongeFlyttTabell(lbrett.BrikkePlass(0, 13)) And lbrett.Brikker(1, 6)) > 0 Then
                Sjakktest = False
            Else
                Sjakktest = True
            End If
        Else  'Sort
            lbrett.Sjakk = Sjakk(1)
            If Sjakk(0) = True Or (KongeFlyttTabell(lbrett.BrikkePlass(1, 13)) And lbrett.Brikker(0, 6)) > 0 Then
                Sjakktest = False
            Else
                Sjakktest = True
            End If
        End If
        'Ut Fra "Sjakk"
        Return Sjakktest
    End Function

    ''' <summary>
    ''' Undoes one Flytt2 call from the record it filled and expects lbrett exactly as Flytt2 left
    ''' it. Saved fields are copied back and the moved piece returns by the same xors. Captured,
    ''' castled, promoted and en passant pieces are put back.
    ''' </summary>
    Private Sub FlyttTilbake2(ByRef lbrett As bbBrettType, ByVal lUFlytt As UFlyttType)
        Dim Til As Byte = lUFlytt.Til
        Dim Fra As Byte = lUFlytt.Fra
        Dim DBrikkeNr As Byte
        Dim TBrikkeNr As Byte
        Dim DBrikkeType As Byte
        Dim BrikkeType As Byte
        Dim Battack As Byte
        Dim Bown As Byte
        Dim FlytteBrett As ULong
        Dim TilBrett As ULong

        lbrett.Trekk -= 1  'Reduserer antall trekk med en
        lbrett.Trekk50 = lUFlytt.Trekk50
        lbrett.Tur = ByttFarge(lbrett.Tur)
        FlytteBrett = En << Til Or En << Fra
        ' The piece now on Til is the mover: its colour gives Bown, and its type is read before
        ' any promotion is reversed.
        Bown = lbrett.RuteFarge(Til)
        DBrikkeNr = lbrett.RuteBrikkeNr(Til)
        BrikkeType = lbrett.BrikkeType(Bown, DBrikkeNr)
        Battack = ByttFarge(Bown)

        ' Sums, rotated boards and both keys come back by copy, so none of Flytt2's xor updates to
        ' them need reversing.
        lbrett.TilleggsPoeng(0) = lUFlytt.TilleggsPoeng0
        lbrett.TilleggsPoeng(1) = lUFlytt.TilleggsPoeng1

        lbrett.TilleggsBPoeng(0) = lUFlytt.TilleggsBPoeng0
        lbrett.TilleggsBPoeng(1) = lUFlytt.TilleggsBPoeng1

        lbrett.Brikker90 = lUFlytt.Brikker90
        lbrett.BrikkerDiag1 = lUFlytt.BrikkerDiag1
        lbrett.BrikkerDiag2 = lUFlytt.BrikkerDiag2
        lbrett.Zobrist = lUFlytt.Zobrist
        lbrett.BondeZobrist = lUFlytt.BondeZobrist

        ' One xor with the from-and-to mask moves the piece back in its type and colour boards.
        lbrett.BrikkePlass(Bown, DBrikkeNr) = Fra
        lbrett.Brikker(Bown, BrikkeType) = lbrett.Brikker(Bown, BrikkeType) Xor FlytteBrett
        lbrett.Brikker(Bown, 0) = lbrett.Brikker(Bown, 0) Xor FlytteBrett
        lbrett.RuteBrikkeNr(Fra) = DBrikkeNr
        lbrett.RuteFarge(Fra) = Bown

        ' A capture puts the taken piece back on Til with its number, type and value; otherwise
        ' Til becomes empty (2).
        If lUFlytt.BrikkeTypeSlått > 0 Then    'Ja?
            TBrikkeNr = lUFlytt.BrikkeNrTil
            DBrikkeType = lUFlytt.BrikkeTypeSlått
            lbrett.BrikkePlass(Battack, TBrikkeNr) = Til
            lbrett.BrikkeType(Battack, TBrikkeNr) = DBrikkeType
            lbrett.Brikker(Battack, DBrikkeType) = lbrett.Brikker(Battack, DBrikkeType) Xor En << Til
            lbrett.Brikker(Battack, 0) = lbrett.Brikker(Battack, 0) Xor En << Til
            lbrett.Poeng(Battack) += Brikkepoeng(DBrikkeType)
            lbrett.RuteBrikkeNr(Til) = TBrikkeNr
            lbrett.RuteFarge(Til) = Battack

            IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
            IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)
        Else
            lbrett.RuteBrikkeNr(Til) = 0
            lbrett.RuteFarge(Til) = 2
        End If
        ' Castling rights and state are copied back, then a castling move also returns its rook to
        ' the corner.
        lbrett.Rokade(0) = lUFlytt.Rokade0
        lbrett.Rokert(0) = lUFlytt.Rokert0
        lbrett.Rokade(1) = lUFlytt.Rokade1
        lbrett.Rokert(1) = lUFlytt.Rokert1
        If lUFlytt.Rokering > 0 Then
            If Bown = 0 Then
                If lUFlytt.Rokering = 2 Then     'Kort rokade
                    lbrett.BrikkePlass(Bown, 9) = 0
                    lbrett.Brikker(Bown, 4) = lbrett.Brikker(Bown, 4) Xor (En << 0 Or En << 3)
                    lbrett.Brikker(Bown, 0) = lbrett.Brikker(Bown, 0) Xor (En << 0 Or En << 3)
                    lbrett.RuteBrikkeNr(0) = 9
                    lbrett.RuteFarge(0) = 0
                    lbrett.RuteBrikkeNr(3) = 0
                    lbrett.RuteFarge(3) = 2
                Else    'Lang rokade
                    lbrett.BrikkePlass(Bown, 16) = 7
                    lbrett.Brikker(Bown, 4) = lbrett.Brikker(Bown, 4) Xor (En << 7 Or En << 5)
                    lbrett.Brikker(Bown, 0) = lbrett.Brikker(Bown, 0) Xor (En << 7 Or En << 5)
                    lbrett.RuteBrikkeNr(7) = 16
                    lbrett.RuteFarge(7) = 0
                    lbrett.RuteBrikkeNr(5) = 0
                    lbrett.RuteFarge(5) = 2
                End If
            Else
                If lUFlytt.Rokering = 2 Then     'Kort rokade
                    lbrett.BrikkePlass(Bown, 9) = 56
                    lbrett.Brikker(Bown, 4) = lbrett.Brikker(Bown, 4) Xor (En << 56 Or En << 59)
                    lbrett.Brikker(Bown, 0) = lbrett.Brikker(Bown, 0) Xor (En << 56 Or En << 59)
                    lbrett.RuteBrikkeNr(56) = 9
                    lbrett.RuteFarge(56) = 1
                    lbrett.RuteBrikkeNr(59) = 0
                    lbrett.RuteFarge(59) = 2
                Else    'Lang rokade
                    lbrett.BrikkePlass(Bown, 16) = 63
                    lbrett.Brikker(Bown, 4) = lbrett.Brikker(Bown, 4) Xor (En << 61 Or En << 63)
                    lbrett.Brikker(Bown, 0) = lbrett.Brikker(Bown, 0) Xor (En << 61 Or En << 63)
                    lbrett.RuteBrikkeNr(63) = 16
                    lbrett.RuteFarge(63) = 1
                    lbrett.RuteBrikkeNr(61) = 0
                    lbrett.RuteFarge(61) = 2
                End If
            End If
        End If


        'UT fra "FlyttBrett"
        'Er det en ny dronning?
        If lUFlytt.NyDronning = True Then
            ' This runs after the piece is back on Fra under type 5, so toggling Fra in the type 1
            ' and type 5 boards turns it back into type 1; Poeng loses the 800 added.
            If Bown = 0 Then
                lbrett.Brikker(0, 1) = lbrett.Brikker(0, 1) Xor (En << Fra)
                lbrett.Brikker(0, 5) = lbrett.Brikker(0, 5) Xor (En << Fra)
                lbrett.BrikkeType(0, DBrikkeNr) = 1
                lbrett.Poeng(0) -= 800
            Else
                lbrett.Brikker(1, 1) = lbrett.Brikker(1, 1) Xor (En << Fra)
                lbrett.Brikker(1, 5) = lbrett.Brikker(1, 5) Xor (En << Fra)
                lbrett.BrikkeType(1, DBrikkeNr) = 1
                lbrett.Poeng(1) -= 800
            End If
        End If
        ' An en passant capture restores the removed piece under its saved number: on Til - 8 for
        ' a white mover, on Til + 8 for black.
        If lUFlytt.SPessent = True Then
            If Bown = 0 Then
                TilBrett = En << (Til - Åtte)
                lbrett.Brikker(1, 0) = lbrett.Brikker(1, 0) Xor TilBrett
                lbrett.Brikker(1, 1) = lbrett.Brikker(1, 1) Xor TilBrett
                lbrett.BrikkePlass(1, lUFlytt.PBrikkeNr) = Til - 8
                lbrett.BrikkeType(1, lUFlytt.PBrikkeNr) = 1
                lbrett.Poeng(1) += 100
                lbrett.RuteFarge(Til - 8) = 1
                lbrett.RuteBrikkeNr(Til - 8) = lUFlytt.PBrikkeNr
            Else
                TilBrett = En << (Til + Åtte)
                FlytteBrett = FlytteBrett Or TilBrett
                lbrett.Brikker(0, 0) = lbrett.Brikker(0, 0) Xor TilBrett
                lbrett.Brikker(0, 1) = lbrett.Brikker(0, 1) Xor TilBrett
                lbrett.BrikkePlass(0, lUFlytt.PBrikkeNr) = Til + 8
                lbrett.BrikkeType(0, lUFlytt.PBrikkeNr) = 1
                lbrett.Poeng(0) += 100
                lbrett.RuteFarge(Til + 8) = 0
                lbrett.RuteBrikkeNr(Til + 8) = lUFlytt.PBrikkeNr
            End If
        End If

        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)
        If Bown = 1 Then
            lbrett.Pessent = 0
        End If
        If Bown = 0 Then
            lbrett.Pessent = 0
        Else
            lbrett.Pessent = lUFlytt.Pessent
        End If


        ' The en passant file and check flag come back from the record Flytt2 saved.
        lbrett.Pessent = lUFlytt.Pessent
        lbrett.Sjakk = lUFlytt.Sjakk
    End Sub

End Module
