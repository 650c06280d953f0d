''' <summary>
''' yleisVal turns number text into a Double: it drops spaces and percent signs, changes commas to
''' dots and hands the rest to Val, so "1 234,5 %" gives 1234.5.
''' </summary>
Module Kirjaus

    Dim myTeksti As String
    Dim m As String
    Dim i As Integer

    Public Function yleisVal(ByVal lukuMerkkijono As String) As Double
        myTeksti = ""
        Dim l As Integer
        l = Len(lukuMerkkijono)
        For i = 1 To l
            m = Mid(lukuMerkkijono, i, 1)
            Select Case m
                Case " "
                    myTeksti = myTeksti
                Case "%"
                    myTeksti = myTeksti
                Case ","
                    myTeksti = myTeksti & "."
                Case Else
                    myTeksti = myTeksti & m
            End Select
        Next i
        ' Val stops at the first character it can't read, so "12a3" gives 12.
        Return Val(myTeksti)
    End Function

End Module
