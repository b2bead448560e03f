''' <summary>
''' Engine mode: the xboard protocol (Chess Engine Communication Protocol) on standard input and
''' output. Moves go in and out in coordinate notation, e2e4 or e7e8q.
''' </summary>
Module Mod_Xboard
    Public xPost As Boolean 'Skriv tenkelinjene
    Public xBok As Boolean 'Bruk åpningsboka, når Openings.txt ble lest
    Public xPonder As Boolean 'Tenk på motstanderens tid (hard)
    Public xFarge As Byte 'Fargen maskinen spiller
    Public xTestSuits As Boolean 'Fast tid per trekk (st)
    ''' <summary>
    ''' The moves of the game so far, 1 to xAntSpilte, four upper-case characters each, as
    ''' FinnÅpning matches them against the book.
    ''' </summary>
    Public xSpilteTrekk(1000) As String
    Public xAntSpilte As Integer

    Private xForce As Boolean 'Maskinen flytter ikke selv (force)
    Private xAvslutt As Boolean
    Private xDybde As Integer = 5
    Private xVarDybde As Boolean 'Tid i stedet for fast dybde
    Private xTid As Double 'Maskinens tid igjen i sekunder
    Private xTidPrTrekk As Double 'Tillegg per trekk, eller fast tid med st
    Private xTidType As Integer 'Trekk per tidskontroll, 0 for hele partiet

    ''' <summary>
    ''' Reads standard input a line at a time until "quit" or the end of input.
    ''' </summary>
    Public Sub xboardStart()
        Dim Linje As String
        xboard = True
        xBok = IO.File.Exists("Openings.txt")
        xAvslutt = False
        xTolk("new")
        Do Until xAvslutt
            Linje = Console.ReadLine()
            If Linje Is Nothing Then Exit Do
            xTolk(Linje)
        Loop
    End Sub

    ''' <summary>
    ''' Carries out one xboard command.
    ''' </summary>
    Public Sub xTolk(ByVal Linje As String)
        Dim Ord() As String = Split(Trim(Linje))
        Dim Del() As String
        Dim B As Integer

        Select Case Ord(0)
            Case "xboard"
                xboard = True
            Case "protover"
                Console.WriteLine("feature myname=""Sjakk"" setboard=1 usermove=1 time=1 ping=0 sigint=0 sigterm=0 reuse=1 analyze=0 colors=0 draw=0 done=1")
            Case "new"
                ' Som Start spill i vinduet: nytt brett, boka fra start og tomme tabeller.
                InitierbbBrett()
                If xBok Then
                    For B = 1 To 10000
                        Bok(0, B) = ÅpnBok(B)
                    Next B
                    AktivBok = 0
                End If
                BokFerdig = False
                ReDim SpilteTrekk(LitenHash)
                ReDim BondeStillinger(BondeHash)
                xAntSpilte = 0
                xForce = False
                xFarge = 1
                xTestSuits = False
                xVarDybde = False
                xDybde = 5
            Case "force"
                xForce = True
            Case "go"
                xForce = False
                xFarge = bbBrett.Tur
                xTenk()
            Case "setboard"
                LesFEN(Mid(Trim(Linje), 10))
                ReDim SpilteTrekk(LitenHash)
                ReDim TranspTabell(HashSize)
                xAntSpilte = 0
                BokFerdig = True
            Case "level"
                ' level 40 5 0: trekk per kontroll, minutter (eller min:sek) og tillegg i sekunder.
                xTidType = CInt(Ord(1))
                Del = Split(Ord(2), ":")
                xTid = CDbl(Del(0)) * 60
                If Del.Length > 1 Then xTid += CDbl(Del(1))
                xTidPrTrekk = CDbl(Ord(3))
                xVarDybde = True
                xTestSuits = False
            Case "st"
                xTidPrTrekk = CDbl(Ord(1))
                xTidType = 0
                xVarDybde = True
                xTestSuits = True
            Case "sd"
                xDybde = CInt(Ord(1))
                xVarDybde = False
            Case "time"
                xTid = CDbl(Ord(1)) / 100
            Case "otim", ""
                ' Motstanderens tid brukes ikke, og en tom linje gjør ingenting.
            Case "post"
                xPost = True
            Case "nopost"
                xPost = False
            Case "hard"
                xPonder = True
            Case "easy"
                xPonder = False
            Case "quit"
                xAvslutt = True
            Case "usermove"
                xTrekk(Ord(1))
            Case Else
                If Ord(0) Like "[a-h][1-8][a-h][1-8]*" Then
                    xTrekk(Ord(0))
                Else
                    Console.WriteLine("Error (unknown command): " & Linje)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Plays the opponent's move as the window does, then answers with the engine's move when it
    ''' is the engine's turn and force is off.
    ''' </summary>
    Private Sub xTrekk(ByVal Trekk As String)
        Dim Fra, Til As Byte
        Dim lUflytt As UFlyttType
        Fra = S2Rute(UCase(Mid(Trekk, 1, 2)))
        Til = S2Rute(UCase(Mid(Trekk, 3, 2)))
        BeregnAlleBrikker()
        If Not (Trekk Like "[a-h][1-8][a-h][1-8]" Or Trekk Like "[a-h][1-8][a-h][1-8][qrbn]") OrElse Not LovligTrekk(bbBrett, Fra, Til) Then
            Console.WriteLine("Illegal move: " & Trekk)
            Exit Sub
        End If
        If Not Flytt2(Fra, Til, lUflytt) Then
            FlyttTilbake2(lUflytt)
            BeregnAlleBrikker()
            Console.WriteLine("Illegal move: " & Trekk)
            Exit Sub
        End If
        ' Dronning, tårn, løper og springer er type 5 til 2, som valget i dNyDronning.
        If lUflytt.NyDronning And Len(Trekk) = 5 Then ufSjakk.Forvandle(Til, CStr(6 - InStr("qrbn", Right(Trekk, 1))))
        xFerdigTrekk(Trekk)
        If Not xForce And bbBrett.Tur = xFarge Then xTenk()
    End Sub

    ''' <summary>
    ''' The steps after every move: tables, the repetition count and the game's move list.
    ''' </summary>
    Private Sub xFerdigTrekk(ByVal Trekk As String)
        BeregnAlleBrikker()
        SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Zobrist = bbBrett.Zobrist
        SpilteTrekk(bbBrett.Zobrist Mod LitenHash).Ant += 1
        xAntSpilte += 1
        xSpilteTrekk(xAntSpilte) = UCase(Left(Trekk, 4))
    End Sub

    ''' <summary>
    ''' Searches for the side to move and plays the move found, written as "move e7e5".
    ''' </summary>
    Private Sub xTenk()
        Dim TrekkL As String = ""
        Dim T As Byte
        Dim Fra, Til As Byte
        Dim Trekk As String
        Dim lUflytt As UFlyttType
        AntTrekkAnal = 0
        AntTrekkQuis = 0
        Break = False
        FinnTrekkbbIterativ(bbBrett.Tur, xDybde, TrekkL, xVarDybde, xTid, xTidPrTrekk, T, False, xTidType)
        If Len(TrekkL) < 4 Then Exit Sub
        Fra = S2Rute(Mid(TrekkL, 1, 2))
        Til = S2Rute(Mid(TrekkL, 3, 2))
        BeregnAlleBrikker()
        If Not LovligTrekk(bbBrett, Fra, Til) Then Exit Sub
        If Not Flytt2(Fra, Til, lUflytt) Then
            FlyttTilbake2(lUflytt)
            BeregnAlleBrikker()
            Exit Sub
        End If
        Trekk = LCase(Left(TrekkL, 4))
        If lUflytt.NyDronning Then Trekk &= "q"
        xFerdigTrekk(Trekk)
        Console.WriteLine("move " & Trekk)
    End Sub
End Module
