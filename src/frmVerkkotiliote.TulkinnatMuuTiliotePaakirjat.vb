' Turns text pasted into txtLahdeAineisto into voucher rows appended to grd, with one parser
' method per source layout. Each parser splits the text into lines, keeps only the lines that
' match its layout, and takes a date, a description and a signed amount from them. It then adds a
' row with ten values: voucher number, date, three further columns, description, extra
' description, debit account, credit account and amount. The sign of the amount decides which side
' gets the real account (txtTili, a field or txtMyyntisaamistili) and which gets a "????" or
' "****" placeholder, so the amount written is normally unsigned. Parsers read the form's text
' boxes when called and only append, so running one twice adds the rows twice.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two passes: the first strips known label text in place so that every line begins with its
    ''' date word, and the second turns qualifying lines into rows. Each row is paired with the line
    ''' after it, which supplies the extra description.
    ''' </summary>
    Public Sub tulk_vismamp20_tiliote()
        Dim rowA1 As String = ""
        Dim rowA2 As String = ""
        Dim rowB1 As String = ""
        Dim summaLuku As Double
        Dim deb As String
        Dim kred As String
        Dim rowSeuraava As Integer
        Dim selite As String = ""
        Dim summa As String = ""
        Dim pvm As String
        Dim lisaSelite As String
        Dim muutFee_d_c As String

        ' CRLF is folded before lone LF; in the other order each CRLF would become two CRs and add
        ' an empty line.
        Dim splitLines As String() = txtLahdeAineisto.Text.Replace(vbCrLf, vbCr).Replace(Chr(10), vbCr).Split(vbCr)
        For i As Integer = 0 To splitLines.Length - 1
            If splitLines(i).StartsWith("Nordea Bank AB (publ), Suomen sivuliike ") Then
                splitLines(i) = splitLines(i).Substring("Nordea Bank AB (publ), Suomen sivuliike ".Length)
            ElseIf splitLines(i).StartsWith("Arkistointitunnus ") And splitLines(i).EndsWith(" Määrä") Then
                ' Keeps only the text between "Arkistointitunnus " and " Määrä", e.g.
                ' "Arkistointitunnus X1 Määrä" becomes "X1": start at 18, length total minus 18
                ' minus 6.
                splitLines(i) = splitLines(i).Substring("Arkistointitunnus ".Length, splitLines(i).Length - "Arkistointitunnus ".Length - " Määrä".Length)
            End If
            splitLines(i) = splitLines(i).Replace("Saaja / maksaja ", "")
            splitLines(i) = splitLines(i).Replace("Numero ", "")
        Next
        ' The last line is never a candidate, because the body reads splitLines(i + 1) as the
        ' continuation line.
        For i As Integer = 0 To UBound(splitLines) - 1
            Dim sarakkeet() As String = splitLines(i).Split(Chr(9))
            ' The amount is the trimmed last tab-separated column, whatever the column count.
            Dim Maara As String = Trim(sarakkeet(UBound(sarakkeet)))
            Dim sar0() As String = sarakkeet(0).Split(" ")
            ' A candidate's first word must be exactly six characters and must pass
            ' fe_vainNumeroita.
            If sar0(0).Length = 6 Then
                If fe_vainNumeroita(sar0(0)) Then
                    ' Requires a comma third from the end, i.e. two decimals: "-12,50" has length
                    ' 6 and a comma at index 3.
                    If Maara.Substring(Maara.Length - 3, 1) = "," Then
                        ' Reads the word as year, month, day with a fixed century: "230415"
                        ' becomes "15.04.2023".
                        pvm = sar0(0).Substring(4, 2) & "." & sar0(0).Substring(2, 2) & ".20" & sar0(0).Substring(0, 2)
                        selite = Trim(sarakkeet(2).Split("/")(0))
                        summa = Maara
                        Dim seuraava As String = splitLines(i + 1)
                        Dim seuraavanSarakkeet() As String = seuraava.Split(Chr(9))
                        ' A continuation line whose second column is "'0000" drops the whole
                        ' entry; no row is added for it.
                        If Trim(seuraavanSarakkeet(1)) <> "'0000" Then
                            lisaSelite = Trim(seuraavanSarakkeet(2))
                            ' A positive amount is kept as its original text with txtTili on the
                            ' debit side. Any other amount is negated and reformatted, with
                            ' txtTili on the credit side.
                            If fe_yleisVal(summa) > 0 Then
                                deb = txtTili.Text
                                kred = "????"
                            Else
                                kred = txtTili.Text
                                deb = "????"
                                summaLuku = -fe_yleisVal(summa)
                                ' The format gives at least one integer digit and exactly two
                                ' decimals, e.g. 12.5 gives "12.50", using the current culture's
                                ' decimal separator.
                                summa = Trim(summaLuku.ToString("###########0.00"))
                            End If
                            grd.Rows.Add({txtTosno.Text, pvm, "", "", "", selite, lisaSelite, deb, kred, summa})
                        End If
                    End If
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Walks the lines in order, keeping the latest date and grouping consecutive "No " entry lines
    ''' that have identical name text. Each entry gets its own row. When the name changes, a
    ''' balancing row against txtTili closes the previous group and the voucher number goes up by
    ''' one; after the loop the last group is closed the same way.
    ''' </summary>
    Public Sub tulk_vismamp20_tiliote_sulkuinen()
        Dim rowA1 As String = ""
        Dim rowA2 As String = ""
        Dim rowB1 As String = ""
        Dim rowC1 As Double
        Dim deb As String = ""
        Dim kred As String = ""
        Dim rowSeuraava As Integer
        Dim lisaSelite As String = ""
        Dim saldoSumma As String = ""
        Dim pvm As String = ""
        Dim summa As String = ""
        Dim selite As String = ""

        Dim splitLines As String() = txtLahdeAineisto.Text.Replace(vbCrLf, vbCr).Replace(Chr(10), vbCr).Split(vbCr)
        Dim rivi As Integer = 0
        ' The voucher number is numeric here so it can be incremented once per group.
        Dim tositenumero As Integer = CInt(Val(txtTosno.Text))
        Dim ekaVientiNimi As String = ""
        Dim nimiX As String = ""
        Dim saldo As Double = 0
        Dim edLimi As String = ""

        Do While (rivi <= UBound(splitLines))
            Dim riviTeksti As String = splitLines(rivi)

            If riviTeksti.Length = 4 Then
                If fe_vainNumeroita(riviTeksti) Then
                    If riviTeksti <> "0000" Then 'äsken muutos: 0000 vastaan
                        ' A four-digit line becomes a date with the text box year appended: "0415"
                        ' gives "04.15." followed by txtVuosi. The date stays in force until the
                        ' next such line.
                        pvm = riviTeksti.Substring(0, 2) & "." & riviTeksti.Substring(2, 2) & "." & txtVuosi.Text
                    End If
                End If
            End If

            If riviTeksti.Length > 4 Then
                ' Picks lines ending in a parenthesised amount with two decimals: in "... (12,50)"
                ' the fourth character from the end is the comma.
                If riviTeksti.EndsWith(")") And riviTeksti.Substring(riviTeksti.Length - 4, 1) = "," Then
                    Dim sulkuOsat() As String = riviTeksti.Split("(")
                    summa = sulkuOsat(1)
                    ' Takes the piece after the first "(" and drops the closing ")", so "Name
                    ' (12,50)" yields "12,50".
                    summa = summa.Substring(0, summa.Length - 1)
                    Dim rivinMaara As String = summa
                    If riviTeksti.StartsWith("No ") Then  'New transc on no
                        Dim splitEka() As String = riviTeksti.Split("(")
                        Dim ed As String = nimiX
                        ' The group key is the whole text before "(", numbers included, so any
                        ' difference in it starts a new group.
                        nimiX = splitEka(0).Trim
                        Dim sanat() As String = nimiX.Split(" ")
                        selite = ""
                        ' Words from index 2 up to the second-to-last form the description, and
                        ' the last word is the account: "No 12 Acme Oy 1701" gives "Acme Oy" and
                        ' "1701".
                        For k As Integer = 2 To sanat.Length - 2
                            selite = selite & sanat(k) & " "
                        Next
                        selite = selite.Trim
                        ' ekaVientiNimi holds the first description of the current group and
                        ' labels that group's balancing row.
                        If ekaVientiNimi = "" Then ekaVientiNimi = selite

                        Dim asiakastilinro As String = sanat(UBound(sanat))
                        ' A positive amount credits the line's account, and a non-positive one
                        ' debits it with the sign removed; the other side is "****".
                        If fe_yleisVal(summa) > 0 Then
                            kred = asiakastilinro
                            deb = "****"
                            Dim dbl1 As Double = fe_yleisVal(summa)
                            summa = Trim(dbl1.ToString("###########0.00"))
                        Else
                            deb = asiakastilinro
                            kred = "****"
                            Dim dbl1 As Double = -fe_yleisVal(summa)
                            summa = Trim(dbl1.ToString("###########0.00"))
                        End If

                        ' A name change closes the previous group, unless this is the first entry.
                        ' The balancing row carries the current date and is added before this
                        ' entry's row, so the entry gets the incremented voucher number.
                        If nimiX <> ed And ed <> "" Then
                            If saldo > 0 Then
                                saldoSumma = saldo.ToString("###########0.00")
                                grd.Rows.Add({tositenumero, pvm, "", "", "", ekaVientiNimi, "", txtTili.Text, "****", saldoSumma})
                            Else
                                Dim dbl1 As Double = -saldo
                                saldoSumma = dbl1.ToString("###########0.00")
                                grd.Rows.Add({tositenumero, pvm, "", "", "", ekaVientiNimi, "", "****", txtTili.Text, saldoSumma})
                            End If
                            tositenumero += 1
                            ' The new group's balance starts from this entry's signed amount, not
                            ' from zero.
                            saldo = fe_yleisVal(rivinMaara)
                            ekaVientiNimi = selite
                        Else
                            ' Same name: the signed amounts add up, e.g. 10,00 and -3,00 give 7,
                            ' which later becomes a 7.00 debit of txtTili.
                            saldo = saldo + fe_yleisVal(rivinMaara)
                        End If
                        grd.Rows.Add({tositenumero, pvm, "", "", "", selite, lisaSelite, deb, kred, summa})
                    End If
                End If
            End If
            rivi += 1
        Loop
        ' Closes the last group using the last entry's description. With no entry lines saldo
        ' stays 0 and a 0.00 row crediting txtTili is still added.
        If saldo > 0 Then
            saldoSumma = saldo.ToString("###########0.00")
            grd.Rows.Add({tositenumero, pvm, "", "", "", selite, "", txtTili.Text, "****", saldoSumma})
        Else
            Dim dbl1 As Double = -saldo
            saldoSumma = dbl1.ToString("###########0.00")
            grd.Rows.Add({tositenumero, pvm, "", "", "", selite, "", "****", txtTili.Text, saldoSumma})
        End If
    End Sub

    Private Sub cmdEtaTaldania_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEtaTaldania.Click
        ' The click's only effect is this call.
        Call EtaTuki.sremo_KaynnistaAsenna()
    End Sub

    Private Sub cmdLisaaTyhjaRiviValiin_Click(sender As Object, e As EventArgs) Handles cmdLisaaTyhjaRiviValiin.Click
        ' Inserts one empty row at the current row's position. After that the current row sits one
        ' lower, so the new row is at CurrentRow.Index - 1.
        grd.Rows.Insert(grd.CurrentRow.Index, 1)
        ' A row must exist above the new one; its voucher number and date (columns 0 and 1) are
        ' copied into the new row.
        If grd.CurrentRow.Index > 1 Then
            grd(0, grd.CurrentRow.Index - 1).Value = grd(0, grd.CurrentRow.Index - 2).Value
            grd(1, grd.CurrentRow.Index - 1).Value = grd(1, grd.CurrentRow.Index - 2).Value
        End If
    End Sub

    ''' <summary>
    ''' Scans lines from last to first for a date line; the next lines give the description (+1),
    ''' the extra description (+2) and the amount (+4). Because of the backward scan, rows reach the
    ''' grid in the reverse of their text order.
    ''' </summary>
    Public Sub tulk_pop_yr_tapmaal()
        Dim pop_date As String
        Dim pop_selite As String
        Dim pop_euro As Double
        Dim rivi As Long
        Dim pop_lisa As String
        Dim pop_tiliö As String
        Dim pop_tilivas As String
        Dim pop_sarake As Integer
        Dim pop_summa As String

        Dim lahde = txtLahdeAineisto.Text
        lahde = lahde.Replace(vbCr, vbLf)
        ' After CR becomes LF, a CRLF pair is LF LF; a single replace pass collapses it to one LF.
        lahde = lahde.Replace(vbLf & vbLf, vbLf)

        Dim splitLines() As String = lahde.Split(vbLf)
        rivi = UBound(splitLines)

        Do While (rivi >= 0)
            ' Lines under six characters cannot hold the dots at positions 2 and 5 tested next.
            If splitLines(rivi).Length < 6 Then
                rivi -= 1
            ElseIf splitLines(rivi).Substring(2, 1) = "." And splitLines(rivi).Substring(5, 1) = "." Then
                pop_date = splitLines(rivi)
                pop_selite = splitLines(rivi + 1)
                pop_lisa = splitLines(rivi + 2)
                If splitLines(rivi + 4).StartsWith("-1") Then pop_sarake = 3
                ' Non-breaking spaces (Chr(160)) are removed before the amount is read.
                pop_euro = fe_yleisVal(splitLines(rivi + 4).Replace(Chr(160), ""))
                ' A negative amount credits txtTili and any other amount debits it; the amount is
                ' made unsigned and then passed through Summana.
                If pop_euro < 0 Then
                    pop_tilivas = txtTili.Text
                    pop_tiliö = "????"
                Else
                    pop_tiliö = txtTili.Text
                    pop_tilivas = "????"
                End If
                pop_summa = (Math.Abs(pop_euro).ToString("###########0.00"))
                pop_summa = Summana(pop_summa)
                grd.Rows.Add({txtTosno.Text, pop_date, "", "", "", pop_selite, pop_lisa, pop_tiliö, pop_tilivas, pop_summa})
                ' Records are taken to be five lines long, so the previous record's date line is
                ' expected at rivi - 5; e.g. after a hit at 10 the scan resumes at 5.
                rivi -= 5
            Else
                rivi -= 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Tabs become semicolons, so tab- and semicolon-separated text both split the same way. A line
    ''' needs at least eight fields: field 0 is the account, field 1 the description and field 7 the
    ''' amount.
    ''' </summary>
    Public Sub tulk_csv_paakirja_1()
        Dim deb As String
        Dim kred As String

        Dim pop_euro As Double
        Dim excelpäiväys As String
        Dim rivi As String
        Dim save_euro As String
        Dim save_02, save_05 As String
        Dim kentat() As String

        Dim aineisto As String = txtLahdeAineisto.Text
        aineisto = aineisto.Replace(Chr(13), Chr(10))
        aineisto = aineisto.Replace(Chr(10) & Chr(10), Chr(10))
        aineisto = aineisto.Replace(Chr(9), ";")
        Dim data_lines() As String = aineisto.Split(Chr(10))
        ' Every row gets the txtVuosi text as its date.
        excelpäiväys = txtVuosi.Text

        For rivinro = 0 To UBound(data_lines)
            rivi = data_lines(rivinro)
            kentat = rivi.Split(";")
            If UBound(kentat) >= 7 Then
                save_02 = kentat(1)
                save_05 = kentat(7)
                pop_euro = fe_yleisVal(save_05)
                ' Zero amounts are skipped. A negative amount credits field 0 and a positive one
                ' debits it, with "****" on the other side.
                If pop_euro <> 0 Then
                    If pop_euro < 0 Then
                        kred = kentat(0)
                        deb = "****"
                    Else
                        deb = kentat(0)
                        kred = "****"
                    End If
                    save_euro = (Math.Abs(pop_euro).ToString("###########0.00"))
                    save_euro = Summana(save_euro)
                    grd.Rows.Add({txtTosno.Text, excelpäiväys, "", "", "", save_02, "", deb, kred, save_euro})
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like tulk_csv_paakirja_1, but reads the amount from field 6 while still requiring at
    ''' least eight fields.
    ''' </summary>
    Public Sub tulk_csv_paakirja_2()
        Dim deb As String
        Dim kred As String

        Dim pop_euro As Double
        Dim excelpäiväys As String
        Dim rivi As String
        Dim save_euro As String
        Dim save_02, save_05 As String
        Dim kentat() As String

        Dim aineisto As String = txtLahdeAineisto.Text
        aineisto = aineisto.Replace(Chr(13), Chr(10))
        aineisto = aineisto.Replace(Chr(10) & Chr(10), Chr(10))
        aineisto = aineisto.Replace(Chr(9), ";")
        Dim data_lines() As String = aineisto.Split(Chr(10))
        excelpäiväys = txtVuosi.Text

        For rivinro = 0 To UBound(data_lines)
            rivi = data_lines(rivinro)
            kentat = rivi.Split(";")
            If UBound(kentat) >= 7 Then
                save_02 = kentat(1)
                save_05 = kentat(6)
                pop_euro = fe_yleisVal(save_05)
                If pop_euro <> 0 Then
                    If pop_euro < 0 Then
                        kred = kentat(0)
                        deb = "****"
                    Else
                        deb = kentat(0)
                        kred = "****"
                    End If
                    save_euro = (Math.Abs(pop_euro).ToString("###########0.00"))
                    save_euro = Summana(save_euro)
                    grd.Rows.Add({txtTosno.Text, excelpäiväys, "", "", "", save_02, "", deb, kred, save_euro})
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Needs at least eleven fields; the voucher number, date and the three further columns come
    ''' from fields 3, 6, 2, 9 and 10, and the description from field 5.
    ''' </summary>
    Public Sub tulk_csv_paakirja_3()
        Dim deb As String
        Dim kred As String

        Dim pop_euro As Double
        Dim excelpäiväys As String
        Dim rivi As String
        Dim save_euro As String
        Dim save_02, save_03, save_04, save_05, save_06, save_07, save_08, save_09, save_10 As String
        Dim kentat() As String

        Dim aineisto As String = txtLahdeAineisto.Text
        aineisto = aineisto.Replace(Chr(13), Chr(10))
        aineisto = aineisto.Replace(Chr(10) & Chr(10), Chr(10))
        aineisto = aineisto.Replace(Chr(9), ";")
        Dim data_lines() As String = aineisto.Split(Chr(10))

        For rivinro = 0 To UBound(data_lines)
            rivi = data_lines(rivinro)
            kentat = rivi.Split(";")
            If UBound(kentat) >= 10 Then
                save_03 = kentat(3)
                save_06 = kentat(6)
                save_02 = kentat(2)
                save_09 = kentat(9)
                save_10 = kentat(10)
                save_05 = kentat(5)
                save_07 = ""
                pop_euro = fe_yleisVal(kentat(7))
                ' A positive field 7 debits field 0 with that amount. Otherwise the amount comes
                ' from field 8 and field 0 is credited, e.g. "0" and "25,00" give a 25.00 credit.
                If pop_euro > 0 Then
                    deb = kentat(0)
                    kred = "****"
                Else
                    deb = "****"
                    kred = kentat(0)
                    pop_euro = fe_yleisVal(kentat(8))
                End If
                save_euro = (Math.Abs(pop_euro).ToString("###########0.00"))
                save_euro = Summana(save_euro)
                grd.Rows.Add({save_03, save_06, save_02, save_09, save_10, save_05, save_07, deb, kred, save_euro})
            End If
        Next
    End Sub

    Public Sub tulk_csv_paakirja_4()
        Dim deb As String
        Dim kred As String

        Dim pop_euro As Double
        Dim pop_euro1 As Double
        Dim pop_euro2 As Double
        Dim excelpäiväys As String
        Dim rivi As String
        Dim save_euro As String
        Dim save_01, save_02, save_03, save_04, save_05, save_06, save_07, save_08, save_09, save_10 As String
        Dim kentat() As String

        Dim aineisto As String = txtLahdeAineisto.Text
        aineisto = aineisto.Replace(Chr(13), Chr(10))
        aineisto = aineisto.Replace(Chr(10) & Chr(10), Chr(10))

        Dim data_lines() As String = aineisto.Split(Chr(10))

        For rivinro = 1 To UBound(data_lines)
            rivi = data_lines(rivinro)
            kentat = rivi.Split(";")
            If UBound(kentat) >= 19 Then
                save_01 = kentat(19)
                save_02 = kentat(11)
                save_03 = ""
                save_06 = kentat(3)
                save_09 = kentat(5)
                save_10 = kentat(7)
                save_07 = ""
                pop_euro1 = fe_yleisVal(kentat(9))
                pop_euro2 = fe_yleisVal(kentat(10))
                ' A positive field 9 debits the account with that amount; otherwise field 10 is
                ' used as the credit amount. No absolute value is taken, so a negative field 10
                ' keeps its minus sign.
                If pop_euro1 > 0 Then
                    deb = kentat(2)
                    kred = "****"
                    pop_euro = pop_euro1
                Else
                    deb = "****"
                    kred = kentat(2)
                    pop_euro = pop_euro2
                End If
                save_euro = (pop_euro.ToString("###########0.00"))
                save_euro = Summana(save_euro)
                grd.Rows.Add({save_01, save_02, save_03, save_06, save_09, save_10, save_07, deb, kred, save_euro})
            End If
        Next
    End Sub

    Public Sub tulk_nordea_business_tapahtumat()
        'Nordea-pankin yrityksen tapahtumat, excelissä.
        Dim rft_content As String
        Dim rft_rivit() As String
        Dim rft_tx As String, rft_seli As String, rft_tili As String, rft_euro As String
        Dim rft_pvm As String, rft_vastatili As String
        Dim kursori As Integer

        rft_content = txtLahdeAineisto.Text()
        ' Splits on LF only; the Trim below removes any trailing CR.
        rft_rivit = rft_content.Split(Chr(10))
        ' Lines are read from last to first, so the grid order is the reverse of the text order.
        For rivinro As Integer = UBound(rft_rivit) To 0 Step -1
            rft_tx = rft_rivit(rivinro).Trim()
            ' Mid is 1-based: characters 1–10 must pass fe_isdate, character 11 must be a space,
            ' and the third character from the end must be "." or ",", as in "12,50".
            If Len(rft_tx) > 16 Then
                If Mid(rft_tx, 11, 1) = " " Then
                    If fe_isdate(Mid(rft_tx, 1, 10)) Then
                        If Mid(rft_tx, Len(rft_tx) - 2, 1) = "." Or Mid(rft_tx, Len(rft_tx) - 2, 1) = "," Then
                            rft_pvm = Mid(rft_tx, 1, 10)
                            rft_seli = Mid(rft_tx, 12).Trim()
                            ' The amount is the text from the position fe_CposR gives for the
                            ' description's last space; what comes before it stays as the
                            ' description.
                            kursori = fe_CposR(rft_seli, " ")
                            rft_euro = Mid(rft_seli, kursori).Trim()  'Riviltä poimittu euromäärä
                            rft_seli = Mid(rft_seli, 1, kursori - 1).Trim() 'Rivistä poimittu muu selite.
                            ' With a comma decimal and a positive amount, a short last word that
                            ' survives the Str(fe_yleisVal(...)) round trip is glued in front of
                            ' the amount, so "1 250,00" becomes "1250,00".
                            If Mid(rft_tx, Len(rft_tx) - 2, 1) = "," Then  '17.8.2015 lisäys "tuplaesitykseen asti
                                If fe_yleisVal(rft_euro) > 0 Then
                                    kursori = fe_CposR(rft_seli, " ")
                                    If kursori > 0 Then
                                        rft_tx = Mid(rft_seli, kursori).Trim()
                                        If Len(rft_tx) < 4 Or (Len(rft_tx) = 4 And Mid(rft_tx, 1, 1) = "-") Then
                                            If Str(fe_yleisVal(rft_tx)).Trim = rft_tx Then
                                                rft_euro = rft_tx & rft_euro
                                                rft_seli = Mid(rft_seli, 1, kursori - 1).Trim()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            rft_tx = ""
                            ' Which side gets txtTili is decided by fe_numero, while the written
                            ' amount is the absolute value from fe_yleisVal.
                            If fe_numero(rft_euro) < 0 Then
                                rft_tili = "????"
                                rft_vastatili = txtTili.Text
                            Else
                                rft_tili = txtTili.Text
                                rft_vastatili = "????"
                            End If
                            Dim rft_eurof As Double = Math.Abs(fe_yleisVal(rft_euro))
                            rft_euro = (rft_eurof).ToString("###########0.00")
                            ' If the description's last word passes fe_onkoviite, it moves to the
                            ' extra-description column; otherwise that column stays empty.
                            If InStr(rft_seli, " ") > 0 Then
                                kursori = fe_CposR(rft_seli, " ")
                                rft_tx = Mid(rft_seli, kursori + 1).Trim()
                                If fe_onkoviite(rft_tx) Then
                                    rft_seli = Mid(rft_seli, 1, kursori).Trim()
                                Else
                                    rft_tx = ""
                                End If
                            End If
                            ' Unlike the other parsers, columns 3–5 come from txtLaji, txtKustP
                            ' and txtLsno.
                            grd.Rows.Add({txtTosno.Text, rft_pvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, rft_seli, rft_tx, rft_tili, rft_vastatili, rft_euro})
                        End If
                    End If
                End If

            End If
        Next
    End Sub


    ''' <summary>
    ''' Lines over 24 characters are read. A "Kausi:" line sets the date used by every later row,
    ''' and a line starting with a four-character number is an account line with a description and
    ''' an amount.
    ''' </summary>
    Public Sub tulk_ecom_laskutuspaivakirjantilierittely()
        Dim row As String

        Dim nc_siirto = ""
        Dim nc_euro As String
        Dim aineisto As String = Me.txtLahdeAineisto.Text
        Dim paikka As Integer

        'Alustukset kuntoon
        Dim nc_päivämäärä As String
        Dim nc_code1 As String, nc_code2 As String, nc_code3 As String
        Dim nc_selite As String, nc_vastatilinumero As String, nc_vastatiliselite As String
        Dim nc_excelPaiv As String

        aineisto = aineisto.Replace(Chr(13), Chr(10))
        aineisto = aineisto.Replace(Chr(10) & Chr(10), Chr(10))
        aineisto = aineisto.Replace(Chr(9), ";")

        Dim aineisto_lines As String() = aineisto.Split(Chr(10))
        For rivinro As Integer = 0 To UBound(aineisto_lines)
            row = aineisto_lines(rivinro)
            If Len(row) > 24 Then
                If row.Substring(0, 6) = "Kausi:" Then
                    paikka = fe_CposR(row, "-")
                    If paikka > 0 Then
                        ' The date is the trimmed text after the last "-" found by fe_CposR.
                        nc_päivämäärä = Trim(row.Substring(paikka + 1))   'TOIMII
                    End If
                End If
                ' The first four characters count as an account number only if
                ' Str(fe_yleisVal(...)) gives them back unchanged, as "3000" does.
                If Trim(Str(fe_yleisVal(row.Substring(0, 4)))) = row.Substring(0, 4) Then

                    nc_code1 = row.Substring(0, 4)
                    nc_selite = row.Substring(4)
                    ' InStr is 1-based, so Substring(0, paikka) keeps the "%" or ")" itself:
                    ' "Sales 24%" stays whole. Without either character the whole remainder is
                    ' kept.
                    If InStr(nc_selite, "%") > 0 Then
                        paikka = InStr(nc_selite, "%")
                    ElseIf InStr(nc_selite, ")") > 0 Then
                        paikka = InStr(nc_selite, ")")
                    Else
                        paikka = Len(nc_selite)
                    End If
                    nc_selite = nc_selite.Substring(0, paikka)
                    ' The row's last character is dropped, and the amount is the text after the
                    ' last "e" as found by fe_CposR; Summana is then applied to it.
                    nc_euro = row.Substring(0, Len(row) - 1)
                    paikka = fe_CposR(nc_euro, "e")
                    nc_euro = nc_euro.Substring(paikka + 1)
                    nc_euro = Summana(nc_euro)
                    ' Negative: the line's account is debited and txtMyyntisaamistili (or "****")
                    ' is credited, with the amount made unsigned. Otherwise the sides swap and the
                    ' amount text is kept as it is.
                    If fe_yleisVal(nc_euro) < 0 Then
                        nc_code2 = nc_code1
                        If txtMyyntisaamistili.Text <> "" Then
                            nc_code1 = txtMyyntisaamistili.Text
                        Else
                            nc_code1 = "****"
                        End If
                        Dim nc_eurof As Double = Math.Abs(fe_yleisVal(nc_euro))
                        nc_euro = (nc_eurof).ToString("###########0.00")
                    Else
                        If txtMyyntisaamistili.Text <> "" Then
                            nc_code2 = txtMyyntisaamistili.Text
                        Else
                            nc_code2 = "****"
                        End If
                    End If
                    ' nc_code2 fills the debit column and nc_code1 the credit column.
                    grd.Rows.Add({txtTosno.Text, nc_päivämäärä, nc_code3, nc_vastatiliselite, nc_vastatilinumero, nc_selite, nc_excelPaiv, nc_code2, nc_code1, nc_euro})
                End If
            End If
        Next
    End Sub
End Class
