''' <summary>
''' Keeps a chess position as 64-bit bitboards in the global bbBrett and updates it in place as
''' moves are made and taken back. InitierbbBrett sets the start position and the lookup tables,
''' then BeregnAlleBrikker fills each piece's target, touched and attacked masks through the
''' per-type Oppdater routines, which read rank, file and diagonal lines from rotated occupancy
''' boards. Flytt2 passes a move to Flytt, or to the knight-only FlyttHSpringer/FlyttSSpringer.
''' These update bitboards, square arrays, scores and Zobrist hashes, store undo data in a
''' UFlyttType, return whether the mover's king is safe, and set bbBrett.Sjakk for the opponent.
''' FlyttTilbake2 must get that same UFlyttType while Tur still shows the side to move after the
''' move. Helpers turn masks into square lists and counts, and convert squares to text.
''' </summary>
Module Mod_BitBoard
    ''' <summary>
    ''' The board the routines here read and change: colour index 0 is White and 1 is Black, and a
    ''' square number 0..63 is also its bit number, with square 0 printed as A1 by Rute2S.
    ''' </summary>
    Public bbBrett As bbBrettType
    ''' <summary>
    ''' InitierbbBrett fills entry 2^k with k for k = 0..15 and leaves every other entry 0, so
    ''' FinnRute gives a correct index only for a value with a single bit set.
    ''' </summary>
    Public RuteTabell(65535) As Short
    ''' <summary>
    ''' Entry n holds the index of the highest set bit of n, the floor of log2: entry 40 (binary
    ''' 101000) holds 5. Entry 0 holds 0, the same as entry 1.
    ''' </summary>
    Public LedRuteTabell(65535) As Short
    Public lTabell() As Short

    ''' <summary>
    ''' Entry t is 2^t - 1, the mask of all bits below bit t; ANDing with it clears bit t and
    ''' everything above, which the scan loops use to drop the highest square just found.
    ''' </summary>
    Public FjernLedTabell(63) As ULong
    ''' <summary>
    ''' Full(r) has the eight bits of rank r (1..8) set, so Full(5) covers bits 32..39 and Full(8)
    ''' bits 56..63; Blank(r) is its complement, and index 0 is not filled.
    ''' </summary>
    Public Blank(8) As ULong
    Public Full(8) As ULong
    ''' <summary>
    ''' FullY(f) has the eight bits of file f (1..8) set, e.g. FullY(1) = bits 0, 8, ..., 56;
    ''' entries 0 and 9 are empty, so a neighbour-file index one past either edge reads no squares.
    ''' </summary>
    Public FullY(9) As ULong

    ''' <summary>
    ''' All 64 bits set. IkkeHvit and IkkeSort are this XOR one side's union, i.e. the squares
    ''' without a piece of that colour; they are recomputed after each change of Brikker(c, 0)
    ''' because knight, king and slider targets are masked with them.
    ''' </summary>
    Public FulltBrett As ULong
    Public IkkeHvit As ULong
    Public IkkeSort As ULong
    ''' <summary>
    ''' 1-based file and rank of each square: square 12 gives X = 5 and Y = 2.
    ''' </summary>
    Public Rute2X(63) As Short
    Public Rute2Y(63) As Short
    ''' <summary>
    ''' Swaps 0 and 1 by lookup, so ByttFarge(Tur) is the other side.
    ''' </summary>
    Public ByttFarge(1) As Short
    ''' <summary>
    ''' PessentTabell(0, f) is the rank-5 square of file f (bit 31 + f) and PessentTabell(1, f) the
    ''' rank-4 square (bit 23 + f); column 0 is empty, so an en passant file of 0 matches nothing.
    ''' </summary>
    Public PessentTabell(1, 8) As ULong
    ''' <summary>
    ''' Indexed by square. The pawn code reads HSkrå as the diagonal squares a White pawn there
    ''' attacks, SSkrå as those of a Black pawn, and the Rett1/Rett2 tables as the one- and two-step
    ''' forward squares.
    ''' </summary>
    Public BondeTabellHSkrå(63) As ULong
    Public BondeTabellSSkrå(63) As ULong
    Public BondeTabellHRett1(63) As ULong
    Public BondeTabellSRett1(63) As ULong
    Public BondeTabellHRett2(63) As ULong
    Public BondeTabellSRett2(63) As ULong
    ''' <summary>
    ''' Squares a knight on the index square reaches, read without regard to occupancy.
    ''' </summary>
    Public SpringerTabell(63) As ULong

    ''' <summary>
    ''' Indexed by (square, 6-bit occupancy of one line): each gives the squares a slider on the
    ''' square reaches along the rank, the file or a diagonal. Blockers of either colour are part of
    ''' the result, since callers strip their own pieces afterwards with IkkeHvit or IkkeSort.
    ''' </summary>
    Public RadTabell(63, 63) As ULong
    Public KolTabell(63, 63) As ULong
    Public Diag1Tabell(63, 63) As ULong
    Public Diag2Tabell(63, 63) As ULong

    ''' <summary>
    ''' Squares one king step from the index square, read without regard to occupancy.
    ''' </summary>
    Public KongeFlyttTabell(64) As ULong
    ''' <summary>
    ''' Per-square shift that brings the square's line down to the low bits: of the plain occupancy
    ''' for ranks, of Brikker90 for files, of BrikkerDiag1/BrikkerDiag2 for diagonals. After the
    ''' shift the callers keep 6 bits with &amp;H3F to index the line tables.
    ''' </summary>
    Public RadSkift(63) As Byte
    Public KolSkift(63) As Byte
    Public Diag1Skift(63) As Byte
    Public Diag2Skift(63) As Byte

    ''' <summary>
    ''' Bit position of each square inside Brikker90, BrikkerDiag1 and BrikkerDiag2; a piece that
    ''' appears or vanishes on a square toggles En &lt;&lt; Mask…(square) in all three, as the move
    ''' routines do.
    ''' </summary>
    Public Mask90(63) As Byte
    Public MaskDiag1(63) As Byte
    Public MaskDiag2(63) As Byte

    Public AndDiag1(63) As Integer
    Public AndDiag2(63) As Integer

    Public InitFEN As String
    ''' <summary>
    ''' Castling squares per colour: column 1 holds 4, 5, 6 (60..62 for Black), 2 holds 2, 3, 4, 3
    ''' holds the squares 5, 6 the king code needs empty for the move to 6, and 4 holds 2, 3, to
    ''' which the king code adds square 1 (57).
    ''' </summary>
    Public RokadeTabell(1, 4) As ULong
    ''' <summary>
    ''' Remaps a 6-bit Diag2 occupancy index; each Diag2Tabell lookup passes its index through this
    ''' array first.
    ''' </summary>
    Public SnuddSisteLinje(63) As Integer
    ''' <summary>
    ''' Piece-square value by colour, type and square; Flytt adds the value at the new square and
    ''' subtracts the old one, into TilleggsBPoeng for pawns and TilleggsPoeng for the rest.
    ''' </summary>
    Public BrikkeEval(1, 7, 63) As Integer
    Public RuteAvstand(63, 63) As Byte
    Public HjørneAvstand(63) As Byte
    Public KantXAvstand(63) As Byte
    Public KantYAvstand(63) As Byte
    ''' <summary>
    ''' Material per type, index 0 for no piece. One side's start total is 8 * 100 + 2 * 320 + 2 *
    ''' 330 + 2 * 525 + 975 + 15000 = 19125, the value put into Poeng at start.
    ''' </summary>
    Public BrikkePoeng(6) As Integer
    Public xTeller As Long
    Public MaskinSpill(1) As Boolean
    ''' <summary>
    ''' ULong constants so that expressions like En &lt;&lt; 40 shift in 64 bits; with an Integer 1
    ''' the shift count would be masked to 0..31 and high squares could not be reached.
    ''' </summary>
    Public Null As ULong
    Public En As ULong
    Public UTo As ULong
    Public Tre As ULong
    Public Fire As ULong
    Public Åtte As ULong
    Public Tretten As ULong

    ''' <summary>
    ''' Sets bbBrett to the start position, builds the tables, then computes every piece's masks.
    ''' Order matters: InitierMask before the rotated boards are filled, the Diag tables before any
    ''' slider lookup, IkkeHvit/IkkeSort before BeregnAlleBrikker, which runs last.
    ''' </summary>
    Public Sub InitierbbBrett()
        ReDim bbBrett.Brikker(1, 6)
        ' Lovlig, Berørte, Truer and AntTrekk are indexed by colour and piece number 1..16; index
        ' 0 stays unused.
        ReDim bbBrett.Lovlig(1, 16)
        ReDim bbBrett.Berørte(1, 16)
        ReDim bbBrett.Truer(1, 16)
        ReDim bbBrett.RuteFarge(63)
        ReDim bbBrett.RuteBrikkeNr(63)
        ReDim bbBrett.Rokade(1)
        ReDim bbBrett.Rokert(1)
        ReDim bbBrett.AntTrekk(1, 16)
        ReDim bbBrett.AntBrikker(1, 5)
        ReDim bbBrett.LovligTabell(1, 16)
        ReDim bbBrett.Poeng(1)
        ReDim bbBrett.TilleggsPoeng(1)
        ReDim bbBrett.TilleggsBPoeng(1)

        Null = 0
        En = 1
        UTo = 2
        Tre = 3
        Fire = 4
        Åtte = 8
        Tretten = 13

        Dim FarXTeller As Short
        Dim BrikkeNrTeller As Short
        Dim RuteTeller As Long
        ' All piece numbers 1..16 start in play: BrikkerIgjen(c, k) = k and 16 per side, the lists
        ' BeregnAlleBrikker walks. Each move table gets slots 0..28; Trekk2Tabell writes from slot
        ' 1, leaving room for 28 squares, one more than the 27 a queen can reach.
        For FarXTeller = 0 To 1
            For BrikkeNrTeller = 1 To 16
                ReDim bbBrett.LovligTabell(FarXTeller, BrikkeNrTeller).Tabell(28)
                BrikkerIgjen(FarXTeller, BrikkeNrTeller) = BrikkeNrTeller
            Next BrikkeNrTeller
            AntBrikkerIgjen(FarXTeller) = 16
        Next FarXTeller

        ' Counts by type 1..5 (pawn to queen); the king is not counted, and the array stops at
        ' index 5.
        bbBrett.AntBrikker(0, 1) = 8
        bbBrett.AntBrikker(1, 1) = 8
        For FarXTeller = 2 To 4
            bbBrett.AntBrikker(0, FarXTeller) = 2
            bbBrett.AntBrikker(1, FarXTeller) = 2
        Next FarXTeller
        bbBrett.AntBrikker(0, 5) = 1
        bbBrett.AntBrikker(1, 5) = 1

        ' Start state: no moves made, no halfmove count, White to move, no check.
        bbBrett.Trekk = 0
        bbBrett.Trekk50 = 0
        bbBrett.Tur = 0 ‘Hvit 0, Sort 1
        bbBrett.Sjakk = False
        bbBrett.Rokade(0) = 3 ‘Rokaderett først i rekka kongefløy, deretter i rekka dronningfløy
        bbBrett.Rokade(1) = 3
        bbBrett.Rokert(0) = 0 ‘Rokert først i rekka kongefløy, deretter i rekka dronningfløy
        bbBrett.Rokert(1) = 0

        ' Start bitboards: times 256 (2^8) puts 255 on rank 2, bits 8..15; times 2^48 on rank 7
        ' and times 2^56 on rank 8. The low bytes 66 = bits 1 and 6, 36 = bits 2 and 5, 129 = bits
        ' 0 and 7, 8 = bit 3 and 16 = bit 4 are types 2 to 6.
        bbBrett.Brikker(0, 1) = CULng(255) * 256
        bbBrett.Brikker(1, 1) = CULng(255) * 281474976710656
        bbBrett.Brikker(0, 2) = 66
        bbBrett.Brikker(1, 2) = CULng(66) * 72057594037927936
        bbBrett.Brikker(0, 3) = 36
        bbBrett.Brikker(1, 3) = CULng(36) * 72057594037927936
        bbBrett.Brikker(0, 4) = 129
        bbBrett.Brikker(1, 4) = CULng(129) * 72057594037927936
        bbBrett.Brikker(0, 5) = 8
        bbBrett.Brikker(1, 5) = CULng(8) * 72057594037927936
        bbBrett.Brikker(0, 6) = 16
        bbBrett.Brikker(1, 6) = CULng(16) * 72057594037927936
        ' Type 0 is each side's union of its six type boards; the move routines keep it in step
        ' with them.
        bbBrett.Brikker(0, 0) = bbBrett.Brikker(0, 1) Or bbBrett.Brikker(0, 2) Or bbBrett.Brikker(0, 3) Or bbBrett.Brikker(0, 4) Or bbBrett.Brikker(0, 5) Or bbBrett.Brikker(0, 6)
        bbBrett.Brikker(1, 0) = bbBrett.Brikker(1, 1) Or bbBrett.Brikker(1, 2) Or bbBrett.Brikker(1, 3) Or bbBrett.Brikker(1, 4) Or bbBrett.Brikker(1, 5) Or bbBrett.Brikker(1, 6)

        ReDim bbBrett.BrikkePlass(0, 16)
        ReDim bbBrett.BrikkePlass(1, 16)
        ReDim bbBrett.BrikkeType(0, 16)
        ReDim bbBrett.BrikkeType(1, 16)

        ' Piece numbers 1..8 are the pawns, on square number + 7 for White (8..15) and number + 47
        ' for Black (48..55).
        For BrikkeNrTeller = 1 To 8
            bbBrett.BrikkePlass(0, BrikkeNrTeller) = 7 + BrikkeNrTeller
            bbBrett.BrikkePlass(1, BrikkeNrTeller) = 47 + BrikkeNrTeller
            bbBrett.BrikkeType(0, BrikkeNrTeller) = 1
            bbBrett.BrikkeType(1, BrikkeNrTeller) = 1
        Next BrikkeNrTeller

        ' Numbers 9..16 stand on square number - 9 for White and number + 47 for Black: 9 and 16
        ' rooks, 10 and 15 knights, 11 and 14 bishops, 12 queen, 13 king. Flytt depends on 9, 16
        ' and 13 for castling rights and castle moves.
        bbBrett.BrikkePlass(0, 10) = 1
        bbBrett.BrikkePlass(0, 15) = 6
        bbBrett.BrikkePlass(1, 10) = 57
        bbBrett.BrikkePlass(1, 15) = 62
        bbBrett.BrikkeType(0, 10) = 2
        bbBrett.BrikkeType(0, 15) = 2
        bbBrett.BrikkeType(1, 10) = 2
        bbBrett.BrikkeType(1, 15) = 2

        bbBrett.BrikkePlass(0, 11) = 2
        bbBrett.BrikkePlass(0, 14) = 5
        bbBrett.BrikkePlass(1, 11) = 58
        bbBrett.BrikkePlass(1, 14) = 61
        bbBrett.BrikkeType(0, 11) = 3
        bbBrett.BrikkeType(0, 14) = 3
        bbBrett.BrikkeType(1, 11) = 3
        bbBrett.BrikkeType(1, 14) = 3

        bbBrett.BrikkePlass(0, 9) = 0
        bbBrett.BrikkePlass(0, 16) = 7
        bbBrett.BrikkePlass(1, 9) = 56
        bbBrett.BrikkePlass(1, 16) = 63
        bbBrett.BrikkeType(0, 9) = 4
        bbBrett.BrikkeType(0, 16) = 4
        bbBrett.BrikkeType(1, 9) = 4
        bbBrett.BrikkeType(1, 16) = 4

        bbBrett.BrikkePlass(0, 12) = 3
        bbBrett.BrikkePlass(1, 12) = 59
        bbBrett.BrikkeType(0, 12) = 5
        bbBrett.BrikkeType(1, 12) = 5

        bbBrett.BrikkePlass(0, 13) = 4
        bbBrett.BrikkePlass(1, 13) = 60
        bbBrett.BrikkeType(0, 13) = 6
        bbBrett.BrikkeType(1, 13) = 6

        ReDim bbBrett.RuteFarge(63)
        ReDim bbBrett.RuteBrikkeNr(63)
        ' RuteFarge 2 marks an empty square and RuteBrikkeNr 0 no piece; the loop after this
        ' writes colour and number for the 32 pieces from BrikkePlass.
        For BrikkeNrTeller = 0 To 63
            bbBrett.RuteFarge(BrikkeNrTeller) = 2
            bbBrett.RuteBrikkeNr(BrikkeNrTeller) = 0
        Next BrikkeNrTeller

        For FarXTeller = 0 To 1
            For BrikkeNrTeller = 1 To 16
                bbBrett.RuteFarge(bbBrett.BrikkePlass(FarXTeller, BrikkeNrTeller)) = FarXTeller
                bbBrett.RuteBrikkeNr(bbBrett.BrikkePlass(FarXTeller, BrikkeNrTeller)) = BrikkeNrTeller
            Next BrikkeNrTeller
        Next FarXTeller

        ByttFarge(0) = 1
        ByttFarge(1) = 0

        ' Built bit by bit with En << n so the shifts stay 64-bit.
        FulltBrett = 0
        En = 1
        For BrikkeNrTeller = 0 To 63
            FulltBrett = FulltBrett Or En << BrikkeNrTeller
        Next BrikkeNrTeller

        BrikkePoeng(0) = 0
        BrikkePoeng(1) = 100
        BrikkePoeng(2) = 320
        BrikkePoeng(3) = 330
        BrikkePoeng(4) = 525
        BrikkePoeng(5) = 975
        BrikkePoeng(6) = 15000

        ' Material per side is the 19125 sum shown at BrikkePoeng; the positional sums start at 0.
        bbBrett.Poeng(0) = 19125
        bbBrett.Poeng(1) = 19125
        bbBrett.TilleggsPoeng(0) = 0
        bbBrett.TilleggsPoeng(1) = 0
        bbBrett.TilleggsBPoeng(0) = 0
        bbBrett.TilleggsBPoeng(1) = 0

        ' 2 ^ gives a Double that is converted to ULong, exact for these powers: file 1 gives bit
        ' 32 (A5) in White's row and bit 24 (A4) in Black's.
        For BrikkeNrTeller = 1 To 8
            PessentTabell(0, BrikkeNrTeller) = 2 ^ (31 + BrikkeNrTeller)
            PessentTabell(1, BrikkeNrTeller) = 2 ^ (23 + BrikkeNrTeller)
        Next BrikkeNrTeller
        PessentTabell(0, 0) = 0
        PessentTabell(1, 0) = 0

        RokadeTabell(0, 1) = En << 4 Or En << 5 Or En << 6 ‘Hvit kort
        RokadeTabell(0, 2) = En << 2 Or En << 3 Or En << 4 ‘Hvit lang
        RokadeTabell(1, 1) = En << 60 Or En << 61 Or En << 62 ‘Sort kort
        RokadeTabell(1, 2) = En << 58 Or En << 59 Or En << 60 ‘Sort lang
        RokadeTabell(0, 3) = En << 5 Or En << 6 ‘hvit kort passer
        RokadeTabell(0, 4) = En << 2 Or En << 3 ‘hvit lang passer
        RokadeTabell(1, 3) = En << 61 Or En << 62 ‘sort kort passer
        RokadeTabell(1, 4) = En << 58 Or En << 59

        ' Full(r) is the sum of 2^((r - 1) * 8 + k) for k = 0..7: rank 2 gives 256 + 512 + ... +
        ' 32768 = 65280.
        For BrikkeNrTeller = 1 To 8
            Full(BrikkeNrTeller) = 0
            For FarXTeller = 0 To 7
                Full(BrikkeNrTeller) = Full(BrikkeNrTeller) + (2 ^ ((BrikkeNrTeller - 1) * 8 + FarXTeller))
            Next FarXTeller
            Blank(BrikkeNrTeller) = Not Full(BrikkeNrTeller)
        Next BrikkeNrTeller

        For BrikkeNrTeller = 1 To 8
            FullY(BrikkeNrTeller) = 0
            For FarXTeller = 1 To 8
                FullY(BrikkeNrTeller) = FullY(BrikkeNrTeller) Or En << ((FarXTeller - 1) * 8 + BrikkeNrTeller - 1)
            Next FarXTeller
        Next BrikkeNrTeller
        FullY(0) = 0
        FullY(9) = 0

        ' Same arithmetic as Rute2S: subtracting X - 1 makes the numerator a multiple of 8, so the
        ' division is exact; square 63 gives X = 8, Y = (63 + 1 - 8) / 8 + 1 = 8.
        For BrikkeNrTeller = 0 To 63
            Rute2X(BrikkeNrTeller) = (BrikkeNrTeller Mod 8) + 1
            Rute2Y(BrikkeNrTeller) = (BrikkeNrTeller + 1 - Rute2X(BrikkeNrTeller)) / 8 + 1
        Next BrikkeNrTeller

        ' Cleared first because only powers of two get an index below.
        For RuteTeller = 0 To 65535
            RuteTabell(RuteTeller) = 0
        Next RuteTeller

        ' Floor of Log(n)/Log(2) is the highest set bit: 40 gives 5.32, so 5. Entry 0 is set on
        ' its own because Log(0) is minus infinity.
        For RuteTeller = 65535 To 1 Step -1
            LedRuteTabell(RuteTeller) = Math.Floor(Math.Log(RuteTeller) / Math.Log(2))
        Next RuteTeller
        LedRuteTabell(0) = 0

        ' Entry 2^(k - 1) gets k - 1 for k = 1..16: entry 1024 holds 10.
        For BrikkeNrTeller = 1 To 16
            RuteTabell(2 ^ (BrikkeNrTeller - 1)) = BrikkeNrTeller - 1
        Next BrikkeNrTeller

        ' 2^t - 1 per square: t = 3 gives 7, bits 0..2. For t = 63 the Double 2^63 still converts
        ' exactly to ULong before 1 is subtracted.
        For FarXTeller = 0 To 63
            FjernLedTabell(FarXTeller) = 2 ^ (FarXTeller)
            FjernLedTabell(FarXTeller) = FjernLedTabell(FarXTeller) - 1
        Next FarXTeller

        ' InitierMask runs before the loop further down that reads Mask90, MaskDiag1 and MaskDiag2
        ' to fill the rotated boards.
        InitierMask()
        InitierSkiftTabeller()
        InitierSnuddSisteLinje()
        ' The rotated boards are rebuilt from RuteFarge, so they start at 0 and get one bit per
        ' occupied square.
        bbBrett.Brikker90 = 0
        bbBrett.BrikkerDiag1 = 0
        bbBrett.BrikkerDiag2 = 0

        InitierDiag1Tabell()
        InitierDiag2Tabell()

        ' Each occupied square sets its bit in all three rotated boards at the position its mask
        ' entry gives.
        For FarXTeller = 0 To 63
            If Not bbBrett.RuteFarge(FarXTeller) = 2 Then
                bbBrett.Brikker90 = bbBrett.Brikker90 Or (En << Mask90(FarXTeller))
                bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Or (En << MaskDiag1(FarXTeller))
                bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Or (En << MaskDiag2(FarXTeller))
            End If
        Next FarXTeller

        InitierRuteFarge()

        InitierBondeTabeller()
        InitierSpringerTabell()

        InitierKongeFlyttTabell()

        InitierRadTabell()
        InitierKolTabell()

        InitierAvstandsTabeller()

        InitierRetnStop()
        InitierRetnSEE()
        InitierBImellom()
        InitierEval()
        ' Zobrist takes each piece's key by colour, number, type and square, pawns 1..8 and pieces
        ' 9..16 alike, then each side's castling rights and done castle, and last the en passant
        ' file; BondeZobrist takes only numbers 1..8.
        bbBrett.Zobrist = 0
        bbBrett.BondeZobrist = 0
        For FarXTeller = 0 To 1
            For BrikkeNrTeller = 1 To 8
                bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(FarXTeller, BrikkeNrTeller, bbBrett.BrikkeType(FarXTeller, BrikkeNrTeller), bbBrett.BrikkePlass(FarXTeller, BrikkeNrTeller))
                bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(FarXTeller, BrikkeNrTeller, bbBrett.BrikkeType(FarXTeller, BrikkeNrTeller), bbBrett.BrikkePlass(FarXTeller, BrikkeNrTeller))
            Next BrikkeNrTeller
            For BrikkeNrTeller = 9 To 16
                bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(FarXTeller, BrikkeNrTeller, bbBrett.BrikkeType(FarXTeller, BrikkeNrTeller), bbBrett.BrikkePlass(FarXTeller, BrikkeNrTeller))
            Next BrikkeNrTeller
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(FarXTeller, bbBrett.Rokade(FarXTeller))
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FarXTeller, bbBrett.Rokert(FarXTeller))
        Next FarXTeller
        bbBrett.Zobrist = bbBrett.Zobrist Xor ZPessent(bbBrett.Pessent)
        ' IkkeSort and IkkeHvit are needed before BeregnAlleBrikker, since knight, king and slider
        ' targets are masked with them.
        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)

        ' Fills Lovlig, Berørte, Truer and the move lists for the start position.
        Call BeregnAlleBrikker()
    End Sub
    ''' <summary>
    ''' Recomputes masks and move lists for each piece still listed in BrikkerIgjen, using its
    ''' current type from BrikkeType. It reads the global occupancy, rotated boards and
    ''' IkkeHvit/IkkeSort, which must be current.
    ''' </summary>
    Public Sub BeregnAlleBrikker()
        Dim BrikkeNr As Byte
        Dim BrikkeTeller As Byte

        ' White first, then Black; each routine reads only the board and writes its own piece's
        ' entries, so the order does not change the result.
        For BrikkeTeller = 1 To AntBrikkerIgjen(0)
            BrikkeNr = BrikkerIgjen(0, BrikkeTeller)
            Call OppdaterHBrikkeTrekk(BrikkeNr, bbBrett.BrikkeType(0, BrikkeNr))
        Next BrikkeTeller

        For BrikkeTeller = 1 To AntBrikkerIgjen(1)
            BrikkeNr = BrikkerIgjen(1, BrikkeTeller)
            Call OppdaterSBrikkeTrekk(BrikkeNr, bbBrett.BrikkeType(1, BrikkeNr))
        Next BrikkeTeller
    End Sub

    ''' <summary>
    ''' Dispatches on the type the caller passes, not the stored one: type 0 clears the piece's
    ''' masks, which Flytt uses for a captured piece; a value outside 0..6 only writes a debug line
    ''' and leaves the masks as they were.
    ''' </summary>
    Public Sub OppdaterHBrikkeTrekk(ByVal BrikkeNr As Short, ByVal BrikkeType As Short)
        Select Case BrikkeType
            Case 1 : Call OppdaterHBondeTrekk(BrikkeNr)
            Case 2 : Call OppdaterHSpringerTrekk(BrikkeNr)
            Case 3 : Call OppdaterHLøperTrekk(BrikkeNr)
            Case 4 : Call OppdaterHTårnTrekk(BrikkeNr)
            Case 5 : Call OppdaterHDronningTrekk(BrikkeNr)
            Case 6 : Call OppdaterHKongeTrekk(BrikkeNr)
            Case 0 : Call SlettHBrikke(BrikkeNr)
            Case Else : Debug.WriteLine("Diverse type brikke prøver seg på Hvit trekk oppdat. BrikkeType:" & BrikkeType & "  BrikkeNr: " & BrikkeNr)
        End Select

    End Sub
    ''' <summary>
    ''' Black twin of OppdaterHBrikkeTrekk, with the same type codes.
    ''' </summary>
    Public Sub OppdaterSBrikkeTrekk(ByVal BrikkeNr As Short, ByVal BrikkeType As Short)
        Select Case BrikkeType
            Case 1 : Call OppdaterSBondeTrekk(BrikkeNr)
            Case 2 : Call OppdaterSSpringerTrekk(BrikkeNr)
            Case 3 : Call OppdaterSLøperTrekk(BrikkeNr)
            Case 4 : Call OppdaterSTårnTrekk(BrikkeNr)
            Case 5 : Call OppdaterSDronningTrekk(BrikkeNr)
            Case 6 : Call OppdaterSKongeTrekk(BrikkeNr)
            Case 0 : Call SlettSBrikke(BrikkeNr)
            Case Else : Debug.WriteLine("Diverse type brikke prøver seg på Sort trekk oppdat. BrikkeType: " & BrikkeType & " BrikkeNr: " & BrikkeNr)
        End Select
    End Sub
    ''' <summary>
    ''' White pawn masks: forward squares only when empty, the two-step square only when the
    ''' one-step square is free, captures only onto Black pieces, plus the en passant target. Lovlig
    ''' gets the playable squares, Berørte every square the pawn touches, Truer the two diagonals.
    ''' </summary>
    Public Sub OppdaterHBondeTrekk(ByVal BrikkeNr As Short)
        Dim RettBrikke As ULong
        Dim Rett2Felt As ULong
        Dim RettFelt As ULong
        Dim SkråFelt As ULong
        Dim SkråBrikke As ULong
        Dim RuteNr As Short

        RuteNr = bbBrett.BrikkePlass(0, BrikkeNr)
        ' RettBrikke becomes the empty squares: the union of both sides XOR all 64 bits.
        RettBrikke = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)
        RettBrikke = RettBrikke Xor FulltBrett
        ' One-step square if empty, else 0.
        RettFelt = BondeTabellHRett1(RuteNr) And RettBrikke
        ' The two-step square counts only when the one-step square is free; Rett2Felt then joins
        ' Berørte even if the two-step square is occupied.
        If Not RettFelt = Null Then
            RettFelt = RettFelt Or (BondeTabellHRett2(RuteNr) And RettBrikke)
            Rett2Felt = BondeTabellHRett2(RuteNr)
        Else
            Rett2Felt = Null
        End If

        ' A capture needs a Black piece on the diagonal; SkråFelt itself, occupied or not, is what
        ' the pawn attacks.
        SkråFelt = BondeTabellHSkrå(RuteNr)
        SkråBrikke = SkråFelt And bbBrett.Brikker(1, 0)

        ' En passant needs a file in Pessent and the pawn on rank 5. A neighbour at RuteNr ± 1
        ' equal to that file's rank-5 square is the pawn that stepped two; shifted up 8 it gives
        ' the target. Pawn on 36 (E5), Pessent 4: PessentTabell(0, 4) = bit 35 = En << 35, so bit
        ' 43 (D6) is added.
        If bbBrett.Pessent > 0 And (En << RuteNr And Full(5)) Then
            If ((En << (RuteNr + En) And PessentTabell(0, bbBrett.Pessent)) Or (En << (RuteNr - En) And PessentTabell(0, bbBrett.Pessent))) Then
                SkråBrikke = SkråBrikke Or (PessentTabell(0, bbBrett.Pessent) << 8)
            End If
        End If

        ' Berørte keeps the blocked one-step square and the empty diagonals, so it covers every
        ' square the pawn touches.
        bbBrett.Lovlig(0, BrikkeNr) = RettFelt Or SkråBrikke
        bbBrett.Berørte(0, BrikkeNr) = BondeTabellHRett1(RuteNr) Or Rett2Felt Or SkråFelt
        bbBrett.Truer(0, BrikkeNr) = SkråFelt

        ' Writes the targets into the piece's LovligTabell from slot 1 and their number into
        ' AntTrekk.
        Call Trekk2Tabell(bbBrett.Lovlig(0, BrikkeNr), bbBrett.LovligTabell(0, BrikkeNr).Tabell, bbBrett.AntTrekk(0, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Black mirror of OppdaterHBondeTrekk: it moves toward square 0, captures White pieces, and
    ''' reads the SRett/SSkrå tables.
    ''' </summary>
    Public Sub OppdaterSBondeTrekk(ByVal BrikkeNr As Short)
        Dim RettBrikke As ULong
        Dim Rett2Felt As ULong
        Dim RettFelt As ULong
        Dim SkråFelt As ULong
        Dim SkråBrikke As ULong
        Dim RuteNr As Short

        RuteNr = bbBrett.BrikkePlass(1, BrikkeNr)
        RettBrikke = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)
        RettBrikke = RettBrikke Xor FulltBrett
        RettFelt = BondeTabellSRett1(RuteNr) And RettBrikke
        If Not RettFelt = Null Then
            RettFelt = RettFelt Or (BondeTabellSRett2(RuteNr) And RettBrikke)
            Rett2Felt = BondeTabellSRett2(RuteNr)
        Else
            Rett2Felt = Null
        End If

        SkråFelt = BondeTabellSSkrå(RuteNr)
        SkråBrikke = SkråFelt And bbBrett.Brikker(0, 0)

        ' Black en passant: the pawn on rank 4 (bits 24..31), a neighbour equal to
        ' PessentTabell(1, Pessent), and the target that square shifted down 8, on rank 3.
        If bbBrett.Pessent > 0 And (En << RuteNr And Full(4)) Then
            If ((En << (RuteNr + 1) And PessentTabell(1, bbBrett.Pessent)) Or (En << (RuteNr - 1) And PessentTabell(1, bbBrett.Pessent))) Then
                SkråBrikke = SkråBrikke Or (PessentTabell(1, bbBrett.Pessent) >> 8)
            End If
        End If

        bbBrett.Lovlig(1, BrikkeNr) = RettFelt Or SkråBrikke
        bbBrett.Berørte(1, BrikkeNr) = BondeTabellSRett1(RuteNr) Or Rett2Felt Or SkråFelt
        bbBrett.Truer(1, BrikkeNr) = SkråFelt

        Call Trekk2Tabell(bbBrett.Lovlig(1, BrikkeNr), bbBrett.LovligTabell(1, BrikkeNr).Tabell, bbBrett.AntTrekk(1, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Knight targets need no blocking test: SpringerTabell masked with IkkeHvit leaves empty
    ''' squares and Black pieces, while Berørte and Truer keep all knight squares, own pieces
    ''' included.
    ''' </summary>
    Public Sub OppdaterHSpringerTrekk(ByVal BrikkeNr As Short)
        Dim RuteNr As Short
        RuteNr = bbBrett.BrikkePlass(0, BrikkeNr)
        bbBrett.Lovlig(0, BrikkeNr) = IkkeHvit And SpringerTabell(RuteNr)
        bbBrett.Berørte(0, BrikkeNr) = SpringerTabell(RuteNr)
        bbBrett.Truer(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr)

        Call Trekk2Tabell(bbBrett.Lovlig(0, BrikkeNr), bbBrett.LovligTabell(0, BrikkeNr).Tabell, bbBrett.AntTrekk(0, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Black twin of OppdaterHSpringerTrekk, masked with IkkeSort.
    ''' </summary>
    Public Sub OppdaterSSpringerTrekk(ByVal BrikkeNr As Short)
        Dim RuteNr As Short
        RuteNr = bbBrett.BrikkePlass(1, BrikkeNr)
        bbBrett.Lovlig(1, BrikkeNr) = IkkeSort And SpringerTabell(RuteNr)
        bbBrett.Berørte(1, BrikkeNr) = SpringerTabell(RuteNr)
        bbBrett.Truer(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr)

        Call Trekk2Tabell(bbBrett.Lovlig(1, BrikkeNr), bbBrett.LovligTabell(1, BrikkeNr).Tabell, bbBrett.AntTrekk(1, BrikkeNr))
    End Sub
    ''' <summary>
    ''' King masks with castling: for each right left in Rokade(0), the squares between king and
    ''' rook must be empty and HRuteTruet must find the start, passage and target squares
    ''' unattacked; then square 6 or square 2 joins Lovlig. Berørte and Truer keep only the step
    ''' squares.
    ''' </summary>
    Public Sub OppdaterHKongeTrekk(ByVal BrikkeNr As Short)
        Dim RuteNr As Short
        RuteNr = bbBrett.BrikkePlass(0, BrikkeNr)

        ' Plain steps drop own pieces but not attacked squares; Flytt tests a king move afterwards
        ' with FullSjakkSjekk.
        bbBrett.Lovlig(0, BrikkeNr) = IkkeHvit And KongeFlyttTabell(RuteNr)
        bbBrett.Berørte(0, BrikkeNr) = KongeFlyttTabell(RuteNr)
        bbBrett.Truer(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr)


        ' Rokade(0) bit 1 allows the move to square 6, bit 2 the move to square 2, 3 both; 0
        ' matches no case, so nothing is added.
        Select Case bbBrett.Rokade(0)
            Case 1 ‘kortrokade
                If ((RokadeTabell(0, 3)) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then ‘rokadefelt fritt
                    If Not (HRuteTruet(6) = True OrElse HRuteTruet(5) = True OrElse HRuteTruet(4) = True) Then
                        bbBrett.Lovlig(0, BrikkeNr) = bbBrett.Lovlig(0, BrikkeNr) Or (En << 6)
                    End If
                End If
            Case 2 ‘langrokade
                ' The path to square 2 also needs square 1 empty, so bit 1 is added to the mask of
                ' squares 2 and 3.
                If ((RokadeTabell(0, 4) Or (En << 1)) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then ‘rokadefelt fritt
                    If Not (HRuteTruet(2) = True OrElse HRuteTruet(3) = True OrElse HRuteTruet(4) = True) Then
                        bbBrett.Lovlig(0, BrikkeNr) = bbBrett.Lovlig(0, BrikkeNr) Or (En << 2)
                    End If
                End If
            Case 3 ‘kort- og langrokade
                If ((RokadeTabell(0, 3)) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then ‘rokadefelt fritt
                    If Not (HRuteTruet(6) = True OrElse HRuteTruet(5) = True OrElse HRuteTruet(4) = True) Then
                        bbBrett.Lovlig(0, BrikkeNr) = bbBrett.Lovlig(0, BrikkeNr) Or (En << 6)
                    End If
                End If
                If ((RokadeTabell(0, 4) Or (En << 1)) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then ‘rokadefelt fritt
                    If Not (HRuteTruet(2) = True OrElse HRuteTruet(3) = True OrElse HRuteTruet(4) = True) Then
                        bbBrett.Lovlig(0, BrikkeNr) = bbBrett.Lovlig(0, BrikkeNr) Or (En << 2)
                    End If
                End If
        End Select

        Call Trekk2Tabell(bbBrett.Lovlig(0, BrikkeNr), bbBrett.LovligTabell(0, BrikkeNr).Tabell, bbBrett.AntTrekk(0, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Black twin: right 1 needs 61 and 62 empty and 60..62 unattacked per SRuteTruet and adds 62;
    ''' right 2 needs 57..59 empty and 58..60 unattacked and adds 58.
    ''' </summary>
    Public Sub OppdaterSKongeTrekk(ByVal BrikkeNr As Short)
        Dim RuteNr As Short
        RuteNr = bbBrett.BrikkePlass(1, BrikkeNr)
        bbBrett.Lovlig(1, BrikkeNr) = IkkeSort And KongeFlyttTabell(RuteNr)
        bbBrett.Berørte(1, BrikkeNr) = KongeFlyttTabell(RuteNr)
        bbBrett.Truer(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr)

        Select Case bbBrett.Rokade(1)
            Case 1 ‘kortrokade
                If ((RokadeTabell(1, 3)) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then ‘rokadefelt fritt
                    If Not (SRuteTruet(60) = True OrElse SRuteTruet(61) = True OrElse SRuteTruet(62) = True) Then
                        bbBrett.Lovlig(1, BrikkeNr) = bbBrett.Lovlig(1, BrikkeNr) Or (En << 62)
                    End If
                End If
            Case 2 ‘langrokade
                If ((RokadeTabell(1, 4) Or (En << 57)) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then ‘rokadefelt fritt
                    If Not (SRuteTruet(60) = True OrElse SRuteTruet(59) = True OrElse SRuteTruet(58) = True) Then
                        bbBrett.Lovlig(1, BrikkeNr) = bbBrett.Lovlig(1, BrikkeNr) Or (En << 58)
                    End If
                End If
            Case 3 ‘kort- og langrokade
                If ((RokadeTabell(1, 3)) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then ‘rokadefelt fritt
                    If Not (SRuteTruet(60) = True OrElse SRuteTruet(61) = True OrElse SRuteTruet(62) = True) Then
                        bbBrett.Lovlig(1, BrikkeNr) = bbBrett.Lovlig(1, BrikkeNr) Or (En << 62)
                    End If
                End If

                If ((RokadeTabell(1, 4) Or (En << 57)) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) = 0 Then ‘rokadefelt fritt
                    If Not (SRuteTruet(60) = True OrElse SRuteTruet(59) = True OrElse SRuteTruet(58) = True) Then
                        bbBrett.Lovlig(1, BrikkeNr) = bbBrett.Lovlig(1, BrikkeNr) Or (En << 58)
                    End If
                End If
        End Select

        Call Trekk2Tabell(bbBrett.Lovlig(1, BrikkeNr), bbBrett.LovligTabell(1, BrikkeNr).Tabell, bbBrett.AntTrekk(1, BrikkeNr))

    End Sub
    ''' <summary>
    ''' Bishop masks from the two diagonal lookups: each rotated board is shifted by the square's
    ''' Skift value, cut to 6 bits and used as the table index, the Diag2 index first remapped by
    ''' SnuddSisteLinje. Names are reused: PosDiag2 holds the Diag1 result and PosDiag1 ends with
    ''' the Diag2 result.
    ''' </summary>
    Public Sub OppdaterHLøperTrekk(ByVal BrikkeNr As Short)
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim RuteNr As Byte

        RuteNr = bbBrett.BrikkePlass(0, BrikkeNr)
        ' Diagonal-1 occupancy of the bishop's line, cut to its 6 index bits.
        PosDiag1 = bbBrett.BrikkerDiag1 >> Diag1Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag2 = Diag1Tabell(RuteNr, PosDiag1)

        ' Diagonal-2 occupancy; its 6-bit index passes through SnuddSisteLinje before Diag2Tabell.
        PosDiag1 = bbBrett.BrikkerDiag2 >> Diag2Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag1 = Diag2Tabell(RuteNr, SnuddSisteLinje(PosDiag1))
        bbBrett.Berørte(0, BrikkeNr) = PosDiag2 Or PosDiag1
        ' Own pieces leave Lovlig but stay in Berørte and Truer.
        bbBrett.Lovlig(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr) And IkkeHvit
        bbBrett.Truer(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr)

        Call Trekk2Tabell(bbBrett.Lovlig(0, BrikkeNr), bbBrett.LovligTabell(0, BrikkeNr).Tabell, bbBrett.AntTrekk(0, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Same masks as OppdaterHLøperTrekk, without Truer and without a move list: only the count of
    ''' targets goes to AntTrekk, so LovligTabell keeps whatever squares it held.
    ''' </summary>
    Public Sub OppdaterHLøperTrekkuTabell(ByVal BrikkeNr As Short)
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim RuteNr As Byte

        RuteNr = bbBrett.BrikkePlass(0, BrikkeNr)
        PosDiag1 = bbBrett.BrikkerDiag1 >> Diag1Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag2 = Diag1Tabell(RuteNr, PosDiag1)

        PosDiag1 = bbBrett.BrikkerDiag2 >> Diag2Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag1 = Diag2Tabell(RuteNr, SnuddSisteLinje(PosDiag1))
        bbBrett.Berørte(0, BrikkeNr) = PosDiag2 Or PosDiag1
        bbBrett.Lovlig(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr) And IkkeHvit

        bbBrett.AntTrekk(0, BrikkeNr) = AntTrekk(bbBrett.Lovlig(0, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Black twin of OppdaterHLøperTrekk, masked with IkkeSort.
    ''' </summary>
    Public Sub OppdaterSLøperTrekk(ByVal BrikkeNr As Short)
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim RuteNr As Byte

        RuteNr = bbBrett.BrikkePlass(1, BrikkeNr)
        PosDiag1 = bbBrett.BrikkerDiag1 >> Diag1Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag2 = Diag1Tabell(RuteNr, PosDiag1)

        PosDiag1 = bbBrett.BrikkerDiag2 >> Diag2Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag1 = Diag2Tabell(RuteNr, SnuddSisteLinje(PosDiag1))
        bbBrett.Berørte(1, BrikkeNr) = PosDiag2 Or PosDiag1
        bbBrett.Lovlig(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr) And IkkeSort
        bbBrett.Truer(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr)

        Call Trekk2Tabell(bbBrett.Lovlig(1, BrikkeNr), bbBrett.LovligTabell(1, BrikkeNr).Tabell, bbBrett.AntTrekk(1, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Black twin of OppdaterHLøperTrekkuTabell: count only, no list and no Truer.
    ''' </summary>
    Public Sub OppdaterSLøperTrekkuTabell(ByVal BrikkeNr As Short)
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim RuteNr As Byte

        RuteNr = bbBrett.BrikkePlass(1, BrikkeNr)
        PosDiag1 = bbBrett.BrikkerDiag1 >> Diag1Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag2 = Diag1Tabell(RuteNr, PosDiag1)

        PosDiag1 = bbBrett.BrikkerDiag2 >> Diag2Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag1 = Diag2Tabell(RuteNr, SnuddSisteLinje(PosDiag1))
        bbBrett.Berørte(1, BrikkeNr) = PosDiag2 Or PosDiag1
        bbBrett.Lovlig(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr) And IkkeSort

        bbBrett.AntTrekk(1, BrikkeNr) = AntTrekk(bbBrett.Lovlig(1, BrikkeNr))

    End Sub
    ''' <summary>
    ''' Rook masks: the rank comes from the plain occupancy, where a rank's squares are adjacent
    ''' bits, the file from Brikker90; both are cut to 6 bits to index the tables and the results
    ''' are ORed.
    ''' </summary>
    Public Sub OppdaterHTårnTrekk(ByVal BrikkeNr As Short)
        Dim PosRad As ULong
        Dim PosKol As ULong
        Dim RuteNr As Byte

        RuteNr = bbBrett.BrikkePlass(0, BrikkeNr)
        PosKol = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)
        ' PosKol first holds the rank occupancy, then is reused for the file.
        PosKol = PosKol >> RadSkift(RuteNr)
        PosKol = PosKol And &H3F ‘Använder 6 bitsdå ens radartsstorlek er på 8 bits

        ' Rank squares reached from RuteNr, first blockers included.
        PosRad = RadTabell(RuteNr, PosKol)
        ' A file's squares are 8 bits apart on the plain board, so the file index comes from the
        ' rotated board.
        PosKol = bbBrett.Brikker90 >> KolSkift(RuteNr)
        PosKol = PosKol And &H3F
        PosKol = KolTabell(RuteNr, PosKol)
        bbBrett.Berørte(0, BrikkeNr) = PosRad Or PosKol
        bbBrett.Lovlig(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr) And IkkeHvit
        bbBrett.Truer(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr)

        Call Trekk2Tabell(bbBrett.Lovlig(0, BrikkeNr), bbBrett.LovligTabell(0, BrikkeNr).Tabell, bbBrett.AntTrekk(0, BrikkeNr))

    End Sub
    ''' <summary>
    ''' Black twin of OppdaterHTårnTrekk, masked with IkkeSort.
    ''' </summary>
    Public Sub OppdaterSTårnTrekk(ByVal BrikkeNr As Short)
        Dim PosRad As ULong
        Dim PosKol As ULong
        Dim RuteNr As Byte

        RuteNr = bbBrett.BrikkePlass(1, BrikkeNr)
        PosKol = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)

        PosKol = PosKol >> RadSkift(RuteNr)
        PosKol = PosKol And &H3F
        PosRad = RadTabell(RuteNr, PosKol)
        PosKol = bbBrett.Brikker90 >> KolSkift(RuteNr)
        PosKol = PosKol And &H3F
        PosKol = KolTabell(RuteNr, PosKol)
        bbBrett.Berørte(1, BrikkeNr) = PosRad Or PosKol
        bbBrett.Lovlig(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr) And IkkeSort
        bbBrett.Truer(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr)

        Call Trekk2Tabell(bbBrett.Lovlig(1, BrikkeNr), bbBrett.LovligTabell(1, BrikkeNr).Tabell, bbBrett.AntTrekk(1, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Queen masks: rank and file lookups as for the rook, both diagonal lookups as for the bishop,
    ''' with the same shift, 6-bit cut and table steps.
    ''' </summary>
    Public Sub OppdaterHDronningTrekk(ByVal BrikkeNr As Short)
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim PosRad As ULong
        Dim PosKol As ULong
        Dim RuteNr As Byte

        RuteNr = bbBrett.BrikkePlass(0, BrikkeNr)
        PosKol = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)


        PosKol = PosKol >> RadSkift(RuteNr)
        PosKol = PosKol And &H3F

        PosRad = RadTabell(RuteNr, PosKol)
        PosKol = bbBrett.Brikker90 >> KolSkift(RuteNr)
        PosKol = PosKol And &H3F
        PosKol = KolTabell(RuteNr, PosKol)

        PosDiag1 = bbBrett.BrikkerDiag1 >> Diag1Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag1 = Diag1Tabell(RuteNr, PosDiag1)

        PosDiag2 = bbBrett.BrikkerDiag2 >> Diag2Skift(RuteNr)
        PosDiag2 = PosDiag2 And &H3F
        PosDiag2 = Diag2Tabell(RuteNr, SnuddSisteLinje(PosDiag2))
        ' The union of the four lines is everything the queen touches.
        bbBrett.Berørte(0, BrikkeNr) = PosDiag1 Or PosDiag2 Or PosRad Or PosKol
        bbBrett.Lovlig(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr) And IkkeHvit
        bbBrett.Truer(0, BrikkeNr) = bbBrett.Berørte(0, BrikkeNr)

        Call Trekk2Tabell(bbBrett.Lovlig(0, BrikkeNr), bbBrett.LovligTabell(0, BrikkeNr).Tabell, bbBrett.AntTrekk(0, BrikkeNr))
    End Sub
    ''' <summary>
    ''' Black twin of OppdaterHDronningTrekk, masked with IkkeSort.
    ''' </summary>
    Public Sub OppdaterSDronningTrekk(ByVal BrikkeNr As Short)
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim PosRad As ULong
        Dim PosKol As ULong
        Dim RuteNr As Byte

        RuteNr = bbBrett.BrikkePlass(1, BrikkeNr)
        PosKol = bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0)

        PosKol = PosKol >> RadSkift(RuteNr)
        PosKol = PosKol And &H3F

        PosRad = RadTabell(RuteNr, PosKol)
        PosKol = bbBrett.Brikker90 >> KolSkift(RuteNr)
        PosKol = PosKol And &H3F
        PosKol = KolTabell(RuteNr, PosKol)

        PosDiag1 = bbBrett.BrikkerDiag1 >> Diag1Skift(RuteNr)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag1 = Diag1Tabell(RuteNr, PosDiag1)

        PosDiag2 = bbBrett.BrikkerDiag2 >> Diag2Skift(RuteNr)
        PosDiag2 = PosDiag2 And &H3F
        PosDiag2 = Diag2Tabell(RuteNr, SnuddSisteLinje(PosDiag2))
        bbBrett.Berørte(1, BrikkeNr) = PosDiag1 Or PosDiag2 Or PosRad Or PosKol
        bbBrett.Lovlig(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr) And IkkeSort
        bbBrett.Truer(1, BrikkeNr) = bbBrett.Berørte(1, BrikkeNr)

        Call Trekk2Tabell(bbBrett.Lovlig(1, BrikkeNr), bbBrett.LovligTabell(1, BrikkeNr).Tabell, bbBrett.AntTrekk(1, BrikkeNr))
    End Sub

    ''' <summary>
    ''' True when a Black knight, pawn, rook, bishop or queen attacks lRute on the current board.
    ''' The sliders are found by looking outward from lRute with the line tables and testing whether
    ''' a line result meets a Black piece that moves along it.
    ''' </summary>
    Public Function HRuteTruet(ByVal lRute As Byte) As Boolean
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim PosRad As ULong
        Dim PosKol As ULong
        ' PosKol first holds the full occupancy for the rank step, then the file result.
        PosKol = (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))

        PosKol = PosKol >> RadSkift(lRute)
        PosKol = PosKol And &H3F
        PosRad = RadTabell(lRute, PosKol)
        PosKol = bbBrett.Brikker90 >> KolSkift(lRute)
        PosKol = PosKol And &H3F
        PosKol = KolTabell(lRute, PosKol)

        PosDiag1 = bbBrett.BrikkerDiag1 >> Diag1Skift(lRute)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag1 = Diag1Tabell(lRute, PosDiag1)

        PosDiag2 = bbBrett.BrikkerDiag2 >> Diag2Skift(lRute)
        PosDiag2 = PosDiag2 And &H3F
        PosDiag2 = Diag2Tabell(lRute, SnuddSisteLinje(PosDiag2))
        ' A White pawn's attack pattern from lRute meets a Black pawn exactly where that pawn
        ' attacks lRute, so BondeTabellHSkrå serves for the reverse test; knight squares are
        ' symmetric the same way.
        If (SpringerTabell(lRute) And bbBrett.Brikker(1, 2)) > 0 Or (BondeTabellHSkrå(lRute) And bbBrett.Brikker(1, 1)) > 0 Or ((PosRad Or PosKol) And (bbBrett.Brikker(1, 4) Or bbBrett.Brikker(1, 5))) > 0 Or ((PosDiag1 Or PosDiag2) And (bbBrett.Brikker(1, 3) Or bbBrett.Brikker(1, 5))) > 0 Then
            HRuteTruet = True
        Else
            HRuteTruet = False
        End If
    End Function
    ''' <summary>
    ''' Black-side twin of HRuteTruet: true when a White knight, pawn, rook, bishop or queen attacks
    ''' lRute.
    ''' </summary>
    Public Function SRuteTruet(ByVal lRute As Byte) As Boolean
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim PosRad As ULong
        Dim PosKol As ULong
        PosKol = (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))

        PosKol = PosKol >> RadSkift(lRute)
        PosKol = PosKol And &H3F
        PosRad = RadTabell(lRute, PosKol)
        PosKol = bbBrett.Brikker90 >> KolSkift(lRute)
        PosKol = PosKol And &H3F
        PosKol = KolTabell(lRute, PosKol)

        PosDiag1 = bbBrett.BrikkerDiag1 >> Diag1Skift(lRute)
        PosDiag1 = PosDiag1 And &H3F
        PosDiag1 = Diag1Tabell(lRute, PosDiag1)

        PosDiag2 = bbBrett.BrikkerDiag2 >> Diag2Skift(lRute)
        PosDiag2 = PosDiag2 And &H3F
        PosDiag2 = Diag2Tabell(lRute, SnuddSisteLinje(PosDiag2))
        ' White pawns are found with the Black pawn pattern from lRute, by the same symmetry.
        If (SpringerTabell(lRute) And bbBrett.Brikker(0, 2)) > 0 Or (BondeTabellSSkrå(lRute) And bbBrett.Brikker(0, 1)) > 0 Or ((PosRad Or PosKol) And (bbBrett.Brikker(0, 4) Or bbBrett.Brikker(0, 5))) > 0 Or ((PosDiag1 Or PosDiag2) And (bbBrett.Brikker(0, 3) Or bbBrett.Brikker(0, 5))) > 0 Then
            SRuteTruet = True
        Else
            SRuteTruet = False
        End If
    End Function
    ''' <summary>
    ''' Clears the masks and move count of a removed White piece; its LovligTabell squares stay in
    ''' place with a count of 0.
    ''' </summary>
    Public Sub SlettHBrikke(ByVal BrikkeNr As Byte)
        bbBrett.Lovlig(0, BrikkeNr) = Null
        bbBrett.Berørte(0, BrikkeNr) = Null
        bbBrett.Truer(0, BrikkeNr) = Null
        bbBrett.AntTrekk(0, BrikkeNr) = Null
    End Sub
    ''' <summary>
    ''' Black twin of SlettHBrikke.
    ''' </summary>
    Public Sub SlettSBrikke(ByVal BrikkeNr As Byte)
        bbBrett.Lovlig(1, BrikkeNr) = Null
        bbBrett.Berørte(1, BrikkeNr) = Null
        bbBrett.Truer(1, BrikkeNr) = Null
        bbBrett.AntTrekk(1, BrikkeNr) = Null
    End Sub

    ''' <summary>
    ''' Undo dispatcher for Flytt2. Tur already shows the side to move after the move, so Tur 1
    ''' means White moved, and a White knight move (saved BrikkeType 2) goes to
    ''' FlyttTilbakeHSpringer; the rest goes to FlyttTilbake. Call it before Tur changes again.
    ''' </summary>
    Public Sub FlyttTilbake2(ByVal lUFlytt As UFlyttType)
        Select Case bbBrett.Tur
            Case 1
                With lUFlytt
                    Select Case .BrikkeType
                        Case 2 : Call FlyttTilbakeHSpringer(lUFlytt)
                        Case Else : Call FlyttTilbake(lUFlytt)
                    End Select
                End With
            Case Else
                With lUFlytt
                    Select Case .BrikkeType
                        Case 2 : Call FlyttTilbakeSSpringer(lUFlytt)
                        Case Else : Call FlyttTilbake(lUFlytt)
                    End Select
                End With
        End Select

    End Sub
    ''' <summary>
    ''' Move entry: the piece's type is read on Fra before the move; White's knights go to
    ''' FlyttHSpringer, Black's to FlyttSSpringer, all others to Flytt. On False the move has still
    ''' been made on the board and has to be taken back with FlyttTilbake2.
    ''' </summary>
    Public Function Flytt2(ByVal Fra As Byte, ByVal Til As Byte, ByRef lUFlytt As UFlyttType) As Boolean
        Select Case bbBrett.Tur
            Case 0
                Select Case bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(Fra))
                    Case 2 : Flytt2 = FlyttHSpringer(Fra, Til, lUFlytt)
                    Case Else : Flytt2 = Flytt(Fra, Til, lUFlytt)
                End Select
            Case Else
                Select Case bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(Fra))

                    Case 2 : Flytt2 = FlyttSSpringer(Fra, Til, lUFlytt)
                    Case Else : Flytt2 = Flytt(Fra, Til, lUFlytt)
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Makes a move on bbBrett and records in lUFlytt what FlyttTilbake needs. Order: snapshot,
    ''' lift the piece from Fra, handle a capture on Til, place the piece, castling rights and rook,
    ''' promotion, en passant, scores; then the mover's own king test (the return value) and whether
    ''' the opponent is in check (bbBrett.Sjakk). Only a captured piece's masks are refreshed here.
    ''' </summary>
    Public Function Flytt(ByVal Fra As Byte, ByVal Til As Byte, ByRef lUFlytt As UFlyttType) As Boolean
        Dim Sjakk As Boolean
        Dim Kontroll As Boolean
        lUFlytt.Fra = Fra
        lUFlytt.Til = Til
        Dim FlyttFelt As ULong
        Dim Fant As Boolean
        Dim RuteNr As Byte

        Dim TilFelt As ULong
        TilFelt = En << Til

        ' Trekk50 is saved before it is raised, so the undo gets the value from before this move.
        ' Tur flips here, so later code takes the mover's colour from RuteFarge(Fra), not from
        ' Tur.
        bbBrett.Trekk = bbBrett.Trekk + 1
        lUFlytt.Trekk50 = bbBrett.Trekk50
        bbBrett.Trekk50 = bbBrett.Trekk50 + 1
        bbBrett.Tur = ByttFarge(bbBrett.Tur)
        lUFlytt.Pessent = bbBrett.Pessent
        lUFlytt.Rokade0 = bbBrett.Rokade(0)
        lUFlytt.Rokade1 = bbBrett.Rokade(1)
        lUFlytt.Rokert0 = bbBrett.Rokert(0)
        lUFlytt.Rokert1 = bbBrett.Rokert(1)

        ' Rotated boards, hashes and positional sums are saved whole; FlyttTilbake copies them
        ' back instead of reversing each XOR.
        lUFlytt.Brikker90 = bbBrett.Brikker90
        lUFlytt.BrikkerDiag1 = bbBrett.BrikkerDiag1
        lUFlytt.BrikkerDiag2 = bbBrett.BrikkerDiag2

        lUFlytt.Zobrist = bbBrett.Zobrist
        lUFlytt.BondeZobrist = bbBrett.BondeZobrist
        lUFlytt.TilleggsPoeng0 = bbBrett.TilleggsPoeng(0)
        lUFlytt.TilleggsPoeng1 = bbBrett.TilleggsPoeng(1)
        lUFlytt.TilleggsBPoeng0 = bbBrett.TilleggsBPoeng(0)
        lUFlytt.TilleggsBPoeng1 = bbBrett.TilleggsBPoeng(1)

        Dim TilRuteFarge As Byte
        Dim FraRuteFarge As Byte
        Dim FraRuteNr As Byte
        Dim FraBrikkeType As Byte
        Dim TilBrikkeNr As Byte
        Dim TilBrikkeType As Byte
        Dim RokadeNr As Byte
        Dim Fiende As Byte
        Dim PessentBrikkeNr As Byte
        Dim KongeRute As Byte
        Dim RetnGenerell As Byte
        Dim Rute As Byte
        Dim PessentRute As Byte
        Dim PessentFelt As ULong
        Dim Brikke90Felt As ULong
        Dim Brikke90FeltNy As ULong
        Dim BrikkeDiag1Felt As ULong
        Dim BrikkeDiag1FeltNy As ULong
        Dim BrikkeDiag2Felt As ULong
        Dim BrikkeDiag2FeltNy As ULong

        ' Both squares in one mask; compared further down with fixed values to spot a castling
        ' king move.
        FlyttFelt = (En << Fra) Or (En << Til)
        ' Colour, number and type are read from the square arrays before they change;
        ' FraBrikkeType is the type before any promotion.
        FraRuteFarge = bbBrett.RuteFarge(Fra)
        FraRuteNr = bbBrett.RuteBrikkeNr(Fra)
        FraBrikkeType = bbBrett.BrikkeType(FraRuteFarge, FraRuteNr)
        lUFlytt.BrikkeType = FraBrikkeType
        TilRuteFarge = bbBrett.RuteFarge(Til)

        ' Bit 0 of the hash flips on every move, so the same placement with the other side to move
        ' hashes differently.
        bbBrett.Zobrist = bbBrett.Zobrist Xor 1

        ' Rotated-board bits of Fra and Til: Fra's bit is cleared at once, Til's is set only when
        ' Til was empty, because a captured piece's bit is already there.
        Brikke90Felt = En << Mask90(Fra)
        Brikke90FeltNy = En << Mask90(Til)
        BrikkeDiag1Felt = En << MaskDiag1(Fra)
        BrikkeDiag1FeltNy = En << MaskDiag1(Til)
        BrikkeDiag2Felt = En << MaskDiag2(Fra)
        BrikkeDiag2FeltNy = En << MaskDiag2(Til)

        ' XOR on the type board and on the union clears Fra and sets Til, since Fra was set and
        ' Til held no own piece.
        bbBrett.BrikkePlass(FraRuteFarge, FraRuteNr) = Til
        bbBrett.Brikker(FraRuteFarge, FraBrikkeType) = bbBrett.Brikker(FraRuteFarge, FraBrikkeType) Xor (En << Fra)
        bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor (En << Fra)
        bbBrett.Brikker(FraRuteFarge, FraBrikkeType) = bbBrett.Brikker(FraRuteFarge, FraBrikkeType) Xor (En << Til)
        bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor (En << Til)
        bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90Felt
        bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1Felt
        bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2Felt

        ' Removes the mover's key at Fra; its key at Til goes in after the promotion step.
        bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(FraRuteFarge, FraRuteNr, FraBrikkeType, Fra)

        ' Capture: the victim leaves its type board and union, gets square 64 and type 0, loses
        ' its material and positional value, and its hash key moves from Til to 64. The halfmove
        ' counter restarts.
        If TilRuteFarge <> 2 Then
            bbBrett.Trekk50 = 0
            TilBrikkeNr = bbBrett.RuteBrikkeNr(Til)
            TilBrikkeType = bbBrett.BrikkeType(TilRuteFarge, TilBrikkeNr)
            ' The count drops only while above 0, so it cannot go negative.
            If bbBrett.AntBrikker(TilRuteFarge, TilBrikkeType) > 0 Then
                bbBrett.AntBrikker(TilRuteFarge, TilBrikkeType) = bbBrett.AntBrikker(TilRuteFarge, TilBrikkeType) - 1
            End If

            ' Square 64 marks a piece as off the board; its hash key is swapped from Til to 64
            ' below.
            bbBrett.BrikkePlass(TilRuteFarge, TilBrikkeNr) = 64
            bbBrett.BrikkeType(TilRuteFarge, TilBrikkeNr) = 0
            bbBrett.Brikker(TilRuteFarge, TilBrikkeType) = bbBrett.Brikker(TilRuteFarge, TilBrikkeType) Xor (En << Til)
            bbBrett.Brikker(TilRuteFarge, 0) = bbBrett.Brikker(TilRuteFarge, 0) Xor (En << Til)
            lUFlytt.BrikkeTypeSlått = TilBrikkeType
            lUFlytt.BrikkeNrTil = TilBrikkeNr
            ' The captured type's material comes off the victim side's Poeng.
            bbBrett.Poeng(TilRuteFarge) = bbBrett.Poeng(TilRuteFarge) - BrikkePoeng(TilBrikkeType)

            ' Pawns keep a separate positional sum and a separate hash, which also moves the
            ' victim's key to 64.
            If TilBrikkeType = 1 Then
                bbBrett.TilleggsBPoeng(TilRuteFarge) = bbBrett.TilleggsBPoeng(TilRuteFarge) - BrikkeEval(TilRuteFarge, 1, Til)
                bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, Til)
                bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, 64)
            Else
                bbBrett.TilleggsPoeng(TilRuteFarge) = bbBrett.TilleggsPoeng(TilRuteFarge) - BrikkeEval(TilRuteFarge, TilBrikkeType, Til)
            End If
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, Til)
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, 64)
            ' Refreshed here because OppdaterH/SBrikkeTrekk is called next, and again at the end
            ' after castling, promotion and en passant.
            IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
            IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)

            ' Type 0 makes the dispatcher clear the captured piece's masks.
            If TilRuteFarge = 0 Then
                Call OppdaterHBrikkeTrekk(TilBrikkeNr, 0)
            Else
                Call OppdaterSBrikkeTrekk(TilBrikkeNr, 0)
            End If
        Else
            ' Quiet move: Til becomes occupied, so its bit joins all three rotated boards;
            ' BrikkeTypeSlått 0 tells the undo there is nothing to put back.
            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90FeltNy
            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1FeltNy
            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2FeltNy
            lUFlytt.BrikkeTypeSlått = 0
            lUFlytt.BrikkeNrTil = 0
        End If

        ' The square arrays follow the bitboards: Til gets the mover, Fra becomes empty (colour 2,
        ' number 0). The pin walk below starts at Fra and relies on it reading empty.
        bbBrett.RuteBrikkeNr(Til) = FraRuteNr
        bbBrett.RuteFarge(Til) = FraRuteFarge
        bbBrett.RuteBrikkeNr(Fra) = 0
        bbBrett.RuteFarge(Fra) = 2
        ' Rokering stays 0 unless a castle is recognised below.
        lUFlytt.Rokering = 0

        ' Capturing the opponent's piece 9 or 16, the rooks from squares 0/7 or 56/63, removes the
        ' matching right: 9 keeps bit 1 (And 1), 16 keeps bit 2 (And 2). The key for the old
        ' rights leaves the hash and the key for the new ones enters it. TilBrikkeNr is 0 on a
        ' quiet move, so no case matches.
        If bbBrett.Rokade(ByttFarge(FraRuteFarge)) > 0 Then
            Select Case TilBrikkeNr
                Case 9 ‘Tårn

                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
                    bbBrett.Rokade(ByttFarge(FraRuteFarge)) = bbBrett.Rokade(ByttFarge(FraRuteFarge)) And 1
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))

                Case 16 ‘Tårn
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
                    bbBrett.Rokade(ByttFarge(FraRuteFarge)) = bbBrett.Rokade(ByttFarge(FraRuteFarge)) And 2
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
            End Select
        End If

        ' The mover's own rights: moving rook 9 or 16 drops one right as above; moving the king,
        ' number 13, drops both and, for a castle, moves the rook as well.
        If bbBrett.Rokade(FraRuteFarge) > 0 Then
            Select Case FraRuteNr
                Case 9 ‘Tårn
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(FraRuteFarge, bbBrett.Rokade(FraRuteFarge))
                    bbBrett.Rokade(FraRuteFarge) = bbBrett.Rokade(FraRuteFarge) And 1
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(FraRuteFarge, bbBrett.Rokade(FraRuteFarge))
                Case 16 ‘Tårn
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(FraRuteFarge, bbBrett.Rokade(FraRuteFarge))
                    bbBrett.Rokade(FraRuteFarge) = bbBrett.Rokade(FraRuteFarge) And 2
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(FraRuteFarge, bbBrett.Rokade(FraRuteFarge))
                Case 13 ‘Konge
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(FraRuteFarge, bbBrett.Rokade(FraRuteFarge))
                    bbBrett.Rokade(FraRuteFarge) = Null
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(FraRuteFarge, bbBrett.Rokade(FraRuteFarge))
                    ' A White castle is recognised by the from-to mask: 20 = bits 2 and 4 (king 4
                    ' to 2), rook 9 goes 0 to 3, Rokering 2; 80 = bits 4 and 6 (king 4 to 6), rook
                    ' 16 goes 7 to 5, Rokering 1. Rokert records which one, with its hash key
                    ' swapped; the rook's type board, union, rotated boards and square arrays move
                    ' here.
                    If FraRuteFarge = 0 Then ‘Konge Hvit rokerer
                        If FlyttFelt = 20 Then ‘rokade til kort Hvit
                            lUFlytt.Rokering = 2
                            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FraRuteFarge, bbBrett.Rokert(FraRuteFarge))
                            bbBrett.Rokert(FraRuteFarge) = 2
                            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FraRuteFarge, bbBrett.Rokert(FraRuteFarge))
                            bbBrett.BrikkePlass(0, 9) = 3
                            Brikke90Felt = En << Mask90(0)
                            Brikke90FeltNy = En << Mask90(3)
                            BrikkeDiag1Felt = En << MaskDiag1(0)
                            BrikkeDiag1FeltNy = En << MaskDiag1(3)
                            BrikkeDiag2Felt = En << MaskDiag2(0)
                            BrikkeDiag2FeltNy = En << MaskDiag2(3)
                            bbBrett.Brikker(FraRuteFarge, 4) = bbBrett.Brikker(FraRuteFarge, 4) Xor ((En << 0) Or (En << 3))
                            bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor ((En << 0) Or (En << 3))
                            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90Felt
                            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1Felt
                            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2Felt
                            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90FeltNy
                            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1FeltNy
                            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2FeltNy
                            bbBrett.RuteBrikkeNr(3) = 9
                            bbBrett.RuteFarge(3) = 0
                            bbBrett.RuteBrikkeNr(0) = 0
                            bbBrett.RuteFarge(0) = 2

                        ElseIf FlyttFelt = 80 Then ‘rokade til lang Hvit
                            lUFlytt.Rokering = 1
                            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FraRuteFarge, bbBrett.Rokert(FraRuteFarge))
                            bbBrett.Rokert(FraRuteFarge) = 1
                            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FraRuteFarge, bbBrett.Rokert(FraRuteFarge))
                            bbBrett.BrikkePlass(0, 16) = 5
                            Brikke90Felt = En << Mask90(7)
                            Brikke90FeltNy = En << Mask90(5)
                            BrikkeDiag1Felt = En << MaskDiag1(7)
                            BrikkeDiag1FeltNy = En << MaskDiag1(5)
                            BrikkeDiag2Felt = En << MaskDiag2(7)
                            BrikkeDiag2FeltNy = En << MaskDiag2(5)
                            bbBrett.Brikker(FraRuteFarge, 4) = bbBrett.Brikker(FraRuteFarge, 4) Xor ((En << 7) Or (En << 5))
                            bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor ((En << 7) Or (En << 5))
                            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90Felt
                            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1Felt
                            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2Felt
                            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90FeltNy
                            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1FeltNy
                            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2FeltNy
                            bbBrett.RuteBrikkeNr(5) = 16
                            bbBrett.RuteFarge(5) = 0
                            bbBrett.RuteBrikkeNr(7) = 0
                            bbBrett.RuteFarge(7) = 2
                        End If
                    Else  ‘Konge sort rokerer
                        ' Black castles: king 60 to 58 with rook 9 from 56 to 59 (Rokering 2), or
                        ' king 60 to 62 with rook 16 from 63 to 61 (Rokering 1).
                        If FlyttFelt = (En << 58 Or En << 60) Then ‘rokade til kort sort
                            lUFlytt.Rokering = 2
                            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FraRuteFarge, bbBrett.Rokert(FraRuteFarge))
                            bbBrett.Rokert(FraRuteFarge) = 2
                            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FraRuteFarge, bbBrett.Rokert(FraRuteFarge))
                            bbBrett.BrikkePlass(1, 9) = 59
                            Brikke90Felt = En << Mask90(56)
                            Brikke90FeltNy = En << Mask90(59)
                            BrikkeDiag1Felt = En << MaskDiag1(56)
                            BrikkeDiag1FeltNy = En << MaskDiag1(59)
                            BrikkeDiag2Felt = En << MaskDiag2(56)
                            BrikkeDiag2FeltNy = En << MaskDiag2(59)

                            bbBrett.Brikker(FraRuteFarge, 4) = bbBrett.Brikker(FraRuteFarge, 4) Xor ((En << 56) Or (En << 59))
                            bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor ((En << 56) Or (En << 59))
                            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90Felt
                            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1Felt
                            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2Felt
                            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90FeltNy
                            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1FeltNy
                            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2FeltNy
                            bbBrett.RuteBrikkeNr(59) = 9
                            bbBrett.RuteFarge(59) = 1
                            bbBrett.RuteBrikkeNr(56) = 0
                            bbBrett.RuteFarge(56) = 2

                        ElseIf FlyttFelt = (En << 60 Or En << 62) Then ‘rokade til lang sort
                            lUFlytt.Rokering = 1
                            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FraRuteFarge, bbBrett.Rokert(FraRuteFarge))
                            bbBrett.Rokert(FraRuteFarge) = 1
                            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(FraRuteFarge, bbBrett.Rokert(FraRuteFarge))
                            bbBrett.BrikkePlass(1, 16) = 61
                            Brikke90Felt = En << Mask90(63)
                            Brikke90FeltNy = En << Mask90(61)
                            BrikkeDiag1Felt = En << MaskDiag1(63)
                            BrikkeDiag1FeltNy = En << MaskDiag1(61)
                            BrikkeDiag2Felt = En << MaskDiag2(63)
                            BrikkeDiag2FeltNy = En << MaskDiag2(61)

                            bbBrett.Brikker(FraRuteFarge, 4) = bbBrett.Brikker(FraRuteFarge, 4) Xor ((En << 61) Or (En << 63))
                            bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor ((En << 61) Or (En << 63))
                            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90Felt
                            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1Felt
                            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2Felt
                            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90FeltNy
                            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1FeltNy
                            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2FeltNy
                            bbBrett.RuteBrikkeNr(61) = 16
                            bbBrett.RuteFarge(61) = 1
                            bbBrett.RuteBrikkeNr(63) = 0
                            bbBrett.RuteFarge(63) = 2
                        End If
                    End If
            End Select
        End If

        ‘Dronningoppgradering hvis bonde til bunnrekka
        If FraRuteFarge = 0 Then ‘Bonde blir dronning Hvit
            ' Promotion: a White pawn reaching rank 8 (bits 56..63) becomes a queen under the same
            ' piece number, its bit moving from the pawn board to the queen board. The hash, pawn
            ' hash and pawn score steps below use FraBrikkeType, which still holds 1.
            If ((Full(8) And TilFelt)) > 0 And (FraBrikkeType = En) Then
                lUFlytt.NyDronning = True
                bbBrett.Brikker(0, 1) = bbBrett.Brikker(0, 1) Xor TilFelt
                bbBrett.Brikker(0, 5) = bbBrett.Brikker(0, 5) Xor TilFelt
                bbBrett.BrikkeType(0, FraRuteNr) = 5

                ' Material rises by 975 - 100 = 875; the pawn count drops and the queen count
                ' rises, capped at 2.
                bbBrett.Poeng(0) = bbBrett.Poeng(0) + BrikkePoeng(5) - BrikkePoeng(1)
                bbBrett.AntBrikker(0, 1) = bbBrett.AntBrikker(0, 1) - 1
                bbBrett.AntBrikker(0, 5) = bbBrett.AntBrikker(0, 5) + 1
                If bbBrett.AntBrikker(0, 5) > 2 Then bbBrett.AntBrikker(0, 5) = 2
            Else
                lUFlytt.NyDronning = False
            End If

        Else  ‘Bonde blir dronning Sort
            ' Black promotion on rank 1 (bits 0..7), the same steps as White's.
            If (Full(1) And TilFelt) And FraBrikkeType = 1 Then
                lUFlytt.NyDronning = True
                bbBrett.Brikker(1, 1) = bbBrett.Brikker(1, 1) Xor TilFelt
                bbBrett.Brikker(1, 5) = bbBrett.Brikker(1, 5) Xor TilFelt
                bbBrett.BrikkeType(1, FraRuteNr) = 5
                bbBrett.Poeng(1) = bbBrett.Poeng(1) + BrikkePoeng(5) - BrikkePoeng(1)
                bbBrett.AntBrikker(1, 1) = bbBrett.AntBrikker(1, 1) - 1
                bbBrett.AntBrikker(1, 5) = bbBrett.AntBrikker(1, 5) + 1
                If bbBrett.AntBrikker(1, 5) > 2 Then bbBrett.AntBrikker(1, 5) = 2
            Else
                lUFlytt.NyDronning = False
            End If
        End If

        ' Puts the mover's key in at Til and removes the old en passant key; the key for the new
        ' file is added after the en passant step, so the hash holds one en passant key at a time.
        bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(FraRuteFarge, FraRuteNr, FraBrikkeType, Til)
        bbBrett.Zobrist = bbBrett.Zobrist Xor ZPessent(bbBrett.Pessent) ‘Fjerner gammel pessent

        lUFlytt.SPessent = False
        ' The en passant file lasts one move: cleared here and set again below only after a
        ' two-step pawn move next to an enemy pawn.
        If bbBrett.Pessent > 0 Then bbBrett.Pessent = Null
        If FraBrikkeType = 1 Then ‘Bondeutvikling
            bbBrett.Trekk50 = 0
            If FraRuteFarge = 0 Then ‘Hvit bonde flyttes
                ' Two-step move: the file (1..8 from Rute2X) is stored only when a Black pawn
                ' stands on Til - 1 or Til + 1; RuteNr > 1 and RuteNr < 8 keep a pawn on the edge
                ' files from reading a square on the next rank. 12 to 28 with a Black pawn on 27
                ' sets Pessent = 5.
                If (Til - Fra) = 16 Then
                    RuteNr = Rute2X(Fra)
                    If bbBrett.RuteFarge(Til - 1) = 1 And bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(Til - 1)) = 1 And RuteNr > 1 Then
                        bbBrett.Pessent = RuteNr
                    End If
                    If bbBrett.RuteFarge(Til + 1) = 1 And bbBrett.BrikkeType(1, bbBrett.RuteBrikkeNr(Til + 1)) = 1 And RuteNr < 8 Then
                        bbBrett.Pessent = RuteNr
                    End If
                ElseIf Not ((Til - Fra) = 8) And TilRuteFarge = 2 Then
                    lUFlytt.SPessent = True
                    ' The victim's number is read before its square arrays are cleared.
                    PessentBrikkeNr = bbBrett.RuteBrikkeNr(Til - 8)
                    lUFlytt.PBrikkeNr = PessentBrikkeNr
                    PessentFelt = En << (Til - Åtte)
                    bbBrett.Brikker90 = bbBrett.Brikker90 Xor (En << Mask90(Til - 8))
                    bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor (En << MaskDiag1(Til - 8))
                    bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor (En << MaskDiag2(Til - 8))
                    ' The victim's bit leaves Black's union and pawn board.
                    bbBrett.Brikker(1, 0) = bbBrett.Brikker(1, 0) Xor PessentFelt
                    bbBrett.Brikker(1, 1) = bbBrett.Brikker(1, 1) Xor PessentFelt
                    bbBrett.BrikkePlass(1, PessentBrikkeNr) = 64
                    bbBrett.BrikkeType(1, PessentBrikkeNr) = 0
                    bbBrett.Poeng(1) = bbBrett.Poeng(1) - 100
                    bbBrett.TilleggsBPoeng(1) = bbBrett.TilleggsBPoeng(1) - BrikkeEval(1, 1, Til - 8)
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(1, PessentBrikkeNr, 1, (Til - 8))
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(1, PessentBrikkeNr, 1, 64)
                    bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(1, PessentBrikkeNr, 1, (Til - 8))
                    bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(1, PessentBrikkeNr, 1, 64)
                    bbBrett.RuteFarge(Til - 8) = 2
                    bbBrett.RuteBrikkeNr(Til - 8) = 0
                    bbBrett.AntBrikker(1, 1) = bbBrett.AntBrikker(1, 1) - 1
                    ' Clears the captured pawn's masks.
                    Call OppdaterSBrikkeTrekk(PessentBrikkeNr, 0)

                End If
            Else ‘Sort bonde flyttes
                ' Black two-step: the same rule with White pawns as neighbours.
                If (Fra - Til) = 16 Then
                    RuteNr = Rute2X(Fra)
                    If bbBrett.RuteFarge(Til - 1) = 0 And bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(Til - 1)) = 1 And RuteNr > 1 Then
                        bbBrett.Pessent = RuteNr
                    End If
                    If bbBrett.RuteFarge(Til + 1) = 0 And bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(Til + 1)) = 1 And RuteNr < 8 Then
                        bbBrett.Pessent = RuteNr
                    End If
                ElseIf Not ((Fra - Til) = 8) And TilRuteFarge = 2 Then
                    lUFlytt.SPessent = True
                    PessentBrikkeNr = bbBrett.RuteBrikkeNr(Til + 8)
                    lUFlytt.PBrikkeNr = PessentBrikkeNr
                    PessentFelt = En << (Til + Åtte)
                    bbBrett.Brikker90 = bbBrett.Brikker90 Xor (En << Mask90(Til + 8))
                    bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor (En << MaskDiag1(Til + 8))
                    bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor (En << MaskDiag2(Til + 8))
                    bbBrett.Brikker(0, 0) = bbBrett.Brikker(0, 0) Xor PessentFelt
                    bbBrett.Brikker(0, 1) = bbBrett.Brikker(0, 1) Xor PessentFelt
                    bbBrett.BrikkePlass(0, PessentBrikkeNr) = 64
                    bbBrett.BrikkeType(0, PessentBrikkeNr) = 0
                    bbBrett.Poeng(0) = bbBrett.Poeng(0) - 100
                    bbBrett.TilleggsBPoeng(0) = bbBrett.TilleggsBPoeng(0) - BrikkeEval(0, 1, Til + 8)
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(0, PessentBrikkeNr, 1, (Til + 8))
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(0, PessentBrikkeNr, 1, 64)
                    bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(0, PessentBrikkeNr, 1, (Til + 8))
                    bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(0, PessentBrikkeNr, 1, 64)
                    bbBrett.RuteFarge(Til + 8) = 2
                    bbBrett.RuteBrikkeNr(Til + 8) = 0
                    bbBrett.AntBrikker(0, 1) = bbBrett.AntBrikker(0, 1) - 1
                    Call OppdaterHBrikkeTrekk(PessentBrikkeNr, 0)
                End If
            End If
        End If

        ' Adds the key for the new en passant file, 0 when none.
        bbBrett.Zobrist = bbBrett.Zobrist Xor ZPessent(bbBrett.Pessent)


        ' Positional sum changes by value at Til minus value at Fra; for pawns the pawn hash moves
        ' from Fra to Til too.
        If FraBrikkeType = 1 Then
            bbBrett.TilleggsBPoeng(FraRuteFarge) = bbBrett.TilleggsBPoeng(FraRuteFarge) + BrikkeEval(FraRuteFarge, FraBrikkeType, Til) - BrikkeEval(FraRuteFarge, FraBrikkeType, Fra)

            bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(FraRuteFarge, FraRuteNr, FraBrikkeType, Fra)
            bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(FraRuteFarge, FraRuteNr, FraBrikkeType, Til)
        Else
            bbBrett.TilleggsPoeng(FraRuteFarge) = bbBrett.TilleggsPoeng(FraRuteFarge) + BrikkeEval(FraRuteFarge, FraBrikkeType, Til) - BrikkeEval(FraRuteFarge, FraBrikkeType, Fra)
        End If

        ' Final refresh after castling, promotion and en passant changed the unions.
        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)

        ‘Kan bare en brikke under sjakk gjøre trekk
        ‘Kan4 bare den som har sjakk flytte, eller en brikke
        ‘som hindrer den andres konge fra å bli i sjakk.

        lUFlytt.Sjakk = bbBrett.Sjakk

        ' Legality of the move for the mover. After a check, after en passant (two pawns leave
        ' their squares) or after a king move, FullSjakkSjekk tests the mover's king square in
        ' full; the square is read after the move, so a king move tests its new square.
        Kontroll = True
        KongeRute = bbBrett.BrikkePlass(FraRuteFarge, 13)
        If bbBrett.Sjakk Or lUFlytt.SPessent Or FraRuteNr = 13 Then
            Kontroll = FullSjakkSjekk(bbBrett, KongeRute, FraRuteFarge)
            If Not Kontroll Then GoTo Slutt2
        Else

            ' Otherwise only a pin can make the move illegal: Fra lies on a line with the king,
            ' Til is off that direction, and nothing stands between Fra and the king. The walk
            ' from Fra follows RetnFlytt(RetnGenerell); an enemy rook or queen on a straight line
            ' (codes below 5) or bishop or queen on a diagonal (5 and up) makes Kontroll False.
            RetnGenerell = RetnSEE(Fra, KongeRute)
            If Not RetnGenerell = Null And Not RetnSEE(Til, KongeRute) = RetnGenerell Then
                ' Pieces between Fra and the king shield it, so there is no pin and the check test
                ' follows.
                If (BImellom(Fra, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) Then GoTo slutt
                Rute = Fra
                Fant = False
                While Not Fant
                    If bbBrett.RuteFarge(Rute) < 2 Then
                        Fiende = bbBrett.BrikkeType(bbBrett.RuteFarge(Rute), bbBrett.RuteBrikkeNr(Rute))
                        If Not bbBrett.RuteFarge(Rute) = FraRuteFarge Then
                            If RetnGenerell < 5 Then
                                If Fiende = 4 Or Fiende = 5 Then
                                    Kontroll = False
                                    GoTo Slutt2
                                End If
                            Else
                                If Fiende = 3 Or Fiende = 5 Then
                                    Kontroll = False
                                    GoTo Slutt2
                                End If
                            End If
                        Else
                            Exit While
                        End If
                        Fant = True
                    End If
                    ' The walk also ends when RetnStop is true for the current square.
                    If Not RetnStop(RetnGenerell, Rute) Then
                        Rute = Rute + RetnFlytt(RetnGenerell)
                    Else
                        Fant = True
                    End If
                End While

            End If
        End If
' Check on the opponent, whose king square is read next. First a direct check by the moved piece
' from Til, by its type; a line check needs RetnSEE to give a direction the type moves along and
' BImellom to hold no pieces.
slutt:
        KongeRute = bbBrett.BrikkePlass(ByttFarge(FraRuteFarge), 13)
        Sjakk = False
        Select Case FraBrikkeType
            Case 1  ‘Bonde
                If FraRuteFarge = 0 Then ‘Hvit
                    ' A pawn reaching the last rank is now a queen, so any line direction to the
                    ' king counts.
                    If Til > 55 Then
                        RetnGenerell = RetnSEE(Til, KongeRute)
                        If RetnGenerell > 0 Then
                            If (BImellom(Til, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) > 0 Then
                            Else
                                Sjakk = True
                            End If
                        End If
                    ElseIf (BondeTabellSSkrå(KongeRute) And En << Til) > 0 Then
                        Sjakk = True
                    End If
                    ' This diagonal pawn test runs for every White pawn move, promotion or not.
                    If (BondeTabellSSkrå(KongeRute) And En << Til) > 0 Then
                        Sjakk = True
                    End If
                Else
                    If Til < 8 Then
                        RetnGenerell = RetnSEE(Til, KongeRute)
                        If RetnGenerell > 0 Then
                            If (BImellom(Til, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) > 0 Then
                            Else
                                Sjakk = True
                            End If
                        End If
                    ElseIf (BondeTabellHSkrå(KongeRute) And En << Til) > 0 Then
                        Sjakk = True
                    End If
                End If
            ' A knight checks when Til is a knight step from the king.
            Case 2 ‘Kan bare være springer
                If (SpringerTabell(KongeRute) And En << Til) > 0 Then Sjakk = True
            ' A bishop checks only along a diagonal, codes 5 and up, with no pieces between.
            Case 3 ‘Kan bare være løper
                RetnGenerell = RetnSEE(Til, KongeRute)
                If RetnGenerell > 4 Then
                    If (BImellom(Til, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) > 0 Then
                    Else
                        Sjakk = True
                    End If
                End If
            ' A rook checks only along a rank or file, codes 1 to 4.
            Case 4 ‘Kan bare være tårn
                RetnGenerell = RetnSEE(Til, KongeRute)
                If RetnGenerell > 0 And RetnGenerell < 5 Then
                    If (BImellom(Til, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) > 0 Then
                    Else
                        Sjakk = True
                    End If
                End If
            ' A queen checks along any line direction.
            Case 5 ‘Dronning
                RetnGenerell = RetnSEE(Til, KongeRute)
                If RetnGenerell > 0 Then
                    If (BImellom(Til, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) > 0 Then
                    Else
                        Sjakk = True
                    End If
                End If
            ' A king move gives check only through a castle: the rook's new square (3 or 5 for
            ' White, 59 or 61 for Black) is tested for a straight line to the enemy king.
            Case 6 ‘Kan være rokadetårn som flyttes til sjakk
                If lUFlytt.Rokering > 0 Then
                    If FraRuteFarge = 0 Then
                        If Til = 2 Then
                            RokadeNr = 3
                        Else
                            RokadeNr = 5
                        End If
                        RetnGenerell = RetnSEE(RokadeNr, KongeRute)
                        If RetnGenerell > 0 And RetnGenerell < 5 Then
                            If (BImellom(RokadeNr, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) > 0 Then
                            Else
                                Sjakk = True
                            End If
                        End If
                    Else
                        If Til = 58 Then
                            RokadeNr = 59
                        Else
                            RokadeNr = 61
                        End If
                        RetnGenerell = RetnSEE(RokadeNr, KongeRute)
                        If RetnGenerell > 0 And RetnGenerell < 5 Then
                            If (BImellom(RokadeNr, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) > 0 Then
                            Else
                                Sjakk = True
                            End If
                        End If
                    End If
                End If
        End Select

        ' No direct check, so look for a discovered one: Fra on a line to the enemy king, Til off
        ' that direction, no pieces between; the walk from Fra finds the first piece, and a rook
        ' or queen of the mover on a straight line, or bishop or queen on a diagonal, gives check.
        ' Sjakk is reset first.
        If Sjakk = False Then
            bbBrett.Sjakk = False
            RetnGenerell = RetnSEE(Fra, KongeRute)
            If Not RetnGenerell = Null And Not RetnSEE(Til, KongeRute) = RetnGenerell Then
                ' A piece between Fra and the enemy king blocks any discovered check through Fra,
                ' so only the en passant test remains.
                If (BImellom(Fra, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) Then
                    GoTo kontrollslutt
                End If
                Rute = Fra
                Fant = False
                While Not Fant
                    If bbBrett.RuteFarge(Rute) < 2 Then
                        ' FraBrikkeType is no longer needed for the mover and now holds the type
                        ' the walk finds.
                        FraBrikkeType = bbBrett.BrikkeType(bbBrett.RuteFarge(Rute), bbBrett.RuteBrikkeNr(Rute))
                        ' A piece of the mover's colour can give the check; one of the king's
                        ' colour only blocks and ends the walk.
                        If Not bbBrett.RuteFarge(Rute) = ByttFarge(FraRuteFarge) Then
                            If RetnGenerell < 5 Then
                                If FraBrikkeType = 4 Or FraBrikkeType = 5 Then
                                    bbBrett.Sjakk = True
                                    GoTo Slutt2
                                End If
                            Else
                                If FraBrikkeType = 3 Or FraBrikkeType = 5 Then
                                    bbBrett.Sjakk = True
                                    GoTo Slutt2
                                End If
                            End If
                        End If
                        Fant = True
                    End If
                    If Not RetnStop(RetnGenerell, Rute) Then
                        Rute = Rute + RetnFlytt(RetnGenerell)
                    Else
                        Fant = True
                    End If
                End While
            End If
kontrollslutt:
            ' En passant empties a second square, the captured pawn's: Til - 8 after a White
            ' capture, Til + 8 after a Black one. The same discovered-check walk is repeated from
            ' it.
            If lUFlytt.SPessent Then
                If FraRuteFarge = 0 Then
                    PessentRute = Til - 8
                Else
                    PessentRute = Til + 8
                End If
                ' Needs the pawn square on a line to the enemy king with Til off that direction.
                RetnGenerell = RetnSEE(PessentRute, KongeRute)
                If Not RetnGenerell = Null And Not RetnSEE(Til, KongeRute) = RetnGenerell Then
                    If (BImellom(PessentRute, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) Then GoTo Slutt2
                    Rute = PessentRute
                    Fant = False
                    While Not Fant
                        If bbBrett.RuteFarge(Rute) < 2 Then
                            FraBrikkeType = bbBrett.BrikkeType(bbBrett.RuteFarge(Rute), bbBrett.RuteBrikkeNr(Rute))
                            If Not bbBrett.RuteFarge(Rute) = ByttFarge(FraRuteFarge) Then
                                If RetnGenerell < 5 Then
                                    If FraBrikkeType = 4 Or FraBrikkeType = 5 Then
                                        bbBrett.Sjakk = True
                                        GoTo Slutt2
                                    End If
                                Else
                                    If FraBrikkeType = 3 Or FraBrikkeType = 5 Then
                                        bbBrett.Sjakk = True
                                        GoTo Slutt2
                                    End If
                                End If
                            End If
                            Fant = True
                        End If
                        If Not RetnStop(RetnGenerell, Rute) Then
                            Rute = Rute + RetnFlytt(RetnGenerell)
                        Else
                            Fant = True
                        End If
                    End While
                End If
            End If
        Else
            ' Direct check found.
            bbBrett.Sjakk = True
        End If
' Kontroll is True unless the legality test failed; on failure bbBrett.Sjakk keeps its value from
' before the move.
Slutt2:
        Return Kontroll
    End Function
    ''' <summary>
    ''' Flytt for a White knight, reached through Flytt2 when Tur is 0. With no castle, promotion or
    ''' en passant it saves less: Black's castling rights and Black's pawn score, which a capture
    ''' can change. A captured piece is taken as Black, and the king tested for legality is White's.
    ''' </summary>
    Public Function FlyttHSpringer(ByVal Fra As Byte, ByVal Til As Byte, ByRef lUFlytt As UFlyttType) As Boolean
        Dim TestFelt As ULong
        Dim Kontroll As Boolean
        lUFlytt.Fra = Fra
        lUFlytt.Til = Til
        Dim Fant As Boolean


        bbBrett.Trekk = bbBrett.Trekk + 1
        lUFlytt.Trekk50 = bbBrett.Trekk50
        bbBrett.Trekk50 = bbBrett.Trekk50 + 1
        bbBrett.Tur = ByttFarge(bbBrett.Tur)
        lUFlytt.Pessent = bbBrett.Pessent
        lUFlytt.Rokade1 = bbBrett.Rokade(1)

        lUFlytt.Brikker90 = bbBrett.Brikker90
        lUFlytt.BrikkerDiag1 = bbBrett.BrikkerDiag1
        lUFlytt.BrikkerDiag2 = bbBrett.BrikkerDiag2

        lUFlytt.Zobrist = bbBrett.Zobrist
        lUFlytt.BondeZobrist = bbBrett.BondeZobrist
        lUFlytt.TilleggsPoeng0 = bbBrett.TilleggsPoeng(0)
        lUFlytt.TilleggsPoeng1 = bbBrett.TilleggsPoeng(1)
        lUFlytt.TilleggsBPoeng1 = bbBrett.TilleggsBPoeng(1)

        Dim TilRuteFarge As Byte
        Dim FraRuteFarge As Byte
        Dim FraRuteNr As Byte
        Dim FraBrikkeType As Byte
        Dim TilBrikkeNr As Byte
        Dim TilBrikkeType As Byte
        Dim Fiende As Byte
        Dim KongeRute As Byte
        Dim RetnGenerell As Byte
        Dim Rute As Byte
        Dim Brikke90Felt As ULong
        Dim Brikke90FeltNy As ULong
        Dim BrikkeDiag1Felt As ULong
        Dim BrikkeDiag1FeltNy As ULong
        Dim BrikkeDiag2Felt As ULong
        Dim BrikkeDiag2FeltNy As ULong
        Dim Diag2Rad As ULong
        Dim Rad1 As ULong
        Dim Diag2 As ULong

        FraRuteFarge = bbBrett.RuteFarge(Fra)
        FraRuteNr = bbBrett.RuteBrikkeNr(Fra)
        FraBrikkeType = bbBrett.BrikkeType(FraRuteFarge, FraRuteNr)
        lUFlytt.BrikkeType = FraBrikkeType
        TilRuteFarge = bbBrett.RuteFarge(Til)

        bbBrett.Zobrist = bbBrett.Zobrist Xor 1

        Brikke90Felt = En << Mask90(Fra)
        Brikke90FeltNy = En << Mask90(Til)
        BrikkeDiag1Felt = En << MaskDiag1(Fra)
        BrikkeDiag1FeltNy = En << MaskDiag1(Til)
        BrikkeDiag2Felt = En << MaskDiag2(Fra)
        BrikkeDiag2FeltNy = En << MaskDiag2(Til)

        bbBrett.BrikkePlass(FraRuteFarge, FraRuteNr) = Til
        bbBrett.Brikker(FraRuteFarge, FraBrikkeType) = bbBrett.Brikker(FraRuteFarge, FraBrikkeType) Xor (En << Fra)
        bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor (En << Fra)
        bbBrett.Brikker(FraRuteFarge, FraBrikkeType) = bbBrett.Brikker(FraRuteFarge, FraBrikkeType) Xor (En << Til)
        bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor (En << Til)
        bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90Felt
        bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1Felt
        bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2Felt

        bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(FraRuteFarge, FraRuteNr, FraBrikkeType, Fra)

        ' Capture: the same steps as in Flytt, with the victim Black.
        If TilRuteFarge <> 2 Then
            bbBrett.Trekk50 = 0
            TilBrikkeNr = bbBrett.RuteBrikkeNr(Til)
            TilBrikkeType = bbBrett.BrikkeType(TilRuteFarge, TilBrikkeNr)
            bbBrett.AntBrikker(TilRuteFarge, TilBrikkeType) = bbBrett.AntBrikker(TilRuteFarge, TilBrikkeType) - 1
            bbBrett.BrikkePlass(TilRuteFarge, TilBrikkeNr) = 64
            bbBrett.BrikkeType(TilRuteFarge, TilBrikkeNr) = 0
            bbBrett.Brikker(TilRuteFarge, TilBrikkeType) = bbBrett.Brikker(TilRuteFarge, TilBrikkeType) Xor (En << Til)
            bbBrett.Brikker(TilRuteFarge, 0) = bbBrett.Brikker(TilRuteFarge, 0) Xor (En << Til)
            lUFlytt.BrikkeTypeSlått = TilBrikkeType
            lUFlytt.BrikkeNrTil = TilBrikkeNr
            bbBrett.Poeng(TilRuteFarge) = bbBrett.Poeng(TilRuteFarge) - BrikkePoeng(TilBrikkeType)

            If TilBrikkeType = 1 Then
                bbBrett.TilleggsBPoeng(TilRuteFarge) = bbBrett.TilleggsBPoeng(TilRuteFarge) - BrikkeEval(TilRuteFarge, 1, Til)
                bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, Til)
                bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, 64)
            Else
                bbBrett.TilleggsPoeng(TilRuteFarge) = bbBrett.TilleggsPoeng(TilRuteFarge) - BrikkeEval(TilRuteFarge, TilBrikkeType, Til)
            End If
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, Til)
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, 64)
            IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
            IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)
            ' Clears the captured Black piece's masks.
            Call OppdaterSBrikkeTrekk(TilBrikkeNr, 0)
        Else
            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90FeltNy
            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1FeltNy
            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2FeltNy
            lUFlytt.BrikkeTypeSlått = 0
            lUFlytt.BrikkeNrTil = 0
        End If

        bbBrett.RuteBrikkeNr(Til) = FraRuteNr
        bbBrett.RuteFarge(Til) = FraRuteFarge
        bbBrett.RuteBrikkeNr(Fra) = 0
        bbBrett.RuteFarge(Fra) = 2

        ' Capturing Black's rook 9 or 16 removes the matching Black right; TilBrikkeNr is 0 on a
        ' quiet move.
        If bbBrett.Rokade(ByttFarge(FraRuteFarge)) > 0 Then
            Select Case TilBrikkeNr
                Case 9 ‘Tårn

                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
                    bbBrett.Rokade(ByttFarge(FraRuteFarge)) = bbBrett.Rokade(ByttFarge(FraRuteFarge)) And 1
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))

                Case 16 ‘Tårn
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
                    bbBrett.Rokade(ByttFarge(FraRuteFarge)) = bbBrett.Rokade(ByttFarge(FraRuteFarge)) And 2
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
            End Select
        End If

        bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(FraRuteFarge, FraRuteNr, FraBrikkeType, Til)


        ' Any knight move clears the en passant file; the hash swaps the old key for the key of 0.
        If bbBrett.Pessent > 0 Then
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZPessent(bbBrett.Pessent)
            bbBrett.Pessent = Null
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZPessent(bbBrett.Pessent)
        End If

        ' The knight's positional value changes by BrikkeEval at Til minus BrikkeEval at Fra.
        bbBrett.TilleggsPoeng(FraRuteFarge) = bbBrett.TilleggsPoeng(FraRuteFarge) + BrikkeEval(FraRuteFarge, FraBrikkeType, Til) - BrikkeEval(FraRuteFarge, FraBrikkeType, Fra)

        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)

        ‘Kan bare en brikke under sjakk gjøre trekk
        ‘Kan4 bare den som har sjakk flytte, eller en brikke
        ‘som hindrer den andres konge fra å bli i sjakk.
        lUFlytt.Sjakk = bbBrett.Sjakk

        ' Legality: the White king has not moved. If White was in check, its square is tested
        ' against Black knights, pawns and sliders; Brikke90Felt, Diag2Rad, Rad1 and Diag2 are
        ' reused for the rank, file, diagonal-1 and diagonal-2 results.
        KongeRute = bbBrett.BrikkePlass(0, 13) ‘Konge Hvit
        RetnGenerell = RetnSEE(Fra, KongeRute)
        Kontroll = True
        If bbBrett.Sjakk Then
            TestFelt = (bbBrett.Brikker(1, 0) Or bbBrett.Brikker(0, 0)) ‘Alle brikker
            TestFelt >>= RadSkift(KongeRute)
            TestFelt = TestFelt And &H3F
            Brikke90Felt = RadTabell(KongeRute, TestFelt)
            TestFelt = bbBrett.Brikker90 >> KolSkift(KongeRute)
            TestFelt = TestFelt And &H3F
            Diag2Rad = KolTabell(KongeRute, TestFelt)
            TestFelt = bbBrett.BrikkerDiag1 >> Diag1Skift(KongeRute)
            TestFelt = TestFelt And &H3F
            Rad1 = Diag1Tabell(KongeRute, TestFelt)
            TestFelt = bbBrett.BrikkerDiag2 >> Diag2Skift(KongeRute)
            TestFelt = TestFelt And &H3F
            Diag2 = Diag2Tabell(KongeRute, SnuddSisteLinje(TestFelt))
            If (SpringerTabell(KongeRute) And bbBrett.Brikker(1, 2)) > 0 Or (BondeTabellHSkrå(KongeRute) And bbBrett.Brikker(1, 1)) > 0 Or ((Brikke90Felt Or Diag2Rad) And (bbBrett.Brikker(1, 4) Or bbBrett.Brikker(1, 5))) > 0 Or ((Rad1 Or Diag2) And (bbBrett.Brikker(1, 3) Or bbBrett.Brikker(1, 5))) > 0 Then
                Kontroll = False
                GoTo kontrollslutt
            End If
        Else
            ' Otherwise only a pin can make the move illegal; a knight step never stays on a rank,
            ' file or diagonal, so Til need not be compared.
            If Not RetnGenerell = Null Then
                If (BImellom(Fra, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) Then GoTo slutt
                Rute = Fra
                Fant = False
                While Not Fant
                    If bbBrett.RuteFarge(Rute) < 2 Then
                        Fiende = bbBrett.BrikkeType(bbBrett.RuteFarge(Rute), bbBrett.RuteBrikkeNr(Rute))
                        ' A White piece ends the pin walk; a Black rook or queen on a straight
                        ' line, or bishop or queen on a diagonal, makes the move illegal.
                        If Not bbBrett.RuteFarge(Rute) = 0 Then
                            If RetnGenerell < 5 Then
                                If Fiende = 4 Or Fiende = 5 Then
                                    Kontroll = False
                                    GoTo kontrollslutt
                                End If
                            Else
                                If Fiende = 3 Or Fiende = 5 Then
                                    Kontroll = False
                                    GoTo kontrollslutt
                                End If
                            End If
                        Else
                            Exit While
                        End If
                        Fant = True
                    End If
                    If Not RetnStop(RetnGenerell, Rute) Then
                        Rute = Rute + RetnFlytt(RetnGenerell)
                    Else
                        Fant = True
                    End If
                End While
            End If
        End If

slutt:
        ' Check on Black: a direct knight check from Til, else a discovered check along the line
        ' from Fra, where the walk sets Sjakk and leaves with Exit While.
        KongeRute = bbBrett.BrikkePlass(1, 13) ‘Konge Sort

        If (SpringerTabell(KongeRute) And En << Til) > 0 Then
            bbBrett.Sjakk = True
        Else
            bbBrett.Sjakk = False
            RetnGenerell = RetnSEE(Fra, KongeRute)
            If Not RetnGenerell = Null Then
                If (BImellom(Fra, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) Then
                    GoTo kontrollslutt
                End If
                Rute = Fra
                Fant = False
                While Not Fant
                    If bbBrett.RuteFarge(Rute) < 2 Then
                        FraBrikkeType = bbBrett.BrikkeType(bbBrett.RuteFarge(Rute), bbBrett.RuteBrikkeNr(Rute))
                        If Not bbBrett.RuteFarge(Rute) = 1 Then
                            If RetnGenerell < 5 Then
                                If FraBrikkeType = 4 Or FraBrikkeType = 5 Then
                                    bbBrett.Sjakk = True
                                    Exit While
                                End If
                            Else
                                If FraBrikkeType = 3 Or FraBrikkeType = 5 Then
                                    bbBrett.Sjakk = True
                                    Exit While
                                End If
                            End If
                        End If
                        Fant = True
                    End If
                    If Not RetnStop(RetnGenerell, Rute) Then
                        Rute = Rute + RetnFlytt(RetnGenerell)
                    Else
                        Fant = True
                    End If
                End While
            End If
        End If

kontrollslutt:
        Return Kontroll
    End Function
    ''' <summary>
    ''' Black knight twin of FlyttHSpringer: saves White's castling rights and pawn score, takes a
    ''' captured piece as White, tests Black's king for legality and White's for check.
    ''' </summary>
    Public Function FlyttSSpringer(ByVal Fra As Byte, ByVal Til As Byte, ByRef lUFlytt As UFlyttType) As Boolean
        Dim TestFelt As ULong
        Dim Kontroll As Boolean
        lUFlytt.Fra = Fra
        lUFlytt.Til = Til
        Dim Fant As Boolean


        bbBrett.Trekk = bbBrett.Trekk + 1
        lUFlytt.Trekk50 = bbBrett.Trekk50
        bbBrett.Trekk50 = bbBrett.Trekk50 + 1
        bbBrett.Tur = ByttFarge(bbBrett.Tur)
        lUFlytt.Pessent = bbBrett.Pessent
        ' A Black knight move can change only White's rights, by capturing rook 9 or 16.
        lUFlytt.Rokade0 = bbBrett.Rokade(0)

        lUFlytt.Brikker90 = bbBrett.Brikker90
        lUFlytt.BrikkerDiag1 = bbBrett.BrikkerDiag1
        lUFlytt.BrikkerDiag2 = bbBrett.BrikkerDiag2

        lUFlytt.Zobrist = bbBrett.Zobrist
        lUFlytt.BondeZobrist = bbBrett.BondeZobrist
        lUFlytt.TilleggsPoeng0 = bbBrett.TilleggsPoeng(0)
        lUFlytt.TilleggsPoeng1 = bbBrett.TilleggsPoeng(1)

        lUFlytt.TilleggsBPoeng0 = bbBrett.TilleggsBPoeng(0)

        Dim TilRuteFarge As Byte
        Dim FraRuteFarge As Byte
        Dim FraRuteNr As Byte
        Dim FraBrikkeType As Byte
        Dim TilBrikkeNr As Byte
        Dim TilBrikkeType As Byte
        Dim Fiende As Byte
        Dim KongeRute As Byte
        Dim RetnGenerell As Byte
        Dim Rute As Byte
        Dim Brikke90Felt As ULong
        Dim Brikke90FeltNy As ULong
        Dim BrikkeDiag1Felt As ULong
        Dim BrikkeDiag1FeltNy As ULong
        Dim BrikkeDiag2Felt As ULong
        Dim BrikkeDiag2FeltNy As ULong
        Dim Diag2Rad As ULong
        Dim Rad1 As ULong
        Dim Diag2 As ULong

        FraRuteFarge = bbBrett.RuteFarge(Fra)
        FraRuteNr = bbBrett.RuteBrikkeNr(Fra)
        FraBrikkeType = bbBrett.BrikkeType(FraRuteFarge, FraRuteNr)
        lUFlytt.BrikkeType = FraBrikkeType
        TilRuteFarge = bbBrett.RuteFarge(Til)

        bbBrett.Zobrist = bbBrett.Zobrist Xor 1

        Brikke90Felt = En << Mask90(Fra)
        Brikke90FeltNy = En << Mask90(Til)
        BrikkeDiag1Felt = En << MaskDiag1(Fra)
        BrikkeDiag1FeltNy = En << MaskDiag1(Til)
        BrikkeDiag2Felt = En << MaskDiag2(Fra)
        BrikkeDiag2FeltNy = En << MaskDiag2(Til)

        bbBrett.BrikkePlass(FraRuteFarge, FraRuteNr) = Til
        bbBrett.Brikker(FraRuteFarge, FraBrikkeType) = bbBrett.Brikker(FraRuteFarge, FraBrikkeType) Xor (En << Fra)
        bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor (En << Fra)
        bbBrett.Brikker(FraRuteFarge, FraBrikkeType) = bbBrett.Brikker(FraRuteFarge, FraBrikkeType) Xor (En << Til)
        bbBrett.Brikker(FraRuteFarge, 0) = bbBrett.Brikker(FraRuteFarge, 0) Xor (En << Til)
        bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90Felt
        bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1Felt
        bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2Felt

        bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(FraRuteFarge, FraRuteNr, FraBrikkeType, Fra)

        If TilRuteFarge <> 2 Then
            bbBrett.Trekk50 = 0
            TilBrikkeNr = bbBrett.RuteBrikkeNr(Til)
            TilBrikkeType = bbBrett.BrikkeType(TilRuteFarge, TilBrikkeNr)
            bbBrett.AntBrikker(TilRuteFarge, TilBrikkeType) = bbBrett.AntBrikker(TilRuteFarge, TilBrikkeType) - 1
            bbBrett.BrikkePlass(TilRuteFarge, TilBrikkeNr) = 64
            bbBrett.BrikkeType(TilRuteFarge, TilBrikkeNr) = 0
            bbBrett.Brikker(TilRuteFarge, TilBrikkeType) = bbBrett.Brikker(TilRuteFarge, TilBrikkeType) Xor (En << Til)
            bbBrett.Brikker(TilRuteFarge, 0) = bbBrett.Brikker(TilRuteFarge, 0) Xor (En << Til)
            lUFlytt.BrikkeTypeSlått = TilBrikkeType
            lUFlytt.BrikkeNrTil = TilBrikkeNr
            bbBrett.Poeng(TilRuteFarge) = bbBrett.Poeng(TilRuteFarge) - BrikkePoeng(TilBrikkeType)

            If TilBrikkeType = 1 Then
                bbBrett.TilleggsBPoeng(TilRuteFarge) = bbBrett.TilleggsBPoeng(TilRuteFarge) - BrikkeEval(TilRuteFarge, 1, Til)
                bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, Til)
                bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, 64)
            Else
                bbBrett.TilleggsPoeng(TilRuteFarge) = bbBrett.TilleggsPoeng(TilRuteFarge) - BrikkeEval(TilRuteFarge, TilBrikkeType, Til)
            End If
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, Til)
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(TilRuteFarge, TilBrikkeNr, TilBrikkeType, 64)
            IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
            IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)
            ' Clears the captured White piece's masks.
            Call OppdaterHBrikkeTrekk(TilBrikkeNr, 0)
        Else
            bbBrett.Brikker90 = bbBrett.Brikker90 Xor Brikke90FeltNy
            bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Xor BrikkeDiag1FeltNy
            bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Xor BrikkeDiag2FeltNy
            lUFlytt.BrikkeTypeSlått = 0
            lUFlytt.BrikkeNrTil = 0
        End If

        bbBrett.RuteBrikkeNr(Til) = FraRuteNr
        bbBrett.RuteFarge(Til) = FraRuteFarge
        bbBrett.RuteBrikkeNr(Fra) = 0
        bbBrett.RuteFarge(Fra) = 2

        If bbBrett.Rokade(ByttFarge(FraRuteFarge)) > 0 Then
            Select Case TilBrikkeNr
                Case 9 ‘Tårn

                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
                    bbBrett.Rokade(ByttFarge(FraRuteFarge)) = bbBrett.Rokade(ByttFarge(FraRuteFarge)) And 1
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))

                Case 16 ‘Tårn
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
                    bbBrett.Rokade(ByttFarge(FraRuteFarge)) = bbBrett.Rokade(ByttFarge(FraRuteFarge)) And 2
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(ByttFarge(FraRuteFarge), bbBrett.Rokade(ByttFarge(FraRuteFarge)))
            End Select
        End If

        bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(FraRuteFarge, FraRuteNr, FraBrikkeType, Til)


        If bbBrett.Pessent > 0 Then
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZPessent(bbBrett.Pessent)
            bbBrett.Pessent = Null
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZPessent(bbBrett.Pessent)
        End If

        bbBrett.TilleggsPoeng(FraRuteFarge) = bbBrett.TilleggsPoeng(FraRuteFarge) + BrikkeEval(FraRuteFarge, FraBrikkeType, Til) - BrikkeEval(FraRuteFarge, FraBrikkeType, Fra)

        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)

        ‘Kan bare en brikke under sjakk gjøre trekk
        ‘Kan4 bare den som har sjakk flytte, eller en brikke
        ‘som hindrer den andres konge fra å bli i sjakk.
        lUFlytt.Sjakk = bbBrett.Sjakk

        ' Legality: the Black king has not moved; the same tests as in FlyttHSpringer with the
        ' colours swapped.
        KongeRute = bbBrett.BrikkePlass(1, 13) ‘Konge Sort
        RetnGenerell = RetnSEE(Fra, KongeRute)
        Kontroll = True
        If bbBrett.Sjakk Then
            TestFelt = (bbBrett.Brikker(1, 0) Or bbBrett.Brikker(0, 0)) ‘Alle brikker
            TestFelt >>= RadSkift(KongeRute)
            TestFelt = TestFelt And &H3F
            Brikke90Felt = RadTabell(KongeRute, TestFelt)
            TestFelt = bbBrett.Brikker90 >> KolSkift(KongeRute)
            TestFelt = TestFelt And &H3F
            Diag2Rad = KolTabell(KongeRute, TestFelt)
            TestFelt = bbBrett.BrikkerDiag1 >> Diag1Skift(KongeRute)
            TestFelt = TestFelt And &H3F
            Rad1 = Diag1Tabell(KongeRute, TestFelt)
            TestFelt = bbBrett.BrikkerDiag2 >> Diag2Skift(KongeRute)
            TestFelt = TestFelt And &H3F
            Diag2 = Diag2Tabell(KongeRute, SnuddSisteLinje(TestFelt))
            ' Attackers are White knights, pawns and sliders; White pawns are found with the Black
            ' pawn pattern from the king square.
            If (SpringerTabell(KongeRute) And bbBrett.Brikker(0, 2)) > 0 Or (BondeTabellSSkrå(KongeRute) And bbBrett.Brikker(0, 1)) > 0 Or ((Brikke90Felt Or Diag2Rad) And (bbBrett.Brikker(0, 4) Or bbBrett.Brikker(0, 5))) > 0 Or ((Rad1 Or Diag2) And (bbBrett.Brikker(0, 3) Or bbBrett.Brikker(0, 5))) > 0 Then
                Kontroll = False
                GoTo kontrollslutt
            End If
        Else
            If Not RetnGenerell = Null Then
                If (BImellom(Fra, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) Then GoTo slutt
                Rute = Fra
                Fant = False
                While Not Fant
                    If bbBrett.RuteFarge(Rute) < 2 Then
                        Fiende = bbBrett.BrikkeType(bbBrett.RuteFarge(Rute), bbBrett.RuteBrikkeNr(Rute))
                        If Not bbBrett.RuteFarge(Rute) = 1 Then
                            If RetnGenerell < 5 Then
                                If Fiende = 4 Or Fiende = 5 Then
                                    Kontroll = False
                                    GoTo kontrollslutt
                                End If
                            Else
                                If Fiende = 3 Or Fiende = 5 Then
                                    Kontroll = False
                                    GoTo kontrollslutt
                                End If
                            End If
                        Else
                            Exit While
                        End If
                        Fant = True
                    End If
                    If Not RetnStop(RetnGenerell, Rute) Then
                        Rute = Rute + RetnFlytt(RetnGenerell)
                    Else
                        Fant = True
                    End If
                End While
            End If
        End If

slutt:
        ' Check on White: direct knight check from Til, else a discovered check through Fra.
        KongeRute = bbBrett.BrikkePlass(0, 13) ‘Konge Hvit
        If (SpringerTabell(KongeRute) And En << Til) > 0 Then
            bbBrett.Sjakk = True
        Else
            bbBrett.Sjakk = False
            RetnGenerell = RetnSEE(Fra, KongeRute)
            If Not RetnGenerell = Null Then
                If (BImellom(Fra, KongeRute) And (bbBrett.Brikker(0, 0) Or bbBrett.Brikker(1, 0))) Then
                    GoTo kontrollslutt
                End If
                Rute = Fra
                Fant = False
                While Not Fant
                    If bbBrett.RuteFarge(Rute) < 2 Then
                        FraBrikkeType = bbBrett.BrikkeType(bbBrett.RuteFarge(Rute), bbBrett.RuteBrikkeNr(Rute))
                        If Not bbBrett.RuteFarge(Rute) = 0 Then
                            If RetnGenerell < 5 Then
                                If FraBrikkeType = 4 Or FraBrikkeType = 5 Then
                                    bbBrett.Sjakk = True
                                    Exit While
                                End If
                            Else
                                If FraBrikkeType = 3 Or FraBrikkeType = 5 Then
                                    bbBrett.Sjakk = True
                                    Exit While
                                End If
                            End If
                        End If
                        Fant = True
                    End If
                    If Not RetnStop(RetnGenerell, Rute) Then
                        Rute = Rute + RetnFlytt(RetnGenerell)
                    Else
                        Fant = True
                    End If
                End While
            End If
        End If

kontrollslutt:
        Return Kontroll
    End Function

    ''' <summary>
    ''' Takes back a move made by Flytt, given the same lUFlytt while Tur still shows the side to
    ''' move after it. Saved fields are copied back; the mover is read on Til and XORed back to Fra,
    ''' then a captured piece, castling rook, promotion and en passant pawn are restored in that
    ''' order. Move masks and lists are not recomputed here.
    ''' </summary>
    Public Sub FlyttTilbake(ByVal lUFlytt As UFlyttType)
        Dim TilBrikkeType As Byte
        Dim Til As Byte
        Dim TilRuteFarge As Byte
        Dim TilRuteNr As Byte
        Dim NyBrikkeNr As Byte
        Dim NyBrikkeType As Byte
        Dim NyBrikkeFarge As Byte
        Dim Fra As Byte
        Dim PBrikkeFelt As ULong

        Dim FlyttFelt As ULong

        Til = lUFlytt.Til
        Fra = lUFlytt.Fra
        ' Trekk goes back one, Trekk50 comes from the snapshot, and Tur flips back to the mover.
        bbBrett.Trekk = bbBrett.Trekk - 1
        bbBrett.Trekk50 = lUFlytt.Trekk50
        bbBrett.Tur = ByttFarge(bbBrett.Tur)

        ' Both squares in one mask, so one XOR on the type board and on the union moves the piece
        ' back.
        FlyttFelt = (En << Til) Or (En << Fra)

        ' Colour, number and type are read on Til; after a promotion the type is already 5, which
        ' the NyDronning step counts on.
        TilRuteFarge = bbBrett.RuteFarge(Til)
        TilRuteNr = bbBrett.RuteBrikkeNr(Til)
        TilBrikkeType = bbBrett.BrikkeType(TilRuteFarge, TilRuteNr)
        NyBrikkeFarge = ByttFarge(TilRuteFarge)

        bbBrett.TilleggsPoeng(0) = lUFlytt.TilleggsPoeng0
        bbBrett.TilleggsPoeng(1) = lUFlytt.TilleggsPoeng1
        bbBrett.TilleggsBPoeng(0) = lUFlytt.TilleggsBPoeng0
        bbBrett.TilleggsBPoeng(1) = lUFlytt.TilleggsBPoeng1

        ' Rotated boards and hashes come back whole, which also covers the castling rook and the
        ' en passant pawn.
        bbBrett.Brikker90 = lUFlytt.Brikker90
        bbBrett.BrikkerDiag1 = lUFlytt.BrikkerDiag1
        bbBrett.BrikkerDiag2 = lUFlytt.BrikkerDiag2

        bbBrett.Zobrist = lUFlytt.Zobrist
        bbBrett.BondeZobrist = lUFlytt.BondeZobrist

        bbBrett.BrikkePlass(TilRuteFarge, TilRuteNr) = Fra
        ' After a promotion this toggles the queen board at Til and Fra; the NyDronning step then
        ' toggles Fra off the queen board and onto the pawn board. 52 to 60 promoted: queen bits
        ' 60 and 52 flip, then 52 flips back on the queen board and on in the pawn board.
        bbBrett.Brikker(TilRuteFarge, TilBrikkeType) = bbBrett.Brikker(TilRuteFarge, TilBrikkeType) Xor FlyttFelt
        bbBrett.Brikker(TilRuteFarge, 0) = bbBrett.Brikker(TilRuteFarge, 0) Xor FlyttFelt
        bbBrett.RuteBrikkeNr(Fra) = TilRuteNr
        bbBrett.RuteFarge(Fra) = TilRuteFarge

        ' The captured piece belongs to the side that did not move; it comes back on Til with the
        ' number, type and material from lUFlytt. After en passant BrikkeTypeSlått is 0, Til
        ' becomes empty, and the pawn is restored further down.
        If lUFlytt.BrikkeTypeSlått > 0 Then
            NyBrikkeNr = lUFlytt.BrikkeNrTil
            NyBrikkeType = lUFlytt.BrikkeTypeSlått
            bbBrett.AntBrikker(NyBrikkeFarge, NyBrikkeType) = bbBrett.AntBrikker(NyBrikkeFarge, NyBrikkeType) + 1
            bbBrett.BrikkePlass(NyBrikkeFarge, NyBrikkeNr) = Til
            bbBrett.BrikkeType(NyBrikkeFarge, NyBrikkeNr) = NyBrikkeType
            bbBrett.Brikker(NyBrikkeFarge, NyBrikkeType) = bbBrett.Brikker(NyBrikkeFarge, NyBrikkeType) Xor (En << Til)
            bbBrett.Brikker(NyBrikkeFarge, 0) = bbBrett.Brikker(NyBrikkeFarge, 0) Xor (En << Til)
            bbBrett.Poeng(NyBrikkeFarge) = bbBrett.Poeng(NyBrikkeFarge) + BrikkePoeng(NyBrikkeType)
            bbBrett.RuteBrikkeNr(Til) = NyBrikkeNr
            bbBrett.RuteFarge(Til) = NyBrikkeFarge
            IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
            IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)
        Else
            bbBrett.RuteBrikkeNr(Til) = Null
            bbBrett.RuteFarge(Til) = 2
        End If

        ' Rights and castle flags come from the snapshot, including any lost to a captured rook.
        bbBrett.Rokade(0) = lUFlytt.Rokade0
        bbBrett.Rokert(0) = lUFlytt.Rokert0
        bbBrett.Rokade(1) = lUFlytt.Rokade1
        bbBrett.Rokert(1) = lUFlytt.Rokert1

        ' Castle undo moves only the rook: Rokering 2 puts rook 9 back from 3 to 0 (Black 59 to
        ' 56), Rokering 1 rook 16 from 5 to 7 (Black 61 to 63); the king was moved back by the
        ' general step.
        If lUFlytt.Rokering > 0 Then
            If TilRuteFarge = 0 Then
                If lUFlytt.Rokering = 2 Then ‘Kort rokade Hvit
                    bbBrett.BrikkePlass(TilRuteFarge, 9) = 0
                    bbBrett.Brikker(TilRuteFarge, 4) = bbBrett.Brikker(TilRuteFarge, 4) Xor ((En << 0) Or (En << 3))
                    bbBrett.Brikker(TilRuteFarge, 0) = bbBrett.Brikker(TilRuteFarge, 0) Xor ((En << 0) Or (En << 3))
                    bbBrett.RuteBrikkeNr(0) = 9
                    bbBrett.RuteFarge(0) = 0
                    bbBrett.RuteBrikkeNr(3) = 0
                    bbBrett.RuteFarge(3) = 2
                Else  ‘Lang rokade hvit
                    bbBrett.BrikkePlass(TilRuteFarge, 16) = 7
                    bbBrett.Brikker(TilRuteFarge, 4) = bbBrett.Brikker(TilRuteFarge, 4) Xor ((En << 7) Or (En << 5))
                    bbBrett.Brikker(TilRuteFarge, 0) = bbBrett.Brikker(TilRuteFarge, 0) Xor ((En << 7) Or (En << 5))
                    bbBrett.RuteBrikkeNr(7) = 16
                    bbBrett.RuteFarge(7) = 0
                    bbBrett.RuteBrikkeNr(5) = 0
                    bbBrett.RuteFarge(5) = 2
                End If
            Else
                If lUFlytt.Rokering = 2 Then ‘Kort rokade Sort
                    bbBrett.BrikkePlass(TilRuteFarge, 9) = 56
                    bbBrett.Brikker(TilRuteFarge, 4) = bbBrett.Brikker(TilRuteFarge, 4) Xor ((En << 56) Or (En << 59))
                    bbBrett.Brikker(TilRuteFarge, 0) = bbBrett.Brikker(TilRuteFarge, 0) Xor ((En << 56) Or (En << 59))
                    bbBrett.RuteBrikkeNr(56) = 9
                    bbBrett.RuteFarge(56) = 1
                    bbBrett.RuteBrikkeNr(59) = 0
                    bbBrett.RuteFarge(59) = 2
                Else ‘Lang rokade sort
                    bbBrett.BrikkePlass(TilRuteFarge, 16) = 63
                    bbBrett.Brikker(TilRuteFarge, 4) = bbBrett.Brikker(TilRuteFarge, 4) Xor ((En << 61) Or (En << 63))
                    bbBrett.Brikker(TilRuteFarge, 0) = bbBrett.Brikker(TilRuteFarge, 0) Xor ((En << 61) Or (En << 63))
                    bbBrett.RuteBrikkeNr(63) = 16
                    bbBrett.RuteFarge(63) = 1
                    bbBrett.RuteBrikkeNr(61) = 0
                    bbBrett.RuteFarge(61) = 2
                End If
            End If
        End If
        ' Promotion undo: the piece on Fra goes from the queen board to the pawn board and back to
        ' type 1, material drops by 875, and the queen count drops only while above 0.
        If lUFlytt.NyDronning Then
            If TilRuteFarge = 0 Then
                bbBrett.Brikker(0, 1) = bbBrett.Brikker(0, 1) Xor (En << Fra)
                bbBrett.Brikker(0, 5) = bbBrett.Brikker(0, 5) Xor (En << Fra)
                bbBrett.BrikkeType(0, TilRuteNr) = 1
                bbBrett.Poeng(0) = bbBrett.Poeng(0) - (BrikkePoeng(5) - BrikkePoeng(1))
                bbBrett.AntBrikker(0, 1) = bbBrett.AntBrikker(0, 1) + 1
                If bbBrett.AntBrikker(0, 5) > Null Then
                    bbBrett.AntBrikker(0, 5) = bbBrett.AntBrikker(0, 5) - 1
                End If
            Else
                bbBrett.Brikker(1, 1) = bbBrett.Brikker(1, 1) Xor (En << Fra)
                bbBrett.Brikker(1, 5) = bbBrett.Brikker(1, 5) Xor (En << Fra)
                bbBrett.BrikkeType(1, TilRuteNr) = 1
                bbBrett.Poeng(1) = bbBrett.Poeng(1) - (BrikkePoeng(5) - BrikkePoeng(1))
                bbBrett.AntBrikker(1, 1) = bbBrett.AntBrikker(1, 1) + 1
                If bbBrett.AntBrikker(1, 5) > Null Then
                    bbBrett.AntBrikker(1, 5) = bbBrett.AntBrikker(1, 5) - 1
                End If
            End If
        End If

        ' En passant undo: the captured pawn returns behind Til, on Til - 8 after a White capture
        ' or Til + 8 after a Black one, with its number, type 1, 100 material and square arrays.
        If lUFlytt.SPessent Then
            If TilRuteFarge = 0 Then
                PBrikkeFelt = (En << (Til - Åtte))
                bbBrett.Brikker(1, 0) = bbBrett.Brikker(1, 0) Xor PBrikkeFelt
                bbBrett.Brikker(1, 1) = bbBrett.Brikker(1, 1) Xor PBrikkeFelt
                bbBrett.BrikkePlass(1, lUFlytt.PBrikkeNr) = Til - 8
                bbBrett.BrikkeType(1, lUFlytt.PBrikkeNr) = 1
                bbBrett.Poeng(1) = bbBrett.Poeng(1) + 100
                bbBrett.AntBrikker(1, 1) = bbBrett.AntBrikker(1, 1) + 1
                bbBrett.RuteFarge(Til - 8) = 1
                bbBrett.RuteBrikkeNr(Til - 8) = lUFlytt.PBrikkeNr
            Else
                PBrikkeFelt = (En << (Til + Åtte))
                FlyttFelt = FlyttFelt Or PBrikkeFelt
                bbBrett.Brikker(0, 0) = bbBrett.Brikker(0, 0) Xor PBrikkeFelt
                bbBrett.Brikker(0, 1) = bbBrett.Brikker(0, 1) Xor PBrikkeFelt
                bbBrett.BrikkePlass(0, lUFlytt.PBrikkeNr) = Til + 8
                bbBrett.BrikkeType(0, lUFlytt.PBrikkeNr) = 1
                bbBrett.Poeng(0) = bbBrett.Poeng(0) + 100
                bbBrett.AntBrikker(0, 1) = bbBrett.AntBrikker(0, 1) + 1

                bbBrett.RuteFarge(Til + 8) = 0
                bbBrett.RuteBrikkeNr(Til + 8) = lUFlytt.PBrikkeNr
            End If
        End If

        ' Unions changed by the captured piece, rook or pawn, so both complements are rebuilt.
        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)


        ' Whatever the branches set, the last line leaves Pessent at the saved value.
        If TilRuteFarge = 1 Then
            bbBrett.Pessent = Null
        End If
        If TilRuteFarge = 0 Then
            bbBrett.Pessent = Null
        Else
            bbBrett.Pessent = lUFlytt.Pessent
        End If
        bbBrett.Pessent = lUFlytt.Pessent

        ' Sjakk returns to its value before the move.
        bbBrett.Sjakk = lUFlytt.Sjakk

    End Sub

    ''' <summary>
    ''' Undo of FlyttHSpringer: Tur is set to 0 directly, the knight goes back on White's board 2, a
    ''' captured piece returns as Black, and only the fields FlyttHSpringer saved are restored.
    ''' </summary>
    Public Sub FlyttTilbakeHSpringer(ByVal lUFlytt As UFlyttType)
        Dim Til As Byte
        Dim TilRuteNr As Byte
        Dim NyBrikkeNr As Byte
        Dim NyBrikkeType As Byte
        Dim Fra As Byte
        Dim FlyttFelt As ULong


        Til = lUFlytt.Til
        Fra = lUFlytt.Fra
        bbBrett.Trekk = bbBrett.Trekk - 1
        bbBrett.Trekk50 = lUFlytt.Trekk50
        ' White moved the knight, so White is to move again.
        bbBrett.Tur = 0

        FlyttFelt = (En << Til) Or (En << Fra)
        TilRuteNr = bbBrett.RuteBrikkeNr(Til)

        bbBrett.TilleggsPoeng(0) = lUFlytt.TilleggsPoeng0
        bbBrett.TilleggsPoeng(1) = lUFlytt.TilleggsPoeng1
        ' Only Black's pawn score can change on a White knight move.
        bbBrett.TilleggsBPoeng(1) = lUFlytt.TilleggsBPoeng1
        bbBrett.Brikker90 = lUFlytt.Brikker90
        bbBrett.BrikkerDiag1 = lUFlytt.BrikkerDiag1
        bbBrett.BrikkerDiag2 = lUFlytt.BrikkerDiag2
        bbBrett.Zobrist = lUFlytt.Zobrist
        bbBrett.BondeZobrist = lUFlytt.BondeZobrist

        bbBrett.BrikkePlass(0, TilRuteNr) = Fra
        bbBrett.Brikker(0, 2) = bbBrett.Brikker(0, 2) Xor FlyttFelt
        bbBrett.Brikker(0, 0) = bbBrett.Brikker(0, 0) Xor FlyttFelt
        bbBrett.RuteBrikkeNr(Fra) = TilRuteNr
        bbBrett.RuteFarge(Fra) = 0

        If lUFlytt.BrikkeTypeSlått > 0 Then
            NyBrikkeNr = lUFlytt.BrikkeNrTil
            NyBrikkeType = lUFlytt.BrikkeTypeSlått
            bbBrett.AntBrikker(1, NyBrikkeType) = bbBrett.AntBrikker(1, NyBrikkeType) + 1
            bbBrett.BrikkePlass(1, NyBrikkeNr) = Til
            bbBrett.BrikkeType(1, NyBrikkeNr) = NyBrikkeType
            bbBrett.Brikker(1, NyBrikkeType) = bbBrett.Brikker(1, NyBrikkeType) Xor (En << Til)
            bbBrett.Brikker(1, 0) = bbBrett.Brikker(1, 0) Xor (En << Til)
            bbBrett.Poeng(1) = bbBrett.Poeng(1) + BrikkePoeng(NyBrikkeType)
            bbBrett.RuteBrikkeNr(Til) = NyBrikkeNr
            bbBrett.RuteFarge(Til) = 1
        Else
            bbBrett.RuteBrikkeNr(Til) = Null
            bbBrett.RuteFarge(Til) = 2
        End If

        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)

        bbBrett.Rokade(1) = lUFlytt.Rokade1
        bbBrett.Pessent = lUFlytt.Pessent
        bbBrett.Sjakk = lUFlytt.Sjakk
    End Sub
    ''' <summary>
    ''' Undo of FlyttSSpringer: Tur is set to 1, the knight goes back on Black's board 2, a captured
    ''' piece returns as White, and White's rights and pawn score are restored.
    ''' </summary>
    Public Sub FlyttTilbakeSSpringer(ByVal lUFlytt As UFlyttType)
        Dim Til As Byte
        Dim TilRuteNr As Byte
        Dim NyBrikkeNr As Byte
        Dim NyBrikkeType As Byte
        Dim Fra As Byte
        Dim FlyttFelt As ULong


        Til = lUFlytt.Til
        Fra = lUFlytt.Fra
        bbBrett.Trekk = bbBrett.Trekk - 1
        bbBrett.Trekk50 = lUFlytt.Trekk50
        ' Black moved the knight, so Black is to move again.
        bbBrett.Tur = 1

        FlyttFelt = (En << Til) Or (En << Fra)
        TilRuteNr = bbBrett.RuteBrikkeNr(Til)

        bbBrett.TilleggsPoeng(0) = lUFlytt.TilleggsPoeng0
        bbBrett.TilleggsPoeng(1) = lUFlytt.TilleggsPoeng1
        ' Only White's pawn score can change on a Black knight move.
        bbBrett.TilleggsBPoeng(0) = lUFlytt.TilleggsBPoeng0

        bbBrett.Brikker90 = lUFlytt.Brikker90
        bbBrett.BrikkerDiag1 = lUFlytt.BrikkerDiag1
        bbBrett.BrikkerDiag2 = lUFlytt.BrikkerDiag2
        bbBrett.Zobrist = lUFlytt.Zobrist
        bbBrett.BondeZobrist = lUFlytt.BondeZobrist

        bbBrett.BrikkePlass(1, TilRuteNr) = Fra
        bbBrett.Brikker(1, 2) = bbBrett.Brikker(1, 2) Xor FlyttFelt
        bbBrett.Brikker(1, 0) = bbBrett.Brikker(1, 0) Xor FlyttFelt
        bbBrett.RuteBrikkeNr(Fra) = TilRuteNr
        bbBrett.RuteFarge(Fra) = 1

        If lUFlytt.BrikkeTypeSlått > 0 Then
            NyBrikkeNr = lUFlytt.BrikkeNrTil
            NyBrikkeType = lUFlytt.BrikkeTypeSlått
            bbBrett.AntBrikker(0, NyBrikkeType) = bbBrett.AntBrikker(0, NyBrikkeType) + 1
            bbBrett.BrikkePlass(0, NyBrikkeNr) = Til
            bbBrett.BrikkeType(0, NyBrikkeNr) = NyBrikkeType
            bbBrett.Brikker(0, NyBrikkeType) = bbBrett.Brikker(0, NyBrikkeType) Xor (En << Til)
            bbBrett.Brikker(0, 0) = bbBrett.Brikker(0, 0) Xor (En << Til)
            bbBrett.Poeng(0) = bbBrett.Poeng(0) + BrikkePoeng(NyBrikkeType)
            bbBrett.RuteBrikkeNr(Til) = NyBrikkeNr
            bbBrett.RuteFarge(Til) = 0
        Else
            bbBrett.RuteBrikkeNr(Til) = Null
            bbBrett.RuteFarge(Til) = 2
        End If

        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)

        bbBrett.Rokade(0) = lUFlytt.Rokade0
        bbBrett.Pessent = lUFlytt.Pessent
        bbBrett.Sjakk = lUFlytt.Sjakk
    End Sub
    ''' <summary>
    ''' True when the king square KRute of colour lFarge is not attacked by the other colour's
    ''' knights, king, pawns, rooks, bishops or queens; False when it is. The structure arrives by
    ''' value but its array fields point to the caller's arrays; they are only read here.
    ''' </summary>
    Public Function FullSjakkSjekk(ByVal bbbrett As bbBrettType, ByVal KRute As Byte, ByVal lFarge As Byte) As Boolean
        ' On an error a message box is shown and the function ends with the default False.
        On Error GoTo feil
        Dim TestFelt As ULong
        Dim PosRad As ULong
        Dim PosKol As ULong
        Dim PosDiag1 As ULong
        Dim PosDiag2 As ULong
        Dim BrikkeFarge As Byte
        ' BrikkeFarge is the attacking colour; the four line results below are computed once for
        ' both colours' branches.
        BrikkeFarge = ByttFarge(lFarge)
        TestFelt = (bbbrett.Brikker(0, 0) Or bbbrett.Brikker(1, 0))
        TestFelt >>= RadSkift(KRute)
        TestFelt = TestFelt And &H3F
        PosRad = RadTabell(KRute, TestFelt)
        TestFelt = bbbrett.Brikker90 >> KolSkift(KRute)
        TestFelt = TestFelt And &H3F
        PosKol = KolTabell(KRute, TestFelt)
        TestFelt = bbbrett.BrikkerDiag1 >> Diag1Skift(KRute)
        TestFelt = TestFelt And &H3F
        PosDiag1 = Diag1Tabell(KRute, TestFelt)
        TestFelt = bbbrett.BrikkerDiag2 >> Diag2Skift(KRute)
        TestFelt = TestFelt And &H3F
        PosDiag2 = Diag2Tabell(KRute, SnuddSisteLinje(TestFelt))
        If lFarge = 0 Then ‘Hvit konge
            ' For a White king the pawn test uses the White pattern, by the symmetry described at
            ' HRuteTruet; the Black branch uses the Black pattern.
            If (SpringerTabell(KRute) And bbbrett.Brikker(BrikkeFarge, 2)) > 0 Or (KongeFlyttTabell(KRute) And bbbrett.Brikker(BrikkeFarge, 6)) > 0 Or (BondeTabellHSkrå(KRute) And bbbrett.Brikker(BrikkeFarge, 1)) > 0 Or ((PosRad Or PosKol) And (bbbrett.Brikker(BrikkeFarge, 4) Or bbbrett.Brikker(BrikkeFarge, 5))) > 0 Or ((PosDiag1 Or PosDiag2) And (bbbrett.Brikker(BrikkeFarge, 3) Or bbbrett.Brikker(BrikkeFarge, 5))) > 0 Then
                Return False
            Else
                Return True
            End If
        Else  ‘Sort konge
            If (SpringerTabell(KRute) And bbbrett.Brikker(BrikkeFarge, 2)) > 0 Or (KongeFlyttTabell(KRute) And bbbrett.Brikker(BrikkeFarge, 6)) > 0 Or (BondeTabellSSkrå(KRute) And bbbrett.Brikker(BrikkeFarge, 1)) > 0 Or ((PosRad Or PosKol) And (bbbrett.Brikker(BrikkeFarge, 4) Or bbbrett.Brikker(BrikkeFarge, 5))) > 0 Or ((PosDiag1 Or PosDiag2) And (bbbrett.Brikker(BrikkeFarge, 3) Or bbbrett.Brikker(BrikkeFarge, 5))) > 0 Then
                Return False
            Else
                Return True
            End If
        End If
' Reached only through the error handler, since both branches above return.
feil:
        MsgBox("feil")
    End Function
    ''' <summary>
    ''' True when the piece on Rute shares a line with its own king, no piece stands between them,
    ''' and the square SEEBrikkeBak returns for (Rute, KongeRute) is nonzero and holds the other
    ''' colour; Spidder then gets that square. The enemy piece's type is not tested.
    ''' </summary>
    Public Function KSpidd(ByVal bbbrett As bbBrettType, ByVal Rute As Byte, ByRef Spidder As Byte) As Boolean
        Dim lFarge As Byte
        Dim KongeRute As Byte
        Dim RetnGenerell As Byte
        Dim Rute2 As Byte
        Dim Test As Boolean
        Dim TestFelt As ULong
        lFarge = bbbrett.RuteFarge(Rute)
        KongeRute = bbbrett.BrikkePlass(lFarge, 13)
        Test = False
        ' A direction code of 0 means no shared line, so the result stays False.
        RetnGenerell = RetnSEE(KongeRute, Rute)
        If RetnGenerell = Null Then GoTo KSslutt
        TestFelt = (bbbrett.Brikker(0, 0) Or bbbrett.Brikker(1, 0)) And BImellom(KongeRute, Rute)
        If TestFelt = 0 Then
            ' Square 0 as a result counts as none.
            Rute2 = SEEBrikkeBak(Rute, KongeRute)
            If Rute2 > 0 And bbbrett.RuteFarge(Rute2) = ByttFarge(lFarge) Then
                Test = True
                Spidder = Rute2
            End If
        End If
