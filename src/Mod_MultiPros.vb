''' <summary>
''' Searches for the best move in a board position with negamax alpha-beta, spreading the root moves
''' of FinnTrekkbbMP over worker threads. FinnTrekkbbMP lists the root moves, plays each on its own
''' copy in aBrett and starts a FinnTrekk thread on it. It then waits until that worker has copied
''' the shared search globals before it overwrites them for the next move. Each worker runs the
''' sequential FinnTrekkbb below its move and, under gLås, raises the shared bound ga and records
''' the best from/to squares. FinnAlleTrekkMP and FinnNesteTrekkMP build a scored move list and pick
''' from it best first.
''' </summary>
Module Mod_MultiPros
    ''' <summary>
    ''' Boards 0 to AntPros, refilled from bbBrett at the start of each FinnTrekkbbMP call;
    ''' FinnTrekkTest plays its move on gBrett(gPros).
    ''' </summary>
    Public gBrett(2) As bbBrettType

    ''' <summary>
    ''' Most workers allowed to run at once; also the top index of gBrett.
    ''' </summary>
    Private Const AntPros As Byte = 2

    ''' <summary>
    ''' One board per root move, indexed like the move lists, so each worker searches a board that
    ''' no other running worker writes to.
    ''' </summary>
    Private aBrett(90) As bbBrettType
    ''' <summary>
    ''' Root alpha-beta window; ga only rises as workers report better scores, and it is the value
    ''' FinnTrekkbbMP returns.
    ''' </summary>
    Private ga As Integer
    Private gb As Integer
    Private gVerdi As Integer
    Private gTilbakePros As Byte
    ''' <summary>
    ''' Free worker slots: the root loop takes one before starting a worker, and the worker gives it
    ''' back when it finishes, both inside gLås.
    ''' </summary>
    Public LedigPros As Byte
    Private gPros As Byte
    Private gFarge As Byte
    Private gDybde As Byte
    ''' <summary>
    ''' The move handed to the worker about to start, overwritten for every root move.
    ''' </summary>
    Private gFra As Byte
    Private gTil As Byte
    ''' <summary>
    ''' Best root move so far, written only together with a rise of ga.
    ''' </summary>
    Private gBestFra As Byte
    Private gBestTil As Byte
    Private gTrekk As Byte
    ' gLås guards LedigPros and the shared best result, which the workers and FinnTrekkbbMP
    ' change from different threads. gLest is set once a worker has read gFra, gTil, ga and gb.
    Private gLås As New Object
    Private gLest As Boolean

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliSeconds As Integer)

    ''' <summary>
    ''' Returns the root score and puts the best move in UtFra/UtTil; Dybde is rounded by CByte, and
    ''' each worker searches one ply less below its root move.
    ''' </summary>
    Public Function FinnTrekkbbMP(ByVal lbrett As bbBrettType, ByRef UtFra As Byte, ByRef UtTil As Byte, ByVal Dybde As Double, ByVal Farge As Byte, Optional ByVal a As Integer = -31000, Optional ByVal b As Integer = 31000) As Integer
        Dim lFra(90) As Byte
        Dim Trinn As Byte
        Dim AntTrekk As Byte
        Dim AntSlag As Byte
        Dim AntSlagListe As Byte
        Dim NesteFra As Byte
        Dim NesteTil As Byte
        Dim Tilbake As UFlyttType
        Dim Maksverdi As Integer
        Dim lTil(90) As Byte
        Dim Thread(90) As System.Threading.Thread
        Dim ForsteThread As System.Threading.Thread
        Dim AndreThread As System.Threading.Thread

        ForsteThread = New System.Threading.Thread(AddressOf FinnTrekkTest)
        AndreThread = New System.Threading.Thread(AddressOf FinnTrekkTest)

        LedigPros = AntPros

        For Trinn = 0 To AntPros
            KopierbbBrett(bbBrett, gBrett(Trinn))
        Next

        ' A Thread can be started only once, so a fresh one is built per list position on every
        ' call; Thread(Trinn) always searches aBrett(Trinn).
        For Trinn = 1 To 90
            Thread(Trinn) = New System.Threading.Thread(AddressOf FinnTrekk)
        Next

        ' The piece tables must be computed before the move list is read from lbrett.AntTrekk and
        ' LovligTabell.
        BeregnAlleBrikker(lbrett)
        FinnAlleTrekkUsortertMP(lbrett, Farge, lFra, lTil, AntTrekk, AntSlagListe)

        ga = a
        gb = b
        Maksverdi = -31500
        gFarge = Farge
        gVerdi = ga
        gDybde = CByte(Dybde)

        Trinn = 1
        gPros = 1
        gTilbakePros = gPros
        ' Each slot is copied again from lbrett just before its own move is played.
        For Trinn = 1 To 90
            KopierbbBrett(lbrett, aBrett(Trinn))
        Next

        Trinn = 1
        ' The outer loop spins with 1 ms sleeps while every slot is busy. Example with AntPros 2
        ' and five moves: moves 1 and 2 start at once, and move 3 waits until a worker finishes
        ' and raises LedigPros.
        Do While (Trinn <= AntTrekk)
            Do While ((LedigPros > 0) And (Trinn <= AntTrekk))
                KopierbbBrett(lbrett, aBrett(Trinn))

                ' FinnTrekk reads gFra, gTil, ga and gb into locals when it starts. The next pass
                ' overwrites these globals for the following move, so it waits until they are read.
                gTrekk = Trinn
                NesteFra = lFra(Trinn)
                NesteTil = lTil(Trinn)

                gFra = NesteFra
                gTil = NesteTil

                ' Only a move Flytt2 accepts counts in AntSlag and gets a worker.
                If Flytt2(aBrett(Trinn), NesteFra, NesteTil, Tilbake) Then
                    ' AntTrekkAnal counts analysed moves; FinnAlleTrekkMP divides by it when
                    ' scoring root moves.
                    AntTrekkAnal = AntTrekkAnal + 1
                    AntSlag = AntSlag + 1

                    SyncLock gLås
                        LedigPros = LedigPros - 1
                    End SyncLock
                    gLest = False
                    Thread(Trinn).Start(aBrett(Trinn))
                    Do While Not gLest
                        Sleep(1)
                    Loop
                Else
                    ' Undone only when Flytt2 refused the move: an accepted move's board is the
                    ' one its worker is searching.
                    FlyttTilbake2(aBrett(Trinn), Tilbake)
                End If

                Sleep(1)

                Trinn = Trinn + 1
            Loop

            Sleep(1)
        Loop

        ' Waits until every worker has given its slot back, so ga, gBestFra and gBestTil hold all
        ' results before they are read.
        Do While LedigPros < AntPros
            Sleep(1)
        Loop

        ' The highest worker score above the initial a, or a itself if no move beat it.
        FinnTrekkbbMP = ga
        UtFra = gBestFra
        UtTil = gBestTil

        ' When no move could be played, the result is -30000 if lbrett.Sjakk is set and 0
        ' otherwise, for either colour.
        If AntSlag = 0 Then
            If Farge = 0 Then
                If lbrett.Sjakk = True Then
                    FinnTrekkbbMP = -30000
                Else
                    FinnTrekkbbMP = 0
                End If
            Else
                If lbrett.Sjakk = True Then
                    FinnTrekkbbMP = -30000
                Else
                    FinnTrekkbbMP = 0
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Plays the move in gFra/gTil on the shared board gBrett(gPros) rather than on the board it is
    ''' given.
    ''' </summary>
    Sub FinnTrekkTest(ByVal lbrett As bbBrettType)
        Dim lFra As Byte
        Dim lTil As Byte
        Dim UFlytt As UFlyttType

        lFra = gFra
        lTil = gTil
        Flytt2(gBrett(gPros), lFra, lTil, UFlytt)
    End Sub

    ''' <summary>
    ''' Worker body: copies every shared input into locals first, then sets gLest so the dispatcher
    ''' may reuse the globals for the next move.
    ''' </summary>
    Sub FinnTrekk(ByVal lbrett As bbBrettType)
        Dim a As Integer
        Dim b As Integer
        Dim Dybde As Byte
        Dim NesteFra As Byte
        Dim NesteTil As Byte
        Dim Maksverdi As Integer
        Dim Pros As Byte
        Dim lFra As Byte
        Dim lTil As Byte

        Pros = gPros
        Dybde = gDybde
        a = ga
        b = gb
        lFra = gFra
        lTil = gTil
        gLest = True

        ' Negamax step: the opponent (ByttFarge of lbrett.Tur) is searched one ply shallower with
        ' the window negated and swapped to (-b, -a), where a is ga as read at start. Negating the
        ' result gives the root mover's view, so an opponent best of -120 scores this root move
        ' 120.
        Maksverdi = -FinnTrekkbb(lbrett, NesteFra, NesteTil, CDbl(Dybde - 1), ByttFarge(lbrett.Tur), -b, -a)

        ' Only a move that beats the shared ga updates it, so workers started later search with
        ' the raised bound. One worker at a time tests and sets it.
        SyncLock gLås
            If Maksverdi > ga Then
                ga = Maksverdi
                gVerdi = Maksverdi

                gBestFra = lFra
                gBestTil = lTil
            End If

            ' The slot is released under the same lock and after the result is stored, so the
            ' final wait in FinnTrekkbbMP sees every result; gVerdi ends as this worker's own
            ' score, better or not.
            LedigPros = LedigPros + 1
            gTilbakePros = Pros
            gVerdi = Maksverdi
        End SyncLock
    End Sub

    ''' <summary>
    ''' Recursive negamax that returns the best child score when it beats the incoming a, otherwise
    ''' a itself; UtFra/UtTil get the move that raised a, or zero if none did.
    ''' </summary>
    Public Function FinnTrekkbb(ByVal lbrett As bbBrettType, ByRef UtFra As Byte, ByRef UtTil As Byte, ByVal Dybde As Double, ByVal Farge As Byte, Optional ByVal a As Integer = -31000, Optional ByVal b As Integer = 31000) As Integer
        'Finner beste trekk under et  gitt tre. Min/max søkealgoritmen brukes
        Dim Trinn As Byte
        Dim AntTrekk As Byte
        Dim AntSlag As Byte
        Dim AntSlagListe As Byte
        Dim NesteFra As Byte
        Dim NesteTil As Byte
        Dim TestFra As Byte
        Dim TestTil As Byte
        Dim Tilbake As UFlyttType
        Dim Maksverdi As Integer
        Dim lFra(90) As Byte
        Dim lTil(90) As Byte

        ' Depth below 0.5 ends the full-width search here, and the position is scored by Quis.
        If Dybde < 0.5 Then
            FinnTrekkbb = Quis(16, Farge, lbrett, a, b, NesteFra, NesteTil)
        Else
            BeregnAlleBrikker(lbrett)
            FinnAlleTrekkUsortertMP(lbrett, Farge, lFra, lTil, AntTrekk, AntSlagListe)

            ' Starts below any returned score, so the first move is always searched.
            Maksverdi = -31500

            For Trinn = 1 To AntTrekk
                ' Maksverdi holds only the last searched move's score, so once one move reaches b
                ' every later move in the list is skipped.
                If Maksverdi < b Then 'Nodene utenfor vinduet spares med å bruke cutoff
                    TestFra = lFra(Trinn)
                    TestTil = lTil(Trinn)

                    If Flytt2(lbrett, TestFra, TestTil, Tilbake) Then 'Flytter brikken
                        AntTrekkAnal = AntTrekkAnal + 1
                        AntSlag = AntSlag + 1

                        ' UtFra/UtTil are passed down and overwritten by deeper levels; this level
                        ' sets its own values after the loop.
                        Maksverdi = -FinnTrekkbb(lbrett, UtFra, UtTil, Dybde - 1, ByttFarge(Farge), -b, -a)

                        If Maksverdi > a Then
                            a = Maksverdi
                            NesteFra = TestFra
                            NesteTil = TestTil
                        End If
                    End If  'Brikken ble flyttet

                    ' Undoes through the Tilbake record after every tried move, accepted or not,
                    ' so lbrett is unchanged for the next move and for the caller.
                    FlyttTilbake2(lbrett, Tilbake)
                End If
            Next 'Trinn

            FinnTrekkbb = a
            UtFra = NesteFra
            UtTil = NesteTil

            ' No playable move: -30000 if lbrett.Sjakk is set, else 0.
            If AntSlag = 0 Then
                If Farge = 0 Then
                    If lbrett.Sjakk = True Then
                        FinnTrekkbb = -30000
                    Else
                        FinnTrekkbb = 0
                    End If
                Else
                    If lbrett.Sjakk = True Then
                        FinnTrekkbb = -30000
                    Else
                        FinnTrekkbb = 0
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Flattens each piece's legal-destination table into parallel 1-based from/to lists in piece
    ''' order, with Ant as the count; Antslag is only reset. BeregnAlleBrikker must have run on
    ''' lbrett, and callers size the lists to 91 entries.
    ''' </summary>
    Public Sub FinnAlleTrekkUsortertMP(ByVal lbrett As bbBrettType, ByVal Farge As Byte, ByRef FraTrekk() As Byte, ByRef TilTrekk() As Byte, ByRef Ant As Byte, ByRef Antslag As Byte)
        Dim Brikke As Byte
        Dim BrikkeTrinn As Byte

        Ant = 0
        Antslag = 0

        ' Pieces 1 to 16 of colour Farge; a piece with AntTrekk 0 adds nothing.
        For Brikke = 1 To 16 '16 brikker
            For BrikkeTrinn = 1 To lbrett.AntTrekk(Farge, Brikke)
                Ant = Ant + 1
                FraTrekk(Ant) = lbrett.BrikkePlass(Farge, Brikke)  'Bra
                TilTrekk(Ant) = lbrett.LovligTabell(Farge, Brikke).Tabell(BrikkeTrinn)

                If FraTrekk(Ant) = TilTrekk(Ant) Then
                    Brikke = Brikke
                End If
            Next BrikkeTrinn
        Next Brikke
    End Sub

    ''' <summary>
    ''' Splits the moves into a scored list (FraTrekk/TilTrekk, SorterVerdi, count AntSlag) and an
    ''' unscored list (FraTrekk2/TilTrekk2, count Ant). The first matching rule decides: PV move,
    ''' aspiration move, subtree share at depth 0, capture with SEE above -50, killers, history,
    ''' history killer. Any other move is unscored, and the PV move goes into neither list when
    ''' lzTrekk is True. bPVS is set by a PV or aspiration move, or a capture with SEE above 50.
    ''' </summary>
    Public Sub FinnAlleTrekkMP(ByVal lbrett As bbBrettType, ByVal Farge As Byte, ByVal RDybde As Byte, ByVal zFra As Byte, ByVal ZTil As Byte, ByVal AspFra As Byte, ByVal AspTil As Byte, ByRef bPVS As Boolean, ByVal Multi As Boolean, ByRef FraTrekk() As Byte, ByRef TilTrekk() As Byte, ByRef FraTrekk2() As Byte, ByRef TilTrekk2() As Byte, ByRef SorterVerdi() As Integer, ByRef Ant As Integer, ByRef AntSlag As Byte, ByVal lzTrekk As Boolean, ByVal NodeType As Byte)
        Dim lBrikke As Byte
        Dim BrikkeTrinn As Byte
        Dim TilRuten As Byte
        Dim FraRute As Byte
        Dim SEV As Integer

        Ant = 0
        AntSlag = 0

        For lBrikke = 1 To AntBrikkerIgjen(Farge) '16 brikker
            For BrikkeTrinn = 1 To lbrett.AntTrekk(Farge, BrikkerIgjen(Farge, lBrikke))
                FraRute = lbrett.BrikkePlass(Farge, BrikkerIgjen(Farge, lBrikke))
                TilRuten = lbrett.LovligTabell(Farge, BrikkerIgjen(Farge, lBrikke)).Tabell(BrikkeTrinn)

                'PV-trekk
                If FraRute = zFra And TilRuten = ZTil Then
                    If lzTrekk = True Then 'Hopp over hvis det er fra nullvindu
                    Else
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = 30000
                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten
                        bPVS = True
                    End If
                    'Aspirasjons trekk
                ElseIf FraRute = AspFra And TilRuten = AspTil Then
                    AntSlag = AntSlag + 1
                    SorterVerdi(AntSlag) = 9990
                    FraTrekk(AntSlag) = FraRute
                    TilTrekk(AntSlag) = TilRuten

                    bPVS = True
                    'HistoriseTabell
                ElseIf RDybde = 0 And SubTre(FraRute, TilRuten) > 0 Then
                    AntSlag = AntSlag + 1
                    SorterVerdi(AntSlag) = Math.Round(SubTre(FraRute, TilRuten) * 500 / AntTrekkAnal)
                    FraTrekk(AntSlag) = FraRute
                    TilTrekk(AntSlag) = TilRuten

                Else
                    'Test av slaginstrekk SEE, Static Exchange Evaluation
                    If (lbrett.RuteFarge(TilRuten) <> 2) And (lbrett.RuteFarge(TilRuten) <> Farge) Then
                        SEV = SEE(lbrett, FraRute, TilRuten, 64)
                        If SEV > -50 Then
                            AntSlag = AntSlag + 1
                            ' An offset of 7950 places good captures above killers: SEE 100 gives
                            ' 8050, above 8001, while SEE -40 gives 7910, below the killer scores.
                            SorterVerdi(AntSlag) = SEV + 7950
                            FraTrekk(AntSlag) = FraRute
                            TilTrekk(AntSlag) = TilRuten
                            If SEV > 50 Then
                                bPVS = True  'Bra slag
                            End If
                            Continue For
                        End If
                    End If

                    'To killer trekk etter hverandre Cutoff trekk
                    If (FraRute = MaxKillerFra(RDybde, 1)) And (TilRuten = MaxKillerTil(RDybde, 1)) Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = 8001  'Divert
                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                        'Killer trekk
                    ElseIf (FraRute = MaxKillerFra(RDybde, 2)) And (TilRuten = MaxKillerTil(RDybde, 2)) Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = 8000   'Divert

                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                    ElseIf (FraRute = MaxKillerFra(RDybde + 2, 1)) And (TilRuten = MaxKillerTil(RDybde + 2, 1)) Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = 7991  'Divert
                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                        'Killer trekk
                    ElseIf (FraRute = MaxKillerFra(RDybde + 2, 2)) And (TilRuten = MaxKillerTil(RDybde + 2, 2)) Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = 7990  'Divert

                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                    ElseIf (FraRute = MaxKillerFra2(RDybde, 1)) And (TilRuten = MaxKillerTil2(RDybde, 1)) Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = 7985  'Divert
                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                        'Killer trekk
                    ElseIf (FraRute = MaxKillerFra2(RDybde, 2)) And (TilRuten = MaxKillerTil2(RDybde, 2)) Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = 7984  'Divert

                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                        'Test av historie tabell

                    ElseIf HistHeur(FraRute, TilRuten) / (HistHeur(0, 0) + 1) > 0 Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = Math.Round(HistHeur(FraRute, TilRuten) / HistHeur(0, 0) * 1000) + 2000
                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                        'Test av historie Killer Test av historie tabell
                    ElseIf HistKiller(RDybde, FraRute, TilRuten) / (HistKiller(RDybde, 0, 0) + 1) > 0 Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = Math.Round(HistKiller(RDybde, FraRute, TilRuten) / HistKiller(RDybde, 0, 0) * 1000) + 1
                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                    ElseIf 0 And GodeTrekk(RDybde, FraRute, TilRuten) <> 0 Then
                        AntSlag = AntSlag + 1
                        SorterVerdi(AntSlag) = GodeTrekk(RDybde, FraRute, TilRuten) - 5500
                        FraTrekk(AntSlag) = FraRute
                        TilTrekk(AntSlag) = TilRuten

                    Else
                        ' Moves no rule scored go unranked into the second list.
                        Ant = Ant + 1
                        FraTrekk2(Ant) = FraRute
                        TilTrekk2(Ant) = TilRuten
                    End If
                End If 'Type av trekk
            Next BrikkeTrinn
        Next lBrikke
    End Sub

    ''' <summary>
    ''' Selection step: returns the index of the largest SorterVerdi from Start to Ant, keeping the
    ''' first on ties, and sets it to -30000 so later calls pass over it. If no entry is above
    ''' -30000, the index is 0 and SorterVerdi(0) is set.
    ''' </summary>
    Public Function FinnNesteTrekkMP(ByVal Start As Byte, ByVal Ant As Byte, ByRef SorterVerdi() As Integer) As Byte
        'Velger ut den neste som er best og sorterer denne foran inkopiert fra iterdyp222
        Dim i As Byte
        Dim Maksverdi As Integer
        Dim MestLovende As Byte

        Maksverdi = -30000

        For i = Start To Ant
            If SorterVerdi(i) > Maksverdi Then
                Maksverdi = SorterVerdi(i)
                MestLovende = i
            End If
        Next i

        SorterVerdi(MestLovende) = -30000
        FinnNesteTrekkMP = MestLovende
    End Function
End Module
