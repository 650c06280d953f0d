' Three routines read the pasted statement text from txtLahdeAineisto, split it into lines on line
' feeds and append one row per recognised transaction to grd. The fixed columns come from text
' boxes such as txtTosno and txtTili. None of the routines calls another, and they share only the
' form controls. Rows are only appended here, so each run adds to what grd already holds. The
' first and third routines find where a transaction ends by scanning ahead to the next date line
' or page marker, while the second reads fields at fixed line offsets from each date line. In
' every routine the amount's sign decides which account column gets txtTili and which gets the
' "????" placeholder.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each trimmed line longer than nine characters with dots at positions 2 and 5 is treated as
    ''' the first line of a transaction. The routine measures how many lines the transaction spans
    ''' and takes the amount from the last token but one of its final line. A line that already ends
    ''' in an amount is handled as a one-line transaction through the Kasittele label, with Lisa2
    ''' set.
    ''' </summary>
    Public Sub tulk_danske_pdf_tyyppiK()

        Dim rivi As String = ""
        rivi = txtLahdeAineisto.Text
        ' One page-header wording is rewritten into the other, so the marker tests below need to
        ' look for a single wording only.
        rivi = rivi.Replace("Tuloste Districtist", "Tuloste Business Onlinesta ")

        ' A final line break is dropped first, so the last line is never an empty one.
        Dim rivit() As String = rivi.TrimEnd(Chr(13), Chr(10)).Split(vbLf)
        rivi = ""
        Dim i As Long = 0
        Dim i2 As Integer
        ' Nine spaces let the test before the loop's end take Substring at 2 and 5 even when rivi2
        ' was never read from a line. And does not short-circuit there, so those calls run even
        ' when the trimmed length is zero.
        Dim rivi2 As String = "         "
        Dim rivi3 As String
        Dim rivi4 As String
        Dim rivit2() As String
        Dim Erapvm As String
        Dim j As Integer
        Dim Selite As String = ""
        Dim Kuvaus As String
        Dim Saldo As String
        Dim vTili As String
        Dim aTili As String
        Dim Summa As String
        Dim tapahtumalkm As Integer
        Dim Lisa2 As Boolean = False

        ' The last line never starts a pass of its own; it is reached only through the jump to
        ' Kasittele.
        Do While i < UBound(rivit)

            ' The scan for the transaction's end starts two lines ahead, so the date line and the
            ' line after it always belong to the transaction.
            i2 = i + 2

            If i2 >= UBound(rivit) Then
                ' Near the end the transaction takes every remaining line. With UBound 10 and i =
                ' 9, i2 is 11, so tapahtumalkm is 10 - 9 + 1 = 2.
                tapahtumalkm = UBound(rivit) - i + 1
            Else
                rivi2 = rivit(i2) + "          "

                ' The scan stops at the next line that opens a transaction, or at a page header or
                ' footer. Padding with ten spaces lets Substring at 2, 5 and 10 run on short
                ' lines. And binds tighter than Or, so a line with dots at 2 and 5 still counts as
                ' text when it is longer than ten characters and character 10 is not a space. A
                ' date glued to other text therefore does not start a new transaction. Line i2 + 1
                ' and the characters of rivi2 are read only while i2 is short of the last line.
                Do While Not rivi2.Contains("Tuloste Business Onlinesta") And
                    Not rivi2.StartsWith("Danske Bank Oyj") And
                    i2 < UBound(rivit) AndAlso
                    Not rivit(i2 + 1).StartsWith("Rekisteröity") AndAlso
                    (rivi2.Substring(2, 1) <> "." Or rivi2.Substring(5, 1) <> "." Or
                     rivi2.Substring(10, 1) <> " " And rivi2.Trim.Length > 10)
                    i2 = i2 + 1
                    rivi2 = rivit(i2) + "          "
                Loop

                ' If the scan stops on a page marker whose trimmed text has a comma third from the
                ' end, line i is not processed. The checks at Seuraava then decide how far to move
                ' on.
                If (rivi2.Contains("Tuloste Business Onlinesta") Or (rivi2.StartsWith("Danske Bank Oyj") AndAlso rivit(i2 + 1).StartsWith("Rekisteröity"))) And
                    rivi2.Trim.Substring(rivi2.Trim.Length - 3, 1) = "," Then
                    GoTo Seuraava
                End If
                tapahtumalkm = i2 - i
                If i2 = UBound(rivit) Then tapahtumalkm = tapahtumalkm + 1

            End If
' Jump target for one-line transactions, entered with i on the date line and tapahtumalkm = 1.
Kasittele:
            rivi3 = rivit(i)
            rivi3 = rivi3.Trim
            ' A length over nine keeps Substring(0, 10) below in range.
            If rivi3.Length > 9 Then
                If rivi3.Substring(2, 1) = "." And rivi3.Substring(5, 1) = "." Then
                    rivi4 = rivit(i + 1) + "          "
                    ' And binds tighter than Or, so Lisa2 alone selects this branch. Otherwise the
                    ' branch is taken when the next line is neither a date line nor a page marker.
                    ' A date line followed directly by another date line or by a marker goes to
                    ' the Else branch.
                    If Lisa2 Or Not (rivi4.Substring(2, 1) = "." And rivi4.Substring(5, 1) = ".") And
                           (Not rivi4.Contains("Tuloste Business Onlinesta") And
                            Not rivi4.StartsWith("Danske Bank Oyj") And
                            (i + 2 > UBound(rivit) OrElse Not rivit(i + 2).StartsWith("Rekisteröity"))) Then
                        Erapvm = rivi3.Substring(0, 10)
                        Selite = ""
                        ' For a one-line transaction the text after the date is parsed from the
                        ' split below instead, so Selite stays empty.
                        If Not Lisa2 Then

                            If rivi3.Length > 11 Then Selite = rivi3.Substring(11).Trim

                        End If
                        j = i
                        ' j is reused as a loop counter below, so j0 keeps the date line's index.
                        Dim j0 As Integer = i

                        ' i moves to the transaction's last line, and the increment before the
                        ' loop repeats moves past it. For example, i = 4 with tapahtumalkm = 3
                        ' gives i = 6.
                        i = i + tapahtumalkm - 1
                        rivi3 = rivit(i)
                        Summa = ""
                        Kuvaus = ""

                        ' On the last line of the transaction, the final token goes to Saldo and
                        ' is not used, and the token before it is the amount. The rest form Kuvaus.
                        ' With Lisa2 this is the date line itself (tapahtumalkm = 1), so token 0,
                        ' the date, is skipped.
                        rivit2 = rivi3.Split(" ")

                        ' With fewer than two tokens, Summa and Kuvaus both stay empty.
                        If UBound(rivit2) >= 1 Then
                            Saldo = rivit2(UBound(rivit2))
                            Summa = rivit2(UBound(rivit2) - 1)

                            If UBound(rivit2) >= 1 Then
                                If Lisa2 Then
                                    For j = 1 To UBound(rivit2) - 2
                                        Kuvaus = Kuvaus + rivit2(j) + " "
                                    Next

                                Else
                                    For j = 0 To UBound(rivit2) - 2
                                        Kuvaus = Kuvaus + rivit2(j) + " "
                                    Next

                                End If

                            End If
                        End If
                        Kuvaus = Kuvaus.Trim
                        ' Example: a last line holding only the amount and the balance yields no
                        ' Kuvaus tokens, so the line after the date line is used instead.
                        If Kuvaus = "" Then Kuvaus = rivit(j0 + 1)
                        Dim rivia As String = rivit(j0) + "          "
                        Dim rivib As String = rivit(j0 + 1) + "          "
                        Dim rivic As String = rivit(j0).Trim
                        ' For two consecutive date lines where the first does not end in an
                        ' amount, Kuvaus comes from three lines below. It comes from two lines
                        ' below when that line is itself a date line. A page marker three lines
                        ' below leaves Kuvaus unchanged.
                        If rivia.Substring(2, 1) = "." And rivia.Substring(5, 1) = "." And
                        rivib.Substring(2, 1) = "." And rivib.Substring(5, 1) = "." And
                        rivic.Length > 3 Then
                            If Not rivic.Substring(rivic.Length - 3, 1) = "," Then
                                If Not rivit(j0 + 3).Contains("Tuloste Business Onlinesta") And
                            Not rivit(j0 + 3).StartsWith("Danske Bank Oyj") And
                            Not rivit(j0 + 4).StartsWith("Rekisteröity") Then
                                    Kuvaus = rivit(j0 + 3)
                                    Dim rivid As String = Kuvaus + "          "
                                    If rivid.Substring(2, 1) = "." And rivid.Substring(5, 1) = "." Then
                                        Kuvaus = rivit(j0 + 2)

                                    End If

                                End If

                            End If

                        End If
                        ' The sign is tested before it is stripped. "-25,00" puts txtTili into
                        ' aTili, the ninth column, and "????" into vTili; an unsigned amount does
                        ' the reverse.
                        If Summa.Contains("-") Then
                            aTili = txtTili.Text
                            vTili = "????"
                        Else
                            vTili = txtTili.Text
                            aTili = "????"

                        End If
                        ' Only after the account side is decided is the amount passed through
                        ' fe_KorvaaMerkki for "-" and "+", and then through Summana.
                        Summa = fe_KorvaaMerkki(Summa, "-", "")
                        Summa = fe_KorvaaMerkki(Summa, "+", "")
                        Summa = Summana(Summa)

                        ' For exactly three lines, Kuvaus and Selite are swapped before the row is
                        ' added.
                        If tapahtumalkm = 3 Then
                            Dim rivi5 As String = Kuvaus
                            Kuvaus = Selite
                            Selite = rivi5
                        End If

                        ' Column six takes Kuvaus and column seven takes Selite, followed by the
                        ' account pair as vTili, aTili.
                        Me.grd.Rows.Add(txtTosno.Text, Erapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Kuvaus, Selite, vTili, aTili, Summa)

                    Else
                        ' Reached when the next line is itself a date line or a page marker. The
                        ' date is the first space-separated token of the date line.
                        rivit2 = rivi3.Split(" ")
                        Erapvm = rivit2(0)
                        If tapahtumalkm - 1 = 2 Then

                            ' When the date line holds only the date, i moves to the third line
                            ' and the amount and text come from there. Otherwise they come from
                            ' the date line itself. Example: the tokens date, Kauppa, 12,50 and
                            ' 300,00 give Summa 12,50 and Kuvaus Kauppa.
                            If UBound(rivit2) = 0 Then
                                i = i + tapahtumalkm - 1
                                rivi3 = rivit(i)
                                rivit2 = rivi3.Split(" ")
                            End If

                            Summa = rivit2(UBound(rivit2) - 1)
                            Kuvaus = ""
                            For j = 1 To UBound(rivit2) - 2
                                Kuvaus = Kuvaus + " " + rivit2(j)

                            Next
                            Kuvaus = Kuvaus.Trim
                            Selite = ""
                        Else
                            Dim j0 As Integer = i + tapahtumalkm - 1
                            ' Kuvaus comes from three lines below the date line. If the date line
                            ' holds only the date, i moves back to the last line of the
                            ' transaction for the amount.
                            i = i + 3
                            Kuvaus = rivit(i)

                            If UBound(rivit2) = 0 Then
                                i = j0
                                rivi3 = rivit(i)
                                rivit2 = rivi3.Split(" ")
                            End If

                            ' Here the amount is the last token but one of whichever line was
                            ' split.
                            Summa = rivit2(UBound(rivit2) - 1)
                            Selite = ""
                        End If

                        If Summa.Contains("-") Then
                            aTili = txtTili.Text
                            vTili = "????"
                        Else
                            vTili = txtTili.Text
                            aTili = "????"

                        End If

                        Summa = fe_KorvaaMerkki(Summa, "-", "")
                        Summa = fe_KorvaaMerkki(Summa, "+", "")

                        Summa = Summana(Summa)


                        ' When tapahtumalkm is 3 in this branch, Selite is always empty. The swap
                        ' therefore moves the text into Selite and leaves Kuvaus blank.
                        If tapahtumalkm = 3 Then
                            Dim rivi5 As String = Kuvaus
                            Kuvaus = Selite
                            Selite = rivi5

                        End If

                        Me.grd.Rows.Add(txtTosno.Text, Erapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Kuvaus, Selite, vTili, aTili, Summa)

                    End If
                End If
            End If
Seuraava:
            ' After a one-line transaction followed by a page marker, the page-break lines are
            ' skipped. The scan from i + 2 stops at the next date line, a marker or the last line.
            ' i is set one line before the stop, so the increment below lands on it.
            If Lisa2 Then
                If i + 2 <= UBound(rivit) Then
                    ' And binds tighter than Or here. The printout header alone triggers the skip,
                    ' while the bank footer does so only when a "Rekisteröity" line follows it.
                    If rivit(i + 1).Contains("Tuloste Business Onlinesta") Or
                        rivit(i + 1).StartsWith("Danske Bank Oyj") And rivit(i + 2).StartsWith("Rekisteröity") Then
                        i2 = i + 2
                        rivi2 = rivit(i2) + "          "

                        If i2 < UBound(rivit) Then
                            Do While Not rivi2.Contains("Tuloste Business Onlinesta") And
                                Not rivi2.StartsWith("Danske Bank Oyj") And
                                Not rivit(i2 + 1).StartsWith("Rekisteröity") And
                                i2 < UBound(rivit) And
                                (rivi2.Substring(2, 1) <> "." Or rivi2.Substring(5, 1) <> ".")
                                i2 = i2 + 1
                                rivi2 = rivit(i2) + "          "
                                If i2 >= UBound(rivit) Then Exit Do

                            Loop
                            i = i2 - 1

                        End If

                    End If
                End If

            End If

            ' When the line the scan stopped on is a date line ending in an amount with two
            ' decimals, it is handled as a one-line transaction by jumping back with tapahtumalkm
            ' = 1. Lisa2 is cleared when the scan moves on to an ordinary transaction.
            If rivi2.Trim.Length > 3 AndAlso rivi2.Trim.Substring(rivi2.Trim.Length - 3, 1) = "," And
                rivi2.Substring(2, 1) = "." And rivi2.Substring(5, 1) = "." Then

                ' i2 advances and rivi2 is reread, so after this line is handled the test above
                ' checks the following line. A run of one-line transactions is taken one by one in
                ' this way.
                i = i2
                tapahtumalkm = 1
                i2 = i2 + 1
                rivi2 = rivit(i2) + "          "
                Lisa2 = True
                GoTo Kasittele
            Else

                ' Otherwise processing resumes on the next line. Lines that are not date lines
                ' fall through the tests at Kasittele without adding a row.
                i = i + 1
                Lisa2 = False
            End If

        Loop

    End Sub

    ''' <summary>
    ''' Reads a layout in which each field of a transaction stands on its own line. The year from
    ''' txtVuosi is appended to the day-and-month line.
    ''' </summary>
    Public Sub tulk_danske_yksit_pdf_firefox52()
        Dim rivi As String = txtLahdeAineisto.Text
        ' Carriage returns are removed so a trailing CR cannot throw off the exact length test
        ' below.
        rivi = rivi.Replace(vbCr, "")
        Dim rivit() As String = rivi.Split(vbLf)

        Dim i As Integer = 0
        Dim Erapvm As String
        Dim Selite As String
        Dim Muoto As String
        Dim Summa As String
        Dim vTili As String
        Dim Tili As String
        ' A transaction starts at a line of exactly six characters with dots at 2 and 5, and its
        ' fields follow at fixed offsets. Example: a date at 10 gives Muoto at 12, amount at 13,
        ' sign at 14 and Selite at 15.
        While i < UBound(rivit)

            If rivit(i).Length = 6 Then
                If rivit(i).Substring(2, 1) = "." And rivit(i).Substring(5, 1) = "." Then
                    Erapvm = rivit(i) + txtVuosi.Text

                    Selite = rivit(i + 5) 'nimi
                    Muoto = rivit(i + 2) 'muoto
                    Summa = rivit(i + 3)

                    ' A sign line of exactly "-" puts "????" in Tili and txtTili in vTili. Tili
                    ' precedes vTili in the row, so the account lands in the ninth column, as in
                    ' the other routines.
                    If rivit(i + 4) = "-" Then
                        Tili = "????"
                        vTili = txtTili.Text
                    Else
                        Tili = txtTili.Text
                        vTili = "????"
                    End If

                    Summa = fe_KorvaaMerkki(Summa, " ", "")
                    Summa = fe_KorvaaMerkki(Summa, ".", "")
                    Summa = Summana(Summa)
                    ' For the two summary labels, a fixed payee text replaces line i + 5.
                    If Muoto = "Palveluyhteenveto" Or Muoto = "Palvelumaksut yhteensä" Then Selite = "Danske Bank Oyj"
                    ' Unlike the first routine, Selite goes in column six and Muoto in column
                    ' seven.
                    Me.grd.Rows.Add(txtTosno.Text, Erapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, Muoto, Tili, vTili, Summa)
                    ' Together with the increment below, the next test starts at i + 5, the Selite
                    ' line. Line i + 1 is not read for this transaction.
                    i = i + 4
                End If
            End If

            i = i + 1

        End While
    End Sub

    ''' <summary>
    ''' Handles a layout whose date lines carry two day-and-month dates, often with the text, amount
    ''' and balance on the same line. Two passes first reshape the line array. A loop like the first
    ''' routine's then finds each transaction's extent and builds one row for it.
    ''' </summary>
    Public Sub tulk_danske_yksit_pdf()
        Dim i As Long
        Dim i2 As Integer
        Dim j As Integer

        Dim Erapvm As String
        Dim vTili As String
        Dim Selite As String = ""
        Dim aTili As String

        Dim Maara As String
        Dim rivi As String = txtLahdeAineisto.Text
        rivi = rivi.Replace(vbCr, "")
        Dim rivit() As String = rivi.Split(vbLf)
        Dim rivi1 As String
        Dim rivi2 As String
        Dim rivi3 As String
        Dim rivi4 As String

        Dim rivit2() As String
        Dim tapahtumalkm As Integer

        Dim Lisa2 As Boolean
        Dim rivin_vika2 As String
        Dim dL As Integer
        Dim l As Integer
        Dim k As Integer
        Dim k2 As Integer

        j = UBound(rivit)
        While j > 0

            If rivit(j).Length > 13 Then
                If rivit(j).Substring(2, 1) = "." And rivit(j).Substring(5, 1) = "." And
                    rivit(j).Substring(9, 1) = "." And rivit(j).Substring(12, 1) = "." Then
                    If rivit(j).Contains(" - ") Then
                        ' InStr is one-based, so dL is the zero-based index of the dash. For "X -
                        ' Y", line j becomes "X -", keeping the dash, and the new line j + 1
                        ' becomes "Y".
                        dL = InStr(rivit(j), " - ")

                        ' The array grows by one, and the lines from j + 1 upward shift one place
                        ' to make room.
                        ReDim Preserve rivit(UBound(rivit) + 1)

                        For i = UBound(rivit) To j + 1 Step -1
                            rivit(i) = rivit(i - 1)

                        Next i

                        rivit(j + 1) = rivit(j).Substring(dL + 2).Trim
                        rivit(j) = rivit(j).Substring(0, dL + 1).Trim

                    End If
                End If

            End If
            j = j - 1

        End While

        ' Second pass: where a line and the one before it both end in "-" or "+", an empty line is
        ' inserted between them.
        j = UBound(rivit)
        While j > 0

            If (rivit(j).EndsWith("-") Or rivit(j).EndsWith("+")) And
                (rivit(j - 1).EndsWith("-") Or rivit(j - 1).EndsWith("+")) Then

                ReDim Preserve rivit(UBound(rivit) + 1)

                For i = UBound(rivit) To j + 1 Step -1
                    rivit(i) = rivit(i - 1)

                Next i

                rivit(j) = ""

            End If
            j = j - 1

        End While

        i = 0
        ' Nine spaces for the same reason as in the first routine: the test before the loop's end
        ' takes Substring at 2 and 5 on it.
        rivin_vika2 = "         "
        Lisa2 = False

        While i < UBound(rivit)

            i2 = i + 2

            If i2 >= UBound(rivit) Then
                tapahtumalkm = UBound(rivit) - i + 1
            Else
                rivin_vika2 = rivit(i2) + "          "

                ' Unlike the first routine, there is no ten-character test here. Any line with
                ' dots at 2 and 5 ends the scan, as does the totals line or the statement header.
                Do While Not rivin_vika2.Contains("Laskunmaksut/Tilisiirrot yhteensä") And
                    Not rivin_vika2.Contains("Danske-tili - Tiliotenumero") And
                    Not rivin_vika2.StartsWith("Danske Bank Oyj") And
                    Not rivit(i2 + 1).StartsWith("Rekisteröity") And
                    i2 < UBound(rivit) And
                    (rivin_vika2.Substring(2, 1) <> "." Or rivin_vika2.Substring(5, 1) <> ".")

                    i2 = i2 + 1

                    rivin_vika2 = rivit(i2) + "          "

                    ' Reaching the last line skips the marker test and counts the transaction at
                    ' once.
                    If i2 + 1 > UBound(rivit) Then GoTo Laske

                Loop

                If (rivin_vika2.Contains("Danske-tili - Tiliotenumero") Or
                    rivin_vika2.StartsWith("Danske Bank Oyj") And rivit(i2 + 1).StartsWith("Rekisteröity")) And
                    rivin_vika2.Trim.Substring(rivin_vika2.Trim.Length - 3, 1) = "," Then
                    GoTo Seuraava
                End If
