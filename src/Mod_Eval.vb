''' <summary>
''' Scores a chess position held in the shared board bbBrett. While the terms are summed the score
''' favours White when positive, and Eval turns it to the side to move's view before returning. Eval
''' chooses the opening terms by move counter, then an endgame path or a middlegame path by each
''' side's Poeng, and adds term functions that each read bbBrett and return White's value minus
''' Black's. EnkelEval gives material and pawn structure, caching BondeTillegg's result together
''' with its passed-pawn masks HFri and SFri in BondeStillinger under the pawn key. Module fields
''' carry state inside one evaluation: KongeAngrep writes gKangrep for KongeSikkerhetEval, and the
''' endgame handlers set EvalSlutt, EvalFaktor and EvalJustering, which Eval resets first.
''' </summary>
Module Mod_Eval
    ''' <summary>
    ''' Attack points against each colour's king, indexed by the defending colour. KongeAngrep
    ''' writes it and KongeSikkerhetEval reads it, so it is only current when KongeAngrep has
    ''' already run in the same evaluation.
    ''' </summary>
    Public gKangrep(1) As Integer
    ''' <summary>
    ''' True once a term has produced a final score. Eval then skips the general endgame terms, the
    ''' gSkalerEval scaling and the tempo bonus.
    ''' </summary>
    Public EvalSlutt As Boolean
    ''' <summary>
    ''' Bit n is set when White's pawn in slot n (1 to 8) is passed; bit 0 is never set.
    ''' BondeTillegg writes it, or EnkelEval restores it from a pawn hash hit.
    ''' </summary>
    Public HFri As Integer
    ''' <summary>
    ''' Same mask for Black's pawn slots.
    ''' </summary>
    Public SFri As Integer
    ''' <summary>
    ''' Multiplier for the whole score in Eval. It stays 1 unless an endgame case in Eval's Select
    ''' sets it.
    ''' </summary>
    Public EvalFaktor As Double
    ''' <summary>
    ''' Added after EvalFaktor has been applied; only endgame case 6 sets it.
    ''' </summary>
    Public EvalJustering As Integer

    ' Tabellene under fylles av InitierEval. Masker er bitbrett (rute n er bit n); verdier er i
    ' BrikkePoeng sin skala (bonde 100). Farge 0 er hvit og 1 er sort, og sort er hvit speilet.
    Public ForanBonde(1, 63) As ULong ' Rutene foran bonden på egen linje
    Public FriBonde(1, 63) As ULong ' Rutene foran bonden på egen linje og nabolinjene
    ''' <summary>
    ''' Built for White only, because the mask uses the absolute rank distance and is the same for
    ''' both colours.
    ''' </summary>
    Public BondeStøtte(63) As ULong ' Nabolinjene fra raden bak til raden foran
    Public BondeStøtteSvakB(1, 63) As ULong ' Nabolinjene bak og på samme rad
    Public AleneBondeNøkkelFelt(1, 63) As ULong ' Nøkkelfeltene for konge og bonde mot konge
    ''' <summary>
    ''' The index is (fram - 1) * 3 + file offset + 2. Entries 1 and 4 are the left file, 2 and 5
    ''' the king's own file, and 3 and 6 the right file.
    ''' </summary>
    Public KongeBønder(1, 63, 6) As Byte ' Skjoldrutene: 1-3 raden foran kongen, 4-6 raden etter; 64 er ingen
    Public uKongeBønder1(1, 63) As ULong ' Skjoldraden foran kongen
    Public uKongeBønder2(1, 63) As ULong ' Raden etter den
    ''' <summary>
    ''' Indexed by a three-bit pattern of present pawns. For example, pattern 5 (two pawns present)
    ''' gives 1.
    ''' </summary>
    Public AntKBønder(7) As Integer ' Manglende bønder i en skjoldrad på tre ruter
    ''' <summary>
    ''' Per-colour safety count from KongeSikkerhetEval, clamped to 0..14 so that it can index
    ''' KSikkerhetFradrag.
    ''' </summary>
    Public KSikkerhet(1) As Integer
    ''' <summary>
    ''' The value -i(i+3)\2 grows faster than linearly: 2 gives -5, 4 gives -14 and 14 gives -119.
    ''' </summary>
    Public KSikkerhetFradrag(14) As Integer
    ''' <summary>
    ''' The value is min(i*i\4, 200): 6 attack points give 9, 20 give 100, and 29 or more reach the
    ''' cap.
    ''' </summary>
    Public KAngrepTillegg(255) As Integer
    ''' <summary>
    ''' Five times the summed edge distances: 0 on a corner and 30 on the four centre squares.
    ''' </summary>
    Public KongeiMidt(63) As Integer
    Public KongeikkeSlutt(1, 63) As Integer
    Public KongeNærBonde(1, 8) As Integer ' Farge og rad
    Public MobilitetVerdi(5, 27) As Integer ' Brikketype og antall trekk
    Public MobilitetSluttVerdi(5, 27) As Integer
    Public SpringerSvakMobilitet(8) As Integer
    Public LøperSvakMobilitet(13) As Integer
    ''' <summary>
    ''' Middlegame pawn table. BondeTillegg blends it with BondeVerdiSlutt by the weight from
    ''' VektMidt.
    ''' </summary>
    Public BondeVerdi(1, 63) As Integer
    Public BondeVerdiSlutt(1, 63) As Integer
    Public BlokkertBondeVerdi(1, 63) As Integer
    Public FriBondeVerdi(1, 63) As Integer
    Public FarligFriBondeVerdi(3, 5, 5, 6) As Integer ' Rad fra 5., egne hjelpere, fiendens, fiendens minste type
    Public DobbelFribondeVerdi(1, 8, 2) As Integer ' Farge, rad og mulighet
    Public TårnBakBondeVerdi(1, 63) As Integer
    ''' <summary>
    ''' Nonzero only on ranks 4 to 6 from White's side and files 3 to 6, with values 10, 15 or 20.
    ''' </summary>
    Public SterkSpringerVerdiH(63) As Integer
    Public SterkSpringerVerdiS(63) As Integer
    Public IsolertBonde(9) As Integer ' Linje
    Public BondeStøtteVerdi(1, 8) As Integer ' Farge og rad
    Public BondeStøtteMangelVerdi(1, 8) As Integer
    ''' <summary>
    ''' These tables are indexed by the total number of pawns on the board, 0 to 16.
    ''' </summary>
    Public DobbelBondeJusteringAntBønder(16) As Integer ' Antall bønder på brettet
    Public TårnJusteringAntBønder(16) As Integer
    Public SpringerJusteringAntBønder(16) As Integer
    Public LøperJusteringAntBønder(16) As Integer
    Public LettMotBønderFradrag(8) As Integer
    ''' <summary>
    ''' Multiplier applied only to the non-material part of Eval's score. InitierEval sets it to 1.
    ''' </summary>
    Public gSkalerEval As Double

    ''' <summary>
    ''' Returns the score from the side to move's view. Farge gets a 5-point tempo bonus when it is
    ''' also the side to move, and is passed on to the terms that take it.
    ''' </summary>
    Public Function Eval(ByVal Farge As Byte) As Integer
        Dim Verdi As Integer

        ' Resets the per-call globals, since the endgame handlers below may change them and a
        ' value left from the previous position would scale this one.
        EvalSlutt = False
        EvalFaktor = 1
        EvalJustering = 0

        ' The move counter is checked first: below 17 the opening terms run whatever material is
        ' left.
        If bbBrett.Trekk < 17 Then
            Verdi = EnkelEval(Farge, False)
            Verdi += RokadeEval()
            Verdi += LetteOffisererUt()
            Verdi += HoldeIgjenDronning()
            Verdi += HoldeIgjenKonge()
            ' Like every term here, this adds White's table value and subtracts Black's, so a
            ' positive value favours White.
            Verdi += KongeikkeSlutt(0, bbBrett.BrikkePlass(0, 13)) - KongeikkeSlutt(1, bbBrett.BrikkePlass(1, 13)) ' Hindrer konge i begynnelsen
            Verdi += KongeAngrep()
            Verdi += LøperPar()
            Verdi += BrikkeJustering()
            Verdi += Mobilitet2()
        Else ' Midtspil / SluttSpill
            ' Endgame path when either side's Poeng is 16750 or less; otherwise the middlegame
            ' terms run.
            If bbBrett.Poeng(0) <= 16750 Or bbBrett.Poeng(1) <= 16750 Then
                ' Neither side has pawns and both are below 15400: returns 0 at once, without
                ' scaling, tempo or randomness.
                If bbBrett.Poeng(0) < 15400 And bbBrett.Brikker(0, 1) = 0 And bbBrett.Poeng(1) < 15400 And bbBrett.Brikker(1, 1) = 0 Then
                    Return 0
                End If

                ' Cases 7 and 0, and any value not listed, leave Verdi at 0 and go straight to the
                ' general endgame block.
                Select Case SluttSpillType(bbBrett.AntBrikker(0, 1), bbBrett.AntBrikker(0, 2), bbBrett.AntBrikker(0, 3), bbBrett.AntBrikker(0, 4), bbBrett.AntBrikker(0, 5), _
                                           bbBrett.AntBrikker(1, 1), bbBrett.AntBrikker(1, 2), bbBrett.AntBrikker(1, 3), bbBrett.AntBrikker(1, 4), bbBrett.AntBrikker(1, 5))
                    ' BareKongeEval sets EvalSlutt, so its value is kept and the general block is
                    ' skipped.
                    Case 1 ' Kongemotkonge
                        Verdi = BareKongeEval(Farge)
                    ' This value survives only if EvalSlutt is True afterwards, since otherwise
                    ' the block below overwrites Verdi. When it survives, this sign flip and the
                    ' one near the end of Eval cancel, so BareEnBonde's number reaches the caller
                    ' with its own sign.
                    Case 2 ' Konge+bonde mot konge
                        If bbBrett.Tur = 0 Then
                            Verdi = BareEnBonde(Farge)
                        Else
                            Verdi = -BareEnBonde(Farge)
                        End If
                    ' Cases 3 to 9 only set EvalFaktor or EvalJustering and let the general terms
                    ' run. For example, case 4 halves a computed 300 to 150 at the scaling step.
                    Case 3
                        EvalFaktor = EnLøperHver(Farge)
                    Case 4
                        EvalFaktor = 0.5
                    Case 5
                        EvalFaktor = EtTårnHverEnBonde(Farge)
                    Case 6
                        EvalJustering = BareBønder(Farge)
                    Case 8 ' Løper + bonde mot konge
                        EvalFaktor = LøperOgBondeMotKongeH()
                    Case 9 ' Løper + bonde mot konge
                        EvalFaktor = LøperOgBondeMotKongeS()
                End Select

                If Not EvalSlutt Then
                    Verdi = EnkelEval(Farge, True)
                    Verdi += LøperPar()
                    ' Type 7 is the king centralisation table, so each king is rewarded for
                    ' standing near the middle.
                    Verdi += BrikkeEval(0, 7, bbBrett.BrikkePlass(0, 13)) - BrikkeEval(1, 7, bbBrett.BrikkePlass(1, 13))
                    Verdi += KongeBonde()
                    Verdi += BrikkeJustering()
                    Verdi += Mobilitet2()
                    ' When a side has no pawns and is below 15400 but ahead in Poeng, the score
                    ' moves 250 toward the other side.
                    If bbBrett.Poeng(0) < 15400 And bbBrett.Brikker(0, 1) = 0 And bbBrett.Poeng(0) > bbBrett.Poeng(1) Then Verdi -= 250
                    If bbBrett.Poeng(1) < 15400 And bbBrett.Brikker(1, 1) = 0 And bbBrett.Poeng(1) > bbBrett.Poeng(0) Then Verdi += 250
                    ' Black has no pawns, White is below 15700, and Black is more than 50 ahead
                    ' but less than 350 ahead once White's pawns are taken out of White's total.
                    ' Example: Poeng 15300 with one pawn against 15500 gives 300, so the score is
                    ' replaced. With a central White king (30) four squares from Black's king it
                    ' becomes -100 + 30 + 12 = -58, and scaling is skipped.
                    If bbBrett.Brikker(1, 1) = 0 AndAlso bbBrett.Poeng(0) < 15700 And bbBrett.Poeng(1) > 15400 And bbBrett.Poeng(1) > bbBrett.Poeng(0) And _
                        bbBrett.Poeng(1) - (bbBrett.Poeng(0) - bbBrett.AntBrikker(0, 1) * 100) < 350 And bbBrett.Poeng(1) - bbBrett.Poeng(0) > 50 Then ' Tvinge konge til å ta vekk siste bonde
                        Verdi = -100 + KongeiMidt(bbBrett.BrikkePlass(0, 13)) + RuteAvstand(bbBrett.BrikkePlass(0, 13), bbBrett.BrikkePlass(1, 13)) * 3
                        EvalSlutt = True
                    End If

                    ' Mirror of the case above with the colours swapped and the signs reversed.
                    If bbBrett.Brikker(0, 1) = 0 AndAlso bbBrett.Poeng(1) < 15700 And bbBrett.Poeng(0) > 15400 And bbBrett.Poeng(0) > bbBrett.Poeng(1) And _
                        bbBrett.Poeng(0) - (bbBrett.Poeng(1) - bbBrett.AntBrikker(1, 1) * 100) < 350 And bbBrett.Poeng(0) - bbBrett.Poeng(1) > 50 Then
                        Verdi = 100 - KongeiMidt(bbBrett.BrikkePlass(1, 13)) - RuteAvstand(bbBrett.BrikkePlass(0, 13), bbBrett.BrikkePlass(1, 13)) * 3
                        EvalSlutt = True
                    End If

                    ' King attack only counts while at least one side still has more than 16200.
                    If bbBrett.Poeng(0) > 16200 Or bbBrett.Poeng(1) > 16200 Then
                        Verdi += KongeAngrep()
                    End If
                End If
            Else
                ' Middlegame: both sides are above 16750.
                Verdi = EnkelEval(Farge, False)
                Verdi += RokadeEval()
                Verdi += LetteOffisererUt()
                Verdi += HoldeIgjenKonge()
                ' KongeAngrep must stay before KongeSikkerhetEval, which reads the gKangrep values
                ' filled here.
                Verdi += KongeAngrep()
                Verdi += KongeSikkerhetEval()
                Verdi += LøperPar()
                Verdi += Mobilitet2()
                Verdi += BrikkeJustering()
            End If
        End If

        ' The factor is applied first and the adjustment after it. CInt rounds halves to even, so
        ' 301 with factor 0.5 gives 150.
        Verdi = CInt(Verdi * EvalFaktor + EvalJustering)

        If Not EvalSlutt Then
            Dim SkalertPoeng As Integer
            ' Only the positional part is scaled, and the material difference is kept whole.
            ' Example: Verdi 350 with a material difference of 300 and gSkalerEval 1.2 gives 300 +
            ' 60 = 360.
            SkalertPoeng = Verdi - (bbBrett.Poeng(0) - bbBrett.Poeng(1))
            SkalertPoeng = SkalertPoeng * gSkalerEval
            Verdi = bbBrett.Poeng(0) - bbBrett.Poeng(1) + SkalertPoeng
        End If

        ' Changes the White-positive score to the side to move's view.
        If bbBrett.Tur = 1 Then Verdi = -Verdi

        ' Tempo bonus, left out for final scores.
        If bbBrett.Tur = Farge And Not EvalSlutt Then Verdi = Verdi + 5

        ' Rnd() lies in [0, 1), so the noise lies in [-gRandom/2, gRandom/2). The sum is rounded
        ' when it is stored in the Integer result.
        If gRandom > 0 Then
            Eval = Verdi + Rnd() * gRandom - (gRandom / 2)
        Else ' samme verdi
            Eval = Verdi
        End If
    End Function

    ''' <summary>
    ''' Scores an ending where one side may have nothing but its king. The score is material and
    ''' TilleggsBPoeng difference, adjusted for how close the lone king is to the edge and to the
    ''' other king. It always sets EvalSlutt, so Eval returns the value without scaling or tempo.
    ''' </summary>
    Public Function BareKongeEval(ByVal Farge As Byte, Optional ByVal InnRute As Byte = 64, Optional ByVal SlagTrekk As Boolean = False) As Integer
        EvalSlutt = True
        ' Draw: one side has exactly 15000 and the other has no pawns and less than 15400.
        If (bbBrett.Poeng(1) < 15400 And bbBrett.Brikker(1, 1) = 0 And bbBrett.Poeng(0) = 15000) Or (bbBrett.Poeng(0) < 15400 And bbBrett.Brikker(0, 1) = 0 And bbBrett.Poeng(1) = 15000) Then
            BareKongeEval = 0
            EvalSlutt = True
        Else
            Dim Radius As Byte
            Dim Diameter As Byte

            BareKongeEval = bbBrett.Poeng(0) - bbBrett.Poeng(1) + _
                              bbBrett.TilleggsBPoeng(0) - bbBrett.TilleggsBPoeng(1)

            ' White's Poeng is exactly 15000, so White's king stands alone. Example: a king on an
            ' edge square midway along gives Radius 0 (-30) and Diameter 3 (+3), and kings at
            ' distance 1 cost a further (7 - 1) * 10 = 60.
            If bbBrett.Poeng(0) = 15000 Then
                Radius = Math.Min(KantXAvstand(bbBrett.BrikkePlass(0, 13)), KantYAvstand(bbBrett.BrikkePlass(0, 13)))
                Diameter = Math.Max(KantXAvstand(bbBrett.BrikkePlass(0, 13)), KantYAvstand(bbBrett.BrikkePlass(0, 13)))
                BareKongeEval = BareKongeEval - (3 - Radius) * 10
                BareKongeEval += Diameter
                BareKongeEval -= ((7 - RuteAvstand(bbBrett.BrikkePlass(0, 13), bbBrett.BrikkePlass(1, 13)))) * 10
                ' A Black rook or queen moves the score 5000 in Black's favour.
                If bbBrett.Brikker(1, 4) > 0 Or bbBrett.Brikker(1, 5) > 0 Then
                    BareKongeEval = BareKongeEval - 5000
                End If
            Else ' bbBrett.Poeng(1) = 15000
                ' Same measures for Black's king, with every sign reversed.
                Radius = Math.Min(KantXAvstand(bbBrett.BrikkePlass(1, 13)), KantYAvstand(bbBrett.BrikkePlass(1, 13)))
                Diameter = Math.Max(KantXAvstand(bbBrett.BrikkePlass(1, 13)), KantYAvstand(bbBrett.BrikkePlass(1, 13)))
                BareKongeEval = BareKongeEval + (3 - Radius) * 10
                BareKongeEval -= Diameter
                BareKongeEval += ((7 - RuteAvstand(bbBrett.BrikkePlass(0, 13), bbBrett.BrikkePlass(1, 13)))) * 10
                If bbBrett.Brikker(0, 4) > 0 Or bbBrett.Brikker(0, 5) > 0 Then
                    BareKongeEval = BareKongeEval + 5000
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns material difference, TilleggsPoeng difference and the pawn structure score, then
    ''' adds passed-pawn danger and two material-ratio adjustments. It leaves HFri and SFri set for
    ''' this position.
    ''' </summary>
    Public Function EnkelEval(ByVal Farge As Byte, ByVal SluttSpill As Boolean) As Integer
        ' A runtime error jumps to the label at the end, and the function returns whatever
        ' EnkelEval held at that moment.
        On Error GoTo FeilEnkelEval
        Dim BZobrist As ULong
        Dim bi As Long
        Dim BVerdi As Integer
        Dim MinPoeng As Integer

        ' The endgame pawn score and the other pawn score must not share entries. Forcing the low
        ' bit gives the endgame key a different value from the plain key whenever that bit is
        ' clear.
        If SluttSpill Then
            BZobrist = bbBrett.BondeZobrist Or 1UL    ' set last bit to get others hashtable
        Else
            BZobrist = bbBrett.BondeZobrist
        End If

        ' The weaker side's Poeng minus 14500. When this is 0 or less, the ratio term below is
        ' skipped, which also avoids a division by zero.
        If bbBrett.Poeng(0) < bbBrett.Poeng(1) Then MinPoeng = bbBrett.Poeng(0) - 14500 Else MinPoeng = bbBrett.Poeng(1) - 14500

        EnkelEval = bbBrett.Poeng(0) - bbBrett.Poeng(1) + bbBrett.TilleggsPoeng(0) - bbBrett.TilleggsPoeng(1)

        ' One slot per key Mod BondeHash. On a miss the slot is overwritten whatever it held.
        bi = BZobrist Mod BondeHash

        ' Hit: reuses the cached pawn score and restores the passed-pawn masks stored with it.
        If BondeStillinger(bi).Zobrist = BZobrist Then
            EnkelEval = EnkelEval + BondeStillinger(bi).Verdi ' Tabell med hash-verdier
            HFri = BondeStillinger(bi).HFri
            SFri = BondeStillinger(bi).SFri
        Else
            ' BondeTillegg fills HFri and SFri as a side effect, so those fields are stored only
            ' after the call.
            BondeStillinger(bi).Zobrist = BZobrist
            BVerdi = BondeTillegg(SluttSpill)
            BondeStillinger(bi).Verdi = BVerdi
            BondeStillinger(bi).HFri = HFri
            BondeStillinger(bi).SFri = SFri
            EnkelEval = EnkelEval + BVerdi
        End If

        ' Passed-pawn danger depends on pieces as well as pawns, so it is computed on every call
        ' and never cached.
        If HFri > 0 Then EnkelEval += FriBondeEvalH(HFri)
        If SFri > 0 Then EnkelEval -= FriBondeEvalS(SFri)

        ' Rewards the side ahead more as the weaker side's material shrinks. Example: 15800
        ' against 15500 gives MinPoeng 1000 and 300 / 1000 * 150 = 45.
        If MinPoeng > 0 Then EnkelEval = EnkelEval + (bbBrett.Poeng(0) - bbBrett.Poeng(1)) / MinPoeng * 150
        ' With a Black queen on the board, White's lead beyond 100 is cut by a fifth (300 becomes
        ' 260) and the function returns at once. The mirrored Black case below falls through to
        ' the end instead.
        If EnkelEval > 100 And bbBrett.Brikker(1, 5) > 0 Then Return CInt(EnkelEval - (EnkelEval - 100) * 0.2)
        If EnkelEval < -100 And bbBrett.Brikker(0, 5) > 0 Then EnkelEval = CInt(EnkelEval - (EnkelEval + 100) * 0.2)

FeilEnkelEval:
    End Function

    ''' <summary>
    ''' Castling term. A Rokert value of 1 gives 20 and 2 gives 15. Otherwise the Rokade codes 0, 1
    ''' or 2 give -20, -10 or -10, and any other code gives 0. Black's result is subtracted.
    ''' </summary>
    Public Function RokadeEval() As Integer
        Dim Verdi As Integer

        Select Case bbBrett.Rokert(0)
            Case 1
                Verdi += 20
            Case 2
                Verdi += 15
            Case Else
                Select Case bbBrett.Rokade(0)
                    Case 0
                        Verdi -= 20
                    Case 1
                        Verdi -= 10
                    Case 2
                        Verdi -= 10
                End Select
        End Select

        Select Case bbBrett.Rokert(1)
            Case 1
                Verdi -= 20
            Case 2
                Verdi -= 15
            Case Else
                Select Case bbBrett.Rokade(1)
                    Case 0
                        Verdi += 20
                    Case 1
                        Verdi += 10
                    Case 2
                        Verdi += 10
                End Select
        End Select

        RokadeEval = Verdi
    End Function

    ''' <summary>
    ''' Computes a clamped safety count per colour from missing shield pawns, open files next to the
    ''' king, an absent enemy queen and gKangrep. It returns KSikkerhetFradrag for White minus that
    ''' for Black, plus a corner adjustment. KongeAngrep has to run first in the same evaluation.
    ''' </summary>
    Public Function KongeSikkerhetEval() As Integer
        Dim i As Byte
        Dim BrikkePos As Byte
        Dim Verdi As Short
        Dim KongeVerdi As Integer

        For i = 0 To 1
            BrikkePos = bbBrett.BrikkePlass(i, 13)
            ' Starts at -6, so a king with an intact shield and no other faults clamps to 0.
            Verdi = -6 'SikkerhetKonge
            If i = 0 Then
                ' Shifting by the king square + 7 moves the three squares of the row in front down
                ' to bits 0 to 2, and + 15 does the same for the row after it. On an edge file one
                ' bit is always empty, so it counts as missing.
                Verdi += AntKBønder((bbBrett.Brikker(i, 1) And uKongeBønder1(i, BrikkePos)) >> (BrikkePos + 7)) * 2
                Verdi += AntKBønder((bbBrett.Brikker(i, 1) And uKongeBønder2(i, BrikkePos)) >> (BrikkePos + 15))
            Else
                ' For Black the rows lie below the king, hence the shifts by 9 and 17.
                Verdi += AntKBønder((bbBrett.Brikker(i, 1) And uKongeBønder1(i, BrikkePos)) >> (BrikkePos - 9)) * 2
                Verdi += AntKBønder((bbBrett.Brikker(i, 1) And uKongeBønder2(i, BrikkePos)) >> (BrikkePos - 17))
            End If

            ' Adds a point for each shield square whose whole file has no own pawn; the king's own
            ' file (entry 2) counts double. Entry 64 marks a square off the board.
            If KongeBønder(i, BrikkePos, 1) <> 64 AndAlso (FullY(Rute2X(KongeBønder(i, BrikkePos, 1))) And bbBrett.Brikker(i, 1)) = 0 Then Verdi += 2
            If KongeBønder(i, BrikkePos, 2) <> 64 AndAlso (FullY(Rute2X(KongeBønder(i, BrikkePos, 2))) And bbBrett.Brikker(i, 1)) = 0 Then Verdi += 4
            If KongeBønder(i, BrikkePos, 3) <> 64 AndAlso (FullY(Rute2X(KongeBønder(i, BrikkePos, 3))) And bbBrett.Brikker(i, 1)) = 0 Then Verdi += 2

            If bbBrett.Brikker(ByttFarge(i), 5) = 0 Then Verdi -= 5 'SikkerhetDronning
            ' Math.Round rounds halves to even, so 5 gives 2 and 7 gives 3.
            Verdi = Verdi + Math.Round(gKangrep(i) / 2.5) 'SikkerhetKAngrep
            ' The clamp keeps the value inside the 0 to 14 range of KSikkerhetFradrag.
            If Verdi < 0 Then Verdi = 0 ' SikkerhetKonge
            If Verdi > 14 Then Verdi = 14 ' SikkerhetKonge
            KSikkerhet(i) = Verdi
        Next

        ' Example: White at 4 (-14) and Black at 0 (0) give -14.
        KongeVerdi = KSikkerhetFradrag(KSikkerhet(0)) - KSikkerhetFradrag(KSikkerhet(1))
        ' A White king on square 0 or 7 costs 10, and a Black king on 56 or 63 gains White 10.
        If bbBrett.BrikkePlass(0, 13) = 0 Or bbBrett.BrikkePlass(0, 13) = 7 Then KongeVerdi -= 10 'SistePlass
        If bbBrett.BrikkePlass(1, 13) = 56 Or bbBrett.BrikkePlass(1, 13) = 63 Then KongeVerdi += 10 'SistePlass

        KongeSikkerhetEval = KongeVerdi
    End Function

    ''' <summary>
    ''' Penalty for Farge's king alone, 0 or negative. While Rokade(Farge) is 0 it counts the six
    ''' shield squares that lack an own pawn (2 each in front, 1 each behind) plus open files. It
    ''' then takes 3 always and 3 more without an enemy queen, clamps at 0 and looks the count up in
    ''' KSikkerhetFradrag.
    ''' </summary>
    Public Function KongeSikkerhetEvalFarge(ByVal Farge As Byte) As Integer
        Dim i As Byte
        Dim Verdi As Short

        ' Sjekk bønder midt på
        Verdi = 0
        If bbBrett.Rokade(Farge) = 0 Then
            For i = 1 To 3
                If KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), i) < 64 Then
                    ' A shield square is missing unless it holds Farge's own pawn.
                    If Not (bbBrett.RuteFarge(KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), i)) = Farge And (bbBrett.Brikker(Farge, 1) And (En << KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), i))) > 0) Then Verdi += 2
                End If
            Next
            For i = 4 To 6
                If KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), i) < 64 Then
                    If Not (bbBrett.RuteFarge(KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), i)) = Farge And (bbBrett.Brikker(Farge, 1) And (En << KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), i))) > 0) Then Verdi += 1
                End If
            Next

            If KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), 1) <> 64 AndAlso (FullY(Rute2X(KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), 1))) And bbBrett.Brikker(Farge, 1)) = 0 Then Verdi += 2
            If KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), 2) <> 64 AndAlso (FullY(Rute2X(KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), 2))) And bbBrett.Brikker(Farge, 1)) = 0 Then Verdi += 4
            If KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), 3) <> 64 AndAlso (FullY(Rute2X(KongeBønder(Farge, bbBrett.BrikkePlass(Farge, 13), 3))) And bbBrett.Brikker(Farge, 1)) = 0 Then Verdi += 2
        End If
        If bbBrett.Brikker(ByttFarge(Farge), 5) = 0 Then Verdi -= 3 'SikkerhetDronning
        Verdi -= 3
        If Verdi < 0 Then Verdi = 0 'HindreData
        KongeSikkerhetEvalFarge = KSikkerhetFradrag(Verdi)
    End Function

    ''' <summary>
    ''' For each colour, counts attack points from the opponent's slots 9 to 16 with type above 1.
    ''' Each king-zone square attacked adds 1, a SEEBrikkeBak confirmation adds 1 more (2 for a
    ''' queen), and a piece within distance 3 adds 4 minus the distance. The counts are stored in
    ''' gKangrep and turned into a White-positive score.
    ''' </summary>
    Public Function KongeAngrep() As Integer
        Dim Farge As Byte
        Dim BrikkeNr As Byte
        Dim MotFarge As Byte
        Dim KongeRute As Byte
        Dim bbRuter As ULong
        Dim Posisjon As Byte
        Dim Rute As Byte
        Dim tRute(9) As Short
        Dim AntRet As Byte
        Dim AntAngrep As Integer

        For Farge = 0 To 1
            KongeRute = bbBrett.BrikkePlass(Farge, 13)
            bbRuter = KongeFlyttTabell(KongeRute)
            AntAngrep = 0
            ' MotFarge is the attacking colour, the opposite of Farge.
            If Farge = 0 Then MotFarge = 1 Else MotFarge = 0
            For BrikkeNr = 9 To 16
                If bbBrett.BrikkeType(MotFarge, BrikkeNr) > 1 Then ' Sjekk alle bortsett fra bonder
                    ' Trekk2Tabell lists the king-zone squares this piece attacks in tRute(1 to
                    ' AntRet).
                    Trekk2Tabell(bbBrett.Truer(MotFarge, BrikkeNr) And bbRuter, tRute, AntRet)
                    If AntRet > 0 Then
                        For Rute = 1 To AntRet
                            If SEEBrikkeBak(bbBrett.BrikkePlass(MotFarge, BrikkeNr), tRute(Rute)) Then
                                If bbBrett.BrikkeType(MotFarge, BrikkeNr) = 5 Then
                                    AntAngrep += 2
                                Else
                                    AntAngrep += 1
                                End If
                            End If
                        Next
                    End If
                    AntAngrep += AntRet
                    ' Slots whose piece is off the board hold 64 or more and are skipped.
                    Posisjon = bbBrett.BrikkePlass(MotFarge, BrikkeNr)
                    If Posisjon < 64 Then
                        If RuteAvstand(KongeRute, Posisjon) < 4 Then
                            AntAngrep += (4 - RuteAvstand(KongeRute, Posisjon))
                        End If
                    End If
                End If
            Next
            gKangrep(Farge) = AntAngrep
        Next

        ' Attacks on Black's king minus attacks on White's king. Example: 20 against 6 gives 100 -
        ' 9 = 91.
        KongeAngrep = KAngrepTillegg(gKangrep(1)) - KAngrepTillegg(gKangrep(0))
    End Function

    ''' <summary>
    ''' Variant for one king that loops over slots 1 to 16, pawns included, with no SEE weighting.
    ''' It returns a positive KAngrepTillegg value for the attack on Farge's king.
    ''' </summary>
    Public Function KongeAngrepFarge(ByVal Farge As Byte) As Integer
        Dim Type As Byte
        Dim AntAngrep As Short

        For Type = 1 To 16
            If bbBrett.BrikkeType(ByttFarge(Farge), Type) > 0 Then
                AntAngrep += AntTrekk(bbBrett.Truer(ByttFarge(Farge), Type) And KongeFlyttTabell(bbBrett.BrikkePlass(Farge, 13)))
                If bbBrett.BrikkePlass(ByttFarge(Farge), Type) < 64 AndAlso _
                  RuteAvstand(bbBrett.BrikkePlass(Farge, 13), bbBrett.BrikkePlass(ByttFarge(Farge), Type)) < 4 Then
                    AntAngrep += (4 - RuteAvstand(bbBrett.BrikkePlass(Farge, 13), bbBrett.BrikkePlass(ByttFarge(Farge), Type)))
                End If
            End If
        Next

        KongeAngrepFarge = KAngrepTillegg(AntAngrep)
    End Function

    ''' <summary>
    ''' For every piece in the BrikkerIgjen lists, counts the occupied squares of either colour that
    ''' it attacks, and returns White's count minus Black's, times 3.
    ''' </summary>
    Public Function TruerForsvarer() As Integer
        Dim bbBrikker As ULong
        Dim Verdi As Integer
        Dim Type As Byte

        bbBrikker = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)

        For Type = 1 To AntBrikkerIgjen(0)
            Verdi += AntTrekk(bbBrett.Truer(0, BrikkerIgjen(0, Type)) And bbBrikker)
        Next
        For Type = 1 To AntBrikkerIgjen(1)
            Verdi -= AntTrekk(bbBrett.Truer(1, BrikkerIgjen(1, Type)) And bbBrikker)
        Next

        TruerForsvarer = Verdi * 3
    End Function

    ''' <summary>
    ''' Slots 10, 11, 14 and 15. A White one on a square below 8 costs 8 and a Black one on squares
    ''' 57 to 63 gains 8. A captured slot holds 64 or more and does not count.
    ''' </summary>
    Public Function LetteOffisererUt() As Integer
        Dim Verdi As Integer

        If bbBrett.BrikkePlass(0, 10) < 8 Then Verdi -= 8
        If bbBrett.BrikkePlass(0, 11) < 8 Then Verdi -= 8
        If bbBrett.BrikkePlass(0, 14) < 8 Then Verdi -= 8
        If bbBrett.BrikkePlass(0, 15) < 8 Then Verdi -= 8

        If bbBrett.BrikkePlass(1, 10) > 56 AndAlso bbBrett.BrikkePlass(1, 10) < 64 Then Verdi += 8
        If bbBrett.BrikkePlass(1, 11) > 56 AndAlso bbBrett.BrikkePlass(1, 11) < 64 Then Verdi += 8
        If bbBrett.BrikkePlass(1, 14) > 56 AndAlso bbBrett.BrikkePlass(1, 14) < 64 Then Verdi += 8
        If bbBrett.BrikkePlass(1, 15) > 56 AndAlso bbBrett.BrikkePlass(1, 15) < 64 Then Verdi += 8

        LetteOffisererUt = Verdi
    End Function

    Public Function HoldeIgjenDronning() As Integer
        Dim Verdi As Integer

        ' Takes 8 when White has a queen that stands outside Full(1) and Full(2); the Black test
        ' uses Full(7) and Full(8).
        If bbBrett.Brikker(0, 5) > 0 AndAlso ((Full(1) Or Full(2)) And bbBrett.Brikker(0, 5)) = 0 Then Verdi -= 8
        If bbBrett.Brikker(1, 5) > 0 AndAlso ((Full(7) Or Full(8)) And bbBrett.Brikker(1, 5)) = 0 Then Verdi += 8

        HoldeIgjenDronning = Verdi
    End Function

    ''' <summary>
    ''' Bishop pair bonus of 66 minus twice the total pawns, with 25 more when the opponent has no
    ''' knights and no bishops. Example: with 10 pawns a pair is worth 46.
    ''' </summary>
    Public Function LøperPar() As Integer
        Dim Verdi As Integer
        Dim LP1 As Short
        Dim LP2 As Short

        LP1 = bbBrett.AntBrikker(0, 3)
        LP2 = bbBrett.AntBrikker(1, 3)

        If LP1 = 2 Then
            Verdi += 66 - (bbBrett.AntBrikker(0, 1) + bbBrett.AntBrikker(1, 1)) * 2
            If bbBrett.AntBrikker(1, 2) = 0 And LP2 = 0 Then Verdi += 25
        End If
        If LP2 = 2 Then
            Verdi += -66 + (bbBrett.AntBrikker(0, 1) + bbBrett.AntBrikker(1, 1)) * 2
            If bbBrett.AntBrikker(0, 2) = 0 And LP1 = 0 Then Verdi -= 25
        End If

        LøperPar = Verdi
    End Function

    ''' <summary>
    ''' Fixed patterns: a piece in slot 11 or 14 on a set square next to an enemy slot-2 or slot-7
    ''' piece on a set square costs its side 150.
    ''' </summary>
    Public Function FangetLøper() As Integer
        Dim Verdi As Integer

        If bbBrett.BrikkePlass(0, 11) = 48 And bbBrett.RuteBrikkeNr(41) = 2 And bbBrett.RuteFarge(41) = 1 Then Verdi -= 150
        If bbBrett.BrikkePlass(0, 14) = 55 And bbBrett.RuteBrikkeNr(46) = 7 And bbBrett.RuteFarge(46) = 1 Then Verdi -= 150
        If bbBrett.BrikkePlass(1, 14) = 15 And bbBrett.RuteBrikkeNr(22) = 7 And bbBrett.RuteFarge(22) = 0 Then Verdi += 150
        If bbBrett.BrikkePlass(1, 11) = 8 And bbBrett.RuteBrikkeNr(17) = 2 And bbBrett.RuteFarge(17) = 0 Then Verdi += 150

        FangetLøper = Verdi
    End Function

    ''' <summary>
    ''' Piece values by pawn count, a rook pair bonus, a rook and king rank bonus, knight outposts,
    ''' and a penalty for the side to move's pieces attacked by enemy pawns.
    ''' </summary>
    Public Function BrikkeJustering() As Integer
        Dim AntBønder As Short
        Dim Verdi As Integer

        AntBønder = bbBrett.AntBrikker(0, 1) + bbBrett.AntBrikker(1, 1)

        ' Knights gain (pawns - 10) * 2 each, bishops 10 - pawns and rooks (10 - pawns) * 2. With
        ' 16 pawns a knight gets +12, a bishop -6 and a rook -12.
        Verdi += bbBrett.AntBrikker(0, 2) * SpringerJusteringAntBønder(AntBønder)
        Verdi -= bbBrett.AntBrikker(1, 2) * SpringerJusteringAntBønder(AntBønder)

        Verdi += bbBrett.AntBrikker(0, 3) * LøperJusteringAntBønder(AntBønder)
        Verdi -= bbBrett.AntBrikker(1, 3) * LøperJusteringAntBønder(AntBønder)

        Verdi += bbBrett.AntBrikker(0, 4) * TårnJusteringAntBønder(AntBønder)
        Verdi -= bbBrett.AntBrikker(1, 4) * TårnJusteringAntBønder(AntBønder)

        If bbBrett.AntBrikker(0, 4) = 2 Then
            ' The rook pair is taken to be slots 9 and 16. The pair gets 15 when slot 9 attacks
            ' slot 16's square.
            If (bbBrett.Truer(0, 9) And (En << bbBrett.BrikkePlass(0, 16))) <> 0 Then Verdi += 15
        End If
        If bbBrett.AntBrikker(1, 4) = 2 Then
            If (bbBrett.Truer(1, 9) And (En << bbBrett.BrikkePlass(1, 16))) <> 0 Then Verdi -= 15
        End If

        ' The king comparison takes part in the And as a Boolean, so when it is False the whole
        ' term is zero and no bonus is given.
        If (Full(7) And bbBrett.Brikker(0, 4) And (bbBrett.BrikkePlass(1, 13) > 55)) <> 0 Then Verdi += 20
        If (Full(2) And bbBrett.Brikker(1, 4) And (bbBrett.BrikkePlass(0, 13) < 8)) <> 0 Then Verdi -= 20

        ' Outposts only count while the opponent has more than 4 pawns.
        If bbBrett.AntBrikker(1, 1) > 4 Then
            ' FriBonde Xor ForanBonde leaves the neighbour files ahead of the knight, so no enemy
            ' pawn there means none can ever attack its square.
            If bbBrett.BrikkeType(0, 10) = 2 AndAlso ((FriBonde(0, bbBrett.BrikkePlass(0, 10)) Xor ForanBonde(0, bbBrett.BrikkePlass(0, 10))) And bbBrett.Brikker(1, 1)) = 0 Then
                ' The bonus is full with an own pawn on a BondeTabellSSkrå square and halved
                ' otherwise; 15 halves to 7.5 and rounds to 8.
                If (bbBrett.Brikker(0, 1) And BondeTabellSSkrå(bbBrett.BrikkePlass(0, 10))) > 0 Then
                    Verdi += SterkSpringerVerdiH(bbBrett.BrikkePlass(0, 10))
                Else
                    Verdi += SterkSpringerVerdiH(bbBrett.BrikkePlass(0, 10)) / 2
                End If
            End If
            If bbBrett.BrikkeType(0, 15) = 2 AndAlso ((FriBonde(0, bbBrett.BrikkePlass(0, 15)) Xor ForanBonde(0, bbBrett.BrikkePlass(0, 15))) And bbBrett.Brikker(1, 1)) = 0 Then
                If (bbBrett.Brikker(0, 1) And BondeTabellSSkrå(bbBrett.BrikkePlass(0, 15))) > 0 Then
                    Verdi += SterkSpringerVerdiH(bbBrett.BrikkePlass(0, 15))
                Else
                    Verdi += SterkSpringerVerdiH(bbBrett.BrikkePlass(0, 15)) / 2
                End If
            End If
        End If
        If bbBrett.AntBrikker(0, 1) > 4 Then
            If bbBrett.BrikkeType(1, 10) = 2 AndAlso ((FriBonde(1, bbBrett.BrikkePlass(1, 10)) Xor ForanBonde(1, bbBrett.BrikkePlass(1, 10))) And bbBrett.Brikker(0, 1)) = 0 Then
                If (bbBrett.Brikker(1, 1) And BondeTabellHSkrå(bbBrett.BrikkePlass(1, 10))) > 0 Then
                    Verdi -= SterkSpringerVerdiS(bbBrett.BrikkePlass(1, 10))
                Else
                    Verdi -= SterkSpringerVerdiS(bbBrett.BrikkePlass(1, 10)) / 2
                End If
            End If
            If bbBrett.BrikkeType(1, 15) = 2 AndAlso ((FriBonde(1, bbBrett.BrikkePlass(1, 15)) Xor ForanBonde(1, bbBrett.BrikkePlass(1, 15))) And bbBrett.Brikker(0, 1)) = 0 Then
                If (bbBrett.Brikker(1, 1) And BondeTabellHSkrå(bbBrett.BrikkePlass(1, 15))) > 0 Then
                    Verdi -= SterkSpringerVerdiS(bbBrett.BrikkePlass(1, 15))
                Else
                    Verdi -= SterkSpringerVerdiS(bbBrett.BrikkePlass(1, 15)) / 2
                End If
            End If
        End If

        Dim i As Byte
        ' Only the side to move is checked. Each of its pieces in slots 9 to 16 that is attacked
        ' by an enemy pawn costs half its BrikkeEval value plus 10.
        For i = 9 To 16
            If bbBrett.Tur = 0 Then
                If bbBrett.BrikkePlass(0, i) < 64 Then
                    If (BondeTabellHSkrå(bbBrett.BrikkePlass(0, i)) And bbBrett.Brikker(1, 1)) <> 0 Then Verdi -= BrikkeEval(0, bbBrett.BrikkeType(0, i), bbBrett.BrikkePlass(0, i)) / 2 + 10
                End If
            Else
                If bbBrett.BrikkePlass(1, i) < 64 AndAlso (BondeTabellSSkrå(bbBrett.BrikkePlass(1, i)) And bbBrett.Brikker(0, 1)) <> 0 Then Verdi += BrikkeEval(1, bbBrett.BrikkeType(1, i), bbBrett.BrikkePlass(1, i)) / 2 + 10
            End If
        Next

        BrikkeJustering = Verdi
    End Function

    ''' <summary>
    ''' For every square in each knight, bishop, rook and queen bitboard, KSpidd is asked about that
    ''' square and fills SårbarRute. A hit costs that piece's side 30, or 100 for a rook and 200 for
    ''' a queen when the opponent's piece on SårbarRute has a type below 4 or 5.
    ''' </summary>
    Public Function Spidd() As Integer
        Dim Rute As Byte
        Dim AntRuter As Byte
        Dim SårbarRute As Byte
        Dim Verdi As Integer
        Dim TrekkTab(4) As Short

        Trekk2Tabell(bbBrett.Brikker(0, 2), TrekkTab, AntRuter)
        For Rute = 1 To AntRuter
            If KSpidd(bbBrett, TrekkTab(Rute), SårbarRute) Then Verdi -= 30
        Next

        Trekk2Tabell(bbBrett.Brikker(1, 2), TrekkTab, AntRuter)
        For Rute = 1 To AntRuter
            If KSpidd(bbBrett, TrekkTab(Rute), SårbarRute) Then Verdi += 30
        Next

        Trekk2Tabell(bbBrett.Brikker(0, 3), TrekkTab, AntRuter)
        For Rute = 1 To AntRuter
            If KSpidd(bbBrett, TrekkTab(Rute), SårbarRute) Then Verdi -= 30
        Next

        Trekk2Tabell(bbBrett.Brikker(1, 3), TrekkTab, AntRuter)
        For Rute = 1 To AntRuter
            If KSpidd(bbBrett, TrekkTab(Rute), SårbarRute) Then Verdi += 30
        Next

        Trekk2Tabell(bbBrett.Brikker(0, 4), TrekkTab, AntRuter)
        For Rute = 1 To AntRuter
            If KSpidd(bbBrett, TrekkTab(Rute), SårbarRute) Then
                If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(SårbarRute)) < 4 Then
                    Verdi -= 100
                Else
                    Verdi -= 30
                End If
            End If
        Next

        Trekk2Tabell(bbBrett.Brikker(1, 4), TrekkTab, AntRuter)
        For Rute = 1 To AntRuter
            If KSpidd(bbBrett, TrekkTab(Rute), SårbarRute) Then
                If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(SårbarRute)) < 4 Then
                    Verdi += 100
                Else
                    Verdi += 30
                End If
            End If
        Next

        Trekk2Tabell(bbBrett.Brikker(0, 5), TrekkTab, AntRuter)
        For Rute = 1 To AntRuter
            If KSpidd(bbBrett, TrekkTab(Rute), SårbarRute) Then
                If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(SårbarRute)) < 5 Then
                    Verdi -= 200
                Else
                    Verdi -= 30
                End If
            End If
        Next

        Trekk2Tabell(bbBrett.Brikker(1, 5), TrekkTab, AntRuter)
        For Rute = 1 To AntRuter
            If KSpidd(bbBrett, TrekkTab(Rute), SårbarRute) Then
                If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(SårbarRute)) < 5 Then
                    Verdi += 200
                Else
                    Verdi += 30
                End If
            End If
        Next

        Spidd = Verdi
    End Function

    Public Function HoldeIgjenKonge() As Integer
        Dim Verdi As Integer

        ' Takes 15 when White's king is outside Full(1) and Full(2), and gives 15 in the mirrored
        ' Black case.
        If (bbBrett.Brikker(0, 6) And (Full(1) Or Full(2))) = 0 Then Verdi -= 15
        If (bbBrett.Brikker(1, 6) And (Full(7) Or Full(8))) = 0 Then Verdi += 15

        HoldeIgjenKonge = Verdi
    End Function

    ''' <summary>
    ''' Middlegame mobility from MobilitetVerdi. Rooks and queen use the cached AntTrekk counts,
    ''' while knights and bishops count only squares not covered by enemy pawns and not holding own
    ''' pawns.
    ''' </summary>
    Public Function MobilitetMidt() As Integer
        Dim bbHelFiende0 As ULong
        Dim bbHelFiende1 As ULong
        Dim Verdi As Integer

        ' White pawns attack +7 and +9. The file 8 and file 1 pawns are removed before the shift
        ' so that no attack wraps onto the far file.
        bbHelFiende0 = ((bbBrett.Brikker(0, 1) And Not FullY(8)) << 9)
        bbHelFiende0 = bbHelFiende0 Or ((bbBrett.Brikker(0, 1) And Not FullY(1)) << 7)

        bbHelFiende1 = ((bbBrett.Brikker(1, 1) And Not FullY(8)) >> 7)
        bbHelFiende1 = bbHelFiende1 Or ((bbBrett.Brikker(1, 1) And Not FullY(1)) >> 9)

        ' Adding the opponent's own pawns gives the set of squares that the opponent's minor
        ' pieces do not count.
        bbHelFiende0 = bbHelFiende0 Or bbBrett.Brikker(1, 1)
        bbHelFiende1 = bbHelFiende1 Or bbBrett.Brikker(0, 1)

        Verdi += MobilitetVerdi(4, bbBrett.AntTrekk(0, 9)) - MobilitetVerdi(4, bbBrett.AntTrekk(1, 9)) ' Tårn
        Verdi += MobilitetVerdi(4, bbBrett.AntTrekk(0, 16)) - MobilitetVerdi(4, bbBrett.AntTrekk(1, 16)) ' Tårn
        Verdi += MobilitetVerdi(5, bbBrett.AntTrekk(0, 12)) - MobilitetVerdi(5, bbBrett.AntTrekk(1, 12)) ' Dronning

        If bbBrett.BrikkeType(0, 10) = 2 Then
            Verdi += MobilitetVerdi(2, AntTrekk(SpringerTabell(bbBrett.BrikkePlass(0, 10)) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(1, 10) = 2 Then
            Verdi -= MobilitetVerdi(2, AntTrekk(SpringerTabell(bbBrett.BrikkePlass(1, 10)) And Not bbHelFiende0))
        End If

        If bbBrett.BrikkeType(0, 15) = 2 Then
            Verdi += MobilitetVerdi(2, AntTrekk(SpringerTabell(bbBrett.BrikkePlass(0, 15)) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(1, 15) = 2 Then
            Verdi -= MobilitetVerdi(2, AntTrekk(SpringerTabell(bbBrett.BrikkePlass(1, 15)) And Not bbHelFiende0))
        End If

        If bbBrett.BrikkeType(0, 11) = 3 Then
            ' Lovlig for a bishop is read right after OppdaterHLøperTrekkuTabell refreshes it, so
            ' that call must stay first.
            OppdaterHLøperTrekkuTabell(11)
            Verdi += MobilitetVerdi(3, AntTrekk(bbBrett.Lovlig(0, 11) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(0, 14) = 3 Then
            OppdaterHLøperTrekkuTabell(14)
            Verdi += MobilitetVerdi(3, AntTrekk(bbBrett.Lovlig(0, 14) And Not bbHelFiende1))
        End If

        If bbBrett.BrikkeType(1, 11) = 3 Then
            OppdaterSLøperTrekkuTabell(11)
            Verdi -= MobilitetVerdi(3, AntTrekk(bbBrett.Lovlig(1, 11) And Not bbHelFiende0))
        End If
        If bbBrett.BrikkeType(1, 14) = 3 Then
            OppdaterSLøperTrekkuTabell(14)
            Verdi -= MobilitetVerdi(3, AntTrekk(bbBrett.Lovlig(1, 14) And Not bbHelFiende0))
        End If

        MobilitetMidt = Verdi
    End Function

    ''' <summary>
    ''' Same scheme as MobilitetMidt, with the MobilitetSluttVerdi tables.
    ''' </summary>
    Public Function MobilitetSlutt() As Integer
        Dim Verdi As Integer
        Dim bbHelFiende0 As ULong
        Dim bbHelFiende1 As ULong

        bbHelFiende0 = ((bbBrett.Brikker(0, 1) And Not FullY(8)) << 9)
        bbHelFiende0 = bbHelFiende0 Or ((bbBrett.Brikker(0, 1) And Not FullY(1)) << 7)

        bbHelFiende1 = ((bbBrett.Brikker(1, 1) And Not FullY(8)) >> 7)
        bbHelFiende1 = bbHelFiende1 Or ((bbBrett.Brikker(1, 1) And Not FullY(1)) >> 9)

        bbHelFiende0 = bbHelFiende0 Or bbBrett.Brikker(1, 1)
        bbHelFiende1 = bbHelFiende1 Or bbBrett.Brikker(0, 1)

        Verdi += MobilitetSluttVerdi(4, bbBrett.AntTrekk(0, 9)) - MobilitetSluttVerdi(4, bbBrett.AntTrekk(1, 9)) ' Tårn
        Verdi += MobilitetSluttVerdi(4, bbBrett.AntTrekk(0, 16)) - MobilitetSluttVerdi(4, bbBrett.AntTrekk(1, 16)) ' Tårn
        Verdi += MobilitetSluttVerdi(5, bbBrett.AntTrekk(0, 12)) - MobilitetSluttVerdi(5, bbBrett.AntTrekk(1, 12)) ' Dronning

        If bbBrett.BrikkeType(0, 10) = 2 Then
            Verdi += MobilitetSluttVerdi(2, AntTrekk(SpringerTabell(bbBrett.BrikkePlass(0, 10)) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(1, 10) = 2 Then
            Verdi -= MobilitetSluttVerdi(2, AntTrekk(SpringerTabell(bbBrett.BrikkePlass(1, 10)) And Not bbHelFiende0))
        End If

        If bbBrett.BrikkeType(0, 15) = 2 Then
            Verdi += MobilitetSluttVerdi(2, AntTrekk(SpringerTabell(bbBrett.BrikkePlass(0, 15)) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(1, 15) = 2 Then
            Verdi -= MobilitetSluttVerdi(2, AntTrekk(SpringerTabell(bbBrett.BrikkePlass(1, 15)) And Not bbHelFiende0))
        End If

        If bbBrett.BrikkeType(0, 11) = 3 Then
            OppdaterHLøperTrekkuTabell(11)
            Verdi += MobilitetSluttVerdi(3, AntTrekk(bbBrett.Lovlig(0, 11) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(0, 14) = 3 Then
            OppdaterHLøperTrekkuTabell(14)
            Verdi += MobilitetSluttVerdi(3, AntTrekk(bbBrett.Lovlig(0, 14) And Not bbHelFiende1))
        End If

        If bbBrett.BrikkeType(1, 11) = 3 Then
            OppdaterSLøperTrekkuTabell(11)
            Verdi -= MobilitetSluttVerdi(3, AntTrekk(bbBrett.Lovlig(1, 11) And Not bbHelFiende0))
        End If
        If bbBrett.BrikkeType(1, 14) = 3 Then
            OppdaterSLøperTrekkuTabell(14)
            Verdi -= MobilitetSluttVerdi(3, AntTrekk(bbBrett.Lovlig(1, 14) And Not bbHelFiende0))
        End If

        MobilitetSlutt = Verdi
    End Function

    ''' <summary>
    ''' Returns three times the difference in cached move counts for the rooks, queen and minor
    ''' pieces in slots 9 to 16. It also adds SpringerSvakMobilitet or LøperSvakMobilitet penalties
    ''' for knights and bishops with under 4 squares free of enemy pawn attacks and own pawns.
    ''' Example: a knight with 2 such squares costs 10.
    ''' </summary>
    Public Function Mobilitet2() As Integer
        Dim Verdi As Integer
        Dim SVerdi As Integer
        Dim bbHelFiende0 As ULong
        Dim bbHelFiende1 As ULong

        bbHelFiende0 = ((bbBrett.Brikker(0, 1) And Not FullY(8)) << 9)
        bbHelFiende0 = bbHelFiende0 Or ((bbBrett.Brikker(0, 1) And Not FullY(1)) << 7)

        bbHelFiende1 = ((bbBrett.Brikker(1, 1) And Not FullY(8)) >> 7)
        bbHelFiende1 = bbHelFiende1 Or ((bbBrett.Brikker(1, 1) And Not FullY(1)) >> 9)

        bbHelFiende0 = bbHelFiende0 Or bbBrett.Brikker(1, 1)
        bbHelFiende1 = bbHelFiende1 Or bbBrett.Brikker(0, 1)

        Verdi += bbBrett.AntTrekk(0, 9) - bbBrett.AntTrekk(1, 9) ' Tårn
        Verdi += bbBrett.AntTrekk(0, 12) - bbBrett.AntTrekk(1, 12) ' Dronning
        Verdi += bbBrett.AntTrekk(0, 16) - bbBrett.AntTrekk(1, 16) ' Tårn

        If bbBrett.BrikkeType(0, 10) = 2 Then
            Verdi += bbBrett.AntTrekk(0, 10)
            SVerdi += SpringerSvakMobilitet(AntTrekk(SpringerTabell(bbBrett.BrikkePlass(0, 10)) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(1, 10) = 2 Then
            Verdi -= bbBrett.AntTrekk(1, 10)
            SVerdi -= SpringerSvakMobilitet(AntTrekk(SpringerTabell(bbBrett.BrikkePlass(1, 10)) And Not bbHelFiende0))
        End If

        If bbBrett.BrikkeType(0, 15) = 2 Then
            Verdi += bbBrett.AntTrekk(0, 15)
            SVerdi += SpringerSvakMobilitet(AntTrekk(SpringerTabell(bbBrett.BrikkePlass(0, 15)) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(1, 15) = 2 Then
            Verdi -= bbBrett.AntTrekk(1, 15)
            SVerdi -= SpringerSvakMobilitet(AntTrekk(SpringerTabell(bbBrett.BrikkePlass(1, 15)) And Not bbHelFiende0))
        End If

        If bbBrett.BrikkeType(0, 11) = 3 Then
            OppdaterHLøperTrekkuTabell(11)
            Verdi += bbBrett.AntTrekk(0, 11)
            SVerdi += LøperSvakMobilitet(AntTrekk(bbBrett.Lovlig(0, 11) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(1, 11) = 3 Then
            OppdaterSLøperTrekkuTabell(11)
            Verdi -= bbBrett.AntTrekk(1, 11)
            SVerdi -= LøperSvakMobilitet(AntTrekk(bbBrett.Lovlig(1, 11) And Not bbHelFiende0))
        End If

        If bbBrett.BrikkeType(0, 14) = 3 Then
            OppdaterHLøperTrekkuTabell(14)
            Verdi += bbBrett.AntTrekk(0, 14)
            SVerdi += LøperSvakMobilitet(AntTrekk(bbBrett.Lovlig(0, 14) And Not bbHelFiende1))
        End If
        If bbBrett.BrikkeType(1, 14) = 3 Then
            OppdaterSLøperTrekkuTabell(14)
            Verdi -= bbBrett.AntTrekk(1, 14)
            SVerdi -= LøperSvakMobilitet(AntTrekk(bbBrett.Lovlig(1, 14) And Not bbHelFiende0))
        End If

        Mobilitet2 = Verdi * 3 + SVerdi
    End Function

    ''' <summary>
    ''' Sums the cached move-count difference over all 16 slots and doubles it.
    ''' </summary>
    Public Function Mobilitet() As Integer
        Dim i As Byte
        For i = 1 To 16
            Mobilitet += bbBrett.AntTrekk(0, i) - bbBrett.AntTrekk(1, i)
        Next
        Mobilitet = Mobilitet * 2
    End Function

    ''' <summary>
    ''' Goes through each slot bit in BFri, turns the slot into its square through BrikkePlass and
    ''' sums FarligFriBondeH. The loop tests &gt; 1 because bit 0 is never set.
    ''' </summary>
    Public Function FriBondeEvalH(ByVal BFri As Integer) As Integer
        Dim Rute As Byte
        Dim Rute2 As Byte
        Dim Verdi As Integer

        Do While BFri > 1
            Rute = LedRuteTabell(BFri)
            BFri = BFri And FjernLedTabell(Rute)
            Rute2 = bbBrett.BrikkePlass(0, Rute)
            Verdi += FarligFriBondeH(Rute2)
        Loop

        FriBondeEvalH = Verdi
    End Function

    ''' <summary>
    ''' Same walk for Black's slots, using FarligFriBondeS.
    ''' </summary>
    Public Function FriBondeEvalS(ByVal BFri As Integer) As Integer
        Dim Rute As Byte
        Dim Rute2 As Byte
        Dim Verdi As Integer

        Do While BFri > 1
            Rute = LedRuteTabell(BFri)
            BFri = BFri And FjernLedTabell(Rute)
            Rute2 = bbBrett.BrikkePlass(1, Rute)
            Verdi += FarligFriBondeS(Rute2)
        Loop

        FriBondeEvalS = Verdi
    End Function

    ''' <summary>
    ''' Looks at one White pawn on each neighbour file, the one FinnLedRute returns. Mulighet
    ''' becomes 1 if that pawn is passed and 2 if it is also supported, and the result is looked up
    ''' by the rank of Rute. Example: rank 6 with a supported passed neighbour gives (6 - 1) * 10 =
    ''' 50.
    ''' </summary>
    Public Function DobbelFriBondeH(ByVal Rute As Byte) As Integer
        Dim Mulighet As Byte
        Dim bbRute As ULong
        Dim Bonde As Byte
        Dim RuteX As Byte

        Mulighet = 0

        RuteX = Rute2X(Rute)

        If RuteX > 1 Then
            bbRute = FullY(RuteX - 1) And bbBrett.Brikker(0, 1)
            If bbRute > 0 Then
                Bonde = FinnLedRute(bbRute)
                If (bbBrett.Brikker(1, 1) And FriBonde(0, Bonde)) = 0 Then
                    If (bbBrett.Brikker(0, 1) And BondeStøtte(Bonde)) <> 0 Then
                        Mulighet = 2
                        ' A supported passed pawn on the left is the best case, so the right file
                        ' is not examined.
                        GoTo Slutt
                    Else
                        Mulighet = 1
                    End If
                End If
            End If
        End If

        ' A passed pawn on the right overwrites a 1 found on the left.
        If RuteX < 8 Then
            bbRute = FullY(RuteX + 1) And bbBrett.Brikker(0, 1)
            If bbRute > 0 Then
                Bonde = FinnLedRute(bbRute)
                If (bbBrett.Brikker(1, 1) And FriBonde(0, Bonde)) = 0 Then
                    If (bbBrett.Brikker(0, 1) And BondeStøtte(Bonde)) <> 0 Then
                        Mulighet = 2
                    Else
                        Mulighet = 1
                    End If
                End If
            End If
        End If
Slutt:

        If Mulighet > 0 Then
            DobbelFriBondeH = DobbelFribondeVerdi(0, Rute2Y(Rute), Mulighet)
        Else
            DobbelFriBondeH = 0
        End If
    End Function

    ''' <summary>
    ''' Mirror of DobbelFriBondeH for Black, using the Black rows of DobbelFribondeVerdi.
    ''' </summary>
    Public Function DobbelFriBondeS(ByVal Rute As Byte) As Integer
        Dim Mulighet As Byte
        Dim bbRute As ULong
        Dim Bonde As Byte
        Dim RuteX As Byte

        Mulighet = 0

        RuteX = Rute2X(Rute)

        If RuteX > 1 Then
            bbRute = FullY(RuteX - 1) And bbBrett.Brikker(1, 1)
            If bbRute > 0 Then
                Bonde = FinnLedRute(bbRute)
                If (bbBrett.Brikker(0, 1) And FriBonde(1, Bonde)) = 0 Then
                    If (bbBrett.Brikker(1, 1) And BondeStøtte(Bonde)) <> 0 Then
                        Mulighet = 2
                        GoTo Slutt
                    Else
                        Mulighet = 1
                    End If
                End If
            End If
        End If

        If RuteX < 8 Then
            bbRute = FullY(RuteX + 1) And bbBrett.Brikker(1, 1)
            If bbRute > 0 Then
                Bonde = FinnLedRute(bbRute)
                If (bbBrett.Brikker(0, 1) And FriBonde(1, Bonde)) = 0 Then
                    If (bbBrett.Brikker(1, 1) And BondeStøtte(Bonde)) <> 0 Then
                        Mulighet = 2
                    Else
                        Mulighet = 1
                    End If
                End If
            End If
        End If
Slutt:

        If Mulighet > 0 Then
            DobbelFriBondeS = DobbelFribondeVerdi(1, Rute2Y(Rute), Mulighet)
        Else
            DobbelFriBondeS = 0
        End If
    End Function

    ''' <summary>
    ''' Only pawns on squares 32..63 are scored. AntHvite counts White's helpers and AntSorte
    ''' counts Black's pieces bearing on the path, each capped at 5. MinSortType ends as the
    ''' smallest type found, or 6 if there is none.
    ''' </summary>
    Public Function FarligFriBondeH(ByVal Rute As Byte) As Integer
        On Error GoTo FeilFarligFriBondeH
        Dim MinSortType As Byte
        Dim bbRute As ULong
        Dim BrikkeHer As Byte
        Dim BrikkeDer As Byte
        Dim AntHvite As Short
        Dim AntSorte As Short

        ' Only squares 32 to 63, so that Rute2Y(Rute) - 5 falls in 0 to 3, the first index of
        ' FarligFriBondeVerdi.
        If Rute > 31 Then
            Dim KongeRute As Byte
            Dim Avstand As Short
            Dim MinHvitType As Byte

            MinSortType = 6
            MinHvitType = 6
            bbRute = En << Rute
            KongeRute = bbBrett.BrikkePlass(0, 13)
            Avstand = RuteAvstand(Rute, KongeRute)
            ' An adjacent own king that is not behind and not directly in front counts once here
            ' and can count again on the next line.
            If Avstand = 1 And KongeRute > Rute - 2 And KongeRute <> Rute + 8 Then AntHvite += 1
            If Avstand = 1 Or (Avstand = 2 And KongeRute > Rute - 3) Or (FriBonde(0, Rute) And bbBrett.Brikker(0, 6)) Then AntHvite += 1 ' NyBonde
            Avstand = RuteAvstand(Rute, bbBrett.BrikkePlass(1, 13))
            If Avstand = 1 Or (Avstand = 2 And bbBrett.BrikkePlass(1, 13) > Rute - 3) Or (FriBonde(0, Rute) And bbBrett.Brikker(1, 6)) Then AntSorte += 1
            BrikkeHer = bbBrett.BrikkePlass(0, 12)
            If BrikkeHer < 64 Then
                Avstand = RuteAvstand(Rute, BrikkeHer)
                If Avstand = 1 And BrikkeHer > Rute - 2 And BrikkeHer <> Rute + 8 Then AntHvite += 1
                ' A nonzero And of the attack set and the path counts as True.
                If bbBrett.Truer(0, 12) And (ForanBonde(0, Rute) Or bbRute) Then
                    AntHvite += 1 ' Dronning
                    MinHvitType = 5
                End If
            End If

            ' Rooks count when they attack the pawn's square or the square straight ahead.
            If bbBrett.Truer(0, 9) And (bbRute Or (En << Rute + 8)) Then AntHvite += 1 : MinHvitType = 4 ' Tårn
            If bbBrett.Truer(0, 16) And (bbRute Or (En << Rute + 8)) Then AntHvite += 1 : MinHvitType = 4 ' Tårn
            If bbBrett.Truer(0, 11) And (ForanBonde(0, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 3 ' Løper
            If bbBrett.Truer(0, 14) And (ForanBonde(0, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 3 ' Løper
            If bbBrett.Truer(0, 10) And (ForanBonde(0, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 2 ' Springer
            If bbBrett.Truer(0, 15) And (ForanBonde(0, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 2 ' Springer

            BrikkeDer = AntTrekk(BondeStøtte(Rute) And bbBrett.Brikker(0, 1))
            If BrikkeDer > 0 Then
                AntHvite += BrikkeDer
                MinHvitType = 1 'Bondestøtte
            End If

            ' The checks run from queen down to knight, so the last assignment leaves the smallest
            ' type found.
            If bbBrett.Truer(1, 12) And (ForanBonde(0, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 5 ' Dronning
            If bbBrett.Truer(1, 9) And (ForanBonde(0, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 4 ' Tårn
            If bbBrett.Truer(1, 16) And (ForanBonde(0, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 4 ' Tårn
            If bbBrett.Truer(1, 11) And (ForanBonde(0, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 3 ' Løper
            If bbBrett.Truer(1, 14) And (ForanBonde(0, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 3 ' Løper
            If bbBrett.Truer(1, 10) And (ForanBonde(0, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 2 ' Springer
            If bbBrett.Truer(1, 15) And (ForanBonde(0, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 2 ' Springer

            ' Every Black piece standing on the path ahead also counts against the pawn.
            AntSorte += AntTrekk(ForanBonde(0, Rute) And bbBrett.Brikker(1, 0))

            If AntSorte > 5 Then AntSorte = 5
            If AntHvite > 5 Then AntHvite = 5

            ' Example: a rank-7 pawn with 2 helpers against 1 and no Black piece type found gives
            ' 70 + 70\4 + 35 = 122.
            FarligFriBondeH = FarligFriBondeVerdi(Rute2Y(Rute) - 5, AntHvite, AntSorte, MinSortType)
        Else
            Return 0
        End If

        Exit Function
' On an error the result stays at 0.
FeilFarligFriBondeH:

        Exit Function
    End Function

    ''' <summary>
    ''' Mirror of FarligFriBondeH for Black pawns on squares 0 to 31. Rank 4 maps to index 0 and
    ''' rank 1 to 3, and Black's helpers are passed first, so the same table serves both colours.
    ''' </summary>
    Public Function FarligFriBondeS(ByVal Rute As Byte) As Integer
        If Rute < 32 Then
            Dim MinHvitType As Byte
            On Error GoTo FeilFarligFriBondeS
            Dim MinSortType As Byte
            Dim bbRute As ULong
            Dim BrikkeHer As Byte
            Dim AntHvite As Short
            Dim AntSorte As Short
            Dim KongeRute As Byte
            Dim Avstand As Short

            MinSortType = 6
            MinHvitType = 6
            bbRute = En << Rute
            KongeRute = bbBrett.BrikkePlass(1, 13)
            Avstand = RuteAvstand(Rute, KongeRute)
            If Avstand = 1 And KongeRute < Rute + 2 And KongeRute <> Rute - 8 Then AntSorte += 1
            If Avstand = 1 Or (Avstand = 2 And KongeRute < Rute + 3) Or (FriBonde(1, Rute) And bbBrett.Brikker(1, 6)) Then AntSorte += 1 ' NyBonde
            Avstand = RuteAvstand(Rute, bbBrett.BrikkePlass(0, 13))
            If Avstand = 1 Or (Avstand = 2 And bbBrett.BrikkePlass(0, 13) < Rute + 3) Or (FriBonde(1, Rute) And bbBrett.Brikker(0, 6)) Then AntHvite += 1
            BrikkeHer = bbBrett.BrikkePlass(1, 12)
            If BrikkeHer < 64 Then
                Avstand = RuteAvstand(Rute, BrikkeHer)
                If Avstand = 1 And BrikkeHer < Rute + 2 And BrikkeHer <> Rute - 8 Then AntSorte += 1
                If bbBrett.Truer(1, 12) And (ForanBonde(1, Rute) Or bbRute) Then
                    AntSorte += 1 ' Dronning
                    MinSortType = 5
                End If
            End If
            ' Black rooks look at the pawn's square or the square below it.
            If bbBrett.Truer(1, 9) And (bbRute Or (En << Rute - 8)) Then AntSorte += 1 : MinSortType = 4 ' Tårn
            If bbBrett.Truer(1, 16) And (bbRute Or (En << Rute - 8)) Then AntSorte += 1 : MinSortType = 4 ' Tårn
            If bbBrett.Truer(1, 11) And (ForanBonde(1, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 3 ' Løper
            If bbBrett.Truer(1, 14) And (ForanBonde(1, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 3 ' Løper
            If bbBrett.Truer(1, 10) And (ForanBonde(1, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 2 ' Springer
            If bbBrett.Truer(1, 15) And (ForanBonde(1, Rute) Or bbRute) Then AntSorte += 1 : MinSortType = 2 ' Springer

            BrikkeHer = AntTrekk(BondeStøtte(Rute) And bbBrett.Brikker(1, 1))
            If BrikkeHer > 0 Then
                AntSorte += BrikkeHer
                MinSortType = 1 'Bondestøtte
            End If

            If bbBrett.Truer(0, 12) And (ForanBonde(1, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 5 ' Dronning
            If bbBrett.Truer(0, 9) And (ForanBonde(1, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 4 ' Tårn
            If bbBrett.Truer(0, 16) And (ForanBonde(1, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 4 ' Tårn
            If bbBrett.Truer(0, 11) And (ForanBonde(1, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 3 ' Løper
            If bbBrett.Truer(0, 14) And (ForanBonde(1, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 3 ' Løper
            If bbBrett.Truer(0, 10) And (ForanBonde(1, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 2 ' Springer
            If bbBrett.Truer(0, 15) And (ForanBonde(1, Rute) Or bbRute) Then AntHvite += 1 : MinHvitType = 2 ' Springer

            AntHvite += AntTrekk(ForanBonde(1, Rute) And bbBrett.Brikker(0, 0))

            If AntSorte > 5 Then AntSorte = 5
            If AntHvite > 5 Then AntHvite = 5

            ' A rank-2 Black pawn uses index 2, the same as a rank-7 White pawn.
            FarligFriBondeS = FarligFriBondeVerdi(4 - Rute2Y(Rute), AntSorte, AntHvite, MinHvitType)
        Else
            Return 0
        End If

        Exit Function
FeilFarligFriBondeS:

        Exit Function
    End Function

    ''' <summary>
    ''' For each slot in BHFri, finds a White rook on the pawn's line with nothing between them. A
    ''' rook with direction code 1 from RetnSEE gains TårnBakBondeVerdi, and one with code 2 costs
    ''' twice that unless a code-1 rook is also found. Example: a rank-6 pawn gives +25 or -50.
    ''' </summary>
    Public Function FriBondeEvalH2(ByVal BHFri As Byte) As Integer
        Dim Rute As Byte
        Dim Rute2 As Byte
        Dim Verdi As Integer
        Dim Tårn1 As Byte
        Dim Tårn2 As Byte
        Dim TårnBak As Boolean
        Dim TårnForan As Boolean

        TårnForan = False
        TårnBak = False

        Tårn1 = bbBrett.BrikkePlass(0, 9)
        Tårn2 = bbBrett.BrikkePlass(0, 16)

        If (Tårn1 < 64 Or Tårn2 < 64) Then
            Do While BHFri > 1
                Rute = LedRuteTabell(BHFri)
                BHFri = BHFri And FjernLedTabell(Rute)
                Rute2 = bbBrett.BrikkePlass(0, Rute)
                TårnBak = False : TårnForan = False
                If (RetnSEE(Rute2, Tårn1) = 2) And ((BImellom(Rute2, Tårn1) And ((bbBrett.Brikker(0, 0) Or (bbBrett.Brikker(1, 0))))) = 0) Then
                    TårnForan = True
                ElseIf (RetnSEE(Rute2, Tårn2) = 2) And ((BImellom(Rute2, Tårn2) And ((bbBrett.Brikker(0, 0) Or (bbBrett.Brikker(1, 0))))) = 0) Then
                    TårnForan = True
                End If
                If (RetnSEE(Rute2, Tårn1) = 1) And ((BImellom(Rute2, Tårn1) And ((bbBrett.Brikker(0, 0) Or (bbBrett.Brikker(1, 0))))) = 0) Then
                    TårnBak = True
                ElseIf (RetnSEE(Rute2, Tårn2) = 1) And ((BImellom(Rute2, Tårn2) And ((bbBrett.Brikker(0, 0) Or (bbBrett.Brikker(1, 0))))) = 0) Then
                    TårnBak = True
                End If
                If TårnBak Then
                    Verdi += TårnBakBondeVerdi(0, Rute2)
                ElseIf TårnForan Then
                    Verdi -= TårnBakBondeVerdi(0, Rute2) * 2
                End If
            Loop
        End If

        Return Verdi
    End Function

    ''' <summary>
    ''' Black version with the RetnSEE codes 1 and 2 swapped.
    ''' </summary>
    Public Function FriBondeEvalS2(ByVal BSFri As Byte) As Integer
        Dim Rute As Byte
        Dim Rute2 As Byte
        Dim Verdi As Integer
        Dim Tårn1 As Byte
        Dim Tårn2 As Byte
        Dim TårnBak As Boolean
        Dim TårnForan As Boolean

        TårnForan = False
        TårnBak = False

        Tårn1 = bbBrett.BrikkePlass(1, 9)
        Tårn2 = bbBrett.BrikkePlass(1, 16)

        If (Tårn1 < 64 Or Tårn2 < 64) Then
            Do While BSFri > 1
                Rute = LedRuteTabell(BSFri)
                BSFri = BSFri And FjernLedTabell(Rute)
                Rute2 = bbBrett.BrikkePlass(1, Rute)
                TårnBak = False : TårnForan = False
                If (RetnSEE(Rute2, Tårn1) = 1) And ((BImellom(Rute2, Tårn1) And ((bbBrett.Brikker(0, 0) Or (bbBrett.Brikker(1, 0))))) = 0) Then
                    TårnForan = True
                ElseIf (RetnSEE(Rute2, Tårn2) = 1) And ((BImellom(Rute2, Tårn2) And ((bbBrett.Brikker(0, 0) Or (bbBrett.Brikker(1, 0))))) = 0) Then
                    TårnForan = True
                End If
                If (RetnSEE(Rute2, Tårn1) = 2) And ((BImellom(Rute2, Tårn1) And ((bbBrett.Brikker(0, 0) Or (bbBrett.Brikker(1, 0))))) = 0) Then
                    TårnBak = True
                ElseIf (RetnSEE(Rute2, Tårn2) = 2) And ((BImellom(Rute2, Tårn2) And ((bbBrett.Brikker(0, 0) Or (bbBrett.Brikker(1, 0))))) = 0) Then
                    TårnBak = True
                End If
                If TårnBak Then
                    Verdi += TårnBakBondeVerdi(1, Rute2)
                ElseIf TårnForan Then
                    Verdi -= TårnBakBondeVerdi(1, Rute2) * 2
                End If
            Loop
        End If

        Return Verdi
    End Function


    ''' <summary>
    ''' Walks pawn slots 1 to 8 for both colours. It scores blended square tables, doubled, isolated
    ''' and backward pawns, passed, blocked and supported pawns, and records passed pawns in HFri
    ''' and SFri. Both masks are cleared first, so their contents always match this call.
    ''' </summary>
    Public Function BondeTillegg(ByVal Sluttspill As Boolean) As Integer

        Dim Verdi As Integer
        Dim Rute As Byte
        Dim bbBonde As ULong
        Dim DobbelBonde As Boolean
        Dim Isolert As Boolean
        Dim Vekt(1) As Single

        HFri = 0
        SFri = 0
        ' Each side's pawns are weighted by the opponent's material: full middlegame weight at
        ' 17500 or more, endgame weight below 16000.
        Vekt(0) = VektMidt(bbBrett.Poeng(1))
        Vekt(1) = VektMidt(bbBrett.Poeng(0))

        For Rute = 1 To 8

            If bbBrett.BrikkeType(0, Rute) = 1 Then
                ' Example: weight 0.5 with table values 12 and 24 adds 18. Each Single product is
                ' rounded when added to the Integer total.
                Verdi = Verdi + BondeVerdi(0, bbBrett.BrikkePlass(0, Rute)) * Vekt(0) + BondeVerdiSlutt(0, bbBrett.BrikkePlass(0, Rute)) * (1 - Vekt(0))
                bbBonde = En << bbBrett.BrikkePlass(0, Rute)
                DobbelBonde = False
                ' And binds tighter than Xor, so this is the own pawns on the file with the pawn
                ' itself taken away. Example: with 12 pawns the penalty is 2 * (6 + 2) = 16,
                ' charged to each pawn of the pair.
                If (bbBrett.Brikker(0, 1) And FullY(Rute2X(bbBrett.BrikkePlass(0, Rute))) Xor bbBonde) <> 0 Then
                    DobbelBonde = True
                    Verdi -= 2 * DobbelBondeJusteringAntBønder(bbBrett.AntBrikker(0, 1) + bbBrett.AntBrikker(1, 1))
                End If
                Isolert = False
                ' No own pawn on either neighbour file; the result is halved for a doubled pawn.
                ' Example: a pawn on file 4 costs 8 + 2 * 3 = 14.
                If (bbBrett.Brikker(0, 1) And FullY(Rute2X(bbBrett.BrikkePlass(0, Rute)) - 1)) <= 0 And (bbBrett.Brikker(0, 1) And FullY(Rute2X(bbBrett.BrikkePlass(0, Rute)) + 1)) <= 0 Then
                    Isolert = True
                    If DobbelBonde Then
                        Verdi -= IsolertBonde(Rute2X(bbBrett.BrikkePlass(0, Rute))) / 2
                    Else
                        Verdi -= IsolertBonde(Rute2X(bbBrett.BrikkePlass(0, Rute)))
                    End If
                End If
                ' Backward pawn check: no own pawn beside or behind on the neighbour files. The
                ' penalty is 8, or 12 when the square ahead is covered by enemy pawns, no enemy
                ' pawn stands further up the file, and the enemy has rooks or queens.
                If Not Isolert AndAlso Not DobbelBonde Then
                    If (bbBrett.Brikker(0, 1) And BondeStøtteSvakB(0, bbBrett.BrikkePlass(0, Rute))) = 0 Then
                        If bbBrett.RuteFarge(bbBrett.BrikkePlass(0, Rute) + 8) = 1 Then
                            If bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(bbBrett.BrikkePlass(0, Rute) + 8)) = 1 Then Verdi -= 8 'Fiende bonde
                        Else
                            If (BondeTabellHSkrå(bbBrett.BrikkePlass(0, Rute) + 8) And bbBrett.Brikker(1, 1)) <> 0 Then
                                If (ForanBonde(0, bbBrett.BrikkePlass(0, Rute) + 8) And bbBrett.Brikker(1, 1)) <> 0 Then
                                    Verdi -= 8 'bakenfor fiende bønder
                                ElseIf (bbBrett.Brikker(1, 4) Or bbBrett.Brikker(1, 5)) <> 0 Then
                                    Verdi -= 12
                                Else
                                    Verdi -= 8
                                End If
                            End If
                        End If
                    End If
                End If
                ' No enemy pawn ahead on this or a neighbour file. Example: rank 6 gives 60 * 1.5
                ' = 90.
                If (bbBrett.Brikker(1, 1) And FriBonde(0, bbBrett.BrikkePlass(0, Rute))) = 0 Then
                    Verdi += FriBondeVerdi(0, bbBrett.BrikkePlass(0, Rute)) * 1.5
                    HFri = HFri Or (En << Rute)
                End If
                If (BondeTabellHRett1(bbBrett.BrikkePlass(0, Rute)) And bbBrett.Brikker(1, 1)) <> 0 Then
                    Verdi += BlokkertBondeVerdi(0, bbBrett.BrikkePlass(0, Rute))
                End If

                ' A nonzero And counts as True: an own pawn on a neighbour file within one rank.
                If (bbBrett.Brikker(0, 1) And BondeStøtte(bbBrett.BrikkePlass(0, Rute))) Then
                    Verdi += BondeStøtteVerdi(0, Rute2Y(bbBrett.BrikkePlass(0, Rute)))
                Else
                    Verdi += BondeStøtteMangelVerdi(0, Rute2Y(bbBrett.BrikkePlass(0, Rute)))
                End If

            End If

            ' Mirror for Black with every sign reversed and squares ahead at -8.
            If bbBrett.BrikkeType(1, Rute) = 1 Then
                Verdi = Verdi - BondeVerdi(1, bbBrett.BrikkePlass(1, Rute)) * Vekt(1) - BondeVerdiSlutt(1, bbBrett.BrikkePlass(1, Rute)) * (1 - Vekt(1))
                bbBonde = En << bbBrett.BrikkePlass(1, Rute)
                DobbelBonde = False
                If (bbBrett.Brikker(1, 1) And FullY(Rute2X(bbBrett.BrikkePlass(1, Rute))) Xor bbBonde) <> 0 Then
                    DobbelBonde = True
                    Verdi += 2 * DobbelBondeJusteringAntBønder(bbBrett.AntBrikker(0, 1) + bbBrett.AntBrikker(1, 1))
                End If
                Isolert = False
                If (bbBrett.Brikker(1, 1) And FullY(Rute2X(bbBrett.BrikkePlass(1, Rute)) - 1)) <= 0 And (bbBrett.Brikker(1, 1) And FullY(Rute2X(bbBrett.BrikkePlass(1, Rute)) + 1)) <= 0 Then
                    Isolert = True
                    If DobbelBonde Then
                        Verdi += IsolertBonde(Rute2X(bbBrett.BrikkePlass(1, Rute))) / 2
                    Else
                        Verdi += IsolertBonde(Rute2X(bbBrett.BrikkePlass(1, Rute)))
                    End If
                End If
                If Not Isolert AndAlso Not DobbelBonde Then
                    If (bbBrett.Brikker(1, 1) And BondeStøtteSvakB(1, bbBrett.BrikkePlass(1, Rute))) = 0 Then
                        If bbBrett.RuteFarge(bbBrett.BrikkePlass(1, Rute) - 8) = 0 Then
                            If bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(bbBrett.BrikkePlass(1, Rute) - 8)) = 1 Then Verdi += 8 'Fiende bonde
                        Else
                            If (BondeTabellSSkrå(bbBrett.BrikkePlass(1, Rute) - 8) And bbBrett.Brikker(0, 1)) <> 0 Then
                                If (ForanBonde(1, bbBrett.BrikkePlass(1, Rute) - 8) And bbBrett.Brikker(0, 1)) <> 0 Then
                                    Verdi += 8 'bakenfor fiende bønder
                                ElseIf (bbBrett.Brikker(0, 4) Or bbBrett.Brikker(0, 5)) <> 0 Then
                                    Verdi += 12
                                Else
                                    Verdi += 8
                                End If
                            End If
                        End If
                    End If
                End If
                If (bbBrett.Brikker(0, 1) And FriBonde(1, bbBrett.BrikkePlass(1, Rute))) = 0 Then
                    Verdi -= FriBondeVerdi(1, bbBrett.BrikkePlass(1, Rute)) * 1.5
                    SFri = SFri Or (En << Rute)
                End If
                If (BondeTabellSRett1(bbBrett.BrikkePlass(1, Rute)) And bbBrett.Brikker(0, 1)) <> 0 Then
                    Verdi -= BlokkertBondeVerdi(1, bbBrett.BrikkePlass(1, Rute))
                End If
                If (bbBrett.Brikker(1, 1) And BondeStøtte(bbBrett.BrikkePlass(1, Rute))) Then
                    Verdi -= BondeStøtteVerdi(1, Rute2Y(bbBrett.BrikkePlass(1, Rute)))
                Else
                    Verdi -= BondeStøtteMangelVerdi(1, Rute2Y(bbBrett.BrikkePlass(1, Rute)))
                End If

            End If

        Next

        Return Verdi
    End Function

    ''' <summary>
    ''' Each pawn of either colour is weighted by its owner's advance, max(0, r1 - 2). Each king is
    ''' rewarded for standing near it. Example: a White rank-6 pawn with White's king 2 away and
    ''' Black's 5 away gives -8 + 20 = +12.
    ''' </summary>
    Public Function KongeBonde() As Integer
        Dim Verdi As Integer
        Dim Rute As Byte

        For Rute = 1 To 8

            If bbBrett.BrikkeType(0, Rute) = 1 Then
                Verdi -= RuteAvstand(bbBrett.BrikkePlass(0, Rute), bbBrett.BrikkePlass(0, 13)) * KongeNærBonde(0, Rute2Y(bbBrett.BrikkePlass(0, Rute)))
                Verdi += RuteAvstand(bbBrett.BrikkePlass(0, Rute), bbBrett.BrikkePlass(1, 13)) * KongeNærBonde(0, Rute2Y(bbBrett.BrikkePlass(0, Rute)))
            End If
            If bbBrett.BrikkeType(1, Rute) = 1 Then
                Verdi -= RuteAvstand(bbBrett.BrikkePlass(1, Rute), bbBrett.BrikkePlass(0, 13)) * KongeNærBonde(1, Rute2Y(bbBrett.BrikkePlass(1, Rute)))
                Verdi += RuteAvstand(bbBrett.BrikkePlass(1, Rute), bbBrett.BrikkePlass(1, 13)) * KongeNærBonde(1, Rute2Y(bbBrett.BrikkePlass(1, Rute)))
            End If

        Next

        KongeBonde = Verdi
    End Function

    Public Function VektMidt(ByVal Poeng As Integer) As Single
        ' Linear between 16000 and 17500: 16750 gives 0.5.
        If Poeng < 16000 Then VektMidt = 0 Else If Poeng < 17500 Then VektMidt = (Poeng - 16000) / 1500 Else VektMidt = 1
    End Function

    ''' <summary>
    ''' Fills the tables above and BrikkeEval. It reads Rute2X, Rute2Y and the distance tables, so
    ''' InitierbbBrett calls it after InitierAvstandsTabeller. For each colour d is the step forward
    ''' (+1 rank for white, -1 for black) and r the rank counted from that colour's own side.
    ''' </summary>
    Public Sub InitierEval()
        Dim F, R, R2, X, Y, X2, Y2, r1, d, fram, i, j, k, Midt As Integer
        ' FarligFriBondeVerdi base by rank index 0 to 3, that is ranks 5 to 8 from the pawn's own
        ' side.
        Dim Basis() As Integer = {20, 40, 70, 100}
        ' Passed pawn values indexed by r1, from 0 on rank 1 to 100 on rank 8.
        Dim FriVerdi() As Integer = {0, 0, 5, 10, 20, 35, 60, 100, 0}

        gSkalerEval = 1
        For i = 0 To 7
            ' AntTrekk counts the set bits of i, so the value is how many of three shield squares
            ' are empty.
            AntKBønder(i) = 3 - AntTrekk(i)
        Next
        For i = 0 To 14
            KSikkerhetFradrag(i) = -i * (i + 3) \ 2
        Next
        For i = 0 To 255
            KAngrepTillegg(i) = Math.Min(i * i \ 4, 200)
        Next
        For i = 0 To 27
            ' Mobilitet over et snitt per type gir tillegg, under gir fradrag.
            MobilitetVerdi(2, i) = (i - 4) * 4 : MobilitetSluttVerdi(2, i) = (i - 4) * 4
            MobilitetVerdi(3, i) = (i - 6) * 3 : MobilitetSluttVerdi(3, i) = (i - 6) * 4
            MobilitetVerdi(4, i) = (i - 7) * 2 : MobilitetSluttVerdi(4, i) = (i - 7) * 3
            MobilitetVerdi(5, i) = i - 13 : MobilitetSluttVerdi(5, i) = (i - 13) * 2
            ' The values are -20, -15, -10 and -5 for 0 to 3 squares, and 0 from 4 up.
            If i <= 8 Then SpringerSvakMobilitet(i) = -Math.Max(0, 4 - i) * 5
            If i <= 13 Then LøperSvakMobilitet(i) = -Math.Max(0, 4 - i) * 5
        Next
        For i = 0 To 16
            ' Example: 12 pawns give 6 + 2 = 8.
            DobbelBondeJusteringAntBønder(i) = 6 + (16 - i) \ 2
            TårnJusteringAntBønder(i) = (10 - i) * 2
            SpringerJusteringAntBønder(i) = (i - 10) * 2
            LøperJusteringAntBønder(i) = 10 - i
            If i <= 8 Then LettMotBønderFradrag(i) = i * 30
        Next
        For i = 1 To 8
            ' Edge files give 8 and files 4 and 5 give 14.
            IsolertBonde(i) = 8 + 2 * Math.Min(i - 1, 8 - i)
        Next
        For i = 0 To 3
            For j = 0 To 5
                For k = 0 To 5
                    For R = 1 To 6
                        ' Flere egne hjelpere enn fiendens gjør fribonden farligere, og mest når
                        ' fienden ikke har noen brikke (type 6) foran den.
                        fram = Math.Max(0, Basis(i) + (j - k) * Basis(i) \ 4)
                        If R = 6 Then fram += Basis(i) \ 2
                        FarligFriBondeVerdi(i, j, k, R) = fram
                    Next
                Next
            Next
        Next

        For R = 0 To 63
            X = Rute2X(R) : Y = Rute2Y(R)
            Midt = KantXAvstand(R) + KantYAvstand(R) ' 0 i hjørnet og 6 på de fire midtrutene
            KongeiMidt(R) = Midt * 5
            For F = 0 To 1
                ' d is the forward direction; for a Black pawn r1 is 1 on rank 8.
                If F = 0 Then d = 1 : r1 = Y Else d = -1 : r1 = 9 - Y
                For i = 1 To 6
                    KongeBønder(F, R, i) = 64
                Next
                For R2 = 0 To 63
                    X2 = Rute2X(R2) : Y2 = Rute2Y(R2)
                    ' fram is how many ranks R2 lies ahead of R, seen from colour F.
                    fram = (Y2 - Y) * d
                    If X2 = X And fram > 0 Then ForanBonde(F, R) = ForanBonde(F, R) Or En << R2
                    If Math.Abs(X2 - X) <= 1 And fram > 0 Then FriBonde(F, R) = FriBonde(F, R) Or En << R2
                    If Math.Abs(X2 - X) = 1 And fram <= 0 Then BondeStøtteSvakB(F, R) = BondeStøtteSvakB(F, R) Or En << R2
                    If F = 0 And Math.Abs(X2 - X) = 1 And Math.Abs(fram) <= 1 Then BondeStøtte(R) = BondeStøtte(R) Or En << R2
                    If Math.Abs(X2 - X) <= 1 And (fram = 1 Or fram = 2) Then
                        KongeBønder(F, R, (fram - 1) * 3 + X2 - X + 2) = R2
                        If fram = 1 Then uKongeBønder1(F, R) = uKongeBønder1(F, R) Or En << R2
                        If fram = 2 Then uKongeBønder2(F, R) = uKongeBønder2(F, R) Or En << R2
                    End If
                    ' Nøkkelfelt: for en kantbonde de to rutene på nabolinjen nærmest
                    ' forvandlingen, ellers to rader foran bonden, fra 5. rad også raden foran.
                    If X = 1 Or X = 8 Then
                        If Math.Abs(X2 - X) = 1 And fram > 0 And r1 + fram >= 7 Then AleneBondeNøkkelFelt(F, R) = AleneBondeNøkkelFelt(F, R) Or En << R2
                    ElseIf Math.Abs(X2 - X) <= 1 And (fram = 2 And r1 < 7 Or fram = 1 And r1 >= 5) Then
                        AleneBondeNøkkelFelt(F, R) = AleneBondeNøkkelFelt(F, R) Or En << R2
                    End If
                Next R2

                ' Bønder: sentrumsbønder fram i midtspillet, alle bønder fram i sluttspillet.
                BondeVerdiSlutt(F, R) = Math.Max(0, r1 - 2) * 6
                ' Example: a file-4 pawn at r1 4 gets 12 and stops growing at 18 from r1 5; a
                ' file-2 pawn at r1 5 gets 3.
                BondeVerdi(F, R) = Math.Max(0, Math.Min(r1, 5) - 2) * If(X = 4 Or X = 5, 6, If(X = 3 Or X = 6, 3, 1))
                ' The value is -10 on files 4 and 5 up to r1 3, and -5 everywhere else.
                BlokkertBondeVerdi(F, R) = If((X = 4 Or X = 5) And r1 <= 3, -10, -5)
                FriBondeVerdi(F, R) = FriVerdi(r1)
                TårnBakBondeVerdi(F, R) = Math.Max(0, r1 - 1) * 5
                If r1 = 1 Then
                    ' The back rank gives 0 on files 4 to 6 and 10 on the others; the second rank
                    ' gives -10 and any further rank -30.
                    KongeikkeSlutt(F, R) = If(X = 4 Or X = 5 Or X = 6, 0, 10)
                Else
                    KongeikkeSlutt(F, R) = If(r1 = 2, -10, -30)
                End If
                If r1 >= 4 And r1 <= 6 And X >= 3 And X <= 6 Then
                    If F = 0 Then SterkSpringerVerdiH(R) = 10 + (r1 - 4) * 5 Else SterkSpringerVerdiS(R) = 10 + (r1 - 4) * 5
                End If

                ' BrikkeEval etter type: 1 bonde, 2 springer, 3 løper, 4 tårn, 5 dronning, 6
                ' konge i midtspillet (0, kongen styres av KongeikkeSlutt og sikkerheten) og 7
                ' konge i sluttspillet.
                BrikkeEval(F, 1, R) = BondeVerdiSlutt(F, R)
                ' Knights score from -10 in a corner to 14 in the centre, bishops from -4 to 8 and
                ' queens from -2 to 4. Rooks get 10 only on r1 7.
                BrikkeEval(F, 2, R) = Midt * 4 - 10
                BrikkeEval(F, 3, R) = Midt * 2 - 4
                BrikkeEval(F, 4, R) = If(r1 = 7, 10, 0)
                BrikkeEval(F, 5, R) = Midt - 2
                BrikkeEval(F, 7, R) = KongeiMidt(R)
            Next F
        Next R

        For F = 0 To 1
            For Y = 1 To 8
                If F = 0 Then r1 = Y Else r1 = 9 - Y
                ' Example: r1 6 gives a weight of 4 per square of king distance.
                KongeNærBonde(F, Y) = Math.Max(0, r1 - 2)
                BondeStøtteVerdi(F, Y) = (r1 - 1) * 2
                BondeStøtteMangelVerdi(F, Y) = -3
                ' Rank 6 gives 25 for an unsupported neighbour and 50 for a supported one.
                DobbelFribondeVerdi(F, Y, 1) = (r1 - 1) * 5
                DobbelFribondeVerdi(F, Y, 2) = (r1 - 1) * 10
            Next
        Next
    End Sub

    ''' <summary>
    ''' Names the ending from each side's count of pawns, knights, bishops, rooks and queens
    ''' (H white, S black), as Eval's Select reads it: 1 a bare king on either side where no other
    ''' number fits, 2 king and pawn against king, 3 one bishop each and nothing else but pawns, 4
    ''' rook against a knight or bishop with no pawns, 5 one rook each and a single pawn, 6 only
    ''' pawns, 7 queen against rook, 8 and 9 white or black bishop and pawn against the bare king. 0
    ''' is any other position.
    ''' </summary>
    Public Function SluttSpillType(ByVal HB As Short, ByVal HS As Short, ByVal HL As Short, ByVal HT As Short, ByVal HD As Short, _
                                   ByVal SB As Short, ByVal SS As Short, ByVal SL As Short, ByVal ST As Short, ByVal SD As Short) As Byte
        ' Counts each side's pieces other than pawns and the king.
        Dim HOff, SOff As Integer
        HOff = HS + HL + HT + HD
        SOff = SS + SL + ST + SD
        ' With no such pieces on the board, the result is 1, 2 or 6 by the number of pawns.
        If HOff + SOff = 0 Then
            If HB + SB = 0 Then Return 1
            If HB + SB = 1 Then Return 2
            Return 6
        End If
        ' One bishop each counts as case 3 whatever the pawns.
        If HL = 1 And SL = 1 And HOff = 1 And SOff = 1 Then Return 3
        ' Cases 4 and 7 apply only without pawns.
        If HB + SB = 0 Then
            If HT = 1 And HOff = 1 And SOff = 1 And ST = 0 And SD = 0 Then Return 4
            If ST = 1 And SOff = 1 And HOff = 1 And HT = 0 And HD = 0 Then Return 4
            If HD = 1 And HOff = 1 And ST = 1 And SOff = 1 Then Return 7
            If SD = 1 And SOff = 1 And HT = 1 And HOff = 1 Then Return 7
        End If
        ' Case 5 requires exactly one pawn on the board.
        If HT = 1 And ST = 1 And HOff = 1 And SOff = 1 And HB + SB = 1 Then Return 5
        If HL = 1 And HOff = 1 And HB = 1 And SOff + SB = 0 Then Return 8
        If SL = 1 And SOff = 1 And SB = 1 And HOff + HB = 0 Then Return 9
        ' After cases 8 and 9 have been tested, any side with nothing but its king gives 1.
        ' Example: king and rook against a bare king returns 1.
        If HOff + HB = 0 Or SOff + SB = 0 Then Return 1
        Return 0
    End Function
End Module
