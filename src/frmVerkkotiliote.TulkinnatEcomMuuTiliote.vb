' Turns text pasted into txtLahdeAineisto into rows of the grd grid, with one parser per source
' layout: a purchase journal, a sales invoice journal and two variants of a bank statement export.
' Each parser splits the text into lines, picks out the lines its layout marks as entries, and
' reads dates, document numbers, amounts and accounts from fixed positions or tab fields. In most
' rows the sign of the source amount decides which of two account columns each account goes in.
' The parsers share the grid and form boxes such as txtTosno, and the two statement parsers end
' with a pass that strips label prefixes from cells they filled.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    Sub tulk_ecom_ostopaivakirja()
        ' Ecom ostopäiväkirja -verkkolaskujen tuonti

        Dim i As Integer

        Dim riv = txtLahdeAineisto.Text
        ' Line breaks are normalised to LF before splitting. A single Replace of double LFs
        ' shortens runs of blank lines but may leave some, and the length test below drops those
        ' rows. Tabs become ';', so they count as ordinary characters in the fixed positions read
        ' later.
        riv = riv.Replace(vbCr, vbLf)
        riv = riv.Replace(vbLf & vbLf, vbLf)
        riv = riv.Replace(vbTab, ";")

        Dim rivit() As String = riv.Split(vbLf)

        For KI = 0 To UBound(rivit)

            Dim s = rivit(KI)


            ' Only lines longer than 20 characters after trimming are examined. An entry line
            ' starts with a four-character invoice number with no spaces, then a space at index 4,
            ' with the date beginning at index 5.
            If Len(Trim(s)) > 20 Then

                ' numeroitu vain laskunpäivät
                If s.Substring(4, 1) = " " And Len(Trim(s.Substring(0, 4))) = 4 Then


                    Dim laskunro = s.Substring(0, 4)

                    Dim laspvm = s.Substring(5, 10)
                    ' The date is taken as ten characters from index 5 and cut to end four
                    ' characters past the dot position returned by fe_cposr. When that position is
                    ' the 1-based index of the last dot, a short date written d.m.yyyy ends right
                    ' after its year.
                    i = fe_cposr(laspvm, ".")
                    laspvm = laspvm.Substring(0, i + 4)

                    ' Under the same reading of fe_cposr, i + 9 skips the year and one separator,
                    ' so selite runs from there to the line end and still holds the amount and
                    ' account at its tail.
                    Dim selite = s.Substring(i + 5 + 4, Len(s) - (i + 5 + 4))
                    i = fe_cposr(s, ")")

                    ' The amount text is everything after the ')' position that fe_cposr reports
                    ' on the whole line.
                    Dim summaa = s.Substring(i + 1, Len(s) - i - 1)


                    Dim tiliakohden As String
                    Dim otsikko2 As String

                    ' InStr gives the 1-based start of the first occurrence of the amount inside
                    ' selite, so Substring(i + Len(summaa) - 1, 6) reads the six characters just
                    ' after it; they are trimmed and the first four are kept. Example: in selite
                    ' 'Paper 12,50 e 4010 x' with summaa '12,50 e', i is 7, the read starts at
                    ' index 13, and ' 4010 ' gives '4010'.
                    i = InStr(selite, summaa)
                    Dim tiliarvio = selite.Substring(i + Len(summaa) - 1, 6) ' pidempi, tulkitaan enintään 6 merkkiä
                    tiliarvio = Trim(tiliarvio)
                    tiliarvio = tiliarvio.Substring(0, 4)

                    ' selite keeps only the i - 1 characters before the amount: 6 in the example,
                    ' 'Paper '.
                    selite = selite.Substring(0, i - 1)

                    ' The last two characters are dropped before SisainenTrim, so '12,50 e'
                    ' becomes '12,50'. fe_yleisVal must read the rest as a number, and its sign
                    ' chooses the branch below.
                    Dim summa As String = summaa.Substring(0, Len(summaa) - 2)
                    summa = SisainenTrim(summa)

                    ' Clearing summaa leaves the grid's seventh column empty.
                    summaa = ""

                    Dim etmp2 As String
                    ' A negative total is treated as a credit note. The guessed account moves to
                    ' the ninth column, and the payables account box takes the eighth ('****' when
                    ' the box is empty). The amount is written positive with two decimals, using
                    ' the current culture's decimal separator, so -12,5 becomes 12,50 or 12.50.
                    If fe_yleisVal(summa) < 0 Then  ' hyvitys
                        etmp2 = tiliarvio
                        If txtOstovelkatili.Text <> "" Then
                            tiliarvio = txtOstovelkatili.Text
                        Else
                            tiliarvio = "****"
                        End If

                        summa = Math.Abs(fe_yleisVal(summa)).ToString("###########0.00")
                    Else

                        ' For a positive total, the guessed account stays in the eighth column and
                        ' the payables account, or '****', goes in the ninth. The amount text
                        ' keeps the form left by SisainenTrim.
                        If txtOstovelkatili.Text <> "" Then  ' saamiset vertailevaan tilinumeroon
                            etmp2 = txtOstovelkatili.Text
                        Else
                            etmp2 = "****"
                        End If

                    End If


                    ' Row layout: voucher box, date, two fields this method does not set, invoice
                    ' number, description, empty amount text, the two accounts and the amount.
                    grd.Rows.Add(txtTosno.Text, laspvm, tiliakohden, otsikko2, laskunro, selite, summaa, tiliarvio, etmp2, summa)

                End If
            End If

        Next

    End Sub


    Sub tulk_ecom_laskutuspvk()
        ' Ecom Laskutuspäiväkirja -verkkolaskujen tuonti


        Dim keikkafonix As Double

        Dim riv = txtLahdeAineisto.Text


        riv = riv.Replace(vbCr, vbLf)

        riv = riv.Replace(vbLf & vbLf, vbLf)
        ' The same normalisation is used as in the purchase journal parser, including tabs turned
        ' into ';'.
        riv = riv.Replace(vbTab, ";")

        Dim rivit() As String = riv.Split(vbLf)
        keikkafonix = 0

        Dim i As Integer


        Dim tunnistus As String
        Dim apvm As String
        Dim laskunumero As String
        Dim ekaSana As String
        Dim verollinen As String
        Dim verollinensumma As String
        Dim verollinentili As String
        Dim verovahennyskelpoinenProsT As String
        Dim apu As String
        Dim verollinenyht As Double
        Dim laskupvm As String
        Dim Arvioid As String

        ' verollinenyht accumulates the taxable amounts of all accepted rows for the total label
        ' written after the loop.
        verollinenyht = 0
        Dim verollinenvat As Double

        For KI = 0 To UBound(rivit)
            Dim s = rivit(KI)
            Dim marvioid As String
            Dim tositetunniste As String

            Dim onLaskurivi As Boolean = True

            marvioid = ""

            ' The first two space-separated words are read; the second must be the invoice date
            ' for the line to count.
            ekaSana = fe_etsiSana(s, 1, " ")
            laskupvm = fe_etsiSana(s, 2, " ")

            ' A second word longer than 11 characters is a date with more text attached. It is cut
            ' to end four characters past the dot position from fe_cposr, but only when that
            ' position is above zero.
            If Len(laskupvm) > 11 Then
                i = fe_cposr(laskupvm, ".")
                marvioid = laskupvm.Substring(i + 3, Len(laskupvm) - i - 4)
                If i > 0 Then laskupvm = laskupvm.Substring(0, i + 4) 'ainutkertainen summa pois  !!! 6 merkit blokki
            End If

            ' A line is an invoice row only if all of these hold: the date has a dot,
            ' onkoPaivamaaraMuotoa accepts it, and the line is longer than 10 characters and ends
            ' with ' e'. Any failed test leaves onLaskurivi False, and the line adds nothing.
            If InStr(laskupvm, ".") = 0 Then onLaskurivi = False

            If onkoPaivamaaraMuotoa(laskupvm) = False Then onLaskurivi = False

            If Len(s) > 10 Then
                If s.Substring(Len(s) - 2, 2) <> " e" Then
                    onLaskurivi = False
                End If
            Else
                onLaskurivi = False
            End If

            If onLaskurivi = True Then
                apu = s

                ' InStr is 1-based, so Substring(i) starts just past the space, and Trim removes
                ' any extra spaces. Two rounds drop the first two words, leaving for example
                ' 'Paper 57,56 e' from '0012 d.m.yyyy Paper 57,56 e'.
                i = InStr(apu, " ")
                apu = Trim(apu.Substring(i))
                i = InStr(apu, " ")
                apu = Trim(apu.Substring(i))

                ' ecom3summaapois then removes the amount and everything after it, leaving the
                ' description.
                apu = ecom3summaapois(apu)
                ' The document identifier is the first word of the next line, or of the line four
                ' below when that word is not four characters long.
                tositetunniste = fe_etsiSana(rivit(KI + 1), 1, " ")
                If Len(tositetunniste) <> 4 Then
                    tositetunniste = fe_etsiSana(rivit(KI + 4), 1, " ")
                End If

                ' The taxable amount is read with fe_etsiSanaOik using 'e' as the separator, then
                ' converted by fe_yleisVal. verollinensumma is a String, so the number is stored
                ' as text and converted again when added to the total.
                verollinen = fe_etsiSanaOik(s, 2, "e")
                verollinen = Trim(verollinen)

                verollinensumma = fe_yleisVal(verollinen)
                verollinenyht = verollinenyht + verollinensumma
                ' The receivables account box is used when it is not blank after trimming;
                ' otherwise '****' is written.
                If Trim(txtMyyntisaamistili.Text) <> "" Then
                    verollinentili = txtMyyntisaamistili.Text
                Else
                    verollinentili = "****"
                End If

                ' Row layout: voucher box, date, tunnistus and laskunumero (neither set in this
                ' method), first word, description, apvm, receivables account, document identifier
                ' and amount.
                grd.Rows.Add(txtTosno.Text, laskupvm, tunnistus, laskunumero, ekaSana, apu, apvm, verollinentili, tositetunniste, verollinensumma)

            End If
        Next

        ' In this custom format the spaces are copied as literal characters, and the decimal
        ' separator follows the current culture.
        lblPanotYht.Text = "Verollinen yhteensä     " + verollinenyht.ToString("### ### ##0.00") + " e"
    End Sub
    ''' <summary>
    ''' Scans from the last character backwards, counting every 'e', including letters inside words.
    ''' After the third, it continues over digits, commas and spaces and stops at the first other
    ''' character; the result keeps the text up to and including that character. Example: 'Foo 12,50
    ''' e x e y e' counts e at 19, 15 and 11, walks back over ' 12,50 ', stops at 'o' at 3 and
    ''' returns 'Foo'. With fewer than three e's the loop runs out, i ends at 0 and the result is
    ''' empty.
    ''' </summary>
    Function ecom3summaapois(rivi As String)


        'Ecom-laskutuspäiväkirjaversion 3.13 tulkkitoimminto:

        'Verollinen yhteenssä summan perässä on kolme kohtaa " e", joista Ecom tunnistaa verollisen summan kopintatilille.
        'Näiden perässä tulee verollisen summan verokoodi (muiden kuin S-verokoodien perässä prosentti-osuus),verokoodin perässä kaksi välilyöntiä.
        'Käänteisverovelvollisuuden perässä seuraava kolmen kirjaimen koodi(EU, EY, V03, V13).
        'Kassaperusteisuuden perässä merkin "1".Nämä informaatiot EIVÄT ole haluttuja. Kaikkea yllämainittua summaa seuraavaa tulee
        '"pilkkoa" aina ensimmäiseen välilyöntiin asti.

        'Esim.Vanha rivi oli:

        '		4.1.2010	1 394,69 e 22% V13 1	9842

        '		Tästä poistettava:

        '		" e 22% V13 1"

        '		Esim.Vanha rivi oli:

        '		4.1.2010	57,56 e Veronvähennyskelpoinen 9850

        '		Tästä poistettava:

        '		" e Veronvähennyskelpoinen"


        Dim Laskuri As Integer = 0
        Dim i As Integer = 0
        For i = Len(rivi) To 1 Step -1


            ' The digit test runs before the 'e' test, so an 'e' met after the third count ends
            ' the scan like any other letter.
            If Laskuri = 3 Then

                If InStr("1234567890, ", rivi.Substring(i - 1, 1)) = 0 Then
                    GoTo Seuraava
                End If
            End If


            If rivi.Substring(i - 1, 1) = "e" Then
                Laskuri = Laskuri + 1
            End If

        Next i
