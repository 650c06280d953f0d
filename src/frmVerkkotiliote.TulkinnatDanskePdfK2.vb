Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    'Tulkitaan pohjana olevaa tekstitiedostoa

    Sub tulk_danske_pdf_tyyppiK2()
        'joissakin pdf-tiedostoissa rivit ovat sellaisia, että
        'paivays ja selite ovat toisella rivillä kuin summa ja saldo
        '02.10.2019 FACEBK *GXWGCQE6F2 -9,25 10.694,76

        Dim lahde As String = txtLahdeAineisto.Text
        Dim rivit() As String
        Dim i, k, j, m As Int64
        Dim tili, vtili As String
        Dim teksti As String
        Dim rivi As String
        Dim pvm As String
        Dim lisaaselitteita() As String
        Dim lisaselite As String
        Dim lisaselite2 As String = ""
        Dim korjaus As Boolean
        Dim summa As String
        Dim saldo As String

        Dim rivimaara As Int32
        Dim seuraavaAlku As Int32

        '¡ = (alt+161)
        ' A final line break is dropped first, so the last row is never an empty one.
        rivit = lahde.TrimEnd(Chr(13), Chr(10)).Split(vbLf)

        i = 0
        ' The loop stops one short of the last row because row i+1 is also read.
        Do While i < UBound(rivit)
            If Len(rivit(i)) > 12 Then
                If Len(rivit(i + 1)) > 12 Then
                    ' A length above 12 lets these substrings run without throwing. fe_isdate sees
                    ' only the first nine characters.
                    If rivit(i).Substring(2, 1) = "." And rivit(i).Substring(5, 1) = "." And fe_isdate(rivit(i).Substring(0, 9)) Then
                        If rivit(i + 1).Substring(2, 1) = "." And rivit(i + 1).Substring(5, 1) = "." And fe_isdate(rivit(i + 1).Substring(0, 9)) Then

                            '2) jos rivi on pelkkä päivämäärä, lisätään aineistoon väliaikaisten rivien määrä väliaikaisilla riveillä
                            ReDim Preserve rivit(UBound(rivit) + 2)

                            '2) seuraavat rivit kopioidaan kaksi askelta eteenpäin
                            ' muuttuu:  02.10.2019 FACEBK *GXWGCQE6F2 -9,25 10.694,76
                            ' -------   02.10.2019
                            ' -------   FACEBK *GXWGCQE6F2 -9,25 10.694,76

                            For k = UBound(rivit) To i + 2 Step -1
                                ' Shifts rows from i onward two places down to make room for two
                                ' new rows. The old row i ends up at i+2 and the old row i+1 at
                                ' i+3.
                                rivit(k) = rivit(k - 2)
                            Next
                            '2) yhdistetään ensimmäiset
                            rivit(i + 1) = rivit(i)
                            rivit(i + 2) = rivit(i)
                            ' Drops the last character, which in CRLF text is the carriage return
                            ' left by splitting on vbLf. The rest of the line stays in row i.
                            rivit(i) = rivit(i).Substring(0, Len(rivit(i)) - 1)
                            ' Skips the 10-character date and space and the final character. What
                            ' remains is description, amount and balance: "FACEBK *GXWGCQE6F2
                            ' -9,25 10.694,76".
                            rivit(i + 1) = rivit(i + 1).Substring(10, Len(rivit(i + 1)) - 11)

                            '2) Etsitään summa ja saldo
                            For m = 20 To 1 Step -1
                                If Not Trim(fe_etsiSana(rivit(i), m, " ")) = "" Then
                                    ' The last non-empty word and the one before it are the amount
                                    ' and balance, e.g. "-9,25 10.694,76".
                                    rivit(i + 2) = Trim(fe_etsiSana(rivit(i), m - 1, " ")) & " " & Trim(fe_etsiSana(rivit(i), m, " "))
                                    Exit For
                                End If
                            Next

                            Debug.Print("*" & rivit(i))
                            Debug.Print("*" & rivit(i + 1))
                            Debug.Print("*" & rivit(i + 2))
                            ' Skips the two new rows. With the increment below, the scan resumes
                            ' at the former row i+1, which may be expanded in turn.
                            i = i + 2
                        End If
                    End If
                End If
            End If
            i = i + 1
        Loop

        'ajetaan tulkkausrutiini rivivälillä

        i = 0
        '1) ensin selvitetään onko kyse Danske Bank Oyj:n tiliotteesta
        'kaikki tliotteet eivät ole SEPA-tiliotteita
        '     po.: 02.10.2019 FACEBK *GXWGCQE6F2 -9,25 10.694,76

        teksti = "         "
        korjaus = False
        Do While i < UBound(rivit)
            '2) seuraava rivi
            seuraavaAlku = i + 2

            If seuraavaAlku >= UBound(rivit) Then
                ' Near the end of the data, the entry takes all remaining rows.
                rivimaara = UBound(rivit) - i + 1
            Else
                ' The ten spaces of padding keep Substring(2,1), (5,1) and (10,1) from throwing on
                ' short rows.
                teksti = rivit(seuraavaAlku) & "          "
                ' Moves seuraavaAlku forward until it finds the row that starts the next entry. That is a
                ' row with dots at positions 2 and 5 plus either a space at position 10 or at most
                ' 10 trimmed characters. A page header row or the last row also ends the search.
                ' And binds tighter than Or, so the length test only qualifies the position-10
                ' test. Row seuraavaAlku + 1 and the characters of teksti are read only while seuraavaAlku is short
                ' of the last row.
                While Not teksti.Contains("Tuloste Business Onlinesta") And Not teksti.StartsWith("Danske Bank Oyj") And seuraavaAlku < UBound(rivit) AndAlso Not rivit(seuraavaAlku + 1).StartsWith("Rekisteröity") AndAlso (Not teksti.Substring(2, 1) = "." Or Not teksti.Substring(5, 1) = "." Or Not teksti.Substring(10, 1) = " " And teksti.Trim.Length > 10)
                    seuraavaAlku = seuraavaAlku + 1
                    teksti = rivit(seuraavaAlku) & "          "
                End While

                ' A header row ending in an amount bypasses Tulkinta and goes straight to the
                ' checks.
                If (teksti.Contains("Tuloste Business Onlinesta") Or teksti.StartsWith("Danske Bank Oyj") AndAlso rivit(seuraavaAlku + 1).StartsWith("Rekisteröity")) And teksti.Trim.Substring(teksti.Trim.Length - 3, 1) = "," Then
                    GoTo Tarkistus
                Else
                    ' rivimaara is the number of rows the entry spans: from row i up to, but not
                    ' including, the next entry start.
                    rivimaara = seuraavaAlku - i
                    If seuraavaAlku = UBound(rivit) Then
                        rivimaara = rivimaara + 1
                    End If
                End If
            End If

