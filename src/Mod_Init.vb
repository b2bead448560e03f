Friend Module Mod_Init
    Public HashSize As ULong
    Public Const LitenHash As Long = 100000
    Public Const BondeHash As Long = 100000

    Public ZBrikke(1, 16, 6, 64) As ULong ' Farge, brikkenummer, brikketype og rute
    Public ZRokade(1, 4) As ULong ' Farge og rokadetype
    Public ZRokert(1, 4) As ULong ' Farge og rokadetype
    Public ZPessent(8) As ULong ' Rute
    Public ZFarge(1) As ULong ' Farge( 0 for hvit, 1 for svart)
    ''' <summary>
    ''' HashSize is still 0 when these fields are created, so each of these arrays starts with one
    ''' element.
    ''' </summary>
    Public TranspTabell(HashSize) As TranspTabellType
    Public TranspTabell2(HashSize) As TranspTabellType
    Public SpilteTrekk(LitenHash) As SpilteTrekkType
    Public BondeStillinger(BondeHash) As BondeHashType
    Public AnalyserteTrekk(HashSize) As ULong

    ' Mulig konge: (x, y)
    Public MuligK(2, 8) As Integer

    Public ÅpnBok(10000) As String
    Public Bok(1, 10000) As String
    Public AktivBok As Byte
    Public VisAnalyse As Boolean

    Public gRandom As Integer

    Public RetnStop(8, 63) As Boolean   ' Om brikka stopper ved kanten i en retning.
    Public RetnSEE(64, 64) As Byte  ' Retningen mellom to ruter. 0 er ingen.
    Public RetnFlytt(8) As Short
    ''' <summary>
    ''' Holds the squares strictly between two squares on one line, endpoints excluded. The value is
    ''' 0 for pairs not on a line.
    ''' </summary>
    Public BImellom(64, 64) As ULong
    Public RuteFarge(63) As Byte
    Public URuteFarge(1) As ULong

    Public Sub InitierBondeTabeller()
        Dim En As ULong = 1

        ' BondeTabellHSkrå() As ULong
        ' Tabell over mulig Bondeflytt skrått forover (hvit)

        For se As Byte = 0 To 63
            If se > 55 Then ' Kanten    
                BondeTabellHSkrå(se) = 0
            ElseIf se Mod 8 = 0 Then
                ' On column 1 only +9 applies, since +7 would wrap to column 8 of the same rank.
                ' Example: se 8 gives bit 17.
                BondeTabellHSkrå(se) = En << (se + 9)
            ElseIf se Mod 8 = 7 Then
                ' On column 8 only +7 applies, since +9 would wrap past the edge.
                BondeTabellHSkrå(se) = En << (se + 7)
            Else
                BondeTabellHSkrå(se) = En << (se + 7) Or En << (se + 9)
            End If
        Next se

        ' BondeTabellSSkrå() As ULong
        ' Tabell over mulig Bondeflytt skrått forover (svart)

        For se As Byte = 0 To 63
            If se < 8 Then ' Kanten    
                BondeTabellSSkrå(se) = 0
            ElseIf se Mod 8 = 0 Then
                ' On column 1 only -7 applies, since -9 would wrap to column 8.
                BondeTabellSSkrå(se) = En << (se - 7)
            ElseIf se Mod 8 = 7 Then
                BondeTabellSSkrå(se) = En << (se - 9)
            Else
                BondeTabellSSkrå(se) = En << (se - 7) Or En << (se - 9)
            End If
        Next se

        ' BondeTabellHRett1() As ULong
        ' Tabell over mulig Bondeflytt ett felt rett forover (hvit)

        For se As Byte = 0 To 63
            If se < 8 Then
                BondeTabellHRett1(se) = 0
            ElseIf se > 55 Then
                BondeTabellHRett1(se) = 0
            Else
                BondeTabellHRett1(se) = En << (se + 8)
            End If
        Next se

        ' BondeTabellSRett1() As ULong
        ' Tabell over mulig Bondeflytt ett felt rett forover (svart)

        For se As Byte = 0 To 63
            If se < 8 Then
                BondeTabellSRett1(se) = 0
            ElseIf se > 55 Then
                BondeTabellSRett1(se) = 0
            Else
                BondeTabellSRett1(se) = En << (se - 8)
            End If
        Next se

        ' BondeTabellHRett2() As ULong
        ' Tabell over mulig Bondeflytt to felt rett forover (hvit)

        For se As Byte = 0 To 63
            If se < 8 Then
                BondeTabellHRett2(se) = 0
            ElseIf se > 15 Then
                BondeTabellHRett2(se) = 0
            Else
                ' Only squares 8 to 15 get the two-square move.
                BondeTabellHRett2(se) = En << (se + 16)
            End If
        Next se

        ' BondeTabellSRett2() As ULong
        ' Tabell over mulig Bondeflytt to felt rett forover (svart)

        For se As Byte = 0 To 63
            If se < 48 Then
                BondeTabellSRett2(se) = 0
            ElseIf se > 55 Then
                BondeTabellSRett2(se) = 0
            Else
                ' Only squares 48 to 55 get the two-square move.
                BondeTabellSRett2(se) = En << (se - 16)
            End If
        Next se
    End Sub

    Public Sub InitierSpringerTabell()
        ' SpringerTabell() As ULong
        ' Tabell for mulig springerflytt (hest).
        '
        ' Mulig springer: (x,y)

        ' Mulige Springerflytt
        MuligS(1, 1) = 1 : MuligS(2, 1) = 2
        MuligS(1, 2) = 2 : MuligS(2, 2) = 1
        MuligS(1, 3) = 2 : MuligS(2, 3) = -1
        MuligS(1, 4) = 1 : MuligS(2, 4) = -2
        MuligS(1, 5) = -1 : MuligS(2, 5) = -2
        MuligS(1, 6) = -2 : MuligS(2, 6) = -1
        MuligS(1, 7) = -2 : MuligS(2, 7) = 1
        MuligS(1, 8) = -1 : MuligS(2, 8) = 2

        Dim En As ULong = 1

        ' De forskjellige brikkebevegelsene.
        Dim xx As Short, bx As Short, by As Short
        For b As Short = 0 To 63
            bx = Rute2X(b) : by = Rute2Y(b)
            SpringerTabell(b) = 0
            For i As Short = 1 To 8
                If Med(bx + MuligS(1, i), by + MuligS(2, i)) Then
                    ' The index is rebuilt as 8*(y-1)+(x-1) from 1-based coordinates. Med has
                    ' already dropped off-board targets, so the shift stays in 0 to 63. Example:
                    ' square 0 reaches 10 and 17.
                    xx = 8 * (by + MuligS(2, i) - 1) + bx + MuligS(1, i) - 1
                    SpringerTabell(b) = SpringerTabell(b) Or En << xx
                End If
            Next i
        Next b
    End Sub

    Public Sub InitierKongeFlyttTabell()
        ' Mulige Kongeflytt
        ' Mulig konge: (x,y)

        MuligK(1, 1) = 0 : MuligK(2, 1) = 1
        MuligK(1, 2) = 1 : MuligK(2, 2) = 1
        MuligK(1, 3) = 1 : MuligK(2, 3) = 0
        MuligK(1, 4) = 1 : MuligK(2, 4) = -1
        MuligK(1, 5) = 0 : MuligK(2, 5) = -1
        MuligK(1, 6) = -1 : MuligK(2, 6) = -1
        MuligK(1, 7) = -1 : MuligK(2, 7) = 0
        MuligK(1, 8) = -1 : MuligK(2, 8) = 1

        Dim En As ULong = 1

        ' De forskjellige brikkebevegelsene.
        Dim XX As Short, BX As Short, BY As Short

        For Brett As Short = 0 To 63
            BX = Rute2X(Brett)
            BY = Rute2Y(Brett)

            KongeFlyttTabell(Brett) = 0
            For i As Short = 1 To 8
                If Med(BX + MuligK(1, i), BY + MuligK(2, i)) Then
                    XX = 8 * (BY + MuligK(2, i) - 1) + BX + MuligK(1, i) - 1
                    KongeFlyttTabell(Brett) = KongeFlyttTabell(Brett) Or En << XX
                End If
            Next i
        Next Brett

        ' Slot 64 holds an empty set, so a lookup with 64 yields no squares.
        KongeFlyttTabell(64) = 0
    End Sub

    Public Sub InitierRadTabell()
        ' Tabell for radbevegelse av tårn og dronning.
        Dim En As ULong = 1

        Dim Felt1 As Byte
        Dim Felt2 As Byte
        Dim RuteTabell As ULong
        Dim FeltBit As ULong

        For Brett As Integer = 0 To 7
            For Exist As Integer = 0 To 63
                'Nærmeste Felt til venstre
                Dim RR As Integer = Brett - 1
                Felt1 = 0
                Dim Tom As Boolean = False
                ' Scans left from the neighbour square to the first set bit. With none found,
                ' Felt1 stays 0, the edge. The blocker square itself stays in the set. Example:
                ' Brett 3 with Exist 1 gives indices 1, 2, 4, 5, 6 and 7.
                While Not Tom And RR > 0
                    ' Exist holds the six inner squares of the line. Bit k stands for the square
                    ' with 0-based index k+1. The two end squares are left out because a piece
                    ' there blocks nothing further along.
                    If Exist And (En << RR - 1) Then
                        Felt1 = RR
                        Tom = True
                    End If
                    RR -= 1
                End While

                'Nærmeste Felt til høyre
                Felt2 = 7
                Tom = False
                RR = Brett + 1

                While Not Tom And RR < 7
                    If Exist And (En << RR - 1) Then
                        Felt2 = RR
                        Tom = True
                    End If
                    RR += 1
                End While

                RuteTabell = 0
                For RR = Felt1 To Felt2
                    If RR <> Brett Then
                        FeltBit = En << RR
                        RuteTabell += FeltBit
                    End If
                Next RR
                RadTabell(Brett, Exist) = RuteTabell
            Next Exist
        Next Brett

        For Brett As Integer = 1 To 7
            For Flytt As Integer = 0 To 7
                For Exist As Integer = 0 To 63
                    ' Copies the rank-0 sets to every other rank by shifting 8 per rank, so the
                    ' loop above must already have filled indices 0 to 7.
                    RadTabell(Brett * 8 + Flytt, Exist) = RadTabell(Flytt, Exist) << Brett * 8
                Next Exist
            Next Flytt
        Next Brett
    End Sub

    Public Sub InitierKolTabell()
        Dim En As ULong = 1

        Dim Felt1 As Byte
        Dim Felt2 As Byte
        Dim RuteTabell As ULong
        Dim FeltBit As ULong

        For Brett As Integer = 0 To 7
            For Exist As Integer = 0 To 63
                'Nærmeste Felt til venstre
                Felt1 = 0
                Dim RR As Integer = Brett - 1
                Dim Tom As Boolean = False
                While Not Tom And RR > 0
                    If Exist And (En << RR - 1) Then
                        Felt1 = RR
                        Tom = True
                    End If
                    RR -= 1
                End While

                'Nærmeste Felt til høyre
                Felt2 = 7
                Tom = False
                RR = Brett + 1
                While Not Tom And RR < 7
                    If Exist And (En << RR - 1) Then
                        Felt2 = RR
                        Tom = True
                    End If
                    RR += 1
                End While

                RuteTabell = 0
                For RR = Felt1 To Felt2
                    If RR <> Brett Then
                        FeltBit = En << RR * 8
                        RuteTabell += FeltBit
                    End If
                Next RR
                ' Sets are built only at Brett*8, the first square of each rank, stepping 8 per
                ' square along the file. Here Exist bit k stands for rank index k+1.
                KolTabell(Brett * 8, Exist) = RuteTabell
            Next Exist
        Next Brett

        For Brett As Integer = 0 To 7

            For Flytt As Integer = 1 To 7
                For Exist As Integer = 0 To 63
                    ' Shifting by Flytt moves a file-0 set to file Flytt. The loop starts at 1
                    ' because file 0 is filled above.
                    KolTabell(Brett * 8 + Flytt, Exist) = KolTabell(Brett * 8, Exist) << Flytt
                Next Exist

            Next Flytt


        Next Brett
    End Sub

    Public Sub InitierDiag1Tabell()
        Dim En As ULong = 1

        Dim Felt1 As Byte
        Dim Felt2 As Byte
        Dim Hinder1 As Byte
        Dim Hinder2 As Byte
        Dim RuteTabell As ULong
        Dim FeltBit As ULong

        Dim RX As Byte
        Dim BY As Byte
        Dim RR As Integer

        For Brett As Integer = 0 To 63
            For Exist As Integer = 0 To 63
                RX = Rute2X(Brett)
                BY = Rute2Y(Brett)

                ' Diagonalens endepunkter
                If RX <= (9 - BY) Then
                    Felt1 = 1
                    Felt2 = RX + BY - 1
                Else
                    Felt2 = 8
                    Felt1 = RX - (8 - BY)
                End If

                'Nærmeste Felt til venstre
                RR = RX - 2
                Hinder1 = 0
                Dim Tom As Boolean = False
                While Not Tom And RR > 0
                    ' As in the rank table, Exist bit k marks the square in column x = k+2. A
                    ' blocker beyond a diagonal end never narrows Felt1 or Felt2, so one bit
                    ' layout serves diagonals of every length.
                    If Exist And (En << RR - 1) Then
                        Hinder1 = RR
                        Tom = True
                    End If
                    RR -= 1
                End While
                If Hinder1 + 1 > Felt1 Then Felt1 = Hinder1 + 1

                'Nærmeste Felt til høyre
                Hinder2 = 9
                Tom = False
                RR = RX
                While Not Tom And RR < 7
                    If Exist And (En << RR - 1) Then
                        Hinder2 = RR + 1
                        Tom = True
                    End If
                    RR += 1
                End While
                If Hinder2 < Felt2 Then Felt2 = Hinder2

                RuteTabell = 0
                For RR = Felt1 To Felt2
                    If RR <> RX Then
                        ' Each column moved changes the index by 7, upward when RR lies left of
                        ' RX.
                        FeltBit = En << Brett + 7 * (RX - RR)
                        RuteTabell += FeltBit
                    End If
                Next RR
                Diag1Tabell(Brett, Exist) = RuteTabell
            Next Exist
        Next Brett
    End Sub

    Public Sub InitierDiag2Tabell()
        Dim En As ULong = 1

        Dim Felt1 As Byte
        Dim Felt2 As Byte
        Dim Hinder1 As Byte
        Dim Hinder2 As Byte
        Dim RuteTabell As ULong
        Dim FeltBit As ULong

        Dim RX As Byte
        Dim BY As Byte
        Dim RR As Integer

        For Brett As Integer = 0 To 63
            For Exist As Integer = 0 To 63
                RX = Rute2X(Brett)
                BY = Rute2Y(Brett)

                ' Diagonalens endepunkter
                If RX < BY Then
                    Felt1 = 1
                    Felt2 = RX + (8 - BY)
                Else
                    Felt2 = 8
                    Felt1 = RX - (BY - 1)
                End If

                'Nærmeste Felt til venstre
                RR = RX - 2
                Hinder1 = 0
                Dim Tom As Boolean = False
                While Not Tom And RR > 0
                    If Exist And (En << RR - 1) Then
                        Hinder1 = RR + 1
                        Tom = True
                    End If
                    RR -= 1
                End While
                ' Hinder1 already holds the blocker's x here, not x-1 as in InitierDiag1Tabell, so
                ' Felt1 becomes that x.
                If Hinder1 + 1 > Felt1 Then Felt1 = Hinder1

                'Nærmeste Felt til høyre
                Hinder2 = 9
                Tom = False
                RR = RX
                While Not Tom And RR < 7
                    If Exist And (En << RR - 1) Then
                        Hinder2 = RR + 1
                        Tom = True
                    End If
                    RR += 1
                End While
                If Hinder2 < Felt2 Then Felt2 = Hinder2

                RuteTabell = 0
                For RR = Felt1 To Felt2
                    If RR <> RX Then
                        FeltBit = En << Brett + 9 * (RR - RX)
                        RuteTabell += FeltBit
                    End If
                Next RR
                Diag2Tabell(Brett, Exist) = RuteTabell
            Next Exist
        Next Brett
    End Sub

    Public Sub InitierSnuddSisteLinje()
        Dim RR As Integer
        For Exist As Byte = 0 To 63

            RR = 0
            ' Ruta eksiterer i linje 1
            If (Exist And 1) <> 0 Then RR += 32

            ' Ruta eksiterer i linje 2
            If (Exist And 2) <> 0 Then RR += 16

            ' Ruta eksiterer i linje 3
            If (Exist And 4) <> 0 Then RR += 8

            ' Ruta eksiterer i linje 4
            If (Exist And 8) <> 0 Then RR += 4

            ' Ruta eksiterer i linje 5
            If (Exist And 16) <> 0 Then RR += 2

            ' Ruta eksiterer i linje 6
            If (Exist And 32) <> 0 Then RR += 1
            ' Reverses the order of the six bits, bit 0 to bit 5 and so on. Example: 1 gives 32,
            ' and 6 gives 24.
            SnuddSisteLinje(Exist) = RR
        Next Exist
    End Sub

    Public Sub InitierMask()
        ' For Maskene 90grader, Diag1, Dia2
        For B As Byte = 0 To 7

            For A As Byte = 0 To 7
                ' Transposes: index B*8+A maps to A*8+B, swapping rank and file.
                Mask90(B * 8 + A) = 8 * A + B
                ' Works out to 9A + 8B, wrapped once at 64. The raw value is at most 119, so one
                ' subtraction keeps it in 0 to 63. Example: B 7, A 1 gives 65, then 1.
                MaskDiag1(B * 8 + A) = 8 * A + A + 8 * B
                ' Works out to 7A + 7 - 8B + 64. The largest raw value is 120 at A 7, B 0, and the
                ' one subtraction brings it to 56.
                MaskDiag2(B * 8 + A) = 8 * A + (7 - A) + 8 * (8 - B)

                If MaskDiag1(B * 8 + A) > 63 Then MaskDiag1(B * 8 + A) -= 64
                If MaskDiag2(B * 8 + A) > 63 Then MaskDiag2(B * 8 + A) -= 64

            Next A
        Next B


    End Sub

    Public Sub InitierSkiftTabeller()
        ' Initieringsrutine for Skift-tabellene.

        For B As Byte = 0 To 7

            For A As Byte = 0 To 7
                ' 8*B+1 is the index of the second square of rank B. For B 2 it is 17.
                RadSkift(B * 8 + A) = 8 * B + 1
                KolSkift(B * 8 + A) = 8 * A + 1


            Next A

        Next B

        For B As Byte = 0 To 63
            ' Uses MaskDiag1 and MaskDiag2, so InitierMask must run first. It rounds down to a
            ' multiple of 8 and adds 1, so 19 gives 17.
            Diag1Skift(B) = MaskDiag1(B) - (MaskDiag1(B) Mod 8) + 1
            Diag2Skift(B) = MaskDiag2(B) - (MaskDiag2(B) Mod 8) + 1
        Next B
        For xx As Byte = 0 To 63
            If Rute2X(xx) + Rute2Y(xx) > 9 Then
                ' Ruta ligger over hoveddiagonalen
                AndDiag1(xx) = 127 - (2 ^ (7 - ((9 - Rute2X(xx)) + (9 - Rute2Y(xx)) - 1)) - 1)
                AndDiag1(xx) = AndDiag1(xx) And 63
            Else
                ' Ruta ligger på eller under hoveddiagonalen
                AndDiag1(xx) = 2 ^ (Rute2X(xx) + Rute2Y(xx) - 2) - 1
                AndDiag1(xx) = AndDiag1(xx) And 63
            End If
        Next xx


    End Sub

    Public Sub InitierAvstandsTabeller()
        Dim RX1 As Short, RY1 As Short, RX2 As Short, RY2 As Short
        Dim F1 As Short, F2 As Short
        For R1 As Short = 0 To 63
            For R2 As Short = 0 To 63
                RX1 = Rute2X(R1) : RY1 = Rute2Y(R1)
                RX2 = Rute2X(R2) : RY2 = Rute2Y(R2)
                ' King distance is the larger of the rank and file differences. Squares (1,1) and
                ' (4,2) give 3.
                RuteAvstand(R1, R2) = CByte(Math.Max(Math.Abs(RY2 - RY1), Math.Abs(RX2 - RX1)))
            Next R2
            ' Relies on RX1 and RY1 set for R1 inside the R2 loop. F1 and F2 are king distances to
            ' the nearer lower and upper corner. Example: x 3, y 2 gives 2 and 6, so HjørneAvstand
            ' is 2.
            F1 = Math.Min(Math.Max(Math.Abs(RY1 - 1), Math.Abs(RX1 - 1)), Math.Max(Math.Abs(RY1 - 1), Math.Abs(RX1 - 8)))
            F2 = Math.Min(Math.Max(Math.Abs(RY1 - 8), Math.Abs(RX1 - 1)), Math.Max(Math.Abs(RY1 - 8), Math.Abs(RX1 - 8)))

            HjørneAvstand(R1) = CByte(Math.Min(F1, F2))
            ' This is 0 on an edge file and 3 on the two centre files.
            KantXAvstand(R1) = CByte(Math.Min(8 - RX1, RX1 - 1))
            KantYAvstand(R1) = CByte(Math.Min(8 - RY1, RY1 - 1))
        Next R1
    End Sub

    Public Sub InitierZTabeller()
        Dim c As Integer, b As Integer, a As Integer, loopx As Integer, sum As ULong
        Dim Skift As ULong = 16
        Dim Eksponent As ULong = 15
        Dim Grunntall As ULong = 2
        ' Without an argument Randomize seeds from the system timer. The keys therefore differ on
        ' every run, and hash values cannot be kept between runs.
        Randomize()

        For c = 0 To 1 ' Farge
            For b = 1 To 16 ' Brikkenummer
                For a = 1 To 6 ' Brikketype
                    ' Runs to 64, so index 64 also gets a key.
                    For loopx = 0 To 64
                        ' CLng rounds each Rnd() * 2^15 term to 0..32768. The four terms are ORed
                        ' in at bits 0, 16, 32 and 47.
                        sum = CLng(Rnd() * (Grunntall ^ Eksponent)) Or (CLng(Rnd() * (Grunntall ^ Eksponent)) << Skift) Or _
                              (CLng(Rnd() * (Grunntall ^ Eksponent)) << 32) Or _
                              (CLng(Rnd() * (Grunntall ^ Eksponent)) << 47)
                        ZBrikke(c, b, a, loopx) = sum
                    Next loopx
                Next a

            Next b

            For loopx = 0 To 1
                For b = 0 To 4 ' Rokade type
                    sum = CLng(Rnd() * (Grunntall ^ Eksponent)) Or (CLng(Rnd() * (Grunntall ^ Eksponent)) << Skift) Or _
                          (CLng(Rnd() * (Grunntall ^ Eksponent)) << 32) Or _
                          (CLng(Rnd() * (Grunntall ^ Eksponent)) << 47)
                    ZRokade(loopx, b) = sum

                    sum = CLng(Rnd() * (Grunntall ^ Eksponent)) Or (CLng(Rnd() * (Grunntall ^ Eksponent)) << Skift) Or _
                          (CLng(Rnd() * (Grunntall ^ Eksponent)) << 32) Or _
                          (CLng(Rnd() * (Grunntall ^ Eksponent)) << 47)
                    ZRokert(loopx, b) = sum
                Next b

                For b = 0 To 8
                    sum = CLng(Rnd() * (Grunntall ^ Eksponent)) Or (CLng(Rnd() * (Grunntall ^ Eksponent)) << Skift) Or _
                          (CLng(Rnd() * (Grunntall ^ Eksponent)) << 32) Or _
                          (CLng(Rnd() * (Grunntall ^ Eksponent)) << 47)
                    ZPessent(b) = sum
                Next b
            Next loopx


            sum = CLng(Rnd() * (Grunntall ^ Eksponent)) Or (CLng(Rnd() * (Grunntall ^ Eksponent)) << Skift) Or _
                  (CLng(Rnd() * (Grunntall ^ Eksponent)) << 32) Or _
                  (CLng(Rnd() * (Grunntall ^ Eksponent)) << 47)
            ZFarge(c) = sum
        Next c

    End Sub

    Public Sub LesÅpningsBok()
        Dim FilNavn As String = "Openings.txt"
        ' The path is relative to the working directory. A missing file throws
        ' FileNotFoundException.
        Dim Temp As String = My.Computer.FileSystem.ReadAllText(FilNavn)

        Dim Len1 As Long = Len(Temp)
        Dim LinjeNr As Long = 1

        ' Text is appended to existing entries, so this expects ÅpnBok to be empty. A second call
        ' would double every line.
        For I As Long = 1 To Len1

            ' Splits only on carriage returns, so with CRLF line ends each line after the first
            ' keeps a leading line feed. Lines start at index 1. A character after the 10000th
            ' carriage return indexes past ÅpnBok and throws.
            If Mid(Temp, I, 1) = vbCr Then
                LinjeNr += 1
            Else
                ÅpnBok(LinjeNr) &= Mid(Temp, I, 1)
            End If

        Next I

        For I As Long = 1 To 10000
            Bok(0, I) = ÅpnBok(I)
        Next I

        ' Selects book 0, the copy just filled.
        AktivBok = 0

    End Sub

    Public Sub InitierRetnSEE()
        Dim rx1 As Byte, rx2 As Byte, ry1 As Byte, ry2 As Byte
        ' For alle ruter
        For R1 As Byte = 0 To 63
            ' For alle ruter man kan gå til
            For R2 As Byte = 0 To 63
                ' X,Y til ruta man står på og ruta man skal til
                rx1 = Rute2X(R1)
                ry1 = Rute2Y(R1)
                rx2 = Rute2X(R2)
                ry2 = Rute2Y(R2)

                ' For verdiene 1 til 8
                If rx2 = rx1 Then
                    ' Brikka står i samme kolonne
                    If ry2 < ry1 Then
                        RetnSEE(R1, R2) = 1
                    Else
                        ' A square paired with itself lands here as code 2, and BImellom then
                        ' gives it an empty set.
                        RetnSEE(R1, R2) = 2

                    End If
                ElseIf ry2 = ry1 Then
                    ' Brikka står i samme rad
                    If rx2 < rx1 Then
                        RetnSEE(R1, R2) = 3
                    Else
                        RetnSEE(R1, R2) = 4
                    End If
                ElseIf rx2 < rx1 Then
                    ' Ligger til venstre
                    If ry2 < ry1 Then
                        If rx1 - rx2 = ry1 - ry2 Then
                            ' A pair only gets a code when both offsets match. Other squares in
                            ' the quadrant get 0.
                            RetnSEE(R1, R2) = 5
                        Else
                            RetnSEE(R1, R2) = 0
                        End If
                    ElseIf rx1 - rx2 = ry2 - ry1 Then
                        RetnSEE(R1, R2) = 6
                    Else
                        RetnSEE(R1, R2) = 0
                    End If
                ElseIf ry2 < ry1 Then
                    ' Ligger til høyre.
                    If rx2 - rx1 = ry1 - ry2 Then
                        RetnSEE(R1, R2) = 7
                    Else
                        RetnSEE(R1, R2) = 0
                    End If
                ElseIf rx2 - rx1 = ry2 - ry1 Then
                    RetnSEE(R1, R2) = 8
                Else
                    RetnSEE(R1, R2) = 0
                End If
            Next R2
        Next R1
    End Sub

    Public Sub InitierRetnStop()
        Dim X As Byte, Y As Byte

        ' Setter brikka stopp om den er ved kanten.
        For R As Byte = 0 To 63
            X = Rute2X(R)
            Y = Rute2Y(R)

            ' Står på venstre kant
            If X = 1 Then
                ' A flag means one step of RetnFlytt in that direction would leave the board or
                ' wrap to the far edge. From column 1, the steps -1, +7 and -9 all wrap.
                RetnStop(4, R) = True
                RetnStop(7, R) = True
                RetnStop(8, R) = True
            End If

            ' Står på høyre kant
            If X = 8 Then
                ' From column 8, the steps +1, +9 and -7 wrap.
                RetnStop(3, R) = True
                RetnStop(5, R) = True
                RetnStop(6, R) = True
            End If

            ' Står på øverste kant
            If Y = 1 Then
                RetnStop(2, R) = True
                RetnStop(6, R) = True
                RetnStop(8, R) = True
            End If

            ' Står på nederste kant
            If Y = 8 Then
                RetnStop(1, R) = True
                RetnStop(5, R) = True
                RetnStop(7, R) = True
            End If
        Next R

        ' Ruta dette flytter til. (Enten for Tårn, Løper eller Dronning.)
        RetnFlytt(1) = 8 ' Opp ett hakk
        RetnFlytt(2) = -8 ' Ned ett hakk
        RetnFlytt(3) = 1 ' Høyre ett hakk
        RetnFlytt(4) = -1 ' Venstre ett hakk
        RetnFlytt(5) = 9 ' Rett opp mot høyre
        RetnFlytt(6) = -7 ' Rett ned mot venstre
        RetnFlytt(7) = 7 ' Rett opp mot venstre
        RetnFlytt(8) = -9 ' Rett ned mot høyre

    End Sub

    Public Sub InitierBImellom()
        Dim Min1 As Byte ' Laveste felt.
        Dim Maks1 As Byte ' Høyeste felt.
        Dim Current As Integer

        ' For alle ruter
        For R1 As Byte = 0 To 64
            ' For alle ruter man kan gå til
            For R2 As Byte = 0 To 64

                ' Needs InitierRetnSEE to have run first. Index 64 gets no direction there, so
                ' every pair with 64 stays 0.
                If RetnSEE(R1, R2) = 0 Then
                    BImellom(R1, R2) = 0
                Else
                    If R1 < R2 Then
                        Min1 = R1
                        Maks1 = R2
                    Else
                        Min1 = R2
                        Maks1 = R1
                    End If

                    BImellom(R1, R2) = 0

                    ' R1 and R2 are ordered by index first. From the lower index the higher one
                    ' always lies up or to the right, so only codes 2, 4, 6 and 8 occur, with
                    ' steps 8, 1, 7 and 9. Endpoints are excluded. Example: squares 0 and 27 give
                    ' bits 9 and 18.
                    Select Case RetnSEE(Min1, Maks1)
                        Case 2
                            ' Ruta ligger i samme kolonne
                            Current = Min1 + 8
                            While Current < Maks1
                                BImellom(R1, R2) = BImellom(R1, R2) Or En << Current
                                Current += 8
                            End While
                        Case 4
                            ' Ligger i samme rad
                            Current = Min1 + 1
                            While Current < Maks1
                                BImellom(R1, R2) = BImellom(R1, R2) Or En << Current
                                Current += 1
                            End While
                        Case 6
                            ' Ruta ligger i diagonal 1, over til venstre.
                            Current = Min1 + 7
                            While Current < Maks1
                                BImellom(R1, R2) = BImellom(R1, R2) Or En << Current
                                Current += 7
                            End While
                        Case 8
                            ' Ruta ligger i diagonal 2, over til høyre.
                            Current = Min1 + 9
                            While Current < Maks1
                                BImellom(R1, R2) = BImellom(R1, R2) Or En << Current
                                Current += 9
                            End While
                    End Select
                End If
            Next R2
        Next R1
    End Sub

    Public Sub InitierRuteFarge()
        Dim X As Byte, Y As Byte

        URuteFarge(0) = 0
        URuteFarge(1) = 0

        For R As Byte = 0 To 63
            X = Rute2X(R) : Y = Rute2Y(R)

            ' Square 0 at (1,1) gets colour 1 and square 1 gets 0. URuteFarge holds the same split
            ' as two bitboards.
            If X Mod 2 = Y Mod 2 Then
                RuteFarge(R) = 1
                URuteFarge(1) = URuteFarge(1) Or En << R
            Else
                RuteFarge(R) = 0
                URuteFarge(0) = URuteFarge(0) Or En << R
            End If

        Next R
    End Sub

    Public Function Med(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Returnerer sann hvis x og y er på brettet.
        If x > 0 And x < 9 And y > 0 And y < 9 Then
            Med = True
        Else
            Med = False
        End If
    End Function

    ''' <summary>
    ''' One hash entry. Type 1 is an exact value, 2 an upper bound and 3 a lower bound; Trekk is
    ''' the move number it was written at.
    ''' </summary>
    Public Structure TranspTabellType
        Public Zobrist As ULong
        Public Dybde As Short
        Public Fra As Byte
        Public Til As Byte
        Public Trekk As Byte
        Public Type As Byte
        Public Verdi As Integer
    End Structure

    ''' <summary>
    ''' A position played in the game and how many times it has stood on the board.
    ''' </summary>
    Public Structure SpilteTrekkType
        Public Zobrist As ULong
        Public Ant As Integer
    End Structure

    ''' <summary>
    ''' The pawn score of one pawn structure, with its passed pawns for each side.
    ''' </summary>
    Public Structure BondeHashType
        Public Zobrist As ULong
        Public Verdi As Integer
        Public HFri As Integer
        Public SFri As Integer
    End Structure
End Module
