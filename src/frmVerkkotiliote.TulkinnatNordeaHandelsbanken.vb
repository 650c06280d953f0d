Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads a pasted PDF statement in which each transaction row starts with its running number
    ''' (1, 2, 3, ...) and ends with + or -.
    ''' </summary>
    Sub tulk_nordea_yr_pdf_tiliote_maalaamalla()

        ' Tulkitaan Nordean verkkopankista ( 2017 alusta Nordeasta ) ladatun jo valmiiksi merkkausmääreillä varustetun pdf-tiliotteen tiedot

        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text

        S = S.Replace(vbCr, "")

        Dim Rivit() As String = S.Split(vbLf)

        Dim i As Integer = 0
        Dim lask As Long = 1

        ' The loop runs while i < UBound, so the last line never starts a search.
        Do While i < UBound(Rivit)

            Dim Selite As String
            Dim LS_selite As String
            Dim Pvm As String

            Dim D As String

            ' D-rivin etsintä riviltä
            While Not (Rivit(i).StartsWith(lask.ToString.Trim & " ") And (Rivit(i).EndsWith("+") Or (Rivit(i).EndsWith("-"))))

                ' In this layout the running number sits mid-line. InStr is 1-based, so for "Maksu
                ' 5 12,50-" with lask 5, ms is 6, Selite is "Maksu" and D starts at index 8,
                ' giving "12,50-".
                If (Rivit(i).EndsWith("-") Or Rivit(i).EndsWith("+")) And Rivit(i).Contains(" " & lask & " ") Then

                    Dim ms As Integer = InStr(Rivit(i), " " & lask & " ", CompareMethod.Binary)

                    Selite = Rivit(i).Substring(0, ms - 1).Trim
                    D = Rivit(i).Substring(ms + lask.ToString.Length + 1).Trim
                    LS_selite = ""


                    ' Needs i > 0. "Kirjauspäivä " is 13 characters, so the next six are the day
                    ' and month, and the year comes from txtVuosi as in the other layouts.
                    ' "xx.xx." marks a row whose date has to be filled in by hand.
                    If Rivit(i - 1).StartsWith("Kirjauspäivä ") Then
                        Pvm = Rivit(i - 1).Substring(13, 6) & txtVuosi.Text
                    Else
                        Pvm = "xx.xx."
                    End If

                    GoTo Kirjaus

                ElseIf (Rivit(i).EndsWith("-") Or Rivit(i).EndsWith("+")) And Rivit(i).Contains("/") And Rivit(i).Contains(".") Then

                    ' 2017-05-08  , Tavallisten pdf-tiliotteiden tulkinta-algoritmi on liian hankala ja monimutkainen eikä siinä ole aina ole hyvää vähemmän paikkaa ylläpitäjälle
                    '               Yritetään yksinkertaistaa ja selkeyttää lasketaan perustiedot suurin piirtein näin.
                    '                  Jossa     ensimmäinen sarake on arvopvm
                    '                            toinen sarake on tapahtumapvm
                    '                            kolmas sarake on tosite / selite
                    '                            vika sarake on /
                    '                            ja summa on /

                    If Rivit(i).Length > 5 Then
                        ' A comma four from the end means an amount with two decimals and a sign,
                        ' as in "12,50-".
                        If Rivit(i).Substring(Rivit(i).Length - 4, 1) = "," Then

                            Dim R() As String = Rivit(i).Split(New Char() {" "c})

                            ' Needs at least six fields: field 2 is the day and month, fields 3 to
                            ' the third-last are the description, and the last is the amount.
                            If UBound(R) >= 5 Then

                                Pvm = R(2) & txtVuosi.Text
                                D = R(UBound(R)).Trim
                                Selite = ""
                                For t = 3 To UBound(R) - 2
                                    Selite = Selite & R(t) & " "
                                Next
                                Selite = Selite.Trim

                                ' Poistetaan alusta roskat, #

                                If Selite.StartsWith("/") Then Selite = Selite.Substring(2)
                                LS_selite = ""

                                GoTo Kirjaus

                            End If

                        End If
                    End If

                End If

                i += 1
                If i > UBound(Rivit) Then Exit Sub
            End While

            ' D-rivin etsintä
            Dim n As Integer
            n = i - 1
            While Rivit(n).Length < 6
                n -= 1
            End While

            ' Walks up from the amount row, skipping lines shorter than six characters, until a
            ' line ends like "05.01." (a dot last and four from the end). The description is read
            ' one line below it and the reference three lines below, so the statement must keep
            ' those offsets.
            While Not (Rivit(n).Substring(Rivit(n).Length - 1, 1) = "." And Rivit(n).Substring(Rivit(n).Length - 4, 1) = ".")
                n -= 1
                While Rivit(n).Length < 6
                    n -= 1
                End While
            End While

            Pvm = Rivit(n).Substring(Rivit(n).Length - 6) & txtVuosi.Text

            Selite = Rivit(n + 1)

            ' Poistetaan alusta roskat, #
            If Selite.StartsWith("/") Then Selite = Selite.Substring(2)

            LS_selite = Rivit(n + 3)

            Dim U_rivi As String
            U_rivi = Rivit(i)
            ' The row starts with the running number and a space, so for lask 12 the row "12
            ' 1.234,50-" gives "1.234,50-".
            D = U_rivi.Substring(lask.ToString.Trim.Length + 1)

