''' <summary>
''' Chooses a move for the side to move by iterative deepening over a recursive alpha-beta search,
''' with a quiescence search, static exchange scores and an opening-book lookup alongside it.
''' FinnTrekkbbIterativ sets the time limit and asks the book, clears the ordering tables, fills
''' BrikkerIgjen, and then calls FinnTrekkbb2 at rising depths. Each node probes the two
''' transposition tables, builds a scored move list through FinnAlleTrekk, plays moves with Flytt2
''' and undoes them with FlyttTilbake2 on the shared board bbBrett, and hands nodes at the depth
''' limit to Quis. The module-level tables (history, killers, subtree counts, depth of earlier best
''' moves) are written by the search and read back by the list builder to order the next node. The
''' Break flag, set at the hard time stop, unwinds every level. Scores are from the side to move's
''' view, with mates near ±30000 and ±9999 marking a node cut short by Break.
''' </summary>
Module Mod_Funksjoner

    '-----------------------------------------------------------------------------
    'Generelle funksjoner for bruk i motoren.
    '-----------------------------------------------------------------------------
    Public xboard As Boolean 'Forteller om løpet kjøres i xboard mode eller ei

    Public HMatt As Boolean  'Forteller at det er spilt hvitmatt-trekk
    Public SMatt As Boolean   'Forteller at det er spilt svartmatt-trekk
    Public Patt As Boolean  'Forteller at det ble patt

    Public BesteTrekk As String 'Inneholder beste trekk i linjeform. F.eks. e2e4

    ''' <summary>
    ''' Incremented once for each move Flytt2 accepts in FinnTrekkbb2 and FlyttAlleTrekk; the
    ''' subtree ordering score divides by it, and the reports add AntTrekkQuis to it as the node
    ''' total.
    ''' </summary>
    Public AntTrekkAnal As Long  'Teller opp antall trekk som er analysert
    ''' <summary>
    ''' Only the root level of FinnTrekkbb2 moves this forward. After each root move, SubTre gets
    ''' AntTrekkAnal minus this value, which is the node count of that move's subtree, and then this
    ''' value is set to AntTrekkAnal.
    ''' </summary>
    Public OldAntTrekkAnal As Long 'Teller opp fra forrige trekk, for subtre

    ''' <summary>
    ''' Incremented for each capture or promotion that Quis and QuisLE make on the board.
    ''' </summary>
    Public AntTrekkQuis As Long 'Teller opp antall trekk i Q-søket

    ''' <summary>
    ''' Inside FinnTrekkbbIterativ a Boolean parameter of the same name hides this field.
    ''' </summary>
    Public VarDybde As Integer 'Max dybden som FinnTrekkbbIterativ kan gå

    ''' <summary>
    ''' Set after the deepening loop to the last depth that finished (Linje - 1); the illegal-move
    ''' fallback starts its scan of AnalyseListe there.
    ''' </summary>
    Public MaxHintDybde As Byte 'Dybden på siste analyse

    Public HTeller As Integer

    ''' <summary>
    ''' FinnTrekkbb2 sets it once the clock passes TidHardStop. Every node tests it after each
    ''' pulled move and leaves at once with no best move, so the whole recursion unwinds; the driver
    ''' clears it before each depth.
    ''' </summary>
    Public Break As Boolean 'Denne settes = sann for å avslutte søket

    ''' <summary>
    ''' Game move number of the current search, capped at 230 by the driver (the field is a Byte).
    ''' It is saved with each transposition entry, and the replacement rule adds it to the depth, so
    ''' entries from earlier game moves give way.
    ''' </summary>
    Public HovedTrekk As Byte 'Trekknummeret vi er på ved start.

    ''' <summary>
    ''' Absolute deadline in My.Computer.Clock.TickCount milliseconds, set by FinnTrekkbbIterativ
    ''' and compared at the end of each FinnTrekkbb2 node.
    ''' </summary>
    Public TidHardStop As Long 'Når denne er passert må søket avsluttes.

    ''' <summary>
    ''' Once set, FinnTrekkbbIterativ no longer asks the book. It is set when FinnÅpning returns
    ''' nothing or when the game has reached move 20.
    ''' </summary>
    Public BokFerdig As Boolean 'Denne flagges og ingen bok brukes.

    Public AntMulti As Byte
    Public AktivMulti As Byte

    Public AntxPlass As Long

    Public gAntSEE As Long 'Denne teller opp antall kall til SEE-funksjonen

    ''' <summary>
    ''' Extra time in milliseconds, worked out next to TidHardStop in FinnTrekkbbIterativ.
    ''' </summary>
    Public EkstraTid As Long
    Public AntLMRFeil As Long

    'Globale variabler som settes i FinnTrekkbb2() og sier noe om de beste trekkene og verdien:
    Public gBFra, gBTil As Byte
    ''' <summary>
    ''' Root score that goes with gBFra/gBTil; the driver reports it in place of a ±9999 result from
    ''' an aborted depth.
    ''' </summary>
    Public gVerdi As Integer
    ''' <summary>
    ''' Set by FinnTrekkbb2 when the first root move fails low and the root widens its own window to
    ''' ±31000. The driver then keeps that result instead of searching the depth again with a full
    ''' window.
    ''' </summary>
    Public gAspFail As Boolean
    ''' <summary>
    ''' When true, root moves after the one that raised alpha are first tried with a zero window at
    ''' a before any full-window search.
    ''' </summary>
    Public gPVSOK As Boolean

    ''' <summary>
    ''' Sum of all SubTre counts, recomputed at the start of each deepening step.
    ''' </summary>
    Public gTotSub As Long

    ''' <summary>
    ''' Absolute material difference at the start of the search; a recapture is extended only while
    ''' the difference stays within 240 of it.
    ''' </summary>
    Public gStartPoeng As Integer

    Public BondeEval(1, 64) As Integer
    Public SpringerEval(1, 64) As Integer
    Public LøperEval(1, 64) As Integer

    Public TrekkListe(1, 50) As Byte

    ''' <summary>
    ''' Only index 0 counts: it holds the last depth at which a root move was best.
    ''' </summary>
    Public GodeTrekk(50, 64, 64) As Integer 'Trekk som er funnet best ved tidligere dybder

    ''' <summary>
    ''' FinnHashLinje stores the from-square of each move of the line it walks, by position in the
    ''' line; gTilLinje holds the matching to-squares.
    ''' </summary>
    Public gFraLinje(50) As Byte 'Brukes av FinnHashLinje
    Public gTilLinje(50) As Byte

    Public Killer(50, 2, 2) As Integer
    ''' <summary>
    ''' History counts per from/to pair, grown by Dybde squared each time a move raises alpha
    ''' outside IID. Entry (0,0) holds the running total, so the list builder can scale each count
    ''' into 2000-3000.
    ''' </summary>
    Public HistHeur(63, 63) As Integer

    ''' <summary>
    ''' Per-ply counts of alpha-raising moves that qualified as killers, with (ply,0,0) holding the
    ''' ply's total; the list builder scales these into 1-1001.
    ''' </summary>
    Public HistKiller(50, 63, 63) As Integer
    ''' <summary>
    ''' The two best killers of each ply by HistKiller count, slot 1 highest; MaxKillerFra and
    ''' MaxKillerTil hold their squares, and the list builders match moves against them.
    ''' </summary>
    Public MaxKiller(50, 2) As Integer
    Public MaxKillerFra(50, 2) As Byte
    Public MaxKillerTil(50, 2) As Byte

    ''' <summary>
    ''' Per-depth results of the current search, indexed by depth 1-50, with Verdi stored from
    ''' colour 0's view.
    ''' </summary>
    Public AnalyseListe(50) As AnalyseType

    Public MuligS(2, 8), RetnL(2, 4), RetnT(2, 4) As Integer
    Public nFra(5), nTil(5) As Byte

    ''' <summary>
    ''' Written only at the root: the node count of the last search of each root move. The list
    ''' builders turn it into 10000 plus its share of AntTrekkAnal times 500.
    ''' </summary>
    Public SubTre(63, 63) As Long 'Denne holder rede på hvilke trekk som bør forskes først. (Subtre-heuristikk)

    ''' <summary>
    ''' Per colour, the slots 1-16 whose BrikkeType is nonzero, with their count in AntBrikkerIgjen.
    ''' FinnTrekkbbIterativ fills them before searching, and the list builders, Quis, QuisLE and
    ''' SEE2 walk only these slots.
    ''' </summary>
    Public AntBrikkerIgjen(1) As Byte
    Public BrikkerIgjen(1, 16) As Byte

    ''' <summary>
    ''' Copies every from/to pair in LovligTabell for all 16 slots of one colour into 1-based arrays
    ''' in slot order, with no legality test and no scores; Antslag is only zeroed. Ant is a Byte,
    ''' and the caller's arrays must have room for every move of the position.
    ''' </summary>
    Sub FinnAlleTrekkUsortert(ByVal bbbrett As bbBrettType, ByVal Farge As Byte, ByRef FraTrekk() As Byte, ByRef TilTrekk() As Byte, ByRef Ant As Byte, ByRef Antslag As Byte)
        Dim ii, j As Byte
        Ant = 0
        Antslag = 0

        For ii = 1 To 16
            For j = 1 To bbbrett.AntTrekk(Farge, ii)
                Ant += 1
                FraTrekk(Ant) = bbbrett.BrikkePlass(Farge, ii)
                TilTrekk(Ant) = bbbrett.LovligTabell(Farge, ii).Tabell(j)
            Next j
        Next ii
    End Sub

    ''' <summary>
    ''' Builds an ordered move list from a board copy for a side in check; each pair from
    ''' LovligTabell must pass LovligTrekkSjakk. Moves with an ordering reason go into
    ''' FraTrekk/TilTrekk with a score in SorterVerdi and their count in AntSlag: 30000 table move,
    ''' 20000 IID move, 11000+ and 10000+ for earlier root results, 9000 promotions, 7950+SEE
    ''' captures, 8002 to 7990 killers, 2000-3000 history and 1-1001 ply history. The rest go
    ''' unscored into FraTrekk2/TilTrekk2 with their count in Ant. bPVS is set for a table or IID
    ''' move or for a capture gaining more than 50.
    ''' </summary>
    Sub FinnAlleTrekkSjakk(ByVal bbbrett As bbBrettType, ByVal Farge As Byte, ByVal RDybde As Byte, ByVal zFra As Byte, ByVal ZTil As Byte, ByVal AspFra As Byte, ByVal AspTil As Byte, ByRef bPVS As Boolean, ByRef FraTrekk() As Byte, ByRef TilTrekk() As Byte, ByRef FraTrekk2() As Byte, ByRef TilTrekk2() As Byte, ByRef SorterVerdi() As Integer, ByRef Ant As Integer, ByRef AntSlag As Byte, ByVal lzTrekk As Boolean, ByVal NodeType As Byte)
        Dim ii, j, TrekkFra, TrekkTil As Byte
        Dim SEETemp As Integer
        Ant = 0
        AntSlag = 0

        ' Walks only the slots in BrikkerIgjen, so that list has to be filled for the board before
        ' this runs.
        For ii = 1 To AntBrikkerIgjen(Farge)
            For j = 1 To bbbrett.AntTrekk(Farge, BrikkerIgjen(Farge, ii))
                TrekkFra = bbbrett.BrikkePlass(Farge, BrikkerIgjen(Farge, ii))
                TrekkTil = bbbrett.LovligTabell(Farge, BrikkerIgjen(Farge, ii)).Tabell(j)
                ' Only moves that answer the check enter either list.
                If LovligTrekkSjakk(bbbrett, TrekkFra, TrekkTil) = True Then
                    If TrekkFra = zFra And TrekkTil = ZTil Then 'Hash-trekk
                        AntSlag += 1
                        ' The table move outranks every other band, so FinnNesteTrekk picks it
                        ' first.
                        SorterVerdi(AntSlag) = 30000
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                        bPVS = True
                    ElseIf TrekkFra = AspFra And TrekkTil = AspTil Then 'IID trekk
                        AntSlag += 1
                        SorterVerdi(AntSlag) = 20000
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                        bPVS = True
                    Else
                        ' At the root only, a move that was best at an earlier depth scores 11000
                        ' plus that depth; for example, it scores 11004 after it led at depth 4.
                        If RDybde = 0 And GodeTrekk(0, TrekkFra, TrekkTil) > 0 Then  'Tatte trekk
                            AntSlag += 1
                            SorterVerdi(AntSlag) = 11000 + GodeTrekk(0, TrekkFra, TrekkTil)
                            FraTrekk(AntSlag) = TrekkFra
                            TilTrekk(AntSlag) = TrekkTil
                        End If
                        If RDybde = 0 And SubTre(TrekkFra, TrekkTil) > 0 Then  'Subtre-trekk
                            AntSlag += 1
                            ' Scales the move's subtree size to its share of all nodes: a subtree
                            ' of 2000 with AntTrekkAnal at 10000 gives 2000 times 500 / 10000 =
                            ' 100, so the move scores 10100.
                            SorterVerdi(AntSlag) = Math.Round(SubTre(TrekkFra, TrekkTil) * 500 / AntTrekkAnal) + 10000
                            FraTrekk(AntSlag) = TrekkFra
                            TilTrekk(AntSlag) = TrekkTil
                        Else
                            SEETemp = 0

                            ' A type-1 piece reaching the last rank for its colour (rank 8 for
                            ' colour 0, rank 1 for colour 1) scores 9000 when SEE is above -50,
                            ' and the GoTo skips the capture and killer bands. A promotion that
                            ' fails SEE falls through to them.
                            If Farge = 0 Then
                                If bbbrett.BrikkeType(0, bbbrett.RuteBrikkeNr(TrekkFra)) = 1 And Rute2Y(TrekkTil) = 8 Then
                                    SEETemp = SEE(TrekkFra, TrekkTil)
                                    If SEETemp > -50 Then
                                        AntSlag += 1
                                        SorterVerdi(AntSlag) = 9000
                                        FraTrekk(AntSlag) = TrekkFra
                                        TilTrekk(AntSlag) = TrekkTil
                                        GoTo NesteTrekk
                                    End If
                                End If
                            Else
                                If bbbrett.BrikkeType(1, bbbrett.RuteBrikkeNr(TrekkFra)) = 1 And Rute2Y(TrekkTil) = 1 Then
                                    SEETemp = SEE(TrekkFra, TrekkTil)
                                    If SEETemp > -50 Then
                                        AntSlag += 1
                                        SorterVerdi(AntSlag) = 9000
                                        FraTrekk(AntSlag) = TrekkFra
                                        TilTrekk(AntSlag) = TrekkTil
                                        GoTo NesteTrekk
                                    End If
                                End If
                            End If
                            ' A target square holding a piece of the other colour is a capture,
                            ' since RuteFarge 2 is an empty square. The score 7950 + SEE puts a
                            ' capture gaining 300 at 8250, above the killers, and one losing 40 at
                            ' 7910, below them. Captures at -50 or worse drop to the later bands.
                            If bbbrett.RuteFarge(TrekkTil) <> 2 And bbbrett.RuteFarge(TrekkTil) <> Farge Then
                                'Slag er umiddelbart interessante
                                SEETemp = SEE(TrekkFra, TrekkTil)
                                If SEETemp > -50 Then
                                    AntSlag += 1
                                    SorterVerdi(AntSlag) = SEETemp + 7950
                                    FraTrekk(AntSlag) = TrekkFra
                                    TilTrekk(AntSlag) = TrekkTil
                                    If SEETemp > 50 Then
                                        bPVS = True
                                    End If
                                    GoTo NesteTrekk
                                End If
                            End If

                            ' Killer bands: this ply's two killers score 8002 and 8001, then the
                            ' killers stored two plies deeper score 7991 and 7990.
                            If TrekkFra = MaxKillerFra(RDybde, 1) And TrekkTil = MaxKillerTil(RDybde, 1) Then 'Kun killers i hovedvariantsøk, for å spare plass.
                                AntSlag += 1
                                SorterVerdi(AntSlag) = 8002
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                            ElseIf TrekkFra = MaxKillerFra(RDybde, 2) And TrekkTil = MaxKillerTil(RDybde, 2) Then
                                AntSlag += 1
                                SorterVerdi(AntSlag) = 8001
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                            ElseIf TrekkFra = MaxKillerFra(RDybde + 2, 1) And TrekkTil = MaxKillerTil(RDybde + 2, 1) Then
                                AntSlag += 1
                                SorterVerdi(AntSlag) = 7991
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                            ElseIf TrekkFra = MaxKillerFra(RDybde + 2, 2) And TrekkTil = MaxKillerTil(RDybde + 2, 2) Then
                                AntSlag += 1
                                SorterVerdi(AntSlag) = 7990
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                            ElseIf HistHeur(TrekkFra, TrekkTil) / (HistHeur(0, 0) + 1) > 0 Then
                                AntSlag += 1
                                SorterVerdi(AntSlag) = Math.Round(HistHeur(TrekkFra, TrekkTil) / HistHeur(0, 0) * 1000) + 2000
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                            ElseIf HistKiller(RDybde, TrekkFra, TrekkTil) / (HistKiller(RDybde, 0, 0) + 1) > 0 Then
                                AntSlag += 1
                                SorterVerdi(AntSlag) = Math.Round(HistKiller(RDybde, TrekkFra, TrekkTil) / HistKiller(RDybde, 0, 0) * 1000) + 1
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                            ElseIf 0 And GodeTrekk(RDybde, TrekkFra, TrekkTil) <> 0 Then
                                AntSlag += 1
                                SorterVerdi(AntSlag) = GodeTrekk(RDybde, TrekkFra, TrekkTil) - 5500
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                            Else
                                Ant += 1
                                FraTrekk2(Ant) = TrekkFra
                                TilTrekk2(Ant) = TrekkTil
                            End If
                        End If
                    End If
                End If
NesteTrekk:
            Next j
        Next ii
    End Sub

    ''' <summary>
    ''' Same ordering as FinnAlleTrekkSjakk, but on the shared bbBrett and with no legality filter.
    ''' It adds the second table's move at 20000 and uses one ElseIf chain, so each move lands in
    ''' exactly one band. FinnTrekkbb2 passes 64 for any hint it lacks, and since squares run 0-63
    ''' such a hint matches nothing; AspFra/AspTil carry the caller's incoming BFra/BTil. RDybde
    ''' stays below 45 here because FinnTrekkbb2 hands deeper plies to Quis, which keeps RDybde + 2
    ''' inside the 0-50 killer arrays.
    ''' </summary>
    Sub FinnAlleTrekk(ByVal Farge As Byte, ByVal RDybde As Byte, ByVal zFra As Byte, ByVal ZTil As Byte, ByVal zFra2 As Byte, ByVal ZTil2 As Byte, ByVal AspFra As Byte, ByVal AspTil As Byte, ByRef bPVS As Boolean, ByRef FraTrekk() As Byte, ByRef TilTrekk() As Byte, ByRef FraTrekk2() As Byte, ByRef TilTrekk2() As Byte, ByRef SorterVerdi() As Integer, ByRef Ant As Integer, ByRef AntSlag As Byte, ByVal lzTrekk As Boolean)
        Dim ii, j, TrekkFra As Byte
        Dim TrekkTil As Byte
        Dim SEETemp As Integer
        Ant = 0
        AntSlag = 0
        For ii = 1 To AntBrikkerIgjen(Farge)
            ' The from-square is read once per slot, as it is the same for all of that piece's
            ' targets.
            TrekkFra = bbBrett.BrikkePlass(Farge, BrikkerIgjen(Farge, ii))
            For j = 1 To bbBrett.AntTrekk(Farge, BrikkerIgjen(Farge, ii))
                TrekkTil = bbBrett.LovligTabell(Farge, BrikkerIgjen(Farge, ii)).Tabell(j)
                If TrekkFra = zFra And TrekkTil = ZTil Then 'Hash-trekk
                    AntSlag += 1
                    SorterVerdi(AntSlag) = 30000
                    FraTrekk(AntSlag) = TrekkFra
                    TilTrekk(AntSlag) = TrekkTil
                    bPVS = True
                ElseIf TrekkFra = zFra2 And TrekkTil = ZTil2 Then 'Hash-trekk fra tabell 2
                    AntSlag += 1
                    SorterVerdi(AntSlag) = 20000
                    FraTrekk(AntSlag) = TrekkFra
                    TilTrekk(AntSlag) = TrekkTil
                    bPVS = True
                ElseIf TrekkFra = AspFra And TrekkTil = AspTil Then 'IID trekk
                    AntSlag += 1
                    SorterVerdi(AntSlag) = 20000
                    FraTrekk(AntSlag) = TrekkFra
                    TilTrekk(AntSlag) = TrekkTil
                    bPVS = True
                ElseIf RDybde = 0 And GodeTrekk(0, TrekkFra, TrekkTil) > 0 Then  'Tatte trekk
                    AntSlag += 1
                    SorterVerdi(AntSlag) = 11000 + GodeTrekk(0, TrekkFra, TrekkTil)
                    FraTrekk(AntSlag) = TrekkFra
                    TilTrekk(AntSlag) = TrekkTil
                ElseIf RDybde = 0 And SubTre(TrekkFra, TrekkTil) > 0 Then  'Subtre-trekk
                    AntSlag += 1
                    SorterVerdi(AntSlag) = Math.Round(SubTre(TrekkFra, TrekkTil) * 500 / AntTrekkAnal) + 10000
                    FraTrekk(AntSlag) = TrekkFra
                    TilTrekk(AntSlag) = TrekkTil
                Else
                    SEETemp = 0

                    If Farge = 0 Then
                        If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(TrekkFra)) = 1 And Rute2Y(TrekkTil) = 8 Then
                            SEETemp = SEE(TrekkFra, TrekkTil)
                            If SEETemp > -50 Then
                                AntSlag += 1
                                SorterVerdi(AntSlag) = 9000
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                                GoTo NesteTrekk
                            End If
                        End If
                    Else
                        If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(TrekkFra)) = 1 And Rute2Y(TrekkTil) = 1 Then
                            SEETemp = SEE(TrekkFra, TrekkTil)
                            If SEETemp > -50 Then
                                AntSlag += 1
                                SorterVerdi(AntSlag) = 9000
                                FraTrekk(AntSlag) = TrekkFra
                                TilTrekk(AntSlag) = TrekkTil
                                GoTo NesteTrekk
                            End If
                        End If
                    End If
                    ' SEE decides the capture band, and a capture with SEE above 50 also sets
                    ' bPVS.
                    If bbBrett.RuteFarge(TrekkTil) <> 2 And bbBrett.RuteFarge(TrekkTil) <> Farge Then
                        'Slag er umiddelbart interessante
                        SEETemp = SEE(TrekkFra, TrekkTil)
                        If SEETemp > -50 Then
                            AntSlag += 1
                            SorterVerdi(AntSlag) = SEETemp + 7950
                            FraTrekk(AntSlag) = TrekkFra
                            TilTrekk(AntSlag) = TrekkTil
                            If SEETemp > 50 Then
                                bPVS = True
                            End If
                            GoTo NesteTrekk
                        End If
                    End If

                    If TrekkFra = MaxKillerFra(RDybde, 1) And TrekkTil = MaxKillerTil(RDybde, 1) Then 'Kun killers i hovedvariantsøk, for å spare plass.
                        AntSlag += 1
                        SorterVerdi(AntSlag) = 8002
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                    ElseIf TrekkFra = MaxKillerFra(RDybde, 2) And TrekkTil = MaxKillerTil(RDybde, 2) Then
                        AntSlag += 1
                        SorterVerdi(AntSlag) = 8001
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                    ElseIf TrekkFra = MaxKillerFra(RDybde + 2, 1) And TrekkTil = MaxKillerTil(RDybde + 2, 1) Then
                        AntSlag += 1
                        SorterVerdi(AntSlag) = 7991
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                    ElseIf TrekkFra = MaxKillerFra(RDybde + 2, 2) And TrekkTil = MaxKillerTil(RDybde + 2, 2) Then
                        AntSlag += 1
                        SorterVerdi(AntSlag) = 7990
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                    ElseIf HistHeur(TrekkFra, TrekkTil) / (HistHeur(0, 0) + 1) > 0 Then
                        AntSlag += 1
                        SorterVerdi(AntSlag) = Math.Round(HistHeur(TrekkFra, TrekkTil) / HistHeur(0, 0) * 1000) + 2000
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                    ElseIf HistKiller(RDybde, TrekkFra, TrekkTil) / (HistKiller(RDybde, 0, 0) + 1) > 0 Then
                        AntSlag += 1
                        SorterVerdi(AntSlag) = Math.Round(HistKiller(RDybde, TrekkFra, TrekkTil) / HistKiller(RDybde, 0, 0) * 1000) + 1
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                    ElseIf 0 And GodeTrekk(RDybde, TrekkFra, TrekkTil) <> 0 Then
                        AntSlag += 1
                        SorterVerdi(AntSlag) = GodeTrekk(RDybde, TrekkFra, TrekkTil) - 5500
                        FraTrekk(AntSlag) = TrekkFra
                        TilTrekk(AntSlag) = TrekkTil
                    Else
                        Ant += 1
                        FraTrekk2(Ant) = TrekkFra
                        TilTrekk2(Ant) = TrekkTil
                    End If
                End If
