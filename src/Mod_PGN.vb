''' <summary>
''' Converts a move given as from and to squares into algebraic chess notation. Trekk2PGN checks the
''' move with LovligTrekk and takes the piece letter from Type2Char. When several pieces of the same
''' type can reach the target, it adds the file, the rank or the full from-square. It then plays the
''' move on the shared bbBrett, counts the opponent's successful replies to choose "+" or "#", and
''' takes the move back with FlyttTilbake2. Errors come back as the words "Ulovlig" or "Feil"
''' instead of notation.
''' </summary>
Module Mod_PGN

    Function Trekk2PGN(ByVal Fra As Byte, ByVal Til As Byte) As String
        Dim lFlytt, lSvarFlytt As UFlyttType
        Dim FraFarge, FraBrikkeNr, TilFarge, FraBrikkeType As Byte
        Dim AntTreff As Byte
        Dim Temp(16) As Short
        Dim Teller As Byte
        Dim i, j, k As Byte
        Dim TilRute As Byte
        Dim Notasjon As String
        BeregnAlleBrikker()
        ' Only a pair found in the side-to-move tables is converted; anything else returns
        ' "Ulovlig" before any move is played.
        If LovligTrekk(bbBrett, Fra, Til) = False Then
            Trekk2PGN = "Ulovlig"
            Exit Function
        End If
        FraFarge = bbBrett.RuteFarge(Fra)
        TilFarge = bbBrett.RuteFarge(Til)
        FraBrikkeNr = bbBrett.RuteBrikkeNr(Fra)
        FraBrikkeType = bbBrett.BrikkeType(FraFarge, FraBrikkeNr)
        ' A pawn that changes file captures, also en passant onto an empty square.
        If FraBrikkeType = 1 And Rute2X(Fra) <> Rute2X(Til) Then TilFarge = ByttFarge(FraFarge)
        ' Temp is filled from index 1 with the squares of the mover's pieces of this colour and
        ' type, and Teller holds their count. The number of them that can legally reach Til
        ' decides how much disambiguation is needed: exactly one means none.
        Trekk2Tabell(bbBrett.Brikker(FraFarge, FraBrikkeType), Temp, Teller)
        'Finner antall lovlige felt
        AntTreff = 0
        For i = 1 To Teller
            If LovligTrekk(bbBrett, Temp(i), Til) = True Then
                AntTreff += 1
            End If
        Next i
        If AntTreff = 0 Then
            Notasjon = "Feil"
        ElseIf AntTreff = 1 Then 'Bonde, spring, dronning, konge, Tårn
            ' Colour 2 on the target is written without "x". Any other colour, including the enemy
            ' colour forced above for a diagonal pawn move, is written as a capture.
            If TilFarge = 2 Then
                If FraBrikkeType = 6 Then 'Konge
                    ' A king moving a distance of 2 is written as castling: O-O toward a higher
                    ' square number, O-O-O toward a lower one.
                    If RuteAvstand(Fra, Til) = 2 And Til > Fra Then
                        Notasjon = "O-O"
                    ElseIf RuteAvstand(Fra, Til) = 2 And Til < Fra Then
                        Notasjon = "O-O-O"
                    Else
                        Notasjon = Type2Char(FraBrikkeType) & LCase(Rute2S(Til))
                    End If
                Else
                    Notasjon = Type2Char(FraBrikkeType) & LCase(Rute2S(Til))
                End If
            Else
                If FraBrikkeType = 1 Then 'Bonde
                    ' A pawn capture starts with its own file letter, so e4 taking on d5 gives
                    ' "exd5".
                    Notasjon = LCase(Left$(Rute2S(Fra), 1)) & "x" & LCase(Rute2S(Til))
                Else
                    Notasjon = Type2Char(FraBrikkeType) & "x" & LCase(Rute2S(Til))
                End If
            End If
        Else
            ' Keeps only the pieces selected by FullY for Fra's X coordinate. With rooks on a1 and
            ' h1 both reaching d1, the first count is 2. This filter leaves just a1, so the result
            ' is "Rad1".
            Trekk2Tabell(bbBrett.Brikker(FraFarge, FraBrikkeType) And FullY(Rute2X(Fra)), Temp, Teller)
            'Finner antall lovlige felt
            AntTreff = 0
            For i = 1 To Teller
                If LovligTrekk(bbBrett, Temp(i), Til) = True Then
                    AntTreff += 1
                End If
            Next i
            If AntTreff = 0 Then
                Notasjon = "Feil"
            ElseIf AntTreff = 1 Then
                If TilFarge = 2 Then
                    Notasjon = Type2Char(FraBrikkeType) & LCase(Left$(Rute2S(Fra), 1)) & LCase(Rute2S(Til))
                Else
                    If FraBrikkeType = 1 Then
                        Notasjon = LCase(Left$(Rute2S(Fra), 1)) & "x" & LCase(Rute2S(Til))
                    Else
                        Notasjon = Type2Char(FraBrikkeType) & LCase(Left$(Rute2S(Fra), 1)) & "x" & LCase(Rute2S(Til))
                    End If
                End If
            Else
                ' Keeps only the pieces selected by Full for Fra's rank. With rooks on a1 and a5
                ' both reaching a3, the file filter still counts 2. This one leaves a1, so the
                ' digit gives "R1a3".
                Trekk2Tabell(bbBrett.Brikker(FraFarge, FraBrikkeType) And Full(Rute2Y(Fra)), Temp, Teller)
                'Finner antall lovlige felt
                AntTreff = 0
                For i = 1 To Teller
                    If LovligTrekk(bbBrett, Temp(i), Til) = True Then
                        AntTreff += 1
                    End If
                Next i
                If AntTreff = 0 Then
                    Notasjon = "Feil"
                ElseIf AntTreff = 1 Then
                    If TilFarge = 2 Then
                        Notasjon = Type2Char(FraBrikkeType) & Mid$(Rute2S(Fra), 2, 1) & LCase(Rute2S(Til))
                    Else
                        Notasjon = Type2Char(FraBrikkeType) & Mid$(Rute2S(Fra), 2, 1) & "x" & LCase(Rute2S(Til))
                    End If
                Else
                    ' When neither the file nor the rank alone singles out Fra, the whole
                    ' from-square is written, for example "Qa1b2".
                    If TilFarge = 2 Then
                        Notasjon = Type2Char(FraBrikkeType) & LCase(Rute2S(Fra)) & LCase(Rute2S(Til))
                    Else
                        Notasjon = Type2Char(FraBrikkeType) & LCase(Rute2S(Fra)) & "x" & LCase(Rute2S(Til))
                    End If
                End If
            End If
        End If
        ' Any pawn arriving on rank 1 or 8 gets "=Q"; no other promotion piece is ever written.
        If FraBrikkeType = 1 And (Rute2Y(Til) = 1 Or Rute2Y(Til) = 8) Then
            Notasjon &= "=Q"
        End If
        BeregnAlleBrikker()
        ' Play the move on the board; lFlytt keeps what is needed to undo it.
        Flytt2(Fra, Til, lFlytt)
        BeregnAlleBrikker()
        'Teller antall lovlige trekk for motstander etter utført trekk
        AntTreff = 0
        ' bbBrett.Tur now names the replying side. Each listed target of its 16 piece slots is
        ' tried with Flytt2, counted when that returns True, and taken back, so AntTreff ends as
        ' the number of successful replies.
        For i = 1 To 16
            For k = 1 To bbBrett.AntTrekk(bbBrett.Tur, i)
                j = bbBrett.BrikkePlass(bbBrett.Tur, i)
                TilRute = bbBrett.LovligTabell(bbBrett.Tur, i).Tabell(k)
                ' BeregnAlleBrikker runs before every trial, after the previous trial's
                ' FlyttTilbake2.
                BeregnAlleBrikker()
                If Flytt2(j, TilRute, lSvarFlytt) = True Then
                    AntTreff += 1
                End If
                FlyttTilbake2(lSvarFlytt)
            Next k
        Next i
        ' No successful reply while in check gives "#". No reply without check, or replies without
        ' check, add nothing.
        If AntTreff = 0 Then
            If ErSjakk(bbBrett.Tur, bbBrett) Then
                Notasjon = Notasjon & "#"
            End If
        Else
            If ErSjakk(bbBrett.Tur, bbBrett) Then
                Notasjon = Notasjon & "+"
            End If
        End If
        ' The tested move is taken back before returning, so producing notation does not advance
        ' the game.
        FlyttTilbake2(lFlytt)
        Trekk2PGN = Notasjon
    End Function

    ''' <summary>
    ''' Maps piece types 1 to 6 to their letters; a pawn gets an empty string and any other value
    ''' gives "Feil".
    ''' </summary>
    Function Type2Char(ByVal BrikkeType As Byte) As String
        Select Case BrikkeType
            Case 1
                Type2Char = ""
            Case 2
                Type2Char = "N"
            Case 3
                Type2Char = "B"
            Case 4
                Type2Char = "R"
            Case 5
                Type2Char = "Q"
            Case 6
                Type2Char = "K"
            Case Else
                Type2Char = "Feil"
        End Select
    End Function

End Module
