' Turns statement text pasted into txtLahdeAineisto into rows of grd, with one routine for each
' text layout. Each routine splits the text on line feeds, finds transaction lines by fixed
' character positions or by a dot pattern, and adds one row per transaction. The first column
' always comes from txtTosno. Where a date lacks its year, txtVuosi.Text is appended, so that
' field should be filled first. In every routine, a minus sign in the amount puts txtTili.Text in
' the ninth column and "????" in the eighth; without the sign the two swap.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works in two passes. The first keeps only lines outside header blocks and copies them into
    ''' lin from index 1. The second walks lin, reads fixed columns from each dated line and adds
    ''' one grid row per transaction.
    ''' </summary>
    Sub tulk_nordea_cn_tiliote_txt()
        Dim lin() As String = {""}
        Dim tap As Integer, tok_lin As String, s As String, p As Integer
        Dim laskuri As Integer, paiva As String, SaajanNimi As String, Maksajanlili As String, viite As String
        Dim jaa As Boolean, apurivi As String, x As Integer
        Dim selite As String
        Dim seuraavarivi As String
        Dim rivit() As String
        s = txtLahdeAineisto.Text
        s = s.Replace(vbCr, "")
        rivit = s.Split(vbLf)
        Dim linut As List(Of String)
        linut = New List(Of String)

        ' laskuri counts rule lines that start with underscores. jaa is never cleared per line, so
        ' once set, every later line is dropped until laskuri reaches 2 again. The first rule line
        ' starts a skip, the second ends it, and the line after the second is kept again.
        laskuri = 0
        jaa = False
        For tap = 0 To UBound(rivit)
            ' If the line right after a block's closing rule carries both column heading words,
            ' laskuri drops back to 1 and skipping continues until the next rule line.
            If rivit(tap).Contains("Arkistointitunnus") And rivit(tap).Contains("Tiliöinti") And laskuri = 2 Then
                jaa = True
                laskuri = 1
            End If
            If laskuri = 2 Then
                jaa = False
                laskuri = 0
            End If
            If laskuri = 1 Then
                jaa = True
            End If

            If tap > 0 Then
                If rivit(tap).Length > 5 Then
                    If rivit(tap).Contains("Nordea Pankki Suomi Oyj Y-tunn") Then
                        jaa = True
                    End If
                End If
                ' A one-character line sets jaa, and it stays set until the rule-line count next
                ' reaches 2.
                If rivit(tap).Length = 1 Then
                    jaa = True
                End If

            Else
                If rivit(tap).Contains("Nordea Pankki Suomi Oyj Y-tunn") Then
                    jaa = True
                End If
            End If

            If rivit(tap).Length > 5 Then
                If rivit(tap).Trim.StartsWith("_________") Then
                    laskuri += 1
                End If

            End If

            If jaa = False Then
                linut.Add(rivit(tap))
            End If

        Next

        ' lin keeps its empty slot 0 from the initializer, and the kept lines start at index 1. A
        ' real line is therefore never at p = 0, so lin(p - 1) below always exists.
        x = 0
        For tap = 0 To linut.Count - 1
            x += 1
            ReDim Preserve lin(x)
            lin(x) = linut(tap)

        Next

        Dim IkkunanRivi As String

        p = -1
        Do While p < UBound(lin)
            p += 1

            IkkunanRivi = lin(p)
            If IkkunanRivi.Length > 60 Then

                If p > 0 Then
                    If lin(p - 1).Length > 60 Then

                        apurivi = lin(p - 1).Substring(60)
                    Else
                        apurivi = ""
                    End If
                Else
                    apurivi = ""
                End If


                ' A transaction line has a "dd.mm." date at columns 27 to 32, with spaces at 26
                ' and 33. Its amount is at column 60 onward, on this line or on the previous one
                ' (apurivi). The line is used only when fe_yleisVal gives a nonzero value for one
                ' of those.
                If IkkunanRivi.Substring(26, 1) = " " And IkkunanRivi.Substring(29, 1) = "." And
                        IkkunanRivi.Substring(32, 1) = "." And
                        IkkunanRivi.Substring(33, 1) = " " And
                        (EuroYht.fe_yleisVal(IkkunanRivi.Substring(60)) <> 0.0 Or EuroYht.fe_yleisVal(apurivi) <> 0.0) Then

                    paiva = IkkunanRivi.Substring(27, 6).Trim & txtVuosi.Text

                    selite = IkkunanRivi.Substring(60).Trim
                    ' An empty column 60 means the amount is on the previous line. In that layout
                    ' the name is one line down and the account two lines down, with seven-space
                    ' runs removed. Otherwise the name is two lines down and the account four
                    ' lines down.
                    If selite = "" Then

                        selite = lin(p - 1).Substring(60).Trim

                        SaajanNimi = lin(p + 1).Trim

                        Maksajanlili = lin(p + 2).Trim
                        Maksajanlili = Maksajanlili.Replace("       ", "")
                    Else
                        SaajanNimi = lin(p + 2).Trim

                        Maksajanlili = ilmanEtunollia(lin(p + 4).Trim)
                    End If
                    ' These three suffixes are removed from the name before trimming, so "NAME /J"
                    ' becomes "NAME".
                    SaajanNimi = SaajanNimi.Replace(" /A", "")
                    SaajanNimi = SaajanNimi.Replace(" /J", "")
                    SaajanNimi = SaajanNimi.Replace(" /K", "")

                    SaajanNimi = SaajanNimi.Trim

                    Dim Kohdistuskoodi As String
                    Dim Tilinumero As String
                    If selite.Contains("-") Then
                        Kohdistuskoodi = txtTili.Text
                        Tilinumero = "????"
                    Else
                        Tilinumero = txtTili.Text
                        Kohdistuskoodi = "????"
                    End If

                    selite = yhteiset.fe_KorvaaMerkki(selite, "-", "")
                    selite = yhteiset.fe_KorvaaMerkki(selite, "+", "")
                    selite = yhteiset.fe_KorvaaMerkki(selite, ".", "")
                    selite = selite.Trim

                    grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text,
                    SaajanNimi, Maksajanlili,
                    Tilinumero, Kohdistuskoodi, selite)

                    ' The next line is padded with 35 spaces so the column tests up to index 33
                    ' stay in range for short lines. If that line also has the date pattern, p
                    ' moves on two extra lines so those lines are not examined as transactions.
                    seuraavarivi = lin(p + 1) & Space(35)
                    If seuraavarivi.Substring(26, 1) = " " And seuraavarivi.Substring(29, 1) = "." And
                        seuraavarivi.Substring(32, 1) = "." And
                        seuraavarivi.Substring(33, 1) = " " Then
                        p += 2
                    End If
                End If

            End If
        Loop

    End Sub
    ''' <summary>
    ''' First joins physical lines into one record per date. It then walks the records from last to
    ''' first, so grid rows come out in reverse text order.
    ''' </summary>
    Sub tulk_aktia_hlo_tapmaal()

        Dim lin() As String
        Dim Rivi1 As String
        Dim HloRivi As String
        Dim Tap As String

        Rivi1 = txtLahdeAineisto.Text

        lin = Rivi1.Split(vbLf)
        Dim HloRivit As String = lin(0)

        Dim Laskuri As Integer
        For Laskuri = 1 To UBound(lin)
            ' A line starting with "dd." and "mm." (dots at 2 and 5) opens a new record. Shorter
            ' lines and all other lines are appended to the current record without a separator.
            If lin(Laskuri).Length < 10 Then
                HloRivit = HloRivit & lin(Laskuri)
            Else
                If lin(Laskuri).Substring(2, 1) = "." And lin(Laskuri).Substring(5, 1) = "." Then
                    HloRivit = HloRivit & vbLf & lin(Laskuri)
                Else
                    HloRivit = HloRivit & lin(Laskuri)
                End If
            End If
        Next
        Dim HloLinjat() As String = HloRivit.Split(vbLf)

        For Laskuri = UBound(HloLinjat) To 0 Step -1
            HloRivi = HloLinjat(Laskuri)

            ' Records under 12 characters have no text after the date column and are skipped.
            If HloRivi.Length < 12 Then Continue For

            Tap = HloRivi.Substring(0, 10).Trim

            Dim Selite As String = HloRivi.Substring(12, HloRivi.Length - 12) 'Teksti tyhjä jos on Asiakkaan tunniste

            ' Runs of three spaces and then runs of two become Chr(255) separators, while single
            ' spaces stay inside fields. For example, "AA   BB  -12,50" splits into "AA", "BB" and
            ' "-12,50". A run of five spaces yields an empty field.
            Selite = yhteiset.fe_KorvaaMerkki(Selite, "   ", Chr(255))
            Selite = yhteiset.fe_KorvaaMerkki(Selite, "  ", Chr(255))
            Dim apulisa() As String = Selite.Split(Chr(255))

            ' The first field is the name, the second-to-last the payer text, and the last the
            ' amount, whose sign picks the account columns.
            Dim Saaja As String = apulisa(0).Trim

            Dim Maksaja As String = apulisa(UBound(apulisa) - 1).Trim


            Dim Maksajanlili As String
            Dim Kohdistuskoodi As String

            If apulisa(UBound(apulisa)).Contains("-") Then
                Kohdistuskoodi = txtTili.Text
                Maksajanlili = "????"
            Else
                Maksajanlili = txtTili.Text
                Kohdistuskoodi = "????"
            End If


            Dim summa As String = yhteiset.fe_KorvaaMerkki(apulisa(UBound(apulisa)), "-", "")
            summa = yhteiset.fe_KorvaaMerkki(summa, ".", "")
            summa = summa.Trim

            grd.Rows.Add(txtTosno.Text, Tap, txtLaji.Text, txtKustP.Text, txtLsno.Text,
                    Saaja, Maksaja, Maksajanlili, Kohdistuskoodi, summa)

        Next

    End Sub
    ''' <summary>
    ''' Joins lines into dated records exactly as tulk_aktia_hlo_tapmaal does. Here, though, single
    ''' spaces also become separators, so each word is its own field. The amount and payer are found
    ''' by scanning back from the end.
    ''' </summary>
    Sub tulk_aktia_hlo_etsitapmaal()

        Dim lin() As String
        Dim Rivi1 As String
        Dim HloRivi As String
        Dim Tap As String

        Rivi1 = txtLahdeAineisto.Text

        lin = Rivi1.Split(vbLf)
        Dim HloRivit As String = lin(0)

        Dim Laskuri As Integer
        For Laskuri = 1 To UBound(lin)
            If lin(Laskuri).Length < 10 Then
                HloRivit = HloRivit & lin(Laskuri)
            Else
                If lin(Laskuri).Substring(2, 1) = "." And lin(Laskuri).Substring(5, 1) = "." Then
                    HloRivit = HloRivit & vbLf & lin(Laskuri)
                Else
                    HloRivit = HloRivit & lin(Laskuri)
                End If
            End If
        Next
        Dim HloLinjat() As String = HloRivit.Split(vbLf)

        For Laskuri = UBound(HloLinjat) To 0 Step -1
            HloRivi = HloLinjat(Laskuri)

            ' Records under 12 characters carry no text after the date and are skipped.
            If HloRivi.Length < 12 Then Continue For

            Tap = HloRivi.Substring(0, 10).Trim

            Dim Selite As String = HloRivi.Substring(12, HloRivi.Length - 12).Trim

            Selite = yhteiset.fe_KorvaaMerkki(Selite, "   ", Chr(255))
            Selite = yhteiset.fe_KorvaaMerkki(Selite, "  ", Chr(255))
            Selite = yhteiset.fe_KorvaaMerkki(Selite, " ", Chr(255))
            Dim apulisa() As String = Selite.Split(Chr(255))

            Dim Saaja As String = ""

            ' The amount starts as the last field. Earlier fields of one to four characters that
            ' fe_vainNumeroitaTaiMiinus accepts are prepended, which rejoins a space-grouped
            ' amount. For example, "PAYER", "1", "250,00" gives Summa "1250,00". The first field
            ' that fails stops the scan and becomes the payer.
            Dim Summa As String = apulisa(UBound(apulisa))
            Dim Maksaja As String
            Dim N As Integer = UBound(apulisa) - 1
            Dim Etsi As String = apulisa(N)
            ' N > 0 keeps field 0 out of the amount. If the scan reaches it, field 0 becomes the
            ' payer and the name stays empty.
            Do While N > 0 And Etsi.Length <= 4 And Etsi.Length >= 1 And EuroYht.fe_vainNumeroitaTaiMiinus(Etsi)
                Summa = Etsi & Summa
                N -= 1
                Etsi = apulisa(N)
            Loop
            ' Saaja is every field before the payer, each followed by a space.
            For I = 0 To N - 1
                Saaja = Saaja & apulisa(I).Trim & " "
            Next

            Maksaja = Etsi

            Dim Maksajanlili As String
            Dim Kohdistuskoodi As String

            If Summa.Contains("-") Then
                Kohdistuskoodi = txtTili.Text
                Maksajanlili = "????"
            Else
                Maksajanlili = txtTili.Text
                Kohdistuskoodi = "????"
            End If
            Summa = yhteiset.fe_KorvaaMerkki(Summa, "-", "")
            Summa = yhteiset.fe_KorvaaMerkki(Summa, ".", "")
            Summa = Summa.Trim

            grd.Rows.Add(txtTosno.Text, Tap, txtLaji.Text, txtKustP.Text, txtLsno.Text,
                    Saaja, Maksaja, Maksajanlili, Kohdistuskoodi, Summa)

        Next

    End Sub


    ''' <summary>
    ''' Reads records backward from the end. indeksi points at a record's amount line, and ind is
    ''' moved up to the nearest line with dots at positions 2 and 5. The name is then read from the
    ''' line after that dated line and the date from the line before it.
    ''' </summary>
    Sub tulk_op_hlo_tapmaal_selain2() 'sama tulkki kuin viimeisessä formissa
        Dim lin() As String
        Dim rivi As String, Maksett_Paiva As String
        Dim indeksi As Integer, ind As Integer
        Dim vastaanottaja As String, tap As String
        Dim viite As String
        Dim maara As Integer, mk As String
        Dim Maksaja As String, Maksaja_Tili As String
        Dim ii As Integer, c As String, Summa As String = ""

        rivi = txtLahdeAineisto.Text
        lin = rivi.Split(vbLf)

        indeksi = UBound(lin)
        ' Trailing lines shorter than six characters are passed over, so the first indeksi is the
        ' last line with content.
        Do While lin(indeksi).Length < 6 'tyhjä tunnistetta, voi olla samallakin
            indeksi -= 1 '7.12.2013
        Loop
        Do While indeksi > 0
            ind = indeksi 'Nyt ind on tapahtumapäivän indeksi
            ' Six spaces of padding keep Substring(5, 1) in range for short lines.
            rivi = lin(ind) & "      "
            Do While ind > 0 And Not (rivi.Substring(2, 1) = "." And rivi.Substring(5, 1) = ".") ' Kunnes päivämäärä löytyy
                ind = ind - 1
                rivi = lin(ind) & "      "
            Loop
            ' When ind is 0, maara is indeksi + 3, so the check below always exits. Reaching the
            ' first line therefore always ends the loop, and for ind > 0 the check never fires.
            maara = indeksi - ind + 2
            If ind = 0 Then maara = maara + 1
            If indeksi < maara - 1 Then Exit Do 'ei ole kokonaisia tiedostoja
            'Näin päästiin maksun keskimmäiselle riville (jossa on maksajan tilitieto)
            tap = lin(indeksi)

            If tap.Length >= 3 Then

                Summa = ""
                Dim apulisa As String = tap.Trim
                ' Scans the trimmed line from the right. Digits, commas and minus signs are kept;
                ' spaces, dots and plus signs are skipped; any other character stops the scan. For
                ' example, "Ostot 1.234,50-" yields "1234,50-".
                For ii = apulisa.Length - 1 To 0 Step -1
                    c = apulisa.Substring(ii, 1)
                    If Val(c) <> 0 Or c = "0" Or c = "," Or c = "-" Then
                        Summa = c & Summa
                    ElseIf c = " " Or c = "." Or c = "+" Then
                        Summa = Summa
                    Else
                        Exit For
                    End If
                Next
                Summa = Summa.Trim
            End If

            ' For maara = 5, the two steps move up by 2 in total. Otherwise they move up by maara
            ' - 3, which equals indeksi - ind - 1. Both cases land on ind + 1, the line after the
            ' dated line, and then the date is read two lines further up.
            If maara = 5 Then
                indeksi = indeksi - 1
            Else
                indeksi = indeksi - (2 + maara - 7)
            End If
            Maksaja_Tili = ""

            If maara = 5 Then
                indeksi = indeksi - 1
            Else
                indeksi = indeksi - 2
            End If
            vastaanottaja = lin(indeksi)

            indeksi = indeksi - 2

            Maksett_Paiva = lin(indeksi) & txtVuosi.Text

            'tykkaajabugi 0.75

            Dim Kohdistuskoodi As String
            Dim Tili As String

            If Summa.Contains("-") Then
                Kohdistuskoodi = txtTili.Text
                Tili = "????"
            Else
                Tili = txtTili.Text
                Kohdistuskoodi = "????"
            End If

            Summa = yhteiset.fe_KorvaaMerkki(Summa, "-", "")
            Summa = yhteiset.fe_KorvaaMerkki(Summa, ".", "")
            Summa = Summa.Trim

            grd.Rows.Add(txtTosno.Text, Maksett_Paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, vastaanottaja, Maksaja_Tili, Tili, Kohdistuskoodi, Summa)

            ' This steps to the line above the date line, which the loop treats as the previous
            ' record's amount line.
            indeksi = indeksi - 1
        Loop 'Katkaistaan luku,kun rivin vasemmassa laidassa 0 tai alle
    End Sub
    ''' <summary>
    ''' Reads a printed statement line by line. Lines ending in a slash suffix, or the transfer
    ''' heading, start a pending entry with its description (selite_1) and reference (apurb). A
    ''' later line with a known prefix then supplies the amount from the line below, which adds the
    ''' row and clears the pending state. When tapa is 2, marker lines are first rewritten so they
    ''' match the suffix tests.
    ''' </summary>
    Sub tulk_op_tulostettu_asiakkalla_yritystili(tapa As Integer)

        Dim paiva As String, tap As Long, maara As Double
        Dim selite_1 As String, apura As String, apurb As String
        Dim selite As String, maksu As Double
        Dim muuttuja As String, lopputili As String, SaajanTili As String
        Dim Arkistotunniste As String, Laskunvienti As Boolean, viitenumero As String
        Dim apuvuosi As String, Apupvm As String, tosite As String


        muuttuja = txtLahdeAineisto.Text
        ' Carriage returns become line feeds, and one pass then collapses pairs. A CR LF pair
        ' therefore ends up as a single line break, while a run of three breaks still leaves one
        ' empty line.
        muuttuja = muuttuja.Replace(vbCr, vbLf)
        muuttuja = muuttuja.Replace(vbLf & vbLf, vbLf)

        Dim lin() As String = muuttuja.Split(vbLf)

        maara = 0.0
        maksu = 0.0
        Dim Arkistoselitetunniste As Boolean = False
        Dim Hyvityslasku As Boolean = False '27.4.2017
        Laskunvienti = False
        selite_1 = ""
        apurb = ""

        Dim NetsTap As Integer
        If tapa = 2 Then
            NetsTap = 0
            ' For each line equal to the marker text, the line is shortened. Every later invoice
            ' line after it is rewritten to end in "/N", and its following "Viite:" line is turned
            ' into a "VIITE " line so the prefix test below picks it up.
            For tap = 0 To UBound(lin)
                If lin(tap) = "NETS OY /" Then
                    lin(tap) = "NETS"
                    For tapp = tap + 1 To UBound(lin)
                        If InStr(lin(tapp), "710 Hyvityslasku") > 0 Then
                            lin(tapp) = "NETS hyvityslasku /N"
                            NetsTap = 1

                            If lin(tapp + 1).Substring(0, 6) = "Viite:" Then lin(tapp + 1) = "VIITE " & lin(tapp + 1).Substring(6)

                        End If
                        If InStr(lin(tapp), "710 Lasku") > 0 Then
                            lin(tapp) = "NETS lasku /N"
                            If lin(tapp + 1).Substring(0, 6) = "Viite:" Then lin(tapp + 1) = "VIITE " & lin(tapp + 1).Substring(6)
                            NetsTap = 1
                        End If
                        If NetsTap >= 2 Then
                            NetsTap = 0
                            Exit For
                        End If
                    Next
                End If
            Next
        End If
        Dim apu As Integer
        For tap = 0 To UBound(lin)
            muuttuja = lin(tap)
            If Len(muuttuja) > 16 Then
                ' "Kirjauspäivä" lines set the date: five characters from column 13, then "." and
                ' the year. The date is reused for every row until the next such line.
                If muuttuja.Substring(0, 12) = "Kirjauspäivä" Then
                    Apupvm = muuttuja.Substring(13, 5) & "." & txtVuosi.Text
                End If
            End If
            If Len(muuttuja) > 3 Then
                ' With "/N", the reference is the next line after its first six characters. With a
                ' final "/" or a "/" before the last character, the reference is two lines down.
                ' Each case cuts off the suffix when building the description.
                If muuttuja.Substring(Len(muuttuja) - 2, 2) = "/N" Then
                    selite_1 = Trim(muuttuja.Substring(0, Len(muuttuja) - 2))
                    apurb = Trim(lin(tap + 1).Substring(6))
                    Arkistoselitetunniste = True
                ElseIf muuttuja.Substring(Len(muuttuja) - 1, 1) = "/" Then
                    selite_1 = Trim(muuttuja.Substring(0, Len(muuttuja) - 2))
                    apurb = lin(tap + 2)
                    Arkistoselitetunniste = True
                ElseIf muuttuja.Substring(Len(muuttuja) - 2, 1) = "/" Then
                    selite_1 = Trim(muuttuja.Substring(0, Len(muuttuja) - 3))
                    apurb = lin(tap + 2)
                    Arkistoselitetunniste = True
                End If
                If muuttuja = "705 VIITESIIRTO" Then
                    selite_1 = muuttuja
                    apurb = lin(tap + 1)
                    Arkistoselitetunniste = True
                End If

                If Arkistoselitetunniste Then
                    ' In descriptions over 30 characters with " J " or " A " at column 18,
                    ' everything before column 27 is dropped.
                    If Len("" & selite_1) > 30 Then
                        If selite_1.Substring(18, 3) = " J " Then
                            selite_1 = selite_1.Substring(27)
                        ElseIf selite_1.Substring(18, 3) = " A " Then
                            selite_1 = selite_1.Substring(27)
                        End If
                    End If

                End If
            End If

            If Arkistoselitetunniste Then

                'TYKKAAJABUGI 0.82

                'Tämä on nyt vaihtoehtoinen reitti rivin tunnistukseen:
                selite = "Arkistotunnus: "
                ' Once an entry is pending, any of these prefixes marks the current line, and the
                ' amount is then taken from the next line.
                If Len(muuttuja) > Len(selite) Then If muuttuja.Substring(0, Len(selite)) = selite Then Laskunvienti = True
                selite = "PMT-"
                If Len(muuttuja) > Len(selite) Then If muuttuja.Substring(0, Len(selite)) = selite Then Laskunvienti = True
                selite = "VARMENTAJA "
                If Len(muuttuja) > Len(selite) Then If muuttuja.Substring(0, Len(selite)) = selite Then Laskunvienti = True
                If Len(muuttuja) > Len(selite) Then
                    selite = "Tapahtumia: "
                    If muuttuja.Substring(0, Len(selite)) = selite Then Laskunvienti = True
                End If
                selite = "VIITE "
                If Len(muuttuja) > Len(selite) Then If muuttuja.Substring(0, Len(selite)) = selite Then Laskunvienti = True

                If Laskunvienti Then
                    apura = lin(tap + 1)
                End If
                If Not Laskunvienti Then
                    ' A line containing "%" also qualifies, but only when the next line ends in
                    ' "-".
                    If InStr(muuttuja, "%") > 0 Then
                        If lin(tap + 1).Substring(Len(lin(tap + 1)) - 1, 1) = "-" Then
                            Laskunvienti = True
                            apura = lin(tap + 1)
                        End If
                    End If
                End If

                If Laskunvienti Then
                    ' InStr is 1-based, so Substring(apu) starts just after the first space. For
                    ' example, "X 150,00-" gives "150,00-". The last character is then always
                    ' dropped as the sign, leaving "150,00".
                    apu = InStr(apura, " ")
                    apura = apura.Substring(apu)

                    If apura.Substring(Len(apura) - 1) = "-" Then
                        lopputili = "????"
                        SaajanTili = txtTili.Text
                    Else
                        lopputili = txtTili.Text
                        SaajanTili = "????"
                    End If
                    apura = apura.Substring(0, Len(apura) - 1)
                    'TYKKAAJABUGI 0.89
                    If apurb.Substring(0, 6) = "Viite:" Then apurb = Trim(apurb.Substring(7))
                    'TYKKAAJABUGI 0.89 (LOPPU)

                    grd.Rows.Add(txtTosno.Text, Apupvm, Arkistotunniste, tosite, paiva, selite_1, apurb, lopputili, SaajanTili, apura)
                    'TYKKAAJABUGI 0.82

                    Laskunvienti = False

                    'TYKKAAJABUGI 0.82
                    Arkistoselitetunniste = False
                    ' Clearing the pending fields means the next row needs a fresh description
                    ' line before another amount line can be used.
                    selite_1 = ""
                    apurb = ""
                    apura = ""
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads dated records backward like tulk_op_hlo_tapmaal_selain2. The account line sits between
    ''' the name and the amount, and the loop goes on while the current line index is above 4.
    ''' </summary>
    Sub tulk_op_yr_tapmaal()

        Dim tap As Integer
        Dim muuttuja As String
        Dim Summa As String = ""

        muuttuja = txtLahdeAineisto.Text


        Dim lin() As String = muuttuja.Split(vbLf)

        tap = UBound(lin)
        ' Trailing lines shorter than six characters are skipped, so reading starts at the last
        ' line with content.
        Do While lin(tap).Length < 6
            tap -= 1
        Loop
        Do While tap > 4
            Dim tapp As Integer = tap
            ' Six spaces of padding keep the position-5 test in range for short lines.
            Dim rivi As String = lin(tapp) & "      "
            ' Either a dot at position 2 or a dot at position 5 ends this search, or else the
            ' first line, which then ends the loop below.
            Do While tapp > 0 And Not (rivi.Substring(2, 1) = ".") And Not (rivi.Substring(5, 1) = ".")
                tapp -= 1
                rivi = lin(tapp) & "      "
            Loop
            Dim maara As Integer = tap - tapp + 2
            ' maara is the count from the dated line to the amount line, plus one. For
            ' example, it is 5 when the amount is three lines below the date.
            If tap < maara - 1 Then Exit Do
            muuttuja = lin(tap)
            If muuttuja.Length >= 3 Then
                Summa = ""
                Dim apulisa As String = muuttuja.Trim
                ' Builds the amount from the right: digits, commas and minus signs are kept,
                ' spaces, dots and plus signs are skipped, and any other character ends the scan.
                For ind = apulisa.Length - 1 To 0 Step -1
                    Dim c As String = apulisa.Substring(ind, 1)
                    If Val(c) <> 0 Or c = "0" Or c = "," Or c = "-" Then
                        Summa = c & Summa
                    ElseIf c = " " Or c = "." Or c = "+" Then
                        Summa = Summa
                    Else
                        Exit For

                    End If
                Next
                Summa = Summa.Trim
            End If

            ' With maara = 5 the account is read two lines below the dated line, otherwise
            ' three below. The name is always the line after the dated one, and the date the line
            ' before it.
            If maara = 5 Then
                tap -= 1
            Else
                tap -= 2 + maara - 7
            End If
            Dim SaajanTilinumero As String = lin(tap)
            If maara = 5 Then
                tap -= 1
            Else
                tap -= 2
            End If
            Dim Maksajan_nimi As String = lin(tap)
            tap -= 2
            Dim Tapahtumapvm As String = lin(tap) & txtVuosi.Text

            Dim Kohdistuskoodi As String
            Dim Tilinumero As String
            If Summa.Contains("-") Then
                Tilinumero = txtTili.Text
                Kohdistuskoodi = "????"
            Else
                Kohdistuskoodi = txtTili.Text
                Tilinumero = "????"
            End If
            Summa = yhteiset.fe_KorvaaMerkki(Summa, "-", "")
            Summa = yhteiset.fe_KorvaaMerkki(Summa, ".", "")
            Summa = Summa.Trim

            grd.Rows.Add(txtTosno.Text, Tapahtumapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text,
            SaajanTilinumero, Maksajan_nimi, Kohdistuskoodi, Tilinumero, Summa)

            ' This moves to the line above the date line, which the next pass treats as the
            ' previous record's amount line.
            tap -= 1
        Loop

    End Sub

End Class
