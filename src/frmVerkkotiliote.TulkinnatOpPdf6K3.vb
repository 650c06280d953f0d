' Turns statement text pasted into txtLahdeAineisto into rows of grd, one row per transaction,
' using four alternative parsers for different text layouts. Three of them split the text on
' carriage returns, find a header line holding a date and a comma amount, count how many lines
' belong to that transaction, and read the description, reference and amount from the header and
' the lines near it. The fourth splits on line feeds and reads fixed offsets below each line that
' is a date by itself. Every row also copies txtTosno, txtLaji, txtKustP and txtLsno, and txtTili
' goes to one of two account columns depending on the amount's sign. Nothing here clears grd, so
' each call appends to the rows already there.
Imports System.Security.Permissions
Imports Microsoft.Win32


Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

#Region "Vanhoja tuonteja, ei käytössä 23.8.2023"
    ''' <summary>
    ''' Reads transactions from the carriage-return separated text. A header is a trimmed line with
    ''' a dot in its first eight characters and a comma anywhere, not ending in Saldo. Its first
    ''' token must have a dot five characters from its end, as in 12.03.2023, or no row is added.
    ''' The description comes from the line after j, and the reference from the header or from the
    ''' record's Viesti: lines.
    ''' </summary>
    Public Sub tulk_op_yr_tiliote_pdf_tyyppi6()
        ' jossa maksajan nimi sekavasti ja summa $:-merkin kanssa. 15.10.2018
        '20.2.2019 Tarkistettu tiliote yrityksen laskuveloituksilla.
        ' Ykköstyyppi toimi. Riviväli joidenkin ylimääräinen, sekoittaa tulkinnan. Siksi Apu.Netti.
        ' Vedettävällä kookopuhelimella tuo tyypin 7, eikä sovellu tuohon.
        ' OP Yrityksen nettipankin ilmeisesti käyttöönoton jälkeen tulleissa veloituksen sisältävissä
        ' tiliotteissa on erilainen bic, konstailut pieniltä osin hänttyrää ja sitä ei voi
        ' testata uuden yrityksen kohdalla, kun ei ole sellaista verkkopankin käyttöönotettua. 
        ' Tätän tuodaan appinetillä tyyppi6

        Dim Iteml, TLNO, Otsikko11, vsumma, viite, Jatko1, jat2, pvm, otsma, HAkija, sel1, sel2, seli, tunn, ITilio, Eselittee As String
        Dim aineistoo As String = txtLahdeAineisto.Text
        Dim summa, selittee, Jatkuu1, Osuus1, Hakija1, Pvm1, Hakemisto1, Selvittaja As String
        Dim shetu, desh1, desh2, desh3 As String
        Dim Merkki2() As Char
        Dim apu1(), apu2() As String
        Dim hakurivi As Integer, Asiakas As String

        Merkki2 = New Char() {Chr(13)}
        Dim i, j As Long

        ' Each element is one line. With CR LF input every line after the first begins with a line
        ' feed, which the Trim calls below remove.
        apu1 = aineistoo.Split(Merkki2)
        j = 0
        ' The loop stops before the last element. j can also move forward inside the body while
        ' header lines are skipped.
        While j < UBound(apu1)
            Dim yds As Integer = j + 2

            Dim rsMaara As Integer
            If yds >= UBound(apu1) Then
                ' Fewer than three lines remain, so every line from j to the end counts as the
                ' record.
                rsMaara = UBound(apu1) - j + 1
            Else
                ' Six spaces of padding keep both three-character Substring calls in range on
                ' short or empty lines.
                Dim tarkistaja As String = apu1(yds) & "      "
                Dim Ktunnus As String = tarkistaja.Substring(0, 3)
                Dim KTnro As String = tarkistaja.Substring(Ktunnus.Length, 3)

                While yds < UBound(apu1) And Ktunnus.Contains(".") = False And KTnro.Contains(".") = False And KTnro.Trim.Length <= 7
                    yds += 1
                    tarkistaja = apu1(yds) & "      "
                    Ktunnus = tarkistaja.Substring(0, 3)
                    KTnro = tarkistaja.Substring(Ktunnus.Length, 3)
                End While

                rsMaara = yds - j
                ' When the scan ends on the last line, that line is counted in the record whether
                ' or not it starts with a date.
                If yds = UBound(apu1) Then rsMaara += 1
            End If


            Otsikko11 = apu1(j).Trim
            Dim otsikko As String() = Otsikko11.Split(" ")
            otsma = Otsikko11 & "        "
            ' A header needs a dot in its first eight characters and a comma, the amount's decimal
            ' separator. Lines ending in Saldo are excluded.
            If otsma.Substring(0, 8).Contains(".") = True And Otsikko11.Contains(",") = True And Otsikko11.Trim.EndsWith("Saldo") = False Then
                ' 15.10.2018 Muokkasin ehtoja toimimaan mainituilla uusilla pdf-tiliotteilla. tiliote


                Dim seurataan2() As String
                ' Starting from the header itself, lines are passed over while they have several
                ' tokens and the first token is not a date. A header whose first token is a date
                ' stops this at once, and so does any one-word line, such as one reading tiliote.
                seurataan2 = apu1(j).Trim.Split(" ")
                While j < UBound(apu1) And UBound(seurataan2) > 0 And yhteiset.fe_isdate(seurataan2(0)) = False
                    j += 1
                    seurataan2 = apu1(j).Trim.Split(" ")
                End While
                ' If the scan stopped on a line that is just tiliote, everything up to and
                ' including the line with Saajan pankin BIC is skipped. If the line merely
                ' contains tiliote, the skip goes to just past the Päivä Määrä Selite line
                ' instead.
                If apu1(j).Trim.ToLower = "tiliote" Then
                    ' Toiminta 
                    While apu1(j).Contains("Saajan pankin BIC") = False
                        ' Missä on Saajan pankin BIC, Asiakasnumero yms.
                        j += 1
                        If j >= UBound(apu1) Then GoTo unohtui3
                    End While
                    j += 1
                Else
                    If apu1(j).ToLower.Contains("tiliote") Then
                        While apu1(j).Contains("Päivä Määrä Selite") = False ' Tarkoitus siirtyä riville, jossa sanat Päivä Määrä Selite
                            j += 1
                            If j >= UBound(apu1) Then GoTo unohtui3
                        End While
                        j += 1
                    End If
                End If
' Also reached when the header search runs off the end; j then stays on the last line, which
' has no line after it.
unohtui3:

                ' When j is the last line, apu2 falls back to one empty token so the description
                ' loop still has an element to read.
                apu2 = {""}
                If j < UBound(apu1) Then apu2 = apu1(j + 1).Trim.Split(" ")
                ' The date comes from the header read before any skipping, even if j has since
                ' moved.
                Pvm1 = otsikko(0)

                If Pvm1.Length < 6 Then
                    j = j - 1
                Else
                    ' Only a first token with a dot at index Length - 5 produces a row. In
                    ' 12.03.2023 that is index 5, the second dot; other headers are passed over.
                    If Pvm1.Substring(Pvm1.Length - 5, 1) = "." Then


                        Dim mb As Integer = 0

                        ' Tokens after the date are joined until one containing a comma has been
                        ' added, which rejoins amounts whose thousands are split by a space. For
                        ' example, 12.03.2023 -1 234,50 Maksu gives summa -1234,50 and mb = 2. If
                        ' no token has a comma, all remaining tokens are joined.
                        summa = ""
                        While summa.Contains(",") = False And mb < UBound(otsikko)
                            mb += 1
                            summa = summa + otsikko(mb)
                        End While

                        viite = ""
                        ' The reference is the second token after the amount. It is kept only when
                        ' vainNumerot leaves it unchanged, and it is then passed through
                        ' ilmanEtunollia. A header too short for that falls back to the line three
                        ' below j, but only when the record has exactly five lines.
                        If UBound(otsikko) >= mb + 2 Then
                            If otsikko(mb + 2) = vainNumerot(otsikko(mb + 2)) Then viite = ilmanEtunollia(vainNumerot(otsikko(mb + 2)))
                        Else
                            If rsMaara = 5 Then viite = apu1(j + 3)
                        End If
                        Eselittee = "" ' 5.11.2019
                        ' The description is the line after j, word by word, up to the first token
                        ' starting with FI followed by a digit. That token and everything after it
                        ' are left out.
                        For mb = 0 To UBound(apu2)
                            If apu2(mb).Length > 2 Then
                                If apu2(mb).Substring(0, 2) = "FI" And (apu2(mb).Substring(2, 1) = "0" Or Val(apu2(mb).Substring(2, 1)) <> 0) Then
                                    Exit For
                                End If
                            End If
                            Eselittee = Eselittee & apu2(mb) & " "
                        Next
                        Eselittee = Eselittee.Trim
                        ' An empty description in a two-line record falls back to the header's
                        ' third token, cut to 30 characters.
                        If Eselittee = "" Then
                            If rsMaara = 2 Then
                                If UBound(otsikko) >= 2 Then
                                    Eselittee = Eselittee & otsikko(2) & " "
                                    Eselittee = Eselittee.Trim
                                    If Eselittee.Length > 30 Then Eselittee = Eselittee.Substring(0, 30)
                                End If
                            End If
                        End If


                        ' Without a reference, the lines after the Viesti: line up to the record's
                        ' second-last line form the message, cut to 30 characters. With no Viesti:
                        ' line in the record viite stays empty.
                        If viite = "" Then ' Nyt katkaisivat edellä }. 17.8.2017
                            hakurivi = j
                            If hakurivi > UBound(apu1) Then GoTo aj13
                            While hakurivi < j + rsMaara - 1 And apu1(hakurivi).Contains("Viesti:") = False
                                hakurivi += 1
                                If hakurivi > UBound(apu1) Then GoTo aj13
                            End While
                            If hakurivi < j + rsMaara - 1 Then
                                For mb = hakurivi - j + 1 To rsMaara - 2
                                    viite = viite & apu1(j + mb) & " "
                                Next
                                viite = viite.Trim
                                If viite.Length > 30 Then viite = viite.Substring(0, 30)
                            End If
aj13:
                        End If

                        ' A minus anywhere in summa puts txtTili in the ITilio column and ???? in
                        ' tunn; otherwise the two are swapped. The signs are stripped next, so
                        ' only these two columns tell the direction of the amount.
                        If summa.Contains("-") Then
                            ITilio = txtTili.Text '   Eli se tilimme
                            tunn = "????"
                        Else
                            tunn = txtTili.Text
                            ITilio = "????" ' Eli se toinen puoli.
                        End If

                        summa = yhteiset.fe_KorvaaMerkki(summa, "-", "")
                        summa = yhteiset.fe_KorvaaMerkki(summa, "+", "")
                        summa = Summana(summa)
                        ' Non-breaking spaces, character 160, are removed after the Summana call.
                        summa = yhteiset.fe_KorvaaMerkki(summa, Chr(160), "")

                        Dim naalaa3 As String = ""
                        Dim merkkiNro As Integer = 0
                        ' Leading digits, signs, commas, spaces, tabs and non-breaking spaces are
                        ' stripped from the description. If it holds nothing else, the description
                        ' and message are taken from lines j+1 and j+4 instead. An empty description
                        ' is left as it is.
                        Do While merkkiNro < Eselittee.Length
                            If (Eselittee.Substring(merkkiNro, 1) = "," Or Eselittee.Substring(merkkiNro, 1) = "-" Or Eselittee.Substring(merkkiNro, 1) = "+" Or Eselittee.Substring(merkkiNro, 1) = " ") Or Asc(Eselittee.Substring(merkkiNro, 1)) = 160 Or Eselittee.Substring(merkkiNro, 1) = vbTab Or Eselittee.Substring(merkkiNro, 1) = "0" Or Val(Eselittee.Substring(merkkiNro, 1)) > 0 Then
                                merkkiNro = merkkiNro + 1
                                If merkkiNro >= Eselittee.Length Then
                                    Eselittee = apu1(j + 1).Trim
                                    viite = apu1(j + 4).Trim
                                    Exit Do
                                End If
                            Else
                                Eselittee = Eselittee.Substring(merkkiNro)
                                Exit Do
                            End If
                        Loop
                        ' If the description has two or more words and the last one contains UTV,
                        ' that last word is dropped.
                        Dim sanat() As String = Eselittee.Split(" ")
                        If UBound(sanat) > 0 Then
                            If sanat(UBound(sanat)).Contains("UTV") Then
                                Eselittee = ""
                                For sanaNro As Integer = 0 To UBound(sanat) - 1
                                    Eselittee = Eselittee & sanat(sanaNro) & " "
                                Next
                                Eselittee = Eselittee.Trim
                            End If
                        End If

                        ' The columns are, in order: txtTosno, date, txtLaji, txtKustP, txtLsno,
                        ' description, reference or message, tunn, ITilio and amount. The other
                        ' parsers fill the same ten columns.
                        grd.Rows.Add(txtTosno.Text, Pvm1, txtLaji.Text, txtKustP.Text, txtLsno.Text, Eselittee, viite, tunn, ITilio, summa)
                    End If
                End If
            End If
            ' The next header search starts one line below j, which may be well past the original
            ' header after the skips above.
            j = j + 1
        End While
    End Sub

    ''' <summary>
    ''' Uses the same record scan as tulk_op_yr_tiliote_pdf_tyyppi6, with different rules. The
    ''' header must hold a comma and a + or - sign, and its first token needs a dot three characters
    ''' from its end, as in 12.03.23. The description starts with the line before j, cut at " FI",
    ''' followed by words of line j. When those words run into the next transaction's signed amount,
    ''' that line is read again as a header.
    ''' </summary>
    Public Sub tulk_op_yr_tiliote_pdf_tyyppiK()
        ' jossa maksajan nimi sekavasti ja summa $:-merkin kanssa. 15.10.2018
        '20.2.2019 Tarkistettu tiliote yrityksen laskuveloituksilla.
        ' Ykköstyyppi toimi. Riviväli joidenkin ylimääräinen, sekoittaa tulkinnan. Siksi Apu.Netti.
        ' Vedettävällä kookopuhelimella tuo tyypin 7, eikä sovellu tuohon.
        ' OP Yrityksen nettipankin ilmeisesti käyttöönoton jälkeen tulleissa veloituksen sisältävissä
        ' tiliotteissa on erilainen bic, konstailut pieniltä osin hänttyrää ja sitä ei voi
        ' testata uuden yrityksen kohdalla, kun ei ole sellaista verkkopankin käyttöönotettua. 
        ' Tätän tuodaan appinetillä tyyppi6

        Dim Iteml, TLNO, Otsikko11, vsumma, viite, Jatko1, jat2, pvm, otsma, HAkija, sel1, sel2, seli, tunn, ITilio, Eselittee As String
        Dim aineistoo As String = txtLahdeAineisto.Text
        Dim summa, selittee, Jatkuu1, Osuus1, Hakija1, Pvm1, Hakemisto1, Selvittaja As String
        Dim shetu, desh1, desh2, desh3 As String
        Dim Merkki2() As Char
        Dim apu1(), apu2() As String
        Dim hakurivi As Integer, Asiakas As String
        Dim oli1 As Integer
        Dim seuraavaOtsikko As Boolean

        Merkki2 = New Char() {Chr(13)}
        Dim i, j As Long

        apu1 = aineistoo.Split(Merkki2)
        j = 0
        While j < UBound(apu1)
            ' VAIN VIITETYT POISTOT
            ' Jos tarvitsee ottaa talteen maksajan nimi, 
            '   Tässä otetaan talteen rivi ja siitä seuraava, ja tietoaineisto päätellään.
            Dim yds As Integer = j + 2

            Dim rsMaara As Integer
            If yds >= UBound(apu1) Then
                rsMaara = UBound(apu1) - j + 1
            Else
                Dim tarkistaja As String = apu1(yds) & "      "
                Dim Ktunnus As String = tarkistaja.Substring(0, 3)
                Dim KTnro As String = tarkistaja.Substring(Ktunnus.Length, 3)

                While yds < UBound(apu1) And Ktunnus.Contains(".") = False And KTnro.Contains(".") = False And KTnro.Trim.Length <= 7
                    yds += 1
                    tarkistaja = apu1(yds) & "      "
                    Ktunnus = tarkistaja.Substring(0, 3)
                    KTnro = tarkistaja.Substring(Ktunnus.Length, 3)
                End While

                rsMaara = yds - j
                If yds = UBound(apu1) Then rsMaara += 1
            End If


            Otsikko11 = apu1(j)
            Dim otsikko As String() = apu1(j).Split(" ")
            otsma = Otsikko11 & "        "
            ' The line is tested as it stands, not trimmed. Besides the comma, it must carry a +
            ' or - sign somewhere.
            If otsma.Substring(0, 8).Contains(".") = True And Otsikko11.Contains(",") = True And (Otsikko11.Contains("-") Or Otsikko11.Contains("+")) Then
                ' The search for the description line starts just below the header rather than on
                ' it.
                j += 1
                Dim seurataan2() As String = apu1(j).Split(" ")
                While j < UBound(apu1) And UBound(seurataan2) > 0 And yhteiset.fe_isdate(seurataan2(0)) = False
                    j += 1
                    seurataan2 = apu1(j).Split(" ")
                End While
                ' Only a line that is exactly tiliote triggers the skip past Saajan pankin BIC;
                ' there is no Päivä Määrä Selite case here.
                If apu1(j).Trim.ToLower = "tiliote" Then
                    ' Toiminta 
                    While apu1(j).Contains("Saajan pankin BIC") = False
                        ' Missä on Saajan pankin BIC, Asiakasnumero yms.
                        j += 1
                        If j >= UBound(apu1) Then GoTo unohtui2
                    End While
                    j += 1
                End If
