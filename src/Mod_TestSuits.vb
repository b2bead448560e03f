''' <summary>
''' Runs a chess engine over a file of test positions, one per line, and scores its chosen move
''' against the listed best moves. Each public Sub reads the file named in the form. It splits the
''' text into lines and parses each line into the shared 1-based TestSuits array, where the FEN is
''' the text before "bm" and the best moves come between "bm " and ";". LøsOppgaver and EvalOppgaver
''' then analyse every entry and write a tab-separated log beside the file. LesOppgaver only loads
''' the array. VisOppgave and VisFasit depend on it having been loaded, and they work on the entry
''' whose number is in tbOppgaveNr.
''' </summary>
Module Mod_TestSuits

    Public Structure TestSuitsType
        Public FEN As String
        Public bm() As String
        Public AntBm As Integer
        Public Nr As Integer
        Public Navn As String
        Public Svar As String
        Public Treff As Boolean
        Public Tid As Double
        Public Dybde As Byte
    End Structure

    ''' <summary>
    ''' Filled by each of the three loading Subs, with index 0 left unused. It is rebuilt from
    ''' scratch each time, so it holds only the most recently read file.
    ''' </summary>
    Dim TestSuits() As TestSuitsType

    ''' <summary>
    ''' Solves every position and counts a hit when the engine's move, in PGN form, equals one of
    ''' the listed best moves. Only misses go to the log.
    ''' </summary>
    Public Sub LøsOppgaver()

        Dim bmPos As Byte
        Dim EndPos As Byte
        Dim Ant As Long
        Dim Inx As Byte
        Dim bmLin As String
        Dim bm(10) As String
        Dim OppgFilNavn As String
        Dim LogFilNavn As String
        Dim FilStr As String
        Dim Lengde As Long
        Dim Linje(10000) As String
        Dim Dybde As Byte
        Dim NåddDybde As Byte
        Dim Tidsgrense As Double
        Dim muligBestTrekk As Integer
        Dim TrekkL As String
        Dim TidsForbruk As Boolean
        Dim ResStreng As String
        Dim Start, OppgStart, Slutt As Double
        Dim FunnetSvar As Boolean
        Dim i, j As Long


        OppgFilNavn = ufSjakk.tbOppgFilNavn.Text
        LogFilNavn = OppgFilNavn & ".Log"

        FilStr = My.Computer.FileSystem.ReadAllText(OppgFilNavn)
        ' Lines end in CR; a file whose lines end in LF only has each LF read as a CR.
        If InStr(FilStr, vbCr) = 0 Then FilStr = Replace(FilStr, vbLf, vbCr)
        Lengde = Len(FilStr)

        Ant = 1
        ' Builds lines one character at a time into Linje, starting at index 1. A file with more
        ' than 10000 lines overruns the array.
        For i = 1 To Lengde
            If Mid(FilStr, i, 1) = vbCr Then
                Ant += 1
            Else
                Linje(Ant) += Mid(FilStr, i, 1)
            End If
        Next i

        'Hvis bakerste tomt så må totall ant reduseres
        If Linje(Ant) < "1" Then
            Ant -= 1
        End If

        'Vis antall oppgaver og initier matrisen
        ufSjakk.tbOppgAnt.Text = CStr(Ant)
        ReDim TestSuits(Ant)

        'Overføre FEN og bm
        For j = 1 To Ant
            ' Both positions are stored as Byte. If "bm" or ";" lies past column 255, CByte throws
            ' an overflow. A line with no "bm" gives 0 here, and the Mid length of -1 below then
            ' raises an exception.
            bmPos = CByte(InStr(Linje(j), "bm"))
            EndPos = CByte(InStr(Linje(j), ";"))

            ' The FEN keeps the space before "bm". For "X bm Nf3 e4;", bmPos is 3, so FEN is "X ".
            TestSuits(j).FEN = Mid(Linje(j), 1, bmPos - 1)
            'Fjerne det eventuelle huskereglene for EnPassant
            If Mid(TestSuits(j).FEN, 1, 1) < "1" Then
                TestSuits(j).FEN = Mid(TestSuits(j).FEN, 2, Len(TestSuits(j).FEN) - 1)
            End If

            ' Skips the 3 characters of "bm " and stops before ";". In the example, the start is 6
            ' and EndPos is 12, so the length is 6 and the result is "Nf3 e4".
            bmLin = Mid(Linje(j), bmPos + 3, EndPos - (bmPos + 3))
            Inx = 1
            ' Each pass peels off the text before the first space. Trim drops any extra spaces, so
            ' "Nf3 e4" gives bm(1)="Nf3" and bm(2)="e4", with Inx ending at 2. The local bm array
            ' has indices only up to 10, which limits how many moves a line can hold.
            Do While InStr(bmLin, " ") > 0
                Dim Pos As Byte
                Pos = CByte(InStr(bmLin, " "))

                bm(Inx) = Mid(bmLin, 1, Pos - 1)
                bmLin = Trim(Mid(bmLin, Pos + 1, Len(bmLin) - Pos))
                Inx += 1
            Loop
            bm(Inx) = bmLin
            TestSuits(j).AntBm = Inx
            ' Copies exactly Inx moves into the entry's own array, because the local bm array is
            ' reused for every line.
            ReDim TestSuits(j).bm(Inx)
            For i = 1 To Inx
                TestSuits(j).bm(i) = bm(i)
            Next i
            TestSuits(j).Nr = j

        Next j

        Dybde = CByte(ufSjakk.tbOppgDybde.Text)
        Tidsgrense = CDbl(ufSjakk.tbOppgTid.Text)

        ' In time mode, the typed depth is replaced by 50 and TidsForbruk is passed as True to the
        ' search.
        If ufSjakk.obOppgTid.Checked = True Then
            TidsForbruk = True
            Dybde = 50
        Else
            TidsForbruk = False
        End If

        ufSjakk.tbOppgRiktige.Text = CStr(0)
        ufSjakk.tbOppgLøst.Text = CStr(0)

        'Set opp Start tid
        Start = CDbl(My.Computer.Clock.TickCount)
        ResStreng = ""
        For j = 1 To Ant
            TrekkL = ""

            ' ReDim without Preserve clears the hash tables. This keeps stored results from one
            ' position out of the next one's search.
            ReDim TranspTabell(HashSize)
            ReDim TranspTabell2(HashSize)
            ReDim SpilteTrekk(LitenHash)
            ReDim BondeStillinger(BondeHash)
            ReDim AnalyserteTrekk(HashSize)

            Call LesFEN(TestSuits(j).FEN)

            OppgStart = My.Computer.Clock.TickCount
            muligBestTrekk = FinnTrekkbbIterativ(bbBrett.Tur, Dybde, TrekkL, TidsForbruk, 0, Tidsgrense, NåddDybde, True, 0)
            Slutt = My.Computer.Clock.TickCount
            TestSuits(j).Dybde = NåddDybde
            ' TickCount is in milliseconds, so 2350 ticks become 2.35 seconds.
            TestSuits(j).Tid = (Slutt - OppgStart) / 1000

            Dim muligTrekk As String
            ' Either branch leaves muligTrekk holding the first four characters of TrekkL,
            ' read as two two-character squares.
            muligTrekk = CStr(S2Rute(Left(UCase(TrekkL), 2))) & CStr(S2Rute(Mid(UCase(TrekkL), 3, 2)))
            If Left(TrekkL, 4) <> muligTrekk Then
                muligTrekk = Left(TrekkL, 4)
            End If
            ' Svar and the bm entries are compared as plain strings, so a hit needs the exact same
            ' notation as the file uses.
            TestSuits(j).Svar = Trekk2PGN(S2Rute(Mid(muligTrekk, 1, 2)), S2Rute(Mid(muligTrekk, 3, 2)))

            FunnetSvar = False
            bmLin = ""
            For i = 1 To TestSuits(j).AntBm
                If TestSuits(j).Svar = TestSuits(j).bm(i) Then FunnetSvar = True
                bmLin &= TestSuits(j).bm(i) & " "
            Next
            ' Removes the one trailing space added by the loop. AntBm is at least 1, so the string
            ' is never empty here.
            bmLin = Mid(bmLin, 1, Len(bmLin) - 1)


            If FunnetSvar = True Then
                TestSuits(j).Treff = True
                ufSjakk.tbOppgRiktige.Text = CStr(CDbl(ufSjakk.tbOppgRiktige.Text) + 1)
            Else
                ' Each miss becomes one row: number, FEN, expected moves, the engine's move,
                ' seconds and reached depth.
                ResStreng &= CStr(j) & vbTab & TestSuits(j).FEN & vbTab & bmLin & vbTab & TestSuits(j).Svar & vbTab & Format(TestSuits(j).Tid, "0.00") & vbTab & CStr(TestSuits(j).Dybde) & vbCrLf
            End If
            ufSjakk.tbOppgLøst.Text = CStr(CDbl(ufSjakk.tbOppgLøst.Text) + 1)
            ' The solved count was just incremented, so the divisor is at least 1. For example, 7
            ' right out of 10 shows "0.70".
            ufSjakk.tbOppgAndel.Text = Format(CDbl(ufSjakk.tbOppgRiktige.Text) / CDbl(ufSjakk.tbOppgLøst.Text), "0.00")
            ufSjakk.tbOppgTidBrukt.Text = Format((Slutt - Start) / 1000, "0.00")
            ' Lets the form repaint the counters while this long loop holds the UI thread.
            Application.DoEvents()
        Next j

        ' False overwrites any earlier log instead of appending to it.
        My.Computer.FileSystem.WriteAllText(LogFilNavn, ResStreng, False)

    End Sub


    ''' <summary>
    ''' Logs every position together with a score. A typed depth of 0 uses the static Eval, while a
    ''' larger depth uses the iterative search. Unlike LøsOppgaver, it leaves the hash tables as
    ''' they are from one position to the next.
    ''' </summary>
    Public Sub EvalOppgaver()

        Dim bmPos As Byte
        Dim EndPos As Byte
        Dim Ant As Long
        Dim Inx As Byte
        Dim bmLin As String = ""
        Dim bm(10) As String
        Dim OppgFilNavn As String
        Dim LogFilNavn As String
        Dim FilStr As String
        Dim Lengde As Long
        Dim Linje(10000) As String
        Dim Dybde As Byte
        Dim NåddDybde As Byte
        Dim Tidsgrense As Double
        Dim TrekkL As String
        Dim TidsForbruk As Boolean
        Dim Evalverdi As Integer
        Dim ResStreng As String
        Dim Start, OppgStart, Slutt As Double
        Dim FunnetSvar As Boolean
        Dim i, j As Long


        OppgFilNavn = ufSjakk.tbOppgFilNavn.Text
        LogFilNavn = OppgFilNavn & ".Log"

        FilStr = My.Computer.FileSystem.ReadAllText(OppgFilNavn)
        If InStr(FilStr, vbCr) = 0 Then FilStr = Replace(FilStr, vbLf, vbCr)
        Lengde = Len(FilStr)

        Ant = 1
        For i = 1 To Lengde
            If Mid(FilStr, i, 1) = vbCr Then
                Ant += 1
            Else
                Linje(Ant) += Mid(FilStr, i, 1)
            End If
        Next i

        'Hvis bakerste tomt så må totall ant reduseres
        If Linje(Ant) < "1" Then
            Ant -= 1
        End If

        'Vis antall oppgaver og initier matrisen
        ufSjakk.tbOppgAnt.Text = CStr(Ant)
        ReDim TestSuits(Ant)

        'Overføre FEN og bm
        For j = 1 To Ant
            bmPos = CByte(InStr(Linje(j), "bm"))
            EndPos = CByte(InStr(Linje(j), ";"))

            TestSuits(j).FEN = Mid(Linje(j), 1, bmPos - 1)
            'Fjerne det eventuelle huskereglene for EnPassant
            If Mid(TestSuits(j).FEN, 1, 1) < "1" Then
                TestSuits(j).FEN = Mid(TestSuits(j).FEN, 2, Len(TestSuits(j).FEN) - 1)
            End If

            bmLin = Mid(Linje(j), bmPos + 3, EndPos - (bmPos + 3))
            Inx = 1
            Do While InStr(bmLin, " ") > 0
                Dim Pos As Byte
                Pos = CByte(InStr(bmLin, " "))

                bm(Inx) = Mid(bmLin, 1, Pos - 1)
                bmLin = Trim(Mid(bmLin, Pos + 1, Len(bmLin) - Pos))
                Inx += 1
            Loop
            bm(Inx) = bmLin
            TestSuits(j).AntBm = Inx
            ReDim TestSuits(j).bm(Inx)
            For i = 1 To Inx
                TestSuits(j).bm(i) = bm(i)
            Next i
            TestSuits(j).Nr = j
        Next j

        Dybde = CByte(ufSjakk.tbOppgDybde.Text)
        Tidsgrense = CDbl(ufSjakk.tbOppgTid.Text)

        If ufSjakk.obOppgTid.Checked = True Then
            TidsForbruk = True
            Dybde = 50
        Else
            TidsForbruk = False
        End If

        ufSjakk.tbOppgRiktige.Text = CStr(0)
        ufSjakk.tbOppgLøst.Text = CStr(0)


        'Set opp Start tid
        Start = CDbl(My.Computer.Clock.TickCount)
        ResStreng = ""
        For j = 1 To Ant
            TrekkL = ""
            Call LesFEN(TestSuits(j).FEN)

            OppgStart = My.Computer.Clock.TickCount
            ' Dybde is fixed for the whole run. With depth 0, NåddDybde is never assigned and logs
            ' as 0 in every row.
            If Dybde = 0 Then
                Evalverdi = Eval(bbBrett.Tur)
            Else
                Evalverdi = FinnTrekkbbIterativ(bbBrett.Tur, Dybde, TrekkL, TidsForbruk, 0, Tidsgrense, NåddDybde, False, 0)
            End If
            Slutt = My.Computer.Clock.TickCount
            TestSuits(j).Dybde = NåddDybde
            TestSuits(j).Tid = (Slutt - OppgStart) / 1000

            bmLin = ""
            For i = 1 To TestSuits(j).AntBm
                bmLin &= TestSuits(j).bm(i) & " "
            Next
            bmLin = Mid(bmLin, 1, Len(bmLin) - 1)

            ' With depth 0, Svar stays empty because TestSuits was freshly re-dimensioned, and no
            ' hit is counted. The share therefore stays at 0.00.
            If Dybde > 0 Then
                Dim muligTrekk As String
                ' Here the move is taken from the analysis list, not from TrekkL.
                muligTrekk = Mid(AnalyseListe(MaxHintDybde).TrekkListe, 1, 4)
                TestSuits(j).Svar = Trekk2PGN(S2Rute(Mid(muligTrekk, 1, 2)), S2Rute(Mid(muligTrekk, 3, 2)))

                FunnetSvar = False
                For i = 1 To TestSuits(j).AntBm
                    If TestSuits(j).Svar = TestSuits(j).bm(i) Then FunnetSvar = True
                Next

                If FunnetSvar = True Then
                    TestSuits(j).Treff = True
                    ufSjakk.tbOppgRiktige.Text = CStr(CDbl(ufSjakk.tbOppgRiktige.Text) + 1)
                End If
            End If

            ' The evaluation goes in the extra last column, after the same fields that LøsOppgaver
            ' writes for misses.
            ResStreng &= CStr(j) & vbTab & TestSuits(j).FEN & vbTab & bmLin & vbTab & TestSuits(j).Svar & vbTab & Format(TestSuits(j).Tid, "0.00") & vbTab & CStr(TestSuits(j).Dybde) & vbTab & CStr(Evalverdi) & vbCrLf
            ufSjakk.tbOppgLøst.Text = CStr(CDbl(ufSjakk.tbOppgLøst.Text) + 1)
            ufSjakk.tbOppgAndel.Text = Format(CDbl(ufSjakk.tbOppgRiktige.Text) / CDbl(ufSjakk.tbOppgLøst.Text), "0.00")
            ufSjakk.tbOppgTidBrukt.Text = Format((Slutt - Start) / 1000, "0.00")
            Application.DoEvents()
        Next j

        My.Computer.FileSystem.WriteAllText(LogFilNavn, ResStreng, False)

    End Sub


    ''' <summary>
    ''' Only parses the file into TestSuits, so that single positions can be picked and shown
    ''' afterwards.
    ''' </summary>
    Public Sub LesOppgaver()
        Dim bmPos As Byte
        Dim EndPos As Byte
        Dim Ant As Long
        Dim Inx As Byte
        Dim bmLin As String
        Dim bm(10) As String
        Dim OppgFilNavn As String
        Dim FilStr As String
        Dim Lengde As Long
        Dim Linje(10000) As String
        Dim i, j As Long

        'Hent opp TestSuits-filen
        OppgFilNavn = ufSjakk.tbOppgFilNavn.Text
        FilStr = My.Computer.FileSystem.ReadAllText(OppgFilNavn)
        If InStr(FilStr, vbCr) = 0 Then FilStr = Replace(FilStr, vbLf, vbCr)
        Lengde = Len(FilStr)


        'Sett linjene over i matrise
        Ant = 1
        For i = 1 To Lengde
            If Mid(FilStr, i, 1) = vbCr Then
                Ant += 1
            Else
                Linje(Ant) += Mid(FilStr, i, 1)
            End If
        Next i

        'Hvis bakerste tomt så må totall ant reduseres
        If Linje(Ant) < "1" Then
            Ant -= 1
        End If

        'Vis antall oppgaver og initier matrisen
        ufSjakk.tbOppgAnt.Text = CStr(Ant)
        ReDim TestSuits(Ant)

        'Overføre FEN og bm
        For j = 1 To Ant
            bmPos = CByte(InStr(Linje(j), "bm"))
            EndPos = CByte(InStr(Linje(j), ";"))

            TestSuits(j).FEN = Mid(Linje(j), 1, bmPos - 1)
            'Fjerne det eventuelle huskereglene for EnPassant
            If Mid(TestSuits(j).FEN, 1, 1) < "1" Then
                TestSuits(j).FEN = Mid(TestSuits(j).FEN, 2, Len(TestSuits(j).FEN) - 1)
            End If

            bmLin = Mid(Linje(j), bmPos + 3, EndPos - (bmPos + 3))
            Inx = 1
            Do While InStr(bmLin, " ") > 0
                Dim Pos As Byte
                Pos = CByte(InStr(bmLin, " "))

                bm(Inx) = Mid(bmLin, 1, Pos - 1)
                bmLin = Trim(Mid(bmLin, Pos + 1, Len(bmLin) - Pos))
                Inx += 1
            Loop
            bm(Inx) = bmLin
            TestSuits(j).AntBm = Inx
            ReDim TestSuits(j).bm(Inx)
            For i = 1 To Inx
                TestSuits(j).bm(i) = bm(i)
            Next i
            TestSuits(j).Nr = j
        Next j

        'Oppdater oppgavedialog hvor man kan hoppe til bestemt oppgave
        ufSjakk.lOppgave.Text = "Velg 1-" & CStr(Ant)
    End Sub


    ''' <summary>
    ''' Loads the chosen position onto the board and redraws it. The number in tbOppgaveNr must lie
    ''' between 1 and the loaded count, or the array access raises an exception.
    ''' </summary>
    Public Sub VisOppgave()
        Call LesFEN(TestSuits(CInt(ufSjakk.tbOppgaveNr.Text)).FEN)

        ufSjakk.TegnbbBrett()

        'Må initialisere disse to før analysen av oppgaven kan begynne
        ReDim TranspTabell(HashSize)
        ReDim SpilteTrekk(LitenHash)
        ' A Tur of 0 is shown as white to move, and any other value as black.
        If bbBrett.Tur = 0 Then
            ufSjakk.tbTur.Text = "Hvit"
        Else
            ufSjakk.tbTur.Text = "Sort"
        End If

    End Sub


    ''' <summary>
    ''' Shows the listed best moves for the chosen position in a message box, separated by spaces,
    ''' with one trailing space.
    ''' </summary>
    Public Sub VisFasit()
        Dim ResBmStr As String
        Dim ipos As Byte
        ResBmStr = ""
        For ipos = 1 To CByte(TestSuits(CInt(ufSjakk.tbOppgaveNr.Text)).AntBm)
            ResBmStr &= CStr(TestSuits(CInt(ufSjakk.tbOppgaveNr.Text)).bm(ipos)) & " "
        Next ipos
        MsgBox(ResBmStr)
    End Sub

End Module