Laske:
                tapahtumalkm = i2 - i
                If i2 = UBound(rivit) Then tapahtumalkm = tapahtumalkm + 1

            End If
Kasittele:
            rivi3 = rivit(i)
            ' rivi2 holds the raw line after the date line and fills column six in either row.
            rivi2 = rivit(i + 1)
            rivi3 = rivi3.Trim

            If rivi3.Length > 9 Then
                If rivi3.Substring(2, 1) = "." And rivi3.Substring(5, 1) = "." Then

                    rivi1 = rivit(i + 1) + "          "

                    If Lisa2 Or Not (rivi1.Substring(2, 1) = "." And rivi1.Substring(5, 1) = ".") And
                                       (Not rivi1.Contains("Danske-tili - Tiliotenumero") And
                                        Not rivi1.StartsWith("Danske Bank Oyj") And
                                        (i + 2 > UBound(rivit) OrElse Not rivit(i + 2).StartsWith("Rekisteröity"))) Then

                        ' The date is the first day-and-month date plus the year text.
                        Erapvm = rivi3.Substring(0, 6) + txtVuosi.Text

                        Selite = ""
                        ' A one-line transaction (Lisa2) carries its description and amount on the
                        ' date line too.
                        If rivi3.Length > 14 Then Selite = rivi3.Substring(14).Trim

                        ' l2 starts two characters left of l and steps left over digits, "0" and
                        ' dots. Maara is the rest of rivi4 after the character where that scan
                        ' stopped, with its dots removed.
                        rivi4 = SisainenTrim(Selite)
                        l = fe_cposr(rivi4, ",")
                        Dim l2 As Integer = l - 2
                        Do While l2 > 0 AndAlso (Val(rivi4.Substring(l2, 1)) <> 0 Or rivi4.Substring(l2, 1) = "0" Or
                            rivi4.Substring(l2, 1) = ".")
                            l2 = l2 - 1
                        Loop
                        Maara = rivi4.Substring(l2 + 1)
                        Maara = Maara.Replace(".", "")


                        ' Selite loses every trailing digit, dot, comma, space and sign. For
                        ' example, "Kauppa 12,50- 1.200,00" walks back to the final "a" and leaves
                        ' "Kauppa".
                        k2 = Selite.Length - 1
                        Do While k2 > 0 AndAlso (Val(Selite.Substring(k2, 1)) <> 0 Or Selite.Substring(k2, 1) = "0" Or
                            Selite.Substring(k2, 1) = "." Or Selite.Substring(k2, 1) = "," Or Selite.Substring(k2, 1) = " " Or
                            Selite.Substring(k2, 1) = "+" Or Selite.Substring(k2, 1) = "-")
                            k2 = k2 - 1
                        Loop
                        Selite = Selite.Substring(0, k2 + 1)
                        dL = i
                        k = i
                        rivi3 = rivit(i + 1)
                        ' i moves to the transaction's last line, so the increment at the loop's
                        ' end passes it.
                        i = i + tapahtumalkm - 1

                        ' Same column result as elsewhere: a minus puts txtTili into vTili, which
                        ' is passed as the ninth column.
                        If Maara.Contains("-") Then
                            vTili = txtTili.Text
                            aTili = "????"
                        Else
                            aTili = txtTili.Text
                            vTili = "????"

                        End If

                        Maara = fe_KorvaaMerkki(Maara, "-", "")
                        Maara = fe_KorvaaMerkki(Maara, "+", "")
                        Maara = Summana(Maara)

                        Me.grd.Rows.Add(txtTosno.Text, Erapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text,
                                        rivi2, Selite, aTili, vTili, Maara)
                    Else
                        ' The character before the last is removed, which joins a spaced trailing
                        ' sign to the amount. For example, "12,50 -" becomes "12,50-".
                        rivi3 = rivi3.Substring(0, rivi3.Length - 2) + rivi3.Substring(rivi3.Length - 1, 1)

                        rivit2 = rivi3.Split(" ")
                        Erapvm = rivit2(0)
                        ' For three lines, a bare date line sends the split to the line after it.
                        ' Here the amount is the last token, not the one before it.
                        If tapahtumalkm - 1 = 2 Then

                            If UBound(rivit2) = 0 Then
                                rivi3 = rivit(i + 1)
                                i = i + tapahtumalkm - 1
                                rivit2 = rivi3.Split(" ")
                            End If

                            Maara = rivit2(UBound(rivit2))
                            Selite = ""
                        Else
                            ' For other lengths, i moves three lines on. When the date line holds
                            ' only the date, i moves to the last line instead, and that line is
                            ' split for the amount.
                            Dim j0 As Integer = i + tapahtumalkm - 1
                            i = i + 3
                            If UBound(rivit2) = 0 Then
                                i = j0
                                rivi3 = rivit(i)
                                rivit2 = rivi3.Split(" ")
                            End If

                            Maara = rivit2(UBound(rivit2))
                        End If

                        If Maara.Contains("-") Then
                            vTili = txtTili.Text
                            aTili = "????"
                        Else
                            aTili = txtTili.Text
                            vTili = "????"

                        End If

                        Maara = fe_KorvaaMerkki(Maara, "-", "")
                        Maara = fe_KorvaaMerkki(Maara, "+", "")
                        Maara = Summana(Maara)

                        Me.grd.Rows.Add(txtTosno.Text, Erapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text,
                                        rivi2, Selite, aTili, vTili, Maara)

                    End If
                End If
            End If
