Module Mod_Eval_SluttSpill
    ''' <summary>
    ''' Decides the result of a king-and-pawn-against-king ending for the single piece of type 1.
    ''' AntBrikker(0, 1) = 1 picks side 0's pawn; otherwise side 1's pawn is used. The sign follows
    ''' Tur: the score is positive when the pawn's side is to move and negative when the defender
    ''' is.
    ''' </summary>
    Function BareEnBonde(ByVal farge As Byte) As Integer
        'Bestemmer om bonden kan promoveres eller ikke

        Dim Ant, Ant2 As Short
        Dim AntTrekk As Byte
        Dim YBonde, Bonde, XBonde, YRad, u, Ant3 As Byte
        Dim NøkkelFelt(6) As Short


        ' Set before any return, so every path, including the 0 result, leaves EvalSlutt True.
        EvalSlutt = True
        'Sjekker om motstanderbonde er kraftig nok til å gå på promosjon
        If bbBrett.AntBrikker(0, 1) = 1 Then
            Bonde = FinnRute(bbBrett.Brikker(0, 1))
            XBonde = Rute2X(Bonde)
            YRad = Rute2Y(Bonde)

            ' YBonde counts the moves needed to promote. A pawn on row 2 needs 5 because of the
            ' double step; otherwise it is 8 - YRad, so row 5 gives 3.
            If YRad = 2 Then
                YBonde = 5
            Else
                YBonde = 8 - YRad
            End If

            ' Own king on the same file in front of the pawn costs one extra move to step aside.
            If Rute2X(bbBrett.BrikkePlass(0, 13)) = XBonde And Rute2Y(bbBrett.BrikkePlass(0, 13)) > YRad Then YBonde += 1
            If bbBrett.Tur = 0 Then
                ' Square rule. 55 + XBonde is the square in row 8 on the pawn's file (56 to 63).
                ' The score 3008 - YBonde * 10 gives 2978 for three moves left.
                If YBonde < RuteAvstand(bbBrett.BrikkePlass(1, 13), 55 + XBonde) Then
                    'Han vinner
                    Return 3008 - YBonde * 10
                End If


                ' Ant and Ant2 are each king's distance to the pawn. When RetnSEE(pawn, defending
                ' king) is 6 or 8, the defender counts one step farther.
                Ant = RuteAvstand(Bonde, bbBrett.BrikkePlass(0, 13))
                Ant2 = RuteAvstand(Bonde, bbBrett.BrikkePlass(1, 13))
                If RetnSEE(Bonde, bbBrett.BrikkePlass(1, 13)) = 6 Or RetnSEE(Bonde, bbBrett.BrikkePlass(1, 13)) = 8 Then Ant2 += 1

                ' Own king more than one step behind the defender in reaching the pawn is scored
                ' as undecided (0).
                If Ant - Ant2 > 1 Then GoTo LøserUt
                'Finn felt den må forbi
                Trekk2Tabell(AleneBondeNøkkelFelt(0, Bonde), NøkkelFelt, AntTrekk)
                ' NøkkelFelt is read from index 1 to AntTrekk, so AntTrekk must not exceed 6.
                For u = 1 To AntTrekk
                    ' One extra step when the own pawn stands between the king and the key square.
                    If (BImellom(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u)) And bbBrett.Brikker(0, 1)) = 0 Then
                        Ant3 = RuteAvstand(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u))
                    Else
                        Ant3 = RuteAvstand(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u)) + 1
                    End If

                    ' Reaching a key square strictly first wins. The smaller Ant3 lowers the score
                    ' slightly, so faster routes rank higher.
                    If Ant3 < RuteAvstand(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u)) Then
                        'Kongen rekker å komme inn
                        Return 3008 - YBonde * 10 - Ant3
                    ElseIf Ant3 = RuteAvstand(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u)) And XBonde <> 1 And XBonde <> 8 _
                    AndAlso (RuteAvstand(bbBrett.BrikkePlass(0, 13), Bonde + 8) < RuteAvstand(bbBrett.BrikkePlass(1, 13), Bonde + 8) _
                    And bbBrett.BrikkePlass(1, 13) - bbBrett.BrikkePlass(0, 13) <> 16) Then 'Og han har tempo
                        ' An equal race still wins off the rook files if the own king is nearer to
                        ' the square in front of the pawn. The defender must also not stand
                        ' exactly two rows ahead on the king's file (difference 16).
                        Return 3008 - YBonde * 10 - Ant3
                    End If
                Next u

                ' Fixed row-6 patterns scored as a win with the same value as a three-move
                ' promotion, 2978.
                If YRad = 6 And Math.Abs(bbBrett.BrikkePlass(0, 13) - Bonde) = 1 And bbBrett.BrikkePlass(1, 13) - Bonde = 16 Then Return (2978)
                If YRad = 6 And bbBrett.BrikkePlass(0, 13) - Bonde = 8 Then Return (2978)
                If bbBrett.BrikkePlass(0, 13) = 46 And Bonde = 47 And bbBrett.BrikkePlass(1, 13) = 61 Then Return (2978)
                If bbBrett.BrikkePlass(0, 13) = 41 And Bonde = 40 And bbBrett.BrikkePlass(1, 13) = 58 Then Return (2978)
            Else 'Motstanderen har motrekkevidde
                ' Fixed king and pawn placements scored as undecided before any race is counted
                ' when the defender is to move.
                If bbBrett.BrikkePlass(1, 13) = 56 And Bonde = 41 And (bbBrett.BrikkePlass(0, 13) = 50 Or bbBrett.BrikkePlass(0, 13) = 58) Then GoTo LøserUt
                If bbBrett.BrikkePlass(1, 13) = 63 And Bonde = 46 And (bbBrett.BrikkePlass(0, 13) = 53 Or bbBrett.BrikkePlass(0, 13) = 61) Then GoTo LøserUt
                If bbBrett.BrikkePlass(0, 13) = 46 And Bonde = 47 And bbBrett.BrikkePlass(1, 13) = 61 Then GoTo LøserUt
                If bbBrett.BrikkePlass(0, 13) = 41 And Bonde = 40 And bbBrett.BrikkePlass(1, 13) = 58 Then GoTo LøserUt
                ' With the defender to move, each race needs one step more margin than in the
                ' branch above.
                If YBonde < RuteAvstand(bbBrett.BrikkePlass(1, 13), 55 + XBonde) - 1 Then
                    'Motstanderen har tid til å gå inn
                    Return -(3008 - YBonde * 10)
                End If
                'Hvordan stiller disse seg til rue igjenom. Bare et utrykk over tempo, og om han får mye tempo

                Ant = RuteAvstand(Bonde, bbBrett.BrikkePlass(0, 13))
                Ant2 = RuteAvstand(Bonde, bbBrett.BrikkePlass(1, 13))
                If RetnSEE(Bonde, bbBrett.BrikkePlass(1, 13)) = 6 Or RetnSEE(Bonde, bbBrett.BrikkePlass(1, 13)) = 8 Then Ant2 += 1
                If Ant - Ant2 > 0 Then GoTo LøserUt


                Trekk2Tabell(AleneBondeNøkkelFelt(0, Bonde), NøkkelFelt, AntTrekk)
                For u = 1 To AntTrekk
                    If (BImellom(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u)) And bbBrett.Brikker(0, 1)) = 0 Then
                        Ant3 = RuteAvstand(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u))
                    Else
                        Ant3 = RuteAvstand(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u)) + 1
                    End If

                    ' Same key-square race as above, but the defender's move costs the attacker
                    ' one tempo, hence the - 1.
                    If Ant3 < RuteAvstand(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u)) - 1 Then
                        'Kongen rekker å komme inn, han har nok tid til å gå
                        Return -(3008 - YBonde * 10 - Ant3)
                    ElseIf Ant3 = RuteAvstand(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u)) - 1 And XBonde <> 1 And XBonde <> 8 _
                    AndAlso (RuteAvstand(bbBrett.BrikkePlass(0, 13), Bonde + 8) < RuteAvstand(bbBrett.BrikkePlass(1, 13), Bonde + 8) - 1 _
                    Or bbBrett.BrikkePlass(1, 13) - bbBrett.BrikkePlass(0, 13) = 16) Then
                        Return -(3008 - YBonde * 10 - Ant3)
                    End If
                Next u
                ' Mirror of the fixed row-6 patterns, negative because the defender is to move.
                If YRad = 6 And Math.Abs(bbBrett.BrikkePlass(0, 13) - Bonde) = 1 _
                And bbBrett.BrikkePlass(1, 13) - bbBrett.BrikkePlass(0, 13) = 16 Then Return (-2978)
                If YRad = 6 And bbBrett.BrikkePlass(0, 13) - Bonde = 8 Then Return (-2978)
            End If

        Else 'Hvis han ikke har bondebrikke
            ' Mirror for side 1's pawn, which moves toward lower square numbers, so rows and
            ' offsets are reversed.
            Bonde = FinnRute(bbBrett.Brikker(1, 1))
            XBonde = Rute2X(Bonde)
            YRad = Rute2Y(Bonde)

            ' Row 7 is the double-step row here, so 5 moves; otherwise YRad - 1, so row 4 gives 3.
            If YRad = 7 Then
                YBonde = 5
            Else
                YBonde = YRad - 1
            End If

            If Rute2X(bbBrett.BrikkePlass(1, 13)) = XBonde And Rute2Y(bbBrett.BrikkePlass(1, 13)) < YRad Then YBonde += 1
            If bbBrett.Tur = 1 Then
                ' XBonde - 1 is the square in the first row on the pawn's file (0 to 7).
                If YBonde < RuteAvstand(bbBrett.BrikkePlass(0, 13), XBonde - 1) Then
                    Return 3008 - YBonde * 10
                End If
                Ant = RuteAvstand(Bonde, bbBrett.BrikkePlass(1, 13))
                Ant2 = RuteAvstand(Bonde, bbBrett.BrikkePlass(0, 13))
                If RetnSEE(Bonde, bbBrett.BrikkePlass(0, 13)) = 6 Or RetnSEE(Bonde, bbBrett.BrikkePlass(0, 13)) = 8 Then Ant2 += 1

                If Ant - Ant2 > 1 Then GoTo LøserUt

                Trekk2Tabell(AleneBondeNøkkelFelt(1, Bonde), NøkkelFelt, AntTrekk)
                For u = 1 To AntTrekk
                    If (BImellom(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u)) And bbBrett.Brikker(1, 1)) = 0 Then
                        Ant3 = RuteAvstand(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u))
                    Else
                        Ant3 = RuteAvstand(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u)) + 1
                    End If
                    If Ant3 < RuteAvstand(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u)) Then
                        Return 3008 - YBonde * 10 - Ant3
                    ElseIf Ant3 = RuteAvstand(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u)) And XBonde <> 1 And XBonde <> 8 _
                    AndAlso (RuteAvstand(bbBrett.BrikkePlass(1, 13), Bonde - 8) < RuteAvstand(bbBrett.BrikkePlass(0, 13), Bonde - 8) _
                    And bbBrett.BrikkePlass(1, 13) - bbBrett.BrikkePlass(0, 13) <> 16) Then
                        Return 3008 - YBonde * 10 - Ant3
                    End If
                Next u
                If YRad = 3 And Math.Abs(bbBrett.BrikkePlass(1, 13) - Bonde) = 1 And bbBrett.BrikkePlass(0, 13) - Bonde = (-16) Then Return (2978)
                If YRad = 3 And bbBrett.BrikkePlass(1, 13) - Bonde = (-8) Then Return (2978)
                If bbBrett.BrikkePlass(1, 13) = 17 And Bonde = 16 And bbBrett.BrikkePlass(0, 13) = 2 Then Return (2978)
                If bbBrett.BrikkePlass(1, 13) = 22 And Bonde = 23 And bbBrett.BrikkePlass(0, 13) = 5 Then Return (2978)
            Else
                If bbBrett.BrikkePlass(0, 13) = 0 And Bonde = 17 And (bbBrett.BrikkePlass(1, 13) = 2 Or bbBrett.BrikkePlass(1, 13) = 10) Then GoTo LøserUt
                If bbBrett.BrikkePlass(0, 13) = 7 And Bonde = 22 And (bbBrett.BrikkePlass(1, 13) = 5 Or bbBrett.BrikkePlass(1, 13) = 13) Then GoTo LøserUt
                If bbBrett.BrikkePlass(1, 13) = 17 And Bonde = 16 And bbBrett.BrikkePlass(0, 13) = 2 Then GoTo LøserUt
                If bbBrett.BrikkePlass(1, 13) = 22 And Bonde = 23 And bbBrett.BrikkePlass(0, 13) = 5 Then GoTo LøserUt
                If YBonde < RuteAvstand(bbBrett.BrikkePlass(0, 13), XBonde - 1) - 1 Then
                    Return -(3008 - YBonde * 10)
                End If
                Ant = RuteAvstand(Bonde, bbBrett.BrikkePlass(1, 13))
                Ant2 = RuteAvstand(Bonde, bbBrett.BrikkePlass(0, 13))
                If RetnSEE(Bonde, bbBrett.BrikkePlass(0, 13)) = 6 Or RetnSEE(Bonde, bbBrett.BrikkePlass(0, 13)) = 8 Then Ant2 += 1
                If Ant - Ant2 > 0 Then GoTo LøserUt


                Trekk2Tabell(AleneBondeNøkkelFelt(1, Bonde), NøkkelFelt, AntTrekk)
                For u = 1 To AntTrekk
                    If (BImellom(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u)) And bbBrett.Brikker(1, 1)) = 0 Then
                        Ant3 = RuteAvstand(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u))
                    Else
                        Ant3 = RuteAvstand(bbBrett.BrikkePlass(1, 13), NøkkelFelt(u)) + 1
                    End If
                    If Ant3 < RuteAvstand(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u)) - 1 Then
                        Return -(3008 - YBonde * 10 - Ant3)
                    ElseIf Ant3 = RuteAvstand(bbBrett.BrikkePlass(0, 13), NøkkelFelt(u)) - 1 And XBonde <> 1 And XBonde <> 8 _
                    AndAlso (RuteAvstand(bbBrett.BrikkePlass(1, 13), Bonde - 8) < RuteAvstand(bbBrett.BrikkePlass(0, 13), Bonde - 8) - 1 _
                    Or bbBrett.BrikkePlass(1, 13) - bbBrett.BrikkePlass(0, 13) = 16) Then
                        Return -(3008 - YBonde * 10 - Ant3)
                    End If
                Next u
                If YRad = 3 And Math.Abs(bbBrett.BrikkePlass(1, 13) - Bonde) = 1 And bbBrett.BrikkePlass(0, 13) - bbBrett.BrikkePlass(1, 13) = (-16) Then Return (-2978)
                If YRad = 3 And bbBrett.BrikkePlass(1, 13) - Bonde = (-8) Then Return (-2978)
            End If
        End If
