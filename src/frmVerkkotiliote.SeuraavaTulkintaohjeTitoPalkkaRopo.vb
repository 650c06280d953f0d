' Turns statement or ledger text pasted into txtLahdeAineisto into rows of the grd grid, and
' searches the bank, format and copy-style combo boxes for an interpretation judged suitable. The
' search handler changes combo indices, clicks cmdTulkitse for each combination and reads the
' shared field mTulkintaTulos afterwards, while mEtsitaanSopivaaTulkintaohjetta marks that a
' search is running. Each parser splits the text into lines and fields and adds ten-value rows:
' voucher number, date, type, two text-box values or descriptions, descriptions, two account
' columns and an amount with two decimals and a comma. Where the other side of a posting is
' unknown it is written as "????" or "****". A separate routine sets the shared flag gDemoversio
' from the grid rows, the year box and the source text.
Option Strict Off
Option Explicit On

Imports System.IO                     'Directory, File
Imports Microsoft.VisualBasic.FileIO 'TextFieldParser
Imports System.Xml
Imports System.Environment

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    Private Sub cmdEtsiSeuraavaSopivaTulkintaohje_Click(sender As System.Object, e As System.EventArgs) Handles cmdEtsiSeuraavaSopivaTulkintaohje.Click

        ' The warning is shown only when the grid already holds rows, because the message says
        ' edits to the current result will be lost.
        If chkKysyEnnenKorvausta.Checked Then
            If grd.Rows.Count > 0 Then
                If MsgBox("Tehdään uusi tulkintatulos. Jos olet tehnyt tulkintatulokseen muutoksia, ne katoavat. Jatketaanko silti ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "PÄIVITETÄÄN TULKINTATULOS") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
        End If

        ' Content recognised by the "T00" prefix or the camt.053.001.02 string skips the search:
        ' the selections are forced and a single interpretation runs.
        If txtLahdeAineisto.Text.StartsWith("T00") Then
            'TITO-aineisto, tee vain TITO-tulkinta
            cboPankki.Text = "TITO"
            cboVerkkopankkimuoto.Text = "TITO"
            cboKopiointitapa.Text = "TITO"
            cmdTulkitse.PerformClick()
            Exit Sub
        ElseIf txtLahdeAineisto.Text.Contains("camt.053.001.02") Then
            'XML-tiliote, tee vain camt.053-tulkinta
            cboPankki.Text = "XML-tiliote"
            cboVerkkopankkimuoto.Text = "camt.053"
            cboKopiointitapa.Text = "camt.053"
            cmdTulkitse.PerformClick()
            Exit Sub
        End If

        ' The flag stays set for the whole search and is cleared at Valmis, which every path
        ' reaches, including the GoTo exits.
        mEtsitaanSopivaaTulkintaohjetta = True
        ' The starting indices are kept so the original interpretation can be restored when
        ' nothing suitable is found.
        Dim alkuPankki As Integer = cboPankki.SelectedIndex
        Dim alkuVerkkopankkimuoto As Integer = cboVerkkopankkimuoto.SelectedIndex
        Dim alkuKopiointitapa As Integer = cboKopiointitapa.SelectedIndex
        Dim pankki As Integer = cboPankki.SelectedIndex
        Dim muoto As Integer = cboVerkkopankkimuoto.SelectedIndex
        Dim koptapa As Integer = cboKopiointitapa.SelectedIndex

        ' The search only moves forward: first the remaining copy styles under the current bank
        ' and format, then each later format with all copy styles, then each later bank with all
        ' formats and styles. Earlier combinations are never retried. With nothing selected the
        ' index is -1, so incrementing it starts at item 0.
        koptapa += 1
        If koptapa <= cboKopiointitapa.Items.Count - 1 Then
            For i = koptapa To cboKopiointitapa.Items.Count - 1
                cboKopiointitapa.SelectedIndex = i
                cmdTulkitse.PerformClick()
                ' A result of "sopiva" ends the search and leaves that combination selected with
                ' its result in the grid.
                If mTulkintaTulos = "sopiva" Then GoTo Valmis
                ' In pause mode the user is asked only when the grid has more than one row;
                ' answering No stops and keeps the current selection.
                If chkTaukoTulkinnassa.Checked Then
                    If grd.Rows.Count > 1 Then
                        If MsgBox("Seuraava?", MsgBoxStyle.YesNo, "KOKEILLAAN SEURAAVAA TULKINTAA") = MsgBoxResult.No Then
                            GoTo Valmis
                        End If
                    End If
                End If
            Next
        End If

        muoto += 1
        If muoto <= cboVerkkopankkimuoto.Items.Count - 1 Then
            For j = muoto To cboVerkkopankkimuoto.Items.Count - 1
                cboVerkkopankkimuoto.SelectedIndex = j
                For i = 0 To cboKopiointitapa.Items.Count - 1
                    cboKopiointitapa.SelectedIndex = i
                    cmdTulkitse.PerformClick()
                    If mTulkintaTulos = "sopiva" Then GoTo Valmis
                    If chkTaukoTulkinnassa.Checked Then
                        If grd.Rows.Count > 1 Then
                            If MsgBox("Seuraava?", MsgBoxStyle.YesNo, "KOKEILLAAN SEURAAVAA TULKINTAA") = MsgBoxResult.No Then
                                GoTo Valmis
                            End If
                        End If
                    End If
                Next i
            Next j
        End If

        pankki += 1
        If pankki <= cboPankki.Items.Count - 1 Then
            For k = pankki To cboPankki.Items.Count - 1
                cboPankki.SelectedIndex = k
                For j = 0 To cboVerkkopankkimuoto.Items.Count - 1
                    cboVerkkopankkimuoto.SelectedIndex = j
                    For i = 0 To cboKopiointitapa.Items.Count - 1
                        cboKopiointitapa.SelectedIndex = i
                        cmdTulkitse.PerformClick()
                        If mTulkintaTulos = "sopiva" Then GoTo Valmis
                        If chkTaukoTulkinnassa.Checked Then
                            If grd.Rows.Count > 1 Then
                                If MsgBox("Seuraava?", MsgBoxStyle.YesNo, "KOKEILLAAN SEURAAVAA TULKINTAA") = MsgBoxResult.No Then
                                    GoTo Valmis
                                End If
                            End If
                        End If
                    Next i
                Next j
            Next k
        End If

        ' Reached only when every remaining combination ran without "sopiva" and the user did not
        ' stop the search. The starting selection is interpreted again so the grid shows its
        ' earlier result.
        MsgBox("Ei löydy enempää sopivia tulkintaohjeita")
        cboPankki.SelectedIndex = alkuPankki
        cboVerkkopankkimuoto.SelectedIndex = alkuVerkkopankkimuoto
        cboKopiointitapa.SelectedIndex = alkuKopiointitapa
        cmdTulkitse.PerformClick()

Valmis:
        mEtsitaanSopivaaTulkintaohjetta = False

    End Sub

    Private Sub Button2_Click_2(sender As System.Object, e As System.EventArgs)
        MsgBox(Val("020"))
    End Sub

    Private Sub grd_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grd.CellContentClick
    End Sub

    Private Sub Label18_Click(sender As System.Object, e As System.EventArgs) Handles lblPanotYht.Click
    End Sub

    Private Sub cmdTyhjennaSelite2_Click(sender As System.Object, e As System.EventArgs) Handles cmdTyhjennaSelite2.Click
        ' Column 6 is cleared in every row, but only after confirmation.
        If grd.Rows.Count > 0 Then
            If MsgBox("Tyhjennetäänkö Selite2 ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                For i = 0 To grd.Rows.Count - 1
                    grd.Item(6, i).Value = ""
                Next
            End If
        End If
    End Sub

    Private Sub cmdKaannaSelite1Selite2_Click_1(sender As System.Object, e As System.EventArgs) Handles cmdKaannaSelite1Selite2.Click
        If grd.Rows.Count > 0 Then
            If MsgBox("Vaihdetaanko Selite1 ja Selite2 keskenään?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                Dim vaihtoapu As String
                ' The values of columns 5 and 6 are swapped row by row through a temporary string.
                For i = 0 To grd.Rows.Count - 1
                    vaihtoapu = grd.Item(6, i).Value
                    grd.Item(6, i).Value = grd.Item(5, i).Value
                    grd.Item(5, i).Value = vaihtoapu
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses statement text copied from a PDF. Entries are located by a running number that starts
    ''' at 1. An entry begins on a line that starts with that number and a space, on a line whose
    ''' second-to-last word is that number, or on the fixed "705 VIITESUORITUSPALV.,PANO// 1" line.
    ''' </summary>
    Public Sub tulk_spankki_yr_tiliote_pdf()

        Dim muokattuAineisto As String = txtLahdeAineisto.Text
        muokattuAineisto = muokattuAineisto.Replace(vbCr, "")
        Dim rivit() As String = muokattuAineisto.Split(vbLf)
        Dim sanat() As String     'Kentät
        Dim Selite As String = ""
        Dim Tapahtvm As String = ""
        Dim Selite1 As String = ""
        Dim Maara As String = ""
        Dim Tilinumero As String
        Dim Vastatili As String
        Dim pvmRivi As String
        Dim pv As Long = 0      'Rivinumero
        Dim tapvRivinRivinumero As Long

        pv = 0
        tapvRivinRivinumero = 1
        ' The loop stops before the last line, so the last line is never taken as the start of an
        ' entry.
        Do While pv < UBound(rivit)

            sanat = rivit(pv).Split(" ")

            ' Lines with fewer than two words are replaced by two placeholder words so that
            ' sanat(UBound(sanat) - 1) is a valid index. An empty line, for example, splits to one
            ' element, and index -1 would fail.
            If UBound(sanat) = 0 Or UBound(sanat) = 1 Then    'Vältetään tyhjärivi ja rivi, jossa on vain yksi sana.
                Dim apu2(1) As String
                apu2(0) = "xxx"
                apu2(1) = "xxx"
                sanat = apu2
            End If

            ' And evaluates every operand, so the padding above and below is what keeps the
            ' second-to-last-word check in range. The scan advances until one of the three entry
            ' markers matches or the lines run out.
            Do While pv < UBound(rivit) And Not rivit(pv).StartsWith("705 VIITESUORITUSPALV.,PANO// 1") _
            And Not sanat(UBound(sanat) - 1) = tapvRivinRivinumero.ToString.Trim _
            And Not rivit(pv).StartsWith(tapvRivinRivinumero.ToString.Trim & " ")
                pv += 1
                sanat = rivit(pv).Split(" ")
                If UBound(sanat) = 0 Or UBound(sanat) = 1 Then    'Vältetään tyhjärivi ja rivi, jossa on vain yksi sana.
                    Dim apu2(1) As String
                    apu2(0) = "xxx"
                    apu2(1) = "xxx"
                    sanat = apu2
                End If
            Loop

            If pv < UBound(rivit) Then
                ' For this fixed line the amount is its last word, the date is the second word of
                ' the next line, and pv skips over that next line.
                If rivit(pv).StartsWith("705 VIITESUORITUSPALV.,PANO//") Then
                    Selite = "VIITESUORITUSPALV.,PANO"
                    Selite1 = ""
                    Dim kentat() As String = rivit(pv).Split(" ")
                    Maara = kentat(UBound(kentat))
                    Dim kentat2() As String = rivit(pv + 1).Split(" ")
                    Tapahtvm = kentat2(1)
                    pv = pv + 1
                ElseIf rivit(pv).StartsWith(tapvRivinRivinumero.ToString.Trim & " ") Then
                    Dim kentat() As String = rivit(pv).Split(" ")
                    Maara = kentat(UBound(kentat)) 'Määrä
                    Dim indx As Integer = pv - 1
                    pvmRivi = rivit(indx) & "          "
                    Do While indx > 0 And (Not pvmRivi.Length = 20 Or Not pvmRivi.Substring(2, 1) = "." Or Not pvmRivi.Substring(5, 1) = ".")
                        indx = indx - 1 'Edellisen rivin päivämäärään, joka on tapahtumien päiväys
                        pvmRivi = rivit(indx) & "          "
                    Loop
                    Tapahtvm = rivit(indx)
                    ' The line after the date is split on "/": the text before the first slash
                    ' becomes Selite1 and the text after it becomes Selite.
                    Dim seliteOsat() As String = rivit(indx + 1).Split("/")
                    If UBound(seliteOsat) >= 1 Then Selite = seliteOsat(1)
                    If UBound(seliteOsat) >= 0 Then Selite1 = seliteOsat(0)
                Else
                    ' When the number is the second-to-last word, the description and the amount
                    ' come from the same line and the date from the line just before it.
                    If sanat(UBound(sanat) - 1) = tapvRivinRivinumero.ToString.Trim Then
                        Dim seliteOsat() As String = rivit(pv).Split("/")
                        If UBound(seliteOsat) >= 1 Then Selite = seliteOsat(1)
                        Selite1 = seliteOsat(0)
                        Dim kentat() As String = rivit(pv).Split(" ")
                        Maara = kentat(UBound(kentat)) 'Määrä
                        Tapahtvm = rivit(pv - 1) 'Tapvm
                    End If
                End If

                ' If the line had no slash, the only part is moved into Selite, leaving Selite1
                ' empty.
                If Selite = "" Then
                    Selite = Selite1
                    Selite1 = ""
                End If
                ' A minus sign anywhere in the amount puts this account in the Tilinumero column,
                ' otherwise in Vastatili, and the other side is "????". The sign is then removed
                ' and the value is reformatted with two decimals.
                If Maara.Contains("-") Then
                    Tilinumero = txtTili.Text
                    Vastatili = "????"
                Else
                    Vastatili = txtTili.Text
                    Tilinumero = "????"
                End If
                Maara = fe_KorvaaMerkki(Maara, "-", "")
                Dim maaraApu As Double
                maaraApu = EuroYht.fe_yleisVal(Maara)
                Maara = maaraApu.ToString("###########0.00")
                Maara = Summana(Maara)

                grd.Rows.Add(txtTosno.Text, Tapahtvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, Selite1, Vastatili, Tilinumero, Maara)
                ' The counter advances only after a row is added, so entries must appear in
                ' numbered order. If a number is missing, later entries are not matched and the
                ' scan runs to the end.
                tapvRivinRivinumero = tapvRivinRivinumero + 1
                Tapahtvm = ""
                Selite = ""
                Selite1 = ""
                Maara = ""
            End If  'sama kuin pv < ubound
        Loop
    End Sub

    Private Sub chkMuunnaAakkoset_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkMuunnaAakkoset.CheckedChanged
    End Sub

    Private Sub Button2_Click_3(sender As System.Object, e As System.EventArgs)
        Dim sisalto As String = File.ReadAllText(gJuurenPolku & "~hopohop.txt")
        If sisalto.Substring(0, 1) = "0" Then
            MsgBox("Eka merkki on 0 (nolla)")
        Else
            MsgBox("Eka merkki ei ole 0 (nolla)")
        End If
    End Sub

    ''' <summary>
    ''' Acts only when gKampanja is set. The first failing check sets gDemoversio to True and exits:
    ''' an empty grid, a passed cutoff date, a year box that is filled but not the required year, or
    ''' listed later years appearing in the source text.
    ''' </summary>
    Public Sub OtaKampanjaHuomioonGdemoversiossa()
        If gKampanja Then
            If grd.Rows.Count = 0 Then
                gDemoversio = True
                Exit Sub
            End If

            If Now > DateSerial(2017, 3, 31) Then
                gDemoversio = True
                Exit Sub
            End If

            If txtVuosi.Text <> "2017" And txtVuosi.Text <> "" Then
                gDemoversio = True
                Exit Sub
            End If
            If txtLahdeAineisto.Text.Contains("2018") Then
                gDemoversio = True
                Exit Sub
            End If
            If txtLahdeAineisto.Text.Contains("2019") Then
                gDemoversio = True
                Exit Sub
            End If
            If txtLahdeAineisto.Text.Contains("2020") Then
                gDemoversio = True
                Exit Sub
            End If
            If txtLahdeAineisto.Text.Contains("2021") Then
                gDemoversio = True
                Exit Sub
            End If
            ' If the first row's date column is not a date, gDemoversio keeps its previous value.
            ' Otherwise it becomes False only when the middle row's date falls in the required
            ' year and month.
            If fe_isdate(grd.Item(1, 0).Value) Then
                ' The middle row index is Fix(count / 2): with 7 rows it is 3, the fourth row.
                Dim keskirivi As Integer = Fix(grd.Rows.Count / 2)
                Dim keskipvm As Date = grd.Item(1, keskirivi).Value
                If Not Year(keskipvm) = 2017 Or Not Month(keskipvm) = 1 Then
                    gDemoversio = True
                    Exit Sub
                Else
                    gDemoversio = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses fixed-width TITO records. Text not starting with "T" is ignored. Lines are split on
    ''' CR after LF is removed, and each is converted with sepa_DosSkanditWiniksi before any
    ''' positions are read. Only T10 records add rows, and a following T11 record may supply their
    ''' description.
    ''' </summary>
    Public Sub tulk_tito()
        Dim Tilinumero As String = ""
        Dim Tapahtvm As String = ""
        Dim Selite1 As String = ""
        Dim Selite2 As String = ""
        Dim Vastatili As String = ""
        Dim Tulolaji As String = ""

        Dim aineisto As String
        Dim Maara As String
        Dim maaraApu As Double
        Dim maaraTeksti As String
        Dim pv As Long
        Dim rivit() As String
        Dim Tapvm3 As String
        Dim i As Integer
        Dim lapsenTapahtumaMaara As Integer

        aineisto = txtLahdeAineisto.Text
        If Not aineisto.StartsWith("T") Then Exit Sub
        aineisto = aineisto.Replace(vbLf, "")
        rivit = aineisto.Split(vbCr)
        For i = 0 To UBound(rivit)
            rivit(i) = sepa_DosSkanditWiniksi(rivit(i))
        Next
        pv = 0
        Do While pv < UBound(rivit)

            If rivit(pv).StartsWith("T10") Then
                ' Each date is built from two-character slices in day-then-month order, e.g. month
                ' at 44 and day at 46 give "dd.mm.". The row's date is this payment date followed
                ' by the year from txtVuosi.
                Dim maksupvm As String = rivit(pv).Substring(46, 2) & "." & rivit(pv).Substring(44, 2) & "."
                Tapahtvm = rivit(pv).Substring(40, 2) & "." & rivit(pv).Substring(38, 2) & "."
                If Tapahtvm = "00.00." Then Tapahtvm = ""
                Tapvm3 = maksupvm & txtVuosi.Text
                Selite1 = rivit(pv).Substring(108, 35)
                Selite2 = rivit(pv).Substring(52, 35)
                ' A 20-character field at position 159 that is not all zeros replaces Selite2,
                ' with ilmanEtunollia applied.
                If rivit(pv).Substring(159, 20) <> "00000000000000000000" Then
                    Selite2 = ilmanEtunollia(rivit(pv).Substring(159, 20))
                End If
                If Trim(LCase(Selite2)) = "saapuvat viitemaksut" Then
                    ' For incoming reference payments, a following T11 record of type "01"
                    ' supplies a count from characters 8–15. For example, "00000012" gives
                    ' "Viitemaksut 12 kpl".
                    If rivit(pv + 1).StartsWith("T11") Then
                        If rivit(pv + 1).Substring(6, 2) = "01" Then
                            lapsenTapahtumaMaara = Val(rivit(pv + 1).Substring(8, 8))
                            Selite1 = "Viitemaksut " & lapsenTapahtumaMaara & " kpl"
                        End If
                    End If
                End If
                If Trim(Selite1 & "") = "" And Trim(LCase(Selite2)) = "palvelumaksu" Then Selite1 = "Palvelumaksu"
                If Trim(Selite1 & "") = "" And Trim(LCase(Selite2)) = "laskujen maksupalvelu" Then
                    If rivit(pv + 1).StartsWith("T11") Then
                        Selite1 = rivit(pv + 1).Substring(8).Trim
                    End If
                End If
                ' Position 87 holds the sign and 88–105 the amount in cents:
                ' Val("000000000000012345") / 100 = 123.45, which becomes "123,45".
                Tulolaji = rivit(pv).Substring(87, 1)
                maaraApu = Val(rivit(pv).Substring(88, 18)) / 100
                maaraTeksti = Trim(maaraApu.ToString("###########0.00"))
                Maara = maaraTeksti.Replace(".", ",")
                ' For "+" the own account goes to Vastatili, otherwise to Tilinumero. A nonzero
                ' digit at position 187 replaces it with "****", and lines shorter than 188 count
                ' as 0.
                If Tulolaji = "+" Then
                    If rivit(pv).Length < 188 Then
                        Vastatili = txtTili.Text
                    ElseIf Val(rivit(pv).Substring(187, 1)) = 0 Then
                        Vastatili = txtTili.Text
                    Else
                        Vastatili = "****"
                    End If
                    Tilinumero = "????"
                Else
                    If rivit(pv).Length < 188 Then
                        Tilinumero = txtTili.Text
                    ElseIf Val(rivit(pv).Substring(187, 1)) = 0 Then
                        Tilinumero = txtTili.Text
                    Else
                        Tilinumero = "****"
                    End If
                    Vastatili = "????"
                End If

                ' Column 2 temporarily holds the character at position 187. When the previous
                ' row's marker is 0 and this record's is nonzero, the previous row's "????" side
                ' becomes "****". The marker is overwritten only after all rows are built.
                If grd.Rows.Count > 0 Then
                    If Val("" & grd.Item(2, grd.Rows.Count - 1).Value.ToString) = 0 And Val(rivit(pv).PadRight(188).Substring(187, 1)) <> 0 Then
                        If grd.Item(7, grd.Rows.Count - 1).Value.ToString = "????" Then
                            grd.Item(7, grd.Rows.Count - 1).Value = "****"
                        ElseIf grd.Item(8, grd.Rows.Count - 1).Value.ToString = "????" Then
                            grd.Item(8, grd.Rows.Count - 1).Value = "****"
                        End If
                    End If
                End If

                grd.Rows.Add(txtTosno.Text, Tapvm3, rivit(pv).PadRight(188).Substring(187, 1), txtKustP.Text, txtLsno.Text, Selite1, Selite2, Vastatili, Tilinumero, Maara)
                pv = pv + 1
            Else
                pv = pv + 1
            End If
            Tapvm3 = ""
            Selite1 = ""
            Selite2 = ""
            Tilinumero = ""
            Vastatili = ""
            Maara = ""
        Loop

        'Pitää vielä korjata Lajikin
        For pv = 0 To grd.Rows.Count - 1
            ' Every row in the grid, including rows present before this call, gets the type from
            ' txtLaji here.
            grd.Item(2, CInt(pv)).Value = txtLaji.Text
        Next

    End Sub

    ''' <summary>
    ''' Parses semicolon-separated rows. A row whose first field is "T" sets the date and Selite1
    ''' for the rows that follow it; every other row adds a grid row. Unlike the other parsers,
    ''' Tilinumero goes to column 7 and Vastatili to column 8.
    ''' </summary>
    Public Sub tulk_palkka_fi_csv()
        Dim Tilinumero As String = ""
        Dim Tapahtvm As String = ""
        Dim Selite1 As String = ""
        Dim Selite2 As String = ""
        Dim Vastatili As String = ""

        Dim aineisto As String
        Dim Maara As String = ""
        Dim maaraApu As Double
        Dim maaraTeksti As String
        Dim pv As Integer
        Dim tulokenttia() As String
        Dim rivit() As String

        aineisto = txtLahdeAineisto.Text
        rivit = aineisto.Replace(vbLf, "").Split(vbCr)

        pv = 0
        ' The element after the final CR is never processed, so text ending with a line break
        ' loses no data row.
        Do While pv < UBound(rivit)
            tulokenttia = rivit(pv).Split(";")

            If tulokenttia(0) = "T" Then
                Tapahtvm = tulokenttia(3) 'Päivä
                Selite1 = tulokenttia(5) & "-" & tulokenttia(6) & " " & tulokenttia(2) & " " & tulokenttia(1)
            Else
                Selite2 = tulokenttia(2)
                maaraApu = EuroYht.fe_yleisVal(tulokenttia(3))  'Määrä
                ' A negative amount puts field 1 in Vastatili and flips the sign; otherwise field
                ' 1 goes to Tilinumero. The other side is "****".
                If maaraApu < 0 Then
                    Vastatili = tulokenttia(1)
                    Tilinumero = "****"
                    maaraApu = -1 * maaraApu
                Else
                    Tilinumero = tulokenttia(1)
                    Vastatili = "****"
                    maaraApu = maaraApu
                End If
                maaraTeksti = Trim(maaraApu.ToString("###########0.00"))
                Maara = maaraTeksti.Replace(".", ",")

                grd.Rows.Add(txtTosno.Text, Tapahtvm, "", "", "", Selite2, Selite1, Tilinumero, Vastatili, Maara)

            End If
            pv = pv + 1
        Loop

    End Sub

    ''' <summary>
    ''' Parses tab-separated lines split on CR. The default "osto" reads columns 0, 1, 2, 3, 5 and
    ''' 7; any other value reads 0, 1, 2, 4 and 6 and writes "1" in place of the date key.
    ''' </summary>
    Public Sub tulk_ropo_ostoluettelo(Optional ByVal myynti As String = "osto")

        Dim Tilinumero As String = ""
        Dim Tapahtvm As String = ""
        Dim Selite1 As String
        Dim Selite2 As String = ""
        Dim Vastatili As String = ""
        Dim Maara As String

        Dim vastvm As String = ""   'Ensimmäisessä siis Tositepvm
        Dim Selite2apu As String = ""
        Dim Maaraapu As String = ""
        Dim Maara3 As String
        Dim Maara2 As Double
        Dim Tosrivit() As String
        Dim aineisto As String
        Dim rivino As Integer

        aineisto = txtLahdeAineisto.Text
        Tosrivit = aineisto.Split(vbCr) 'Erottaa tositteet toisistaan

        rivino = 0
        Do While rivino < UBound(Tosrivit)
            Dim kentat() As String = Tosrivit(rivino).Split(vbTab)

            If myynti = "osto" Then

                vastvm = kentat(0)
                vastvm = vastvm.Replace("-", "")    'Tositepvm 20160924 / 2016-09-24
                Tapahtvm = kentat(3)
                Selite1 = kentat(1)
                Selite2apu = kentat(2)
                Maaraapu = SisainenTrim(kentat(5))
                Selite2 = kentat(7)

                ' For purchases, a positive amount puts txtTili in Vastatili. For sales, it puts
                ' txtMyyntisaamistili in Tilinumero. Otherwise the sides swap and the minus is
                ' removed from the text.
                If EuroYht.fe_yleisVal(Maaraapu) > 0 Then
                    Vastatili = txtTili.Text
                    Tilinumero = "????"
                Else
                    Tilinumero = txtTili.Text
                    Vastatili = "????"
                    Maaraapu = Maaraapu.Replace("-", "")
                End If
            Else
                vastvm = "1"
                Tapahtvm = kentat(4)
                Selite1 = kentat(0)
                Selite2apu = kentat(1)
                Maaraapu = SisainenTrim(kentat(6))
                Selite2 = kentat(2)

                If EuroYht.fe_yleisVal(Maaraapu) > 0 Then
                    Tilinumero = txtMyyntisaamistili.Text
                    Vastatili = "????"
                Else
                    Vastatili = txtMyyntisaamistili.Text
                    Tilinumero = "????"
                    Maaraapu = Maaraapu.Replace("-", "")
                End If
            End If

            ' The unsigned amount is parsed and reformatted, e.g. "1234.5" becomes "1234,50".
            Maara2 = EuroYht.fe_yleisVal(Maaraapu)
            Maara3 = Trim(Maara2.ToString("###########0.00"))
            Maara = Maara3.Replace(".", ",")
            Maaraapu = Maara

            ' Column 0 receives vastvm instead of the voucher box, columns 2 and 3 stay empty, and
            ' the three description fields fill columns 4–6.
            grd.Rows.Add(vastvm, Tapahtvm, "", "", Selite1, Selite2apu, Selite2, Tilinumero, Vastatili, Maaraapu)

            rivino = rivino + 1

        Loop

    End Sub

End Class