Seuraava:
            ' As in the first routine, but with the statement header as the marker. After a
            ' one-line transaction, the page-break lines are skipped up to the next date line.
            If Lisa2 Then
                If i + 2 <= UBound(rivit) Then
                    If rivit(i + 1).Contains("Danske-tili - Tiliotenumero") Or
                        rivit(i + 1).StartsWith("Danske Bank Oyj") And rivit(i + 2).StartsWith("Rekisteröity") Then
                        i2 = i + 2
                        rivin_vika2 = rivit(i2) + "          "

                        If i2 < UBound(rivit) Then
                            Do While Not rivin_vika2.Contains("Danske-tili - Tiliotenumero") And
                                Not rivin_vika2.StartsWith("Danske Bank Oyj") And
                                Not rivit(i2 + 1).StartsWith("Rekisteröity") And
                                i2 < UBound(rivit) And
                                (rivin_vika2.Substring(2, 1) <> "." Or rivin_vika2.Substring(5, 1) <> ".")
                                i2 = i2 + 1
                                rivin_vika2 = rivit(i2) + "          "
                                If i2 >= UBound(rivit) Then Exit Do

                            Loop
                            i = i2 - 1

                        End If

                    End If
                End If

            End If

            ' A stop line that is a date line ending in an amount with two decimals is handled as
            ' a one-line transaction through Kasittele.
            If rivin_vika2.Trim.Length > 3 AndAlso rivin_vika2.Trim.Substring(rivin_vika2.Trim.Length - 3, 1) = "," And
                rivin_vika2.Substring(2, 1) = "." And rivin_vika2.Substring(5, 1) = "." Then

                i = i2
                tapahtumalkm = 1
                i2 = i2 + 1
                rivin_vika2 = rivit(i2) + "          "
                Lisa2 = True
                GoTo Kasittele
            Else

                ' Otherwise the next line is tried and Lisa2 is cleared.
                i = i + 1
                Lisa2 = False
            End If

        End While

    End Sub


End Class