' 0 means the race does not decide the game; callers treat it as not winning.
LøserUt:
        Return 0
    End Function

    ''' <summary>
    ''' Scale factor. It is 0.5 when the type-3 pieces of one side touch URuteFarge(0) squares and
    ''' the other side's do not, otherwise 1.
    ''' </summary>
    Function EnLøperHver(ByVal Farge As Byte) As Single
        If ((bbBrett.Brikker(0, 3) And URuteFarge(0)) <> 0) <> ((bbBrett.Brikker(1, 3) And URuteFarge(0)) <> 0) Then
            Return 0.5F
        Else
            Return 1
        End If
    End Function

    Function LøperOgBondeMotKongeH() As Double
        'Noen sjakkeknep
        Dim Løper, XLøper As Byte
        ' Only an edge-file piece of type 1 can give the reduced factor.
        Løper = FinnLedRute(bbBrett.Brikker(0, 1))
        XLøper = Rute2X(Løper)
        ' Factor 1 when RuteFarge of the type-3 square matches the colour this file needs: 0 for
        ' file 1, 1 for file 8.
        If XLøper = 1 Or XLøper = 8 Then
            Dim Konge As Byte
            Konge = FinnLedRute(bbBrett.Brikker(0, 3))
            If XLøper = 1 Then
                If RuteFarge(Konge) = 0 Then Return 1
            Else
                If RuteFarge(Konge) = 1 Then Return 1
            End If

            'Sjekk om bonde kan promoveres
            If BareEnBonde(0) = 0 Then
                ' The factor is 0.1 when BareEnBonde finds no forced promotion. EvalSlutt is
                ' cleared after the call because BareEnBonde itself sets it True.
                EvalSlutt = False
                Return 0.1
            Else
                EvalSlutt = False
                Return 1
            End If
        Else
            Return 1
        End If
    End Function

    Function LøperOgBondeMotKongeS() As Double
        'Noen sjakkeknep
        Dim Løper, XLøper As Byte
        Løper = FinnLedRute(bbBrett.Brikker(1, 1))
        XLøper = Rute2X(Løper)
        ' Mirror of LøperOgBondeMotKongeH for side 1, with the required RuteFarge values swapped.
        If XLøper = 1 Or XLøper = 8 Then
            Dim Konge As Byte
            Konge = FinnLedRute(bbBrett.Brikker(1, 3))
            If XLøper = 1 Then
                If RuteFarge(Konge) = 1 Then Return 1
            Else
                If RuteFarge(Konge) = 0 Then Return 1
            End If

            'Sjekk om bonde kan promoveres
            If BareEnBonde(1) = 0 Then
                EvalSlutt = False
                Return 0.1
            Else
                EvalSlutt = False
                Return 1
            End If
        Else
            Return 1
        End If
    End Function

    Function EtTårnHverEnBonde(ByVal Farge As Byte) As Double
        'Om det er et tårn mot en eller flere bønder eller omvendt. Som ikke om hverandre vil blokkere for hverandre
        Dim Tårn As Byte
        ' Brikker is a bitboard here, so > 0 means at least one type-1 piece exists on side 0.
        If bbBrett.Brikker(0, 1) > 0 Then 'Det motstanderen har bonde
            Tårn = FinnRute(bbBrett.Brikker(0, 1))
            ' A king more than one file away from that piece gives no reduction.
            If Math.Abs(Rute2X(bbBrett.BrikkePlass(1, 13)) - Rute2X(Tårn)) > 1 Then Return 1
            'Kongen stopper ikke bønden
            If Rute2Y(bbBrett.BrikkePlass(1, 13)) >= Rute2Y(Tårn) Then
                'Tårnet har tid til å blokkere ved vanlige trekk
                Return 0.1
            Else
                Return 1 'Tårnet stopper ikke bønden
            End If
        Else 'Motstanderen har tårn
            Tårn = FinnRute(bbBrett.Brikker(1, 1))
            If Math.Abs(Rute2X(bbBrett.BrikkePlass(0, 13)) - Rute2X(Tårn)) > 1 Then Return 1
            'Kongen stopper ikke bønden
            If Rute2Y(bbBrett.BrikkePlass(0, 13)) <= Rute2Y(Tårn) Then
                'Tårnet har tid til å blokkere ved vanlige trekk
                Return 0.1
            Else
                Return 1 'Tårnet stopper ikke bønden
            End If
        End If
    End Function

    Function BareBønder(ByVal Farge As Byte) As Integer
        'Sluttspillsevaluering for mye mer enn 1 bonde

        'Initiert det meste
        Dim MinVerdi, MaksVerdi As Integer
        Dim Ant, Ant2, Ant3, ActKol As Byte
        Dim Evaleringen As Integer = EnkelEval(Farge, True)
        Evaleringen += BrikkeEval(0, 7, bbBrett.BrikkePlass(0, 13)) - BrikkeEval(1, 7, bbBrett.BrikkePlass(1, 13)) 'Kongens verdi for sluttspill

        'Sett opp grunnlag for evaluering
        Evaleringen += KongeBonde()

        'Stoppe bønner som kan bli dronninger
        MaksVerdi = 8 'Setter bare i første omgang
        Dim bak As Integer = 0
        ' HFri is consumed bit by bit: each pass takes the highest index and clears it, so HFri is
        ' at most 1 afterwards. Ant2 first holds that piece index, then the move count.
        While HFri > 1
            Ant2 = LedRuteTabell(HFri)
            HFri = HFri And FjernLedTabell(Ant2) 'Gjort bonden gratis
            Ant = bbBrett.BrikkePlass(0, Ant2)
            ActKol = Rute2X(Ant)
            Ant3 = Rute2Y(Ant)

            If Ant3 = 2 Then
                Ant2 = 5
            Else
                Ant2 = 8 - Ant3
            End If

            If Rute2X(bbBrett.BrikkePlass(0, 13)) = ActKol And Rute2Y(bbBrett.BrikkePlass(0, 13)) > Ant3 Then Ant2 += 1
            ' With Farge 1 the side needs one step more margin, as in BareEnBonde.
            If Farge = 0 Then '' Han må være den som vinner for at det det er vunnet
                ' MaksVerdi becomes the rows left to promote of the fastest such passer. A passer
                ' on row 6 gives 2.
                If Ant2 < RuteAvstand(bbBrett.BrikkePlass(1, 13), 55 + ActKol) AndAlso 8 - Ant3 < MaksVerdi Then MaksVerdi = 8 - Ant3
            Else 'Vinner ikke hvis det er han's tur
                If Ant2 < RuteAvstand(bbBrett.BrikkePlass(1, 13), 55 + ActKol) - 1 AndAlso 8 - Ant3 < MaksVerdi Then MaksVerdi = 8 - Ant3
            End If

            ' Edge-file passers get 50 when the opponent has no pawns in the masked files and the
            ' own king is at least as close as the other king. They get 25 if the opponent still
            ' has a pawn in the mask just beyond.
            Select Case ActKol
                Case 1
                    If ((FullY(2) Or FullY(3) Or FullY(4)) And bbBrett.Brikker(1, 1)) = 0 _
                    And RuteAvstand(Ant, bbBrett.BrikkePlass(0, 13)) <= RuteAvstand(Ant, bbBrett.BrikkePlass(1, 13)) Then
                        If (FullY(5) And bbBrett.Brikker(1, 1)) = 0 Then
                            bak += 50
                        Else 'Ta vekk en bonde om han har en bonde foran
                            bak += 25
                        End If
                    End If
                Case 2
                    'Trengs og en maske for den en ruten foran
                    If ((FullY(1) Or FullY(3) Or FullY(4) Or FullY(5)) And bbBrett.Brikker(1, 1)) = 0 _
                    And RuteAvstand(Ant, bbBrett.BrikkePlass(0, 13)) <= RuteAvstand(Ant, bbBrett.BrikkePlass(1, 13)) Then
                        If (FullY(6) And bbBrett.Brikker(1, 1)) = 0 Then
                            bak += 50
                        Else 'Ta vekk en bonde om han har en bonde foran
                            bak += 25
                        End If
                    End If
                Case 7
                    If ((FullY(8) Or FullY(6) Or FullY(5) Or FullY(4)) And bbBrett.Brikker(1, 1)) = 0 _
                    And RuteAvstand(Ant, bbBrett.BrikkePlass(0, 13)) <= RuteAvstand(Ant, bbBrett.BrikkePlass(1, 13)) Then
                        If (FullY(3) And bbBrett.Brikker(1, 1)) = 0 Then
                            bak += 50
                        Else 'Ta vekk en bonde om han har en bonde foran
                            bak += 25
                        End If
                    End If
                Case 8
                    If ((FullY(7) Or FullY(6) Or FullY(5)) And bbBrett.Brikker(1, 1)) = 0 _
                    And RuteAvstand(Ant, bbBrett.BrikkePlass(0, 13)) <= RuteAvstand(Ant, bbBrett.BrikkePlass(1, 13)) Then
                        If (FullY(4) And bbBrett.Brikker(1, 1)) = 0 Then
                            bak += 50
                        Else 'Ta vekk en bonde om han har en bonde foran
                            bak += 25
                        End If
                    End If
            End Select
        End While
        ' The bonus is capped at 50 per side however many passers qualify.
        If bak > 50 Then bak = 50
        Evaleringen += bak

        bak = 0
        MinVerdi = 8
        ' Mirror for side 1; MinVerdi = Ant3 - 1 counts rows toward row 1.
        While SFri > 1
            Ant2 = LedRuteTabell(SFri)
            SFri = SFri And FjernLedTabell(Ant2) 'Gjort bonden gratis
            Ant = bbBrett.BrikkePlass(1, Ant2)
            ActKol = Rute2X(Ant)
            Ant3 = Rute2Y(Ant)

            If Ant3 = 7 Then
                Ant2 = 5
            Else
                Ant2 = Ant3 - 1
            End If

            If Rute2X(bbBrett.BrikkePlass(1, 13)) = ActKol And Rute2Y(bbBrett.BrikkePlass(1, 13)) < Ant3 Then Ant2 += 1
            If Farge = 1 Then '' Han må være den som vinner for at det det er vunnet
                If Ant2 < RuteAvstand(bbBrett.BrikkePlass(0, 13), ActKol - 1) AndAlso Ant3 - 1 < MinVerdi Then MinVerdi = Ant3 - 1
            Else 'Vinner ikke hvis det er han's tur
                If Ant2 < RuteAvstand(bbBrett.BrikkePlass(0, 13), ActKol - 1) - 1 AndAlso Ant3 - 1 < MinVerdi Then MinVerdi = Ant3 - 1
            End If

            Select Case ActKol
                Case 1
                    If ((FullY(2) Or FullY(3) Or FullY(4)) And bbBrett.Brikker(0, 1)) = 0 _
                    And RuteAvstand(Ant, bbBrett.BrikkePlass(1, 13)) <= RuteAvstand(Ant, bbBrett.BrikkePlass(0, 13)) Then
                        If (FullY(5) And bbBrett.Brikker(0, 1)) = 0 Then
                            bak += 50
                        Else 'Ta vekk en bonde om han har en bonde foran
                            bak += 25
                        End If
                    End If
                Case 2
                    'Trengs og en maske for den en ruten foran
                    If ((FullY(1) Or FullY(3) Or FullY(4) Or FullY(5)) And bbBrett.Brikker(0, 1)) = 0 _
                    And RuteAvstand(Ant, bbBrett.BrikkePlass(1, 13)) <= RuteAvstand(Ant, bbBrett.BrikkePlass(0, 13)) Then
                        If (FullY(6) And bbBrett.Brikker(0, 1)) = 0 Then
                            bak += 50
                        Else 'Ta vekk en bonde om han har en bonde foran
                            bak += 25
                        End If
                    End If
                Case 7
                    If ((FullY(8) Or FullY(6) Or FullY(5) Or FullY(4)) And bbBrett.Brikker(0, 1)) = 0 _
                    And RuteAvstand(Ant, bbBrett.BrikkePlass(1, 13)) <= RuteAvstand(Ant, bbBrett.BrikkePlass(0, 13)) Then
                        If (FullY(3) And bbBrett.Brikker(0, 1)) = 0 Then
                            bak += 50
                        Else 'Ta vekk en bonde om han har en bonde foran
                            bak += 25
                        End If
                    End If
                Case 8
                    If ((FullY(7) Or FullY(6) Or FullY(5)) And bbBrett.Brikker(0, 1)) = 0 _
                    And RuteAvstand(Ant, bbBrett.BrikkePlass(1, 13)) <= RuteAvstand(Ant, bbBrett.BrikkePlass(0, 13)) Then
                        If (FullY(4) And bbBrett.Brikker(0, 1)) = 0 Then
                            bak += 50
                        Else 'Ta vekk en bonde om han har en bonde foran
                            bak += 25
                        End If
                    End If
            End Select
        End While
        If bak > 50 Then bak = 50
        Evaleringen -= bak

        ' Only the side needing fewer rows can gain; equal values give neither side the 500.
        If MaksVerdi < MinVerdi Then 'Hvis vi ikke har tempo
            Dim FelterUtRekkevidde As ULong = 0
            ' Example: MaksVerdi 3 gives Full(2) Or Full(3). The 500 applies only if side 1 has no
            ' pawns there. With MaksVerdi below 2 the mask stays 0.
            For i = 2 To MaksVerdi
                FelterUtRekkevidde = FelterUtRekkevidde Or Full(i)
            Next i

            If (bbBrett.Brikker(1, 1) And FelterUtRekkevidde) = 0 Then Evaleringen += 500

        ElseIf MaksVerdi > MinVerdi Then
            Dim FelterUtRekkevidde As ULong = 0
            For i = 2 To MinVerdi
                ' Mirrored rows: MinVerdi 3 gives Full(7) Or Full(6).
                FelterUtRekkevidde = FelterUtRekkevidde Or Full(9 - i)
            Next i

            If (bbBrett.Brikker(0, 1) And FelterUtRekkevidde) = 0 Then Evaleringen -= 500

        End If

        ' 50 per pawn of difference: five against three adds 100.
        Dim AntBrikker As Short = bbBrett.AntBrikker(0, 1) - bbBrett.AntBrikker(1, 1)
        EvalSlutt = True
        Return (Evaleringen + 50 * AntBrikker)
    End Function

    ''' <summary>
    ''' The two branches are exact negations with the sides swapped. KongeiMidt counts double, and
    ''' distance to the type-4 piece counts once.
    ''' </summary>
    Function DronningMotTårn(ByVal Farge As Byte) As Integer
        'NB Ikke evaluering, men dirkete sluttspill
        EvalSlutt = True
        If bbBrett.AntBrikker(0, 4) = 1 Then
            Return -250 + KongeiMidt(bbBrett.BrikkePlass(0, 13)) * 2 - RuteAvstand(bbBrett.BrikkePlass(0, 13), FinnLedRute(bbBrett.Brikker(0, 4)))
        Else
            Return 250 - KongeiMidt(bbBrett.BrikkePlass(1, 13)) * 2 + RuteAvstand(bbBrett.BrikkePlass(1, 13), FinnLedRute(bbBrett.Brikker(1, 4)))
        End If
    End Function

    Function LettMotBønder(ByVal Farge As Byte) As Integer
        'Begynt sluttspill for sluttspill
        'Slutt når alle bonder er ute eller det er framgang
        'Alle andre brikker enn bonder er utvekslet

        Dim Evaleringen As Integer = EnkelEval(Farge, True)
        Evaleringen += BrikkeEval(0, 7, bbBrett.BrikkePlass(0, 13)) - BrikkeEval(1, 7, bbBrett.BrikkePlass(1, 13)) 'Kongens verdi for sluttspill

        'Sett opp grunnlag for evaluering
        Evaleringen += KongeBonde()

        ' Only one side's LettMotBønderFradrag is applied: side 1's count when side 0 has no
        ' pawns, otherwise side 0's.
        If bbBrett.AntBrikker(0, 1) = 0 Then
            Evaleringen -= LettMotBønderFradrag(bbBrett.AntBrikker(1, 1))
        Else
            Evaleringen += LettMotBønderFradrag(bbBrett.AntBrikker(0, 1))
        End If

        EvalSlutt = True
        Return Evaleringen
    End Function
End Module