Seuraava:

        ' i is a 1-based position here, so Substring(0, i) includes the character that stopped the
        ' scan.
        ecom3summaapois = rivi.Substring(0, i)
    End Function

    Sub tulk_muu_tiliote()
        ' Excel muoto, 
        'No ' Kirjausrivi Kohdistustili Kirjauspäivä Tosit. Kirjauselt. Viite Heng.organis. Maksaja Saaja 
        'Val Summa eur Tapahtumalaji Numero Eräpäivä Status Määräpäivä Kortinnumero Palkkavuosi/-kuukausi, kuittois listasummatunnus Alkuperäinen summa Lomake 
        'Valuuttakoodi Arvopäivä Reskontratositenumero 


        Dim i, no As Integer

        Dim reskontratositenumero As String
        Dim apvm As String
        Dim riv = txtLahdeAineisto.Text
        riv = riv.Replace(vbCr, vbLf)
        riv = riv.Replace(vbLf & vbLf, vbLf)
        ' Tabs are kept in this parser because fields are split on them.
        Dim rivit() As String = riv.Split(vbLf)
        Dim s As String
        Dim Nimike, Nimi As String
        Dim Summa, valuutta As Double
        Dim alkuperainensummaa As String
        Dim kirjaustili, kohdistusti As String
        Dim kohdist As Integer
        ' Any line containing ' No ' is cut to start at 'No'. InStr gives the 1-based position of
        ' the space, which as a 0-based index points at the 'N', so posting lines can then be
        ' recognised by StartsWith("No ").
        For i = 0 To UBound(rivit)
            kohdist = InStr(rivit(i), " No ")
            If kohdist > 0 Then
                rivit(i) = rivit(i).Substring(kohdist)
            End If
        Next

        i = 0
        Do While (i <= UBound(rivit))
            ' A line with an apostrophe that does not start with 'No ' opens an entry. Its fields
            ' are the tab-separated text after the first apostrophe, and at least five are needed.
            no = InStr(rivit(i), "'")
            If no > 0 And rivit(i).StartsWith("No ") = False Then ' ykkörivi erotettu tabilla
                s = rivit(i).Substring(no)
                Dim kentat() As String = s.Split(vbTab)
                If UBound(kentat) >= 4 Then

                    apvm = kentat(0)


                    ' The date is the first two characters of field 0, a dot, the next two, a dot
                    ' and the year box: '1203' becomes '12.03.' followed by txtVuosi.
                    apvm = apvm.Substring(0, 2) & "." & apvm.Substring(2, 2) & "." & txtVuosi.Text


                    reskontratositenumero = kentat(1).Trim

                    ' Field 4 is the entry's total; its sign later decides which side the bank
                    ' account txtTili goes on.
                    alkuperainensummaa = kentat(4).Trim
                    Summa = fe_yleisVal(alkuperainensummaa)

                    ' Moves to the first following line that both contains an apostrophe and
                    ' starts with 'No '; such a line has to follow before the text ends.
                    i = i - 0 + 1
                    Do Until rivit(i).Contains("'") = True And rivit(i).StartsWith("No ") = True
                        i = i + 1
                    Loop

                    ' In a posting line, field 4 without its first character is the counter
                    ' account, and field 5 is its amount.
                    Dim stu() As String = rivit(i).Split(vbTab)

                    Nimi = stu(4).Trim.Substring(1)

                    Nimike = stu(5).Trim
                    valuutta = fe_yleisVal(Nimike)


                    ' When the next line is not another posting line, the entry is one bank line
                    ' against one account and gives one row. txtTili goes in the eighth column for
                    ' a positive total and in the ninth for a negative one; a zero total adds
                    ' nothing.
                    If rivit(i + 1).StartsWith("No ") = False Then


                        If Summa <> 0 Then
                            If Summa < 0 Then
                                kohdistusti = txtTili.Text
                                kirjaustili = Nimi
                            Else
                                kirjaustili = txtTili.Text
                                kohdistusti = Nimi
                            End If

                            ' Summana is applied to the two-decimal absolute amount before it is
                            ' stored.
                            alkuperainensummaa = Math.Abs(Summa).ToString("###########0.00")
                            alkuperainensummaa = Summana(alkuperainensummaa)

                            grd.Rows.Add(txtTosno.Text, apvm, "", "", "", reskontratositenumero, "", kirjaustili, kohdistusti, alkuperainensummaa)

                        End If

                        i = i + 1

                    Else

                        ' With several posting lines, the total is booked between txtTili and
                        ' '****'. Each posting line then adds its own row against '****', its
                        ' account placed by the sign of its own amount.
                        If Summa <> 0 Then
                            If Summa < 0 Then
                                kohdistusti = txtTili.Text
                                kirjaustili = "****"
                            Else
                                kirjaustili = txtTili.Text
                                kohdistusti = "****"
                            End If
                            alkuperainensummaa = Math.Abs(Summa).ToString("###########0.00")
                            alkuperainensummaa = Summana(alkuperainensummaa)


                            grd.Rows.Add(txtTosno.Text, apvm, "", "", "", reskontratositenumero, "", kirjaustili, kohdistusti, alkuperainensummaa)

                        End If

                        If valuutta <> 0 Then
                            If valuutta < 0 Then
                                kohdistusti = "****"
                                kirjaustili = Nimi
                            Else
                                kirjaustili = "****"
                                kohdistusti = Nimi
                            End If


                            Nimike = Math.Abs(valuutta).ToString("###########0.00")

                            Nimike = Summana(Nimike)


                            grd.Rows.Add(txtTosno.Text, apvm, "", "", "", reskontratositenumero, "", kirjaustili, kohdistusti, Nimike)


                        End If
                        ' Consecutive posting lines are taken one by one. The first line that is
                        ' not one ends the entry without advancing i, so the outer loop examines
                        ' that line again.
                        i = i + 1
                        Do While rivit(i).Contains("'") = True And rivit(i).StartsWith("No ") = True
                            stu = rivit(i).Split(vbTab)
                            Nimi = stu(4).Trim.Substring(1)

                            Nimike = stu(5).Trim
                            valuutta = fe_yleisVal(Nimike)

                            If valuutta <> 0 Then
                                If valuutta < 0 Then
                                    kohdistusti = "****"
                                    kirjaustili = Nimi
                                Else
                                    kirjaustili = "****"
                                    kohdistusti = Nimi
                                End If


                                Nimike = Math.Abs(valuutta).ToString("###########0.00")

                                Nimike = Summana(Nimike)


                                grd.Rows.Add(txtTosno.Text, apvm, "", "", "", reskontratositenumero, "", kirjaustili, kohdistusti, Nimike)

                            End If
                            i = i + 1
                        Loop
                    End If
                Else
                    i = i + 1
                End If
            Else
                i = i + 1
            End If
        Loop

        ' Leading labels are removed from columns 5, 7 and 8. The column 5 tests run in order on
        ' the updated value, so 'Numero eur 123' loses both labels and becomes '123'. The prefix
        ' "iliöinti '" is ten characters.
        For i = 0 To grd.Rows.Count - 1
            If IsDBNull(grd.Item(5, i).Value) = False Then
                If grd.Item(5, i).Value.ToString.StartsWith("Valuuttakoodi ") Then grd.Item(5, i).Value = grd.Item(5, i).Value.ToString.Substring(14)
            End If
            If IsDBNull(grd.Item(5, i).Value) = False Then
                If grd.Item(5, i).Value.ToString.StartsWith("Numero ") Then grd.Item(5, i).Value = grd.Item(5, i).Value.ToString.Substring(7)
            End If
            If IsDBNull(grd.Item(5, i).Value) = False Then
                If grd.Item(5, i).Value.ToString.ToLower.StartsWith("eur ") Then grd.Item(5, i).Value = grd.Item(5, i).Value.ToString.Substring(4)
            End If
            If IsDBNull(grd.Item(7, i).Value) = False Then
                If grd.Item(7, i).Value.ToString.StartsWith("iliöinti '") Then grd.Item(7, i).Value = grd.Item(7, i).Value.ToString.Substring(10)
            End If
            If IsDBNull(grd.Item(8, i).Value) = False Then
                If grd.Item(8, i).Value.ToString.StartsWith("iliöinti '") Then grd.Item(8, i).Value = grd.Item(8, i).Value.ToString.Substring(10)
            End If

        Next
    End Sub

    Sub tulk_muu_tiliote_kesken_toimimaton()

        Dim i, no As Integer

        Dim reskontratositenumero As String
        Dim asakkaanjuoksu As Integer
        ' Voucher numbers start from the numeric value of txtTosno and rise per entry; Val gives 0
        ' for text that does not start with a number.
        asakkaanjuoksu = Val(txtTosno.Text)


        Dim s As String
        Dim apvm As String
        Dim Summa, valuutta As Double
        Dim alkuperainensummaa As String
        Dim kirjaustili, kohdistusti As String
        Dim kappalemaara As Integer
        Dim kpale As Integer
        Dim kpl As Integer

        Dim osat() As String
        Dim Nimike, Nimi As String


        Dim riv = txtLahdeAineisto.Text
        riv = riv.Replace(vbCr, vbLf)
        riv = riv.Replace(vbLf & vbLf, vbLf)

        Dim rivit() As String = riv.Split(vbLf)

        Dim kohdist As Integer
        For i = 0 To UBound(rivit)
            kohdist = InStr(rivit(i), " No ")
            If kohdist > 0 Then
                rivit(i) = rivit(i).Substring(kohdist)
            End If
        Next

        ' A fixed list of heading phrases is deleted from every line before any field is read.
        For i = 0 To UBound(rivit)
            rivit(i) = rivit(i).Replace("ESIMERKKIYHTIÖ ", "")
            rivit(i) = rivit(i).Replace("1.7.2018-31.7.2018 ", "")
            rivit(i) = rivit(i).Replace("31.7.2018 ", "")
            rivit(i) = rivit(i).Replace("asiakkaalla ", "")
            rivit(i) = rivit(i).Replace("Saajan tilinumero ", "")
            rivit(i) = rivit(i).Replace("Viesti ", "")
            rivit(i) = rivit(i).Replace("E " & vbTab & "1.7.2018-31.7.2018", "")
            rivit(i) = rivit(i).Replace("1691 Varsinais-Suomen yrityspankki ", "")
            rivit(i) = rivit(i).Replace("Kausi ", "")
            rivit(i) = rivit(i).Replace("Päivämäärä ", "")
            rivit(i) = rivit(i).Replace("Arkistointitunnus ", "")
            rivit(i) = rivit(i).Replace(" Määrä", "")
            rivit(i) = rivit(i).Replace("TILIOTE ", "")
            rivit(i) = rivit(i).Replace("159030-185353 ", "")
            rivit(i) = rivit(i).Replace("A-pv ", "")

        Next

        i = 0

        Do While (i <= UBound(rivit))

            Dim ykkonen As Boolean = False

            ' Here an entry line is recognised by six digits followed by a space at index 6, not
            ' by its apostrophe. When the line has no apostrophe, no is 0 and the whole line is
            ' split.
            If rivit(i).Length > 7 Then
                If rivit(i).Substring(6, 1) = " " Then
                    If fe_vainNumeroita(rivit(i).Substring(0, 6)) = True Then
                        ykkonen = True
                    End If
                End If
            End If

            no = InStr(rivit(i), "'")
            If ykkonen = True Then
                s = rivit(i).Substring(no)
                Dim kentat() As String = s.Split(vbTab)


                If UBound(kentat) >= 4 Then

                    apvm = kentat(0)


                    apvm = apvm.Substring(0, 2) & "." & apvm.Substring(2, 2) & "." & txtVuosi.Text


                    reskontratositenumero = kentat(1).Trim
                    ' Only the part before the first '/' is kept as the ledger document number.
                    osat = reskontratositenumero.Split("/")
                    reskontratositenumero = osat(0).Trim

                    alkuperainensummaa = kentat(4).Trim
                    Summa = fe_yleisVal(alkuperainensummaa)


                    If rivit(i).Contains("2588CEAE1327") Then
                        kpale = 3  ' tässä tulee 2 kpl tiliotteeseen

                    End If

                    ' When the line two below contains 'KAPPALEMÄÄRÄ', Val reads the count from
                    ' the trimmed text after its first 13 characters, which are that word and one
                    ' space; otherwise the count is 0.
                    If rivit(i + 2).Contains("KAPPALEMÄÄRÄ") Then
                        kappalemaara = Val(rivit(i + 2).Trim.Substring(13))  ' VAIN TILIN 9 VALUUTTALLISTEN TILIOTTEET
                    Else
                        kappalemaara = 0
                    End If


                    i = i - 0 + 1
                    Do Until rivit(i).Contains("'") = True And rivit(i).StartsWith("No ") = True
                        i = i + 1
                    Loop

                    Dim stu() As String = rivit(i).Split(vbTab)

                    Nimi = stu(4).Trim.Substring(1)

                    Nimike = stu(5).Trim
                    valuutta = fe_yleisVal(Nimike)


                    ' A count of 0 with no second posting line gives the one-row case. The voucher
                    ' number is written as text and then increased.
                    If kappalemaara = 0 And rivit(i + 1).StartsWith("No ") = False Then


                        If Summa <> 0 Then
                            If Summa < 0 Then
                                kohdistusti = txtTili.Text
                                kirjaustili = Nimi
                            Else
                                kirjaustili = txtTili.Text
                                kohdistusti = Nimi
                            End If

                            alkuperainensummaa = Math.Abs(Summa).ToString("###########0.00")
                            alkuperainensummaa = Summana(alkuperainensummaa)

                            grd.Rows.Add("" & asakkaanjuoksu, apvm, "", "", "", reskontratositenumero, "", kirjaustili, kohdistusti, alkuperainensummaa)
                            asakkaanjuoksu = asakkaanjuoksu + 1

                        End If

                        i = i + 1

                    Else

                        ' Otherwise the header row and the posting rows share the current voucher
                        ' number. Each posting row's document number comes from field 2 of its
                        ' posting line, cut at '/'.
                        If Summa <> 0 Then
                            If Summa < 0 Then
                                kohdistusti = txtTili.Text
                                kirjaustili = "****"
                            Else
                                kirjaustili = txtTili.Text
                                kohdistusti = "****"
                            End If
                            alkuperainensummaa = Math.Abs(Summa).ToString("###########0.00")
                            alkuperainensummaa = Summana(alkuperainensummaa)

                            grd.Rows.Add(asakkaanjuoksu, apvm, "", "", "", reskontratositenumero, "", kirjaustili, kohdistusti, alkuperainensummaa)

                        End If

                        If valuutta <> 0 Then
                            reskontratositenumero = stu(2).Trim
                            osat = reskontratositenumero.Split("/")
                            reskontratositenumero = osat(0).Trim
                            If valuutta < 0 Then
                                kohdistusti = "****"
                                kirjaustili = Nimi
                            Else
                                kirjaustili = "****"
                                kohdistusti = Nimi
                            End If


                            Nimike = Math.Abs(valuutta).ToString("###########0.00")

                            Nimike = Summana(Nimike)


                            grd.Rows.Add(asakkaanjuoksu, apvm, "", "", "", reskontratositenumero, "", kirjaustili, kohdistusti, Nimike)


                        End If
                        i = i + 1
                        ' Each counted statement contributes its run of consecutive posting lines.
                        ' Between statements, lines are skipped up to the next one starting with
                        ' 'No ', with checks against the end of the array. For a count of 2, the
                        ' first run is read, lines are skipped to the next 'No ' line, and the
                        ' second run is read.
                        For kpl = 1 To kappalemaara

                            If i <= UBound(rivit) Then

                                Do While rivit(i).Contains("'") = True And rivit(i).StartsWith("No ") = True
                                    stu = rivit(i).Split(vbTab)
                                    reskontratositenumero = stu(2).Trim
                                    osat = reskontratositenumero.Split("/")
                                    reskontratositenumero = osat(0).Trim
                                    Nimi = stu(4).Trim.Substring(1)

                                    Nimike = stu(5).Trim
                                    valuutta = fe_yleisVal(Nimike)

                                    If valuutta <> 0 Then
                                        If valuutta < 0 Then
                                            kohdistusti = "****"
                                            kirjaustili = Nimi
                                        Else
                                            kirjaustili = "****"
                                            kohdistusti = Nimi
                                        End If

                                        Nimike = Math.Abs(valuutta).ToString("###########0.00")

                                        Nimike = Summana(Nimike)

                                        grd.Rows.Add(asakkaanjuoksu, apvm, "", "", "", reskontratositenumero, "", kirjaustili, kohdistusti, Nimike)

                                    End If
                                    i = i + 1
                                Loop

                                If kpl < kappalemaara Then
                                    If i <= UBound(rivit) Then
                                        Do While rivit(i).StartsWith("No ") = False
                                            i = i + 1
                                            If i > UBound(rivit) Then Exit Do
                                        Loop
                                    End If
                                End If

                            End If

                        Next

                        ' The counter rises once for the whole group, however many statements it
                        ' held.
                        asakkaanjuoksu = asakkaanjuoksu + 1
                    End If

                Else
                    i = i + 1

                End If


            Else
                i = i + 1
            End If

        Loop

        ' This is the same label cleanup as in tulk_muu_tiliote, applied to every grid row.
        For i = 0 To grd.Rows.Count - 1
            If IsDBNull(grd.Item(5, i).Value) = False Then
                If grd.Item(5, i).Value.ToString.StartsWith("Valuuttakoodi ") Then grd.Item(5, i).Value = grd.Item(5, i).Value.ToString.Substring(14)
            End If
            If IsDBNull(grd.Item(5, i).Value) = False Then
                If grd.Item(5, i).Value.ToString.StartsWith("Numero ") Then grd.Item(5, i).Value = grd.Item(5, i).Value.ToString.Substring(7)
            End If
            If IsDBNull(grd.Item(5, i).Value) = False Then
                If grd.Item(5, i).Value.ToString.ToLower.StartsWith("eur ") Then grd.Item(5, i).Value = grd.Item(5, i).Value.ToString.Substring(4)
            End If
            If IsDBNull(grd.Item(7, i).Value) = False Then
                If grd.Item(7, i).Value.ToString.StartsWith("iliöinti '") Then grd.Item(7, i).Value = grd.Item(7, i).Value.ToString.Substring(10)
            End If
            If IsDBNull(grd.Item(8, i).Value) = False Then
                If grd.Item(8, i).Value.ToString.StartsWith("iliöinti '") Then grd.Item(8, i).Value = grd.Item(8, i).Value.ToString.Substring(10)
            End If

        Next
    End Sub


    Private Sub GroupBox1_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox1.Enter

    End Sub


    ''' <summary>
    ''' On an empty grid nothing happens. After a Yes (No is the default button), every row gets
    ''' column 4's value in column 0, and column 4 is emptied.
    ''' </summary>
    Private Sub cmdSiirraLsnoTosno_Click(sender As Object, e As EventArgs) Handles cmdSiirraLsnoTosno.Click

        If grd.Rows.Count > 0 Then

            If MsgBox("Siirretäänkö LSNO kenttä Tosno kenttään?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                Dim apu As String
                For i = 0 To grd.Rows.Count - 1
                    apu = grd.Item(0, i).Value

                    grd.Item(0, i).Value = grd.Item(4, i).Value
                    grd.Item(4, i).Value = ""
                Next

            End If
        End If

    End Sub

    Private Sub Button2_Click_4(sender As Object, e As EventArgs)

        MsgBox(fe_mid(txtPakkopaivays.Text, 3, -1))
    End Sub

    Private Sub Button2_Click_5(sender As Object, e As EventArgs) Handles Button2.Click
        MsgBox(fe_mid(txtPakkopaivays.Text, 3, 5))

    End Sub
End Class