NesteTrekk:
            Next j
        Next ii
    End Sub

    ''' <summary>
    ''' One selection-sort step: it scans Start..Ant for the highest SorterVerdi, returns that index
    ''' with the score in MaxVerdi, and overwrites the slot with -30000 so later calls pass over it.
    ''' Ties go to the lower index. With scores {8250, 30000, 2100} it returns 2 and leaves {8250,
    ''' -30000, 2100}. When every score left is -30000 or lower, iMax stays 0 and index 0 is
    ''' returned.
    ''' </summary>
    Function FinnNesteTrekk(ByVal Start As Byte, ByVal Ant As Byte, ByRef SorterVerdi() As Integer, ByRef MaxVerdi As Integer) As Byte
        Dim ii, iMax As Byte
        MaxVerdi = -30000
        For ii = Start To Ant
            If SorterVerdi(ii) > MaxVerdi Then
                MaxVerdi = SorterVerdi(ii)
                iMax = ii
            End If
        Next ii
        ' Marking the picked slot is what lets repeated calls walk the list best-first without
        ' sorting it.
        SorterVerdi(iMax) = -30000
        FinnNesteTrekk = iMax
    End Function

    ''' <summary>
    ''' Linear search for a move; returns its 1-based index, or 0 when it is not among the first Ant
    ''' entries.
    ''' </summary>
    Function FinnTrekkPlass(ByRef FraTrekk() As Byte, ByRef TilTrekk() As Byte, ByVal Fra As Byte, ByVal Til As Byte, ByVal Ant As Byte) As Byte
        Dim ii As Byte
        FinnTrekkPlass = 0
        For ii = 1 To Ant
            If FraTrekk(ii) = Fra And TilTrekk(ii) = Til Then
                Return ii
            End If
        Next ii
    End Function

    ''' <summary>
    ''' Negamax alpha-beta over the shared bbBrett. The score is from Farge's view inside the window
    ''' a..b, and BFra/BTil come in as a hint move and go out as the best move (64 when there is
    ''' none). Dybde is the remaining depth and may be fractional after extensions; RDybde is the
    ''' ply from the root and indexes the path keys in TidlTrekk. InnRute, lSlagtrekk and VarSjakk1
    ''' describe the parent's move: its target square, whether it captured, and whether it gave
    ''' check. bIID marks a search run for internal iterative deepening, which leaves the ordering
    ''' tables and the root globals alone.
    ''' </summary>
    Function FinnTrekkbb2(ByRef BFra As Byte, ByRef BTil As Byte, ByVal OK0 As Boolean, ByVal Farge As Integer, ByVal Dybde As Single, ByVal MaxDybde As Integer, ByVal TidlTrekk() As ULong, Optional ByVal a As Integer = -31000, Optional ByVal b As Integer = 31000, Optional ByVal InnRuteFra As Byte = 64, Optional ByVal InnRute As Byte = 64, Optional ByVal lSlagtrekk As Boolean = False, Optional ByVal VarSjakk1 As Boolean = False, Optional ByVal VarSjakk2 As Boolean = False, Optional ByVal RDybde As Byte = 0, Optional ByVal iNodeType As Byte = 0, Optional ByVal LMRRed As Boolean = False, Optional ByRef InnMattTrekk As Boolean = False, Optional ByVal bIID As Boolean = False) As Integer
        'Beregner beste trekk rekursivt ved bruk av bitBoard.
        'BFra og BTil settes til det beste trekket
        'Returverdi er verdien av brettet som følge av beste trekk.
        Dim bPVS As Boolean
        Dim VerdiX As Integer
        Dim TilbakeFlyttType As UFlyttType
        Dim SlåttType As Byte
        Dim LzTrekk As Boolean
        Dim AspFra, AspTil As Byte
        Dim AntTrekk, i, iAntSlag, lFra, lTil As Byte
        Dim lSlagtrekk2 As Boolean
        Dim lv As Integer
        Dim FlereTrekk As Boolean
        Dim SFraTrekk(90), STilTrekk(90), SFraTrekk2(90), STilTrekk2(90) As Byte
        Dim SVerdi(90) As Integer
        Dim ListeLaget, GodtSlag, ErSlag As Boolean
        Dim ii, jj As Byte
        Dim lMaxi As Integer
        Dim lBFra, lBTil, TrekkFra, TrekkTil As Byte
        Dim Hashnummer, lZobrist As ULong
        Dim lInnMatt As Boolean
        Dim LMRReduksjon As Single
        Dim lPVS As Boolean
        Dim Nodetype As Byte
        Dim lSEEVerdi As Integer
        Dim lTidlTrekk(50) As ULong
        Dim lSVerdi As Byte
        Dim lVerdi1 As Integer
        Dim Reduksjon As Byte
        Dim lFramskyndet As Boolean
        Dim lRepetisjon As Boolean
        Dim Extend As Single
        Dim zFra, ZTil, zFra2, ZTil2 As Byte
        Dim TrekkPlass, IIDPlass As Byte
        Dim IIDa, IIDb, IIDVerdi As Integer

        ' lv starts at -9999 and keeps that value if Break ends the node before a result is set;
        ' the parent then sees 9999 and ignores it.
        lv = -9999
        ' lVerdi1 starts below any window, so the move loop's lVerdi1 < b test passes when no
        ' null-move search ran.
        lVerdi1 = -31500
        lInnMatt = False

        'Henter Zobrist-nøkkelen
        Hashnummer = bbBrett.Zobrist Mod HashSize
        ' 64 marks no best move, as squares run 0-63.
        lBFra = 64
        lBTil = 64

        'Sjekker transposisjonstabellen, og avslutter eventuelt med et kutt
        If TranspTabell(Hashnummer).Zobrist = bbBrett.Zobrist And Dybde <= TranspTabell(Hashnummer).Dybde And RDybde >= 0.5 Then
            If TranspTabell(Hashnummer).Type = 1 And TranspTabell(Hashnummer).Verdi >= a And TranspTabell(Hashnummer).Verdi <= b Then
                lv = TranspTabell(Hashnummer).Verdi   'Vi har fått PVS
                BFra = TranspTabell(Hashnummer).Fra
                BTil = TranspTabell(Hashnummer).Til
                GoTo Ferdig
            ElseIf TranspTabell(Hashnummer).Type = 2 And TranspTabell(Hashnummer).Verdi <= a Then
                lv = TranspTabell(Hashnummer).Verdi   'Vi har fått All
                BFra = TranspTabell(Hashnummer).Fra
                BTil = TranspTabell(Hashnummer).Til
                GoTo Ferdig
            ElseIf TranspTabell(Hashnummer).Type = 3 And TranspTabell(Hashnummer).Verdi >= b Then
                lv = TranspTabell(Hashnummer).Verdi   'Vi har fått cut
                BFra = TranspTabell(Hashnummer).Fra
                BTil = TranspTabell(Hashnummer).Til
                GoTo Ferdig
            End If
        ElseIf TranspTabell2(Hashnummer).Zobrist = bbBrett.Zobrist And Dybde <= TranspTabell2(Hashnummer).Dybde And RDybde >= 0.5 Then
            If TranspTabell2(Hashnummer).Type = 1 And TranspTabell2(Hashnummer).Verdi >= a And TranspTabell2(Hashnummer).Verdi <= b Then
                lv = TranspTabell2(Hashnummer).Verdi   'Vi har fått PVS
                BFra = TranspTabell2(Hashnummer).Fra
                BTil = TranspTabell2(Hashnummer).Til
                GoTo Ferdig
            ElseIf TranspTabell2(Hashnummer).Type = 2 And TranspTabell2(Hashnummer).Verdi <= a Then
                lv = TranspTabell2(Hashnummer).Verdi   'Vi har fått All
                BFra = TranspTabell2(Hashnummer).Fra
                BTil = TranspTabell2(Hashnummer).Til
                GoTo Ferdig
            ElseIf TranspTabell2(Hashnummer).Type = 3 And TranspTabell2(Hashnummer).Verdi >= b Then
                lv = TranspTabell2(Hashnummer).Verdi   'Vi har fått cut
                BFra = TranspTabell2(Hashnummer).Fra
                BTil = TranspTabell2(Hashnummer).Til
                GoTo Ferdig
            End If
        End If

        ' At the horizon, a checked or threatened position gets 0.8 more depth from EkstraExtend.
        ' Dybde 0 becomes 0.8, which passes the 0.5 test below and gives a full node.
        If Dybde < 0.5 Then
            Dybde += EkstraExtend(bbBrett)
        End If

        ' Plies from 45 on always go to Quis, which keeps the ply-indexed arrays (sized 50) in
        ' range; 16 caps the depth of the capture search.
        If Dybde < 0.5 Or RDybde >= 45 Then
            'Q-søk
            lv = Quis(16, Farge, a, b, BFra, BTil, RDybde, 0)
        Else
            ' Bound type stored with the result: 2 until a move raises a, 1 (exact) once one does,
            ' and 3 after a beta cut. These codes match the probe above.
            lSVerdi = 2 'Settes til All

            ' The incoming BFra/BTil are kept as lFra/lTil, which FinnAlleTrekk receives in its
            ' IID slot at 20000.
            lFra = BFra
            lTil = BTil 'Husker bTrekket

            lSlagtrekk2 = bbBrett.Sjakk
            BFra = 64
            BTil = 64
            'Trekkene
            For ii = 1 To RDybde
                lTidlTrekk(ii) = TidlTrekk(ii)
            Next ii

            'NullMoveSearch. Bondesluttspill og trekktvang er vanskelige.
            If bbBrett.Pessent = 0 And OK0 = True And Dybde > 0 And bbBrett.Sjakk = False And bbBrett.Poeng(Farge) - bbBrett.AntBrikker(Farge, 1) * 100 > 15000 And lSlagtrekk = False And MaxDybde > 0 Then
                bbBrett.Zobrist = bbBrett.Zobrist Xor 1UL
                bbBrett.Tur = ByttFarge(bbBrett.Tur)
                If Dybde > 6 Then
                    Reduksjon = 3
                Else
                    Reduksjon = 2
                End If
                ' OK0 is False for the child, so two null moves never follow each other. A result
                ' of at least b returns b at once, without a table store.
                lVerdi1 = -FinnTrekkbb2(lBFra, lBTil, False, ByttFarge(Farge), Dybde - 1 - Reduksjon, MaxDybde, lTidlTrekk, -b, -b + 1, 64, 64, False, False, False, RDybde + 2, 0, True, lInnMatt, bIID)
                bbBrett.Tur = ByttFarge(bbBrett.Tur)
                bbBrett.Zobrist = bbBrett.Zobrist Xor 1UL
                If lVerdi1 >= b Then
                    Return b
                End If
                ' The null-move child's best move is the opponent's, not a move for this node.
                lBFra = 64
                lBTil = 64
            End If

            iAntSlag = 0
            AntTrekk = 1
            ' The table move counts only when the stored key equals the full position key;
            ' otherwise 64 matches no move.
            If bbBrett.Zobrist = TranspTabell(Hashnummer).Zobrist Then
                zFra = TranspTabell(Hashnummer).Fra
                ZTil = TranspTabell(Hashnummer).Til
            Else
                zFra = 64
                ZTil = 64
            End If

            If bbBrett.Zobrist = TranspTabell2(Hashnummer).Zobrist Then
                zFra2 = TranspTabell2(Hashnummer).Fra
                ZTil2 = TranspTabell2(Hashnummer).Til
            Else
                zFra2 = 64
                ZTil2 = 64
            End If

            ListeLaget = False
            i = 0
            lFramskyndet = False
            ' Hashnummer is reused for the children below, so this node's slot is kept here for
            ' the store at the end.
            lZobrist = Hashnummer

            ' ii counts list positions pulled and i counts moves actually played, so pruned and
            ' rejected moves raise only ii.
            FlereTrekk = True
            ii = 1
            While FlereTrekk
                ErSlag = False
                GodtSlag = False
                ' After a beta cut lVerdi1 is at least b, so the next pass lands in the Else
                ' branch and ends the loop.
                If lVerdi1 < b Then
                    'Lager trekklisten
                    If ListeLaget = False Then
                        ' LovligTabell is recomputed for the current position, and the list is
                        ' built only once, on the first pass.
                        BeregnAlleBrikker()
                        If RDybde < 5 And Dybde > 2 Then
                            FinnAlleTrekk(Farge, RDybde, zFra, ZTil, zFra2, ZTil2, lFra, lTil, bPVS, SFraTrekk, STilTrekk, SFraTrekk2, STilTrekk2, SVerdi, AntTrekk, iAntSlag, LzTrekk)
                        Else
                            FinnAlleTrekk(Farge, RDybde, zFra, ZTil, zFra2, ZTil2, lFra, lTil, bPVS, SFraTrekk, STilTrekk, SFraTrekk2, STilTrekk2, SVerdi, AntTrekk, iAntSlag, LzTrekk)
                        End If
                        ListeLaget = True
                    End If

                    'Henter beste trekk
                    If ii > iAntSlag Then
                        TrekkFra = SFraTrekk2(ii - iAntSlag)
                        TrekkTil = STilTrekk2(ii - iAntSlag)
                    Else
                        TrekkPlass = FinnNesteTrekk(1, iAntSlag, SVerdi, VerdiX)
                        TrekkFra = SFraTrekk(TrekkPlass)
                        TrekkTil = STilTrekk(TrekkPlass)
                        ' IID runs on the first pick only when it scores below 18000, which means
                        ' neither a table move nor a 20000 hint is present, with more than 4 plies
                        ' left and not already inside IID. It searches this same position
                        ' shallower (Dybde - 3 at node type 0, otherwise depth 2) with bIID set,
                        ' and its best move lands in AspFra/AspTil.
                        If ii = 1 And VerdiX < 18000 And Dybde > 4 And bIID = False Then
                            'Intern iterativ fordypning
                            IIDa = a
                            IIDb = b
                            If iNodeType = 0 Then
                                IIDVerdi = -FinnTrekkbb2(AspFra, AspTil, False, Farge, Dybde - 3, CInt(Dybde - 3), lTidlTrekk, IIDa, IIDb, 64, 64, False, False, False, RDybde + 1, 0, True, lInnMatt, True)
                            Else
                                IIDVerdi = -FinnTrekkbb2(AspFra, AspTil, False, Farge, 2, 2, lTidlTrekk, IIDa, IIDb, 64, 64, False, False, False, RDybde + 1, 0, True, lInnMatt, True)
                            End If

                            ' The IID move replaces the first pick only when it is a real move and
                            ' lies in the scored list. The pick then gets its score back so it
                            ' comes later, the IID move's slot is marked -30000, and VerdiX
                            ' becomes 18000. An IID move that sits in the quiet list is not found,
                            ' and the first pick stands.
                            If (AspFra <> TrekkFra Or AspTil <> TrekkTil) And AspFra <> 64 And AspTil <> 64 And AspFra <> AspTil Then
                                SVerdi(TrekkPlass) = VerdiX
                                IIDPlass = FinnTrekkPlass(SFraTrekk, STilTrekk, AspFra, AspTil, iAntSlag)
                                If IIDPlass > 0 Then
                                    TrekkFra = AspFra
                                    TrekkTil = AspTil
                                    SVerdi(TrekkPlass) = VerdiX
                                    SVerdi(IIDPlass) = -30000
                                    VerdiX = 18000
                                End If
                            End If
                        End If
                    End If

                    ' FlereTrekk only stops the loop after this pass, so the last move is still
                    ' searched.
                    If ii >= AntTrekk + iAntSlag Then
                        FlereTrekk = False
                    End If

                    ' RuteFarge 2 means an empty square, so ErSlag marks a capture.
                    ' SlåttType keeps the captured piece's type for the pawn-endgame
                    ' extension.
                    If bbBrett.RuteFarge(TrekkTil) <> 2 Then
                        ErSlag = True
                        SlåttType = bbBrett.BrikkeType(ByttFarge(Farge), bbBrett.RuteBrikkeNr(TrekkTil))
                    End If

                    ' GodtSlag covers captures picked from the SEE band or above. lSEEVerdi undoes
                    ' the +7950, so 8250 gives 300, and it is added to the futility margins below.
                    If ErSlag = True And VerdiX >= 7900 Then
                        GodtSlag = True
                        lSEEVerdi = VerdiX - 7950
                    Else
                        lSEEVerdi = 0
                    End If

                    Extend = 0

                    'Futility pruning
                    If Dybde <= 1 And i > 1 And ErSlag = False And bbBrett.Poeng(Farge) - bbBrett.Poeng(ByttFarge(Farge)) + 200 < a Then
                        If bbBrett.BrikkeType(Farge, bbBrett.RuteBrikkeNr(TrekkFra)) = 1 Then
                            If Farge = 0 Then
                                If TrekkTil < 47 Then
                                    If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                        GoTo LMT
                                    End If
                                End If
                            Else
                                If TrekkTil > 15 Then
                                    If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                        GoTo LMT
                                    End If
                                End If
                            End If
                        Else
                            If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                GoTo LMT
                            End If
                        End If
                    End If

                    ' With 1 < Dybde <= 2 the margin is 300 plus the move's SEE gain, and captures
                    ' are tested too. SEE 100 with material -500 gives -100, below a = 0, so the
                    ' move is skipped unless it gives check.
                    If Dybde > 1 And Dybde <= 2 And i > 1 And bbBrett.Poeng(Farge) - bbBrett.Poeng(ByttFarge(Farge)) + lSEEVerdi + 300 < a Then
                        If bbBrett.BrikkeType(Farge, bbBrett.RuteBrikkeNr(TrekkFra)) = 1 Then
                            If Farge = 0 Then
                                If TrekkTil < 47 Then
                                    If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                        GoTo LMT
                                    End If
                                End If
                            Else
                                If TrekkTil > 15 Then
                                    If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                        GoTo LMT
                                    End If
                                End If
                            End If
                        Else
                            If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                GoTo LMT
                            End If
                        End If
                    End If

                    ' With 2 < Dybde <= 3 the margin is 500 plus the SEE gain, and only
                    ' non-captures are tested.
                    If i > 1 And Dybde > 2 And Dybde <= 3 And bbBrett.Poeng(Farge) - bbBrett.Poeng(ByttFarge(Farge)) + lSEEVerdi + 500 < a And ErSlag = False Then
                        If bbBrett.BrikkeType(Farge, bbBrett.RuteBrikkeNr(TrekkFra)) = 1 Then
                            If Farge = 0 Then
                                If TrekkTil < 47 Then
                                    If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                        GoTo LMT
                                    End If
                                End If
                            Else
                                If TrekkTil > 15 Then
                                    If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                        GoTo LMT
                                    End If
                                End If
                            End If
                        Else
                            If SetterSjakk(TrekkFra, TrekkTil, Farge, bbBrett.BrikkePlass(ByttFarge(Farge), 13)) = False Then
                                GoTo LMT
                            End If
                        End If
                    End If

                    ' FlyttTilbake2 below runs whether or not Flytt2 accepted the move, so every
                    ' move that reaches Flytt2 is undone once.
                    If Flytt2(TrekkFra, TrekkTil, TilbakeFlyttType) Then
                        AntTrekkAnal += 1
                        i += 1

                        ' Scored 0 without searching: a non-capture with no type-1 piece at
                        ' TrekkFra once Trekk50 passes 99, or a position where both sides have no
                        ' type-1 pieces and are under 15400 points each.
                        If (bbBrett.Trekk50 > 99 And ErSlag = False And bbBrett.BrikkeType(Farge, bbBrett.RuteBrikkeNr(TrekkFra)) <> 1) Or (bbBrett.Poeng(0) < 15400 And bbBrett.Brikker(0, 1) = 0 And bbBrett.Poeng(1) < 15400 And bbBrett.Brikker(1, 1) = 0) Then
                            lVerdi1 = 0
                        Else
                            ' This position's key goes into the path at ply RDybde + 1, where the
                            ' children's repetition scan looks for it.
                            lTidlTrekk(RDybde + 1) = bbBrett.Zobrist
                            'Sjekk om vi er i root, eller i en variant.
                            If iNodeType = 0 Then 'Root
                                If i = 1 Then
                                    Nodetype = 0
                                Else
                                    Nodetype = 1
                                End If
                            ElseIf iNodeType = 1 Then 'PV
                                Nodetype = 2
                            Else 'Cut
                                Nodetype = 1
                            End If

                            ' BFra/BTil are handed to the child by reference as its hint, so 64
                            ' here means no hint. The child's best move comes back in them and is
                            ' replaced by lBFra/lBTil after the loop.
                            BFra = 64
                            BTil = 64

                            Hashnummer = bbBrett.Zobrist Mod HashSize
                            lRepetisjon = False
                            ' A position equal to any earlier one on this path, or recorded in
                            ' SpilteTrekk from the game, scores 0 as a repetition.
                            For jj = 1 To RDybde
                                If bbBrett.Zobrist = lTidlTrekk(jj) Then 'Repetisjon
                                    lRepetisjon = True
                                End If
                            Next jj
                            If lRepetisjon Or SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Zobrist = bbBrett.Zobrist Then
                                lVerdi1 = 0
                            Else
                                lPVS = True
                                lSlagtrekk2 = bbBrett.Sjakk

                                'Slagveksling ned mot bondesluttspill forlenges
                                If ErSlag = True And lSlagtrekk = True And SlåttType > 1 And Math.Abs(bbBrett.Poeng(0) - bbBrett.Poeng(1)) < 250 Then
                                    If (bbBrett.Brikker(0, 2) Or bbBrett.Brikker(0, 3) Or bbBrett.Brikker(0, 4) Or bbBrett.Brikker(0, 5) Or bbBrett.Brikker(1, 2) Or bbBrett.Brikker(1, 3) Or bbBrett.Brikker(1, 4) Or bbBrett.Brikker(1, 5)) = 0 Then
                                        Extend = 2
                                        lPVS = False
                                    End If
                                End If

                                ' Only one of these branches applies per move. A check that
                                ' captures, or that lands where SEERute rates above -50, adds a
                                ' ply. A good recapture on the parent's target adds a ply while
                                ' the material gap stays within 240 of gStartPoeng (start 100, now
                                ' 300: 200 < 240). A pawn advance or a capture next to the enemy
                                ' king only turns LMR off.
                                If lSlagtrekk2 AndAlso (ErSlag Or SEERute(TrekkTil) > -50) Then
                                    'Sjakk forlenger søket
                                    Extend += 1
                                ElseIf GodtSlag And lSlagtrekk And InnRute = TrekkTil And Math.Abs(Math.Abs(bbBrett.Poeng(0) - bbBrett.Poeng(1)) - gStartPoeng) < 240 Then
                                    'Tilbakeslag
                                    Extend += 1
                                    lPVS = False
                                ElseIf bbBrett.BrikkeType(Farge, bbBrett.RuteBrikkeNr(TrekkTil)) = 1 AndAlso (bbBrett.Brikker(ByttFarge(Farge), 1) And FriBonde(Farge, TrekkTil)) = 0 AndAlso ((Farge = 0 And TrekkTil > 31) Or (Farge = 1 And TrekkTil < 32)) AndAlso SEERute(TrekkTil) > -50 Then
                                    'Fribonde som går fram
                                    lPVS = False
                                ElseIf ErSlag And (En << TrekkTil And KongeFlyttTabell(bbBrett.BrikkePlass(ByttFarge(Farge), 13))) Then
                                    lPVS = False
                                End If

                                ' LMR applies from the fifth move played, at depth 2 or more, in
                                ' iterations deeper than 4. It covers moves that neither give
                                ' check, follow a check, nor are good captures, and only while
                                ' lPVS is still true. The reduction is 1 ply, or 2 when the
                                ' iteration is deeper than 9, Dybde is above 6 and i is above 8.
                                If Dybde >= 2 And (i > iAntSlag Or i > 4) And i > 4 And lSlagtrekk2 = False And VarSjakk1 = False And GodtSlag = False And MaxDybde > 4 And lPVS = True Then
                                    'LMR-reduksjon
                                    LMRReduksjon = 1
                                    If MaxDybde > 9 And Dybde > 6 And i > 8 Then
                                        LMRReduksjon = 2
                                    End If

                                    ' At the root, once a move has raised a and gPVSOK is on, a
                                    ' later move of type 1 is first searched with the zero window
                                    ' (a, a + 1); beating a turns it into type 0.
                                    If lFramskyndet And RDybde = 0 And Dybde > 2 And Nodetype = 1 And gPVSOK Then
                                        lMaxi = a
                                        lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), Dybde - 1 - LMRReduksjon + Extend, MaxDybde, lTidlTrekk, -lMaxi - 1, -lMaxi, TrekkFra, TrekkTil, ErSlag, lSlagtrekk2, VarSjakk1, RDybde + 1, Nodetype, LMRRed, lInnMatt, bIID)
                                        If lVerdi1 > a Then
                                            Nodetype = 0
                                        End If
                                    Else
                                        lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), Dybde - 1 - LMRReduksjon + Extend, MaxDybde, lTidlTrekk, -b, -a, TrekkFra, TrekkTil, ErSlag, lSlagtrekk2, VarSjakk1, RDybde + 1, Nodetype, LMRRed, lInnMatt, bIID)
                                    End If
                                Else
                                    ' Without a reduction, a + 1 forces the full-depth search
                                    ' below.
                                    lVerdi1 = a + 1
                                End If

                                ' A reduced result above a, or a mate-range score, is searched
                                ' again at full depth. At the root the zero-window then
                                ' full-window pattern repeats. Elsewhere the full window is used,
                                ' and if the root's first move fails low, the window opens to
                                ' ±31000 for the rest of this node and gAspFail tells the driver.
                                If lVerdi1 > a Or Math.Abs(lVerdi1) > 29000 Then
                                    'Full dybde
                                    If gPVSOK And lFramskyndet And RDybde = 0 And Dybde > 2 And Nodetype = 1 Then
                                        lMaxi = a
                                        lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), Dybde - 1 + Extend, MaxDybde, lTidlTrekk, -lMaxi - 1, -lMaxi, TrekkFra, TrekkTil, ErSlag, lSlagtrekk2, VarSjakk1, RDybde + 1, Nodetype, LMRRed, lInnMatt, bIID)
                                        If lVerdi1 > a Then
                                            Nodetype = 0
                                            lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), Dybde - 1 + Extend, MaxDybde, lTidlTrekk, -b, -a, TrekkFra, TrekkTil, ErSlag, lSlagtrekk2, VarSjakk1, RDybde + 1, Nodetype, LMRRed, lInnMatt, bIID)
                                        End If
                                    Else
                                        lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), Dybde - 1 + Extend, MaxDybde, lTidlTrekk, -b, -a, TrekkFra, TrekkTil, ErSlag, lSlagtrekk2, VarSjakk1, RDybde + 1, Nodetype, LMRRed, lInnMatt, bIID)
                                        If RDybde = 0 And lVerdi1 <= a And i = 1 Then
                                            a = -31000
                                            b = 31000
                                            gAspFail = True
                                            lVerdi1 = -FinnTrekkbb2(BFra, BTil, True, ByttFarge(Farge), Dybde - 1 + Extend, MaxDybde, lTidlTrekk, -b, -a, TrekkFra, TrekkTil, ErSlag, lSlagtrekk2, VarSjakk1, RDybde + 1, Nodetype, LMRRed, lInnMatt, bIID)
                                        End If
                                    End If
                                End If

                                ' Root only: the nodes this move cost become its subtree count for
                                ' ordering the next depth; for example, 12500 - 10000 gives 2500.
                                If RDybde = 0 And bIID = False Then
                                    SubTre(TrekkFra, TrekkTil) = AntTrekkAnal - OldAntTrekkAnal
                                    OldAntTrekkAnal = AntTrekkAnal
                                End If
                            End If
                        End If

                        ' 9999 is an aborted child (its -9999 negated) and is never taken as a
                        ' best score. lFramskyndet records that some move raised a, which enables
                        ' the root zero-window searches.
                        If lVerdi1 > a And lVerdi1 <> 9999 Then
                            lFramskyndet = True
                            lSVerdi = 1
                            a = lVerdi1
                            lBFra = TrekkFra
                            lBTil = TrekkTil
                            If RDybde = 0 And bIID = False Then
                                gBFra = TrekkFra
                                gBTil = TrekkTil
                                gVerdi = a
                            End If
                            If bIID = False Then
                                'Oppdater historieheuristikk
                                HistHeur(TrekkFra, TrekkTil) += Dybde * Dybde
                                HistHeur(0, 0) += Dybde * Dybde

                                'Oppdater MaxKiller og Killer
                                If GodtSlag = False And a > -30500 And ii > 1 And VerdiX < 8010 Then
                                    HistKiller(RDybde, TrekkFra, TrekkTil) += 1
                                    HistKiller(RDybde, 0, 0) += 1
                                    If HistKiller(RDybde, TrekkFra, TrekkTil) >= MaxKiller(RDybde, 1) And (MaxKillerFra(RDybde, 1) <> TrekkFra Or MaxKillerTil(RDybde, 1) <> TrekkTil) Then
                                        'Skyv ned
                                        MaxKiller(RDybde, 2) = MaxKiller(RDybde, 1)
                                        MaxKillerFra(RDybde, 2) = MaxKillerFra(RDybde, 1)
                                        MaxKillerTil(RDybde, 2) = MaxKillerTil(RDybde, 1)
                                        MaxKiller(RDybde, 1) = HistKiller(RDybde, TrekkFra, TrekkTil)
                                        MaxKillerFra(RDybde, 1) = TrekkFra
                                        MaxKillerTil(RDybde, 1) = TrekkTil
                                    ElseIf HistKiller(RDybde, TrekkFra, TrekkTil) >= MaxKiller(RDybde, 2) And (MaxKillerFra(RDybde, 1) <> TrekkFra Or MaxKillerTil(RDybde, 1) <> TrekkTil) Then
                                        MaxKiller(RDybde, 2) = HistKiller(RDybde, TrekkFra, TrekkTil)
                                        MaxKillerFra(RDybde, 2) = TrekkFra
                                        MaxKillerTil(RDybde, 2) = TrekkTil
                                    End If
                                End If
                            End If
                        End If

                        'Betakutt
                        If a >= b Then
                            ' Beta cut: the type becomes 3, and a score above 29000 sets
                            ' InnMattTrekk. If Break follows at once, the node returns this b;
                            ' otherwise the next pass ends the loop and lv becomes a, which is at
                            ' least b.
                            lv = b
                            If a > 29000 Then
                                InnMattTrekk = True
                            End If
                            lSVerdi = 3
                        End If
                    End If
                    FlyttTilbake2(TilbakeFlyttType)
