''' <summary>
''' Answers rule questions from the board's stored tables. LovligTrekk looks up a from-to pair in
''' the move lists of the side to move, and ErSjakk returns the stored check flag.
''' </summary>
Module Mod_Spill

    Function LovligTrekk(ByVal bbbrett As bbBrettType, ByVal Fra As Byte, ByVal Til As Byte) As Boolean
        Dim i, j As Byte
        LovligTrekk = False
        For i = 1 To 16
            For j = 1 To bbbrett.AntTrekk(bbbrett.Tur, i)
                If Fra = bbbrett.BrikkePlass(bbbrett.Tur, i) And Til = bbbrett.LovligTabell(bbbrett.Tur, i).Tabell(j) = True Then
                    LovligTrekk = True
                End If
            Next j
        Next i
    End Function

    ''' <summary>
    ''' Farge is not read; the result is always bbbrett.Sjakk.
    ''' </summary>
    Function ErSjakk(ByVal Farge As Integer, ByVal bbbrett As bbBrettType) As Boolean
        ErSjakk = bbbrett.Sjakk
    End Function

End Module
