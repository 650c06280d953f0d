' Turns bank statement text pasted into txtLahdeAineisto into rows of grd, with one method for
' each statement layout: column-based text copied from HTML statements, and line-based text copied
' from PDF statements. Every method splits the text on line feeds and finds the line that starts
' each transaction by a marker. It takes the date, description, reference and amount from that
' line or from fixed neighbouring lines, and adds one row that also carries the values of
' txtTosno, txtLaji, txtKustP and txtLsno. The sign of the amount decides which of the two account
' columns gets txtTili and which gets "????": a credit puts txtTili in the eighth column and a
' debit puts it in the ninth. The methods share only the form's controls, so each one can run on
' its own, and each one appends to grd without clearing it.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    Sub tulk_hand_yr_html_verkkotiliote_maal()

        ' Tunnistetaan vain emätiedon perusteella. Filussa ei ole otsikkotietoja

        Dim txt As String = txtLahdeAineisto.Text
        Dim aRivi, pvm As String
        Dim t, RiviNr As Integer
        Dim l, rivinLoppu As String
        ' Carriage returns stay on the lines, but the Trim calls and the fixed column offsets
        ' below tolerate them.
        Dim Rivi() As String = txt.Split(vbLf)
        t = 0
        RiviNr = 1
        ' Stopping one line short of the end keeps the lookahead to Rivi(t + 2) inside the array.
        Do While t < UBound(Rivi) - 1
            ' The padding lets htmlTapahtumanPaivays read a short line without running out of
            ' characters.
            aRivi = Rivi(t) & "          "
            Do While t < UBound(Rivi) And (htmlTapahtumanPaivays(aRivi) = "")
                t = t + 1
                aRivi = Rivi(t) & "          "
            Loop
            If t >= UBound(Rivi) Then Exit Sub

            pvm = htmlTapahtumanPaivays(aRivi)
            ' A returned value such as "0503" becomes "05.03." followed by the year typed in
            ' txtVuosi.
            pvm = pvm.Substring(0, 2) & "." & pvm.Substring(2, 2) & "." & txtVuosi.Text
            ' The amount is expected at column 82 or later. Because the line must be at least that
            ' long, the Substring(28, 35) below also stays in range.
            rivinLoppu = Rivi(t).Substring(82).Trim
            l = ""
            ' Scans backwards from the end of the line and keeps digits, minus signs and spaces. A
            ' dot becomes a comma, a plus sign is skipped, and any other character ends the scan.
            ' For example, "Ref 12.50-" yields " 12,50-".
            For pp = rivinLoppu.Length - 1 To 0 Step -1
                Dim ch As String = rivinLoppu.Substring(pp, 1)
                If Val(ch) <> 0 Or ch = "0" Or ch = "-" Or ch = " " Then
                    l = ch & l
                ElseIf ch = "." Then
                    l = "," & l
                ElseIf ch = "+" Then
                    l = l
                Else
                    Exit For
                End If
            Next
            l = l.Trim
            ' Drops a stray leading comma and space that the scan can pick up from the preceding
            ' text.
            If l.Substring(0, 2) = ", " Then
                l = l.Substring(2)
            End If
            ' Removes the running transaction number when the scan caught it. With RiviNr 3, "3
            ' 12,50-" becomes " 12,50-", and the space is removed further down.
            If l.Substring(0, RiviNr.ToString.Length + 1) = RiviNr.ToString & " " Then
                l = l.Substring(RiviNr.ToString.Length)
            End If

            Dim tapa As String = Rivi(t)

            If tapa.Length >= 28 Then
                tapa = tapa.Substring(28, 35).Trim
            End If

            ' The message or reference text sits two lines below the transaction line.
            Dim ts As String = Rivi(t + 2).Trim

            Dim ktl, ktp As String

            ' A minus sign marks a debit, and every other amount counts as a credit.
            If l.Contains("-") Then
                ktl = txtTili.Text
                ktp = "????"
            Else
                ktp = txtTili.Text
                ktl = "????"
            End If
            l = l.Replace("-", "")
            l = l.Replace(" ", "")
            grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, tapa, ts, ktp, ktl, l)
            RiviNr = RiviNr + 1
            ' Skips the reference line, because the next transaction cannot start before it.
            t = t + 2
        Loop
    End Sub

    Sub tulk_aktia_yr_html_verkkotiliote_maal()

        Dim txt As String = txtLahdeAineisto.Text
        Dim l, ktl, ktp, pvm, aRivi, rivinLoppu, ts, tapa As String
        Dim t, v As Integer
        Dim Rivi() As String = txt.Split(vbLf)
        t = 0
        Do While t < UBound(Rivi) - 1
            ' Pads the line so that the date Substring calls after a marker near the end stay in
            ' range.
            aRivi = Rivi(t) & "              "
            Do While t < UBound(Rivi) And (Not aRivi.Contains(" J   ") And Not aRivi.Contains(" A   ") And Not aRivi.Contains(" K   ") And Not aRivi.Contains(" JE  "))
                t = t + 1
                aRivi = Rivi(t) & "          "
            Loop
            If t >= UBound(Rivi) Then Exit Sub

            ' InStr is 1-based, so Substring(v + 4) is the first character after the
            ' five-character marker. For example, " J   0503" gives "05.03." plus the year.
            v = InStr(aRivi, " J   ")
            If v = 0 Then v = InStr(aRivi, " A   ")
            If v = 0 Then v = InStr(aRivi, " K   ")

            If v = 0 Then
                v = InStr(aRivi, " JE  ")
            End If
            pvm = aRivi.Substring(v + 4, 2) & "." & aRivi.Substring(v + 6, 2) & "." & txtVuosi.Text

            rivinLoppu = Rivi(t).Substring(82).Trim
            l = ""
            For pp = rivinLoppu.Length - 1 To 0 Step -1
                Dim ch As String = rivinLoppu.Substring(pp, 1)
                If Val(ch) <> 0 Or ch = "0" Or ch = "-" Or ch = " " Then
                    l = ch & l
                ElseIf ch = "." Then
                    l = "," & l
                ElseIf ch = "+" Then
                    l = l
                Else
                    Exit For
                End If
            Next
            l = l.Trim
            tapa = Rivi(t)

            If tapa.Length >= 28 Then
                tapa = tapa.Substring(28, 35).Trim
            End If

            ts = Rivi(t + 2).Trim

            ' When vainNumerot changes the text two lines down, the line directly below the
            ' transaction line is used as the reference instead.
            If ts <> vainNumerot(ts) Then
                ts = Rivi(t + 1).Trim
            End If

            ' Reduces double spaces in the reference through yhteiset.fe_KorvaaMerkki.
            ts = yhteiset.fe_KorvaaMerkki(ts, "  ", " ")

            If l.Contains("-") Then
                ktl = txtTili.Text
                ktp = "????"
            Else
                ktp = txtTili.Text
                ktl = "????"
            End If

            l = l.Replace("-", "")
            l = l.Replace(" ", "")
            grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, tapa, ts, ktp, ktl, l)
            ' Advances only one line, so the marker search resumes right after the transaction
            ' line.
            t = t + 1
        Loop
    End Sub

    ''' <summary>
    ''' Follows the same flow as the Aktia parser, but reads the amount from column 87 and takes the
    ''' description relative to the marker position.
    ''' </summary>
    Sub tulk_omasp_yr_html_verkkotiliote_maal()

        Dim txt As String = txtLahdeAineisto.Text
        Dim l, ktl, ktp, pvm, aRivi, rivinLoppu, ts, tapa As String
        Dim t, v As Integer
        Dim Rivi() As String = txt.Split(vbLf)
        t = 0
        Do While t < UBound(Rivi) - 1
            aRivi = Rivi(t) & "              "
            Do While t < UBound(Rivi) And (Not aRivi.Contains(" J   ") And Not aRivi.Contains(" A   ") And Not aRivi.Contains(" K   ") And Not aRivi.Contains(" JE  "))
                t = t + 1
                aRivi = Rivi(t) & "          "
            Loop
            If t >= UBound(Rivi) Then Exit Sub

            v = InStr(aRivi, " J   ")
            If v = 0 Then v = InStr(aRivi, " A   ")
            If v = 0 Then v = InStr(aRivi, " K   ")

            If v = 0 Then
                v = InStr(aRivi, " JE  ")
            End If
            ' Muutetaan päivämäärä
            pvm = aRivi.Substring(v + 4, 2) & "." & aRivi.Substring(v + 6, 2) & "." & txtVuosi.Text

            ' muutetaan valuuta
            rivinLoppu = Rivi(t).Substring(87).Trim
            l = ""
            For pp = rivinLoppu.Length - 1 To 0 Step -1
                Dim ch As String = rivinLoppu.Substring(pp, 1)
                If Val(ch) <> 0 Or ch = "0" Or ch = "-" Or ch = " " Then
                    l = ch & l
                ElseIf ch = "." Then
                    l = "," & l
                ElseIf ch = "+" Then
                    l = l
                Else
                    Exit For
                End If
            Next
            l = l.Trim
            tapa = Rivi(t)

            If tapa.Length >= v + 9 Then
                ' Offset v + 9 starts the 35-character description one character after the
                ' four-digit date that follows the marker.
                tapa = tapa.Substring(v + 9, 35).Trim
            End If

            ts = Rivi(t + 2).Trim

            ' Uses the same rule as the Aktia parser: a reference that vainNumerot would change is
            ' replaced by the line directly below the transaction line.
            If ts <> vainNumerot(ts) Then
                ts = Rivi(t + 1).Trim
            End If

            If l.Contains("-") Then
                ktl = txtTili.Text
                ktp = "????"
            Else
                ktp = txtTili.Text
                ktl = "????"
            End If

            l = l.Replace("-", "")
            l = l.Replace(" ", "")
            grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, tapa, ts, ktp, ktl, l)
            t = t + 1
        Loop
    End Sub


    Sub tulk_pop_yr_html()

        ' Tunnistetaan vain emätiedon perusteella. Filussa ei ole otsikkotietoja

        Dim pvm, ktl, ktp As String
        Dim txt As String
        txt = txtLahdeAineisto.Text

        txt.Replace(vbCr, "")
        Dim Rivi() As String = txt.Split(vbLf)
        Dim rr() As String, t, a, tab1, tab2 As Integer
        Dim bAlfa As Boolean
        Dim Summa, Selite, rs As String

        ' A transaction line ends in a sign and carries a type marker, " A " or " J ", either
        ' between spaces or followed by a tab.
        For t = 0 To UBound(Rivi)
            If (Rivi(t).Trim.EndsWith("-") Or Rivi(t).Trim.EndsWith("+")) And
               (Rivi(t).Contains(" A ") Or Rivi(t).Contains(" J ") Or Rivi(t).Contains("J" & vbTab) Or Rivi(t).Contains("A" & vbTab)) Then
                ' The date is the first ten characters of the line two below, after spaces, tabs
                ' and the letter E are removed. The lookahead to t + 2 and t + 4 assumes that the
                ' transaction is not among the last lines.
                pvm = Rivi(t + 2).Replace(" ", "").Replace(vbTab, "").Replace("E", "").Substring(0, 10)
                rs = Rivi(t)

                If Rivi(t).Contains("J" & vbTab) Or Rivi(t).Contains("A" & vbTab) Then
                    bAlfa = True
                Else
                    bAlfa = False
                End If

                ' The tab-separated layout has either description, barcode and amount, or just two
                ' fields. With two fields the amount is the second field and the description is
                ' left empty.
                If bAlfa Then
                    ' selite  <tab> viivakoodi <tab> summa
                    rr = rs.Split(vbTab)
                    If UBound(rr) = 2 Then
                        Selite = rr(0).Trim
                        Summa = rr(2)
                    Else
                        Selite = ""
                        Summa = rr(1)

                    End If
                Else
                    tab1 = yhteiset.fe_cposr(rs, " J ")
                    tab2 = yhteiset.fe_cposr(rs, " A ")
                    ' In the space-separated layout, the larger position returned by fe_cposr for
                    ' " J " and " A " splits the description from the amount. When neither marker
                    ' is found, the amount becomes "0,00".
                    If tab1 > tab2 Then
                        a = tab1
                    Else
                        a = tab2
                    End If
                    If a > 0 Then
                        Selite = rs.Substring(0, a - 1).Trim
                        Summa = rs.Substring(a + 1)
                    Else
                        Selite = ""
                        Summa = "0,00"
                    End If
                End If

                ' An empty description is taken from four lines below, with its first four
                ' characters cut off.
                If Selite = "" Then
                    Selite = Rivi(t + 4).Trim.Substring(4)
                End If

                Dim vi As String = ""

                ' Tests the raw amount for a minus sign before the sign characters are replaced
                ' below.
                If Summa.Contains("-") Then
                    ktl = txtTili.Text
                    ktp = "????"
                Else
                    ktp = txtTili.Text
                    ktl = "????"
                End If

                Summa = yhteiset.fe_KorvaaMerkki(Summa, "-", "")
                Summa = yhteiset.fe_KorvaaMerkki(Summa, "+", "")
                ' Dots are replaced with nothing, so "1.234,56-" ends up as "1234,56".
                Summa = yhteiset.fe_KorvaaMerkki(Summa, ".", "")
                Summa = Summa.Trim

                ' This layout has no reference field, so an empty string fills that column.
                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, vi, ktp, ktl, Summa)
            End If
        Next
    End Sub

    Sub tulk_holvi_pdf()

        ' Toimii tarkalleen Holvin ensimmäisellä PDF-muodolla

        Dim ktl, ktp, viite, summa As String
        Dim t As Integer
        Dim r2 As String
        Dim r(), viesti, tok, rc As String
        Dim ts As Long = 0

        summa = ""
        Dim Rivi() As String = txtLahdeAineisto.Text.Split(vbLf)

        t = 0
        ' Finds the first line numbered "1 " or ending in a sign. The six-line backtrack then
        ' reaches the header lines of that first transaction.
        Do While t < UBound(Rivi) - 2 And Not Rivi(t).StartsWith("1 ") And Not (Rivi(t).Trim.EndsWith("+") Or Rivi(t).Trim.EndsWith("-"))
            t = t + 1
        Loop
        If t > 6 Then t = t - 6
        Do While t < UBound(Rivi) - 2
            ' With two spaces of padding, Split always returns at least three fields, so r(1) and
            ' r(2) can always be read.
            r2 = Rivi(t) & Space(2)
            r = r2.Split(" ")
            ' Skips ahead to a header line. Such a line either starts with a date followed by
            ' text, or has a date or a 32-character token first with text in the third field.
            Do While t < UBound(Rivi) - 2 And
                    (r(1).Trim = "" Or Not onkoPaivamaaraMuotoa(r(0))) And
                    (r(2).Trim = "" Or (Not onkoPaivamaaraMuotoa(r(1)) And r(0).Length <> 32))
                t = t + 1
                r2 = Rivi(t) & Space(2)
                r = r2.Split(" ")
            Loop
            If t = UBound(Rivi) - 2 Then Exit Sub
            ' When the line does not begin with a date, the date is taken from the second field.
            ' The text after the date becomes the message.
            If onkoPaivamaaraMuotoa(r(0)) Then
                tok = r(0)
                viesti = ""
                For a = 1 To UBound(r)
                    viesti = viesti & r(a) & " "
                Next
                viesti = viesti.Trim

            Else
                tok = r(1)
                viesti = ""
                For a = 2 To UBound(r)
                    viesti = viesti & r(a) & " "
                Next
                viesti = viesti.Trim
            End If
            ' Transactions are numbered from 1 in the text, so the running counter gives the
            ' prefix of the amount line to look for.
            ts = ts + 1
            rc = ts.ToString.Trim
            t = t + 1

            ' The search also stops at any line that ends in a sign, even when its number differs
            ' from the counter.
            Do While t < UBound(Rivi) - 2 And
                Not Rivi(t).StartsWith(rc & " ") And
                Not (Rivi(t).Trim.EndsWith("+") Or Rivi(t).Trim.EndsWith("-"))
                t = t + 1
            Loop

            ' The reference is the line just before the amount line, with a "Viite:" or "Viesti:"
            ' prefix removed regardless of letter case.
            viite = Rivi(t - 1)
            If viite.ToLower.StartsWith("viite:") Then viite = viite.Substring(6).Trim
            If viite.ToLower.StartsWith("viesti:") Then viite = viite.Substring(7).Trim

            ' With rc "3", the line "3 25,00 +" gives "25,00 +". It counts as a credit and becomes
            ' "25,00" once its last two characters are cut off.
            summa = Rivi(t).Substring(rc.Length + 1)

            If summa.Contains("+") Then
                ktl = txtTili.Text
                ktp = "????"
            Else
                ktp = txtTili.Text
                ktl = "????"
            End If
            summa = summa.Substring(0, summa.Length - 2).Trim
            grd.Rows.Add(txtTosno.Text, tok, txtLaji.Text, txtKustP.Text, txtLsno.Text, viesti, viite, ktl, ktp, summa)
            t = t + 1
        Loop
    End Sub

    Sub tulk_nordea_cn_pdf()

        Dim ktl, ktp, viite, pvm, selite, ra3 As String
        Dim t As Integer
        Dim r2 As String
        Dim r(), rc As String
        Dim ts As Long = 0

        ra3 = ""
        Dim Rivi() As String = txtLahdeAineisto.Text.Split(vbLf)

        t = 0
        Do While t < UBound(Rivi) - 2 And Not Rivi(t).StartsWith("1 ") And Not (Rivi(t).Trim.EndsWith("+") Or Rivi(t).Trim.EndsWith("-"))
            t = t + 1
        Loop
        If t > 6 Then t = t - 6
        Do While t < UBound(Rivi) - 2
            r2 = Rivi(t) & Space(2)
            r = r2.Split(" ")

            ' Stops five lines before the end so that the lookahead to t + 2 and the amount search
            ' stay inside the array.
            If t >= UBound(Rivi) - 5 Then Exit Sub

            ' A leading token such as "05.03." is a date by itself, with the description and
            ' reference on the next two lines. Otherwise the date and the description are the
            ' second and third tokens.
            If r(0).Length = 6 AndAlso r(0).Substring(2, 1) = "." AndAlso r(0).Substring(5, 1) = "." Then
                pvm = r(0) & txtVuosi.Text
                selite = Rivi(t + 1).Trim
                viite = Rivi(t + 2).Trim
            Else
                pvm = r(1) & txtVuosi.Text
                selite = r(2)
                viite = Rivi(t + 1).Trim
            End If

            ' The counter advances for every transaction found, skipped ones included, so the
            ' numbered amount lines stay in step.
            ts = ts + 1
            rc = ts.ToString.Trim

            t = t + 1

            Do While t < UBound(Rivi) - 2 And
                Not Rivi(t).StartsWith(rc & " ") And
                Not (Rivi(t).Trim.EndsWith("+") Or Rivi(t).Trim.EndsWith("-"))
                t = t + 1
            Loop

            If viite.ToLower.StartsWith("viite:") Then viite = viite.Substring(6).Trim
            If viite.ToLower.StartsWith("viesti:") Then viite = viite.Substring(7).Trim

            ra3 = Rivi(t).Substring(rc.Length + 1)

            If ra3.Contains("+") Then
                ktl = txtTili.Text
                ktp = "????"
            Else
                ktp = txtTili.Text
                ktl = "????"
            End If

            ra3 = ra3.Substring(0, ra3.Length - 2).Trim
            ' Transactions whose description contains "Käyttövara" are read but not added to the
            ' grid.
            If Not selite.Contains("Käyttövara") Then
                grd.Rows.Add(txtTosno.Text, pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, viite, ktl, ktp, ra3)
            End If
            t = t + 1
        Loop
    End Sub

    Sub tulk_holvi_pdf_2()

        ' Holvin PDF-muoto formaatissa pvm laskunro nimi Viite:

        Dim ktl, ktp, viite, selite, ra3 As String
        Dim t As Integer
        Dim r2 As String
        Dim r(), tok, rc As String
        Dim ts As Long = 0

        ra3 = ""
        Dim Rivi() As String = txtLahdeAineisto.Text.Split(vbLf)

        t = 0
        ' In this layout, the sign of an amount line stands between spaces inside the line rather
        ' than at its end.
        Do While t < UBound(Rivi) - 2 And Not Rivi(t).StartsWith("1 ") And Not (Rivi(t).Trim.Contains(" + ") Or Rivi(t).Trim.Contains(" - "))
            t = t + 1
        Loop
        If t > 6 Then t = t - 6
        Do While t < UBound(Rivi) - 2
            r2 = Rivi(t) & Space(2)
            r = r2.Split(" ")
            ' Skips ahead to a line that starts with a date, as checked by onkoPaivamaaraMuotoa,
            ' and has a second field.
            Do While t < UBound(Rivi) - 2 And (r(1).Trim = "" Or Not onkoPaivamaaraMuotoa(r(0)))
                t = t + 1
                r2 = Rivi(t) & Space(2)
                r = r2.Split(" ")
            Loop
            If t = UBound(Rivi) - 2 Then Exit Sub
            If onkoPaivamaaraMuotoa(r(0)) Then
                tok = r(0)
                ' The description is two lines below the date line. It can be replaced below once
                ' the amount line is known.
                selite = Rivi(t + 2) 'Viite tulee toisena. Meillä viesti on enemmän kuin selite
            Else
                tok = r(1)
                selite = Rivi(t + 2)
            End If
            ts = ts + 1
            rc = ts.ToString.Trim
            t = t + 1

            ' Needs both the running number prefix and a sign between spaces. A line that has only
            ' one of the two does not end the search.
            Do While t < UBound(Rivi) - 2 And
                Not (Rivi(t).StartsWith(rc & " ") And (Rivi(t).Trim.Contains(" + ") Or Rivi(t).Trim.Contains(" - ")))
                t = t + 1
            Loop

            viite = Rivi(t - 1)
            If viite.ToLower.StartsWith("viite:") Then viite = viite.Substring(6).Trim
            If viite.ToLower.StartsWith("viesti:") Then viite = viite.Substring(7).Trim
            ' For an outgoing payment, the description is taken five lines above the amount line.
            ' If that line is itself a message line, the line six above is used instead.
            If viite.ToLower.StartsWith("lähtevä maksu") Then selite = Rivi(t - 5)
            If selite.ToLower.StartsWith("viesti:") Then selite = Rivi(t - 6)

            Dim spl() As String = Rivi(t).Split(" ")
            ' Joins the last two space-separated tokens. "3 Myynti + 25,00" gives "+25,00", and
            ' the sign character is then cut off before the text goes to yhteiset.Summana.
            ra3 = spl(UBound(spl) - 1) & spl(UBound(spl))

            If ra3.Contains("+") Then
                ktl = txtTili.Text
                ktp = "????"
            Else
                ktp = txtTili.Text
                ktl = "????"
            End If

            ra3 = ra3.Substring(1)
            ra3 = yhteiset.Summana(ra3)
            grd.Rows.Add(txtTosno.Text, tok, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite, viite, ktl, ktp, ra3)
            t = t + 1
        Loop
    End Sub

    End Class