LMT:
                    ' Checked after every pulled move, pruned ones included. Leaving through
                    ' Ferdig skips the table store, so a node that was cut short stores nothing.
                    If Break = True Then
                        BFra = 64
                        BTil = 64
                        GoTo Ferdig
                    End If
                Else
                    FlereTrekk = False
                End If

                If ii >= AntTrekk + iAntSlag And ListeLaget = True Then 'Sikrer at alle trekk er søkt
                    FlereTrekk = False
                End If
                ii += 1
            End While
            ' Fail-soft result: the best score found, or the incoming a when no move raised it.
            lv = a

            'Det er ikke flere trekk å spille
            If i = 0 Then
                ' No move was played. In check it is mate, scored -30000 + ply, so a nearer mate
                ' counts worse for the mated side (ply 3 gives -29997); otherwise it is stalemate
                ' at 0. The stored from-square 65 instead of 64 tells the two apart.
                If Farge = 0 Then
                    If bbBrett.Sjakk = True Then
                        lv = -30000 + RDybde
                        lBFra = 64
                    Else
                        lv = 0
                        lBFra = 65
                    End If
                Else
                    If bbBrett.Sjakk = True Then
                        lv = -30000 + RDybde
                        lBFra = 64
                    Else
                        lv = 0
                        lBFra = 65
                    End If
                End If
            End If

            'Oppdater transposisjoner
            If TranspTabell(lZobrist).Dybde + TranspTabell(lZobrist).Trekk <= Dybde + HovedTrekk Or lSVerdi = 1 And TranspTabell(lZobrist).Type <> 1 Then
                If TranspTabell(lZobrist).Zobrist > 0 And TranspTabell(lZobrist).Zobrist <> bbBrett.Zobrist Then
                    SkrivHash2(lZobrist, TranspTabell(lZobrist).Zobrist, TranspTabell(lZobrist).Dybde, TranspTabell(lZobrist).Fra, TranspTabell(lZobrist).Til, TranspTabell(lZobrist).Verdi, TranspTabell(lZobrist).Type, TranspTabell(lZobrist).Trekk)
                End If
                SkrivHash(lZobrist, bbBrett.Zobrist, CShort(Dybde), lBFra, lBTil, lv, lSVerdi, HovedTrekk)
            ElseIf bbBrett.Zobrist <> TranspTabell(lZobrist).Zobrist Then
                SkrivHash2(lZobrist, bbBrett.Zobrist, CShort(Dybde), lBFra, lBTil, lv, lSVerdi, HovedTrekk)
            End If
            BFra = lBFra
            BTil = lBTil
        End If

        ' The time check runs once per node, after its moves; at the root, the node's own best
        ' move is handed back with Break set.
        If My.Computer.Clock.TickCount > TidHardStop Then
            Break = True
            If RDybde = 0 Then
                BFra = lBFra
                BTil = lBTil
            End If
        End If

        ' Only nodes with more than 3 plies left pump the UI message queue.
        If Dybde > 3 Then
            Application.DoEvents()
        End If
