' Turns statement text pasted into txtLahdeAineisto into rows of grd, with one Sub for each
' statement layout. Each Sub splits the text at line feeds and finds transaction lines by their
' token or character patterns. For each transaction it adds one row built from the txtTosno,
' txtLaji, txtKustP and txtLsno values, a date that ends with the txtVuosi text, a receipt or
' description text, an amount, and the txtTili account placed on the debit or credit side by the
' amount's minus sign. The Subs only append to grd and share no state other than the form
' controls, so calling one twice adds the rows twice.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads one line per transaction. The outer loop stops before the last array element, so the
    ''' final line is never parsed as a transaction.
    ''' </summary>
    Sub tulk_spankki_lahitapiola_yr_tiliote_pdf()
        Dim LahdeAineisto As String = txtLahdeAineisto.Text

        Dim Rivit() As String = LahdeAineisto.Split(Chr(10))
        Dim Rivi As Long
        Dim iKredit, iDebet As String
        Dim Siirtopvm As String
        Dim Selite As String, Erapv As String, Summa As String

        Rivi = 0
        Do While Rivi < UBound(Rivit)
            Dim Palat() As String = Rivit(Rivi).Split(Chr(32))
            ' Lines of four or fewer space-separated tokens are skipped; both layouts below rely
            ' on index UBound-2 being at least 2.
            If UBound(Palat) > 3 Then
                ' First layout: token 1 is one of the markers A, AP, J or K, token 2 is the ddmm
                ' date, and the last token is a signed amount such as 1.234,50-.
                If ((Palat(1) = "A" Or Palat(1) = "AP") Or (Palat(1) = "J" Or Palat(1) = "K")) _
                    And (Palat(UBound(Palat)).Contains("+") Or Palat(UBound(Palat)).Contains("-")) Then
                    ' A token such as 0503 becomes 05.03. followed by the txtVuosi text; the token
                    ' must be at least four characters long.
                    Siirtopvm = Palat(2).Substring(0, 2) & "." & Palat(2).Substring(2, 2) & "." & txtVuosi.Text ' Siirtopvm
                    Selite = ""
                    ' The description is tokens 3 up to UBound-2, so the token just before the
                    ' amount is left out; with only five tokens the description stays empty.
                    If UBound(Palat) >= 5 Then
                        For t = 3 To UBound(Palat) - 2
                            Selite &= Palat(t) & " "
                        Next
                    End If
                    Selite = Selite.Trim  ' Tositeselite

                    Summa = Palat(UBound(Palat))    ' summa
                    ' The due date is not on the transaction line but on the line two below it.
                    Erapv = ilmanEtunollia(Rivit(Rivi + 2))   ' Eräpvm

                    ' The sign must be read before the characters are stripped below; a minus puts
                    ' the account on the credit side, and the other side gets the literal ????.
                    If Summa.Contains("-") Then
                        iKredit = txtTili.Text
                        iDebet = "????"
                    Else
                        iDebet = txtTili.Text
                        iKredit = "????"
                    End If
                    ' The three calls are given ".", "-" and "+" with an empty replacement, so
                    ' 1.234,50- is reduced to 1234,50 before Summana.
                    Summa = yhteiset.fe_KorvaaMerkki(Summa, ".", "")
                    Summa = yhteiset.fe_KorvaaMerkki(Summa, "-", "")
                    Summa = yhteiset.fe_KorvaaMerkki(Summa, "+", "")
                    Summa = yhteiset.Summana(Summa)
                    ' Column order is voucher number, date, type, cost centre, the txtLsno value,
                    ' description, due date, debit, credit, amount; the other Subs fill the same
                    ' ten columns.
                    grd.Rows.Add(txtTosno.Text, Siirtopvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, Erapv, iDebet, iKredit, Summa)
                ElseIf Palat(1).Length = 4 And vainNumerot(Palat(1)) = Palat(1) And (Palat(UBound(Palat)).Contains("+") Or Palat(UBound(Palat)).Contains("-")) Then
                    Siirtopvm = Palat(1).Substring(0, 2) & "." & Palat(1).Substring(2, 2) & "." & txtVuosi.Text ' Siirtopvm
                    Selite = ""
                    ' The outer check has already ensured at least five tokens, so this range
                    ' always contains token 2.
                    For t = 2 To UBound(Palat) - 2
                        Selite &= Palat(t) & " "
                    Next
                    Selite = Selite.Trim  ' Tositeselite

                    Summa = Palat(UBound(Palat))    ' summa
                    Erapv = ilmanEtunollia(Rivit(Rivi + 2))   ' Eräpvm

                    If Summa.Contains("-") Then
                        iKredit = txtTili.Text
                        iDebet = "????"
                    Else
                        iDebet = txtTili.Text
                        iKredit = "????"
                    End If
                    Summa = yhteiset.fe_KorvaaMerkki(Summa, ".", "")
                    Summa = yhteiset.fe_KorvaaMerkki(Summa, "-", "")
                    Summa = yhteiset.fe_KorvaaMerkki(Summa, "+", "")
                    Summa = yhteiset.Summana(Summa)
                    grd.Rows.Add(txtTosno.Text, Siirtopvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, Erapv, iDebet, iKredit, Summa)
                End If
            End If
            Rivi += 1
        Loop

    End Sub

    ''' <summary>
    ''' Handles a layout where transactions are numbered 1, 2, 3… and a date line sets the date for
    ''' the transactions that follow it.
    ''' </summary>
    Sub tulk_spankki_lahitapiola_yr_paivatyypin_tiliote_pdf()
        Dim LahdeAineisto As String = txtLahdeAineisto.Text

        Dim Rivit() As String = LahdeAineisto.Split(Chr(10))
        Dim Rivi As Integer = 0
        Dim iKredit, iDebet As String
        ' The next transaction number to look for. Because it only grows by one per match, a
        ' number missing from the text stops every later transaction from matching.
        Dim tnr As Integer = 1
        Dim tpvm As String = ""
        Do While Rivi < UBound(Rivit)
            Dim Palat() As String = Rivit(Rivi).Split(Chr(32))
            ' A line is taken as a date only when the next line is also a date, and that date
            ' holds for the following rows until the next such pair.
            If fe_isdate(Rivit(Rivi)) And fe_isdate(Rivit(Rivi + 1)) Then tpvm = Rivit(Rivi)
            ' Case 1: the line begins with the expected number and a space, and its second token
            ' is the amount.
            If Rivit(Rivi).StartsWith(tnr.ToString & " ") Then
                Dim Tosite As String = Rivit(Rivi - 2).Trim
                ' The receipt line is normally two lines above; if its first three characters do
                ' not read as a number from 700 to 799, the line three above is used, because line
                ' breaks can move it.
                If Val(Tosite.Substring(0, 3)) >= 700 And Val(Tosite.Substring(0, 3)) < 800 Then
                Else
                    ' ei sattunut rivinvaihtojen takia näin alkavalle riville
                    Tosite = Rivit(Rivi - 3).Trim
                End If
                Dim Selite As String = Rivit(Rivi - 1).Trim
                ' A receipt of at least three slash-separated parts, whose first part begins with
                ' a number from 700 to 799 and whose second part is not empty, gives the receipt
                ' from part 2 and the description from part 3, replacing the line above.
                Dim Osat() As String = Tosite.Split("/")
                If UBound(Osat) > 1 Then
                    If Val(Osat(0).Substring(0, 3)) >= 700 And Val(Osat(0).Substring(0, 3)) < 800 And Osat(1).Length > 0 Then
                        Tosite = Osat(1).Trim
                        Selite = Osat(2).Trim
                    End If
                End If
                Dim Summa As String = Palat(1)
                If Summa.Contains("-") Then
                    iKredit = txtTili.Text
                    iDebet = "????"
                Else
                    iDebet = txtTili.Text
                    iKredit = "????"
                End If
                ' Only minus signs are stripped here; dots, plus signs and commas stay as printed,
                ' and Summana is not called.
                Summa = yhteiset.fe_KorvaaMerkki(Summa, "-", "")
                ' The receipt and description go into the columns that hold the description and
                ' due date in the first Sub.
                grd.Rows.Add(txtTosno.Text, tpvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Tosite, Selite, iDebet, iKredit, Summa)
                tnr += 1
            Else
                If UBound(Palat) >= 1 Then
                    ' Case 2: the number comes at the end of the line, just before the amount, and
                    ' the amount must be nonzero according to fe_yleisVal.
                    If Not fe_yleisVal(Palat(UBound(Palat))) = 0 And Palat(UBound(Palat) - 1) = tnr.ToString Then
                        Dim Tosite As String = ""
                        ' Every token before the number and the amount is joined back into the
                        ' receipt text.
                        For t = 0 To UBound(Palat) - 2
                            Tosite = Tosite & Palat(t) & " "
                        Next
                        Tosite = Tosite.Trim
                        ' Same 700–799 test as above; when it fails, the receipt comes from the
                        ' line three above.
                        If Val(Tosite.Substring(0, 3)) >= 700 And Val(Tosite.Substring(0, 3)) < 800 Then
                        Else
                            ' ei sattunut rivinvaihtojen takia näin alkavalle riville
                            Tosite = Rivit(Rivi - 3).Trim
                        End If
                        ' The description stays empty unless the slash split below provides one.
                        Dim Selite As String = ""
                        Dim Osat() As String = Tosite.Split("/")
                        If UBound(Osat) > 1 Then
                            If Val(Osat(0).Substring(0, 3)) >= 700 And Val(Osat(0).Substring(0, 3)) < 800 And Osat(1).Length > 0 Then
                                Tosite = Osat(1).Trim
                                Selite = Osat(2).Trim
                            End If
                        End If
                        Dim Summa As String = Palat(UBound(Palat))
                        If Summa.Contains("-") Then
                            iKredit = txtTili.Text
                            iDebet = "????"
                        Else
                            iDebet = txtTili.Text
                            iKredit = "????"
                        End If
                        Summa = yhteiset.fe_KorvaaMerkki(Summa, "-", "")
                        grd.Rows.Add(txtTosno.Text, tpvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Tosite, Selite, iDebet, iKredit, Summa)
                        tnr += 1
                    End If
                End If
            End If

            Rivi += 1
        Loop

    End Sub

    ''' <summary>
    ''' Parses a statement in two variants, chosen by the English heading test below; each
    ''' transaction begins with a line starting with a dd.mm. date and runs over several following
    ''' lines.
    ''' </summary>
    Sub tulk_danske_pdf()
        Dim Rivi As Long
        Dim iKredit, iDebet As String
        Dim Pvm As String
        Dim Rivit() As String
        Dim Tosite As String
        Dim Selite As String = ""
        Dim rivimaara As Integer
        '
        Dim LahdeAineisto As String = txtLahdeAineisto.Text

        Rivit = LahdeAineisto.Split(Chr(10))
        ' Tililla stays True unless the English heading appears anywhere before the last line.
        Dim Tililla As Boolean = True
        Rivi = 0
        Do While Rivi < UBound(Rivit)
            If Rivit(Rivi).Contains("Financial account - Statement of Account") Then
                Tililla = False
                Exit Do
            End If
            Rivi += 1
        Loop
        ' PDF to Text-konversiossa tulee finlandiaa -merkkien tilalle pieniä miinusmerkkejä
        ' vaikka niitäkään ei ole taulukon takaraunissa.
        If Not Tililla Then
            Rivi = 0
            Do While Rivi < UBound(Rivit)
                ' In the English variant a leading "- " is removed from every line so that date
                ' lines begin with the date itself.
                If Rivit(Rivi).StartsWith("- ") Then
                    Rivit(Rivi) = Rivit(Rivi).Substring(2)
                End If
                Rivi += 1
            Loop
        End If

        ' Pitää erottaa alustava nollarivi, joka ei ole varsinainen saldorivi!
        Rivi = 0
        Dim RS As String
        Do While Rivi < UBound(Rivit)
            ' The padding keeps the fixed-position Substring checks in range for short lines;
            ' seven spaces cover index 6.
            RS = yhteiset.ilmanRivinvaihtoja(Rivit(Rivi)) & "       "
            If Tililla Then
                ' Skips ahead to a start line of the form dd.mm. followed by a space. The English
                ' variant below also accepts dd.mm followed by a space.
                Do Until Rivi >= UBound(Rivit) Or (RS.Substring(2, 1) = "." And RS.Substring(5, 1) = "." And RS.Substring(6, 1) = " ")
                    Rivi += 1
                    RS = yhteiset.ilmanRivinvaihtoja(Rivit(Rivi)) & "       "
                Loop
            Else
                ' Here the padding is six spaces, because only indexes up to 5 are checked.
                Do Until Rivi >= UBound(Rivit) Or (RS.Substring(2, 1) = "." And (RS.Substring(5, 1) = "." Or RS.Substring(5, 1) = " "))
                    Rivi += 1
                    RS = yhteiset.ilmanRivinvaihtoja(Rivit(Rivi)) & "      "
                Loop
            End If
            ' Katsotaan onko kyseinen rivi aito muooton (rivivälityksen jälkeen)

            If Rivi = UBound(Rivit) Then
                ' Tämä oli viimeinen rivi, ei tulkita
                Exit Sub
            End If
            Dim RSS As String
            ' Searches for the end of the current transaction block, beginning at the line after
            ' the start line.
            Dim kolmasrivi As Integer = Rivi + 1
            If kolmasrivi >= UBound(Rivit) Then
                ' When the start line is the second last line, the block is counted as that line
                ' plus the last line, giving 2.
                rivimaara = UBound(Rivit) - Rivi + 1
            Else
                If Tililla Then
                    RSS = yhteiset.ilmanRivinvaihtoja(Rivit(kolmasrivi)) & "              "
                    ' The block ends at a "0" line, a deposits total line, the next transaction
                    ' start, or the last line. The 14-space padding keeps Substring(0, 14) in range.
                    Do Until kolmasrivi >= UBound(Rivit) Or RSS = "0              " Or RSS = Chr(9) & "0              " Or RSS.Substring(0, 14) = "Panot yhteensä" Or RSS.Substring(0, 14) = "Total Deposits" Or (RSS.Substring(2, 1) = "." And RSS.Substring(5, 1) = "." And RSS.Substring(6, 1) = " ")
                        kolmasrivi += 1
                        RSS = yhteiset.ilmanRivinvaihtoja(Rivit(kolmasrivi)) & "              "
                    Loop
                Else
                    RSS = yhteiset.ilmanRivinvaihtoja(Rivit(kolmasrivi)) & "              "
                    Do Until kolmasrivi >= UBound(Rivit) Or RSS = "0              " Or RSS = Chr(9) & "0              " Or RSS.Substring(0, 14) = "Panot yhteensä" Or RSS.Substring(0, 14) = "Total Deposits" Or (RSS.Substring(2, 1) = "." And (RSS.Substring(5, 1) = "." Or RSS.Substring(5, 1) = " "))
                        kolmasrivi += 1
                        RSS = yhteiset.ilmanRivinvaihtoja(Rivit(kolmasrivi)) & "              "
                    Loop
                End If
                rivimaara = kolmasrivi - Rivi
                If kolmasrivi = UBound(Rivit) Then rivimaara += 1
            End If
            RS = RS.Trim
            ' The first five characters are the dd.mm part, so this yields dd.mm. followed by the
            ' year.
            Pvm = RS.Substring(0, 5) & "." & txtVuosi.Text
            Dim TositeSiistitty As String = RS
            ' Text from the payment-date label onwards, in Finnish or English, is cut off so the
            ' amount becomes the last token of the line.
            Dim Kohta As Integer = fe_cposr(RS, "Maksupäivä")
            If Kohta > 0 Then TositeSiistitty = RS.Substring(0, Kohta - 1).Trim
            Kohta = fe_cposr(RS, "Payment Date")
            If Kohta > 0 Then TositeSiistitty = RS.Substring(0, Kohta - 1).Trim
            ' Drops the character before the last one, so a line ending in 12,50 + becomes 12,50+
            ' and the sign joins the amount token.
            TositeSiistitty = TositeSiistitty.Substring(0, TositeSiistitty.Length - 2) & TositeSiistitty.Substring(TositeSiistitty.Length - 1, 1)
            Dim Apu As String = ""
            Dim Paikka As Integer = TositeSiistitty.Length - 1
            ' Collects characters backwards until a space is found, which yields the last token of
            ' the line.
            Do While Paikka >= 0 And TositeSiistitty.Substring(Paikka, 1) <> " "
                Apu = TositeSiistitty.Substring(Paikka, 1) & Apu
                Paikka -= 1
            Loop
            TositeSiistitty = Apu
            ' SummaSana holds the amount token, and its length is used below to cut the amount
            ' off the end of the line.
            Dim SummaSana As String = Apu

            ' A minus anywhere in the token puts the account on the credit side.
            If TositeSiistitty.Contains("-") Then
                iKredit = txtTili.Text
                iDebet = "????"
            Else
                iDebet = txtTili.Text
                iKredit = "????"
            End If
            TositeSiistitty = yhteiset.fe_KorvaaMerkki(TositeSiistitty, "-", "")
            TositeSiistitty = yhteiset.fe_KorvaaMerkki(TositeSiistitty, "+", "")
            ' Removing both kinds of separators and then putting a comma before the last two
            ' digits makes both number styles alike: 1.234,50 and 1,234.50 both become 1234,50.
            TositeSiistitty = TositeSiistitty.Replace(",", "")
            TositeSiistitty = TositeSiistitty.Replace(".", "")
            TositeSiistitty = TositeSiistitty.Replace(" ", "")
            TositeSiistitty = TositeSiistitty.Substring(0, TositeSiistitty.Length - 2) & "," & TositeSiistitty.Substring(TositeSiistitty.Length - 2, 2)
            TositeSiistitty = yhteiset.Summana(TositeSiistitty)


            If Not Tililla Then
                ' The English variant finds the receipt and description at fixed offsets that
                ' depend on how many lines the block has.
                If rivimaara = 10 Then
                    Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 3))
                    Selite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                ElseIf rivimaara = 11 Then
                    Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                    Selite = ilmanRivinvaihtoja(Rivit(Rivi + 6))
                ElseIf rivimaara = 7 Then
                    Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                    Selite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                ElseIf rivimaara = 3 Or rivimaara = 4 Then
                    ' In short blocks the receipt is on the start line from character 16 and is
                    ' cut before the first digit from 1 to 9; a 0 does not end it, because Val of
                    ' 0 is not above zero.
                    Tosite = ilmanRivinvaihtoja(Rivit(Rivi)).Substring(16)
                    Selite = ilmanRivinvaihtoja(Rivit(Rivi + 1))
                    For t = 0 To Tosite.Length - 1
                        If Val(Tosite.Substring(t, 1)) > 0 Then
                            Tosite = Tosite.Substring(0, t)
                            Exit For
                        End If
                    Next
                ElseIf rivimaara > 15 Then
                    ' Blocks longer than 15 lines get four spaces as receipt and description.
                    Tosite = "    "
                    Selite = "    "
                ElseIf Not rivimaara = 3 Then
                    Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 3))
                    Selite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                Else
                    Tosite = RS.Substring(18, RS.Length - 18 - SummaSana.Length - 1).Trim
                    Dim ValiKohta As Integer = fe_cposr(Tosite, " ")
                    Tosite = Tosite.Substring(0, ValiKohta).Trim
                    Selite = ""
                End If
                ' Padding keeps the Substring(2) call below in range for a receipt shorter than
                ' three characters.
                If Tosite.Length < 3 Then Tosite &= "   "
                ' And binds tighter than Or, so the test means an FI or SE prefix followed only by
                ' digits, or any text starting with REF:. Such a value is moved aside by reading
                ' the lines one lower.
                If (Tosite.StartsWith("FI") Or Tosite.StartsWith("SE")) And fe_vainNumeroita(SisainenTrim(Tosite.Substring(2))) Or Tosite.StartsWith("REF:") Then
                    If rivimaara = 10 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                    ElseIf rivimaara = 11 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 6))

                    ElseIf rivimaara = 7 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                    ElseIf rivimaara = 3 Or rivimaara = 4 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi)).Substring(16)
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 1))
                        For t = 0 To Tosite.Length - 1
                            If Val(Tosite.Substring(t, 1)) > 0 Then
                                Tosite = Tosite.Substring(0, t)
                                Exit For
                            End If
                        Next
                    ElseIf rivimaara > 15 Then
                        Tosite = "    "
                        Selite = ""
                    ElseIf Not rivimaara = 3 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                    Else
                        Tosite = RS.Substring(18, Rivit(Rivi + 1).Length - 18 - SummaSana.Length - 1).Trim
                        Selite = ""
                        Dim ValiKohta As Integer = fe_cposr(Tosite, " ")
                        Tosite = Tosite.Substring(0, ValiKohta).Trim
                    End If
                End If
                ' The same test runs again after the shift, so a block whose next line also
                ' matches moves down once more.
                If (Tosite.StartsWith("FI") Or Tosite.StartsWith("SE")) And fe_vainNumeroita(SisainenTrim(Tosite.Substring(2))) Or Tosite.StartsWith("REF:") Then
                    If rivimaara = 10 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                    ElseIf rivimaara = 3 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi)).Substring(12)
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 1))
                    ElseIf rivimaara > 15 Then
                        Tosite = "    "
                        Selite = ""
                    ElseIf Not rivimaara = 3 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                    Else
                        Tosite = RS.Substring(18, Rivit(Rivi + 1).Length - 18 - SummaSana.Length - 1).Trim
                        Dim ValiKohta As Integer = fe_cposr(Tosite, " ")
                        Tosite = Tosite.Substring(0, ValiKohta).Trim
                        Selite = ""
                    End If
                End If
            Else
                If Not rivimaara = 3 Then
                    Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 3))
                    Selite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                Else
                    ' For a three-line block the receipt is cut out of the start line between
                    ' character 18 and the amount token plus its leading space, and is then cut
                    ' again at the position fe_cposr returns for a space.
                    Tosite = RS.Substring(18, RS.Length - 18 - SummaSana.Length - 1).Trim
                    Dim ValiKohta As Integer = fe_cposr(Tosite, " ")
                    Tosite = Tosite.Substring(0, ValiKohta).Trim
                    Selite = ""
                End If

                ' Only an FI prefix followed by digits moves the receipt and description one line
                ' down here; SE and REF: are not tested in this variant.
                If Tosite.StartsWith("FI") AndAlso fe_vainNumeroita(SisainenTrim(Tosite.Substring(2))) Then
                    If Not rivimaara = 3 Then
                        Tosite = ilmanRivinvaihtoja(Rivit(Rivi + 4))
                        Selite = ilmanRivinvaihtoja(Rivit(Rivi + 5))
                    Else
                        Tosite = RS.Substring(18, RS.Length - 18 - SummaSana.Length - 1).Trim
                        Selite = ""
                        Dim ValiKohta As Integer = fe_cposr(Tosite, " ")
                        Tosite = Tosite.Substring(0, ValiKohta).Trim
                    End If
                End If
            End If
            ' The six-character viite prefix is removed from the description in any letter case.
            If Selite.ToLower.StartsWith("viite ") Then Selite = Selite.Substring(6)

            grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Tosite, Selite, iDebet, iKredit, TositeSiistitty)
            ' Moving past the start line lets the skip loop at the top find the next dd.mm start
            ' line.
            Rivi += 1
        Loop

    End Sub

End Class