Kirjaus:
            ' Jos jotain virheitä näin ei kattele jokin virhe painallus tms. niin jos summan kohdalla on - -merkki selite on ruudullinen, niin laski summa uudelleen

            If D.Contains("-") Then
                ' From here on S holds an account value, not the pasted text. The lines were split
                ' already, so nothing reads the text again.
                S = "????"
                Tili = txtTili.Text
            Else
                Tili = "????"
                S = txtTili.Text
            End If


            ' Merkkien korjaus
            D = D.Replace(".", "")
            D = D.Replace("+", "")
            D = D.Replace("-", "")

            ' Dots and signs are removed first, so "1.234,50-" reaches Summana as "1234,50".
            D = Summana(D)

            grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, LS_selite, S, Tili, D)

            ' i and lask advance together, so the next row is searched for the next running
            ' number. If that number never appears, the scan reaches the end and exits, and the
            ' rows already added stay in the grid.
            i += 1 ' Edetään seuraavaan riviin
            lask += 1 ' Edetään listassa seuraavaan transaktioon

        Loop

    End Sub

    Sub tulk_nordea_hlo_tapahtumaluettelo_ajalta_txt()

        ' Tulkitaan Nordean verkkopankista ( 2017 alusta Nordeasta ) ladatun TXT-muounteltuun tapahtumaluetteloon
        ' maalaamalla sieltä vaadittavat rivit ja tiedot
        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text

        Dim Rivit() As String = S.Split(vbLf)
        Dim R() As String

        For i = 0 To UBound(Rivit)

            Dim Selite As String
            Dim LS_selite As String
            Dim Pvm As String

            Dim D As String

            Dim Rivi As String = Rivit(i).Trim
            Rivi = ilmanRivinvaihtoja(Rivi)
            Rivi = Rivi.Trim

            If Rivi.Length > 5 Then  ' Jos pituus joku >5, niin rivin alusta etsitään päivämäärä
                R = Rivi.Split(vbTab)

                ' Only rows whose first field looks like "31.01.2017", with dots at indexes 2 and
                ' 5, are taken as transactions.
                If R(0).Length > 5 AndAlso R(0).Substring(2, 1) = "." AndAlso R(0).Substring(5, 1) = "." Then

                    Pvm = R(0)
                    Selite = R(4)
                    LS_selite = ""
                    ' The reference comes from field 10, or from field 8 when field 10 is missing
                    ' or blank.
                    If UBound(R) >= 10 Then LS_selite = R(10).Trim
                    If LS_selite = "" Then If UBound(R) >= 8 Then LS_selite = R(8)
                    D = R(3)

                    If D.Contains("-") Then
                        S = "????"
                        Tili = txtTili.Text
                    Else
                        Tili = "????"
                        S = txtTili.Text
                    End If

                    D = fe_KorvaaMerkki(D, "-", "")
                    ' Spaces and dots are dropped as thousands separators: "-1 234,50" becomes
                    ' "1234,50".
                    D = fe_KorvaaMerkki(D, " ", "")
                    D = fe_KorvaaMerkki(D, ".", "")
                    D = Summana(D)

                    grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, LS_selite, S, Tili, D)

                End If

            End If

        Next

    End Sub

    Sub tulk_amex_csv()


        ' Tulkitaan tuotu amex.csv-tapahtumatiedosto

        ' Blankoja tuli csv-muotoilupalaan vaikka kuinka muotoilin. VB-koodilla kokeiltava, koska muuten tämä ei varmaan aukea.
        ' Koska rivin useinkin yhä hajoama  ", " jakajaan niin vaihdetaan jakaja ; yemmäksi ja tulkitaan se sitten.

        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text

        Dim Rivit() As String = S.Split(vbLf)
        Dim R() As String

        For i = 0 To UBound(Rivit)

            Dim Selite As String
            Dim LS_selite As String
            Dim Pvm As String

            Dim D As String

            Dim Rivi As String = Rivit(i)
            If Rivi.Length > 5 Then  ' Jos pituus joku >5, niin rivin alusta etsitään päivämäärä
                ' Only a comma directly before a quote becomes a separator, so commas inside
                ' quoted values, such as a decimal comma, stay in their field.
                Rivi = Rivi.Replace("," & Chr(34), ";" & Chr(34))
                R = Rivi.Split(";"c)

                Pvm = R(0)
                Pvm = Pvm.Replace("/", ".")
                ' A date like 31/01/2017 becomes 31.01.2017. Only first fields of at least eight
                ' characters are taken as dates.
                If Pvm.Length >= 8 Then

                    ' ainostaan oikean kokoiset kelpaa

                    Selite = R(3).Substring(1, R(3).Length - 2)
                    LS_selite = ""


                    ' 2017-06-30


                    D = R(2).Substring(1, R(2).Length - 2).Trim

                    ' Neither account comes from txtTili here; "****" and "????" only mark the
                    ' sides. Below, only the minus is removed from the amount, and it is not
                    ' passed through Summana.
                    If D.Contains("-") Then
                        S = "****"
                        Tili = "????"
                    Else
                        Tili = "****"
                        S = "????"
                    End If

                    D = fe_KorvaaMerkki(D, "-", "")

                    grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, LS_selite, S, Tili, D)


                End If
            End If

        Next

    End Sub

    Sub tulk_hand_hlo_tapmaal()

        ' Tulkitaan Handelsbankenin (Suom) txt-muotoinen tapahtumaluettelo

        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text

        Dim D As String
        Dim vmr As String
        Dim ctr As Integer
        Dim statt As String

        Dim Rivit() As String = S.Split(vbLf)

        ' Lines are read bottom-up, so the grid rows come in the reverse of the pasted order.
        For i = UBound(Rivit) To 0 Step -1

            Dim Pvm As String


            Dim Rivi As String = Rivit(i)
            If Rivi.Length < 10 Then Continue For

            Pvm = Rivi.Substring(0, 10).Trim
            ' Drops the CR that Split(vbLf) leaves at the end of a CRLF line. Lines too short to
            ' hold more than the date and a few characters are skipped.
            D = Rivi.Substring(10).Replace(vbCr, "")
            If Len(D) <= 4 Then Continue For



            ' Jos pituus joku >5, niin rivin alusta etsitään päivämäärä
            If D.Substring(Len(D) - 4, 4).Contains("EUR") Then

                ' Poistetaan valuutan nimi jos on merkattu menoeriin

                D = D.Substring(0, D.Length - 4)

            End If

            vmr = ""

            ctr = D.Length - 1

            statt = D.Substring(ctr, 1)

            ' Collects the trailing amount from right to left. Val is 0 for "0", hence the
            ' separate test. "KAUPPA  OSTO  -12,50" gives vmr "  -12,50" and leaves "KAUPPA
            ' OSTO", which the double-space split turns into "KAUPPA" and "OSTO".
            While ctr >= 0 And (Val(statt) <> 0 Or statt = "0" Or statt = " " Or statt = "," Or statt = "-")
                vmr = statt & vmr
                ctr = ctr - 1
                statt = D.Substring(ctr, 1)

            End While

            ' The sides are assigned the other way round here than in the other parsers, but the
            ' row is added with Tili before S. A minus amount therefore still ends up as "????" in
            ' the first account column and txtTili in the second, as elsewhere.
            If vmr.Contains("-") Then
                S = txtTili.Text
                Tili = "????"
            Else
                Tili = txtTili.Text
                S = "????"
            End If

            D = D.Substring(0, D.Length - vmr.Length) ' vain summa

            ' Chr(255) is the field separator. The text must contain at least one double space, or
            ' txsplit(1) does not exist.
            D = fe_KorvaaMerkki(D, "  ", Chr(255))

            Dim txsplit() = D.Split(Chr(255))

            Dim lsselite = txsplit(0).Trim ' lähetteen selite
            Dim txt = txsplit(1).Trim ' tapahtuman teksti

            vmr = fe_KorvaaMerkki(vmr, "-", "")
            vmr = fe_KorvaaMerkki(vmr, ".", "")
            vmr = vmr.Trim

            grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, lsselite, txt, Tili, S, vmr)


        Next

    End Sub

    Sub tulk_hand_hlo_tapmaal_selain_2()

        ' Tulkitaan Handelsbankenin (Suom) txt-muotoinen tapahtumaluettelo

        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text

        Dim D As String
        Dim vmr As String
        Dim ctr As Integer
        Dim statt As String

        Dim Rivit() As String = S.Split(vbLf)

        ' Three lines per transaction (date, text, amount), grouped from the end. The group
        ' starting at UBound-3 leaves the very last line out.
        For i = UBound(Rivit) - 3 To 0 Step -3

            Dim Selite As String
            Dim LS_selite As String
            Dim Pvm As String


            Dim p1 As String = Rivit(i)
            Dim t1 As String = Rivit(i + 1)
            Dim v1 As String = Rivit(i + 2) ' ei tule olmaan varaa kuin 3 ja summa

            Pvm = p1.Trim
            Selite = t1.Trim
            D = v1.Trim


            ' Jos pituus joku >5, niin rivin alusta etsitään päivämäärä
            If Len(D) > 4 Then

                If D.Substring(Len(D) - 4, 4).Contains("EUR") Then

                    ' Poistetaan valuutan nimi jos on merkattu menoeriin

                    D = D.Substring(0, D.Length - 4)

                End If

                vmr = ""

                ctr = D.Length - 1

                statt = D.Substring(ctr, 1)

                While ctr > 0 And (Val(statt) <> 0 Or statt = "0" Or statt = " " Or statt = "," Or statt = "-")
                    vmr = statt & vmr
                    ctr = ctr - 1
                    statt = D.Substring(ctr, 1)

                End While

                If ctr = 0 And (Val(statt) <> 0 Or statt = "0" Or statt = " " Or statt = "," Or statt = "-") Then
                    vmr = statt & vmr
                End If

                If vmr.Contains("-") Then
                    S = "????"
                    Tili = txtTili.Text
                Else
                    Tili = "????"
                    S = txtTili.Text
                End If

                D = D.Substring(0, D.Length - vmr.Length) ' vain summo

                D = fe_KorvaaMerkki(D, "  ", Chr(255))


                vmr = fe_KorvaaMerkki(vmr, "-", "")
                vmr = fe_KorvaaMerkki(vmr, ".", "")
                vmr = vmr.Trim

                grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, LS_selite, S, Tili, vmr)

            End If

        Next

    End Sub

    Sub tulk_hand_hlo_tapmaal_selain_3()

        ' Tulkitaan Handelsbankenin (Suom) txt-muotoinen tapahtumaluettelo
        ' voi tulla kahdelta tmip riveiltä


        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text

        S = S.Replace(vbTab, "")

        Dim D As String
        Dim vmr As String
        Dim ctr As Integer
        Dim statt As String

        Dim Rivit() As String = S.Split(vbLf)

        ' Tabs were removed above. Four lines per transaction: date, description, reference,
        ' amount. The first group is the last four lines.
        For i = UBound(Rivit) - 3 To 0 Step -4

            Dim Selite As String
            Dim LS_selite As String
            Dim Pvm As String


            Dim pv1 As String = Rivit(i)
            Dim tp1 As String = Rivit(i + 1)
            Dim sel1 As String = Rivit(i + 2) ' ei tule olmaan varaa kuin 3 ja summa
            Dim m1 As String = Rivit(i + 3) ' ei tule olmaan varaa kuin 3 ja summa

            Pvm = pv1.Trim
            Selite = tp1.Trim
            LS_selite = sel1.Trim
            D = m1.Trim


            ' Jos pituus joku >5, niin rivin alusta etsitään päivämäärä
            If Len(D) > 4 Then

                If D.Substring(Len(D) - 4, 4).Contains("EUR") Then

                    ' Poistetaan valuutan nimi jos on merkattu menoeriin

                    D = D.Substring(0, D.Length - 4)

                End If

                vmr = ""

                ctr = D.Length - 1

                statt = D.Substring(ctr, 1)

                ' Stops at index 0, so Substring is never called with -1. The If below adds the
                ' first character when it also belongs to the amount.
                While ctr > 0 And (Val(statt) <> 0 Or statt = "0" Or statt = " " Or statt = "," Or statt = "-")
                    vmr = statt & vmr
                    ctr = ctr - 1
                    statt = D.Substring(ctr, 1)

                End While

                If ctr = 0 And (Val(statt) <> 0 Or statt = "0" Or statt = " " Or statt = "," Or statt = "-") Then
                    vmr = statt & vmr
                End If


                If vmr.Contains("-") Then
                    S = "????"
                    Tili = txtTili.Text
                Else
                    Tili = "????"
                    S = txtTili.Text
                End If

                D = D.Substring(0, D.Length - vmr.Length) ' vain summo

                D = fe_KorvaaMerkki(D, "  ", Chr(255))


                ' Spaces are removed here as well, so "1 234,50" becomes "1234,50".
                vmr = fe_KorvaaMerkki(vmr, " ", "")
                vmr = fe_KorvaaMerkki(vmr, "-", "")
                vmr = fe_KorvaaMerkki(vmr, ".", "")
                vmr = vmr.Trim

                grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, LS_selite, S, Tili, vmr)

            End If

        Next

    End Sub

    Sub tulk_nordea_classic_tapmaal_tyyppi2()

        ' Tulkitaan Nordea-Classic verkkopankin tapahtumaluettelon txt-muunnos


        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text


        Dim D As String

        Dim Rivit() As String = S.Split(vbLf)

        For i = UBound(Rivit) To 0 Step -1

            Dim Selite As String
            Dim LS_selite As String
            Dim Pvm As String


            Dim Rivi As String = Rivit(i)
            If Rivi.Length < 12 Then Continue For

            Pvm = Rivi.Substring(0, 10).Trim
            ' Index 12 skips the ten date characters and the two characters after them.
            D = Rivi.Substring(12, Rivi.Length - 12)

            ' Double spaces become tabs before the sign rules run. That way a sign stays with its
            ' amount and the field after it starts cleanly.
            D = D.Replace("  ", vbTab)
            D = D.Replace("+ ", "+" & vbTab)
            D = D.Replace("- ", "-" & vbTab)

            Dim texts() = D.Split(vbTab)


            ' Fields: 3 is the amount with its trailing sign, 4 the description, 5 the name. From
            ' here on LS_selite carries the amount.
            Dim nimi = texts(5).Trim  ' tekstistä saadaan tietoa
            Selite = texts(4).Trim
            LS_selite = texts(3).Trim

            If LS_selite.Contains("-") Then
                S = "????"
                Tili = txtTili.Text
            Else
                Tili = "????"
                S = txtTili.Text
            End If

            ' Drops the trailing sign: "1.234,50-" becomes "1.234,50", and then "1234,50" once the
            ' dots go.
            LS_selite = LS_selite.Substring(0, LS_selite.Length - 1) ' Poista plussat ja miinukset

            LS_selite = fe_KorvaaMerkki(LS_selite, "+", "")
            LS_selite = fe_KorvaaMerkki(LS_selite, "-", "")
            LS_selite = fe_KorvaaMerkki(LS_selite, ".", "")
            LS_selite = LS_selite.Trim

            grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, nimi, S, Tili, LS_selite)

        Next

    End Sub

    Sub tulk_nordea_classic_tapmaal()

        ' Tulkitaan Nordea-Classic verkkopankin tapahtumaluettelon txt-muunnos


        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text


        Dim D As String

        Dim Rivit() As String = S.Split(vbLf)

        For i = UBound(Rivit) To 0 Step -1

            Dim Pvm As String


            Dim Rivi As String = Rivit(i)
            If Rivi.Length < 12 Then Continue For

            Pvm = Rivi.Substring(0, 10).Trim
            D = Rivi.Substring(12, Rivi.Length - 12)

            ' Five spaces separate the fields: 0 is the reference text, 1 the signed amount, 2 the
            ' name, which goes to the description column.
            D = fe_KorvaaMerkki(D, "     ", Chr(255))
            D = fe_KorvaaMerkki(D, "+ ", "+" & Chr(255))
            D = fe_KorvaaMerkki(D, "- ", "-" & Chr(255))

            Dim texts() = D.Split(Chr(255))

            Dim S1 As String = texts(0).Trim
            Dim S3 As String = texts(2).Trim ' pitäisi olla nimi
            Dim D2 As String = texts(1).Trim

            If D2.Contains("-") Then
                S = "????"
                Tili = txtTili.Text
            Else
                Tili = "????"
                S = txtTili.Text
            End If


            D2 = D2.Substring(0, D2.Length - 1) ' Poista plussat ja miinukset
            D2 = fe_KorvaaMerkki(D2, "+", "")
            D2 = fe_KorvaaMerkki(D2, "-", "")
            D2 = fe_KorvaaMerkki(D2, ".", "")
            D2 = D2.Trim

            grd.Rows.Add(txtTosno.Text, Pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, S3, S1, S, Tili, D2)

        Next

    End Sub

    Sub tulk_nordea_cn_tapmaal()

        ' Tulkitaan Nordea-Classic verkkopankin tapahtumaluettelon txt-muunnos

        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text


        Dim D As String

        Dim Rivit() As String = S.Split(vbLf)

        For i = 0 To UBound(Rivit)

            Dim Rivi As String = Rivit(i)
            If Rivi.Length < 10 Then Continue For

            D = Rivi.Trim

            ' Longer runs are replaced first. A gap of more than six spaces still becomes several
            ' separators in a row; the empty fields between them are dropped, so every gap is one
            ' field break.
            D = fe_KorvaaMerkki(D, "     ", Chr(255))
            D = fe_KorvaaMerkki(D, "    ", Chr(255))
            D = fe_KorvaaMerkki(D, "   ", Chr(255))
            D = fe_KorvaaMerkki(D, "  ", Chr(255))

            Dim texts() = D.Split(New Char() {Chr(255)}, StringSplitOptions.RemoveEmptyEntries)

            Dim S1 As String = texts(0).Trim
            Dim S2 As String = ""
            Dim S3 As String = texts(1).Trim
            Dim D2 As String = texts(3).Trim

            If D2.Contains("-") Then
                S = "????"
                Tili = txtTili.Text
            Else
                Tili = "????"
                S = txtTili.Text
            End If

            D2 = fe_KorvaaMerkki(D2, "+", "")
            D2 = fe_KorvaaMerkki(D2, "-", "")
            D2 = fe_KorvaaMerkki(D2, ".", "")
            D2 = D2.Trim

            grd.Rows.Add(txtTosno.Text, S3, txtLaji.Text, txtKustP.Text, txtLsno.Text, S1, S2, S, Tili, D2)

        Next

    End Sub

    Sub tulk_nordea_cn_tapmaal_selain2()

        ' Tulkitaan Nordea-Classic verkkopankin tapahtumaluettelon txt-muunnos

        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text


        Dim D As String

        Dim Rivit() As String = S.Split(vbLf)

        For i = UBound(Rivit) To 0 Step -1

            Dim Rivi As String = Rivit(i)
            If Rivi.Length < 10 Then Continue For

            D = Rivi.Trim

            ' Tab fields: 0 description, 1 date, 3 reference, 4 signed amount.
            Dim R2() = D.Split(vbTab)

            Dim S3 As String = R2(0).Trim
            Dim D2 As String = R2(3).Trim

            Dim S1 As String = R2(1).Trim

            Dim S2 As String = R2(4).Trim


            If S2.Contains("-") Then
                S = "????"
                Tili = txtTili.Text
            Else
                Tili = "????"
                S = txtTili.Text
            End If


            S2 = fe_KorvaaMerkki(S2, "+", "")
            S2 = fe_KorvaaMerkki(S2, "-", "")
            S2 = fe_KorvaaMerkki(S2, ".", "")
            S2 = S2.Trim

            grd.Rows.Add(txtTosno.Text, S1, txtLaji.Text, txtKustP.Text, txtLsno.Text, S3, D2, S, Tili, S2)

        Next

    End Sub

    Sub tulk_nordea_cn_tapmaal_selain3()

        ' Tulkitaan Nordea-Classic verkkopankin tapahtumaluettelon txt-muunnoksen 2. ja 3. tapahtumamuoto

        Dim S As String
        Dim Tili As String
        S = txtLahdeAineisto.Text


        Dim D As String

        Dim Rivit() As String = S.Split(vbLf)

        ' Pairs are counted from the last line, so the last pasted line must be an amount line.
        ' The line above it carries the date and description fields. An unpaired first line is
        ' left out.
        For i = UBound(Rivit) To 1 Step -2

            Dim Selite As String
            Dim LS_selite As String
            Dim Pvm As String


            Dim Rivi As String = Rivit(i)
            D = Rivi.Trim


            Dim R2() = Rivi.Split(vbTab)

            LS_selite = R2(1).Trim ' Summaluku

            Rivi = Rivit(i - 1)
            D = Rivi.Trim


            R2 = Rivi.Split(vbTab)


            ' Field 2 goes to the date column and field 1 to the description column; the variable
            ' names do not follow that.
            Dim D2 As String = R2(2).Trim
            Pvm = R2(1).Trim

            Selite = ""

            If LS_selite.Contains("-") Then
                S = "????"
                Tili = txtTili.Text
            Else
                Tili = "????"
                S = txtTili.Text
            End If


            LS_selite = fe_KorvaaMerkki(LS_selite, "+", "")
            LS_selite = fe_KorvaaMerkki(LS_selite, "-", "")
            LS_selite = fe_KorvaaMerkki(LS_selite, ".", "")
            LS_selite = LS_selite.Trim

            grd.Rows.Add(txtTosno.Text, D2, txtLaji.Text, txtKustP.Text, txtLsno.Text, Pvm, Selite, S, Tili, LS_selite)

        Next

    End Sub

End Class