Ferdig:
        Return lv

    End Function

    ''' <summary>
    ''' Chooses the move for the side to move and returns its score; TrekkListe receives the line as
    ''' text, with the move as its first four characters. One pass sets the hard time stop and asks
    ''' the opening book. Otherwise it clears the ordering tables, runs a depth-1 search, and
    ''' deepens one ply at a time inside an aspiration window, recording every depth in AnalyseListe
    ''' and reporting to the form or to xboard. The outer loop runs again only when the chosen move
    ''' fails LovligTrekk and no shallower line is legal. lVarDybde receives the deepest finished
    ''' depth.
    ''' </summary>
    Function FinnTrekkbbIterativ(ByVal Farge As Integer, ByVal Dybde As Integer, ByRef TrekkListe As String, ByVal VarDybde As Boolean, ByVal lTid As Double, ByVal TidPrTrekk As Double, Optional ByRef lVarDybde As Byte = 0, Optional ByVal bTestSuits As Boolean = False, Optional ByVal lTidType As Integer = 0) As Integer
        'Brukes for å finne beste trekk ved iterativ fordypning.
        Dim lAspFail As Boolean
        Dim lFra, lTil As Byte
        Dim lFTid As Double
        Dim lXTid, lVerdi As Integer
        Dim AntAktivBrikker As Byte
        Dim Breaktester, BokTrekkFunnet As Boolean
        Dim lXVerdi, Linje, ii, jj, kk As Integer
        Dim Zob As ULong
        Dim SjakkFlag As Byte
        Dim Start, Start2, lTidIgjen As Double
        Dim lTidlTrekk(50) As ULong
        Dim Diff2 As Double
        Dim Ok As Boolean
        Dim lVerdi2, tVerdi As Integer
        Dim lTidHardStop As Long

        FinnTrekkbbIterativ = -9999

        While True
            ' Aspiration half-width: a previous score of 25 gives the window -15..65.
            Dim d As Integer = 40 'Aspirasjonsvindu
            ' Any runtime error jumps to Feil, which logs it; the function then returns whatever
            ' value it held, which is -9999 if none was set.
            On Error GoTo Feil
            BokTrekkFunnet = False
            Start = My.Computer.Clock.TickCount
            ' 0.2 seconds come off the per-move time on each pass; the test-suite branch puts them
            ' back.
            TidPrTrekk = TidPrTrekk - 0.2

            AntLMRFeil = 0

            gBFra = 64
            gBTil = 64

            EkstraTid = 0
            gStartPoeng = Math.Abs(bbBrett.Poeng(0) - bbBrett.Poeng(1))

            ' The root position goes into SpilteTrekk, so a line that returns to it scores 0 as a
            ' repetition.
            SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Zobrist = bbBrett.Zobrist 'Tar vare på stillingen

            'Finn reelt antall brikker for hver farge
            For ii = 0 To 1
                For jj = 1 To 5
                    bbBrett.AntBrikker(ii, jj) = AntTrekk(bbBrett.Brikker(ii, jj))
                Next jj
            Next ii

            If VarDybde = True Then
                If lTidType = 0 Then
                    ' All deadlines are in milliseconds from Start. With no moves-per-control
                    ' value, the stop is a tenth of the remaining time plus 0.7 of the per-move
                    ' time: lTid 300 s and TidPrTrekk 4.8 s give 30000 + 3360 = 33360 ms.
                    TidHardStop = Start + lTid * 1000 / 10 + TidPrTrekk * 1000 * 0.7
                    EkstraTid = lTid * 1000 / 10
                Else
                    'Antall trekk igjen til neste tidskontroll
                    lXTid = lTidType - Math.Round((bbBrett.Trekk - 0.5) / 2) Mod lTidType
                    ' Fewer moves to go means a larger share of the remaining time. With one move
                    ' left the stop is (lTid + TidPrTrekk) / 1.3; beyond four it is 2 lTid / lXTid
                    ' plus the per-move time, so 300 s over 30 moves gives 20000 + 4800 = 24800
                    ' ms.
                    Select Case lXTid
                        Case 1
                            TidHardStop = Start + (lTid * 1000 + TidPrTrekk * 1000) / 1.3
                            EkstraTid = 0
                        Case 2
                            TidHardStop = Start + (lTid * 1000 + TidPrTrekk * 1000) / 1.5
                            EkstraTid = (lTid * 1000 + TidPrTrekk * 1000) / 1.3
                        Case 3
                            TidHardStop = Start + (lTid * 1000 + TidPrTrekk * 1000) / 1.8
                            EkstraTid = (lTid * 1000 + TidPrTrekk * 1000) / 1.5
                        Case 4
                            TidHardStop = Start + (lTid * 1000 + TidPrTrekk * 1000) / 2
                            EkstraTid = (lTid * 1000 + TidPrTrekk * 1000) / 1.8
                        Case Else
                            TidHardStop = Start + lTid * 1000 / lXTid * 2 + TidPrTrekk * 1000
                            EkstraTid = lTid * 1000 / (lXTid - 1) * 2
                    End Select
                End If

                ' Test suites get exactly TidPrTrekk seconds per move.
                If bTestSuits Or xTestSuits Then
                    TidPrTrekk = TidPrTrekk + 0.2
                    TidHardStop = Start + TidPrTrekk * 1000
                End If
            Else
                ' Without a time limit the stop lies a billion milliseconds ahead, so only the
                ' depth rules end the search.
                TidHardStop = Start + 1000000000.0
            End If

            Diff2 = 0

            'Åpningsbok
            If (ufSjakk.chbÅpningsBok.Checked Or xBok) And BokFerdig = False Then
                TrekkListe = FinnÅpning(bbBrett)
                If TrekkListe <> "" Then
                    BokTrekkFunnet = True
                Else
                    BokFerdig = True
                End If
            End If

            ' From move 20 the book is switched off for later calls; this call has already asked
            ' it.
            If bbBrett.Trekk >= 20 And BokFerdig = False Then
                BokFerdig = True
            End If

            'Hvis boka ikke gir noe trekk
            If BokTrekkFunnet = False Then
                If bbBrett.Trekk < 230 Then
                    HovedTrekk = bbBrett.Trekk
                Else
                    HovedTrekk = 230
                End If

                ' The ordering tables start empty for every search. ReDim reallocates them zeroed,
                ' while GodeTrekk is cleared by the loop below.
                ReDim HistHeur(63, 63)
                ReDim HistKiller(50, 63, 63)
                ReDim MaxKiller(50, 2)
                ReDim MaxKillerFra(50, 2)
                ReDim MaxKillerTil(50, 2)
                ReDim AnalyseListe(50)
                Break = False

                For ii = 0 To 50
                    For jj = 0 To 63
                        For kk = 0 To 63
                            GodeTrekk(ii, jj, kk) = 0
                        Next kk
                    Next jj
                Next ii

                ReDim SubTre(63, 63)

                Linje = 0 'Antall trekk i kombinasjon
                SjakkFlag = 0
                Zob = bbBrett.Zobrist Mod HashSize
                ' lVerdi is 0 on the first pass. On a repeat pass it still holds the previous
                ' pass's score, and a score of 29000 or more skips the search.
                If lVerdi < 29000 Then
                    BeregnAlleBrikker()
                    'Finner alle aktive brikker
                    For ii = 0 To 1
                        AntAktivBrikker = 0
                        ' BrikkerIgjen and AntBrikkerIgjen are rebuilt from the slots with a
                        ' nonzero type, because the list builders, Quis and SEE2 read only those
                        ' slots.
                        For jj = 1 To 16
                            If bbBrett.BrikkeType(ii, jj) > 0 Then
                                AntAktivBrikker += 1
                                BrikkerIgjen(ii, AntAktivBrikker) = jj
                            End If
                        Next jj
                        AntBrikkerIgjen(ii) = AntAktivBrikker
                    Next ii

                    ' The depth-1 search seeds the aspiration window. An AntTrekkAnal of 1
                    ' afterwards ends the search at depth 1 and plays that move at once. It
                    ' always runs to its end, so there is a move however little time is left;
                    ' the hard stop holds from depth 2.
                    lTidHardStop = TidHardStop
                    TidHardStop = Long.MaxValue
                    lVerdi = FinnTrekkbb2(lFra, lTil, False, Farge, 1, 1, lTidlTrekk)
                    TidHardStop = lTidHardStop

                    ' Depth 1 is recorded like the deeper ones; Verdi is turned to colour 0's view
                    ' by negating it when colour 1 is to move.
                    AnalyseListe(1).AntQuis = AntTrekkQuis
                    AnalyseListe(1).AntTrekk = AntTrekkAnal
                    AnalyseListe(1).TrekkListe = FinnHashLinje()
                    If bbBrett.Tur = 0 Then
                        AnalyseListe(1).Verdi = lVerdi
                    Else
                        AnalyseListe(1).Verdi = -lVerdi
                    End If
                    AnalyseListe(1).Tid = 0

                    If AntTrekkAnal = 1 Then
                        FinnTrekkbbIterativ = lVerdi
                        TrekkListe = Rute2S(lFra) & Rute2S(lTil)
                        If xPost = True Then
                            ' xboard thinking line: depth, score, time, nodes and the move.
                            Console.WriteLine("1 " & lVerdi & " 0 " & AntTrekkAnal + AntTrekkQuis & " " & TrekkListe)
                        End If
                        Exit Function
                    End If

                    Linje = 2

                    ' A requested depth of 1 ends here with the depth-1 move.
                    If Dybde = 1 Then
                        Breaktester = False
                        TrekkListe = Rute2S(lFra) & Rute2S(lTil)
                    Else
                        Breaktester = True
                    End If
                    lXVerdi = lVerdi
                    gPVSOK = True
                    While Breaktester
                        gTotSub = 0
                        For ii = 0 To 63
                            For jj = 0 To 63
                                gTotSub += SubTre(ii, jj)
                            Next jj
                        Next ii

                        Break = False
                        lXVerdi = lVerdi
                        Start2 = My.Computer.Clock.TickCount
                        gAspFail = False
                        BeregnAlleBrikker()
                        ' Aspiration search around the last score. A result on or outside an edge,
                        ' such as 70 against 25 + 40, is searched again with the full window,
                        ' unless the root already widened its own window and set gAspFail.
                        lVerdi2 = FinnTrekkbb2(lFra, lTil, False, Farge, Linje, Linje, lTidlTrekk, lVerdi - d, lVerdi + d)
                        If (lVerdi2 <= lVerdi - d Or lVerdi2 >= lVerdi + d) And gAspFail = False Then
                            'Utenfor aspirasjonsvinduet: søk på nytt med fullt vindu
                            lVerdi = lVerdi2
                            BeregnAlleBrikker()
                            lVerdi = FinnTrekkbb2(lFra, lTil, False, Farge, Linje, Linje, lTidlTrekk)
                        Else
                            lVerdi = lVerdi2
                        End If
                        ' The root result is stored as exact so FinnHashLinje can start the line
                        ' from it; a result with no move (64) is not stored.
                        If lFra < 64 Then
                            SkrivHash(Zob, bbBrett.Zobrist, CShort(Linje), lFra, lTil, lVerdi, 1, HovedTrekk)
                        End If
                        ' The chosen root move is marked with this depth for ordering the next
                        ' one.
                        GodeTrekk(0, lFra, lTil) = Linje
                        ' Two depths in a row with a score in the mate range (above 29000 and
                        ' below 31000 in size) end the deepening.
                        If Math.Abs(lVerdi) > 29000 And Math.Abs(lVerdi) < 31000 Then
                            SjakkFlag += 1
                        Else
                            SjakkFlag = 0
                        End If
                        ' Linje is set to Dybde, so this result is recorded at AnalyseListe(Dybde)
                        ' and MaxHintDybde ends as Dybde.
                        If SjakkFlag = 2 Then
                            Linje = Dybde
                            Breaktester = False
                        End If
                        If Break = True Then
                            Breaktester = False
                        End If

                        ' lTidIgjen is the clock time left, in milliseconds, at the end of this
                        ' depth.
                        lFTid = My.Computer.Clock.TickCount
                        lTidIgjen = lTid * 1000 + Start - lFTid
                        If 0 And Not (bTestSuits Or xTestSuits) And Not lAspFail And Math.Abs(lVerdi) <> 9999 Then
                            If Farge = 0 Then
                                If lVerdi - lXVerdi < -75 Then
                                    If lTidIgjen > 3 * (TidHardStop - Start) Then
                                        TidHardStop = TidHardStop + TidHardStop - Start
                                        EkstraTid = -1
                                        Diff2 = (TidHardStop - Start) / 2
                                    End If
                                End If
                            ElseIf lVerdi - lXVerdi > 75 AndAlso lTidIgjen > 3 * (TidHardStop - Start) Then
                                TidHardStop = TidHardStop + TidHardStop - Start
                                EkstraTid = -1
                                Diff2 = (TidHardStop - Start) / 2
                            End If
                        End If

                        AnalyseListe(Linje).AntQuis = AntTrekkQuis
                        AnalyseListe(Linje).AntTrekk = AntTrekkAnal
                        AnalyseListe(Linje).TrekkListe = FinnHashLinje()
                        If bbBrett.Tur = 0 Then
                            AnalyseListe(Linje).Verdi = lVerdi
                        Else
                            AnalyseListe(Linje).Verdi = -lVerdi
                        End If

                        ' Tid counts seconds since the search began, not since this depth began.
                        AnalyseListe(Linje).Tid = (lFTid - Start) / 1000

                        TrekkListe = FinnHashLinje()
                        ' gPVSOK is set when the first move of the line has matched over the last
                        ' three depths.
                        If Linje > 2 Then
                            If Left(AnalyseListe(Linje).TrekkListe, 4) = Left(AnalyseListe(Linje - 1).TrekkListe, 4) And Left(AnalyseListe(Linje - 2).TrekkListe, 4) = Left(AnalyseListe(Linje - 1).TrekkListe, 4) Then
                                gPVSOK = True
                            End If
                        End If

                        ' The form shows each depth only with partial analyses and machine display
                        ' switched on and with neither value-only nor first-move-only display.
                        If ufSjakk.chbDelAnalyser.Checked = True And ufSjakk.chbVisMaskin.Checked = True And ufSjakk.chbKunVerdi.Checked = False And ufSjakk.chbVis1Trekk.Checked = False Then
                            ufSjakk.tbDybde.Text = Linje
                            If bbBrett.Tur = 0 Then
                                ufSjakk.tbVerdi.Text = lVerdi
                            Else
                                ufSjakk.tbVerdi.Text = -lVerdi
                            End If
                            ufSjakk.tbLinje.Text = TrekkListe
                            ufSjakk.tbAntAnal.Text = AntTrekkAnal + AntTrekkQuis
                            ufSjakk.tbAntQuis.Text = AntTrekkQuis
                            ufSjakk.tbTid.Text = Format((lFTid - Start) / 1000, "0.00")
                            ufSjakk.tbTrekkPrSek.Text = Format((AntTrekkAnal + AntTrekkQuis) / AnalyseListe(Linje).Tid, "0")
                            ufSjakk.tbDybde.Refresh()
                            ufSjakk.tbLinje.Refresh()
                            ufSjakk.tbVerdi.Refresh()
                            ufSjakk.tbAntAnal.Refresh()
                            ufSjakk.tbAntQuis.Refresh()
                            ufSjakk.tbTrekkPrSek.Refresh()
                            ufSjakk.tbTid.Refresh()
                            Application.DoEvents()
                        End If
                        ' Time goes out in hundredths of a second (ms / 10). A ±9999 score from an
                        ' aborted depth is replaced by gVerdi or, if that is also ±9999, by Eval.
                        If xPost = True Then
                            tVerdi = lVerdi
                            If Math.Abs(lVerdi) = 9999 Then
                                If Math.Abs(gVerdi) = 9999 Then
                                    tVerdi = Eval(bbBrett.Tur)
                                Else
                                    tVerdi = gVerdi
                                End If
                            End If

                            Console.WriteLine(Linje & " " & tVerdi & " " & Format((lFTid - Start) / 10, "0") & " " & AntTrekkAnal + AntTrekkQuis & " " & TrekkListe)
                        End If
                        Linje = Linje + 1
                        ' Stop rule without moves per control: the next depth is estimated as this
                        ' depth's time times AntTrekkAnal to the power 1 / Linje. The search stops
                        ' when that estimate exceeds lTid / 40 (lTid / 30 from move 80) plus the
                        ' per-move time plus Diff2, unless this depth took under a tenth of that
                        ' budget. With a 12300 ms budget, a 1000 ms depth with factor 10 gives
                        ' 10000 and continues, while 1500 ms gives 15000 and stops.
                        If VarDybde = True And bTestSuits = False Then
                            If lTidType = 0 Then
                                If bbBrett.Trekk < 80 Then
                                    If lTid * 1000 / 40 + TidPrTrekk * 1000 + Diff2 < (lFTid - Start2) * (AntTrekkAnal ^ (1 / Linje)) And Not (lTid * 1000 / 40 + TidPrTrekk * 1000 + Diff2 > (lFTid - Start2) * 10) Then
                                        Breaktester = False
                                    End If
                                Else
                                    If lTid * 1000 / 30 + TidPrTrekk * 1000 + Diff2 < (lFTid - Start2) * (AntTrekkAnal ^ (1 / Linje)) And Not (lTid * 1000 / 30 + TidPrTrekk * 1000 + Diff2 > (lFTid - Start2) * 10) Then
                                        Breaktester = False
                                    End If
                                End If
                            Else
                                ' With moves per control, the search stops once 2.2 times the time
                                ' since Start exceeds lTid / (lXTid + 0.5) plus the per-move time.
                                ' 300 s over 30 moves gives about 9836 + 4800 = 14636 ms, which is
                                ' reached after about 6653 ms.
                                If lTid * 1000 / (lXTid + 0.5) + TidPrTrekk * 1000 + Diff2 < (lFTid - Start) * 2.2 Then
                                    Breaktester = False
                                End If
                            End If
                        Else
                            ' Fixed depth: the search stops once depth Dybde has finished.
                            If Linje > Dybde Then
                                Breaktester = False
                            End If
                        End If

                        ' A mate score within Linje plies ends the search; at Linje 7, for
                        ' example, anything above 29993 in size ends it.
                        If Math.Abs(lVerdi) > 30000 - Linje And Math.Abs(lVerdi) < 31000 Then
                            'Matt funnet
                            Breaktester = False
                        End If
                    End While

                    MaxHintDybde = Linje - 1
                End If
                ' After a timeout, the root's own best move wins over the table line when their
                ' first moves differ, and " Break" is appended to mark it.
                If Break = True AndAlso gBFra <> 64 And gBTil <> 64 Then

                    TrekkListe = FinnHashLinje()

                    If Left(TrekkListe, 4) <> Rute2S(gBFra) & Rute2S(gBTil) Then
                        TrekkListe = Rute2S(gBFra) & Rute2S(gBTil) & " Break"
                    End If

                    AnalyseListe(Linje).TrekkListe = TrekkListe
                End If

                ' A ±9999 score from an aborted depth is replaced as in the xboard report above.
                If Math.Abs(lVerdi) = 9999 Then
                    If Math.Abs(gVerdi) = 9999 Then
                        lVerdi = Eval(bbBrett.Tur)
                    Else
                        lVerdi = gVerdi
                    End If
                End If

                If bbBrett.Tur = 0 Then
                    ufSjakk.tbVerdi.Text = lVerdi
                Else
                    ufSjakk.tbVerdi.Text = -lVerdi
                End If

                ufSjakk.tbTid.Refresh()
                Application.DoEvents()
                FinnTrekkbbIterativ = lVerdi

            End If
            '-----------------------------------------------------
            'Retur av trekk
            '-----------------------------------------------------

            BeregnAlleBrikker()

            ' A line from FinnHashLinje that starts with "Ponder " is returned as it stands,
            ' without the legality test.
            If Left(TrekkListe, 2) = "Po" Then
                Exit While
            End If

            ' The move is read as the line's first two two-character square names.
            lFra = S2Rute(Left(TrekkListe, 2))
            lTil = S2Rute(Mid(TrekkListe, 3, 2))

            If LovligTrekk(bbBrett, lFra, lTil) = True Then
                Exit While
            End If

            'Trekket er ikke lovlig: prøv analysene fra lavere dybder
            Linje = MaxHintDybde
            ' This fallback runs when the chosen move is rejected. It checks AnalyseListe from
            ' MaxHintDybde downwards and stops at the first line whose first move LovligTrekk
            ' accepts, or at depth 0.
            Ok = False
            Do While Linje > 0 And Ok = False
                lFra = S2Rute(Left(AnalyseListe(Linje).TrekkListe, 2))
                lTil = S2Rute(Mid(AnalyseListe(Linje).TrekkListe, 3, 2))
                ' The function value follows the depth being tried, so it ends as the score of the
                ' depth that is chosen.
                FinnTrekkbbIterativ = AnalyseListe(Linje).Verdi
                Ok = LovligTrekk(bbBrett, lFra, lTil)
                Linje = Linje - 1
            Loop

            If Ok = True Then
                ' Linje was decremented after the test, hence Linje + 1.
                TrekkListe = AnalyseListe(Linje + 1).TrekkListe
                Exit While
            End If

            ' Reached only when the scan ended at depth 0 without a legal line. Both tables
            ' are replaced and the whole search is repeated, with the time spent so far
            ' subtracted from lTid.
            TranspTabell = New TranspTabellType(HashSize) {}
            TranspTabell2 = New TranspTabellType(HashSize) {}

            ' The time already spent, from Start to the end of the last depth, comes off the
            ' remaining time for the repeat pass.
            lTid = lTid - (lFTid - Start) / 1000

            ' The rejected move is logged with the game move number.
            LogWrite(My.Computer.Clock.LocalTime & " " & bbBrett.Trekk & " " & Rute2S(lFra) & " " & Rute2S(lTil))
        End While

        ' Reports a book move to xboard as depth 0, tagged "Book".
        If xPost = True AndAlso BokFerdig = False And xBok = True And xboard = True Then
            Console.WriteLine("0 " & lVerdi & " " & Format((lFTid - Start) / 1000, "0.00") & " " & AntTrekkAnal + AntTrekkQuis & " " & TrekkListe & " Book")
        End If

        ' Linje points one past the last finished depth, so finishing depth 7 gives 7; a book move
        ' leaves Linje at 0 and gives 0.
        If Linje > 0 Then
            lVarDybde = Linje - 1
            Exit Function
        End If
        lVarDybde = 0
        Exit Function
Feil:
        LogWrite(My.Computer.Clock.LocalTime & " FinnTrekkbbIterativ: On error feil ved trekk " & bbBrett.Trekk)
    End Function

    ''' <summary>
    ''' Quiescence search from Farge's view. It stands pat on Eval, then tries captures that SEE
    ''' rates above -50 and promotions, best SEE first, recursing with the negated window until
    ''' Dybde counts down to 0. It returns b on a cut and otherwise the better of a and the
    ''' stand-pat score, with the best move in BFra/BTil (64 when none). RDybde and AntSjakk pass
    ''' through unchanged.
    ''' </summary>
    Function Quis(ByVal Dybde As Integer, ByVal Farge As Integer, ByVal a As Double, ByVal b As Double, ByRef BFra As Byte, ByRef BTil As Byte, ByRef RDybde As Byte, ByRef AntSjakk As Byte) As Integer
        'Dette er Q-søket, som bare ser på slag og forvandlinger
        Dim lFlytt As UFlyttType
        Dim Ant, sFra, sTil As Byte
        Dim lZFra(90) As Byte
        Dim ii, jj, y As Byte
        Dim k As Integer
        Dim A2 As Byte
        Dim Verdi As Double
        Dim ZTil(90) As Byte
        Dim VerdiX(90) As Integer
        On Error GoTo Feil

        ' Outside check with both sides above 16350 points, material plus the TilleggsPoeng and
        ' TilleggsBPoeng differences at least 150 above b returns b before Eval runs; with b =
        ' 100, a total of 260 cuts.
        If bbBrett.Sjakk = False And bbBrett.Poeng(0) > 16350 And bbBrett.Poeng(1) > 16350 Then
            'Stillingen er allerede så god at slag ikke trengs å undersøkes
            Verdi = bbBrett.Poeng(0) - bbBrett.Poeng(1) + bbBrett.TilleggsPoeng(0) - bbBrett.TilleggsPoeng(1) + bbBrett.TilleggsBPoeng(0) - bbBrett.TilleggsBPoeng(1)
            If Farge = 1 Then
                Verdi = -Verdi
            End If
            If Verdi >= b + 150 Then
                Return b
            End If
        End If

        ' Stand-pat: the side may decline every capture, so Eval is a floor that cuts at b or
        ' raises a.
        Verdi = Eval(Farge)
        If Verdi >= b Then 'Betakutt på stående verdi
            Return b
        ElseIf Dybde > 0 Then
            Ant = 0
            If Verdi > a Then
                a = Verdi
            End If

            BeregnAlleBrikker()

            For ii = 1 To AntBrikkerIgjen(Farge)
                y = bbBrett.BrikkePlass(Farge, BrikkerIgjen(Farge, ii))
                For jj = 1 To bbBrett.AntTrekk(Farge, BrikkerIgjen(Farge, ii))
                    A2 = bbBrett.LovligTabell(Farge, BrikkerIgjen(Farge, ii)).Tabell(jj)

                    ' An enemy-occupied target with SEE above -50 is listed at its SEE score and
                    ' skips the promotion test. A non-capture promotion, or a capturing one that
                    ' fails SEE, is listed at 500.
                    If bbBrett.RuteFarge(A2) <> 2 And bbBrett.RuteFarge(A2) <> Farge Then
                        k = SEE(y, A2)
                        If k > -50 Then
                            Ant += 1
                            VerdiX(Ant) = k
                            lZFra(Ant) = y
                            ZTil(Ant) = A2
                            Continue For
                        End If
                    End If
                    If Farge = 0 Then
                        If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(y)) = 1 And Rute2Y(A2) = 8 Then
                            Ant += 1
                            VerdiX(Ant) = 500
                            lZFra(Ant) = y
                            ZTil(Ant) = A2
                        End If
                    Else
                        If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(y)) = 1 And Rute2Y(A2) = 1 Then
                            Ant += 1
                            VerdiX(Ant) = 500
                            lZFra(Ant) = y
                            ZTil(Ant) = A2
                        End If
                    End If
                Next jj
            Next ii

            ' Lists of at most 90 entries each, as for all moves. BBSort2 puts the highest score first.
            If Ant > 1 Then
                BBSort2(lZFra, ZTil, VerdiX, Ant)
            End If

            sFra = 64
            sTil = 64
            For ii = 1 To Ant
                ' Every Flytt2 is paired with FlyttTilbake2, on the cutoff path here and after the
                ' If otherwise.
                If Flytt2(lZFra(ii), ZTil(ii), lFlytt) Then
                    AntTrekkQuis += 1
                    ' sFra/sTil go to the child by reference and come back holding the child's
                    ' best move.
                    Verdi = -Quis(Dybde - 1, ByttFarge(Farge), -b, -a, sFra, sTil, RDybde, AntSjakk)
                    If Verdi >= b Then
                        Quis = b
                        FlyttTilbake2(lFlytt)
                        Exit Function
                    End If
                    If Verdi > a Then
                        a = Verdi
                        'Nytt beste trekk lagres
                        sFra = lZFra(ii)
                        sTil = ZTil(ii)
                    End If
                End If
                FlyttTilbake2(lFlytt)
            Next ii
            Quis = a
            BFra = sFra
            BTil = sTil
        Else
            ' Out of depth: the stand-pat score is returned, and here it is below b.
            Return Verdi 'Stopper dyptgående Q-søk
        End If
        Exit Function
