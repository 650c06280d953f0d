' Turns statement text pasted into txtLahdeAineisto, or a Finvoice XML file named in
' lblTiedostonimi, into booking rows on grd. Every row carries the current contents of txtTosno,
' txtLaji, txtKustP and txtLsno, a date, two description columns, two account columns and an
' amount. The sign of each amount decides which account column gets the "****" marker (or txtTili)
' and which gets "????", and the sign itself is then stripped. Helpers in yhteiset and EuroYht
' clean and parse the amount text. The two card parsers also append a closing total row, so the
' source text or file must be in place before a method is called.
Imports System.IO

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scans the lines for a due-date line and for fixed-column transaction lines, adds one grd row
    ''' per transaction and keeps a running total for the closing row.
    ''' </summary>
    Public Sub tulk_mastercard_nordea_business_card_maalaamalla()

        Dim tied As String = txtLahdeAineisto.Text
        Dim rivit() As String = tied.Split(vbLf)
        Dim pvm, rivi, rivi2, rivi3 As String

        pvm = ""

        Dim yhteensä As Double = 0
        Dim i As Integer = 0

        ' The loop stops before the last element from the split, so any text after the final line
        ' feed is never parsed.
        Do Until i >= UBound(rivit)

            rivi = rivit(i).Trim
            rivi = yhteiset.ilmanRivinvaihtoja(rivi)

            If rivi.StartsWith("Maksettava viimeistään") Then
                ' The last six characters are read as DDMMYY, so a line ending in "150324" gives
                ' "15.03.2024". The date is used for every row added after it, and rows added
                ' before it get an empty date.
                Dim pvm_2 As String = rivi.Trim.Substring(rivi.Length - 6, 6)
                pvm = pvm_2.Substring(0, 2) + "." + pvm_2.Substring(2, 2) + "." + CStr(2000 + Val(pvm_2.Substring(4, 2)))

            End If

            If rivi.Length > 6 Then

                ' vainNumerot keeps only the digits, so the comparison holds only when all six
                ' leading characters are digits.
                If rivi.Substring(0, 6) = vainNumerot(rivi.Substring(0, 6)) Then ' onko rivin kuusi ensimmäistä vain numeroita = päivämäärä!

                    If rivi.Length > 65 Then
                        ' Transaction lines must have ten spaces at positions 6 to 15. The
                        ' description is then read from positions 17 to 38, the second text from
                        ' 39 to 63, and the amount from the last ten characters.
                        If rivi.Substring(6, 10) = "          " Then

                            rivi2 = rivi.Substring(17, 22).Trim
                            rivi3 = rivi.Substring(39, 25).Trim
                            Dim rivi4 = rivi.Substring(rivi.Length - 10, 10)

                            Dim debtili As String = "????"
                            Dim krtili As String = "****"
                            ' The amount text is parsed by fe_yleisVal and added to the total,
                            ' while the row itself keeps the raw ten-character text.
                            yhteensä += EuroYht.fe_yleisVal(rivi4)

                            grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, rivi2, rivi3, debtili, krtili, rivi4)

                        End If
                    End If

                End If

            End If

            i += 1

        Loop

        ' The total row is added even when no transaction matched, with a sum of 0. It puts
        ' txtTili in the second account column, and ToString formats the sum with the current
        ' culture.
        grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, "Nordea Business Card", "", "****", txtTili.Text, yhteensä.ToString)


    End Sub

    ''' <summary>
    ''' Treats any line whose third character from the end is a comma and which contains "/ " as a
    ''' transaction. The date is cut out of that line, and the description comes from the line just
    ''' before the next transaction or invoice total.
    ''' </summary>
    Public Sub tulk_mastercard_nordea_business_card_maalaamalla_2()

        Dim tied As String = txtLahdeAineisto.Text
        Dim rivit() As String = tied.Split(vbLf)
        Dim pvm, rivi, rivi2, rivi3 As String

        pvm = ""

        Dim yhteensä As Double = 0
        Dim i As Integer = 0

        Do Until i >= UBound(rivit)

            rivi = rivit(i).Trim
            rivi = yhteiset.ilmanRivinvaihtoja(rivi)

            If rivi.Length > 3 Then

                If rivi.Substring(rivi.Length - 3, 1) = "," And rivi.Contains("/ ") Then

                    ' InStrRev is 1-based, so mj is the 0-based index just after the last dot
                    ' before the amount, and the five characters taken start with the year,
                    ' whichever year that is.
                    Dim mj As Integer = InStrRev(rivi, ".", InStrRev(rivi, " "))

                    ' Example: in "KAUPPA / 12.03.2024 45,60", mj is 15 and pvm starts as "2024 ".
                    ' The walk below then prepends ".", "3", "0", ".", "2" and "1" and stops at
                    ' the space, giving "12.03.2024 " with its trailing space.
                    pvm = rivi.Substring(mj).Substring(0, 5)

                    Dim kaa As Integer = mj - 1
                    Dim vara As String = rivi.Substring(kaa, 1)
                    ' The walk stops at a space or once kaa drops to 2, so characters at indexes 0
                    ' to 2 are never part of the date.
                    Do While kaa > 2 And Not vara = " "

                        pvm = vara + pvm

                        kaa -= 1
                        vara = rivi.Substring(kaa, 1)
                    Loop

                    Dim seuraava As Integer = i + 1
                    Dim seuraavaRivi As String = yhteiset.ilmanRivinvaihtoja(rivit(seuraava))

                    ' The scan looks for the next transaction-shaped line or a line starting
                    ' "LASKU YHTEENSÄ", and it ends at the last index if neither is found.
                    Do While seuraava < UBound(rivit) And Not (seuraavaRivi.Length > 3 AndAlso seuraavaRivi.Substring(seuraavaRivi.Length - 3, 1) = "," And seuraavaRivi.Contains("/ ") Or seuraavaRivi.StartsWith("LASKU YHTEENSÄ"))
                        seuraava += 1
                        seuraavaRivi = yhteiset.ilmanRivinvaihtoja(rivit(seuraava))
                    Loop


                    Dim rivi_2 As String
                    ' When the scan ran off the end, the last line becomes the description.
                    ' Otherwise it is the line just above the stopping line, which may be the
                    ' transaction line itself when the next line already matches.
                    If seuraava = UBound(rivit) Then
                        rivi_2 = rivit(seuraava)
                    Else
                        rivi_2 = rivit(seuraava - 1)
                    End If

                    Dim sanat As String() = rivi.Split(" ")
                    ' The amount is the last space-separated word, such as "45,60" in the example
                    ' above.
                    Dim summa As String = sanat(UBound(sanat))

                    Dim debtili As String = "????"
                    Dim krtili As String = "****"

                    grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, rivi_2, rivi3, debtili, krtili, summa)

                    yhteensä += EuroYht.fe_yleisVal(summa)

                End If

            End If

            i += 1

        Loop

        ' Same closing total row as in the first card parser, using the last date found.
        grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, "Nordea Business Card", "", "****", txtTili.Text, yhteensä.ToString)

    End Sub


    Public Sub tulk_paypal_csv()

        '* CSV-muotoisen PayPal tiliotteen tulkintafunktio
        Dim tied As String = txtLahdeAineisto.Text
        Dim rivit() As String = tied.Split(vbLf)
        Dim selite, rivi, rivi2, summa As String

        Dim i As Integer = UBound(rivit)
        Do Until i < 1

            rivi = rivit(i)
            Dim kentat As String()

            If rivi.Length > 5 Then

                kentat = rivi.Split(vbTab)

                If UBound(kentat) < 2 Then
                    ' Without tabs, the line is split on commas. Every field used below is
                    ' stripped of its first and last character.
                    kentat = rivi.Split(",")
                End If

                ' The date is month/day/year, so "3/15/2024" with its enclosing characters removed
                ' becomes "15.3.2024".
                Dim pvmteksti As String = kentat(0).Substring(1, kentat(0).Length - 2)
                Dim pvmosat() As String = pvmteksti.Split("/")
                Dim pv, kk, vv As String
                pv = pvmosat(1)
                kk = pvmosat(0)
                vv = pvmosat(2)

                Dim pvm As String = pv & "." & kk & "." & vv
                Dim asiakas As String = kentat(3).Substring(1, kentat(3).Length - 2)

                Dim lisaselite As String = ""
                Dim maara As String
                ' The field at index 4 is the transaction type. The four listed types set maara to
                ' "ei", which suppresses the row.
                Select Case kentat(4).Substring(1, kentat(4).Length - 2)

                    Case "Charge From Credit Card"
                        maara = "ei"
                    Case "Invoice Sent"
                        maara = "ei"
                    Case "Currency Conversion"
                        maara = "ei"
                    Case "Order"
                        maara = "ei"
                    Case Else

                        Dim valuutta As String = kentat(6).Substring(1, kentat(6).Length - 2)

                        ' Only EUR rows carry their amount. Other currencies get a zero amount
                        ' that keeps the sign, and their currency and original amount go into the
                        ' second description.
                        If valuutta = "EUR" Then

                            maara = kentat(7).Substring(1, kentat(7).Length - 2)

                        Else

                            If kentat(7).Substring(1, kentat(7).Length - 2).Contains("-") Then
                                maara = "-0,00"
                            Else
                                maara = "0,00"
                            End If

                            lisaselite = kentat(6).Substring(1, kentat(6).Length - 2) & " " &
                                    kentat(7).Substring(1, kentat(7).Length - 2)

                        End If

                End Select


                If Not maara = "ei" Then

                    Dim debtili As String
                    Dim krtili As String

                    ' A minus sign puts "****" in the first account column and "????" in the
                    ' second, and the reverse otherwise.
                    If maara.Contains("-") Then
                        debtili = "****"
                        krtili = "????"
                    Else
                        krtili = "****"
                        debtili = "????"
                    End If

                    maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                    ' The sign is removed first, so Summana receives only the magnitude.
                    maara = yhteiset.Summana(maara)
                    grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, asiakas, lisaselite, debtili, krtili, maara)

                End If

            End If

            i -= 1

        Loop

    End Sub

    ''' <summary>
    ''' Walks the lines forward from index 1. Each EUR row can produce up to three grd rows, for
    ''' gross, net and fees, from the fields at indexes 7, 9 and 8.
    ''' </summary>
    Public Sub tulk_paypal_csv_3()

        Dim tied As String = txtLahdeAineisto.Text

        Dim selite, rivi, rivi2, summa As String

        Dim rivit() As String = tied.Split(vbLf)
        Dim luku As Integer

        For luku = 1 To UBound(rivit)

            rivi = rivit(luku)
            Dim kentat As String()

            If rivi.Length > 5 Then

                kentat = rivi.Split(vbTab)

                If UBound(kentat) < 2 Then
                    ' Semicolons are the fallback. Only the type field is stripped of its first
                    ' and last character, and the other fields are used as they stand. The date is
                    ' split on slashes, month first.
                    kentat = rivi.Split(";")
                End If

                Dim pvmteksti As String = kentat(0)
                Dim pvmosat() As String = pvmteksti.Split("/")
                Dim pv, kk, vv As String
                pv = pvmosat(1)
                kk = pvmosat(0)
                vv = pvmosat(2)

                Dim pvm As String = pv & "." & kk & "." & vv
                Dim selvite As String = kentat(3)

                Dim lisaselite As String = ""
                Dim maara As String

                ' Only the type field is stripped, so its exact text decides whether the row is
                ' skipped.
                Select Case kentat(4).Substring(1, kentat(4).Length - 2)

                    Case "Charge From Credit Card"
                        maara = "ei"
                    Case "Invoice Sent"
                        maara = "ei"
                    Case "Currency Conversion"
                        maara = "ei"
                    Case "Order"
                        maara = "ei"
                    Case Else

                        Dim valuutta As String = kentat(6)

                        ' The three postings share the date and description but flip the account
                        ' markers differently. A negative gross or fee puts "????" first, while a
                        ' negative net puts "****" first.
                        If valuutta = "EUR" Then

                            selvite = "PayPal bruttomyynti"
                            lisaselite = kentat(3)
                            maara = kentat(7)

                            Dim debtili, krtili As String
                            If maara.Contains("-") Then
                                debtili = "????"
                                krtili = "****"
                            Else
                                krtili = "????"
                                debtili = "****"
                            End If

                            maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                            ' The unsigned text is parsed and reformatted with two decimals, so
                            ' "1234,5" becomes "1234.50" or "1234,50" depending on the culture.
                            maara = Format(EuroYht.fe_yleisVal(maara), "0.00")

                            ' The zero check parses the formatted text again, so a zero gross, net
                            ' or fee posting adds no row.
                            If Not EuroYht.fe_yleisVal(maara) = 0 Then

                                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selvite, lisaselite, debtili, krtili, maara)

                            End If

                            selvite = "PayPal nettomyynti"
                            lisaselite = kentat(3)
                            maara = kentat(9)

                            If maara.Contains("-") Then
                                debtili = "****"
                                krtili = "????"
                            Else
                                krtili = "****"
                                debtili = "????"
                            End If

                            maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                            maara = Format(EuroYht.fe_yleisVal(maara), "0.00")

                            If Not EuroYht.fe_yleisVal(maara) = 0 Then

                                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selvite, lisaselite, debtili, krtili, maara)

                            End If


                            selvite = "PayPal kulut"
                            lisaselite = kentat(3)
                            ' Fees are read from index 8, between gross at 7 and net at 9.
                            maara = kentat(8)
                            If maara.Contains("-") Then
                                debtili = "????"
                                krtili = "****"
                            Else
                                krtili = "????"
                                debtili = "****"
                            End If

                            maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                            maara = Format(EuroYht.fe_yleisVal(maara), "0.00")

                            If Not EuroYht.fe_yleisVal(maara) = 0 Then

                                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selvite, lisaselite, debtili, krtili, maara)

                            End If

                        Else
                            If kentat(7).Contains("-") Then
                                maara = "-0,00"
                            Else
                                maara = "0,00"
                            End If

                            lisaselite = kentat(6) & " " &
                                    kentat(7)

                        End If


                End Select

            End If

        Next

    End Sub

    ''' <summary>
    ''' Like tulk_paypal_csv, it walks backward from the last line to index 1 and strips the first
    ''' and last character of each field. Here the currency is at index 7 and the amount at index
    ''' 10.
    ''' </summary>
    Public Sub tulk_paypal_csv_2()

        '* CSV-muotoisen PayPal tiliotteen tulkintafunktio
        Dim tied As String = txtLahdeAineisto.Text
        Dim rivit() As String = tied.Split(vbLf)
        Dim selite, rivi, rivi2, summa As String

        Dim i As Integer = UBound(rivit)
        Do Until i < 1

            rivi = rivit(i)
            Dim kentat As String()

            If rivi.Length > 5 Then

                kentat = rivi.Split(vbTab)

                If UBound(kentat) < 2 Then
                    kentat = rivi.Split(",")
                End If

                Dim pvmteksti As String = kentat(0).Substring(1, kentat(0).Length - 2)
                Dim pvmosat() As String = pvmteksti.Split("/")
                Dim pv, kk, vv As String
                pv = pvmosat(1)
                kk = pvmosat(0)
                vv = pvmosat(2)

                Dim pvm As String = pv & "." & kk & "." & vv
                Dim asiakas As String = kentat(3).Substring(1, kentat(3).Length - 2)

                Dim lisaselite As String = ""
                Dim maara As String
                Dim valuutanvaihto As Boolean = False

                Select Case kentat(4).Substring(1, kentat(4).Length - 2)

                    Case "Charge From Credit Card"
                        maara = "ei"
                    Case "Invoice Sent"
                        maara = "ei"
                    ' Conversion rows read their amount only when the currency is EUR, and the
                    ' valuutanvaihto flag then holds them back from grd.
                    Case "Currency Conversion"

                        If kentat(7).Substring(1, kentat(7).Length - 2) = "EUR" Then
                            maara = kentat(10).Substring(1, kentat(10).Length - 2)
                        End If

                        valuutanvaihto = True

                    Case "Order"
                        maara = "ei"
                    Case Else

                        ' Non-conversion rows that pass the type test branch on currency. A
                        ' non-EUR row gets a zero amount with its sign, plus currency and amount
                        ' text in the second description.
                        Select Case kentat(7).Substring(1, kentat(7).Length - 2)

                            Case "EUR"

                                'jos valuutta on euro niin otetaan summa
                                maara = kentat(10).Substring(1, kentat(10).Length - 2)

                            ' jos ei ole euro niin selite muodostuu valuutasta ja summasta
                            Case Else

                                If kentat(10).Substring(1, kentat(10).Length - 2).Contains("-") Then
                                    maara = "-0,00"
                                Else
                                    maara = "0,00"
                                End If

                                lisaselite = kentat(7).Substring(1, kentat(7).Length - 2) & " " &
                                    kentat(10).Substring(1, kentat(10).Length - 2)

                        End Select

                End Select

                ' Trimming removes surrounding spaces before the "ei" test and the sign check.
                maara = maara.Trim

                If Not maara = "ei" Then

                    Dim debtili As String
                    Dim krtili As String

                    If maara.Contains("-") Then
                        debtili = "****"
                        krtili = "????"
                    Else
                        krtili = "****"
                        debtili = "????"
                    End If

                    maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                    maara = yhteiset.Summana(maara)

                    ' Conversion rows set valuutanvaihto and are never added, though their amount is
                    ' still read.
                    If Not valuutanvaihto Then
                        grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, asiakas, lisaselite, debtili, krtili, maara)
                    End If

                End If

            End If

            i -= 1

        Loop

    End Sub

    ''' <summary>
    ''' Reads the Finvoice file and adds one grd row for each InvoiceRow element that has a delivery
    ''' date.
    ''' </summary>
    Public Sub tulk_finvoice()

        ' PI-kirjausten muodostusfunktio: Maaritellaan äsken prosessoidusta tiedostosta
        ' kirjauslauseiden tarvitsemat tiedot
        Dim asetukset As New System.Xml.XmlReaderSettings()
        ' DTDs are ignored and no resolver is set, so external entities and DTDs are not fetched
        ' while the file loads.
        asetukset.DtdProcessing = System.Xml.DtdProcessing.Ignore
        asetukset.XmlResolver = Nothing
        asetukset.IgnoreWhitespace = True

        Dim doc As XDocument
        Using lukija As System.Xml.XmlReader = System.Xml.XmlReader.Create(lblTiedostonimi.Text, asetukset)
            doc = XDocument.Load(lukija)
        End Using

        ' Descendants is given a name without a namespace, so only unqualified InvoiceRow elements
        ' match. For each one, the first DeliveryDate, ArticleIdentifier and RowAmount child
        ' values are taken, and a missing child gives Nothing.
        Dim InvoiceRowData = From s In doc.Descendants("InvoiceRow")
                             Select paiva = s.<DeliveryDate>.Value,
                                    selite = s.<ArticleIdentifier>.Value,
                                    rivisumma = s.<RowAmount>.Value

        For Each s In InvoiceRowData

            ' Rows without a DeliveryDate child are skipped.
            If Not IsNothing(s.paiva) Then

                ' laitetaan alkion tiedot riveille ja tehdään summan etumerkin vaihto
                Dim pvm As String = s.paiva.ToString
                ' The date is read as YYYYMMDD, so "20240312" becomes "12.03.2024". A shorter
                ' value throws here.
                pvm = pvm.Substring(6, 2) & "." &
                      pvm.Substring(4, 2) & "." & pvm.Substring(0, 4)

                ' A missing ArticleIdentifier becomes an empty description.
                Dim rivin_selite As String = If(s.selite, "")
                Dim lisaselite As String = ""

                Dim debtili As String
                Dim krtili As String
                Dim summa As String

                ' A missing RowAmount makes ToString throw here, because only the date is checked
                ' for Nothing.
                If s.rivisumma.ToString.Contains("-") Then
                    debtili = "****"
                    krtili = "????"

                    ' Every minus sign is removed, and the sign lives on only in which account
                    ' column gets which marker.
                    summa = s.rivisumma.ToString.Replace("-", "")
                Else
                    krtili = "****"
                    debtili = "????"

                    summa = s.rivisumma.ToString
                End If

                summa = yhteiset.Summana(summa)

                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, rivin_selite, lisaselite, debtili, krtili, summa)

            End If

        Next


    End Sub

    ''' <summary>
    ''' Reads entries from plain text in three steps: a line ending in + or -, then a line with dots
    ''' at indexes 2 and 8, then the amount line that yhteiset.onsumma accepts. Each pass starts
    ''' again from the date line of the previous entry.
    ''' </summary>
    Public Sub tulk_nordea_hlo_pdf_tiliote_maalaamalla()

        '  Muodostetaan kirjaukset oheiskäyttäjän tiliotteesta luetuilla tiedoilla

        Dim tied As String = txtLahdeAineisto.Text

        ' Carriage returns are removed so that EndsWith and the fixed-position tests see each line
        ' without a trailing CR.
        tied = tied.Replace(vbCr, "")
        Dim rivit() As String = tied.Split(vbLf)
        Dim rivi, pvmtesti As String

        Dim lpi As Integer = 0
        Do Until lpi >= UBound(rivit)

            ' Twelve spaces of padding keep the Substring calls at indexes 2 and 8 from failing on
            ' short lines.
            rivi = rivit(lpi) & "            "

            Dim pvm, selite_1, summa As String

            Do While lpi < UBound(rivit) _
                    And
                    Not rivi.Trim.EndsWith("-") And
                    Not rivi.Trim.EndsWith("+")

                lpi += 1
                rivi = rivit(lpi) & "            "

            Loop

            rivi = rivit(lpi) & "            "

            ' The line accepted here has dots at indexes 2 and 8, such as "12.03 14.03", and it
            ' becomes lpi, the entry's date line.
            Do While lpi < UBound(rivit) _
                    And
                    (Not rivi.Substring(2, 1) = "." Or
                    Not rivi.Substring(8, 1) = ".")

                lpi += 1
                rivi = rivit(lpi) & "            "

            Loop

            ' An entry is built only when at least two lines follow the date line, because the
            ' first description is taken two lines below it.
            If lpi + 2 < UBound(rivit) Then

                ' The first five characters give day and month, and txtVuosi supplies the year, so
                ' "12.03" with 2024 becomes "12.03.2024".
                pvm = rivit(lpi).Substring(0, 5) + "." + txtVuosi.Text
                selite_1 = rivit(lpi + 2)

                Dim cnt As Integer = lpi

                rivi = rivit(cnt) & "            "

                Do While cnt < UBound(rivit) _
                        And
                        Not rivi.Trim.EndsWith("+") And
                        Not rivi.Trim.EndsWith("-")

                    cnt += 1
                    rivi = rivit(cnt) & "            "

                Loop

                ' After the line ending in + or -, the scan moves on until yhteiset.onsumma
                ' accepts a line, and that line is the amount.
                Do While cnt < UBound(rivit) _
                        And
                        Not yhteiset.onsumma(rivi)

                    cnt += 1
                    rivi = rivit(cnt) & "            "

                Loop

                summa = rivit(cnt)

                Dim selite_2 As String = ""
                ' The distance from the date line to the amount line picks the second description.
                ' At 6 it is two lines up. At 5 or 7 it is one line up unless that line does not
                ' start with "viite ", and then three up. At 8 it is three up, falling back to
                ' two.
                Select Case cnt - lpi

                    Case 6
                        selite_2 = rivit(cnt - 2)
                    Case 5, 7
                        selite_2 = rivit(cnt - 1)
                        If Not selite_2.ToLower.StartsWith("viite ") Then
                            selite_2 = rivit(cnt - 3)
                        End If
                    Case 8
                        selite_2 = rivit(cnt - 3)
                        If Not selite_2.ToLower.StartsWith("viite ") Then
                            selite_2 = rivit(cnt - 2)
                        End If
                End Select

                If selite_2.ToLower.StartsWith("viite ") Then
                    ' Substring(5) drops the word "viite" and Trim drops the space, so "Viite
                    ' 12345" becomes "12345". Other distances leave the description empty.
                    selite_2 = selite_2.Substring(5).Trim
                End If

                Dim debtili As String
                Dim krtili As String

                ' A minus sign puts "????" in the first account column and txtTili in the second,
                ' and the reverse otherwise.
                If summa.Contains("-") Then
                    debtili = "????"
                    krtili = txtTili.Text
                Else
                    krtili = "????"
                    debtili = txtTili.Text
                End If

                summa = yhteiset.fe_KorvaaMerkki(summa, "+", "")
                summa = yhteiset.fe_KorvaaMerkki(summa, "-", "")
                summa = yhteiset.fe_KorvaaMerkki(summa, " ", "")
                ' Signs, spaces and dots are removed before Summana, so "1 234.56-" would arrive
                ' as "123456". Only text whose decimal separator is not a dot keeps its decimals.
                summa = yhteiset.fe_KorvaaMerkki(summa, ".", "")
                summa = yhteiset.Summana(summa)

                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite_1, selite_2,
                             debtili, krtili, summa)

            End If

        Loop

    End Sub

End Class
