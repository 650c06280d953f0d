' Turns bank statement text pasted into txtLahdeAineisto into rows of the grid grd, with one
' method for each export layout. Each method splits the text on line feeds and then into fields,
' using semicolons, tabs, Chr(255) or spaces, and skips header lines with a date or digit test. It
' adds one ten-column row per transaction, filling voucher number, type, cost centre and the
' fourth leading column from the form's text boxes. A minus sign in the amount puts the account in
' txtTili into the second account column, and "????" goes into the first; otherwise the two swap.
' Methods that loop from UBound down to 0 add the rows in reverse file order.
Partial Public Class frmVerkkotiliote
    Inherits Form

    ''' <summary>
    ''' Reads whitespace-aligned lines whose first character is a digit, takes the date,
    ''' description, reference and amount from fields 0, 1, 3 and 4, and formats the amount.
    ''' </summary>
    Sub tulk_hand_yr_tapmaal()
        'Handelsbanken -tiliote kahtena tapahtumarivillinä? Näitähän esitettiin yksi tiliote, jossa oli neljä kahden tapahtumarivin tapausta..
        Dim aineistoina = txtLahdeAineisto.Text
        Dim erat = aineistoina.Split(vbLf)
        Dim paiva As String, kt1, kt2 As String
        Dim rtiedot As String()
        Dim selite As String, maararivi As String, rahamaara As String
        Dim tekstia As String
        For i = UBound(erat) To 0 Step -1
            Dim rivi = erat(i)
            If rivi.Length < 10 Then Continue For
            tekstia = rivi.Substring(0, 1)
            ' Val of a single non-digit character gives 0, so "A" is skipped, while the explicit
            ' "0" test keeps a line that starts with zero.
            If Val(tekstia) = 0 And tekstia <> "0" Then Continue For
            paiva = rivi
            'kaksi peräkkäistä välilyöntiä ja sarkain muutetaan erottimeksi Chr(255)
            paiva = fe_KorvaaMerkki(paiva, "  ", Chr(255))
            paiva = paiva.Replace(vbTab, Chr(255))
            rtiedot = paiva.Split(Chr(255))
            ' Field 4 holds the amount, so fewer than five fields means the line is not a
            ' transaction.
            If UBound(rtiedot) < 4 Then Continue For
            paiva = rtiedot(0)
            selite = rtiedot(1).Trim
            selite = selite.Replace("'", "")
            maararivi = rtiedot(3).Trim
            maararivi = maararivi.Replace("'", "")
            ' Any "-" in the amount field counts as outgoing money, whatever its position.
            If rtiedot(4).Contains("-") Then
                kt1 = "????"
                kt2 = txtTili.Text
            Else
                kt1 = txtTili.Text
                kt2 = "????"
            End If
            ' Both calls pass an empty replacement, for "-" and then ".", so "-1.234,50" is handed
            ' on as "1234,50" before fe_yleisVal parses it.
            rahamaara = fe_KorvaaMerkki(rtiedot(4), "-", "")
            rahamaara = fe_KorvaaMerkki(rahamaara, ".", "")
            rahamaara = rahamaara.Trim
            Dim arvo = fe_yleisVal(rahamaara)
            ' The pattern gives at least one integer digit and exactly two decimals, for example
            ' 0.5 becomes "0.50", with the separator taken from the current culture.
            rahamaara = arvo.ToString("###########0.00")
            rahamaara = Summana(rahamaara)
            ' Every method adds rows in this same column order; indexes 7 and 8 are the two
            ' account columns.
            grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
        Next

    End Sub
    Sub tulk_hand_hlo_tiedostoon()
        ' Shares the handling in tulk_hand_yr_tiedostoon.
        tulk_hand_yr_tiedostoon()
    End Sub
    ''' <summary>
    ''' Reads semicolon-separated, quoted fields in file order, with the date in field 0, a combined
    ''' payee text in field 2 and the amount in field 4.
    ''' </summary>
    Sub tulk_danske_taulukkoon_csv()
        Dim aineistoina = txtLahdeAineisto.Text
        Dim erat = aineistoina.Split(vbLf)
        Dim paiva As String, kt1, kt2 As String
        Dim rtiedot As String()
        Dim selite As String, maararivi As String, saajaMaksaja As String, rahamaara As String
        'aineiston rivien läpikäynti 
        Dim alku, pit As Integer
        Dim sna As String
        For i = 0 To UBound(erat)
            Dim rivi = erat(i)
            If rivi.Length <= 5 Then Continue For
            rtiedot = rivi.Split(";")
            ' Dropping the first and last character removes the quote wrapped around each field.
            paiva = rtiedot(0).Substring(1, rtiedot(0).Length - 2)
            ' Only dates shaped dd.mm.yyyy, with dots at index 2 and 5, pass; header lines fail
            ' here.
            If paiva.Substring(2, 1) <> "." Or paiva.Substring(5, 1) <> "." Then Continue For
            saajaMaksaja = rtiedot(2).Substring(1, rtiedot(2).Length - 2)
            selite = ""
            maararivi = ""
            alku = 0
            ' PadRight gives an empty payee field one blank, which ends the loop at once.
            sna = saajaMaksaja.PadRight(1).Substring(alku, 1)
            ' Leading digits of the payee text are collected as the reference: "123 Shop" gives
            ' reference "123", alku 3, and description "Shop" after trimming.
            Do While alku < saajaMaksaja.Length - 1 And (sna = "0" Or Val(sna) <> 0)
                maararivi &= sna
                alku += 1
                sna = saajaMaksaja.Substring(alku, 1)
            Loop
            If alku < saajaMaksaja.Length Then selite = saajaMaksaja.Substring(alku)
            selite = selite.Trim
            If selite.Length > 19 Then
                ' A trailing " FI" followed by 16 digits, the shape of a Finnish IBAN, is cut off
                ' the description.
                If vainNumerot(selite.Substring(selite.Length - 16, 16)) = selite.Substring(selite.Length - 16, 16) And
                selite.Substring(selite.Length - 19, 3) = " FI" Then
                    selite = selite.Substring(0, selite.Length - 19)
                    selite = selite.Trim
                End If
            End If
            ' InStr is 1-based, so pit - 1 is the 0-based start of "Maksajan": "Rent Maksajan x"
            ' gives pit 6, and "Rent " is trimmed to "Rent".
            pit = InStr(selite, "Maksajan")
            If pit > 0 Then
                selite = selite.Substring(0, pit - 1)
                selite = selite.Trim
            End If
            maararivi = maararivi.Trim
            ' The unquoted amount is passed on as text after the minus sign is handled, with no
            ' numeric formatting.
            rahamaara = rtiedot(4).Substring(1, rtiedot(4).Length - 2)
            If rahamaara.Contains("-") Then
                kt1 = "????"
                kt2 = txtTili.Text
            Else
                kt1 = txtTili.Text
                kt2 = "????"
            End If
            rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
            grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
        Next

    End Sub
    ''' <summary>
    ''' Reads quoted semicolon lines from last to first, taking date, description and amount from
    ''' fields 0, 1 and 2.
    ''' </summary>
    Sub tulk_danske_csv()
        'Suomen Danske -tiliote "suomalaiset" tapahtumat.csv-tallennusmuodossa Excel:issä 
        'niin saa muuutettua tuon tapahtumatiedoston toimivaksi.
        Dim aineistoina = txtLahdeAineisto.Text
        Dim erat = aineistoina.Split(vbLf)
        Dim paiva As String, kt1, kt2 As String
        Dim rtiedot As String()
        Dim selite As String, maararivi As String, rahamaara As String
        For i = UBound(erat) To 0 Step -1
            Dim rivi = erat(i)
            If rivi.Length > 5 Then
                rtiedot = rivi.Split(";")
                ' These are the two characters after the opening quote: "01 gives 1 and passes,
                ' while a quoted header word gives 0.
                Dim paivanAlku = rtiedot(0).Substring(1, 2)
                If Val(paivanAlku) = 0 Then Continue For 'ei siirretä otsakerivejä ja muita sekalaisia kirjoja
                paiva = rtiedot(0).Substring(1, rtiedot(0).Length - 2)
                selite = rtiedot(1).Substring(1, rtiedot(1).Length - 2)
                rahamaara = rtiedot(2).Substring(1, rtiedot(2).Length - 2)
                If rahamaara.Contains("-") Then
                    kt1 = "????"
                    kt2 = txtTili.Text
                Else
                    kt1 = txtTili.Text
                    kt2 = "????"
                End If
                rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
                grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads unquoted semicolon lines in file order, keeps those whose field 0 passes fe_isdate,
    ''' and splits field 2 on spaces: the first word becomes the reference and the rest the
    ''' description.
    ''' </summary>
    Sub tulk_danske_csv_tapa2()
        'Suomen Danske -tiliote "suomalaiset" tapahtumat.csv-tallennusmuodossa Excel:issä 
        'niin saa muuutettua tuon tapahtumatiedoston toimivaksi.
        Dim aineistoina = txtLahdeAineisto.Text
        Dim erat = aineistoina.Split(vbLf)
        Dim paiva As String, kt1, kt2 As String
        Dim rtiedot As String()
        Dim selite As String, maararivi As String, rahamaara As String
        For i = 0 To UBound(erat)
            Dim rivi = erat(i)
            If rivi.Length > 5 Then
                rtiedot = rivi.Split(";")
                If Not fe_isdate(rtiedot(0)) Then Continue For
                paiva = rtiedot(0)
                Dim selitekentta = rtiedot(2)
                Dim erat2 = selitekentta.Split(" ")
                maararivi = erat2(0)
                selite = ""
                If UBound(erat2) > 0 Then
                    For ii = 1 To UBound(erat2)
                        ' Short words are kept at once, so the Substring(2, 1) test below only
                        ' runs on words of three or more characters.
                        If erat2(ii).Length < 3 Then
                            selite &= erat2(ii) & " "
                        Else
                            ' Words starting with "FI" and a nonzero digit are left out: "FI12…"
                            ' is dropped, while "FINAL" (Val("N") = 0) and "FI0…" are kept.
                            If Not (erat2(ii).StartsWith("FI") And Val(erat2(ii).Substring(2, 1)) <> 0) Then
                                selite &= erat2(ii) & " "
                            End If
                        End If
                    Next
                    selite = selite.Trim
                End If
                rahamaara = rtiedot(4)
                If rahamaara.Contains("-") Then
                    kt1 = "????"
                    kt2 = txtTili.Text
                Else
                    kt1 = txtTili.Text
                    kt2 = "????"
                End If
                rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
                ' VB Format with two fixed decimals, so an amount of 5 becomes "5.00" in the
                ' culture's notation.
                rahamaara = Format(fe_yleisVal(rahamaara), "#########0.00")
                grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Reads comma-separated, quoted lines from last to first, turns a yyyy.mm.dd date into
    ''' dd.mm.yyyy, and puts the payee from field 3 in the reference column.
    ''' </summary>
    Sub tulk_nordea_csv()
        Dim aineistoina = txtLahdeAineisto.Text
        Dim erat = aineistoina.Split(vbLf)
        Dim paiva As String, kt1, kt2 As String
        Dim rtiedot As String()
        Dim selite As String, rahamaara As String, saajaMaksaja As String
        Dim vv, kk, pv As String
        Dim rarvot As String()
        For i = UBound(erat) To 0 Step -1
            Dim rivi = erat(i)
            'saadaan sarakkeet eroteltua ota kaikesta huipputuntumatta ja muutetaan välilyönti-erotueilla otetut tekstit 
            rivi = rivi.Replace(""",""", Chr(255))
            rivi = rivi.Replace("""", "")
            rtiedot = rivi.Split(Chr(255))
            ' Lines need at least seven fields, which drops blank lines and short header lines.
            If UBound(rtiedot) <= 5 Then Continue For
            ' A date field must contain a "2", and the split below then expects three
            ' dot-separated parts in year, month, day order.
            If rtiedot(1).Contains("2") = False Then Continue For
            rarvot = rtiedot(1).Split(".")
            vv = rarvot(0)
            kk = rarvot(1)
            pv = rarvot(2)
            paiva = pv & "." & kk & "." & vv
            selite = rtiedot(0)
            saajaMaksaja = rtiedot(3)
            rahamaara = rtiedot(4)
            If rahamaara.Contains("-") Then
                kt1 = "????"
                kt2 = txtTili.Text
            Else
                kt1 = txtTili.Text
                kt2 = "????"
            End If
            rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
            grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, saajaMaksaja, kt1, kt2, rahamaara)
        Next

    End Sub

    ''' <summary>
    ''' Reads tab-separated lines in file order, with a quoted date in field 0, the amount in field
    ''' 2, and the description and reference chosen by field count.
    ''' </summary>
    Sub tulk_kultalinkki_tab()
        'Kultalinkin tapahtumatiedostot, joita saa Kultalinkistä: Yrityksen nettipankkipalvelu
        Dim aineistoina = txtLahdeAineisto.Text
        Dim erat = aineistoina.Split(vbLf)
        Dim paiva As String, kt1, kt2 As String
        Dim rtiedot As String()
        Dim selite As String, maararivi As String, rahamaara As String
        For i = 0 To UBound(erat)
            Dim rivi = erat(i)
            ' Removing the carriage return keeps it out of the last field on CRLF text.
            rivi = rivi.Replace(vbCr, "")
            rtiedot = rivi.Split(vbTab)
            If UBound(rtiedot) < 2 Then Continue For
            paiva = rtiedot(0).Substring(1, rtiedot(0).Length - 2)
            rahamaara = rtiedot(2)
            selite = ""
            maararivi = ""
            ' With four or more fields, a non-blank field 3 is the description and field 1 the
            ' reference; a blank field 3 leaves the reference empty, and the fallback below takes
            ' field 1 as the description.
            If UBound(rtiedot) >= 3 Then
                If rtiedot(3).Trim <> "" Then
                    selite = rtiedot(3).Substring(1, rtiedot(3).Length - 2)
                    maararivi = rtiedot(1).Substring(1, rtiedot(1).Length - 2)
                End If
            Else
                ' With exactly three fields, field 1 supplies both description and reference.
                selite = rtiedot(1).Substring(1, rtiedot(1).Length - 2)
                maararivi = rtiedot(1).Substring(1, rtiedot(1).Length - 2)
            End If
            If selite = "" Then selite = rtiedot(1).Substring(1, rtiedot(1).Length - 2)
            If rahamaara.Contains("-") Then
                kt1 = "????"
                kt2 = txtTili.Text
            Else
                kt1 = txtTili.Text
                kt2 = "????"
            End If
            rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
            grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
        Next
    End Sub

    ''' <summary>
    ''' Reads quoted semicolon lines from last to first, skipping lines whose day digits do not
    ''' parse as nonzero.
    ''' </summary>
    Sub tulk_op_tapahtumat_csv()
        'Onnella-Pankin palvelussa Tapahtumat, joita voi tallentaa Csv-muodossa. 
        Dim aineistoina = txtLahdeAineisto.Text
        Dim erat = aineistoina.Split(vbLf)
        Dim paiva As String, kt1, kt2 As String
        Dim rtiedot As String()
        Dim selite As String, maararivi As String, rahamaara As String
        For i = UBound(erat) To 0 Step -1
            Dim rivi = erat(i)
            rivi = rivi.Replace(vbCr, "")
            If rivi.Length > 5 Then
                rtiedot = rivi.Split(";")
                Dim paivanAlku = rtiedot(0).Substring(1, 2)
                If Val(paivanAlku) = 0 Then Continue For 'ei siirretä otsakerivejä ja muita sekalaisia kirjoja
                paiva = rtiedot(0).Substring(1, rtiedot(0).Length - 2)
                selite = rtiedot(1).Substring(1, rtiedot(1).Length - 2)
                ' Substring(2, Length - 3) drops the first two characters and the closing one
                ' before ilmanEtunollia is applied.
                maararivi = ilmanEtunollia(rtiedot(3).Substring(2, rtiedot(3).Length - 3))
                rahamaara = rtiedot(4).Substring(1, rtiedot(4).Length - 2)
                If rahamaara.Contains("-") Then
                    kt1 = "????"
                    kt2 = txtTili.Text
                Else
                    kt1 = txtTili.Text
                    kt2 = "????"
                End If
                rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
                Dim arvo = fe_yleisVal(rahamaara)
                rahamaara = arvo.ToString("###########0.00")
                rahamaara = Summana(rahamaara)
                grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads semicolon lines in file order after removing all quotes, keeping rows whose field 0
    ''' passes yhteiset.fe_isdate.
    ''' </summary>
    Sub tulk_op_yr_tiliote_csv()
        'OP-Pohjola Email-tilinpäätökset Yrityksen nettipanoista csv-muodossa
        'Aineisto on siis käsittääkseni "OP:n pankkitaseen" muuttunut muoto.
        Dim aineistoina = txtLahdeAineisto.Text
        Dim erat = aineistoina.Split(vbLf)
        Dim paiva As String, kt1, kt2 As String
        Dim rtiedot As String()
        Dim selite As String, maararivi As String, rahamaara As String
        For i = 0 To UBound(erat)
            Dim rivi = erat(i)
            rivi = rivi.Replace("""", "")
            rtiedot = rivi.Split(";")
            If yhteiset.fe_isdate(rtiedot(0).Trim) = False Then Continue For
            paiva = rtiedot(0)
            rahamaara = rtiedot(2)
            ' The reference comes from the digits of field 7; if that is empty, field 8 trimmed is
            ' used, then field 9.
            maararivi = ilmanEtunollia(vainNumerot(rtiedot(7)))
            selite = rtiedot(5)
            If selite = "" Then selite = rtiedot(4)
            If maararivi = "" Then maararivi = rtiedot(8).Trim
            If maararivi = "" Then maararivi = rtiedot(9)
            If maararivi <> "" Then
                ' Runs of three spaces become one, and the result is cut to its first 30
                ' characters.
                maararivi = maararivi.Replace("   ", " ")
                If maararivi.Length > 30 Then maararivi = maararivi.Substring(0, 30)
            End If
            If rahamaara.Contains("-") Then
                kt1 = "????"
                kt2 = txtTili.Text
            Else
                kt1 = txtTili.Text
                kt2 = "????"
            End If
            rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
            ' "+" is removed as well; the side was already chosen by the "-" test above.
            rahamaara = fe_KorvaaMerkki(rahamaara, "+", "")
            Dim arvo = fe_yleisVal(rahamaara)
            rahamaara = arvo.ToString("###########0.00")
            rahamaara = Summana(rahamaara)
            grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
        Next
    End Sub

    ''' <summary>
    ''' Handles transactions that span several lines: a start line has a date in field 0 and a
    ''' nonzero amount in field 2, and field 4 of the following lines holds the description and
    ''' reference.
    ''' </summary>
    Sub tulk_op_yr_tiliote_csv_muoto2()
        'OP-Pohjola Email-tilinpäätökset Yrityksen nettipanoista csv-muodossa
        'Aineisto on siis käsittääkseni "OP:n pankkitaseen" muuttunut muoto.
        'vain korjaukset aiheutuit muutosten takia
        Dim aineistoina = txtLahdeAineisto.Text
        Dim paiva As String, kt1, kt2 As String
        Dim rahamaara As String
        aineistoina = aineistoina.Replace(vbCr, "")
        ' Collapses three line feeds into one, so two blank lines vanish while a single blank line
        ' stays: "a\n\n\nb" becomes "a\nb".
        aineistoina = aineistoina.Replace(vbLf & vbLf & vbLf, vbLf)
        Dim eratA = aineistoina.Split(vbLf)
        Dim i As Integer = 0
        Dim rivi_alku As String
        Dim rtiedot, erapuoliA, erapuoliB, erapuoliC As String()
        Dim tietolajiA, tietolajiB As String
        ' The last row tried as a start is the fourth from the end, so the reads at i + 1 to i + 3
        ' stay in range.
        Do While i < UBound(eratA) - 2
            rivi_alku = eratA(i)
            rivi_alku = rivi_alku.Replace("""", "")
            rtiedot = rivi_alku.Split(";")
' Control returns here until a start line is found or too few lines remain.
Sama_rivistö:
            ' OrElse parses the amount only for dated lines, and dated lines with a zero amount
            ' are skipped as well.
            If yhteiset.fe_isdate(rtiedot(0).Trim) = False OrElse fe_yleisVal(rtiedot(2)) = 0 Then
                i += 1
                ' Ends the whole import once i + 3 would pass the last line.
                If i > UBound(eratA) - 3 Then Exit Sub
                rivi_alku = eratA(i)
                rivi_alku = rivi_alku.Replace("""", "")
                rtiedot = rivi_alku.Split(";")
                GoTo Sama_rivistö
            End If
            'kun alkurivi on saatu niin selvitetään rivin tietorakenne
            Dim rtiedotA = eratA(i + 1)
            rtiedotA = rtiedotA.Replace("""", "")
            erapuoliA = rtiedotA.Split(";")
            Dim rtiedotB = eratA(i + 2)
            rtiedotB = rtiedotB.Replace("""", "")
            erapuoliB = rtiedotB.Split(";")
            Dim rtiedotC = eratA(i + 3)
            rtiedotC = rtiedotC.Replace("""", "")
            erapuoliC = rtiedotC.Split(";")
            'tapahtuman tiedot jakautuvat useammalle riville, ja siellä on muutama erilainen rakenne...
            paiva = rtiedot(0).Trim 'ensimmäisen rivin päivämäärä
            rahamaara = rtiedot(2) 'ensimmäisen rivin rahamäärä
            tietolajiA = erapuoliA(4)
            tietolajiB = erapuoliB(4)
            ' When the line after the description carries the label "Viesti:", the reference is
            ' taken one line further on.
            If tietolajiB = "Viesti:" Then tietolajiB = erapuoliC(4)
            If rahamaara.Contains("-") Then
                kt1 = "????"
                kt2 = txtTili.Text
            Else
                kt1 = txtTili.Text
                kt2 = "????"
            End If
            rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
            rahamaara = fe_KorvaaMerkki(rahamaara, "+", "")
            Dim arvo = fe_yleisVal(rahamaara)
            rahamaara = arvo.ToString("###########0.00")
            rahamaara = Summana(rahamaara)
            grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, tietolajiA, tietolajiB, kt1, kt2, rahamaara)
            ' The index moves only one line, so the continuation lines are tried as start lines
            ' next and rejected by the test at the label.
            i += 1
        Loop


    End Sub

    ''' <summary>
    ''' Groups lines into batches: a dated line with a non-empty field 1 adds a batch row booked
    ''' against txtTili, and the dated lines after it add item rows marked "****" with no own
    ''' account.
    ''' </summary>
    Sub tulk_op_yr_tiliote_csv_maksupalvelu()
        'Yrityksen nettipankkipalvelu: OP-Pohjola Email-tilinpäätökset
        'Aineisto on siis käsittääkseni "OP:n pankkitaseen" muuttunut muoto.
        Dim paiva As String, kt1, kt2 As String
        Dim selite As String, maararivi As String, rahamaara As String
        Dim rivit, rtiedot As String()
        ' Holds "nippu" after a batch row and "yksittäinen" after an item row, so only the first
        ' item after a batch header reaches the rewrite branch.
        Dim nippu As String = ""
        Dim aineistoina = txtLahdeAineisto.Text
        Dim rivi As String
        rivit = aineistoina.Split(vbLf)
        For ri = 0 To UBound(rivit)
            rivi = rivit(ri)
            rtiedot = rivi.Split(";")
            If fe_isdate(rtiedot(0).Trim) = False Then Continue For
            paiva = rtiedot(0)
            maararivi = rtiedot(1)
            If maararivi <> "" Then
                'tässä alkaa jokin nippu...
                nippu = "nippu"
                rahamaara = rtiedot(2)
                ' The batch row joins fields 3 and 4 as its description and leaves the reference
                ' blank.
                selite = rtiedot(3) & " " & rtiedot(4)
                maararivi = ""
                If rahamaara.Contains("-") Then
                    kt1 = "????"
                    kt2 = txtTili.Text
                Else
                    kt1 = txtTili.Text
                    kt2 = "????"
                End If
                rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
                Dim arvo = fe_yleisVal(rahamaara)
                rahamaara = arvo.ToString("###########0.00")
                rahamaara = Summana(rahamaara)
                grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
            ElseIf maararivi = "" And nippu = "nippu" Then
                'jatketaaan nipun läpikäyntiä
                If grd.Item(7, grd.Rows.Count - 1).Value = "????" Then grd.Item(7, grd.Rows.Count - 1).Value = "****"
                ' The batch row's "????" placeholders in columns 7 and 8 become "****", and
                ' control then continues into the item branch.
                If grd.Item(8, grd.Rows.Count - 1).Value = "????" Then grd.Item(8, grd.Rows.Count - 1).Value = "****"
                GoTo Yksittainen_Tosite
            Else
Yksittainen_Tosite:
                ' Changing the state here keeps later item lines from rewriting the batch row
                ' again.
                nippu = "yksittäinen"
                rahamaara = rtiedot(2)
                selite = rtiedot(5)
                maararivi = SisainenTrim(rtiedot(7))
                ' Item rows use "****" where other rows use the account: an amount of "-12,00"
                ' gives "????" and "****".
                If rahamaara.Contains("-") Then
                    kt1 = "????"
                    kt2 = "****"
                Else
                    kt1 = "****"
                    kt2 = "????"
                End If
                rahamaara = fe_KorvaaMerkki(rahamaara, "-", "")
                Dim arvo = fe_yleisVal(rahamaara)
                rahamaara = arvo.ToString("###########0.00")
                rahamaara = Summana(rahamaara)
                grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, maararivi, kt1, kt2, rahamaara)
            End If
        Next
    End Sub

End Class