' Any runtime error ends here. It is logged, and the best score so far is returned.
Feil:
        LogWrite(My.Computer.Clock.LocalTime & " Quis: On error feil ved trekk " & bbBrett.Trekk)
        Quis = a
    End Function

    ''' <summary>
    ''' Quiescence variant whose stand-pat is only the Poeng difference of the board copy bbbrett,
    ''' with no lazy cut and no error handler. Moves come from the copy's LovligTabell but are made
    ''' on the shared board by Flytt2 and searched further with Quis, so it relies on the copy
    ''' showing the same position as bbBrett.
    ''' </summary>
    Function QuisLE(ByVal Dybde As Integer, ByVal Farge As Integer, ByVal bbbrett As bbBrettType, ByVal a As Double, ByVal b As Double, ByRef BFra As Byte, ByRef BTil As Byte, ByRef RDybde As Byte, ByRef AntSjakk As Byte) As Integer
        'Forenklet Q-søk som bare bruker materiell
        Dim k As Integer
        Dim lFlytt As UFlyttType
        Dim Ant, sFra, sTil As Byte
        Dim lZFra(90) As Byte
        Dim ii, x, y, Temp As Byte
        Dim Verdi As Double
        Dim ZTil(90) As Byte
        Dim VerdiX(90) As Integer

        Verdi = bbbrett.Poeng(0) - bbbrett.Poeng(1)
        If Farge = 1 Then
            Verdi = -Verdi
        End If

        If Verdi >= b Then
            QuisLE = b
        ElseIf Dybde > 0 Then
            Ant = 0
            If Verdi > a Then
                a = Verdi
            End If

            BeregnAlleBrikker()

            For ii = 1 To AntBrikkerIgjen(Farge)
                y = bbbrett.BrikkePlass(Farge, BrikkerIgjen(Farge, ii))
                For x = 1 To bbbrett.AntTrekk(Farge, BrikkerIgjen(Farge, ii))
                    Temp = bbbrett.LovligTabell(Farge, BrikkerIgjen(Farge, ii)).Tabell(x)
                    ' k is computed only for a target of the other colour, and the AndAlso below
                    ' reads it only in that case.
                    If bbbrett.RuteFarge(Temp) <> 2 And bbbrett.RuteFarge(Temp) <> Farge Then k = SEE(y, Temp)
                    If bbbrett.RuteFarge(Temp) <> 2 And bbbrett.RuteFarge(Temp) <> Farge AndAlso k > -50 Then
                        Ant += 1
                        VerdiX(Ant) = k
                        lZFra(Ant) = y
                        ZTil(Ant) = Temp
                    ElseIf Farge = 0 Then
                        If bbbrett.BrikkeType(0, bbbrett.RuteBrikkeNr(y)) = 1 And Rute2Y(Temp) = 8 Then
                            Ant += 1
                            VerdiX(Ant) = 500
                            lZFra(Ant) = y
                            ZTil(Ant) = Temp
                        End If
                    Else
                        If bbbrett.BrikkeType(1, bbbrett.RuteBrikkeNr(y)) = 1 And Rute2Y(Temp) = 1 Then
                            Ant += 1
                            VerdiX(Ant) = 500
                            lZFra(Ant) = y
                            ZTil(Ant) = Temp
                        End If
                    End If
                Next x
            Next ii

            If Ant > 1 Then
                BBSort2(lZFra, ZTil, VerdiX, Ant)
            End If

            sFra = 64
            sTil = 64
            For ii = 1 To Ant
                If Flytt2(lZFra(ii), ZTil(ii), lFlytt) Then
                    AntTrekkQuis += 1
                    Verdi = -Quis(Dybde - 1, ByttFarge(Farge), -b, -a, sFra, sTil, RDybde, AntSjakk)
                    If Verdi >= b Then
                        QuisLE = b
                        FlyttTilbake2(lFlytt)
                        Exit Function
                    End If
                    If Verdi > a Then
                        a = Verdi
                        'Nytt beste trekk lagres
                        sFra = lZFra(ii)
                        sTil = ZTil(ii)
                    End If
                End If
                FlyttTilbake2(lFlytt)
            Next ii
            QuisLE = a
            BFra = sFra
            BTil = sTil
        Else
            QuisLE = Verdi 'Stopper dyptgående Q-søk
        End If
    End Function

    ''' <summary>
    ''' Repeats zero-window FinnTrekkbb2 searches around gamma until the two bounds meet. A result
    ''' below the probe lowers LowerBound and any other result raises UpperBound; the next probe is
    ''' gamma, or gamma + 1 right after a rise. From Verdi 20: window 19..20 returns 15, so
    ''' LowerBound becomes 15; window 14..15 returns 15, so UpperBound becomes 15 and 15 is
    ''' returned. lFra/lTil hold the last search's best move.
    ''' </summary>
    Function MTDF(ByRef lFra As Byte, ByRef lTil As Byte, ByVal Farge As Integer, ByVal bbbrett As bbBrettType, ByVal Dybde As Integer, ByVal Verdi As Integer) As Integer
        Dim lverdi, gamma, UpperBound, LowerBound As Integer
        Dim lTidlTrekk(50) As ULong
        gamma = Verdi
        UpperBound = -30000
        LowerBound = 30000

        While (LowerBound > UpperBound)
            If gamma = UpperBound Then
                lverdi = gamma + 1
            Else
                lverdi = gamma
            End If
            ' The path keys are cleared for each probe.
            ReDim lTidlTrekk(50)
            gamma = FinnTrekkbb2(lFra, lTil, False, Farge, Dybde, Dybde, lTidlTrekk, lverdi - 1, lverdi)
            If gamma < lverdi Then
                LowerBound = gamma
            Else
                UpperBound = gamma
            End If
        End While
        Return gamma

    End Function

    ''' <summary>
    ''' Overwrites every field of the primary slot lHash; the caller makes the replacement choice.
    ''' Trekk is the game move number used to age the entry.
    ''' </summary>
    Sub SkrivHash(ByVal lHash As Long, ByVal lZobrist As ULong, ByVal lDybde As Short, ByVal lFra As Byte, ByVal lTil As Byte, ByVal lVerdi As Integer, ByVal lType As Byte, ByVal Trekk As Byte)
        TranspTabell(lHash).Dybde = lDybde
        TranspTabell(lHash).Verdi = lVerdi
        TranspTabell(lHash).Zobrist = lZobrist
        TranspTabell(lHash).Type = lType
        TranspTabell(lHash).Fra = lFra
        TranspTabell(lHash).Til = lTil
        TranspTabell(lHash).Trekk = Trekk
    End Sub

    ''' <summary>
    ''' Same for TranspTabell2, which also receives entries moved out of the primary table.
    ''' </summary>
    Sub SkrivHash2(ByVal lHash As Long, ByVal lZobrist As ULong, ByVal lDybde As Short, ByVal lFra As Byte, ByVal lTil As Byte, ByVal lVerdi As Integer, ByVal lType As Byte, ByVal Trekk As Byte)
        TranspTabell2(lHash).Dybde = lDybde
        TranspTabell2(lHash).Verdi = lVerdi
        TranspTabell2(lHash).Zobrist = lZobrist
        TranspTabell2(lHash).Type = lType
        TranspTabell2(lHash).Fra = lFra
        TranspTabell2(lHash).Til = lTil
        TranspTabell2(lHash).Trekk = Trekk
    End Sub

    ''' <summary>
    ''' Rebuilds the principal line by following exact (type 1) entries from the current position.
    ''' Each stored move is checked with LovligTrekk, played, and the next key looked up, for at
    ''' most 50 moves; the moves are then undone in reverse order, leaving the board as it was.
    ''' Moves go out as square pairs separated by spaces, with "FEIL" appended when a stored move is
    ''' illegal or playing it raises an error.
    ''' </summary>
    Function FinnHashLinje() As String
        'Funksjonen returnerer hovedvarianten slik den ligger i transposisjonstabellen.
        Dim lLinje, Løpe As Integer
        Dim Hash As ULong
        Dim FraLinje As String
        Dim Flyttx(50) As UFlyttType
        Dim ExitWhile As Boolean = False

        lLinje = 0
        FraLinje = ""

        Hash = bbBrett.Zobrist Mod HashSize

        While lLinje < 50 And bbBrett.Zobrist = TranspTabell(Hash).Zobrist And ExitWhile = False And TranspTabell(Hash).Type = 1
            ' From-square 64 or a 0-0 pair means no move is stored, which ends the line.
            If TranspTabell(Hash).Fra < 64 And Not (TranspTabell(Hash).Fra = 0 And TranspTabell(Hash).Til = 0) Then
                FraLinje += Rute2S(TranspTabell(Hash).Fra) & Rute2S(TranspTabell(Hash).Til) & " "
                gFraLinje(lLinje) = TranspTabell(Hash).Fra
                gTilLinje(lLinje) = TranspTabell(Hash).Til
                BeregnAlleBrikker()
                If LovligTrekk(bbBrett, TranspTabell(Hash).Fra, TranspTabell(Hash).Til) = True Then
                    ' The error handler is armed only around playing the move.
                    On Error GoTo Feil
                    Flytt2(TranspTabell(Hash).Fra, TranspTabell(Hash).Til, Flyttx(lLinje))
                    Hash = bbBrett.Zobrist Mod HashSize
                    lLinje += 1
                Else
                    ExitWhile = True
                    FraLinje += "FEIL"
                End If
            Else
                ExitWhile = True
            End If
        End While

        ' Undone in reverse order of play.
        For Løpe = lLinje - 1 To 0 Step -1
            FlyttTilbake2(Flyttx(Løpe))
        Next Løpe

        ' When pondering with the engine's colour not to move, the line gets the "Ponder " prefix
        ' that the driver checks for.
        If xPonder = True And xFarge <> bbBrett.Tur Then
            FraLinje = "Ponder " & FraLinje
        End If

        FinnHashLinje = FraLinje
        Exit Function
Feil:
        ' Resume Next continues after the failed Flytt2 call, where lLinje is incremented again.
        ' This decrement cancels that increment, so the failed move is not undone later, and
        ' ExitWhile ends the walk.
        lLinje -= 1
        FraLinje += "FEIL"
        ExitWhile = True
        Resume Next
    End Function

    ''' <summary>
    ''' Recursive quicksort of the three parallel arrays between iStart and iEnd, highest Verdi
    ''' first. Arrays are passed ByVal but are references, so the swaps land in the caller's arrays;
    ''' the indexes are Bytes.
    ''' </summary>
    Private Sub QSortMoves(ByVal Fra() As Byte, ByVal Til() As Byte, ByVal Verdi() As Integer, ByVal iStart As Integer, ByVal iEnd As Integer)
        If iEnd > iStart Then
            Dim Første As Byte = iStart
            Dim Sist As Byte = iEnd
            ' / gives a Double, which is rounded to even when used as an index, so iStart 1 and
            ' iEnd 4 give 2.5 and pick index 2 as the pivot.
            Dim Temp As Integer = Verdi((Første + Sist) / 2)
            Dim Temp2, Temp3 As Byte
            Dim Temp1 As Integer

            Do
                While Verdi(Første) > Temp
                    Første += 1
                End While
                While Verdi(Sist) < Temp
                    Sist -= 1
                End While
                If Første <= Sist Then
                    Temp1 = Verdi(Første)
                    Verdi(Første) = Verdi(Sist)
                    Verdi(Sist) = Temp1
                    Temp2 = Fra(Første)
                    Fra(Første) = Fra(Sist)
                    Fra(Sist) = Temp2
                    Temp3 = Til(Første)
                    Til(Første) = Til(Sist)
                    Til(Sist) = Temp3
                    Første += 1
                    Sist -= 1
                End If
            Loop While Første <= Sist

            QSortMoves(Fra, Til, Verdi, Første, iEnd)
            QSortMoves(Fra, Til, Verdi, iStart, Sist)
        End If
    End Sub

    ''' <summary>
    ''' Insertion sort of parallel arrays over entries 1..Ant, highest Diff first, with equal values
    ''' keeping their order. {100, 300, 200} becomes {300, 100, 200} and then {300, 200, 100}.
    ''' </summary>
    Sub BBSort2(ByRef Fra() As Byte, ByRef Til() As Byte, ByRef Diff() As Integer, ByVal Ant As Byte)
        'Innsettingssortering, størst verdi først
        Dim i, j, gMaxFra, gMaxTil As Byte
        Dim iMaxDiff As Integer

        For i = 1 To Ant - 1
            j = i + 1
            ' And evaluates both sides, so Diff(0) is read when j reaches 1, but j > 1 stops any
            ' swap into slot 0.
            Do While Diff(j) > Diff(j - 1) And j > 1
                gMaxFra = Fra(j - 1)
                gMaxTil = Til(j - 1)
                iMaxDiff = Diff(j - 1)
                Fra(j - 1) = Fra(j)
                Til(j - 1) = Til(j)
                Diff(j - 1) = Diff(j)
                Fra(j) = gMaxFra
                Til(j) = gMaxTil
                Diff(j) = iMaxDiff
                j -= 1
            Loop
        Next i
    End Sub

    ''' <summary>
    ''' Selection sort that rebuilds Fra/Til in order of falling Diff, taking the first index on
    ''' ties; Diff itself is not reordered. Each pass takes the highest score above -30000 not yet
    ''' taken, and when none is left the pass writes square 0 to both arrays at that position.
    ''' </summary>
    Sub bbSorterSlagTrekk(ByRef Fra() As Byte, ByRef Til() As Byte, ByRef Diff() As Integer, ByVal Ant As Byte)
        'Sorterer trekkene etter differansen, størst først.
        Dim i, j As Integer
        Dim MinsteDiff As Double
        Dim TrekkTatt(Ant) As Boolean
        Dim MaxFra(Ant) As Byte, MaxTil(Ant) As Byte
        Dim MaxRekkefølge As Integer

        For i = 1 To Ant
            TrekkTatt(i) = True
        Next i

        For i = 1 To Ant
            MinsteDiff = -30000
            For j = 1 To Ant
                If TrekkTatt(j) = True And Diff(j) > MinsteDiff Then
                    MaxRekkefølge = j  'Lagrer indeksnummeret til største verdi.
                    MinsteDiff = Diff(j)
                End If
            Next j
            If MaxRekkefølge > 0 Then
                MaxFra(i) = Fra(MaxRekkefølge)
                MaxTil(i) = Til(MaxRekkefølge)
            End If
            TrekkTatt(MaxRekkefølge) = False
            MaxRekkefølge = 0
        Next i

        For i = 1 To Ant
            Fra(i) = MaxFra(i)
            Til(i) = MaxTil(i)
        Next i
    End Sub

    ''' <summary>
    ''' Exchange estimate on a board copy, using the Truer attack sets. Attackers of Til of both
    ''' colours, except the piece on Fra, are counted per type in Antall (index 0 holds the total)
    ''' and their slots listed in Trekk. The side not to move answers first, and the sides
    ''' alternate, each using its lowest type number first, with pieces lined up behind a capturer
    ''' added as they come into play. With Fra = 64 the piece on Til (or on XFra) is valued instead.
    ''' </summary>
    Function SEE2(ByVal bbbrett As bbBrettType, ByVal Fra As Byte, ByVal Til As Byte, Optional ByVal XFra As Byte = 64) As Integer
        'Her brukes en rekke slag på samme rute for å beregne utvekslingen.
        'Hver side slår med den minste brikken mulig.
        Dim nSlag As Byte
        Dim Antall(1, 6) As Byte
        Dim bLete As Boolean
        Dim bType, BrikkeNr As Byte
        Dim Brukt(1, 6) As Byte
        Dim ForrigePoeng, SistePoeng As Integer
        Dim bFlere As Boolean
        Dim øverste, Btrekk, trekktype, RekkeFlyttet As Byte
        Dim Poeng, brikkepoeng2 As Integer
        Dim retning As Byte
        Dim RuteFylt As Boolean
        Dim Trekk(1, 6, 5) As Byte
        Dim Temp As Byte

        'Først sjekkes brikkene som truer målet
        For Btrekk = 0 To 1
            For øverste = 1 To AntBrikkerIgjen(Btrekk)
                If bbbrett.BrikkePlass(Btrekk, BrikkerIgjen(Btrekk, øverste)) <> 64 And bbbrett.BrikkePlass(Btrekk, BrikkerIgjen(Btrekk, øverste)) <> Fra And (bbbrett.Truer(Btrekk, BrikkerIgjen(Btrekk, øverste)) And En << Til) > 0 Then
                    Antall(Btrekk, 0) += 1
                    trekktype = bbbrett.BrikkeType(Btrekk, BrikkerIgjen(Btrekk, øverste))
                    Antall(Btrekk, trekktype) += 1
                    Trekk(Btrekk, trekktype, Antall(Btrekk, trekktype)) = BrikkerIgjen(Btrekk, øverste)
                End If
            Next øverste
        Next Btrekk
        SistePoeng = 0
        ForrigePoeng = 0

        If Fra < 64 Then
            Poeng = BrikkePoeng(bbbrett.BrikkeType(bbbrett.RuteFarge(Til), bbbrett.RuteBrikkeNr(Til)))
            brikkepoeng2 = BrikkePoeng(bbbrett.BrikkeType(bbbrett.RuteFarge(Fra), bbbrett.RuteBrikkeNr(Fra)))
            retning = RetnSEE(Fra, Til)
            RekkeFlyttet = Fra
            RuteFylt = False
            'Brikker som står bak den som slår (røntgen)
            While RetnStop(retning, RekkeFlyttet) = False And RuteFylt = False And bbbrett.BrikkeType(bbbrett.Tur, bbbrett.RuteBrikkeNr(Fra)) <> 2
                RekkeFlyttet = RekkeFlyttet + RetnFlytt(retning)
                If bbbrett.RuteFarge(RekkeFlyttet) < 2 Then
                    trekktype = bbbrett.BrikkeType(bbbrett.RuteFarge(RekkeFlyttet), bbbrett.RuteBrikkeNr(RekkeFlyttet))
                    If retning < 5 Then
                        If trekktype = 4 Or trekktype = 5 Then
                            Antall(bbbrett.RuteFarge(RekkeFlyttet), trekktype) += 1
                            Trekk(bbbrett.RuteFarge(RekkeFlyttet), trekktype, Antall(bbbrett.RuteFarge(RekkeFlyttet), trekktype)) = bbbrett.RuteBrikkeNr(RekkeFlyttet)
                        End If
                    ElseIf trekktype = 3 Or trekktype = 5 Then
                        Antall(bbbrett.RuteFarge(RekkeFlyttet), trekktype) += 1
                        Trekk(bbbrett.RuteFarge(RekkeFlyttet), trekktype, Antall(bbbrett.RuteFarge(RekkeFlyttet), trekktype)) = bbbrett.RuteBrikkeNr(RekkeFlyttet)
                    End If
                    RuteFylt = True
                End If
            End While
        Else
            Poeng = 0
            If XFra < 64 Then
                brikkepoeng2 = BrikkePoeng(bbbrett.BrikkeType(bbbrett.RuteFarge(XFra), bbbrett.RuteBrikkeNr(XFra)))
            Else
                brikkepoeng2 = BrikkePoeng(bbbrett.BrikkeType(bbbrett.RuteFarge(Til), bbbrett.RuteBrikkeNr(Til)))
            End If
        End If

        ' Temp starts as the side not to move, which answers the first capture.
        Temp = ByttFarge(bbbrett.Tur)
        bFlere = True
        nSlag = 0
        While bFlere
            bLete = True
            bFlere = False
            øverste = 1
            While bLete
                If Antall(Temp, øverste) - Brukt(Temp, øverste) > 0 Then
                    bFlere = True
                    bLete = False
                    bType = øverste
                    BrikkeNr = Trekk(Temp, bType, Brukt(Temp, øverste) + 1)
                    Brukt(Temp, øverste) += 1
                    retning = RetnSEE(bbbrett.BrikkePlass(Temp, BrikkeNr), Til)
                    RekkeFlyttet = bbbrett.BrikkePlass(Temp, BrikkeNr)
                    RuteFylt = False
                    While RetnStop(retning, RekkeFlyttet) = False And RuteFylt = False And øverste <> 2
                        RekkeFlyttet = RekkeFlyttet + RetnFlytt(retning)
                        If bbbrett.RuteFarge(RekkeFlyttet) < 2 Then
                            trekktype = bbbrett.BrikkeType(bbbrett.RuteFarge(RekkeFlyttet), bbbrett.RuteBrikkeNr(RekkeFlyttet))
                            If retning < 5 Then
                                If trekktype = 4 Or trekktype = 5 Then
                                    Antall(bbbrett.RuteFarge(RekkeFlyttet), trekktype) += 1
                                    Trekk(bbbrett.RuteFarge(RekkeFlyttet), trekktype, Antall(bbbrett.RuteFarge(RekkeFlyttet), trekktype)) = bbbrett.RuteBrikkeNr(RekkeFlyttet)
                                End If
                            ElseIf trekktype = 3 Or trekktype = 5 Then
                                Antall(bbbrett.RuteFarge(RekkeFlyttet), trekktype) += 1
                                Trekk(bbbrett.RuteFarge(RekkeFlyttet), trekktype, Antall(bbbrett.RuteFarge(RekkeFlyttet), trekktype)) = bbbrett.RuteBrikkeNr(RekkeFlyttet)
                            End If
                            RuteFylt = True
                        End If
                    End While
                    ForrigePoeng = SistePoeng
                    SistePoeng = Poeng
                    If Temp = bbbrett.Tur Then
                        Poeng += brikkepoeng2
                    Else
                        Poeng -= brikkepoeng2
                    End If
                    nSlag += 1
                    ' From the second capture on, Poeng is clamped to ForrigePoeng: no higher when
                    ' the side to move has just captured, and no lower when the other side has.
                    If nSlag > 1 Then
                        If Temp = bbbrett.Tur Then
                            If ForrigePoeng < Poeng Then
                                Poeng = ForrigePoeng
                            End If
                        ElseIf ForrigePoeng > Poeng Then
                            Poeng = ForrigePoeng
                        End If
                    End If
                    ' The capturer's value becomes what the next capture wins.
                    brikkepoeng2 = BrikkePoeng(øverste)
                End If
                øverste += 1
                If øverste > 6 Then
                    bLete = False
                End If
            End While
            Temp = ByttFarge(Temp)
        End While

        If Antall(ByttFarge(bbbrett.Tur), 0) = 0 Then
            Temp = ByttFarge(Temp)
        End If

        If Antall(bbbrett.Tur, 0) > 0 Then
            If Temp = bbbrett.Tur Then
                If ForrigePoeng < Poeng Then
                    Poeng = ForrigePoeng
                End If
            ElseIf ForrigePoeng > Poeng Then
                Poeng = ForrigePoeng
            End If
        End If

        ' With a real Fra, the mover's value / 100 is taken off, as in SEE.
        If Fra < 64 Then
            SEE2 = Poeng - BrikkePoeng(bbbrett.BrikkeType(bbbrett.RuteFarge(Fra), bbbrett.RuteBrikkeNr(Fra))) / 100
        Else
            SEE2 = Poeng
        End If
    End Function

    ''' <summary>
    ''' Static exchange score for the side to move playing Fra-Til on the shared board. Attackers of
    ''' Til come from the rank, file and diagonal lookup tables on the occupancy, plus the jump,
    ''' king and pawn tables; the mover is removed, and both sets become square lists. The other
    ''' side then captures first and the sides alternate with their cheapest piece by BrikkePoeng,
    ''' with pieces lined up behind a capturer joining as they are uncovered.
    ''' </summary>
    Function SEE(ByVal Fra As Byte, ByVal Til As Byte) As Integer
        'Statisk utvekslingsevaluering for trekket Fra-Til
        Dim Sum, Temp2, lRad, lKol, Linje, Linje2 As ULong
        Dim Angripere(1) As ULong
        Dim whitearray(10) As Short
        Dim blackarray(10) As Short
        Dim Antall(1) As Byte
        Dim WhitePointer, BlackPointer As Byte
        Dim MaxVerdi, MotVerdi As Integer
        Dim Sjek As Boolean
        Dim x, iValgt, IndexNumber, bFarge As Byte
        Dim MinVerdi, Poeng As Integer
        Dim SisteBrikke, SlagVerdi, ReturVerdi As Integer

        'Finner alle brikker som truer målruten
        Sum = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)
        ' Each line lookup shifts the occupancy down to Til's line and keeps 6 bits as the table
        ' index; files use Brikker90 and the diagonals use BrikkerDiag1/BrikkerDiag2 the same way.
        Temp2 = Sum >> RadSkift(Til)
        Temp2 = Temp2 And &H3FUL
        lRad = RadTabell(Til, Temp2) And Sum
        Temp2 = bbBrett.Brikker90 >> KolSkift(Til)
        Temp2 = Temp2 And &H3FUL
        lKol = KolTabell(Til, Temp2) And Sum
        Angripere(0) = (lRad Or lKol) And (bbBrett.Brikker(0, 4) Or bbBrett.Brikker(0, 5))
        Angripere(1) = (lRad Or lKol) And (bbBrett.Brikker(1, 4) Or bbBrett.Brikker(1, 5))

        Temp2 = bbBrett.BrikkerDiag1 >> Diag1Skift(Til)
        Temp2 = Temp2 And &H3FUL
        Linje = Diag1Tabell(Til, Temp2) And Sum
        Temp2 = bbBrett.BrikkerDiag2 >> Diag2Skift(Til)
        Temp2 = Temp2 And &H3FUL
        Linje2 = Diag2Tabell(Til, SnuddSisteLinje(Temp2)) And Sum
        Angripere(0) = Angripere(0) Or (Linje Or Linje2) And (bbBrett.Brikker(0, 3) Or bbBrett.Brikker(0, 5))
        Angripere(1) = Angripere(1) Or (Linje Or Linje2) And (bbBrett.Brikker(1, 3) Or bbBrett.Brikker(1, 5))
        Angripere(0) = Angripere(0) Or SpringerTabell(Til) And bbBrett.Brikker(0, 2)
        Angripere(1) = Angripere(1) Or SpringerTabell(Til) And bbBrett.Brikker(1, 2)
        Angripere(0) = Angripere(0) Or KongeFlyttTabell(Til) And bbBrett.Brikker(0, 6)
        Angripere(1) = Angripere(1) Or KongeFlyttTabell(Til) And bbBrett.Brikker(1, 6)
        Angripere(0) = Angripere(0) Or BondeTabellSSkrå(Til) And bbBrett.Brikker(0, 1)
        Angripere(1) = Angripere(1) Or BondeTabellHSkrå(Til) And bbBrett.Brikker(1, 1)
        'Brikken som slår først fjernes
        Angripere(bbBrett.Tur) = Angripere(bbBrett.Tur) Xor En << Fra

        Trekk2Tabell(Angripere(0), whitearray, Antall(0))
        Trekk2Tabell(Angripere(1), blackarray, Antall(1))

        bFarge = ByttFarge(bbBrett.Tur)
        If bbBrett.RuteFarge(Til) < 2 Then
            SlagVerdi = BrikkePoeng(bbBrett.BrikkeType(bbBrett.RuteFarge(Til), bbBrett.RuteBrikkeNr(Til)))
        Else
            SlagVerdi = 0
        End If
        Poeng = SlagVerdi
        SisteBrikke = BrikkePoeng(bbBrett.BrikkeType(bbBrett.RuteFarge(Fra), bbBrett.RuteBrikkeNr(Fra)))
        MotVerdi = -Poeng

        ' When colour 1 answers, it leads the alternation, and the Else branch mirrors this for
        ' colour 0. MaxVerdi starts at Poeng when the answering side has no attacker, so the gain
        ' stands, and at -30000 otherwise, so its first capture always counts.
        If bFarge = 1 Then
            If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(Fra)) <> 2 And bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(Fra)) <> 6 Then
                ' A line piece behind the mover joins its own colour's list; pieces of type 2 or 6
                ' are not scanned.
                IndexNumber = SEEBrikkeBak(Fra, Til)
                If IndexNumber > 0 Then
                    If bbBrett.RuteFarge(IndexNumber) = 0 Then
                        Antall(0) += 1
                        whitearray(Antall(0)) = IndexNumber
                    Else
                        Antall(1) += 1
                        blackarray(Antall(1)) = IndexNumber
                    End If
                End If
            End If
            BlackPointer = Antall(1)
            WhitePointer = Antall(0)
            Sjek = True
            If BlackPointer = 0 Then
                MaxVerdi = Poeng
            Else
                MaxVerdi = -30000
            End If
            Do While Sjek And BlackPointer > 0
                'Svart slår med den minste brikken
                MinVerdi = 30000
                For x = 1 To Antall(1)
                    If blackarray(x) > 0 Then
                        If BrikkePoeng(bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(x)))) < MinVerdi Then
                            MinVerdi = BrikkePoeng(bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(x))))
                            iValgt = x
                        End If
                    End If
                Next x
                If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(iValgt))) <> 2 And bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(iValgt))) <> 6 Then
                    IndexNumber = SEEBrikkeBak(blackarray(iValgt), Til)
                    If IndexNumber > 0 Then
                        If bbBrett.RuteFarge(IndexNumber) = 0 Then
                            Antall(0) += 1
                            whitearray(Antall(0)) = IndexNumber
                            WhitePointer += 1
                        Else
                            Antall(1) += 1
                            blackarray(Antall(1)) = IndexNumber
                            BlackPointer += 1
                        End If
                    End If
                End If
                BlackPointer -= 1
                ' Poeng loses the piece just captured (SisteBrikke), MaxVerdi keeps the highest
                ' value seen after the answering side's captures, and the capturer becomes the
                ' next victim.
                Poeng -= SisteBrikke
                If Poeng > MaxVerdi Then
                    MaxVerdi = Poeng
                End If
                SisteBrikke = MinVerdi
                blackarray(iValgt) = 0

                If WhitePointer > 0 Then
                    'Hvit slår tilbake med den minste brikken
                    MinVerdi = 30000
                    For x = 1 To Antall(0)
                        If whitearray(x) > 0 Then
                            If BrikkePoeng(bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(x)))) < MinVerdi Then
                                MinVerdi = BrikkePoeng(bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(x))))
                                iValgt = x
                            End If
                        End If
                    Next x
                    If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(iValgt))) <> 2 And bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(iValgt))) <> 6 Then
                        IndexNumber = SEEBrikkeBak(whitearray(iValgt), Til)
                        If IndexNumber > 0 Then
                            If bbBrett.RuteFarge(IndexNumber) = 0 Then
                                Antall(0) += 1
                                whitearray(Antall(0)) = IndexNumber
                                WhitePointer += 1
                            Else
                                Antall(1) += 1
                                blackarray(Antall(1)) = IndexNumber
                                BlackPointer += 1
                            End If
                        End If
                    End If
                    WhitePointer -= 1
                    ' The recapture adds back the victim's value, and MotVerdi keeps the best
                    ' value from the other side's view.
                    Poeng += SisteBrikke
                    If -Poeng > MotVerdi Then
                        MotVerdi = -Poeng
                    End If
                    SisteBrikke = MinVerdi
                    whitearray(iValgt) = 0
                Else
                    ' No recapture is left, so the exchange ends at the current Poeng.
                    MotVerdi = -Poeng
                    Sjek = False
                End If
            Loop
        Else
            If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(Fra)) <> 2 And bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(Fra)) <> 6 Then
                IndexNumber = SEEBrikkeBak(Fra, Til)
                If IndexNumber > 0 Then
                    If bbBrett.RuteFarge(IndexNumber) = 0 Then
                        Antall(0) += 1
                        whitearray(Antall(0)) = IndexNumber
                    Else
                        Antall(1) += 1
                        blackarray(Antall(1)) = IndexNumber
                    End If
                End If
            End If
            BlackPointer = Antall(1)
            WhitePointer = Antall(0)
            Sjek = True
            If WhitePointer = 0 Then
                MaxVerdi = Poeng
            Else
                MaxVerdi = -30000
            End If
            Do While Sjek And WhitePointer > 0
                'Hvit slår med den minste brikken
                MinVerdi = 30000
                For x = 1 To Antall(0)
                    If whitearray(x) > 0 Then
                        If BrikkePoeng(bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(x)))) < MinVerdi Then
                            MinVerdi = BrikkePoeng(bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(x))))
                            iValgt = x
                        End If
                    End If
                Next x
                If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(iValgt))) <> 2 And bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(iValgt))) <> 6 Then
                    IndexNumber = SEEBrikkeBak(whitearray(iValgt), Til)
                    If IndexNumber > 0 Then
                        If bbBrett.RuteFarge(IndexNumber) = 0 Then
                            Antall(0) += 1
                            whitearray(Antall(0)) = IndexNumber
                            WhitePointer += 1
                        Else
                            Antall(1) += 1
                            blackarray(Antall(1)) = IndexNumber
                            BlackPointer += 1
                        End If
                    End If
                End If
                WhitePointer -= 1
                Poeng -= SisteBrikke
                If Poeng > MaxVerdi Then
                    MaxVerdi = Poeng
                End If
                SisteBrikke = MinVerdi
                whitearray(iValgt) = 0

                If BlackPointer > 0 Then
                    'Svart slår tilbake med den minste brikken
                    MinVerdi = 30000
                    For x = 1 To Antall(1)
                        If blackarray(x) > 0 Then
                            If BrikkePoeng(bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(x)))) < MinVerdi Then
                                MinVerdi = BrikkePoeng(bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(x))))
                                iValgt = x
                            End If
                        End If
                    Next x
                    If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(iValgt))) <> 2 And bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(iValgt))) <> 6 Then
                        IndexNumber = SEEBrikkeBak(blackarray(iValgt), Til)
                        If IndexNumber > 0 Then
                            If bbBrett.RuteFarge(IndexNumber) = 0 Then
                                Antall(0) += 1
                                whitearray(Antall(0)) = IndexNumber
                                WhitePointer += 1
                            Else
                                Antall(1) += 1
                                blackarray(Antall(1)) = IndexNumber
                                BlackPointer += 1
                            End If
                        End If
                    End If
                    BlackPointer -= 1
                    Poeng += SisteBrikke
                    If -Poeng > MotVerdi Then
                        MotVerdi = -Poeng
                    End If
                    SisteBrikke = MinVerdi
                    blackarray(iValgt) = 0
                Else
                    MotVerdi = -Poeng
                    Sjek = False
                End If
            Loop
        End If

        If -MotVerdi > MaxVerdi Then
            ReturVerdi = -MotVerdi
        Else
            ReturVerdi = MaxVerdi
        End If
        ' Taking piece values of 100 and 300 for the example: a 100 piece taking an undefended 300
        ' piece scores 300 - 1 + 7.5 = 306.5, stored as 306 because the Integer conversion rounds
        ' to even. If one 100 defender recaptures and nothing follows, the score is 200 - 1 + 7.5,
        ' stored as 206. The two small terms rank cheaper movers and larger victims higher when
        ' exchanges are otherwise equal.
        ReturVerdi = ReturVerdi - BrikkePoeng(bbBrett.BrikkeType(bbBrett.RuteFarge(Fra), bbBrett.RuteBrikkeNr(Fra))) / 100 + SlagVerdi / 40
        SEE = ReturVerdi
    End Function

    ''' <summary>
    ''' Exchange on the piece standing on Til, with the side to move capturing first and no mover
    ''' taken off. Poeng starts at 0 and falls by each of the owner's pieces captured, so the result
    ''' is from the view of the side not to move: 0 when no capture pays, negative when the piece
    ''' can be won. Taking values of 300 and 900 for the example, a 300 piece with one attacker and
    ''' no defender gives -300; guarded by a type-1 piece against a single 900 attacker, it gives 0.
    ''' </summary>
    Function SEERute(ByVal Til As Byte) As Integer
        'Statisk utvekslingsevaluering for brikken på ruten Til
        Dim Sum, Temp2, lRad, lKol, Linje, Linje2 As ULong
        Dim Angripere(1) As ULong
        Dim whitearray(10) As Short
        Dim blackarray(10) As Short
        Dim Antall(1) As Byte
        Dim WhitePointer, BlackPointer As Byte
        Dim MaxVerdi, MotVerdi As Integer
        Dim Sjek As Boolean
        Dim x, iValgt, IndexNumber, bFarge As Byte
        Dim MinVerdi, Poeng As Integer
        Dim SisteBrikke, SlagVerdi, ReturVerdi As Integer

        Sum = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)
        Temp2 = Sum >> RadSkift(Til)
        Temp2 = Temp2 And &H3FUL
        lRad = RadTabell(Til, Temp2) And Sum
        Temp2 = bbBrett.Brikker90 >> KolSkift(Til)
        Temp2 = Temp2 And &H3FUL
        lKol = KolTabell(Til, Temp2) And Sum
        Angripere(0) = (lRad Or lKol) And (bbBrett.Brikker(0, 4) Or bbBrett.Brikker(0, 5))
        Angripere(1) = (lRad Or lKol) And (bbBrett.Brikker(1, 4) Or bbBrett.Brikker(1, 5))

        Temp2 = bbBrett.BrikkerDiag1 >> Diag1Skift(Til)
        Temp2 = Temp2 And &H3FUL
        Linje = Diag1Tabell(Til, Temp2) And Sum
        Temp2 = bbBrett.BrikkerDiag2 >> Diag2Skift(Til)
        Temp2 = Temp2 And &H3FUL
        Linje2 = Diag2Tabell(Til, SnuddSisteLinje(Temp2)) And Sum
        Angripere(0) = Angripere(0) Or (Linje Or Linje2) And (bbBrett.Brikker(0, 3) Or bbBrett.Brikker(0, 5))
        Angripere(1) = Angripere(1) Or (Linje Or Linje2) And (bbBrett.Brikker(1, 3) Or bbBrett.Brikker(1, 5))
        Angripere(0) = Angripere(0) Or SpringerTabell(Til) And bbBrett.Brikker(0, 2)
        Angripere(1) = Angripere(1) Or SpringerTabell(Til) And bbBrett.Brikker(1, 2)
        Angripere(0) = Angripere(0) Or KongeFlyttTabell(Til) And bbBrett.Brikker(0, 6)
        Angripere(1) = Angripere(1) Or KongeFlyttTabell(Til) And bbBrett.Brikker(1, 6)
        Angripere(0) = Angripere(0) Or BondeTabellSSkrå(Til) And bbBrett.Brikker(0, 1)
        Angripere(1) = Angripere(1) Or BondeTabellHSkrå(Til) And bbBrett.Brikker(1, 1)

        Trekk2Tabell(Angripere(0), whitearray, Antall(0))
        Trekk2Tabell(Angripere(1), blackarray, Antall(1))

        bFarge = bbBrett.Tur
        SlagVerdi = 0
        Poeng = SlagVerdi
        If bbBrett.RuteFarge(Til) <> 2 Then
            SisteBrikke = BrikkePoeng(bbBrett.BrikkeType(bbBrett.RuteFarge(Til), bbBrett.RuteBrikkeNr(Til)))
        Else
            SisteBrikke = 0
        End If
        MotVerdi = -Poeng

        If bFarge = 1 Then
            BlackPointer = Antall(1)
            WhitePointer = Antall(0)
            Sjek = True
            If BlackPointer = 0 Then
                MaxVerdi = Poeng
            Else
                MaxVerdi = -30000
            End If
            Do While Sjek And BlackPointer > 0
                MinVerdi = 30000
                For x = 1 To Antall(1)
                    If blackarray(x) > 0 Then
                        If BrikkePoeng(bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(x)))) < MinVerdi Then
                            MinVerdi = BrikkePoeng(bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(x))))
                            iValgt = x
                        End If
                    End If
                Next x
                If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(iValgt))) <> 2 And bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(iValgt))) <> 6 Then
                    IndexNumber = SEEBrikkeBak(blackarray(iValgt), Til)
                    If IndexNumber > 0 Then
                        If bbBrett.RuteFarge(IndexNumber) = 0 Then
                            Antall(0) += 1
                            whitearray(Antall(0)) = IndexNumber
                            WhitePointer += 1
                        Else
                            Antall(1) += 1
                            blackarray(Antall(1)) = IndexNumber
                            BlackPointer += 1
                        End If
                    End If
                End If
                BlackPointer -= 1
                Poeng -= SisteBrikke
                If Poeng > MaxVerdi Then
                    MaxVerdi = Poeng
                End If
                SisteBrikke = MinVerdi
                blackarray(iValgt) = 0

                If WhitePointer > 0 Then
                    MinVerdi = 30000
                    For x = 1 To Antall(0)
                        If whitearray(x) > 0 Then
                            If BrikkePoeng(bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(x)))) < MinVerdi Then
                                MinVerdi = BrikkePoeng(bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(x))))
                                iValgt = x
                            End If
                        End If
                    Next x
                    If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(iValgt))) <> 2 And bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(iValgt))) <> 6 Then
                        IndexNumber = SEEBrikkeBak(whitearray(iValgt), Til)
                        If IndexNumber > 0 Then
                            If bbBrett.RuteFarge(IndexNumber) = 0 Then
                                Antall(0) += 1
                                whitearray(Antall(0)) = IndexNumber
                                WhitePointer += 1
                            Else
                                Antall(1) += 1
                                blackarray(Antall(1)) = IndexNumber
                                BlackPointer += 1
                            End If
                        End If
                    End If
                    WhitePointer -= 1
                    Poeng += SisteBrikke
                    If -Poeng > MotVerdi Then
                        MotVerdi = -Poeng
                    End If
                    SisteBrikke = MinVerdi
                    whitearray(iValgt) = 0
                Else
                    MotVerdi = -Poeng
                    Sjek = False
                End If
            Loop
        Else
            BlackPointer = Antall(1)
            WhitePointer = Antall(0)
            Sjek = True
            If WhitePointer = 0 Then
                MaxVerdi = Poeng
            Else
                MaxVerdi = -30000
            End If
            Do While Sjek And WhitePointer > 0
                MinVerdi = 30000
                For x = 1 To Antall(0)
                    If whitearray(x) > 0 Then
                        If BrikkePoeng(bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(x)))) < MinVerdi Then
                            MinVerdi = BrikkePoeng(bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(x))))
                            iValgt = x
                        End If
                    End If
                Next x
                If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(iValgt))) <> 2 And bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(whitearray(iValgt))) <> 6 Then
                    IndexNumber = SEEBrikkeBak(whitearray(iValgt), Til)
                    If IndexNumber > 0 Then
                        If bbBrett.RuteFarge(IndexNumber) = 0 Then
                            Antall(0) += 1
                            whitearray(Antall(0)) = IndexNumber
                            WhitePointer += 1
                        Else
                            Antall(1) += 1
                            blackarray(Antall(1)) = IndexNumber
                            BlackPointer += 1
                        End If
                    End If
                End If
                WhitePointer -= 1
                Poeng -= SisteBrikke
                If Poeng > MaxVerdi Then
                    MaxVerdi = Poeng
                End If
                SisteBrikke = MinVerdi
                whitearray(iValgt) = 0

                If BlackPointer > 0 Then
                    MinVerdi = 30000
                    For x = 1 To Antall(1)
                        If blackarray(x) > 0 Then
                            If BrikkePoeng(bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(x)))) < MinVerdi Then
                                MinVerdi = BrikkePoeng(bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(x))))
                                iValgt = x
                            End If
                        End If
                    Next x
                    If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(iValgt))) <> 2 And bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(blackarray(iValgt))) <> 6 Then
                        IndexNumber = SEEBrikkeBak(blackarray(iValgt), Til)
                        If IndexNumber > 0 Then
                            If bbBrett.RuteFarge(IndexNumber) = 0 Then
                                Antall(0) += 1
                                whitearray(Antall(0)) = IndexNumber
                                WhitePointer += 1
                            Else
                                Antall(1) += 1
                                blackarray(Antall(1)) = IndexNumber
                                BlackPointer += 1
                            End If
                        End If
                    End If
                    BlackPointer -= 1
                    Poeng += SisteBrikke
                    If -Poeng > MotVerdi Then
                        MotVerdi = -Poeng
                    End If
                    SisteBrikke = MinVerdi
                    blackarray(iValgt) = 0
                Else
                    MotVerdi = -Poeng
                    Sjek = False
                End If
            Loop
        End If

        If -MotVerdi > MaxVerdi Then
            ReturVerdi = -MotVerdi
        Else
            ReturVerdi = MaxVerdi
        End If
        Return ReturVerdi
    End Function

    ''' <summary>
    ''' Bitboard form of SEEBrikkeBak on a board copy. By the direction from Fra to Til it takes the
    ''' occupied squares on Fra's file, rank or diagonal as the lookup table gives them, keeps one
    ''' side of Fra, and returns FinnRute of that set when it holds a line piece of the matching
    ''' kind; otherwise it returns 0.
    ''' </summary>
    Function SEEBrikkeBak2(ByVal bbbrett As bbBrettType, ByVal Fra As Byte, ByVal Til As Byte) As Byte
        'Finner ut om det er noen brikker som ligger bak i samme bane.
        Dim Sum, Sum90 As ULong
        Dim RetnLokal As Byte = RetnSEE(Fra, Til)
        Dim Temp2 As ULong
        Dim Retur As Byte

        Sum = bbbrett.Brikker(0, 0) Or bbbrett.Brikker(1, 0)
        Retur = 0
        Select Case RetnLokal
            Case 1
                Temp2 = bbbrett.Brikker90 >> KolSkift(Til)
                Temp2 = Temp2 And &H3FUL
                ' FulltBrett Xor ((En << Fra) - En) keeps the bits from Fra upward, and (En <<
                ' Fra) - 1 keeps those below; for Fra = 10 these are bits 10-63 and bits 0-9. Odd
                ' directions use the upper part and even ones the lower.
                Sum90 = KolTabell(Fra, Temp2) And Sum And (FulltBrett Xor ((En << Fra) - En))
                If (Sum90 And (bbbrett.Brikker(0, 4) Or bbbrett.Brikker(0, 5) Or bbbrett.Brikker(1, 4) Or bbbrett.Brikker(1, 5))) <> 0 Then
                    Retur = FinnRute(Sum90)
                End If
            Case 2
                Temp2 = bbbrett.Brikker90 >> KolSkift(Til)
                Temp2 = Temp2 And &H3FUL
                Sum90 = KolTabell(Fra, Temp2) And Sum And ((En << Fra) - 1)
                If (Sum90 And (bbbrett.Brikker(0, 4) Or bbbrett.Brikker(0, 5) Or bbbrett.Brikker(1, 4) Or bbbrett.Brikker(1, 5))) <> 0 Then
                    Retur = FinnRute(Sum90)
                End If
            Case 3
                Temp2 = Sum >> RadSkift(Til)
                Temp2 = Temp2 And &H3FUL
                Sum90 = RadTabell(Fra, Temp2) And Sum And (FulltBrett Xor ((En << Fra) - En))
                If (Sum90 And (bbbrett.Brikker(0, 4) Or bbbrett.Brikker(0, 5) Or bbbrett.Brikker(1, 4) Or bbbrett.Brikker(1, 5))) <> 0 Then
                    Retur = FinnRute(Sum90)
                End If
            Case 4
                Temp2 = Sum >> RadSkift(Til)
                Temp2 = Temp2 And &H3FUL
                Sum90 = RadTabell(Fra, Temp2) And Sum And ((En << Fra) - 1)
                If (Sum90 And (bbbrett.Brikker(0, 4) Or bbbrett.Brikker(0, 5) Or bbbrett.Brikker(1, 4) Or bbbrett.Brikker(1, 5))) <> 0 Then
                    Retur = FinnRute(Sum90)
                End If
            Case 5
                Temp2 = bbbrett.BrikkerDiag2 >> Diag2Skift(Til)
                Temp2 = Temp2 And &H3FUL
                Sum90 = Diag2Tabell(Fra, Temp2) And Sum And (FulltBrett Xor ((En << Fra) - En))
                If (Sum90 And (bbbrett.Brikker(0, 3) Or bbbrett.Brikker(0, 5) Or bbbrett.Brikker(1, 3) Or bbbrett.Brikker(1, 5))) <> 0 Then
                    Retur = FinnRute(Sum90)
                End If
            Case 6
                Temp2 = bbbrett.BrikkerDiag1 >> Diag1Skift(Til)
                Temp2 = Temp2 And &H3FUL
                Sum90 = Diag1Tabell(Fra, Temp2) And Sum And ((En << Fra) - 1)
                If (Sum90 And (bbbrett.Brikker(0, 3) Or bbbrett.Brikker(0, 5) Or bbbrett.Brikker(1, 3) Or bbbrett.Brikker(1, 5))) <> 0 Then
                    Retur = FinnRute(Sum90)
                End If
            Case 7
                Temp2 = bbbrett.BrikkerDiag1 >> Diag1Skift(Til)
                Temp2 = Temp2 And &H3FUL
                Sum90 = Diag1Tabell(Fra, Temp2) And Sum And (FulltBrett Xor ((En << Fra) - En))
                If (Sum90 And (bbbrett.Brikker(0, 3) Or bbbrett.Brikker(0, 5) Or bbbrett.Brikker(1, 3) Or bbbrett.Brikker(1, 5))) <> 0 Then
                    Retur = FinnRute(Sum90)
                End If
            Case 8
                Temp2 = bbbrett.BrikkerDiag2 >> Diag2Skift(Til)
                Temp2 = Temp2 And &H3FUL
                Sum90 = Diag2Tabell(Fra, Temp2) And Sum And ((En << Fra) - 1)
                If (Sum90 And (bbbrett.Brikker(0, 3) Or bbbrett.Brikker(0, 5) Or bbbrett.Brikker(1, 3) Or bbbrett.Brikker(1, 5))) <> 0 Then
                    Retur = FinnRute(Sum90)
                End If
        End Select

        Return Retur
    End Function

    ''' <summary>
    ''' Steps from Fra square by square in direction RetnSEE(Fra, Til) until RetnStop or the first
    ''' occupied square, and returns that square when its piece moves along that kind of line. It
    ''' returns 0 when the first piece met does not qualify or no piece is met. SEE and SEERute call
    ''' it to add pieces uncovered by a capture.
    ''' </summary>
    Function SEEBrikkeBak(ByVal Fra As Byte, ByVal Til As Byte) As Byte
        'Finner ut om det er noen brikker som ligger bak i samme bane.
        Dim BrikkeTyp, Temp As Byte
        Dim Retur As Byte
        Dim Retn As Byte
        Dim RuteFylt As Boolean

        Retur = 0
        Retn = Mod_Init.RetnSEE(Fra, Til)
        Temp = Fra

        RuteFylt = False
        While RetnStop(Retn, Temp) = False And RuteFylt = False
            Temp = Temp + Mod_Init.RetnFlytt(Retn)
            If bbBrett.RuteFarge(Temp) < 2 Then
                BrikkeTyp = bbBrett.BrikkeType(bbBrett.RuteFarge(Temp), bbBrett.RuteBrikkeNr(Temp))
                If Retn < 5 Then
                    'Retning 1-4 er vertikal og horisontal, 5-8 er diagonal
                    If BrikkeTyp = 4 Or BrikkeTyp = 5 Then
                        Retur = Temp
                    End If
                Else
                    If BrikkeTyp = 3 Or BrikkeTyp = 5 Then
                        Retur = Temp
                    End If
                End If
                RuteFylt = True
            End If
        End While

        SEEBrikkeBak = Retur
    End Function

    ''' <summary>
    ''' Reports whether side Farge has a threat. One kind is a pawn in Full(2) (colour 1) or Full(7)
    ''' (colour 0) whose step forward goes to an empty square and passes SEE above -50. The other is
    ''' a piece in slot 10 or 15 whose SpringerTabell set hits more than one type 4/5 piece of the
    ''' other colour while SEERute rates its own square above -50. Pawns are taken one at a time
    ''' with FinnLedRute and FjernLedTabell.
    ''' </summary>
    Function FarligPosisjon(ByVal bbbrett As bbBrettType, ByVal Farge As Byte) As Boolean
        Dim Temp As Byte
        Dim Linje As ULong
        Dim FargeLocal As Byte

        '---------------------------------------------------------------------------
        'Sjekke bondeangrep
        '---------------------------------------------------------------------------
        FargeLocal = bbbrett.Tur
        If Farge = 1 Then
            Linje = bbbrett.Brikker(1, 1) And Full(2)
            bbbrett.Tur = 1
            While Linje > 0
                Temp = FinnLedRute(Linje)
                Linje = Linje And FjernLedTabell(Temp)
                If bbbrett.RuteFarge(Temp - 8) = 2 Then
                    If SEE(Temp, Temp - 8) > -50 Then
                        bbbrett.Tur = 0
                        Return True
                    End If
                End If
            End While
            bbbrett.Tur = FargeLocal
        Else
            Linje = bbbrett.Brikker(0, 1) And Full(7)
            bbbrett.Tur = 0
            While Linje > 0
                Temp = FinnLedRute(Linje)
                Linje = Linje And FjernLedTabell(Temp)
                If bbbrett.RuteFarge(Temp + 8) = 2 Then
                    If SEE(Temp, Temp + 8) > -50 Then
                        Return True
                    End If
                End If
            End While
            bbbrett.Tur = FargeLocal
        End If

        '---------------------------------------------------------------------------
        'Sjekke springergafler
        '---------------------------------------------------------------------------
        If Farge = 1 Then
            If bbbrett.BrikkePlass(1, 10) < 64 Then
                If AntTrekk(SpringerTabell(bbbrett.BrikkePlass(1, 10)) And (bbbrett.Brikker(0, 4) Or bbbrett.Brikker(0, 5))) > 1 Then
                    If SEERute(bbbrett.BrikkePlass(1, 10)) > -50 Then
                        Return True
                    End If
                End If
            End If
            If bbbrett.BrikkePlass(1, 15) < 64 Then
                If AntTrekk(SpringerTabell(bbbrett.BrikkePlass(1, 15)) And (bbbrett.Brikker(0, 4) Or bbbrett.Brikker(0, 5))) > 1 Then
                    If SEERute(bbbrett.BrikkePlass(1, 15)) > -50 Then
                        Return True
                    End If
                End If
            End If
        Else
            If bbbrett.BrikkePlass(0, 10) < 64 Then
                If AntTrekk(SpringerTabell(bbbrett.BrikkePlass(0, 10)) And (bbbrett.Brikker(1, 4) Or bbbrett.Brikker(1, 5))) > 1 Then
                    If SEERute(bbbrett.BrikkePlass(0, 10)) > -50 Then
                        Return True
                    End If
                End If
            End If
            If bbbrett.BrikkePlass(0, 15) < 64 Then
                If AntTrekk(SpringerTabell(bbbrett.BrikkePlass(0, 15)) And (bbbrett.Brikker(1, 4) Or bbbrett.Brikker(1, 5))) > 1 Then
                    If SEERute(bbbrett.BrikkePlass(0, 15)) > -50 Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns 0.8 extra depth when the side to move is in check or faces the pawn-push or slot
    ''' 10/15 threat that FarligPosisjon tests for the other side, and 0 otherwise; FinnTrekkbb2
    ''' adds it at the horizon.
    ''' </summary>
    Function EkstraExtend(ByVal bbbrett As bbBrettType) As Single
        'Gir ekstra dybde i farlige stillinger
        Dim ii, Temp As Byte
        Dim Linje As ULong

        '----------------------------------------------------------------
        If bbbrett.Sjakk = True Then
            Return 0.8
        End If
        '----------------------------------------------------------------

        '---------------------------------------------------------------------------
        'Sjekke bondeangrep
        '---------------------------------------------------------------------------
        Temp = bbbrett.Tur
        If Temp = 0 Then
            Linje = bbbrett.Brikker(1, 1) And Full(2)
            bbbrett.Tur = 1
            While Linje > 0
                ii = FinnLedRute(Linje)
                Linje = Linje And FjernLedTabell(ii)
                If bbbrett.RuteFarge(ii - 8) = 2 Then
                    If SEE(ii, ii - 8) > -50 Then
                        bbbrett.Tur = 0
                        Return 0.8
                    End If
                End If
            End While
            bbbrett.Tur = 0
        Else
            Linje = bbbrett.Brikker(0, 1) And Full(7)
            bbbrett.Tur = 0
            While Linje > 0
                ii = FinnLedRute(Linje)
                Linje = Linje And FjernLedTabell(ii)
                If bbbrett.RuteFarge(ii + 8) = 2 Then
                    If SEE(ii, ii + 8) > -50 Then
                        Return 0.8
                    End If
                End If
            End While
            bbbrett.Tur = 1
        End If

        '---------------------------------------------------------------------------
        'Sjekke springergafler
        '---------------------------------------------------------------------------
        If Temp = 0 Then
            If bbbrett.BrikkePlass(1, 10) < 64 Then
                If AntTrekk(SpringerTabell(bbbrett.BrikkePlass(1, 10)) And (bbbrett.Brikker(0, 4) Or bbbrett.Brikker(0, 5))) > 1 Then
                    If SEERute(bbbrett.BrikkePlass(1, 10)) > -50 Then
                        Return 0.8
                    End If
                End If
            End If
            If bbbrett.BrikkePlass(1, 15) < 64 Then
                If AntTrekk(SpringerTabell(bbbrett.BrikkePlass(1, 15)) And (bbbrett.Brikker(0, 4) Or bbbrett.Brikker(0, 5))) > 1 Then
                    If SEERute(bbbrett.BrikkePlass(1, 15)) > -50 Then
                        Return 0.8
                    End If
                End If
            End If
        Else
            If bbbrett.BrikkePlass(0, 10) < 64 Then
                If AntTrekk(SpringerTabell(bbbrett.BrikkePlass(0, 10)) And (bbbrett.Brikker(1, 4) Or bbbrett.Brikker(1, 5))) > 1 Then
                    If SEERute(bbbrett.BrikkePlass(0, 10)) > -50 Then
                        Return 0.8
                    End If
                End If
            End If
            If bbbrett.BrikkePlass(0, 15) < 64 Then
                If AntTrekk(SpringerTabell(bbbrett.BrikkePlass(0, 15)) And (bbbrett.Brikker(1, 4) Or bbbrett.Brikker(1, 5))) > 1 Then
                    If SEERute(bbbrett.BrikkePlass(0, 15)) > -50 Then
                        Return 0.8
                    End If
                End If
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' 125.6 s rounds to 126, which gives 6 s and 2 min, shown as "02:06".
    ''' </summary>
    Function LagTid(ByVal Tid As Double) As String
        'Gjør tiden i sekunder om til formatet mm:ss
        Dim Sekunder, RestSekunder, Minutter As Double

        'Runder av til nærmeste sekund
        Sekunder = Math.Round(Tid)

        'Sekunder ut over hele minutter
        RestSekunder = Sekunder Mod 60

        'Hele minutter
        Minutter = (Sekunder - RestSekunder) / 60

        LagTid = Format(Math.Round(Minutter), "00") & ":" & Format(Math.Round(RestSekunder), "00")
    End Function

    ''' <summary>
    ''' Picks a book reply at random among the lines of the active book row whose start matches the
    ''' moves played so far, each move written as four upper-case characters and a space. Matching
    ''' lines are copied to the front of the other row, ByttFarge(AktivBok), and AktivBok switches
    ''' to it, so a later call searches only the lines that still matched. With no match nothing is
    ''' switched, and an empty string is returned.
    ''' </summary>
    Function FinnÅpning(ByRef bbbrett As bbBrettType) As String
        'Finner et tilfeldig trekk i åpningsboka som passer med trekkene som er spilt.
        Dim AntBøker As Long
        Dim MaxBok As Long = UBound(Bok, 2)
        Randomize()
        Dim sTrekk As String
        Dim i, Lengde, Valgt As Integer
        Dim cTrekk As String
        Dim TTrekkListe As String = ""
        Dim BokLinje As String

        Lengde = 0
        If xBok = True Then
            For i = 1 To xAntSpilte
                TTrekkListe = TTrekkListe & xSpilteTrekk(i) & " "
                Lengde += 5
            Next i
        Else
            For i = 0 To ufSjakk.lbTrekk.Items.Count - 1
                cTrekk = CStr(ufSjakk.lbTrekk.Items(i))
                ' The last four characters of each list entry are its move.
                cTrekk = UCase(Mid(cTrekk, Len(cTrekk) - 3, 4))
                TTrekkListe = TTrekkListe & cTrekk & " "
                Lengde += 5
            Next i
        End If

        'Samler linjene som starter med de spilte trekkene i den andre boktabellen
        AntBøker = 0
        For i = 1 To MaxBok
            ' A book line's first character is skipped: after two played moves Lengde is 10, so
            ' characters 2-11 are compared and the reply is read from characters 12-15.
            BokLinje = UCase(Mid(Bok(AktivBok, i), 2, Lengde))
            ' An empty slot (nothing past the skipped first character) is no book line.
            If BokLinje = TTrekkListe AndAlso Mid(Bok(AktivBok, i), 2) <> "" Then
                AntBøker += 1
                Bok(ByttFarge(AktivBok), AntBøker) = Bok(AktivBok, i)
            End If
        Next i

        If AntBøker > 0 Then
            ' Rnd() is below 1, so Valgt runs from 1 to AntBøker.
            Valgt = Int(AntBøker * Rnd() + 1)
            AktivBok = ByttFarge(AktivBok)
            sTrekk = UCase(Mid(Bok(AktivBok, Valgt), Lengde + 2, 4))
        Else
            sTrekk = ""
        End If
        Return sTrekk
    End Function

    ''' <summary>
    ''' Move counter: plays every move Flytt2 accepts down to Dybde plies and adds one to
    ''' AntTrekkAnal per move at every level, so 20 first moves with 20 replies each give 20 + 400 =
    ''' 420 at depth 2. The moves are copied into local arrays before recursing, because each deeper
    ''' call runs BeregnAlleBrikker again.
    ''' </summary>
    Sub FlyttAlleTrekk(ByRef Dybde As Byte, ByVal Farge As Byte)
        'Spiller alle trekk til gitt dybde og teller dem opp
        Dim Ant As Byte
        Dim FraTrekk(90) As Byte
        Dim ii, j As Byte
        Dim lFlytt As UFlyttType
        Dim TilTrekk(90) As Byte

        If Dybde = 0 Then
            Exit Sub
        End If

        BeregnAlleBrikker()
        For ii = 1 To 16
            For j = 1 To bbBrett.AntTrekk(Farge, ii)
                Ant += 1
                FraTrekk(Ant) = bbBrett.BrikkePlass(Farge, ii)
                TilTrekk(Ant) = bbBrett.LovligTabell(Farge, ii).Tabell(j)
            Next j
        Next ii

        For ii = 1 To Ant
            If Flytt2(FraTrekk(ii), TilTrekk(ii), lFlytt) Then
                AntTrekkAnal += 1
                FlyttAlleTrekk(Dybde - 1, ByttFarge(Farge))
            End If
            ' FlyttTilbake2 runs for accepted and rejected moves alike.
            FlyttTilbake2(lFlytt)
        Next ii
    End Sub

    ''' <summary>
    ''' Tests, on the board before the move, whether the piece on lFra would attack the king square
    ''' Konge from lTil. Type 1 uses BondeTabellSSkrå (colour 0) or BondeTabellHSkrå (colour 1) from
    ''' the king square, and type 2 uses SpringerTabell. Types 3-5 need a direction of the right
    ''' kind from RetnSEE and empty squares between, checked with BImellom. Other types give False.
    ''' </summary>
    Function SetterSjakk(ByVal lFra As Byte, ByVal lTil As Byte, ByVal Farge As Byte, ByVal Konge As Byte) As Boolean
        'Sjekker om trekket lFra-lTil setter motstanderens konge i sjakk
        Dim BrikkeTyp, Retning As Byte
        Dim bSjakk As Boolean = False

        Retning = RetnSEE(lTil, Konge)
        BrikkeTyp = bbBrett.BrikkeType(Farge, bbBrett.RuteBrikkeNr(lFra))
        Dim Rute As ULong = En << lTil
        Select Case BrikkeTyp
            Case 1
                If Farge = 0 Then
                    If Rute And BondeTabellSSkrå(Konge) Then
                        bSjakk = True
                    End If
                ElseIf Rute And BondeTabellHSkrå(Konge) Then
                    bSjakk = True
                End If
            Case 2
                If Rute And SpringerTabell(Konge) Then
                    bSjakk = True
                End If
            Case 3
                If Retning > 4 Then
                    If (BImellom(lTil, Konge) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then
                        bSjakk = True
                    End If
                End If
            Case 4
                If Retning > 0 And Retning < 5 Then
                    If (BImellom(lTil, Konge) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then
                        bSjakk = True
                    End If
                End If
            Case 5
                If Retning > 0 Then
                    If (BImellom(lTil, Konge) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then
                        bSjakk = True
                    End If
                End If
        End Select
        Return bSjakk
    End Function

    ''' <summary>
    ''' True when any of the 16 Lovlig sets of the colour not to move contains the type-6 piece of
    ''' the side to move.
    ''' </summary>
    Function SjekkSjakk(ByVal bbbrett As bbBrettType) As Boolean
        'Sjekker om kongen til den som er i trekket står i sjakk
        Dim ii As Byte
        Dim bSjakk As Boolean = False
        For ii = 1 To 16
            If (bbbrett.Lovlig(ByttFarge(bbbrett.Tur), ii) And bbbrett.Brikker(bbbrett.Tur, 6)) > 0 Then
                bSjakk = True
            End If
        Next ii
        Return bSjakk
    End Function

    ''' <summary>
    ''' Legality filter for a side to move in check. For a piece other than slot 13, a check from
    ''' the jump table or from a type-1 piece allows only taking that checker. Otherwise the move
    ''' counts when, stepping from Til along RetnSEE(Til, king square), the first occupied square,
    ''' Til included, holds a line piece of the other colour that moves that way; an own piece or no
    ''' line gives False. King moves are legal when Til lies outside every Truer set of the other
    ''' colour.
    ''' </summary>
    Function LovligTrekkSjakk(ByVal bbbrett As bbBrettType, ByVal Fra As Byte, ByVal Til As Byte) As Boolean
        'Sjekker om trekket Fra-Til er lovlig når kongen står i sjakk
        Dim SjakkRute, ii, Farge As Byte
        Dim BrikkeTyp As Byte
        Dim Retning As Byte = 0
        Dim Rute As Byte = 0
        Dim Truet As ULong
        Dim MotFarge As Byte
        Dim Ferdig As Boolean = False
        Dim Linje As ULong
        Dim TilBit As ULong

        BrikkeTyp = 0
        Truet = 0
        Farge = bbbrett.Tur
        MotFarge = ByttFarge(Farge)
        If bbbrett.RuteBrikkeNr(Fra) <> 13 Then
            If Farge = 0 Then
                Linje = SpringerTabell(bbbrett.BrikkePlass(0, 13)) And bbbrett.Brikker(1, 2)
                If Linje = 0 Then
                    ' A type-1 checker is looked for only when no jump-table checker was found,
                    ' and FinnLedRute takes one square from the set.
                    Linje = BondeTabellHSkrå(bbbrett.BrikkePlass(0, 13)) And bbbrett.Brikker(1, 1)
                End If
            Else
                Linje = SpringerTabell(bbbrett.BrikkePlass(1, 13)) And bbbrett.Brikker(0, 2)
                If Linje = 0 Then
                    Linje = BondeTabellSSkrå(bbbrett.BrikkePlass(1, 13)) And bbbrett.Brikker(0, 1)
                End If
            End If
            If Linje > 0 Then
                'Sjakk fra springer eller bonde: bare slag av brikken hjelper
                SjakkRute = FinnLedRute(Linje)
                If Til = SjakkRute Then
                    Return True
                End If
                Return False
            End If

            'Sjakk langs en linje
            Retning = RetnSEE(Til, bbbrett.BrikkePlass(Farge, 13))
            If Retning = 0 Then
                Return False
            End If
            Rute = Til
            Ferdig = False
            While Ferdig = False
                If bbbrett.RuteFarge(Rute) < 2 Then
                    BrikkeTyp = bbbrett.BrikkeType(bbbrett.RuteFarge(Rute), bbbrett.RuteBrikkeNr(Rute))
                    If bbbrett.RuteFarge(Rute) <> Farge Then
                        If Retning < 5 Then
                            If BrikkeTyp = 4 Or BrikkeTyp = 5 Then
                                Return True
                            End If
                        ElseIf BrikkeTyp = 3 Or BrikkeTyp = 5 Then
                            Return True
                        End If
                    Else
                        Return False
                    End If
                    Ferdig = True
                End If
                If RetnStop(Retning, Rute) = False Then
                    Rute = Rute + RetnFlytt(Retning)
                Else
                    Ferdig = True
                End If
            End While
            Return False
        End If

        'Kongetrekk: målruten kan ikke være truet
        TilBit = En << Til
        For ii = 1 To 16
            Truet = Truet Or bbbrett.Truer(MotFarge, ii)
        Next ii
        If TilBit And Truet Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Column from the letter of a square name: "A" (65) gives 1, so "E4" gives 5.
    ''' </summary>
    Function FinnX(ByVal Trekk As String) As Integer
        Return Asc(Left(Trekk, 1)) - 64
    End Function

    ''' <summary>
    ''' Row from the last character, for example 4 for "E4".
    ''' </summary>
    Function FinnY(ByVal Trekk As String) As Integer
        Return CInt(Val(Right(Trekk, 1)))
    End Function

    ''' <summary>
    ''' Inverse of FinnX/FinnY: x 5 and y 4 give "E4".
    ''' </summary>
    Function LagTrekk(ByVal x As Byte, ByVal y As Byte) As String
        Return Chr(64 + x) & y
    End Function

    ''' <summary>
    ''' Appends the line to Logfil.Txt in the working directory; the True argument appends instead
    ''' of overwriting.
    ''' </summary>
    Sub LogWrite(ByVal Tekst As String)
        Dim Filnavn As String = "Logfil.Txt"
        My.Computer.FileSystem.WriteAllText(Filnavn, Tekst & vbCrLf, True)
    End Sub

    ''' <summary>
    ''' One entry per search depth: Tid in seconds since the search began, the move and quiescence
    ''' counts so far, Verdi from colour 0's view, and the line as text.
    ''' </summary>
    Public Structure AnalyseType 'Denne brukes for å lagre analysedata
        Dim Tid As Double
        Dim AntTrekk As Long
        Dim AntQuis As Long
        Dim Verdi As Integer
        Dim TrekkListe As String
    End Structure

End Module
