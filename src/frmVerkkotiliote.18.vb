Imports System.IO

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    Public Sub tulk_mastercard_nordea_business_card_maalaamalla()

        Dim tied As String = txtLahdeAineisto.Text
        Dim rivit() As String = tied.Split(vbLf)
        Dim t_sel, rivi, rivi2, rivi3 As String

        t_sel = ""

        Dim yhteensä As Double = 0
        Dim i As Integer = 0

        ' The loop stops before UBound, so the element after the final line feed is never read.
        Do Until i >= UBound(rivit)

            rivi = rivit(i).Trim
            rivi = yhteiset.ilmanRivinvaihtoja(rivi)

            ' The due date becomes the date of every row added after this line and of the total
            ' row. Rows read before it get an empty date.
            If rivi.StartsWith("Maksettava viimeistään") Then
                ' The line ends in a DDMMYY date, so "150324" becomes "15.03.2024", always in the
                ' 2000s.
                Dim pvm_2 As String = rivi.Trim.Substring(rivi.Length - 6, 6)
                t_sel = pvm_2.Substring(0, 2) + "." + pvm_2.Substring(2, 2) + "." + CStr(2000 + Val(pvm_2.Substring(4, 2)))

            End If

            If rivi.Length > 6 Then

                If rivi.Substring(0, 6) = vainNumerot(rivi.Substring(0, 6)) Then ' onko rivin kuusi ensimmäistä vain numeroita = päivämäärä!

                    ' A length over 65 keeps the fixed columns readable: description at 17–38,
                    ' reference at 39–63, amount in the last ten characters. Ten blanks after the
                    ' date separate transaction lines from other dated lines.
                    If rivi.Length > 65 Then
                        If rivi.Substring(6, 10) = "          " Then

                            rivi2 = rivi.Substring(17, 22).Trim
                            rivi3 = rivi.Substring(39, 25).Trim
                            Dim rivi4 = rivi.Substring(rivi.Length - 10, 10)

                            Dim selvite As String = "????"
                            Dim määrä As String = "****"
                            yhteensä += EuroYht.fe_yleisVal(rivi4)

                            grd.Rows.Add(txtTosno.Text, t_sel, txtLaji.Text, txtKustP.Text, txtLsno.Text, rivi2, rivi3, selvite, määrä, CStr(rivi4))

                        End If
                    End If

                End If

            End If

            i += 1

        Loop

        ' The closing row puts "****" in debit and the account from txtTili in credit. Its amount
        ' is the unrounded sum formatted by the current culture.
        grd.Rows.Add(txtTosno.Text, t_sel, txtLaji.Text, txtKustP.Text, txtLsno.Text, "Nordea Business Card", "", "****", txtTili.Text, yhteensä.ToString)


    End Sub

    Public Sub tulk_mastercard_nordea_business_card_maalaamalla_2()

        Dim tied As String = txtLahdeAineisto.Text
        Dim rivit() As String = tied.Split(vbLf)
        Dim t_sel, rivi, rivi2, rivi3 As String

        t_sel = ""

        Dim yhteensä As Double = 0
        Dim i As Integer = 0

        Do Until i >= UBound(rivit)

            rivi = rivit(i).Trim
            rivi = yhteiset.ilmanRivinvaihtoja(rivi)

            If rivi.Length > 3 Then

                ' A transaction line ends in an amount with a comma before two decimals and
                ' contains "/ ".
                If rivi.Substring(rivi.Length - 3, 1) = "," And rivi.Contains("/ ") Then

                    ' InStrRev is 1-based, so mj is the 0-based index just after the last dot
                    ' before the amount, and the five characters taken start with the year,
                    ' whichever year that is.
                    Dim mj As Integer = InStrRev(rivi, ".", InStrRev(rivi, " "))

                    t_sel = rivi.Substring(mj).Substring(0, 5)

                    Dim kaa As Integer = mj - 1
                    Dim vara As String = rivi.Substring(kaa, 1)
                    ' Walks back from the dot, prepending characters until a space, which puts day
                    ' and month before the year, e.g. "12.03." + "2024 ". The walk never goes
                    ' below index 2.
                    Do While kaa > 2 And Not vara = " "

                        t_sel = vara + t_sel

                        kaa -= 1
                        vara = rivi.Substring(kaa, 1)
                    Loop

                    ' The description is the line just before the next transaction line or the
                    ' "LASKU YHTEENSÄ" line. At the end of the text it is the last line.
                    Dim porautus As Integer = i + 1
                    Dim mutrjono As String = yhteiset.ilmanRivinvaihtoja(rivit(porautus))

                    ' And binds tighter than Or, so the scan stops at either a transaction line or
                    ' the total line.
                    Do While porautus < UBound(rivit) And Not (mutrjono.Length > 3 AndAlso mutrjono.Substring(mutrjono.Length - 3, 1) = "," And mutrjono.Contains("/ ") Or mutrjono.StartsWith("LASKU YHTEENSÄ"))
                        porautus += 1
                        mutrjono = yhteiset.ilmanRivinvaihtoja(rivit(porautus))
                    Loop


                    Dim rivi_2 As String
                    If porautus = UBound(rivit) Then
                        rivi_2 = rivit(porautus)
                    Else
                        rivi_2 = rivit(porautus - 1)
                    End If

                    Dim rivi_3 As String = rivi
                    Dim rivilajittelu As String() = rivi_3.Split(" ")
                    ' The amount is the last space-separated token of the transaction line.
                    Dim rivi_4 As String = rivilajittelu(UBound(rivilajittelu))

                    Dim selvite As String = "????"
                    Dim määrä As String = "****"

                    grd.Rows.Add(txtTosno.Text, t_sel, txtLaji.Text, txtKustP.Text, txtLsno.Text, rivi_2, rivi3, selvite, määrä, rivi_4)

                    yhteensä += EuroYht.fe_yleisVal(rivi_4)

                End If

            End If

            i += 1

        Loop

        grd.Rows.Add(txtTosno.Text, t_sel, txtLaji.Text, txtKustP.Text, txtLsno.Text, "Nordea Business Card", "", "****", txtTili.Text, yhteensä.ToString)

    End Sub


    Public Sub tulk_paypal_csv()

        '* CSV-muotoisen PayPal tiliotteen tulkintafunktio
        Dim tied As String = txtLahdeAineisto.Text
        Dim rivit() As String = tied.Split(vbLf)
        Dim selite, rivi, rivi2, summa As String

        ' Walks from the last line down to index 1, so the header at index 0 is skipped and rows
        ' come out in reverse file order.
        Dim i As Integer = UBound(rivit)
        Do Until i < 1

            rivi = rivit(i)
            Dim rivilajittelu As String()

            If rivi.Length > 5 Then

                ' Tab-separated text is tried first, and fewer than three fields falls back to
                ' commas.
                rivilajittelu = rivi.Split(vbTab)

                If UBound(rivilajittelu) < 2 Then
                    rivilajittelu = rivi.Split(",")
                End If

                ' Fields are quoted, and Substring(1, Length - 2) drops the quotes. The date is
                ' M/D/Y and becomes D.M.Y, e.g. "3/15/2024" gives "15.3.2024".
                Dim pvv_rv As String = rivilajittelu(0).Substring(1, rivilajittelu(0).Length - 2)
                Dim pvastalyt() As String = pvv_rv.Split("/")
                Dim pv, kk, vv As String
                pv = pvastalyt(1)
                kk = pvastalyt(0)
                vv = pvastalyt(2)

                Dim pvm As String = pv & "." & kk & "." & vv
                Dim asiakas As String = rivilajittelu(3).Substring(1, rivilajittelu(3).Length - 2)

                Dim määrä As String = ""
                Dim maara As String
                Select Case rivilajittelu(4).Substring(1, rivilajittelu(4).Length - 2)

                    ' "ei" marks types that produce no row.
                    Case "Charge From Credit Card"
                        maara = "ei"
                    Case "Invoice Sent"
                        maara = "ei"
                    Case "Currency Conversion"
                        maara = "ei"
                    Case "Order"
                        maara = "ei"
                    Case Else

                        Dim valiuutinen As String = rivilajittelu(6).Substring(1, rivilajittelu(6).Length - 2)

                        If valiuutinen = "EUR" Then

                            maara = rivilajittelu(7).Substring(1, rivilajittelu(7).Length - 2)

                        Else

                            ' Non-euro amounts are booked as zero with their sign kept. The
                            ' currency and original amount go to the reference column.
                            If rivilajittelu(7).Substring(1, rivilajittelu(7).Length - 2).Contains("-") Then
                                maara = "-0,00"
                            Else
                                maara = "0,00"
                            End If

                            määrä = rivilajittelu(6).Substring(1, rivilajittelu(6).Length - 2) & " " &
                                    rivilajittelu(7).Substring(1, rivilajittelu(7).Length - 2)

                        End If

                End Select


                If Not maara = "ei" Then

                    Dim selvite As String
                    Dim määrä_2 As String

                    ' A negative amount puts "****" in debit and "????" in credit. The amount
                    ' itself is written without a sign.
                    If maara.Contains("-") Then
                        selvite = "****"
                        määrä_2 = "????"
                    Else
                        määrä_2 = "****"
                        selvite = "????"
                    End If

                    maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                    maara = yhteiset.Summana(maara)
                    grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, asiakas, määrä, selvite, määrä_2, maara)

                End If

            End If

            i -= 1

        Loop

    End Sub

    Public Sub tulk_paypal_csv_3()

        Dim tied As String = txtLahdeAineisto.Text

        Dim selite, rivi, rivi2, summa As String

        Dim rivit() As String = tied.Split(vbLf)
        Dim luku As Integer

        ' Starts at index 1 to skip the header. The element after the final line feed is read too.
        For luku = 1 To UBound(rivit)

            rivi = rivit(luku)
            Dim rivilajittelu As String()

            If rivi.Length > 5 Then

                rivilajittelu = rivi.Split(vbTab)

                If UBound(rivilajittelu) < 2 Then
                    ' Semicolons are the fallback. Only the type field is stripped of its first
                    ' and last character, and the other fields are used as they stand. The date is
                    ' split on slashes, month first.
                    rivilajittelu = rivi.Split(";")
                End If

                Dim pvv_rv As String = rivilajittelu(0)
                Dim pvastalyt() As String = pvv_rv.Split("/")
                Dim pv, kk, vv As String
                pv = pvastalyt(1)
                kk = pvastalyt(0)
                vv = pvastalyt(2)

                Dim pvm As String = pv & "." & kk & "." & vv
                Dim selvite As String = rivilajittelu(3)

                Dim määrä As String = ""
                Dim maara As String

                Select Case rivilajittelu(4).Substring(1, rivilajittelu(4).Length - 2)

                    Case "Charge From Credit Card"
                        maara = "ei"
                    Case "Invoice Sent"
                        maara = "ei"
                    Case "Currency Conversion"
                        maara = "ei"
                    Case "Order"
                        maara = "ei"
                    Case Else

                        Dim valijuutinen As String = rivilajittelu(6)

                        If valijuutinen = "EUR" Then

                            ' A euro line yields up to three rows: gross from field 7, net from
                            ' field 9 and fees from field 8.
                            selvite = "PayPal bruttomyynti"
                            määrä = rivilajittelu(3)
                            maara = rivilajittelu(7)

                            Dim määrä_m, määrä_v As String
                            If maara.Contains("-") Then
                                määrä_m = "????"
                                määrä_v = "****"
                            Else
                                määrä_v = "????"
                                määrä_m = "****"
                            End If

                            maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                            maara = Format(EuroYht.fe_yleisVal(maara), "0.00")

                            ' Amounts that format to zero at two decimals, e.g. 0.004, add no row.
                            ' Format uses the current culture's decimal separator.
                            If Not EuroYht.fe_yleisVal(maara) = 0 Then

                                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selvite, määrä, määrä_m, määrä_v, maara)

                            End If

                            selvite = "PayPal nettomyynti"
                            määrä = rivilajittelu(3)
                            maara = rivilajittelu(9)

                            ' For the same sign, the net row places the placeholders the opposite
                            ' way to the gross and fee rows.
                            If maara.Contains("-") Then
                                määrä_m = "****"
                                määrä_v = "????"
                            Else
                                määrä_v = "****"
                                määrä_m = "????"
                            End If

                            maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                            maara = Format(EuroYht.fe_yleisVal(maara), "0.00")

                            If Not EuroYht.fe_yleisVal(maara) = 0 Then

                                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selvite, määrä, määrä_m, määrä_v, maara)

                            End If


                            selvite = "PayPal kulut"
                            määrä = rivilajittelu(3)
                            maara = rivilajittelu(8)
                            If maara.Contains("-") Then
                                määrä_m = "????"
                                määrä_v = "****"
                            Else
                                määrä_v = "????"
                                määrä_m = "****"
                            End If

                            maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                            maara = Format(EuroYht.fe_yleisVal(maara), "0.00")

                            If Not EuroYht.fe_yleisVal(maara) = 0 Then

                                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selvite, määrä, määrä_m, määrä_v, maara)

                            End If

                        Else
                            If rivilajittelu(7).Contains("-") Then
                                maara = "-0,00"
                            Else
                                maara = "0,00"
                            End If

                            määrä = rivilajittelu(6) & " " &
                                    rivilajittelu(7)

                        End If


                End Select

            End If

        Next

    End Sub

    Public Sub tulk_paypal_csv_2()

        '* CSV-muotoisen PayPal tiliotteen tulkintafunktio
        Dim tied As String = txtLahdeAineisto.Text
        Dim rivit() As String = tied.Split(vbLf)
        Dim selite, rivi, rivi2, summa As String

        Dim i As Integer = UBound(rivit)
        Do Until i < 1

            rivi = rivit(i)
            Dim rivilajittelu As String()

            If rivi.Length > 5 Then

                rivilajittelu = rivi.Split(vbTab)

                If UBound(rivilajittelu) < 2 Then
                    rivilajittelu = rivi.Split(",")
                End If

                Dim pvv_rv As String = rivilajittelu(0).Substring(1, rivilajittelu(0).Length - 2)
                Dim pvastalyt() As String = pvv_rv.Split("/")
                Dim pv, kk, vv As String
                pv = pvastalyt(1)
                kk = pvastalyt(0)
                vv = pvastalyt(2)

                Dim pvm As String = pv & "." & kk & "." & vv
                Dim asiakas As String = rivilajittelu(3).Substring(1, rivilajittelu(3).Length - 2)

                Dim määrä As String = ""
                Dim maara As String
                Dim valiuutinen As Boolean = False

                Select Case rivilajittelu(4).Substring(1, rivilajittelu(4).Length - 2)

                    Case "Charge From Credit Card"
                        maara = "ei"
                    Case "Invoice Sent"
                        maara = "ei"
                    Case "Currency Conversion"

                        ' In this layout the currency is field 7 and the amount field 10.
                        If rivilajittelu(7).Substring(1, rivilajittelu(7).Length - 2) = "EUR" Then
                            maara = rivilajittelu(10).Substring(1, rivilajittelu(10).Length - 2)
                        End If

                        valiuutinen = True

                    Case "Order"
                        maara = "ei"
                    Case Else

                        Select Case rivilajittelu(7).Substring(1, rivilajittelu(7).Length - 2)

                            Case "EUR"

                                'jos valuutta on euro niin otetaan summa
                                maara = rivilajittelu(10).Substring(1, rivilajittelu(10).Length - 2)

                            ' jos ei ole euro niin selite muodostuu valuutasta ja summasta
                            Case Else

                                If rivilajittelu(10).Substring(1, rivilajittelu(10).Length - 2).Contains("-") Then
                                    maara = "-0,00"
                                Else
                                    maara = "0,00"
                                End If

                                määrä = rivilajittelu(7).Substring(1, rivilajittelu(7).Length - 2) & " " &
                                    rivilajittelu(10).Substring(1, rivilajittelu(10).Length - 2)

                        End Select

                End Select

                maara = maara.Trim

                If Not maara = "ei" Then

                    Dim selvite As String
                    Dim määrä_2 As String

                    If maara.Contains("-") Then
                        selvite = "****"
                        määrä_2 = "????"
                    Else
                        määrä_2 = "****"
                        selvite = "????"
                    End If

                    maara = yhteiset.fe_KorvaaMerkki(maara, "-", "")
                    maara = yhteiset.Summana(maara)

                    ' Conversion rows set valiuutinen and are never added, though their amount is
                    ' still read.
                    If Not valiuutinen Then
                        grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, asiakas, määrä, selvite, määrä_2, maara)
                    End If

                End If

            End If

            i -= 1

        Loop

    End Sub

    Public Sub tulk_finvoice()

        ' PI-kirjausten muodostusfunktio: Maaritellaan äsken prosessoidusta tiedostosta
        ' kirjauslauseiden tarvitsemat tiedot
        Dim asetukset As New System.Xml.XmlReaderSettings()
        ' DTDs are ignored and no resolver is set, so no external DTD or entity is loaded.
        asetukset.DtdProcessing = System.Xml.DtdProcessing.Ignore
        asetukset.XmlResolver = Nothing
        asetukset.IgnoreWhitespace = True

        Dim doc As XDocument
        Using lukija As System.Xml.XmlReader = System.Xml.XmlReader.Create(lblTiedostonimi.Text, asetukset)
            doc = XDocument.Load(lukija)
        End Using

        ' The names carry no namespace, so only InvoiceRow elements in no namespace match. Value
        ' of an absent child element is Nothing.
        Dim InvoiceRowData = From s In doc.Descendants("InvoiceRow")
                             Select paiva = s.<DeliveryDate>.Value,
                                    selite = s.<ArticleIdentifier>.Value,
                                    rivisumma = s.<RowAmount>.Value

        For Each s In InvoiceRowData

            ' Rows without a DeliveryDate add nothing.
            If Not IsNothing(s.paiva) Then

                ' laitetaan alkion tiedot riveille ja tehdään summan etumerkin vaihto
                Dim pvm As String = s.paiva.ToString
                ' DeliveryDate is CCYYMMDD, so "20240315" becomes "15.03.2024".
                pvm = pvm.Substring(6, 2) & "." &
                      pvm.Substring(4, 2) & "." & pvm.Substring(0, 4)

                Dim rivin_selite As String = If(s.selite, "")
                Dim maara As String = ""

                Dim selvite As String
                Dim summa As String
                Dim selvite_summa As String

                ' A minus sign swaps the placeholders, and every minus is dropped from the amount.
                If s.rivisumma.ToString.Contains("-") Then
                    selvite = "****"
                    summa = "????"

                    selvite_summa = s.rivisumma.ToString.Replace("-", "")
                Else
                    summa = "****"
                    selvite = "????"

                    selvite_summa = s.rivisumma.ToString
                End If

                selvite_summa = yhteiset.Summana(selvite_summa)

                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, rivin_selite, maara, selvite, summa, selvite_summa)

            End If

        Next


    End Sub

    Public Sub tulk_nordea_hlo_pdf_tiliote_maalaamalla()

        '  Muodostetaan kirjaukset oheiskäyttäjän tiliotteesta luetuilla tiedoilla

        Dim tied As String = txtLahdeAineisto.Text

        ' Carriage returns are removed so that descriptions and amounts copied from CRLF lines
        ' carry none.
        tied = tied.Replace(vbCr, "")
        Dim rivit() As String = tied.Split(vbLf)
        Dim rivi, pvmtesti As String

        Dim lpi As Integer = 0
        Do Until lpi >= UBound(rivit)

            ' Each line is padded with twelve spaces so the fixed-position checks below, such as
            ' Substring(8, 1), can read short or empty lines.
            rivi = rivit(lpi) & "            "

            Dim pvm, selite_1, summa As String

            ' Moves off the date line used by the previous pass to the next line ending in + or -,
            ' so the date line found next is a new transaction. This holds only while the date
            ' line itself does not end in + or -.
            Do While lpi < UBound(rivit) _
                    And
                    Not rivi.Trim.EndsWith("-") And
                    Not rivi.Trim.EndsWith("+")

                lpi += 1
                rivi = rivit(lpi) & "            "

            Loop

            rivi = rivit(lpi) & "            "

            ' A date line has dots at indexes 2 and 8. Its first five characters are day and
            ' month, so "15.03" with txtVuosi "2024" becomes "15.03.2024".
            Do While lpi < UBound(rivit) _
                    And
                    (Not rivi.Substring(2, 1) = "." Or
                    Not rivi.Substring(8, 1) = ".")

                lpi += 1
                rivi = rivit(lpi) & "            "

            Loop

            ' The description two lines below the date line must exist.
            If lpi + 2 < UBound(rivit) Then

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

                Do While cnt < UBound(rivit) _
                        And
                        Not yhteiset.onsumma(rivi)

                    cnt += 1
                    rivi = rivit(cnt) & "            "

                Loop

                summa = rivit(cnt)

                Dim selite_2 As String = ""
                ' The distance from the date line to the amount line decides which line holds the
                ' reference. For 5, 7 and 8 a line starting with "viite " is preferred and the
                ' other position is the fallback. Any other distance leaves the reference empty.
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
                    ' Substring(5) drops "viite" and Trim drops the space after it.
                    selite_2 = selite_2.Substring(5).Trim
                End If

                Dim selvite As String
                Dim määrä As String

                ' A minus means money out, so the account in txtTili goes to the credit column.
                ' Otherwise it goes to debit.
                If summa.Contains("-") Then
                    selvite = "????"
                    määrä = txtTili.Text
                Else
                    määrä = "????"
                    selvite = txtTili.Text
                End If

                ' Signs, spaces and thousand-separator dots are removed before formatting, e.g.
                ' "1.234,50-" becomes "1234,50".
                summa = yhteiset.fe_KorvaaMerkki(summa, "+", "")
                summa = yhteiset.fe_KorvaaMerkki(summa, "-", "")
                summa = yhteiset.fe_KorvaaMerkki(summa, " ", "")
                summa = yhteiset.fe_KorvaaMerkki(summa, ".", "")
                summa = yhteiset.Summana(summa)

                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite_1, selite_2,
                             selvite, määrä, summa)

            End If

        Loop

    End Sub

End Class