Tulkinta:
            rivi = rivit(i)
            rivi = rivi.Trim

            If rivi.Length > 9 Then
                If rivi.Substring(2, 1) = "." And rivi.Substring(5, 1) = "." Then
                    'Vanmana 2022 Päivämäärä oli seuraavalla rivillä pelkästään
                    Dim seuraava As String = rivit(i + 1) & "          "
                    ' korjaus forces this branch. Otherwise it is taken when the next row is
                    ' neither a date row nor a page header.
                    If korjaus Or (Not seuraava.Substring(2, 1) = "." Or Not seuraava.Substring(5, 1) = ".") And Not seuraava.Contains("Tuloste Business Onlinesta") And Not seuraava.StartsWith("Danske Bank Oyj") And (i + 2 > UBound(rivit) OrElse Not rivit(i + 2).StartsWith("Rekisteröity")) Then
                        'uso 2022: Jos aiempi aineistonrivi oli pelkkä päivämäärä, siirrytään läpivientiin
                        pvm = rivi.Substring(0, 10)
                        lisaselite2 = ""
                        If Not korjaus Then
                            If rivi.Length > 11 Then
                                lisaselite2 = rivi.Substring(11).Trim
                            End If
                        End If
                        Dim knt As Int32
                        Dim paivarivi As Int32 = i

                        'ohjataan kulkemaan aineisto rivit päivämäärän jälkeen..

                        i = i + rivimaara - 1
                        ' The last row of the entry carries the amount and balance as its two
                        ' final words.
                        rivi = rivit(i) 'summa ja saldo
                        summa = ""
                        lisaselite = ""

                        '1) lisätietoja voi olla myös tiliotteissa?
                        lisaaselitteita = rivi.Split(" ")

                        If UBound(lisaaselitteita) >= 1 Then
                            ' saldo is the balance, and the word before it is the amount.
                            saldo = lisaaselitteita(UBound(lisaaselitteita))
                            summa = lisaaselitteita(UBound(lisaaselitteita) - 1)
                            If UBound(lisaaselitteita) >= 1 Then
                                If korjaus Then
                                    ' In korjaus mode, word 0 is the date of a one-row entry, so
                                    ' the description words start at 1.
                                    For knt = 1 To UBound(lisaaselitteita) - 2
                                        lisaselite = lisaselite & lisaaselitteita(knt) & " "
                                    Next
                                Else
                                    For knt = 0 To UBound(lisaaselitteita) - 2
                                        lisaselite = lisaselite & lisaaselitteita(knt) & " "
                                    Next
                                End If
                            End If
                        End If


                        '2) Voipi olla, että erä menee rivin yli niin, että vierastili ei ole samalla rivillä
                        lisaselite = lisaselite.Trim()
                        ' When the amount row has no other words, the row after the date row is
                        ' used instead.
                        If lisaselite = "" Then
                            lisaselite = rivit(paivarivi + 1)
                        End If
                        Dim paivaTeksti As String = rivit(paivarivi) & "          "
                        Dim toinenRivi As String = rivit(paivarivi + 1) & "          "

                        Dim trimmattu As String = rivit(paivarivi).Trim
                        ' When two date rows follow each other and the first has no amount, the
                        ' description is taken from three rows on. If that row is itself a date
                        ' row, the row two on is used instead.
                        If paivaTeksti.Substring(2, 1) = "." And paivaTeksti.Substring(5, 1) = "." And toinenRivi.Substring(2, 1) = "." And toinenRivi.Substring(5, 1) = "." And trimmattu.Length > 3 Then
                            If Not trimmattu.Substring(trimmattu.Length - 3, 1) = "," Then
                                If paivarivi + 4 <= UBound(rivit) AndAlso Not rivit(paivarivi + 3).Contains("Tuloste Business Onlinesta") AndAlso Not rivit(paivarivi + 3).StartsWith("Danske Bank Oyj") AndAlso Not rivit(paivarivi + 4).StartsWith("Rekisteröity") Then
                                    'jos seuraava rivi ei ole maksurivi ja samalla positiivinen sum
                                    lisaselite = rivit(paivarivi + 3)
                                    Dim tarkistettava As String = lisaselite & "          "

                                    If tarkistettava.Substring(2, 1) = "." And tarkistettava.Substring(5, 1) = "." Then
                                        lisaselite = rivit(paivarivi + 2) 'lyhennyssakreiden varalta: ota sittenkin tässä seuraavan rivin numerot
                                    End If
                                End If
                            End If
                        End If
                        ' A minus sign puts txtTili in the tili column and "????" in vtili.
                        ' Otherwise the sides swap. Grid order is vtili, then tili.
                        If summa.Contains("-") Then
                            tili = txtTili.Text
                            vtili = "????"

                        Else
                            vtili = txtTili.Text
                            tili = "????"
                        End If


                        ' For example, "-9,25" becomes "9,25" before yhteiset.Summana.
                        summa = fe_KorvaaMerkki(summa, "-", "")
                        summa = fe_KorvaaMerkki(summa, "+", "")
                        summa = yhteiset.Summana(summa)

                        'Joskus arvot ovat väärinpäin?!?
                        If rivimaara = 3 Then
                            'lisaselite ja lisaselite2 ovat eri päin
                            Dim apu As String = lisaselite
                            lisaselite = lisaselite2
                            lisaselite2 = apu
                        End If
                        grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, lisaselite, lisaselite2, vtili, tili, summa)
                    Else
                        'Uso 2022: Numeroarvot, maksaja ja saaja vasta seuraavalla rivillä (kaikki?)
                        lisaaselitteita = rivi.Split(" ")
                        pvm = lisaaselitteita(0)
                        ' Three-row entry: if the first row holds only the date, the words are
                        ' taken from the entry's last row.
                        If rivimaara - 1 = 2 Then
                            'Kun kyseisen rivin perässä ei ole summaa, siirrytään seuraavalle riville
                            If UBound(lisaaselitteita) = 0 Then
                                i = i + rivimaara - 1
                                rivi = rivit(i)
                                lisaaselitteita = rivi.Split(" ")
                            End If
                            ' The amount is the second-to-last word, the last being the balance.
                            summa = lisaaselitteita(UBound(lisaaselitteita) - 1)
                            lisaselite = ""
                            For knt As Int32 = 1 To UBound(lisaaselitteita) - 2
                                lisaselite = lisaselite & " " & lisaaselitteita(knt)
                            Next
                            lisaselite = lisaselite.Trim()
                            lisaselite2 = ""

                        Else
                            ' Longer entries take the description from the third row after the
                            ' date row. When the date row has nothing else, the amount comes from
                            ' the entry's last row.
                            Dim paluurivi As Int32 = i + rivimaara - 1
                            i = i + 3
                            lisaselite = rivit(i)
                            If UBound(lisaaselitteita) = 0 Then
                                i = paluurivi
                                rivi = rivit(i)
                                lisaaselitteita = rivi.Split(" ")
                            End If
                            summa = lisaaselitteita(UBound(lisaaselitteita) - 1)
                            lisaselite2 = ""
                        End If

                        If summa.Contains("-") Then
                            tili = txtTili.Text
                            vtili = "????"

                        Else
                            vtili = txtTili.Text
                            tili = "????"
                        End If


                        summa = fe_KorvaaMerkki(summa, "-", "")
                        summa = fe_KorvaaMerkki(summa, "+", "")
                        summa = yhteiset.Summana(summa)
                        If rivimaara = 3 Then
                            Dim apu As String = lisaselite
                            lisaselite = lisaselite2 'lisaselite ja lisaselite2 ovat eri päin
                            lisaselite2 = apu
                        End If
                        grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, lisaselite, lisaselite2, vtili, tili, summa)

                    End If
                End If
            End If

