Imports TapahtumatNetistaTaldaniaKirjanpitoon.yhteiset

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    Public Sub tulk_nordea_hlo_tapmaal()

        Dim tilioterivit, erittelyn_paarivit(), erittelyn_paarit() As String
        Dim laskuri_e_1 As Int32
        Dim aineistorivi_6 As String

        Dim euromaara, selitys, debvir, kredvir, paivays, tilinumero_1 As String
        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        ' Lines are read from last to first, so the grid gets them in reverse paste order. The
        ' text is split on LF only, and Trim removes any trailing CR.
        For laskuri_e_1 = UBound(erittelyn_paarivit) To 0 Step -1

            aineistorivi_6 = erittelyn_paarivit(laskuri_e_1).Trim

            If aineistorivi_6.Length >= 12 Then
                paivays = aineistorivi_6.Substring(0, 10).Trim

                selitys = aineistorivi_6.Substring(12, aineistorivi_6.Length - 12)

                selitys = fe_KorvaaMerkki(selitys, "  ", Chr(255))

                ' Chr(255) serves as the field separator, so a real Chr(255) in the pasted text
                ' would also split here. The first three fields are the account, the description
                ' and the amount.
                erittelyn_paarit = selitys.Split(Chr(255))

                tilinumero_1 = erittelyn_paarit(0).Trim
                selitys = erittelyn_paarit(1).Trim
                euromaara = erittelyn_paarit(2).Trim


                ' A minus anywhere in the amount puts the form's account into debvir, otherwise
                ' into kredvir. "????" marks the side left to fill in.
                If euromaara.Contains("-") Then
                    debvir = txtTili.Text
                    kredvir = "????"
                Else
                    kredvir = txtTili.Text
                    debvir = "????"
                End If

                ' The last character is dropped. For example, "1.234,50-" becomes "1.234,50", and
                ' removing the signs and dots then gives "1234,50". The decimal comma is kept.
                euromaara = euromaara.Substring(0, euromaara.Length - 1)


                euromaara = fe_KorvaaMerkki(euromaara, "+", "")
                euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                euromaara = fe_KorvaaMerkki(euromaara, ".", "")
                euromaara = euromaara.Trim

                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, tilinumero_1, kredvir, debvir, euromaara})

            End If

        Next

    End Sub

    Public Sub tulk_alands_yr_tapmaal()

        Dim tilioterivit, erittelyn_paarivit(), erittelyn_paarit() As String
        Dim laskuri_e_1 As Int32
        Dim aineistorivi_6 As String

        Dim euromaara, selitys, debvir, kredvir, paivays, tilinumero_1 As String
        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        For laskuri_e_1 = UBound(erittelyn_paarivit) To 0 Step -1

            aineistorivi_6 = erittelyn_paarivit(laskuri_e_1)

            If aineistorivi_6.Length >= 10 Then
                paivays = aineistorivi_6.Substring(0, 10).Trim

                selitys = aineistorivi_6.Substring(10, aineistorivi_6.Length - 10).Trim

                ' Longer runs are replaced first so a wide gap becomes a single separator.
                ' Replacing two spaces first would turn six spaces into three separators with
                ' empty fields between them.
                selitys = fe_KorvaaMerkki(selitys, "      ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, "     ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, "    ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, "  ", Chr(255))

                erittelyn_paarit = selitys.Split(Chr(255))

                ' In this format the amount comes first, then the account, then the description.
                euromaara = erittelyn_paarit(0).Trim
                euromaara = SisainenTrim(euromaara)
                tilinumero_1 = erittelyn_paarit(1).Trim
                selitys = erittelyn_paarit(2).Trim


                If euromaara.Contains("-") Then
                    debvir = txtTili.Text
                    kredvir = "????"
                Else
                    kredvir = txtTili.Text
                    debvir = "????"
                End If

                ' Here the first character of the amount is dropped instead of the last.
                euromaara = euromaara.Substring(1, euromaara.Length - 1)


                euromaara = fe_KorvaaMerkki(euromaara, "+", "")
                euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                euromaara = fe_KorvaaMerkki(euromaara, ".", "")
                euromaara = euromaara.Trim

                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, tilinumero_1, kredvir, debvir, euromaara})

            End If

        Next

    End Sub

    Public Sub tulk_spankki_hlo_tapmaal()
        Dim tilioterivit, erittelyn_paarivit() As String
        Dim laskuri_e_1 As Int32

        Dim euromaara, selitys, debvir, kredvir, paivays As String
        Dim rivi_5, aineistorivi_6, tap_2, siirroscp As String
        Dim taplisatty, siirroslisatty As Boolean
        Dim eropos_3() As String

        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        For laskuri_e_1 = UBound(erittelyn_paarivit) To 0 Step -1

            aineistorivi_6 = erittelyn_paarivit(laskuri_e_1)

            If aineistorivi_6.Length >= 10 Then

                rivi_5 = aineistorivi_6

                ' Longest runs first, for the same reason as in the other formats, so each gap
                ' gives exactly one separator.
                rivi_5 = fe_KorvaaMerkki(rivi_5, "      ", Chr(255))
                rivi_5 = fe_KorvaaMerkki(rivi_5, "     ", Chr(255))
                rivi_5 = fe_KorvaaMerkki(rivi_5, "    ", Chr(255))
                rivi_5 = fe_KorvaaMerkki(rivi_5, "   ", Chr(255))
                rivi_5 = fe_KorvaaMerkki(rivi_5, "  ", Chr(255))

                taplisatty = False
                siirroslisatty = False

                ' Tab and asterisk are checked before tabs become separators. Each one adds a
                ' field and shifts the transaction and counterparty indexes by one.
                If rivi_5.Contains(Chr(9)) Then
                    taplisatty = True
                End If

                If rivi_5.Contains("*") Then
                    siirroslisatty = True
                End If


                rivi_5 = fe_KorvaaMerkki(rivi_5, Chr(9), Chr(255))

                eropos_3 = rivi_5.Split(Chr(255))

                paivays = eropos_3(0).Trim

                ' Lines whose first field is not a date, such as headings, add no row.
                If fe_isdate(paivays) Then
                    selitys = eropos_3(1).Trim
                    If taplisatty Then
                        If siirroslisatty Then
                            tap_2 = eropos_3(4).Trim
                            siirroscp = eropos_3(5).Trim
                        Else
                            tap_2 = eropos_3(3).Trim
                            siirroscp = eropos_3(4).Trim
                        End If
                    Else
                        If siirroslisatty Then
                            tap_2 = eropos_3(3).Trim
                            siirroscp = eropos_3(4).Trim
                        Else
                            tap_2 = eropos_3(2).Trim
                            siirroscp = eropos_3(3).Trim
                        End If
                    End If

                    ' Field 1 holds the signed amount in this format, so the sign is read from it
                    ' and its first character is dropped below.
                    If selitys.Contains("-") Then
                        debvir = txtTili.Text
                        kredvir = "????"
                    Else
                        kredvir = txtTili.Text
                        debvir = "????"
                    End If

                    euromaara = selitys.Substring(1, selitys.Length - 1)
                    euromaara = fe_KorvaaMerkki(euromaara, "+", "")
                    euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                    euromaara = fe_KorvaaMerkki(euromaara, ".", "")
                    euromaara = euromaara.Trim

                    grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, siirroscp, tap_2, kredvir, debvir, euromaara})
                End If
            End If

        Next

    End Sub

    Public Sub tulk_spankki_hlo_visa_pdf_tapmaal()
        Dim tilioterivit, erittelyn_paarivit() As String, laskuri_e_1 As Int32
        Dim debvir, kredvir, paivays, eurom_2 As String
        Dim aineistorivi_6, tap_2, siirroscp As String, erat() As String, laskuri_erat_2 As Int32

        tilioterivit = txtLahdeAineisto.Text


        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        ' This format is read top to bottom, unlike the others.
        For laskuri_e_1 = 0 To UBound(erittelyn_paarivit)

            aineistorivi_6 = erittelyn_paarivit(laskuri_e_1)

            If aineistorivi_6.Length >= 10 Then

                erat = aineistorivi_6.Split(Chr(32))

                paivays = erat(0)
                tap_2 = ""
                laskuri_erat_2 = 1
                ' The words after the date form the description up to a word starting with "*" or
                ' up to the last word. The last word is always taken as the amount.
                Do While laskuri_erat_2 < UBound(erat) AndAlso Not erat(laskuri_erat_2).StartsWith("*")
                    tap_2 = tap_2 & " " & erat(laskuri_erat_2)
                    laskuri_erat_2 = laskuri_erat_2 + 1
                Loop
                tap_2 = tap_2.Trim
                siirroscp = ""
                eurom_2 = erat(UBound(erat))
                If eurom_2.Contains("-") Then
                    ' This format writes "****" on the side where the others use the form's
                    ' account.
                    debvir = "****"
                    kredvir = "????"
                Else
                    kredvir = "****"
                    debvir = "????"
                End If

                eurom_2 = fe_KorvaaMerkki(eurom_2, "+", "")
                eurom_2 = fe_KorvaaMerkki(eurom_2, "-", "")
                eurom_2 = fe_KorvaaMerkki(eurom_2, ".", "")
                eurom_2 = eurom_2.Trim

                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, tap_2, siirroscp, debvir, kredvir, eurom_2})

            End If
        Next

    End Sub

    ''' <summary>
    ''' tapa 2 writes a foreign-currency transaction with a fee as three rows. Any other value
    ''' writes one row per transaction.
    ''' </summary>
    Public Sub tulk_RevolutBusiness(tapa As Int32)

        Dim tilioterivit, erittelyn_paarivit() As String
        Dim laskuri_e_1 As Int32
        Dim aineistorivi_6 As String

        Dim euromaara, selitys, kredvir, paivays As String
        Dim valuvir_2, kustp_4, vuosi_1 As String
        Dim valutus_1, oikeavuotinen As Boolean
        Dim alkupos As Int32, debkredvalu As String


        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))


        For laskuri_e_1 = UBound(erittelyn_paarivit) To 0 Step -1

            aineistorivi_6 = erittelyn_paarivit(laskuri_e_1)

            valutus_1 = False

            If Len(aineistorivi_6) > 14 Then
                ' A transaction line has a space at index 3, and the next eight characters hold ",
                ' " and end in a year from 2019 to 2030.
                If aineistorivi_6.Substring(3, 1) = " " Then
                    kustp_4 = aineistorivi_6.Substring(4, 8).Trim

                    If InStr(kustp_4, ", ") > 0 Then


                        vuosi_1 = kustp_4.Substring(Len(kustp_4) - 4, 4)

                        Select Case vuosi_1

                            Case "2019", "2020", "2021", "2022", "2023", "2024", "2025", "2026", "2027", "2028", "2029", "2030"
                                oikeavuotinen = True

                            Case Else
                                oikeavuotinen = False

                        End Select

                        If oikeavuotinen = True Then
                            valutus_1 = True

                        End If

                    End If

                End If
            End If
            kustp_4 = ""

            If valutus_1 = True Then

                ' Because rows are read bottom-up, the following lines were already visited. When
                ' a "Fee: " line follows, it is kept for the fee rows, and the line after it is
                ' appended to this row's text.
                If laskuri_e_1 < UBound(erittelyn_paarivit) AndAlso Len(erittelyn_paarivit(laskuri_e_1 + 1)) > 6 Then

                    If erittelyn_paarivit(laskuri_e_1 + 1).Substring(0, 5) = "Fee: " Then
                        kustp_4 = erittelyn_paarivit(laskuri_e_1 + 1)
                        If laskuri_e_1 + 2 <= UBound(erittelyn_paarivit) Then aineistorivi_6 = aineistorivi_6 & " " & erittelyn_paarivit(laskuri_e_1 + 2)
                    End If

                End If
            End If

            If valutus_1 = True Then

                ' The first 12 characters hold the date text.
                paivays = fe_augtopvm(aineistorivi_6.Substring(0, 12))

                alkupos = fe_cposr(aineistorivi_6, "EUR")

                selitys = aineistorivi_6.Substring(12, alkupos - 14).Trim

                euromaara = aineistorivi_6.Substring(alkupos + 2).Trim
                ' Only two digits after the decimal point are kept. For example, in "12.50 EUR
                ' 100.00" the dot is at 1-based position 3, so Substring(0, 6) gives "12.50". The
                ' dot is a decimal point here and is not removed.
                alkupos = InStr(euromaara, ".")
                euromaara = euromaara.Substring(0, alkupos + 3).Trim

                If euromaara.Contains("-") Then
                    kredvir = "????"
                    debkredvalu = txtTili.Text
                Else
                    debkredvalu = "????"
                    kredvir = txtTili.Text
                End If


                euromaara = fe_KorvaaMerkki(euromaara, "-", "")
                euromaara = euromaara.Trim

                valuvir_2 = "Payment from "
                If Len(selitys) > Len(valuvir_2) + 2 Then
                    If selitys.Substring(0, Len(valuvir_2)) = valuvir_2 Then
                        ' Substring from length minus one starts at the prefix's trailing space,
                        ' which Trim then drops. The length guard makes sure some text remains
                        ' after the prefix.
                        selitys = selitys.Substring(Len(valuvir_2) - 1).Trim
                    End If
                End If

                valuvir_2 = "To "
                If Len(selitys) > Len(valuvir_2) + 2 Then
                    If selitys.Substring(0, Len(valuvir_2)) = valuvir_2 Then
                        selitys = selitys.Substring(Len(valuvir_2) - 1).Trim
                    End If
                End If

                ' With a fee, the second row carries the amount adjusted by the fee's EUR part.
                ' For example, 100.00 with a fee of 1.50 gives 101.50 on the debit side or 98.50
                ' on the credit side, and the third row books the fee itself.
                If tapa = 2 Then 'Paivan kurssilla, kurssierot huomioidaan

                    If kustp_4 <> "" Then
                        valuvir_2 = fe_etsiSana(kustp_4, 2, "€").trim 'EUR-osuus
                        kustp_4 = fe_etsiSana(kustp_4, 1, ":").trim

                        If debkredvalu = "????" Then 'Kyseessa debet valuuttasumma
                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, "", kredvir, "****", euromaara})

                            ' Format "0.00" writes the decimal separator of the current culture.
                            euromaara = Format(fe_yleisVal(euromaara) + fe_yleisVal(valuvir_2), "0.00")

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, "", "****", debkredvalu, euromaara})

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, kustp_4, "", "????", "****", valuvir_2})
                        Else 'kyseessa kredvalu

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, "", "****", debkredvalu, euromaara})

                            euromaara = Format(fe_yleisVal(euromaara) - fe_yleisVal(valuvir_2), "0.00")

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, "", kredvir, "****", euromaara})

                            grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, kustp_4, "", "????", "****", valuvir_2})

                        End If

                    Else

                        grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, kustp_4, kredvir, debkredvalu, euromaara})

                    End If

                Else


                    grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, kustp_4, kredvir, debkredvalu, euromaara})

                End If


            End If
        Next


    End Sub

    Public Sub tulk_transferwise()
        'Lahtee liikkeelle vikasta vientirivista.

        Dim tilioterivit, erittelyn_paarivit() As String
        Dim laskuri_e_1 As Int32

        Dim selitys, debvir, kredvir, paivays As String
        Dim valuvir_2, rivi_5, tilino_1 As String
        Dim transex As Boolean
        Dim alkupos_5 As Int32

        tilioterivit = txtLahdeAineisto.Text

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        laskuri_e_1 = UBound(erittelyn_paarivit)

        Do While True

            rivi_5 = erittelyn_paarivit(laskuri_e_1).Trim

            transex = False

            ' An amount line is longer than 16 characters, contains " EUR " and ends with " EUR".
            ' Its first word is the signed amount.
            If Len(rivi_5) > 16 Then

                alkupos_5 = InStr(rivi_5, " EUR ")
                If alkupos_5 > 0 Then
                    If rivi_5.Substring(Len(rivi_5) - 4) = " EUR" Then
                        transex = True
                    End If
                End If
            End If

            If transex = True Then

                paivays = ""
                selitys = ""
                tilino_1 = fe_etsiSana(rivi_5, 1, " ").trim

                ' The search stops at the first pasted line, and the description then stays
                ' empty when no prefix was found.
                Do While laskuri_e_1 > 0

                    laskuri_e_1 = laskuri_e_1 - 1
                    rivi_5 = erittelyn_paarivit(laskuri_e_1).Trim
                    ' The date comes from the first line above the amount for which fe_september
                    ' gives a non-empty result.
                    If paivays = "" Then paivays = fe_september(rivi_5)


                    If rivi_5.StartsWith("Received money from") Then
                        selitys = rivi_5.Substring(19).Trim
                        alkupos_5 = InStr(selitys, " with reference")
                        If alkupos_5 > 0 Then
                            selitys = selitys.Substring(0, alkupos_5 - 1).Trim
                        End If

                    End If

                    If rivi_5.StartsWith("Card transaction of") Then
                        alkupos_5 = InStr(rivi_5, " by ")
                        selitys = rivi_5.Substring(alkupos_5 + 3).Trim
                    End If

                    If rivi_5.StartsWith("Sent money to") Then
                        selitys = rivi_5.Substring(13).Trim
                    End If

                    If rivi_5.StartsWith("Topped up balance") Then
                        selitys = rivi_5
                    End If

                    If selitys <> "" Then Exit Do

                    alkupos_5 = InStr(rivi_5, " EUR ")
                    If alkupos_5 > 0 Then
                        If rivi_5.Substring(Len(rivi_5) - 4) = " EUR" Then
                            ' When no known prefix is found before the next amount line, the line
                            ' just below that amount line becomes the description.
                            selitys = erittelyn_paarivit(laskuri_e_1 + 1)
                            ' Stepping forward one lets the outer decrement land on that amount
                            ' line, so it is processed as its own transaction.
                            laskuri_e_1 = laskuri_e_1 + 1
                            Exit Do
                        End If
                    End If

                Loop

                ' Unlike the other formats, a minus puts the form's account into kredvir here.
                If tilino_1.Contains("-") Then
                    debvir = "????"
                    kredvir = txtTili.Text
                    tilino_1 = fe_KorvaaMerkki(tilino_1, "-", "")
                Else
                    kredvir = "????"
                    debvir = txtTili.Text
                End If
                tilino_1 = tilino_1.Trim

                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, selitys, valuvir_2, debvir, kredvir, tilino_1})
            End If

            laskuri_e_1 = laskuri_e_1 - 1

            If laskuri_e_1 < 0 Then Exit Do

        Loop

    End Sub

    Public Sub tulk_aktia_yr_tapmaal()

        Dim tilioterivit, erittelyn_paarivit() As String
        Dim laskuri_e_1 As Int32
        Dim aineistorivi_6 As String

        Dim selitys, debvir, kredvir, paivays As String
        Dim seliteosa1_5, seliteosa2_6, eurom_2 As String
        Dim tilinfaktottu() As String

        tilioterivit = txtLahdeAineisto.Text

        'Varmistetaan, etta jokainen uusi rivi varmasti alkaa paivamaaralla (Nain jotkut rivit, joissa paivapvm ja tosnumero, liittyvat
        'Toiseen vierekkaiseen tapahtumaan.

        erittelyn_paarivit = tilioterivit.Split(Chr(10))

        If UBound(erittelyn_paarivit) > 0 Then

            For laskuri_e_1 = UBound(erittelyn_paarivit) To 1 Step -1

                If erittelyn_paarivit(laskuri_e_1).Length > 5 Then
                    If erittelyn_paarivit(laskuri_e_1).Substring(2, 1) <> "." Or erittelyn_paarivit(laskuri_e_1).Substring(5, 1) <> "." Then
                        erittelyn_paarivit(laskuri_e_1 - 1) = erittelyn_paarivit(laskuri_e_1 - 1) & erittelyn_paarivit(laskuri_e_1)
                        erittelyn_paarivit(laskuri_e_1) = ""

                    End If

                End If

            Next
        End If


        ' Blanked continuation lines are shorter than 10 characters and add no row.
        For laskuri_e_1 = erittelyn_paarivit.Length - 1 To 0 Step -1

            aineistorivi_6 = erittelyn_paarivit(laskuri_e_1)

            If aineistorivi_6.Length >= 10 Then

                paivays = aineistorivi_6.Substring(0, 10).Trim
                selitys = aineistorivi_6.Substring(10, aineistorivi_6.Length - 10)
                selitys = selitys.Trim

                selitys = fe_KorvaaMerkki(selitys, "   ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, "  ", Chr(255))
                selitys = fe_KorvaaMerkki(selitys, Chr(9), Chr(255))

                tilinfaktottu = selitys.Split(Chr(255))

                seliteosa1_5 = tilinfaktottu(0).Trim
                ' The first field is the first description part, the second-to-last field the
                ' second part, and the last field the signed amount.
                seliteosa2_6 = tilinfaktottu(UBound(tilinfaktottu) - 1).Trim

                If tilinfaktottu(UBound(tilinfaktottu)).Contains("-") Then
                    debvir = txtTili.Text
                    kredvir = "????"
                Else
                    kredvir = txtTili.Text
                    debvir = "????"
                End If

                ' Dots and spaces are both removed as thousand separators. For example, "-1
                ' 234.50" would lose its dot, so the format is expected to use a decimal comma:
                ' "-1.234,50" becomes "1234,50".
                eurom_2 = fe_KorvaaMerkki(tilinfaktottu(UBound(tilinfaktottu)), "-", "")
                eurom_2 = fe_KorvaaMerkki(eurom_2, ".", "")
                eurom_2 = fe_KorvaaMerkki(eurom_2, " ", "")
                eurom_2 = eurom_2.Trim

                grd.Rows.Add(New Object() {txtTosno.Text, paivays, txtLaji.Text, txtKustP.Text, txtLsno.Text, seliteosa1_5, seliteosa2_6, kredvir, debvir, eurom_2})

            End If

        Next

    End Sub



End Class
