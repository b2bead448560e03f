''' <summary>
''' Sets bbBrett from a FEN: placement, side to move, castling, en passant and the two counters.
''' EPD lines and InitFEN stop after castling or en passant, and the missing fields count as none.
''' The tables from InitierbbBrett must already be built.
''' </summary>
Module Mod_FEN

    Public Sub LesFEN(ByVal FEN As String)
        Dim Felt() As String = Split(Trim(FEN))
        Dim RuteType(63) As Byte
        Dim Ønsket() As Byte
        Dim F, T, Nr, Rute, i, n As Integer
        Dim Tegn As String

        ' Plasseringen leses fra rad 8 ned til rad 1, linje a til h. Typen står med stor bokstav
        ' for hvit og liten for sort.
        For Rute = 0 To 63
            bbBrett.RuteFarge(Rute) = 2
            bbBrett.RuteBrikkeNr(Rute) = 0
        Next
        Rute = 56
        For i = 1 To Len(Felt(0))
            Tegn = Mid(Felt(0), i, 1)
            If Tegn = "/" Then
                Rute = Rute - 16
            ElseIf IsNumeric(Tegn) Then
                Rute = Rute + CInt(Tegn)
            Else
                T = InStr("PNBRQK", UCase(Tegn))
                RuteType(Rute) = T
                If Tegn = UCase(Tegn) Then bbBrett.RuteFarge(Rute) = 0 Else bbBrett.RuteFarge(Rute) = 1
                Rute = Rute + 1
            End If
        Next

        For F = 0 To 1
            For Nr = 1 To 16
                bbBrett.BrikkePlass(F, Nr) = 64
                bbBrett.BrikkeType(F, Nr) = 0
            Next
            For T = 0 To 6
                bbBrett.Brikker(F, T) = 0
                If T < 6 Then bbBrett.AntBrikker(F, T) = 0
            Next
            bbBrett.Poeng(F) = 0
            bbBrett.TilleggsPoeng(F) = 0
            bbBrett.TilleggsBPoeng(F) = 0
            bbBrett.Rokade(F) = 0
            bbBrett.Rokert(F) = 0
        Next

        ' Brikkenumrene følger InitierbbBrett: bønder 1-8, tårn 9 (a-linjen) og 16 (h-linjen),
        ' springere 10 og 15, løpere 11 og 14, dronning 12 og konge 13. Hjørnetårnene tas først,
        ' så Flytt finner tårn 9 og 16 der rokaden venter dem. En brikke utover disse, som en
        ' dronning nummer to, får et ledig nummer, helst over 8.
        For n = -4 To 63
            If n < 0 Then Rute = Choose(n + 5, 0, 7, 56, 63) Else Rute = n
            F = bbBrett.RuteFarge(Rute)
            T = RuteType(Rute)
            If F = 2 OrElse bbBrett.RuteBrikkeNr(Rute) > 0 OrElse (n < 0 And T <> 4) Then Continue For
            Select Case T
                Case 1 : Ønsket = {1, 2, 3, 4, 5, 6, 7, 8}
                Case 2 : Ønsket = {10, 15}
                Case 3 : Ønsket = {11, 14}
                Case 4 : If Rute Mod 8 = 7 Then Ønsket = {16, 9} Else Ønsket = {9, 16}
                Case 5 : Ønsket = {12}
                Case Else : Ønsket = {13}
            End Select
            Nr = 0
            For Each i In Ønsket
                If Nr = 0 AndAlso bbBrett.BrikkeType(F, i) = 0 Then Nr = i
            Next
            For Each i In New Byte() {9, 10, 11, 12, 14, 15, 16, 1, 2, 3, 4, 5, 6, 7, 8}
                If Nr = 0 AndAlso T <> 6 AndAlso bbBrett.BrikkeType(F, i) = 0 Then Nr = i
            Next
            bbBrett.BrikkePlass(F, Nr) = Rute
            bbBrett.BrikkeType(F, Nr) = T
            bbBrett.RuteBrikkeNr(Rute) = Nr
            bbBrett.Brikker(F, T) = bbBrett.Brikker(F, T) Or En << Rute
            bbBrett.Brikker(F, 0) = bbBrett.Brikker(F, 0) Or En << Rute
            If T < 6 Then bbBrett.AntBrikker(F, T) += 1
            bbBrett.Poeng(F) += BrikkePoeng(T)
        Next

        bbBrett.Brikker90 = 0
        bbBrett.BrikkerDiag1 = 0
        bbBrett.BrikkerDiag2 = 0
        For Rute = 0 To 63
            If bbBrett.RuteFarge(Rute) <> 2 Then
                bbBrett.Brikker90 = bbBrett.Brikker90 Or (En << Mask90(Rute))
                bbBrett.BrikkerDiag1 = bbBrett.BrikkerDiag1 Or (En << MaskDiag1(Rute))
                bbBrett.BrikkerDiag2 = bbBrett.BrikkerDiag2 Or (En << MaskDiag2(Rute))
            End If
        Next

        If Felt.Length > 1 AndAlso Felt(1) = "b" Then bbBrett.Tur = 1 Else bbBrett.Tur = 0
        ' Bit 1 er kort rokade og bit 2 lang, som i OppdaterHKongeTrekk.
        If Felt.Length > 2 Then
            If InStr(Felt(2), "K") > 0 Then bbBrett.Rokade(0) = bbBrett.Rokade(0) Or 1
            If InStr(Felt(2), "Q") > 0 Then bbBrett.Rokade(0) = bbBrett.Rokade(0) Or 2
            If InStr(Felt(2), "k") > 0 Then bbBrett.Rokade(1) = bbBrett.Rokade(1) Or 1
            If InStr(Felt(2), "q") > 0 Then bbBrett.Rokade(1) = bbBrett.Rokade(1) Or 2
        End If
        ' Pessent er linjen (1-8) til bonden som nettopp gikk to felt.
        bbBrett.Pessent = 0
        If Felt.Length > 3 AndAlso Felt(3) <> "-" Then bbBrett.Pessent = Asc(LCase(Felt(3))) - 96
        bbBrett.Trekk50 = 0
        bbBrett.Trekk = 0
        If Felt.Length > 4 AndAlso IsNumeric(Felt(4)) Then bbBrett.Trekk50 = CInt(Felt(4))
        If Felt.Length > 5 AndAlso IsNumeric(Felt(5)) Then bbBrett.Trekk = (CInt(Felt(5)) - 1) * 2 + bbBrett.Tur

        ' Nøklene som i InitierbbBrett; bit 0 står for sort i trekket, som Flytt snur den.
        bbBrett.Zobrist = bbBrett.Tur
        bbBrett.BondeZobrist = 0
        For F = 0 To 1
            n = 0
            For Nr = 1 To 16
                T = bbBrett.BrikkeType(F, Nr)
                If T > 0 Then
                    bbBrett.Zobrist = bbBrett.Zobrist Xor ZBrikke(F, Nr, T, bbBrett.BrikkePlass(F, Nr))
                    If T = 1 Then bbBrett.BondeZobrist = bbBrett.BondeZobrist Xor ZBrikke(F, Nr, T, bbBrett.BrikkePlass(F, Nr))
                    n += 1
                    BrikkerIgjen(F, n) = Nr
                ElseIf F = 0 Then
                    OppdaterHBrikkeTrekk(Nr, 0)
                Else
                    OppdaterSBrikkeTrekk(Nr, 0)
                End If
            Next
            AntBrikkerIgjen(F) = n
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokade(F, bbBrett.Rokade(F))
            bbBrett.Zobrist = bbBrett.Zobrist Xor ZRokert(F, bbBrett.Rokert(F))
        Next
        bbBrett.Zobrist = bbBrett.Zobrist Xor ZPessent(bbBrett.Pessent)

        IkkeSort = FulltBrett Xor bbBrett.Brikker(1, 0)
        IkkeHvit = FulltBrett Xor bbBrett.Brikker(0, 0)
        BeregnAlleBrikker()
        bbBrett.Sjakk = Not FullSjakkSjekk(bbBrett, bbBrett.BrikkePlass(bbBrett.Tur, 13), bbBrett.Tur)
    End Sub

End Module