Tarkistus:
            If korjaus Then
                If i + 2 <= UBound(rivit) Then
                    If rivit(i + 1).Contains("Tuloste Business Onlinesta") Or rivit(i + 1).StartsWith("Danske Bank Oyj") And rivit(i + 2).StartsWith("Rekisteröity") Then
                        'Jos rivin jälkeen seuraa Danske:n tuloste, jumpataan sen yli
                        seuraavaAlku = i + 2
                        teksti = rivit(seuraavaAlku) & "          "
                        If seuraavaAlku < UBound(rivit) Then
                            ' Skips a page header that follows the entry by advancing to the next
                            ' date row.
                            While Not teksti.Contains("Tuloste Business Onlinesta") And Not teksti.StartsWith("Danske Bank Oyj") And Not rivit(seuraavaAlku + 1).StartsWith("Rekisteröity") And seuraavaAlku < UBound(rivit) And (Not teksti.Substring(2, 1) = "." Or Not teksti.Substring(5, 1) = ".")
                                seuraavaAlku = seuraavaAlku + 1
                                teksti = rivit(seuraavaAlku) & "          "
                                If seuraavaAlku >= UBound(rivit) Then
                                    Exit While
                                End If
                            End While
                            'tätä ei ymmärrä enää maksaa mitenkään ja siirretään seuraavan erän alkuun
                            i = seuraavaAlku - 1
                        End If
                    End If
                End If
            End If

            ' The next entry start is a date row that already ends in an amount (comma third from
            ' the end, as in "-9,25"). That single row is read at once as a one-row entry. korjaus
            ' is set back to False when the scan moves on to an ordinary entry.
            If teksti.Trim.Length > 3 AndAlso teksti.Trim.Substring(teksti.Trim.Length - 3, 1) = "," And teksti.Substring(2, 1) = "." And teksti.Substring(5, 1) = "." Then
                'jos kyseessä ei pyritäkään tuomaan (pelkkää) maksuviitesumma, vaan että se olisi saaja-viite etc,
                'pitää rivi hylätä ja jatkaa seuraavan rivin alkuun
                i = seuraavaAlku
                rivimaara = 1
                seuraavaAlku = seuraavaAlku + 1
                teksti = rivit(seuraavaAlku) & "          "
                korjaus = True
                GoTo Tulkinta
            Else
                i = i + 1
                korjaus = False
            End If
        Loop


    End Sub

End Class
