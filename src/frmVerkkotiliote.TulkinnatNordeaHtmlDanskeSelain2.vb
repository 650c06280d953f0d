' Five routines parse bank statement text pasted into txtLahdeAineisto and append one row per
' transaction to grd, taking the remaining columns from the form's text boxes. Each routine splits
' the text on line feeds and finds transactions by date-shaped lines with dots at character
' positions 2 and 5. It then collects the payer, the reference and the amount from that line and
' the lines near it. In every routine, a '-' in the amount puts txtTili.Text in the cn column and
' "????" in the other account column, and otherwise swaps them; '-', '.' and sometimes '+' are
' then passed to fe_KorvaaMerkki with an empty replacement. The first two routines buffer rows by
' month block, the Firefox and Danske routines add rows in reading order, and the last routine
' walks the text bottom-up.
Option Strict Off
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tab-separated variant. It first rebuilds the lines into array d, then walks d looking for
    ''' date lines. Rows are buffered so that month blocks reach grd in reverse order of appearance,
    ''' while rows inside a block keep their order.
    ''' </summary>
    Public Sub tulk_nordea_cn_html_tiliote_maalaamalla()
        Dim i As Integer
        Dim cn, lasku, apu As String

        ' cn.html-tiliote on HTML
        ' beginning Saldo, Debit, Credit ja EndingSaldo merkitty
        Dim lohkonKk As Integer

        Dim d() As String
        Dim tulos As String = ""

        Dim outp2 As Long
        Dim vviiva As String

        ' list2 collects the rows of the current month block; list3 receives each finished block,
        ' appended in reverse.
        Dim list2 As New List(Of System.Array)
        Dim list3 As New List(Of System.Array)

        list2.Clear()
        list3.Clear()

        ' -1 means no transaction has been seen yet; the first date line sets the block month.
        lohkonKk = -1

        ' outp2 is the last used index of d and grows by one or two per source line.
        outp2 = -1
        apu = txtLahdeAineisto.Text
        Dim vviiva2 As String

        Dim PP3 As Integer

        Dim L4() As String


        ' Only line feeds are split on, so in CRLF text each line keeps a trailing vbCr, and the
        ' sign read at Length - 2 below is the character before it.
        Dim rivit() As String = apu.Split(Chr(10))

        For i = 0 To UBound(rivit)

            If rivit(i).StartsWith("Viite ") Then
                Dim L3() As String = rivit(i).Split(Chr(9))

                ' A "Viite " line with exactly three tab fields becomes two entries: the first
                ' field, then the other two rejoined by a tab. Any other line is copied as one
                ' entry.
                If UBound(L3) = 2 Then ' tapahtumalinja, jossa viitenumero mukana
                    outp2 = outp2 + 2
                    ReDim Preserve d(outp2)
                    d((outp2 - 1)) = L3(0)  ' viitenumero
                    d(outp2) = L3(1) & vbTab & L3(2) ' saajan nimi ja selite/viesti
                Else ' ei viitenumeroa, makselijn maksaja ja selite
                    outp2 = outp2 + 1
                    ReDim Preserve d(outp2)
                    d(outp2) = rivit(i) ' saajan nimi ja selite/viesti
                End If
            Else
                outp2 = outp2 + 1
                ReDim Preserve d(outp2)
                d(outp2) = rivit(i) ' saajan nimi ja selite/viesti
            End If

        Next


        i = 0
        Do While i < UBound(d)
            ' Padding keeps the Substring checks in range for short entries; a date line reads
            ' 'dd.mm' with a tab at position 6.
            vviiva2 = d(i) & "        "
            If vviiva2.Substring(2, 1) = "." And vviiva2.Substring(5, 1) = "." And vviiva2.Substring(6, 1) = vbTab Then


                Dim l() As String
                Dim paiva As String
                Dim maksaja As String
                Dim lahde As String, AInes() As String

                l = d(i).Split(Chr(9))

                ' paiva is the date field with txtVuosi appended, so characters 3-4 are the month
                ' used for block tracking below.
                paiva = l(0) & txtVuosi.Text
                If lohkonKk = -1 Then
                    lohkonKk = CInt(Val(paiva.Substring(3, 2)))
                End If
                maksaja = l(1)
                ' A payer starting with '/' loses its first two characters.
                If maksaja.Substring(0, 1) = "/" Then
                    maksaja = maksaja.Substring(2)
                End If
                lahde = ""
                ' The reference is the first tab field two entries on; a "Viite " prefix and all
                ' spaces are removed from it.
                AInes = d(i + 2).Split(Chr(9))
                lahde = AInes(0)

                If lahde.StartsWith("Viite ") Then
                    lahde = lahde.Substring(6)
                    lahde = lahde.Replace(" ", "")
                End If
                ' ajetaan "pääjoukkoa"
                Do
                    i = i + 1
                Loop While i < UBound(d) And d(i).Length < 2 ' kunnes tyhjä rivi

                If i = UBound(d) Then
                    Exit Do ' loppu
                End If
                ' A date line with four tab fields carries the amount in its fourth field;
                ' otherwise later entries are searched.
                If UBound(l) = 3 Then
                    tulos = l(3)
                Else

                    ' Trace for '12,50-' plus CR: the length is 7, index 5 gives the sign '-' and
                    ' index 2 gives the decimal ','.
                    lasku = d(i).Substring(d(i).Length - 2, 1)  ' otetaan kahdelta viimeiseltä merkiltä tieto tulkitaanko arvoa

                    If d(i).Length > (5) Then
                        vviiva = d(i).Substring(d(i).Length - 5, 1)
                    Else
                        vviiva = " "

                    End If

                    ' Searching goes on until a line has a + or - sign, a comma in the decimal
                    ' position before it and a nonzero value, so "0,50-" counts. At the last line
                    ' the search stops and that line is taken as the amount.
                    Do While i < UBound(d) And (lasku <> "+" And lasku <> "-" Or vviiva <> "," Or Val(d(i).Replace(",", ".")) = 0) ' tutkiminen loppuu, kun löytyy lasku-määräinen ja luku-arvo

                        ' Each step skips entries shorter than two characters and those for which
                        ' fe_numero returns 0, stopping at the last entry.
                        Do
                            ' ajetaan "määrättyinä vuosina"
                            i = i + 1
                        Loop While i < UBound(d) And (d(i).Length < 2 Or fe_numero(d(i).Replace(",", ".")) = 0) ' kunnes tyhjä rivi

                        If i = UBound(d) Then
                            Exit Do ' loppu
                        End If
                        ' onko viite mukana
                        If d(i).Length = 21 Then
                            vviiva2 = d(i).Replace(vbCr, "")
                            If vainNumerot(vviiva2) = vviiva2 Then
                                lahde = vviiva2
                                lahde = ilmanEtunollia(lahde)

                            End If
                        End If
                        lasku = d(i).Substring(d(i).Length - 2, 1)  ' otetaan kahdelta viimeiseltä merkiltä tieto tulkitaanko arvoa

                        If d(i).Length > (5) Then
                            vviiva = d(i).Substring(d(i).Length - 5, 1)
                        Else
                            vviiva = " "

                        End If

                    Loop
                    ' The amount is the last tab field of the matching entry, still carrying its
                    ' sign; the Trim below removes a trailing CR.
                    AInes = d(i).Split(Chr(9))
                    tulos = AInes(UBound(AInes))
                End If ' summakenttien loppu, kun ei jäsentäjä

                If tulos.Contains("-") Then
                    cn = txtTili.Text
                    lasku = "????"
                Else
                    lasku = txtTili.Text
                    cn = "????"
                End If

                ' The sign test above runs first, so '1.234,50-' is classed by its '-' before
                ' these characters are handed on.
                tulos = fe_KorvaaMerkki(tulos, "-", "")
                tulos = fe_KorvaaMerkki(tulos, "+", "")
                tulos = fe_KorvaaMerkki(tulos, ".", "")
                tulos = tulos.Trim

                ' Substring(10) drops the nine letters of "Vastaarvo" and the character after
                ' them.
                If tulos.StartsWith("Vastaarvo") Then
                    tulos = tulos.Substring(10)
                End If

                ' A month lower than the block month starts a new block: the buffered rows move to
                ' list3 reversed, and the new month becomes the block month. A rise in month
                ' starts no block.
                If lohkonKk > (Val(paiva.Substring(3, 2))) And Val(paiva.Substring(3, 2)) <> 12 Then
                    For PP3 = list2.Count - 1 To 0 Step -1
                        list3.Add(list2.Item(PP3))
                    Next
                    list2.Clear()
                    lohkonKk = CInt(Val(paiva.Substring(3, 2)))


                End If

                list2.Add(New String() {txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, maksaja, lahde, lasku, cn, tulos})

            End If 'tapahtumalinja loppuu
            i = i + 1

        Loop
        ' The last block is flushed the same way.
        If list2.Count > 0 Then
            For PP3 = list2.Count - 1 To 0 Step -1
                list3.Add(list2.Item(PP3))
            Next
        End If

        ' Reading list3 backwards undoes each block's reversal. For example, blocks [a,b,c] then
        ' [d,e] give list3 c,b,a,e,d and grid rows d,e,a,b,c.
        For PP3 = list3.Count - 1 To 0 Step -1
            L4 = list3.Item(PP3)
            grd.Rows.Add(L4(0), L4(1), L4(2), L4(3), L4(4), L4(5), L4(6), L4(7), L4(8), L4(9))

        Next


    End Sub


    ''' <summary>
    ''' Space-separated variant. A date line has a space at position 6 and the payer from position 7
    ''' on. The amount is the last space-separated token of a line ending in '+' or '-', and rows
    ''' are buffered by month block as in the tab variant.
    ''' </summary>
    Sub tulk_nordea_cn_html_tiliote_maalaamalla_IE()
        Dim cn, lasku, Selite, apu As String

        ' cn.html-tiliote on HTML
        ' beginning Saldo, Debit, Credit ja EndingSaldo merkitty
        Dim lohkonKk As Integer


        Dim l, tulos() As String

        Dim list2 As New List(Of System.Array)
        Dim list3 As New List(Of System.Array)
        Dim maksaja, lahde As String, lasku_kk, Arvo As String

        Dim rivit() As String
        Arvo = ""
        list2.Clear()
        list3.Clear()

        lohkonKk = -1
        apu = txtLahdeAineisto.Text

        Dim PP3 As Integer

        Dim L4() As String

        Dim paiva, AInes() As String
        Dim L3 As String
        Dim i As Integer
        rivit = apu.Split(Chr(10))

        i = 0

        Do While i < UBound(rivit)

            L3 = rivit(i) & "        "

            If L3.Substring(2, 1) = "." And L3.Substring(5, 1) = "." And L3.Substring(6, 1) = " " Then


                paiva = rivit(i).Substring(0, 6) & txtVuosi.Text


                If lohkonKk = -1 Then
                    lohkonKk = CInt(Val(paiva.Substring(3, 2)))
                End If
                maksaja = rivit(i).Substring(7)
                If maksaja.Substring(0, 1) = "/" Then
                    maksaja = maksaja.Substring(2)
                End If
                ' The next trimmed line is the reference candidate. When it has at least 20
                ' characters and vainNumerot returns its last 20 unchanged, only those 20 are
                ' kept.
                lahde = rivit(i + 1).Trim()

                lahde = lahde.Replace(vbCr, "")
                If lahde.Length >= 20 Then

                    If lahde.Substring(lahde.Length - 20, 20) = vainNumerot(lahde.Substring(lahde.Length - 20, 20)) Then
                        lahde = lahde.Substring(lahde.Length - 20, 20)

                    End If
                End If
                ' If the reference line already ends in a sign, it holds the amount: its last
                ' space token becomes Arvo and no reference is kept.
                If lahde.EndsWith("+") Or lahde.EndsWith("-") Then  ' rivinloppuun ilmoitettu yhteissumma
                    AInes = lahde.Split(Chr(32))
                    Arvo = AInes(UBound(AInes))
                    lahde = ""
                Else
                    Arvo = ""
                    ' Otherwise scan forward from the line after the date line to a line ending in
                    ' '+' or '-'. i is left on that line, so the outer loop resumes after it.
                    i = i + 1
                    Selite = rivit(i).Trim.Replace(vbCr, "")
                    Do While i < UBound(rivit) And Not Selite.EndsWith("+") And Not Selite.EndsWith("-")
                        i = i + 1
                        Selite = rivit(i).Trim.Replace(vbCr, "")

                    Loop

                    ' Running out of lines with no signed line ends the parse, and this
                    ' transaction gets no row.
                    If i = UBound(rivit) And Not Selite.EndsWith("+") And Not Selite.EndsWith("-") Then Exit Do

                    If Selite.EndsWith("+") Or Selite.EndsWith("-") Then  ' rivinloppuun ilmoitettu yhteissumma


                        AInes = Selite.Split(Chr(32))
                        Arvo = AInes(UBound(AInes))
                    End If
                End If


                If Arvo.Contains("-") Then
                    cn = txtTili.Text
                    lasku = "????"
                Else
                    lasku = txtTili.Text
                    cn = "????"
                End If
                Arvo = fe_KorvaaMerkki(Arvo, "-", "")
                Arvo = fe_KorvaaMerkki(Arvo, "+", "")
                Arvo = fe_KorvaaMerkki(Arvo, ".", "")
                Arvo = Arvo.Trim

                ' Same month-block buffering as in the tab variant.
                If lohkonKk > (Val(paiva.Substring(3, 2))) And Val(paiva.Substring(3, 2)) <> 12 Then
                    For PP3 = list2.Count - 1 To 0 Step -1
                        list3.Add(list2.Item(PP3))
                    Next
                    list2.Clear()
                    lohkonKk = CInt(Val(paiva.Substring(3, 2)))


                End If

                list2.Add(New String() {txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, maksaja, lahde, lasku, cn, Arvo})

            End If 'tapahtumalinja loppuu
            i = i + 1

        Loop

        If list2.Count > 0 Then
            For PP3 = list2.Count - 1 To 0 Step -1
                list3.Add(list2.Item(PP3))
            Next
        End If

        For PP3 = list3.Count - 1 To 0 Step -1
            L4 = list3.Item(PP3)
            grd.Rows.Add(L4(0), L4(1), L4(2), L4(3), L4(4), L4(5), L4(6), L4(7), L4(8), L4(9))

        Next


    End Sub
    ''' <summary>
    ''' Firefox variant. CR is removed up front and the date line has a tab at position 6. Rows go
    ''' to grd at once in reading order, with no month blocks.
    ''' </summary>
    Sub tulk_nordea_cn_html_tiliote_maalaamalla_firefox()
        Dim cn, lasku, apu As String

        Dim tulos() As String
        Dim i As Integer
        Dim ii As Integer

        Dim Arvo As String = ""

        apu = txtLahdeAineisto.Text.Replace(vbCr, "")
        Dim apu4 As String
        Dim rivit() As String
        rivit = apu.Split(Chr(10))


        ' A trailing '-' is cut from lines longer than two characters whose next-to-last character
        ' fails fe_vainNumeroita.
        For i = 0 To UBound(rivit)
            If Len(rivit(i)) > 2 Then
                If rivit(i).EndsWith("-") And Not fe_vainNumeroita(rivit(i).Substring(Len(rivit(i)) - 2, 1)) Then
                    rivit(i) = rivit(i).Substring(0, Len(rivit(i)) - 1)

                End If
            End If
        Next


        ii = 0
        Do While ii < UBound(rivit)

            apu4 = rivit(ii) & "        "
            If apu4.Substring(2, 1) = "." And apu4.Substring(5, 1) = "." And apu4.Substring(6, 1) = vbTab Then


                Dim l, maksaja, lahde As String
                Dim AInes() As String
                Dim paiva, lasku_kk As String

                paiva = rivit(ii).Substring(0, 6) & txtVuosi.Text

                maksaja = rivit(ii).Substring(7)
                If maksaja.Substring(0, 1) = "/" Then
                    maksaja = maksaja.Substring(2)
                End If
                lahde = rivit(ii + 1).Trim()

                '  ongelma tulee, jos lahde on pitempi kuin maksaja
                lahde = lahde.Replace(vbCr, "")
                If lahde.Length >= 20 Then

                    If lahde.Substring(lahde.Length - 20, 20) = vainNumerot(lahde.Substring(lahde.Length - 20, 20)) Then
                        lahde = lahde.Substring(lahde.Length - 20, 20)

                    End If
                End If

                ' A sign counts only when the character before it passes fe_vainNumeroita. In that
                ' case the last space token of the reference line is the amount and the reference
                ' is cleared.
                If (lahde.EndsWith("+") Or lahde.EndsWith("-")) AndAlso Len(lahde) > 1 AndAlso fe_vainNumeroita(lahde.Substring(Len(lahde) - 2, 1)) Then  ' rivinloppuun ilmoitettu yhteissumma
                    AInes = lahde.Split(Chr(32))
                    Arvo = AInes(UBound(AInes))
                    lahde = ""
                Else
                    Arvo = ""

                    ' The forward search stops at the first line ending in '+' or '-', or at the
                    ' last line. Here the amount is the last tab field, not the last space token.
                    ii = ii + 1
                    apu4 = rivit(ii).Trim.Replace(vbCr, "")
                    Do While ii < UBound(rivit) And Not apu4.EndsWith("+") And Not apu4.EndsWith("-")
                        ii = ii + 1
                        apu4 = rivit(ii).Trim.Replace(vbCr, "")

                    Loop

                    ' If the stopping line fails the check, Arvo stays empty and the row is still
                    ' added, with txtTili.Text in lasku because an empty amount has no '-'.
                    If (apu4.EndsWith("+") Or apu4.EndsWith("-")) AndAlso Len(apu4) > 1 AndAlso fe_vainNumeroita(apu4.Substring(Len(apu4) - 2, 1)) Then  ' rivinloppuun ilmoitettu yhteissumma
                        AInes = apu4.Split(Chr(9))
                        Arvo = AInes(UBound(AInes))

                    End If
                End If


                If Arvo.Contains("-") Then
                    cn = txtTili.Text
                    lasku = "????"
                Else
                    lasku = txtTili.Text
                    cn = "????"
                End If
                Arvo = fe_KorvaaMerkki(Arvo, "-", "")
                Arvo = fe_KorvaaMerkki(Arvo, "+", "")
                Arvo = fe_KorvaaMerkki(Arvo, ".", "")
                Arvo = Arvo.Trim


                grd.Rows.Add(txtTosno.Text, paiva, txtLaji.Text, txtKustP.Text, txtLsno.Text, maksaja, lahde, lasku, cn, Arvo)

            End If
            ' ii is on the amount line, or still on the date line when the reference carried the
            ' amount; this steps past it.
            ii = ii + 1
        Loop


    End Sub


    ''' <summary>
    ''' Reads the text in blocks. L1 marks the first line of the current block, and the next
    ''' date-shaped line from L1+2 on ends it. The block length L decides which lines are the payer,
    ''' description and reference, and L1 finishes on the amount line.
    ''' </summary>
    Sub tulk_danske_business_tapmaal_selain2()
        Dim maksaja, lahde, cn, lasku, Selite As String
        Dim ind As Integer
        Dim l2, apu, apu2 As String
        Dim Arvo As String = ""
        Dim L1 As Integer
        Dim L As Integer
        Dim L3() As String
        Dim viimeinenLohko As Boolean

        Selite = txtLahdeAineisto.Text
        ' The added line feed gives a final, possibly empty, element after the last line.
        Selite = Selite & vbLf
        Dim kolumnit() As String = Selite.Split(Chr(10))

        L1 = 0
        viimeinenLohko = False
        While True
            ind = L1 + 2
            l2 = kolumnit(ind) & "      "
            ' Here a dot at position 2 or at position 5 is enough.
            Do Until l2.Substring(2, 1) = "." Or l2.Substring(5, 1) = "."
                ind = ind + 1
                If ind > UBound(kolumnit) Then Exit Do
                l2 = kolumnit(ind) & "      "
            Loop
            ' With no further date line the block is the last one. It ends at the next line
            ' containing a comma, and viimeinenLohko makes the loop return after that block.
            If ind > UBound(kolumnit) Then
                ind = L1 + 1
                l2 = kolumnit(ind) & "      "
                Do Until l2.Contains(",")

                    ind = ind + 1
                    If ind > UBound(kolumnit) Then Return
                    l2 = kolumnit(ind) & "      "
                Loop
                ' The last block's length counts from its comma line plus 2; for example, a comma
                ' line at L1+5 gives L = 7.
                L = ind - L1 + 2
                viimeinenLohko = True
            Else
                L = ind - L1
            End If


            maksaja = ""
            lahde = ""
            Selite = ""
            Arvo = ""
            '  maksaja ja päiväys puuttunut
            If L = 6 Then
                apu = kolumnit(L1 + 1) & "         "
                ' With L = 6, a date-shaped line at L1+1 means no description: lahde comes from
                ' L1+3 and the amount from L1+4.
                If apu.Substring(2, 1) = "." And apu.Substring(5, 1) = "." Then
                    maksaja = kolumnit(L1)
                    L1 = L1 + 3
                    lahde = kolumnit(L1)
                    L1 = L1 + 1
                Else
                    maksaja = kolumnit(L1)
                    L1 = L1 + 2
                    Selite = kolumnit(L1)
                    L1 = L1 + 1
                    lahde = kolumnit(L1)
                    L1 = L1 + 1


                End If

                ' viiden tietorivin tapahtumassa
            ElseIf L = 7 Then
                maksaja = kolumnit(L1)
                L1 = L1 + 2
                Selite = kolumnit(L1)
                L1 = L1 + 1
                lahde = kolumnit(L1)
                L1 = L1 + 2
                ' maksajasta tullut mukaan lahalla selite mukana
                '        Description                    
                'Date           Code      Paid in        Paid out      Balance     
            ElseIf L = 8 Then
                apu = kolumnit(L1 + 1) & "         "
                ' With a date at L1+1, Selite and lahde are at L1+3 and L1+4; otherwise lahde
                ' joins lines L1+3 and L1+4. Either way the amount is read from L1+6.
                If apu.Substring(2, 1) = "." And apu.Substring(5, 1) = "." Then
                    maksaja = kolumnit(L1)
                    L1 = L1 + 3
                    Selite = kolumnit(L1)
                    L1 = L1 + 1
                    lahde = kolumnit(L1)
                    L1 = L1 + 2
                Else

                    maksaja = kolumnit(L1)
                    L1 = L1 + 2
                    Selite = kolumnit(L1)
                    L1 = L1 + 1
                    lahde = kolumnit(L1) & " " & kolumnit(L1 + 1)
                    L1 = L1 + 3
                End If
            ElseIf L = 5 Then
                maksaja = kolumnit(L1)
                L1 = L1 + 2
                lahde = kolumnit(L1)
                L1 = L1 + 1
                'maksajasta tullut lahteeksi yhdistettyn√§, koska selite puuttuu
            ElseIf L = 9 Then
                maksaja = kolumnit(L1)
                L1 = L1 + 3
                Selite = kolumnit(L1)
                L1 = L1 + 1
                lahde = kolumnit(L1)
                L1 = L1 + 3
            End If
            ' Leading zeros are stripped from Selite, and an all-zero Selite becomes empty.
            If Selite.Length > 0 Then
                Dim ind2 As Integer = 0
                While Selite.Length > ind2 AndAlso Selite.Substring(ind2, 1) = "0"
                    ind2 = ind2 + 1
                End While
                Selite = Selite.Substring(ind2)
            End If

            apu2 = kolumnit(L1)
            If apu2.Length >= 3 Then

                L3 = apu2.Split(Chr(9))
                ' The amount field is the third tab field when there are four or more, the second
                ' when there are exactly three, and otherwise empty.
                If UBound(L3) > 2 Then
                    l2 = L3(2).Trim

                ElseIf UBound(L3) = 2 Then
                    l2 = L3(1).Trim
                Else
                    l2 = ""
                End If

                Arvo = ""

                ' Scanning from the right keeps digits, ',' and '-', skips spaces, '.' and '+',
                ' and stops at any other character; 'EUR 1.234,50-' yields '1234,50-'.
                For ii As Integer = l2.Length - 1 To 0 Step -1
                    Dim testaMerkki As String = l2.Substring(ii, 1)
                    If Val(testaMerkki) <> 0 Or testaMerkki = "0" Or testaMerkki = "," Or testaMerkki = "-" Then
                        Arvo = testaMerkki & Arvo
                    ElseIf testaMerkki = " " Or testaMerkki = "." Or testaMerkki = "+" Then
                        Arvo = Arvo
                    Else

                        Exit For

                    End If


                Next

                Arvo = Arvo.Trim

            End If


            If Arvo.Contains("-") Then
                cn = txtTili.Text
                lasku = "????"
            Else
                lasku = txtTili.Text
                cn = "????"
            End If
            Arvo = fe_KorvaaMerkki(Arvo, "-", "")
            Arvo = fe_KorvaaMerkki(Arvo, ".", "")
            Arvo = Arvo.Trim
            ' A block without an amount adds no row. After the last block the loop returns
            ' either way; otherwise L1 moves on.
            If Not Arvo = "" Then


                grd.Rows.Add(txtTosno.Text, maksaja, txtLaji.Text, txtKustP.Text, txtLsno.Text, lahde, Selite, lasku, cn, Arvo)

            End If
            If viimeinenLohko Then Return
            ' L1 is on the amount line, so the next block starts two lines after it.
            L1 = L1 + 2

        End While


    End Sub

    ''' <summary>
    ''' Reads the text bottom-up. Each pass takes an amount line, finds the date-shaped line above
    ''' it, and uses their distance to place the reference, payer and date lines. grd therefore gets
    ''' transactions in reverse reading order.
    ''' </summary>
    Sub ex_tulk_op_yr_tapmaal_selain_2()
        Dim l, maksaja, lahde, lasku, Selite, Arvo As String

        Dim kolumnit() As String

        Dim ind As Integer

        Dim cn, asti As String
        Selite = txtLahdeAineisto.Text
        kolumnit = Selite.Split(Chr(10))

        Dim alku As Integer
        Dim rideja As Integer
        Dim rivi As String

        Dim s As String

        Dim k As String
        Dim indx As Integer
        Arvo = ""

        ' Trailing lines shorter than six characters are skipped to reach the last amount line.
        ind = UBound(kolumnit)
        Do While kolumnit(ind).Length < 6
            ind = ind - 1
        Loop

        ' Passes stop once ind is 11 or less, or earlier when the block height exceeds ind.
        Do While ind > 11
            alku = ind
            rivi = kolumnit(alku) & "      "
            ' Moves up until a line has a dot at position 2 or 5.
            Do While Not rivi.Substring(2, 1) = "." And Not rivi.Substring(5, 1) = "."
                alku = alku - 1
                rivi = kolumnit(alku) & "      "
            Loop
            ' rideja is the block height plus one; for example, an amount at 20 and a date at 15
            ' give 7.
            rideja = ind - alku + 2
            If ind < rideja Then Return
            l = kolumnit(ind)
            Arvo = ""
            If l.Length >= 3 Then  ' testataan mahdollinen summa

                Arvo = ""
                s = l.Trim
                For indx = s.Length - 1 To 0 Step -1
                    k = s.Substring(indx, 1)
                    If Val(k) <> 0 Or k = "0" Or k = "," Or k = "-" Then
                        Arvo = k & Arvo
                    ElseIf k = " " Or k = "." Or k = "+" Then
                        Arvo = Arvo
                    Else
                        Exit For

                    End If


                Next

                Arvo = Arvo.Trim
            End If

            ' With rideja 12 the reference is one line above the amount; otherwise it is rideja -
            ' 5 lines above, so 2 for rideja 7.
            If rideja = 12 Then 'testataan onko kolme riviä lisää
                ind = ind - 1 '  on kolmiriveinen lyhyehkön tiedon
            Else
                ind = ind - (2 + rideja - 7)
            End If
            lahde = kolumnit(ind)

            If rideja = 12 Then
                ind = ind - 2
            Else
                ind = ind - 3
            End If

            maksaja = kolumnit(ind)
            ind = ind - 3

            lasku = kolumnit(ind).Trim & txtVuosi.Text
            ' Here asti takes the place lasku has elsewhere: a '-' puts txtTili.Text in cn,
            ' otherwise in asti.
            If Arvo.Contains("-") Then
                cn = txtTili.Text
                asti = "????"
            Else
                asti = txtTili.Text
                cn = "????"
            End If
            Arvo = fe_KorvaaMerkki(Arvo, "-", "")
            Arvo = fe_KorvaaMerkki(Arvo, ".", "")
            Arvo = Arvo.Trim
            grd.Rows.Add(txtTosno.Text, lasku, txtLaji.Text, txtKustP.Text, txtLsno.Text, lahde, maksaja, asti, cn, Arvo)
            ' The next pass starts on the line above the date line.
            ind = ind - 1
        Loop

    End Sub


End Class
