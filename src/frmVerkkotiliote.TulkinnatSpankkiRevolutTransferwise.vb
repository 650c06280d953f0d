' Turns bank statement text pasted into txtLahdeAineisto into bookkeeping rows in grd, with one
' routine for each statement layout. Each routine splits the text on line feeds, takes the date,
' one or two description fields and the amount from each line by fixed positions or separator
' runs, and uses a minus sign in the amount to choose the debit or credit side. The account in
' txtTili goes on the side the sign selects and "????" on the other, while txtTosno, txtLaji,
' txtKustP and txtLsno are copied unchanged into every row. All routines except
' tulk_spankki_hlo_visa_pdf_tapmaal walk the lines from last to first, so rows arrive in reverse
' of pasted order. No routine clears grd first.
Imports TapahtumatNetistaTaldaniaKirjanpitoon.yhteiset

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each line is trimmed first, so leading blanks do not shift the fixed date field (characters
    ''' 0 to 9) or the text that starts at index 12.
    ''' </summary>
    Public Sub tulk_nordea_hlo_tapmaal()

        Dim tilioterivit, erittelyn_paarivit(), kentat() As String
        Dim laskuri As Int32
        Dim aineistorivi As String

        Dim euromaara, selitys, debvir, kredvir, paivays, tilinumero As String
        tilioterivit = txtLahdeAineisto.Text

        ' Splitting on Chr(10) alone leaves a trailing carriage return on Windows line ends; the
        ' Trim below removes it.
        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        For laskuri = UBound(erittelyn_paarivit) To 0 Step -1

            aineistorivi = erittelyn_paarivit(laskuri).Trim

            ' Shorter lines, such as blank lines, are skipped; a longer line must still yield at
            ' least three fields for kentat(2) to exist.
            If aineistorivi.Length >= 12 Then
                paivays = aineistorivi.Substring(0, 10).Trim

                selitys = aineistorivi.Substring(12, aineistorivi.Length - 12)

                selitys = fe_KorvaaMerkki(selitys, "  ", Chr(255))

                ' Account, description and amount come out as fields 0, 1 and 2 of this split on
                ' the Chr(255) marker.
                kentat = selitys.Split(Chr(255))

                tilinumero = kentat(0).Trim
                selitys = kentat(1).Trim
                euromaara = kentat(2).Trim


                ' A minus anywhere in the amount makes the row a debit of txtTili; otherwise
                ' txtTili is credited.
                If euromaara.Contains("-") Then
                    debvir = txtTili.Text
                    kredvir = "????"
                Else
                    kredvir = txtTili.Text
                    debvir = "????"
                End If

                ' The last character of the amount is dropped before the removals below, so
                ' "-1.234,50x" becomes "-1.234,50" and then "1234,50".
                euromaara = euromaara.Substring(0, euromaara.Length - 1)


                ' The sign is already recorded by the side chosen above, so only digits and the
                ' decimal comma remain.
                euromaara = fe_KorvaaMerkki(euromaara, "+", "")
                euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                euromaara = fe_KorvaaMerkki(euromaara, ".", "")
                euromaara = euromaara.Trim

                ' kredvir comes before debvir in this array, so the credit account fills the
                ' eighth column and the debit account the ninth.
                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, tilinumero, kredvir, debvir, euromaara})

            End If

        Next

    End Sub

    ''' <summary>
    ''' The date is followed here by amount, account and description, in that order, and gaps of two
    ''' to six spaces all act as separators.
    ''' </summary>
    Public Sub tulk_alands_yr_tapmaal()

        Dim tilioterivit, erittelyn_paarivit(), kentat() As String
        Dim laskuri As Int32
        Dim aineistorivi As String

        Dim euromaara, selitys, debvir, kredvir, paivays, tilinumero As String
        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        For laskuri = UBound(erittelyn_paarivit) To 0 Step -1

            aineistorivi = erittelyn_paarivit(laskuri)

            If aineistorivi.Length >= 10 Then
                paivays = aineistorivi.Substring(0, 10).Trim

                selitys = aineistorivi.Substring(10, aineistorivi.Length - 10).Trim

                ' Replacing the longest runs first keeps a six-space gap as one marker rather than
                ' three, which would add empty fields and shift kentat(1) and kentat(2).
                selitys = fe_KorvaaMerkki(selitys, "      ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, "     ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, "    ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, "  ", Chr(255))

                kentat = selitys.Split(Chr(255))

                euromaara = kentat(0).Trim
                euromaara = SisainenTrim(euromaara)
                tilinumero = kentat(1).Trim
                selitys = kentat(2).Trim


                If euromaara.Contains("-") Then
                    debvir = txtTili.Text
                    kredvir = "????"
                Else
                    kredvir = txtTili.Text
                    debvir = "????"
                End If

                ' The first character of the amount is dropped, so "+1.200,00" becomes "1.200,00"
                ' and then "1200,00" below.
                euromaara = euromaara.Substring(1, euromaara.Length - 1)


                euromaara = fe_KorvaaMerkki(euromaara, "+", "")
                euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                euromaara = fe_KorvaaMerkki(euromaara, ".", "")
                euromaara = euromaara.Trim

                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, tilinumero, kredvir, debvir, euromaara})

            End If

        Next

    End Sub

    ''' <summary>
    ''' Column 0 must be a date and column 1 holds the signed amount; the two text columns after it
    ''' move one place to the right when the line has a tab and one more when it has "*".
    ''' </summary>
    Public Sub tulk_spankki_hlo_tapmaal()
        Dim tilioterivit, erittelyn_paarivit() As String
        Dim laskuri As Int32

        Dim euromaara, selitys, debvir, kredvir, paivays As String
        Dim rivi, aineistorivi, tap, siirroscp As String
        Dim taplisatty, siirroslisatty As Boolean
        Dim kentat() As String

        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        For laskuri = UBound(erittelyn_paarivit) To 0 Step -1

            aineistorivi = erittelyn_paarivit(laskuri)

            If aineistorivi.Length >= 10 Then

                rivi = aineistorivi

                rivi = fe_KorvaaMerkki(rivi, "      ", Chr(255))
                rivi = fe_KorvaaMerkki(rivi, "     ", Chr(255))
                rivi = fe_KorvaaMerkki(rivi, "    ", Chr(255))
                rivi = fe_KorvaaMerkki(rivi, "   ", Chr(255))
                rivi = fe_KorvaaMerkki(rivi, "  ", Chr(255))

                taplisatty = False
                siirroslisatty = False

                ' The flags are read before tabs become markers; with neither flag the text
                ' columns are kentat(2) and kentat(3), with both they are kentat(4) and kentat(5).
                If rivi.Contains(Chr(9)) Then
                    taplisatty = True
                End If

                If rivi.Contains("*") Then
                    siirroslisatty = True
                End If


                rivi = fe_KorvaaMerkki(rivi, Chr(9), Chr(255))

                kentat = rivi.Split(Chr(255))

                paivays = kentat(0).Trim

                ' Lines whose first field fe_isdate rejects, such as headings, add no row.
                If fe_isdate(paivays) Then
                    selitys = kentat(1).Trim
                    If taplisatty Then
                        If siirroslisatty Then
                            tap = kentat(4).Trim
                            siirroscp = kentat(5).Trim
                        Else
                            tap = kentat(3).Trim
                            siirroscp = kentat(4).Trim
                        End If
                    Else
                        If siirroslisatty Then
                            tap = kentat(3).Trim
                            siirroscp = kentat(4).Trim
                        Else
                            tap = kentat(2).Trim
                            siirroscp = kentat(3).Trim
                        End If
                    End If

                    If selitys.Contains("-") Then
                        debvir = txtTili.Text
                        kredvir = "????"
                    Else
                        kredvir = txtTili.Text
                        debvir = "????"
                    End If

                    ' Substring(1) drops the leading sign character, so "-1.025,00" becomes
                    ' "1.025,00" and then "1025,00".
                    euromaara = selitys.Substring(1, selitys.Length - 1)
                    euromaara = fe_KorvaaMerkki(euromaara, "+", "")
                    euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                    euromaara = fe_KorvaaMerkki(euromaara, ".", "")
                    euromaara = euromaara.Trim

                    ' siirroscp fills the description column and tap the column after it, the
                    ' reverse of the order they were read.
                    grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, siirroscp, tap, kredvir, debvir, euromaara})
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Each line is split on single spaces: the first token is the date, the last the amount, and
    ''' the tokens between form the description up to the first one starting with "*".
    ''' </summary>
    Public Sub tulk_spankki_hlo_visa_pdf_tapmaal()
        Dim tilioterivit, erittelyn_paarivit() As String, laskuri As Int32
        Dim debvir, kredvir, paivays, euromaara As String
        Dim aineistorivi, tap, siirroscp As String, erat() As String, laskuri_erat As Int32

        tilioterivit = txtLahdeAineisto.Text


        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        ' Unlike the other routines, this one walks forward, so rows keep the pasted order.
        For laskuri = 0 To UBound(erittelyn_paarivit)

            aineistorivi = erittelyn_paarivit(laskuri)

            If aineistorivi.Length >= 10 Then

                erat = aineistorivi.Split(Chr(32))

                paivays = erat(0)
                tap = ""
                laskuri_erat = 1
                ' The loop stops before the last token, so the amount never joins tap; tokens
                ' "01.02 SHOP NAME *1234 -5,00" give tap "SHOP NAME" and amount "5,00" after the
                ' removals.
                Do While laskuri_erat < UBound(erat) AndAlso Not erat(laskuri_erat).StartsWith("*")
                    tap = tap & " " & erat(laskuri_erat)
                    laskuri_erat = laskuri_erat + 1
                Loop
                tap = tap.Trim
                siirroscp = ""
                euromaara = erat(UBound(erat))
                ' txtTili is not used here; the side the sign selects gets "****" and the other
                ' "????".
                If euromaara.Contains("-") Then
                    debvir = "****"
                    kredvir = "????"
                Else
                    kredvir = "****"
                    debvir = "????"
                End If

                euromaara = fe_KorvaaMerkki(euromaara, "+", "")
                euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                euromaara = fe_KorvaaMerkki(euromaara, ".", "")
                euromaara = euromaara.Trim

                ' debvir comes before kredvir in this array, the reverse of the other routines,
                ' and siirroscp is always empty.
                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, tap, siirroscp, debvir, kredvir, euromaara})

            End If
        Next

    End Sub

    Public Sub tulk_RevolutBusiness(tapa As Int32)

        Dim tilioterivit, erittelyn_paarivit() As String
        Dim laskuri As Int32
        Dim aineistorivi As String

        Dim euromaara, selitys, kredvir, paivays As String
        Dim valuvir, kulu, vuosi As String
        Dim valutus, oikeavuotinen As Boolean
        Dim alkupos As Int32, debkredvalu As String


        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))


        For laskuri = UBound(erittelyn_paarivit) To 0 Step -1

            aineistorivi = erittelyn_paarivit(laskuri)

            ' valutus is reset on every line, so only a line that passes all header checks below
            ' is treated as a transaction.
            valutus = False

            If Len(aineistorivi) > 14 Then
                ' A header has a space at index 3 and, in the eight characters from index 4, a ",
                ' " and a year from 2019 to 2030: "Mar 15, 2024" gives "15, 2024" and vuosi
                ' "2024".
                If aineistorivi.Substring(3, 1) = " " Then
                    kulu = aineistorivi.Substring(4, 8).Trim

                    If InStr(kulu, ", ") > 0 Then


                        vuosi = kulu.Substring(Len(kulu) - 4, 4)

                        Select Case vuosi

                            Case "2019", "2020", "2021", "2022", "2023", "2024", "2025", "2026", "2027", "2028", "2029", "2030"
                                oikeavuotinen = True

                            Case Else
                                oikeavuotinen = False

                        End Select

                        If oikeavuotinen = True Then
                            valutus = True

                        End If

                    End If

                End If
            End If
            ' kulu held the date fragment; clearing it keeps that text out of the fee column.
            kulu = ""

            If valutus = True Then

                ' The walk runs upward, so the line after the header is already passed; when it
                ' starts with "Fee: " it is kept in kulu and the line after it is appended to the
                ' header before the searches below.
                If laskuri < UBound(erittelyn_paarivit) AndAlso Len(erittelyn_paarivit(laskuri + 1)) > 6 Then

                    If erittelyn_paarivit(laskuri + 1).Substring(0, 5) = "Fee: " Then
                        kulu = erittelyn_paarivit(laskuri + 1)
                        If laskuri + 2 <= UBound(erittelyn_paarivit) Then aineistorivi = aineistorivi & " " & erittelyn_paarivit(laskuri + 2)
                    End If

                End If
            End If

            If valutus = True Then

                paivays = fe_augtopvm(aineistorivi.Substring(0, 12))

                ' The description ends two characters before alkupos and the amount text starts
                ' two characters after it.
                alkupos = fe_cposr(aineistorivi, "EUR")

                selitys = aineistorivi.Substring(12, alkupos - 14).Trim

                euromaara = aineistorivi.Substring(alkupos + 2).Trim
                ' InStr is 1-based, so Substring(0, alkupos + 3) keeps the dot and two decimals:
                ' "12.34 rest" gives alkupos 3 and "12.34".
                alkupos = InStr(euromaara, ".")
                euromaara = euromaara.Substring(0, alkupos + 3).Trim

                If euromaara.Contains("-") Then
                    kredvir = "????"
                    debkredvalu = txtTili.Text
                Else
                    debkredvalu = "????"
                    kredvir = txtTili.Text
                End If


                ' Only the minus is removed; the dot stays as the decimal separator, unlike the
                ' other routines.
                euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                euromaara = euromaara.Trim

                ' Substring(Len - 1) starts at the space that ends the prefix and Trim removes it,
                ' so "Payment from ABC" becomes "ABC"; at least three characters must follow the
                ' prefix.
                valuvir = "Payment from "
                If Len(selitys) > Len(valuvir) + 2 Then
                    If selitys.Substring(0, Len(valuvir)) = valuvir Then
                        selitys = selitys.Substring(Len(valuvir) - 1).Trim
                    End If
                End If

                valuvir = "To "
                If Len(selitys) > Len(valuvir) + 2 Then
                    If selitys.Substring(0, Len(valuvir)) = valuvir Then
                        selitys = selitys.Substring(Len(valuvir) - 1).Trim
                    End If
                End If

                ' With tapa = 2 and a fee line, one transaction becomes three rows: the amount
                ' against "****", the fee-adjusted amount on the other side against "****", and
                ' the fee against "????".
                If tapa = 2 Then 'Paivan kurssilla, kurssierot huomioidaan

                    If kulu <> "" Then
                        ' valuvir is reused for the fee amount and kulu for the fee row's text,
                        ' both as fe_etsiSana returns them.
                        valuvir = fe_etsiSana(kulu, 2, "€").trim 'EUR-osuus
                        kulu = fe_etsiSana(kulu, 1, ":").trim

                        ' debkredvalu is "????" only when the amount was positive, so txtTili sits
                        ' in kredvir.
                        If debkredvalu = "????" Then 'Kyseessa debet valuuttasumma
                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, "", kredvir, "****", euromaara})

                            ' The fee is added here, so 100.00 with a 1.50 fee gives "101.50";
                            ' Format uses the current culture's decimal separator.
                            euromaara = Format(fe_yleisVal(euromaara) + fe_yleisVal(valuvir), "0.00")

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, "", "****", debkredvalu, euromaara})

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, kulu, "", "????", "****", valuvir})
                        Else 'kyseessa kredvalu

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, "", "****", debkredvalu, euromaara})

                            ' For an outgoing amount the fee is subtracted instead: 100.00 less
                            ' 1.50 gives "98.50".
                            euromaara = Format(fe_yleisVal(euromaara) - fe_yleisVal(valuvir), "0.00")

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, "", kredvir, "****", euromaara})

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, kulu, "", "????", "****", valuvir})

                        End If

                    Else

                        ' Without a fee line, or with any tapa other than 2, one row is written
                        ' per transaction.
                        grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, kulu, kredvir, debkredvalu, euromaara})

                    End If

                Else


                    grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, kulu, kredvir, debkredvalu, euromaara})

                End If


            End If
        Next


    End Sub

    ''' <summary>
    ''' An amount line contains " EUR " and ends in " EUR"; its date and description are searched
    ''' for in the lines above it.
    ''' </summary>
    Public Sub tulk_transferwise()
        'Lahtee liikkeelle vikasta vientirivista.

        Dim tilioterivit, erittelyn_paarivit() As String
        Dim laskuri As Int32

        Dim selitys, debvir, kredvir, paivays As String
        Dim valuvir, rivi, euromaara As String
        Dim transex As Boolean
        Dim alkupos As Int32

        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        laskuri = UBound(erittelyn_paarivit)

        ' laskuri moves both here and in the inner search, so the outer loop resumes just above
        ' where the search stopped.
        Do While True

            rivi = erittelyn_paarivit(laskuri).Trim

            transex = False

            If Len(rivi) > 16 Then

                alkupos = InStr(rivi, " EUR ")
                If alkupos > 0 Then
                    If rivi.Substring(Len(rivi) - 4) = " EUR" Then
                        transex = True
                    End If
                End If
            End If

            If transex = True Then

                paivays = ""
                selitys = ""
                ' The amount is taken from the amount line by fe_etsiSana with word 1 and a space
                ' separator.
                euromaara = fe_etsiSana(rivi, 1, " ").trim

                ' The search stops at the first pasted line, and the description then stays
                ' empty when no prefix was found.
                Do While laskuri > 0

                    laskuri = laskuri - 1
                    rivi = erittelyn_paarivit(laskuri).Trim
                    ' The first non-empty value fe_september returns on the way up becomes the
                    ' date; later lines do not overwrite it.
                    If paivays = "" Then paivays = fe_september(rivi)


                    If rivi.StartsWith("Received money from") Then
                        ' "Received money from" is 19 characters long; InStr is 1-based, so
                        ' alkupos - 1 is where the " with reference" tail starts.
                        selitys = rivi.Substring(19).Trim
                        alkupos = InStr(selitys, " with reference")
                        If alkupos > 0 Then
                            selitys = selitys.Substring(0, alkupos - 1).Trim
                        End If

                    End If

                    If rivi.StartsWith("Card transaction of") Then
                        alkupos = InStr(rivi, " by ")
                        ' In 0-based terms alkupos + 3 is the first character after " by ".
                        selitys = rivi.Substring(alkupos + 3).Trim
                    End If

                    If rivi.StartsWith("Sent money to") Then
                        ' "Sent money to" is 13 characters long.
                        selitys = rivi.Substring(13).Trim
                    End If

                    If rivi.StartsWith("Topped up balance") Then
                        selitys = rivi
                    End If

                    If selitys <> "" Then Exit Do

                    ' Meeting another amount line first takes the line below it as the
                    ' description; laskuri steps back so that, after the outer decrement, that
                    ' amount line is read as a transaction of its own.
                    alkupos = InStr(rivi, " EUR ")
                    If alkupos > 0 Then
                        If rivi.Substring(Len(rivi) - 4) = " EUR" Then
                            selitys = erittelyn_paarivit(laskuri + 1)
                            laskuri = laskuri + 1
                            Exit Do
                        End If
                    End If

                Loop

                ' Sides are the reverse of the other routines: a minus puts txtTili in kredvir and
                ' "????" in debvir.
                If euromaara.Contains("-") Then
                    debvir = "????"
                    kredvir = txtTili.Text
                    euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                Else
                    kredvir = "????"
                    debvir = txtTili.Text
                End If
                euromaara = euromaara.Trim

                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, valuvir, debvir, kredvir, euromaara})
            End If

            laskuri = laskuri - 1

            If laskuri < 0 Then Exit Do

        Loop

    End Sub

    ''' <summary>
    ''' Lines that do not begin with a date are first joined to the line above; then the first field
    ''' and the second-to-last field give the two descriptions and the last field the amount.
    ''' </summary>
    Public Sub tulk_aktia_yr_tapmaal()

        Dim tilioterivit, erittelyn_paarivit() As String
        Dim laskuri As Int32
        Dim aineistorivi As String

        Dim selitys, debvir, kredvir, paivays As String
        Dim seliteosa1, seliteosa2, euromaara As String
        Dim kentat() As String

        tilioterivit = txtLahdeAineisto.Text

        'Varmistetaan, etta jokainen uusi rivi varmasti alkaa paivamaaralla (Nain jotkut rivit, joissa paivapvm ja tosnumero, liittyvat
        'Toiseen vierekkaiseen tapahtumaan.

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        If UBound(erittelyn_paarivit) > 0 Then

            ' The loop stops at 1 because each merge writes to laskuri - 1; going upward lets a
            ' carried line move further up when its neighbour also lacks a date.
            For laskuri = UBound(erittelyn_paarivit) To 1 Step -1

                If erittelyn_paarivit(laskuri).Length > 5 Then
                    ' A line starts with a date when its characters at indexes 2 and 5 are dots,
                    ' as in "05.03.2024"; emptied lines fail the length test below.
                    If erittelyn_paarivit(laskuri).Substring(2, 1) <> "." Or erittelyn_paarivit(laskuri).Substring(5, 1) <> "." Then
                        ' The pieces are joined with no separator added between them.
                        erittelyn_paarivit(laskuri - 1) = erittelyn_paarivit(laskuri - 1) & erittelyn_paarivit(laskuri)
                        erittelyn_paarivit(laskuri) = ""

                    End If

                End If

            Next
        End If


        For laskuri = erittelyn_paarivit.Length - 1 To 0 Step -1

            aineistorivi = erittelyn_paarivit(laskuri)

            If aineistorivi.Length >= 10 Then

                paivays = aineistorivi.Substring(0, 10).Trim
                selitys = aineistorivi.Substring(10, aineistorivi.Length - 10)
                selitys = selitys.Trim

                selitys = fe_KorvaaMerkki(selitys, "   ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, "  ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, Chr(9), Chr(255))

                kentat = selitys.Split(Chr(255))

                seliteosa1 = kentat(0).Trim
                seliteosa2 = kentat(UBound(kentat) - 1).Trim

                If kentat(UBound(kentat)).Contains("-") Then
                    debvir = txtTili.Text
                    kredvir = "????"
                Else
                    kredvir = txtTili.Text
                    debvir = "????"
                End If

                ' Minus, dots and spaces are removed, so "-1.234,56" and "1 234,56" both become
                ' "1234,56".
                euromaara = fe_KorvaaMerkki(kentat(UBound(kentat)), "-", "")
                euromaara = fe_KorvaaMerkki(euromaara, ".", "")
                euromaara = fe_KorvaaMerkki(euromaara, " ", "")
                euromaara = euromaara.Trim

                ' kredvir comes before debvir here, as in the first three routines.
                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, seliteosa1, seliteosa2, kredvir, debvir, euromaara})

            End If

        Next

    End Sub



End Class