unohtui2:
                ' The description words come from line j itself, where the skips ended, not from
                ' the line after it.
                apu2 = apu1(j).Split(" ")
                Pvm1 = otsikko(0)
                If Pvm1.Length < 6 Then
                    ' A short first token steps j back one, so with the increment at the loop end
                    ' the line j stopped on is examined next as a possible header.
                    j = j - 1
                Else
                    ' 12.03.23 passes, since index 5 is its second dot; a four-digit year as in
                    ' 12.03.2023 does not.
                    If Pvm1.Substring(Pvm1.Length - 3, 1) = "." Then

                        Dim mb As Integer = 0
                        summa = ""
                        While summa.Contains(",") = False And mb < UBound(otsikko)
                            mb += 1
                            summa = summa + otsikko(mb)
                        End While

                        viite = ""
                        If UBound(otsikko) >= mb + 2 Then
                            If otsikko(mb + 2) = vainNumerot(otsikko(mb + 2)) Then viite = ilmanEtunollia(vainNumerot(otsikko(mb + 2)))
                        Else
                            If rsMaara = 5 Then viite = apu1(j + 3)

                        End If
                        Eselittee = ""
                        ' The description begins with the whole line before j, cut just before the
                        ' first " FI" in any letter case. In ABC FI0012, InStr returns 4, so
                        ' Substring(0, 3) keeps ABC. Any word beginning with FI triggers the cut.
                        Eselittee = apu1(j - 1)
                        Dim loyty0 As Integer = InStr(UCase(Eselittee), " FI")
                        If loyty0 > 0 Then Eselittee = Eselittee.Substring(0, loyty0 - 1)
                        ' seuraavaOtsikko notes that the description line already holds the next
                        ' transaction's signed amount. After the row is added, j steps back one so
                        ' that line is read again as a header.
                        seuraavaOtsikko = False
                        ' Words of line j are appended from the second one on. Appending stops at
                        ' an FI-plus-digit token or at a signed amount: either one token with a
                        ' sign and a comma, or a signed token followed by one with a comma.
                        For mb = 1 To UBound(apu2)
                            If apu2(mb).Length > 2 Then
                                If apu2(mb).Substring(0, 2) = "FI" And (apu2(mb).Substring(2, 1) = "0" Or Val(apu2(mb).Substring(2, 1)) <> 0) Then
                                    Exit For
                                End If
                            End If
                            If (apu2(mb).Contains("+") Or apu2(mb).Contains("-")) And apu2(mb).Contains(",") Then
                                seuraavaOtsikko = True
                                Exit For
                            End If
                            If apu2(mb).Contains("+") Or apu2(mb).Contains("-") Then
                                If mb < UBound(apu2) AndAlso apu2(mb + 1).Contains(",") Then
                                    seuraavaOtsikko = True
                                    Exit For
                                End If
                            End If
                            Eselittee = Eselittee & apu2(mb) & " "
                        Next
                        Eselittee = Eselittee.Trim
                        If Eselittee = "" Then
                            If rsMaara = 2 Then
                                If UBound(otsikko) >= 2 Then
                                    Eselittee = Eselittee & otsikko(2) & " "
                                    Eselittee = Eselittee.Trim
                                    If Eselittee.Length > 30 Then Eselittee = Eselittee.Substring(0, 30)
                                End If
                            End If
                        End If
                        ' A description beginning ALKUPERÄINEN MAKSAJA is replaced by the whole of
                        ' line j.
                        If UCase(Eselittee).StartsWith("ALKUPERÄINEN MAKSAJA") Then Eselittee = apu1(j)

                        If viite = "" Then ' Nyt katkaisivat edellä }. 17.8.2017
                            hakurivi = j
                            ' The AndAlso bound also ends the Viesti: search at the end of the
                            ' text.
                            While hakurivi < j + rsMaara - 1 AndAlso hakurivi <= UBound(apu1) AndAlso apu1(hakurivi).Contains("Viesti:") = False
                                hakurivi += 1
                            End While
                            If hakurivi < j + rsMaara - 1 AndAlso hakurivi <= UBound(apu1) Then
                                For mb = hakurivi - j + 1 To rsMaara - 2
                                    viite = viite & apu1(j + mb) & " "
                                Next
                                viite = viite.Trim
                                If viite.Length > 30 Then viite = viite.Substring(0, 30)
                            End If
                        End If


                        If summa.Contains("-") Then
                            ITilio = txtTili.Text '   Eli se tilimme
                            tunn = "????"
                        Else
                            tunn = txtTili.Text
                            ITilio = "????" ' Eli se toinen puoli.
                        End If

                        summa = yhteiset.fe_KorvaaMerkki(summa, "-", "")
                        summa = yhteiset.fe_KorvaaMerkki(summa, "+", "")
                        summa = Summana(summa)


                        grd.Rows.Add(txtTosno.Text, Pvm1, txtLaji.Text, txtKustP.Text, txtLsno.Text, Eselittee, viite, tunn, ITilio, summa)
                        If seuraavaOtsikko Then j = j - 1

                    End If
                End If
            End If
            j = j + 1
        End While
    End Sub