KSslutt:
        KSpidd = Test
    End Function

    ''' <summary>
    ''' Bit index of a single-bit value: takes the highest nonzero 16-bit chunk, looks it up in
    ''' RuteTabell and adds the chunk's offset. 2^40: &gt;&gt; 32 gives 256, RuteTabell(256) = 8, so
    ''' 40. A chunk with more than one bit set looks up 0.
    ''' </summary>
    Public Function FinnRute(ByVal Rute As ULong) As Short
        Dim t As Short
        ' A nonzero value after the shift means a bit among 48..63 is set; the branches go from
        ' the top chunk down.
        If Rute >> 48 Then ‘Sjekker om rute er større enn 65535
            t = RuteTabell(Rute >> 48) + 48
        ElseIf Rute >> 32 Then ‘Sjekker om rute er større enn 4294967295
            t = RuteTabell(Rute >> 32) + 32
        ElseIf Rute >> 16 Then ‘Sjekker om rute er større enn 65535
            t = RuteTabell(Rute >> 16) + 16
        Else
            t = RuteTabell(Rute)
        End If
        Return t
    End Function
    ''' <summary>
    ''' Index of the highest set bit by the same chunk steps with LedRuteTabell: 0x50000 (bits 16
    ''' and 18) &gt;&gt; 16 gives 5, LedRuteTabell(5) = 2, so 18. Both 0 and 1 give 0.
    ''' </summary>
    Public Function FinnLedRute(ByVal Rute As ULong) As Short
        Dim t As Short
        If Rute >> 48 Then ‘Sjekker om rute er større enn 65535
            t = LedRuteTabell(Rute >> 48) + 48
        ElseIf Rute >> 32 Then ‘Sjekker om rute er større enn 4294967295
            t = LedRuteTabell(Rute >> 32) + 32
        ElseIf Rute >> 16 Then ‘Sjekker om rute er større enn 65535
            t = LedRuteTabell(Rute >> 16) + 16
        Else
            t = LedRuteTabell(Rute)
        End If
        Return t
    End Function
    ''' <summary>
    ''' Keeps only the bits below square Rute: bbbrett And (2^Rute - 1).
    ''' </summary>
    Public Function FjernLedRute(ByVal bbbrett As ULong, ByVal Rute As Short) As ULong
        Return bbbrett And FjernLedTabell(Rute)
    End Function

    ''' <summary>
    ''' Lists the set bits of lTrekk from highest to lowest into lTabell from slot 1, with Ant the
    ''' count. Bits 18 and 3 give lTabell(1) = 18, lTabell(2) = 3, Ant = 2. lTabell needs a slot
    ''' past 0 for every set bit.
    ''' </summary>
    Public Sub Trekk2Tabell(ByVal lTrekk As ULong, ByRef lTabell() As Short, ByRef Ant As Byte)
        Dim t As Short
        Ant = Null
        While lTrekk
            If lTrekk >> 48 Then ‘Sjekker om rute er større enn 65535
                t = LedRuteTabell(lTrekk >> 48) + 48
            ElseIf lTrekk >> 32 Then ‘Sjekker om rute er større enn 4294967295
                t = LedRuteTabell(lTrekk >> 32) + 32
            ElseIf lTrekk >> 16 Then ‘Sjekker om rute er større enn 65535
                t = LedRuteTabell(lTrekk >> 16) + 16
            Else
                t = LedRuteTabell(lTrekk)
            End If
            ' Clearing bit t and above removes the square just listed, so the loop ends when no
            ' bits remain.
            lTrekk = lTrekk And FjernLedTabell(t)
            Ant = Ant + 1
            lTabell(Ant) = t
        End While
    End Sub

    ''' <summary>
    ''' Lists set bits lowest first as single-bit values, not indices, growing lTabell with ReDim
    ''' Preserve each round; 12 gives lTabell(1) = 4 and lTabell(2) = 8.
    ''' </summary>
    Public Sub Trekk2Tabell2(ByVal lTrekk As ULong, ByRef lTabell() As ULong, ByRef Ant As Byte)
        Ant = Null
        Do While Not lTrekk = 0
            Ant = Ant + 1
            ReDim Preserve lTabell(Ant)
            ' (Not x) + 1 is the two's complement negative, so x And it keeps the lowest set bit;
            ' x And (x - 1) then clears that bit.
            lTabell(Ant) = lTrekk And ((Not lTrekk) + En)
            lTrekk = lTrekk And (lTrekk - En)
        Loop
    End Sub
    ''' <summary>
    ''' Counts set bits by stripping the highest one per round, as Trekk2Tabell does, without
    ''' storing them.
    ''' </summary>
    Public Function AntTrekk(ByVal lTrekk As ULong) As Byte
        Dim Ant As Byte
        Dim t As ULong
        Ant = Null
        Do While Not lTrekk = 0
            If lTrekk >> 48 Then ‘Sjekker om rute er større enn 65535
                t = LedRuteTabell(lTrekk >> 48) + 48
            ElseIf lTrekk >> 32 Then ‘Sjekker om rute er større enn 4294967295
                t = LedRuteTabell(lTrekk >> 32) + 32
            ElseIf lTrekk >> 16 Then ‘Sjekker om rute er større enn 65535
                t = LedRuteTabell(lTrekk >> 16) + 16
            Else
                t = LedRuteTabell(lTrekk)
            End If
            lTrekk = lTrekk And FjernLedTabell(t)
            Ant = Ant + 1
        Loop
        AntTrekk = Ant
    End Function
    ''' <summary>
    ''' Counts set bits by clearing the lowest one per round: 12 becomes 8, then 0, giving 2.
    ''' </summary>
    Public Function AntTrekk2(ByVal lTrekk As ULong) As Byte
        Dim Ant As Byte
        Ant = Null
        Do While Not lTrekk = 0
            Ant = Ant + 1
            lTrekk = lTrekk And (lTrekk - En)
        Loop
        Return Ant
    End Function
    ''' <summary>
    ''' One-letter code per type 1..6; 0 and unknown types give an empty string.
    ''' </summary>
    Public Function Type2S(ByVal BrikkeType As Short) As String
        Select Case BrikkeType
            Case 0 : Type2S = ""
            Case 1 : Type2S = "B"
            Case 2 : Type2S = "S"
            Case 3 : Type2S = "L"
            Case 4 : Type2S = "T"
            Case 5 : Type2S = "D"
            Case 6 : Type2S = "K"
            Case Else : Type2S = ""
        End Select
    End Function
    ''' <summary>
    ''' Square to text, file letter from A then rank digit: 12 gives X = 5 and Y = (12 + 1 - 5) / 8
    ''' + 1 = 2, so "E2".
    ''' </summary>
    Public Function Rute2S(ByVal RuteNr As Short) As String
        Dim FarX As Short
        Dim RadY As Short
        FarX = (RuteNr Mod 8) + 1
        RadY = ((RuteNr + 1 - FarX) / 8) + 1
        Rute2S = Chr(64 + FarX) & RadY
    End Function
    ''' <summary>
    ''' Inverse of Rute2S from the first and last characters: "E2" gives 69 - 65 + (2 - 1) * 8 = 12.
    ''' An upper-case letter is expected; CDbl raises an error when the last character is not a
    ''' digit.
    ''' </summary>
    Public Function S2Rute(ByVal Rute As String) As Short
        S2Rute = Asc(Left(Rute, 1)) - 65 + (CDbl(Right(Rute, 1)) - 1) * 8
    End Function

    ''' <summary>
    ''' Copies InnBrett into UtBrett with new arrays: the array fields of a structure are
    ''' references, so a plain assignment would leave both boards on the same arrays. The move
    ''' tables in LovligTabell are created empty with slots 0..30 instead of copied.
    ''' </summary>
    Public Sub KopierbbBrett(ByVal InnBrett As bbBrettType, ByRef UtBrett As bbBrettType)
        Dim i As Byte
        Dim j As Byte
        ReDim UtBrett.Brikker(1, 6)
        ReDim UtBrett.Lovlig(1, 16)
        ReDim UtBrett.Berørte(1, 16)
        ReDim UtBrett.BrikkePlass(1, 16)
        ReDim UtBrett.BrikkeType(1, 16)
        ReDim UtBrett.Truer(1, 16)
        ReDim UtBrett.RuteFarge(63)
        ReDim UtBrett.RuteBrikkeNr(63)
        ReDim UtBrett.Rokade(1)
        ReDim UtBrett.Rokert(1)

        ReDim UtBrett.AntTrekk(1, 16)
        ReDim UtBrett.LovligTabell(1, 16)
        ReDim UtBrett.Poeng(1)
        ReDim UtBrett.TilleggsPoeng(1)
        ReDim UtBrett.TilleggsBPoeng(1)

        For i = 0 To 1
            For j = 0 To 16
                UtBrett.AntTrekk(i, j) = InnBrett.AntTrekk(i, j)
                UtBrett.Berørte(i, j) = InnBrett.Berørte(i, j)

                UtBrett.BrikkePlass(i, j) = InnBrett.BrikkePlass(i, j)
                ' Brikker has only types 0..6, so it is copied for j below 7.
                If j < 7 Then UtBrett.Brikker(i, j) = InnBrett.Brikker(i, j)
                UtBrett.BrikkeType(i, j) = InnBrett.BrikkeType(i, j)
                UtBrett.Lovlig(i, j) = InnBrett.Lovlig(i, j)
                UtBrett.Truer(i, j) = InnBrett.Truer(i, j)

                ' Each move table starts empty; a caller that needs the lists fills them again.
                ReDim UtBrett.LovligTabell(i, j).Tabell(30)
            Next j
            UtBrett.Rokade(i) = InnBrett.Rokade(i)
            UtBrett.Rokert(i) = InnBrett.Rokert(i)
            UtBrett.Poeng(i) = InnBrett.Poeng(i)
            UtBrett.TilleggsPoeng(i) = InnBrett.TilleggsPoeng(i)
            UtBrett.TilleggsBPoeng(i) = InnBrett.TilleggsBPoeng(i)
        Next i

        For j = 0 To 63
            UtBrett.RuteBrikkeNr(j) = InnBrett.RuteBrikkeNr(j)
            UtBrett.RuteFarge(j) = InnBrett.RuteFarge(j)
        Next j

        UtBrett.Brikker90 = InnBrett.Brikker90
        UtBrett.BrikkerDiag1 = InnBrett.BrikkerDiag1
        UtBrett.BrikkerDiag2 = InnBrett.BrikkerDiag2
        UtBrett.Pessent = InnBrett.Pessent
        UtBrett.BondeZobrist = InnBrett.BondeZobrist
        UtBrett.Sjakk = InnBrett.Sjakk
        UtBrett.Trekk = InnBrett.Trekk
        UtBrett.Trekk50 = InnBrett.Trekk50
        UtBrett.Zobrist = InnBrett.Zobrist
        UtBrett.Tur = InnBrett.Tur
    End Sub

    ''' <summary>
    ''' True when the two boards match in counts, masks, placement, types, castling state, material,
    ''' positional sums, square arrays, rotated boards and en passant file; the loops go on checking
    ''' after the first difference.
    ''' </summary>
    Public Function LikebbBrett(ByVal InnBrett As bbBrettType, ByRef UtBrett As bbBrettType) As Boolean
        Dim i As Byte
        Dim j As Byte
        Dim Likt As Boolean

        Likt = True
        For i = 0 To 1
            For j = 0 To 16
                If Not UtBrett.AntTrekk(i, j) = InnBrett.AntTrekk(i, j) Then Likt = False
                If Not UtBrett.Berørte(i, j) = InnBrett.Berørte(i, j) Then Likt = False
                If Not UtBrett.BrikkePlass(i, j) = InnBrett.BrikkePlass(i, j) Then Likt = False
                If j < 7 Then
                    If Not UtBrett.Brikker(i, j) = InnBrett.Brikker(i, j) Then Likt = False
                End If
                If Not UtBrett.BrikkeType(i, j) = InnBrett.BrikkeType(i, j) Then Likt = False
                If Not UtBrett.Lovlig(i, j) = InnBrett.Lovlig(i, j) Then Likt = False
                If Not UtBrett.Truer(i, j) = InnBrett.Truer(i, j) Then Likt = False
            Next j
            If Not UtBrett.Rokade(i) = InnBrett.Rokade(i) Then Likt = False
            If Not UtBrett.Rokert(i) = InnBrett.Rokert(i) Then Likt = False
            If Not UtBrett.Poeng(i) = InnBrett.Poeng(i) Then Likt = False
            If Not UtBrett.TilleggsPoeng(i) = InnBrett.TilleggsPoeng(i) Then Likt = False
        Next i

        For j = 0 To 63
            If Not UtBrett.RuteBrikkeNr(j) = InnBrett.RuteBrikkeNr(j) Then Likt = False
            If Not UtBrett.RuteFarge(j) = InnBrett.RuteFarge(j) Then Likt = False
        Next j


        If Not UtBrett.Brikker90 = InnBrett.Brikker90 Then Likt = False
        If Not UtBrett.BrikkerDiag1 = InnBrett.BrikkerDiag1 Then Likt = False
        If Not UtBrett.BrikkerDiag2 = InnBrett.BrikkerDiag2 Then Likt = False
        If Not UtBrett.Pessent = InnBrett.Pessent Then Likt = False
        LikebbBrett = Likt
    End Function

    ''' <summary>
    ''' The board: Brikker(colour, type 0..6) are bitboards, type 0 the colour's union; Lovlig,
    ''' Berørte and Truer are masks per colour and piece number 1..16.
    ''' </summary>
    Public Structure bbBrettType
        Public Brikker(,) As ULong
        ''' <summary>
        ''' Target squares: empty or enemy-held, plus castling and en passant targets.
        ''' </summary>
        Public Lovlig(,) As ULong
        ''' <summary>
        ''' Every square the piece touches, own pieces included.
        ''' </summary>
        Public Berørte(,) As ULong
        ''' <summary>
        ''' Squares the piece attacks; for pawns only the diagonals.
        ''' </summary>
        Public Truer(,) As ULong
        ''' <summary>
        ''' Square of each piece number, 64 once captured.
        ''' </summary>
        Public BrikkePlass(,) As Short
        ''' <summary>
        ''' Type 1..6 of each piece number, 0 once captured; promotion turns 1 into 5.
        ''' </summary>
        Public BrikkeType(,) As Byte
        ''' <summary>
        ''' Length of the piece's move list, set by Trekk2Tabell or AntTrekk.
        ''' </summary>
        Public AntTrekk(,) As Short
        ''' <summary>
        ''' Count per colour and type 1..5, pawn to queen.
        ''' </summary>
        Public AntBrikker(,) As Short
        Public LovligTabell(,) As TrekkTabellType
        ''' <summary>
        ''' 0 White piece, 1 Black piece, 2 empty.
        ''' </summary>
        Public RuteFarge() As Byte
        ''' <summary>
        ''' Piece number on the square, 0 when empty.
        ''' </summary>
        Public RuteBrikkeNr() As Byte
        ''' <summary>
        ''' Castling rights as bits: 1 for the king's move to square 6/62, 2 for the move to square
        ''' 2/58.
        ''' </summary>
        Public Rokade() As Byte
        ''' <summary>
        ''' Castle made: 0 none, 1 king went to 6/62, 2 king went to 2/58; part of the hash.
        ''' </summary>
        Public Rokert() As Byte
        ''' <summary>
        ''' Material per side from BrikkePoeng, 19125 at start.
        ''' </summary>
        Public Poeng() As Integer
        ''' <summary>
        ''' Running sum of piece-square changes for pieces other than pawns.
        ''' </summary>
        Public TilleggsPoeng() As Integer
        ''' <summary>
        ''' The same sum for pawns.
        ''' </summary>
        Public TilleggsBPoeng() As Integer
        ''' <summary>
        ''' Occupancy in the layouts given by Mask90, MaskDiag1 and MaskDiag2, where files and
        ''' diagonals become bit runs the line tables read.
        ''' </summary>
        Public Brikker90 As ULong
        Public BrikkerDiag1 As ULong
        Public BrikkerDiag2 As ULong
        ''' <summary>
        ''' En passant file 1..8, or 0 when none.
        ''' </summary>
        Public Pessent As Byte
        ''' <summary>
        ''' Hash of pieces by number, type and square (64 once captured), castling rights, castles
        ''' made, en passant file and bit 0 for the side to move.
        ''' </summary>
        Public Zobrist As ULong
        ''' <summary>
        ''' Hash of the pawn keys alone.
        ''' </summary>
        Public BondeZobrist As ULong
        ''' <summary>
        ''' Whether the side now to move is in check, set by the move routines after each move.
        ''' </summary>
        Public Sjakk As Boolean
        ''' <summary>
        ''' Moves made: +1 per move, -1 per undo.
        ''' </summary>
        Public Trekk As Integer
        ''' <summary>
        ''' Moves since the last capture or pawn move.
        ''' </summary>
        Public Trekk50 As Integer
        ''' <summary>
        ''' Side to move, 0 White or 1 Black.
        ''' </summary>
        Public Tur As Byte
    End Structure

    ''' <summary>
    ''' The target squares of one piece, as Trekk2Tabell fills them from slot 1.
    ''' </summary>
    Public Structure TrekkTabellType
        ''' <summary>
        ''' InitierbbBrett gives it slots 0..28 and KopierbbBrett 0..30; slot 0 is unused.
        ''' </summary>
        Public Tabell() As Short
    End Structure

    ''' <summary>
    ''' What Flytt saves to take a move back: the move, the piece, what was captured, castling,
    ''' promotion and en passant, and the state that FlyttTilbake restores as it was.
    ''' </summary>
    Public Structure UFlyttType
        Public Fra As Byte
        Public Til As Byte
        Public BrikkeType As Byte
        ''' <summary>
        ''' Type captured on Til, 0 when Til was empty, which includes en passant.
        ''' </summary>
        Public BrikkeTypeSlått As Byte
        ''' <summary>
        ''' Number of the piece captured on Til.
        ''' </summary>
        Public BrikkeNrTil As Byte
        ''' <summary>
        ''' Number of the pawn taken en passant, set when SPessent is True.
        ''' </summary>
        Public PBrikkeNr As Byte
        ''' <summary>
        ''' 0 no castle, 2 king went to 2/58, 1 king went to 6/62.
        ''' </summary>
        Public Rokering As Byte
        ''' <summary>
        ''' True when the move promoted a pawn to a queen.
        ''' </summary>
        Public NyDronning As Boolean
        ''' <summary>
        ''' True when the move was an en passant capture.
        ''' </summary>
        Public SPessent As Boolean
        Public Pessent As Byte
        ''' <summary>
        ''' Sjakk from before the move.
        ''' </summary>
        Public Sjakk As Boolean
        ''' <summary>
        ''' Trekk50 from before the move.
        ''' </summary>
        Public Trekk50 As Integer
        Public Rokade0 As Byte
        Public Rokade1 As Byte
        Public Rokert0 As Byte
        Public Rokert1 As Byte
        Public Brikker90 As ULong
        Public BrikkerDiag1 As ULong
        Public BrikkerDiag2 As ULong
        Public Zobrist As ULong
        Public BondeZobrist As ULong
        Public TilleggsPoeng0 As Integer
        Public TilleggsPoeng1 As Integer
        Public TilleggsBPoeng0 As Integer
        Public TilleggsBPoeng1 As Integer
    End Structure
End Module