#End Region


#Region "Ykköstyyppi vanha"
    ''' <summary>
    ''' Follows the same steps as tulk_op_yr_tiliote_pdf_tyyppiK, but without re-reading a following
    ''' amount line. Line feeds are removed first, and a header needs a comma and a sign. The
    ''' description is the words of line j from the second one on, up to an FI-plus-digit token.
    ''' </summary>
    Public Sub tulk_op_yr_tiliote_pdf()
        ' Viimeinen tarkistusversio 13.3.2023
        Dim Iteml, TLNO, Otsikko11, vsumma, viite, Jatko1, jat2, pvm, otsma, HAkija, sel1, sel2, seli, tunn, ITilio, Eselittee As String
        Dim aineistoo As String = txtLahdeAineisto.Text

        ' With line feeds removed, CR LF text splits cleanly on carriage returns, so no line
        ' begins with a stray line feed.
        aineistoo = aineistoo.Replace(vbLf, "")

        Dim summa, selittee, Jatkuu1, Osuus1, Hakija1, Pvm1, Hakemisto1, Selvittaja As String
        Dim shetu, desh1, desh2, desh3 As String
        Dim Merkki2() As Char
        Dim apu1(), apu2(), apu3() As String
        Dim hakurivi As Integer, Asiakas As String

        Merkki2 = New Char() {Chr(13)}
        Dim i, j As Long

        apu1 = aineistoo.Split(Merkki2)
        j = 0
        While j < UBound(apu1)
            Dim yds As Integer = j + 2

            Dim rsMaara As Integer
            If yds >= UBound(apu1) Then
                rsMaara = UBound(apu1) - j + 1
            Else
                Dim tarkistaja As String = apu1(yds) & "      "
                Dim Ktunnus As String = tarkistaja.Substring(0, 3)
                Dim KTnro As String = tarkistaja.Substring(Ktunnus.Length, 3)

                While yds < UBound(apu1) And Ktunnus.Contains(".") = False And KTnro.Contains(".") = False And KTnro.Trim.Length <= 7
                    yds += 1
                    tarkistaja = apu1(yds) & "      "
                    Ktunnus = tarkistaja.Substring(0, 3)
                    KTnro = tarkistaja.Substring(Ktunnus.Length, 3)
                End While

                rsMaara = yds - j
                If yds = UBound(apu1) Then rsMaara += 1
            End If


            TLNO = apu1(j)
            Dim otsikko As String() = TLNO.Split(" ")
            otsma = TLNO + "        "
            ' A header needs a dot in its first eight characters, plus a comma and a + or - sign
            ' somewhere in the line.
            If otsma.Substring(0, 8).Contains(".") = True And TLNO.Contains(",") = True And (TLNO.Contains("-") Or TLNO.Contains("+")) Then
                j += 1
                Dim seurataan1() As String = apu1(j).Split(" ")
                While j < UBound(apu1) And UBound(seurataan1) > 0 And yhteiset.fe_isdate(seurataan1(0)) = False
                    j += 1
                    seurataan1 = apu1(j).Split(" ")
                End While
                If apu1(j).Trim.ToLower = "tiliote" Then
                    ' Toiminta 
                    While apu1(j).Contains("Saajan pankin BIC") = False
                        ' Missä on Saajan pankin BIC, Asiakasnumero yms.
                        j += 1
                        If j >= UBound(apu1) Then GoTo unohtui
                    End While
                    j += 1
                End If
unohtui:
                apu2 = apu1(j).Split(" ")
                Pvm1 = otsikko(0)

                ' A short first token steps j back one, so the line j stopped on is examined next
                ' as a possible header.
                If Pvm1.Length < 6 Then
                    j = j - 1
                Else
                    ' This is the same two-digit-year check as in tyyppiK: a dot at index Length -
                    ' 3, as in 12.03.23.
                    If Pvm1.Substring(Pvm1.Length - 3, 1) = "." Then


                        Dim mb As Integer = 0

                        summa = ""
                        While summa.Contains(",") = False And mb < UBound(otsikko)
                            mb += 1
                            summa = summa + otsikko(mb)
                        End While

                        viite = ""
                        If UBound(otsikko) >= mb + 2 Then
                            If otsikko(mb + 2) = vainNumerot(otsikko(mb + 2)) Then viite = ilmanEtunollia(vainNumerot(otsikko(mb + 2)))
                        Else
                            If rsMaara = 5 Then viite = apu1(j + 3)
                        End If

                        Eselittee = ""

                        ' If the line after the header is a single word, the nearest earlier line
                        ' whose first character is a digit 1 to 9 is used instead, or the first line
                        ' when there is none; Val gives zero for letters, blanks and 0.
                        If UBound(apu2) = 0 Then
                            Dim edRivi As Integer = j - 1
                            While edRivi > 0 AndAlso Val((apu1(edRivi) & " ").Substring(0, 1)) = 0
                                edRivi -= 1
                            End While
                            apu2 = apu1(edRivi).Split(" ")
                        End If

                        ' The first word is skipped, and words are collected up to the first token
                        ' starting with FI followed by a digit.
                        For mb = 1 To UBound(apu2)

                            If apu2(mb).Length > 2 Then
                                If apu2(mb).Substring(0, 2) = "FI" And (apu2(mb).Substring(2, 1) = "0" Or Val(apu2(mb).Substring(2, 1)) <> 0) Then
                                    Exit For
                                End If
                            End If


                            Eselittee = Eselittee & apu2(mb) & " "
                        Next
                        Eselittee = Eselittee.Trim
                        If Eselittee = "" Then
                            If rsMaara = 2 Then
                                If UBound(otsikko) >= 2 Then
                                    Eselittee = Eselittee & otsikko(2) & " "
                                    Eselittee = Eselittee.Trim
                                    If Eselittee.Length > 30 Then Eselittee = Eselittee.Substring(0, 30)
                                End If
                            End If
                        End If


                        ' Liian helpolla menee, kun tuota ei ole ollenkaan. 

                        If viite = "" Then ' Nyt katkaisivat edellä }. 17.8.2017
                            hakurivi = j
                            While hakurivi < j + rsMaara - 1 AndAlso apu1(hakurivi).Contains("Viesti:") = False
                                hakurivi += 1
                            End While
                            If hakurivi < j + rsMaara - 1 Then
                                For mb = hakurivi - j + 1 To rsMaara - 2
                                    viite = viite & apu1(j + mb) & " "
                                Next
                                viite = viite.Trim
                                If viite.Length > 30 Then viite = viite.Substring(0, 30)
                            End If
                        End If


                        ' The sign chooses which column gets txtTili before the sign is stripped
                        ' from the amount.
                        If summa.Contains("-") Then
                            ITilio = txtTili.Text '   Eli se tilimme
                            tunn = "????"
                        Else
                            tunn = txtTili.Text
                            ITilio = "????" ' Eli se toinen puoli.
                        End If

                        summa = yhteiset.fe_KorvaaMerkki(summa, "-", "")
                        summa = yhteiset.fe_KorvaaMerkki(summa, "+", "")
                        summa = Summana(summa)


                        grd.Rows.Add(txtTosno.Text, Pvm1, txtLaji.Text, txtKustP.Text, txtLsno.Text, Eselittee, viite, tunn, ITilio, summa)

                    End If


                End If


            End If
            j = j + 1
        End While
    End Sub
#End Region


    ''' <summary>
    ''' Reads text split on line feeds whose transactions have no header line. Each transaction
    ''' starts at a line that is a date by itself, and the amount, description and name text sit at
    ''' fixed offsets below it. Reading starts after the first line containing Saajan pankin BIC and
    ''' stops as soon as the date search reaches the last line.
    ''' </summary>
    Public Sub tulk_op_hlo_tiliote_pdf_tyyppi3()
        ' Meni kuuden kokouksen jälkeen eri tapaan.
        ' Tästä ei saa uutta versiota
        Dim Iteml, TLNO, Otsikko11, SaajaMaksaja, sita, Jatko1, jat2, pvm, otsma, HAkija, sel1, sel2, seli, tunn, ITilio, Eselittee As String
        Dim aineistoo As String = txtLahdeAineisto.Text
        Dim Selite, iTiliNro, summa, Jatkuu1, Osuus1, Hakija1, Pvm1, Hakemisto1 As String
        Dim shetu, desh1, desh2, desh3 As String
        Dim Merkki2() As Char
        Dim apu1(), apu2() As String
        Dim hakurivi As Integer

        ' Line feeds separate lines here; any carriage return before them stays at the end of a
        ' line.
        Merkki2 = New Char() {Chr(10)}
        Dim i, j As Long

        apu1 = aineistoo.Split(Merkki2)
        j = 0
        ' Everything up to and including the first line containing Saajan pankin BIC is skipped,
        ' so the text must contain such a line.
        While Not apu1(j).Contains("Saajan pankin BIC")
            j = j + 1
        End While
        j += 1 ' Muuten se viimellinen rivi tulee kahteen kertaan.

        While j < UBound(apu1)
            ' Tarkasta, että ei ole ylimääräisiä rivinvaihtoja rivin tiivissä. 

            hakurivi = j
            ' The padding does not affect the date test, because Trim removes it again.
            sel2 = apu1(hakurivi) & Space(28)

            While hakurivi < UBound(apu1) And yhteiset.fe_isdate(sel2.Trim) = False
                hakurivi += 1
                sel2 = apu1(hakurivi) & Space(28)
            End While

            ' Reaching the last line ends the whole method, so a date there starts no row.
            If hakurivi = UBound(apu1) Then Exit Sub
            j = hakurivi


            ' Fixed offsets from the date line: j+1 holds the signed amount, kept in summa,
            ' j+2 the description and j+5 the text placed in the description column.
            pvm = apu1(j)
            summa = apu1(j + 1)
            SaajaMaksaja = apu1(j + 5)
            Selite = apu1(j + 2)
            ' Each known prefix is cut together with the one character after it. TILISIIRTO has 10
            ' letters, so Substring(11) starts past the separator; the 11- and 12-letter words use
            ' 12 and 13.
            If Selite.StartsWith("TILISIIRTO") Then Selite = ilmanEtunollia(Selite.Substring(11))
            If Selite.StartsWith("VIITESIIRTO") Then Selite = ilmanEtunollia(Selite.Substring(12))
            If Selite.StartsWith("MAKSUPALVELU") Then Selite = ilmanEtunollia(Selite.Substring(13))
            If Selite.StartsWith("PALVELUMAKSU") Then Selite = ilmanEtunollia(Selite.Substring(13))
            ' As in the other parsers, a minus in the amount line puts txtTili in the ITilio
            ' column and ???? in tunn; otherwise the two swap.
            If summa.Contains("-") Then
                ITilio = txtTili.Text '   Eli se tilimme
                tunn = "????"
            Else
                tunn = txtTili.Text
                ITilio = "????" ' Eli se toinen puoli.
            End If
            summa = yhteiset.fe_KorvaaMerkki(summa, "-", "")
            summa = yhteiset.fe_KorvaaMerkki(summa, "+", "")
            ' fe_yleisVal turns the unsigned text into a number, which Format writes with two
            ' decimals.
            summa = Format(fe_yleisVal(summa), "0.00")
            ' When line j+5 is already a date, the record is one line shorter. Line j+2 then fills
            ' the description column, and j moves 5 lines to land on that next date; otherwise it
            ' moves 6 lines, to just past the record.
            If yhteiset.fe_isdate(SaajaMaksaja) Then
                SaajaMaksaja = apu1(j + 2)
                j += 5 ' ja tarkistukset
            Else
                j = j + 6
            End If
            ' SaajaMaksaja fills the description column, and Selite fills the column the other
            ' parsers use for the reference.
            grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, SaajaMaksaja, Selite, tunn, ITilio, summa)

        End While

    End Sub
End Class
