' Converts statement text pasted into txtLahdeAineisto into bookkeeping rows in the grd grid, with
' one method for statements whose dates have four-digit years and one for two-digit years. Both
' methods split the text into lines and walk them with a shared cursor. A line counts as a
' transaction when a dot appears in its first eight characters, it contains a comma and it does
' not end in "Saldo". For each transaction, the method measures its block of lines up to the next
' dotted line, skips any page-header lines, and takes the amount from the tokens that follow the
' date. It then picks the two description texts and adds a ten-column row that combines the form's
' text boxes with the parsed date, descriptions, account columns and amount.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the layout where the date is d.m.yyyy, for example "12.03.2024". The character five
    ''' places from the end of that token must be the dot.
    ''' </summary>
    Public Sub tulk_op_yr_tiliote_pdf_tyyppi4()

        Dim rivilaskuri As Long
        Dim Rivit() As String
        Dim Teksti() As String
        Dim Summa As String = ""
        Dim d0 As String = ""
        Dim d1 As String = ""
        Dim d2 As String = ""
        Dim rivimaara As Integer
        Dim s1 As String = ""
        Dim s2 As String
        Dim s As String
        Dim rows() As String
        Dim Selit1 As String
        Dim Selit As String
        Dim Vsi As String

        Dim k As Integer
        Dim j As Integer


        Vsi = txtLahdeAineisto.Text
        ' Only CR separates lines here, so an LF that follows a CR stays at the front of the next
        ' line and counts in the prefix checks below.
        Rivit = Vsi.Split(Chr(13))
        rivilaskuri = 0

        ' The loop stops before the last line, and each pass starts from the line at rivilaskuri;
        ' the skips below may move that cursor forward inside a pass.
        Do While rivilaskuri < UBound(Rivit)
            ' The scan for the block's end starts two lines below the current line, so a block
            ' always has at least two lines unless it reaches the end of the text.
            j = rivilaskuri + 2
            If j >= UBound(Rivit) Then
                ' Near the end of the text the block takes every remaining line: with UBound 20
                ' and rivilaskuri 19 it is 2 lines.
                rivimaara = UBound(Rivit) - rivilaskuri + 1
            Else
                s1 = Rivit(j) & "      "
                s2 = s1.Substring(0, 3)
                s = s1.Substring(s2.Length, 3)
                ' This finds the next line with a dot in its first six characters. The number of
                ' lines from the current line to that one becomes rivimaara, the size of this
                ' transaction's block.
                Do While j < UBound(Rivit) And Not s2.Contains(".") And Not s.Contains(".") And
                    s.Trim.Length <= 7
                    j = j + 1
                    s1 = Rivit(j) & "      "
                    s2 = s1.Substring(0, 3)
                    s = s1.Substring(s2.Length, 3)
                Loop
                ' For example, with rivilaskuri 10 and the next dotted line at 14, rivimaara is 4.
                ' If the scan stopped on the last line without finding one, that line is counted
                ' as well.
                rivimaara = j - rivilaskuri
                If j = UBound(Rivit) Then rivimaara = rivimaara + 1
            End If

            Selit1 = Rivit(rivilaskuri).Trim
            Teksti = Selit1.Split(" ")
            s1 = Selit1 & "        "
            ' Transaction test: a line such as "12.03.2024 -45,20 Kauppa" passes because of its
            ' dot and comma. A balance line ending in "Saldo" is rejected even though it has both.
            If s1.Substring(0, 8).Contains(".") And Selit1.Contains(",") And Not Selit1.Trim.EndsWith("Saldo") Then
                rows = Rivit(rivilaskuri).Trim.Split(" ")


                ' Moves forward until the first token is a date. A line with only one token stops
                ' the skip, so the cursor can rest on a non-date line.
                Do While rivilaskuri < UBound(Rivit) And UBound(rows) > 0 And Not fe_isdate(rows(0))
                    rivilaskuri = rivilaskuri + 1
                    rows = Rivit(rivilaskuri).Trim.Split(" ")
                Loop
                ' A page break repeats the statement header. A line that is exactly "tiliote" is
                ' skipped up to and past the "Saajan pankin BIC" line, and any other line
                ' containing "tiliote" is skipped up to and past the column header line.
                If Rivit(rivilaskuri).Trim.ToLower = "tiliote" Then
                    Do Until Rivit(rivilaskuri).Contains("Saajan pankin BIC")
                        rivilaskuri = rivilaskuri + 1
                        If rivilaskuri >= UBound(Rivit) Then GoTo TilioteGosubTilioitteenJalkeen
                    Loop
                    'riviä Rivit(rivilaskuri) ei käsitellä
                    rivilaskuri = rivilaskuri + 1
                ElseIf Rivit(rivilaskuri).ToLower.Contains("tiliote") Then
                    Do Until Rivit(rivilaskuri).Contains("Päivä Määrä Selite")
                        rivilaskuri = rivilaskuri + 1
                        If rivilaskuri >= UBound(Rivit) Then GoTo TilioteGosubTilioitteenJalkeen
                    Loop
                    'riviä Rivit(rivilaskuri) ei käsitellä
                    rivilaskuri = rivilaskuri + 1
                End If
' Reached either normally or when a header skip runs out of lines. In that case rivilaskuri is at
' or past UBound, and rows is read from that last position.
TilioteGosubTilioitteenJalkeen:
                rows = Rivit(rivilaskuri).Trim.Split(" ")
                ' The date and amount still come from Teksti, the tokens of the line where this
                ' pass began, while rows holds the tokens of the line after any skips.
                d0 = Teksti(0)

                If d0.Length < 6 Then
                    ' Together with the increment at the end of the loop, the next pass starts
                    ' again at the current cursor position rather than one line further.
                    rivilaskuri = rivilaskuri - 1
                Else
                    ' For "12.03.2024", the length is 10 and index 5 is the second dot, so the
                    ' line is accepted. Dates with a two-digit year fail this check and add no row
                    ' here.
                    If d0.Substring(d0.Length - 5, 1) = "." Then
                        Summa = ""
                        j = 0
                        ' Thousands are split by spaces in the text, so tokens are joined until
                        ' one holds the decimal comma. For example, "1", "234,56-" gives Summa
                        ' "1234,56-" and j = 2.
                        Do While Not Summa.Contains(",") And j < UBound(Teksti)
                            j = j + 1
                            Summa = Summa & Teksti(j)
                        Loop
                        Selit = ""
                        ' When a token exists two places after the amount and is unchanged by
                        ' vainNumerot, it is taken as the reference, passed through
                        ' ilmanEtunollia. In the example, "5,54 Suora 14571821" yields the
                        ' reference from "14571821".
                        If UBound(Teksti) >= j + 2 Then
                            ' kuukausimaksukohdan seuraavat sarakkeet: "5,54 Suora 14571821"
                            If Teksti(j + 2) = vainNumerot(Teksti(j + 2)) Then
                                Selit = ilmanEtunollia(vainNumerot(Teksti(j + 2)))
                            End If
                        Else
                            ' Kuukausimaksun tapauksessa on viides rivi "Suora 3232525"
                            If rivimaara = 5 Then
                                ' The offset is counted from rivilaskuri after any header skip,
                                ' not necessarily from the line that held the date.
                                Selit = Rivit(rivilaskuri + 3)
                            End If
                        End If


                        Selit1 = "" 'Selitys
                        ' The first description is made from the tokens of the current line after
                        ' the first one, stopping at a token that starts with "FI" followed by a
                        ' digit, such as an account number.
                        For j = 1 To UBound(rows)
                            If rows(j).Length > 2 Then
                                If rows(j).Substring(0, 2) = "FI" And (rows(j).Substring(2, 1) = "0" Or Val(rows(j).Substring(2, 1)) <> 0) Then
                                    Exit For
                                End If
                            End If
                            Selit1 = Selit1 & rows(j) & " "
                        Next
                        Selit1 = Selit1.Trim
                        ' A two-line block with nothing collected falls back to the third token of
                        ' the date line, capped at 30 characters.
                        If Selit1 = "" Then
                            If rivimaara = 2 Then
                                If UBound(Teksti) >= 2 Then
                                    Selit1 = Selit1 & Teksti(2) & " "
                                    Selit1 = Selit1.Trim
                                    If Selit1.Length > 30 Then Selit1 = Selit1.Substring(0, 30)

                                End If
                            End If

                        End If
                        If Selit = "" Then
                            For k = rivilaskuri To UBound(Rivit)
                                If k < rivilaskuri + rivimaara - 1 And Not Rivit(k).Contains("Viesti:") Then
                                    Continue For
                                End If
                                If k < rivilaskuri + rivimaara - 1 Then
                                    For kk As Integer = k - rivilaskuri + 1 To rivimaara - 2
                                        Selit = Selit & Rivit(rivilaskuri + kk) & " "
                                    Next
                                    Selit = Selit.Trim
                                    If Selit.Length > 30 Then Selit = Selit.Substring(0, 30)
                                End If
                                Exit For
                            Next
                        End If


                        ' The sign decides which account column gets txtTili: a minus puts it in
                        ' the ninth column and leaves "????" in the eighth, and otherwise the
                        ' reverse.
                        If Summa.Contains("-") Then
                            d2 = txtTili.Text
                            d1 = "????"
                        Else
                            d1 = txtTili.Text
                            d2 = "????"
                        End If

                        ' The signs are removed only after the routing above has used them.
                        ' Summana and the removal of non-breaking spaces then give the final
                        ' amount text.
                        Summa = fe_KorvaaMerkki(Summa, "-", "")
                        Summa = fe_KorvaaMerkki(Summa, "+", "")
                        Summa = Summana(Summa)
                        Summa = fe_KorvaaMerkki(Summa, Chr(160), "")
                        s1 = ""
                        For k = 0 To Selit1.Length
                            If k >= Selit1.Length Then
                                'teksti on kaikilta osiltaan numeroita
                                If rivilaskuri + 1 <= UBound(Rivit) Then Selit1 = Rivit(rivilaskuri + 1).Trim
                                If rivilaskuri + 4 <= UBound(Rivit) Then Selit = Rivit(rivilaskuri + 4).Trim
                                Exit For
                            End If
                            ' Commas, signs, spaces, tabs, non-breaking spaces and digits count as
                            ' numeric; Val of "1" to "9" is above zero and "0" is listed
                            ' separately. At the first other character, the leading amount is cut
                            ' off, so "12,50 Kauppa" becomes "Kauppa".
                            If Selit1.Substring(k, 1) = "," Or Selit1.Substring(k, 1) = "-" Or Selit1.Substring(k, 1) = "+" Or Selit1.Substring(k, 1) = " " Or Asc(Selit1.Substring(k, 1)) = 160 Or Selit1.Substring(k, 1) = vbTab Or Selit1.Substring(k, 1) = "0" Or Val(Selit1.Substring(k, 1)) > 0 Then
                            Else
                                Selit1 = Selit1.Substring(k)
                                Exit For
                            End If
                        Next


                        ' When the description has at least two words and the last one contains
                        ' "UTV", that last word is dropped.
                        rows = Selit1.Split(" ")
                        If UBound(rows) > 0 Then
                            If rows(UBound(rows)).Contains("UTV") Then
                                Selit1 = ""
                                For k = 0 To UBound(rows) - 1
                                    Selit1 = Selit1 & rows(k) & " "
                                Next
                                Selit1 = Selit1.Trim
                            End If
                        End If

                        ' The columns are: voucher text, date, the three form fields, the two
                        ' descriptions, the two account columns and the amount.
                        grd.Rows.Add(txtTosno.Text, d0, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selit1, Selit, d1, d2, Summa)
                    End If
                End If
            End If
            ' A pass that handled a transaction moves on from wherever the skips left the cursor,
            ' not from the end of the block measured above.
            rivilaskuri = rivilaskuri + 1
        Loop
    End Sub 'tulk_op_yr_tiliote_pdf_tyyppi4

    ''' <summary>
    ''' Handles the layout where the date is d.m.yy, for example "12.03.24". Here the block scan
    ''' starts at the next line and the description comes mainly from the line after the date line.
    ''' </summary>
    Public Sub tulk_op_yr_tiliote_pdf_tyyppiF()
        Dim rivilaskuri As Long
        Dim tarkPvm As String
        Dim Rivit() As String
        Dim Teksti() As String
        Dim Summa As String
        Dim d0 As String = ""
        Dim d1 As String = ""
        Dim d2 As String = ""
        Dim rivimaara As Integer
        Dim s1 As String = ""
        Dim s2 As String
        Dim s As String
        Dim siirr As Integer
        Dim rows() As String
        Dim Selit1 As String = ""
        Dim Selit As String

        Dim i As Integer
        Dim j As Integer
        Dim naytaPaikka As Boolean
        Dim Vsi As String

        Vsi = txtLahdeAineisto.Text
        ' Each LF becomes CR and CR pairs are merged, so CRLF becomes one separator. A blank line,
        ' "\r\n\r\n", becomes "\r\r\r\r" and then "\r\r", which still leaves one empty line.
        Vsi = Vsi.Replace(vbLf, vbCr)
        Vsi = Vsi.Replace(vbCr & vbCr, vbCr)
        Rivit = Vsi.Split(Chr(13))
        rivilaskuri = 0


        Do While rivilaskuri < UBound(Rivit)
            ' The scan starts one line below, so a one-line block is possible. Its result is kept
            ' in j and turned into rivimaara only once the line is known to be a transaction.
            j = rivilaskuri + 1
            If j >= UBound(Rivit) Then
                rivimaara = UBound(Rivit) - rivilaskuri + 1
            Else
                s1 = Rivit(j) & "      "
                s2 = s1.Substring(0, 3)
                s = s1.Substring(s2.Length, 3)
                Do While j < UBound(Rivit) And Not s2.Contains(".") And Not s.Contains(".") And
                    s.Trim.Length <= 7
                    j = j + 1
                    s1 = Rivit(j) & "      "
                    s2 = s1.Substring(0, 3)
                    s = s1.Substring(s2.Length, 3)
                Loop
            End If

            Selit1 = Rivit(rivilaskuri).Trim
            Teksti = Selit1.Split(" ")
            ' siirr keeps the index of the date line, because the skips below can move
            ' rivilaskuri. The description checks read the line after siirr.
            siirr = rivilaskuri
            s1 = Selit1 & "        "
            If s1.Substring(0, 8).Contains(".") And Selit1.Contains(",") And Not Selit1.Trim.EndsWith("Saldo") Then
                ' For example, with rivilaskuri 10 and the next dotted line at 11, rivimaara is 1.
                ' That value selects the single-line branch for the description below.
                rivimaara = j - rivilaskuri
                If j = UBound(Rivit) Then rivimaara = rivimaara + 1
                naytaPaikka = False
                If Not mEtsitaanSopivaaTulkintaohjetta Then
                    naytaPaikka = False
                End If
                If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 1"


                rows = Rivit(rivilaskuri).Trim.Split(" ")
                If rows(0).Length >= 6 Then
                    ' The two-digit year is widened before the date test, so "12.03.24" is checked
                    ' as "12.03.2024".
                    tarkPvm = rows(0).Substring(0, rows(0).Length - 2) & "20" & rows(0).Substring(rows(0).Length - 2, 2)
                Else
                    tarkPvm = "999.999.99999"
                End If

                ' This is the same skip as in the four-digit method, with each candidate token
                ' widened in the same way before fe_isdate.
                Do While rivilaskuri < UBound(Rivit) And UBound(rows) > 0 And Not fe_isdate(tarkPvm)
                    rivilaskuri = rivilaskuri + 1
                    rows = Rivit(rivilaskuri).Trim.Split(" ")
                    If rows(0).Length >= 6 Then
                        tarkPvm = rows(0).Substring(0, rows(0).Length - 2) & "20" & rows(0).Substring(rows(0).Length - 2, 2)
                    Else
                        tarkPvm = "999.999.99999"
                    End If
                Loop
                If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 2"


                If Rivit(rivilaskuri).Trim.ToLower = "tiliote" Then
                    Do Until Rivit(rivilaskuri).Contains("Saajan pankin BIC")
                        rivilaskuri = rivilaskuri + 1
                        If rivilaskuri >= UBound(Rivit) Then GoTo TilioteGosubTilioitteenJalkeen
                    Loop
                    'riviä Rivit(rivilaskuri) ei käsitellä
                    rivilaskuri = rivilaskuri + 1
                ElseIf Rivit(rivilaskuri).ToLower.Contains("tiliote") Then
                    Do Until Rivit(rivilaskuri).Contains("Päivä Määrä Selite")
                        rivilaskuri = rivilaskuri + 1
                        If rivilaskuri >= UBound(Rivit) Then GoTo TilioteGosubTilioitteenJalkeen
                    Loop
                    'riviä Rivit(rivilaskuri) ei käsitellä
                    rivilaskuri = rivilaskuri + 1
                End If
                If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 3"
TilioteGosubTilioitteenJalkeen:
                If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 4"
                rows = Rivit(rivilaskuri).Trim.Split(" ")
                ' The date and amount come from the line where this pass began, not from any
                ' header line skipped past.
                d0 = Teksti(0)
                If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 5"

                If d0.Length < 6 Then
                    If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 6"
                    rivilaskuri = rivilaskuri - 1
                    If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 7"
                Else
                    If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 8"
                    ' For "12.03.24", the length is 8 and index 5 is the dot. A four-digit year
                    ' fails this check.
                    If d0.Substring(d0.Length - 3, 1) = "." Then
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 9"
                        Summa = ""
                        j = 0
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 10"

                        Do While Not Summa.Contains(",") And j < UBound(Teksti)
                            j = j + 1
                            Summa = Summa & Teksti(j)
                        Loop
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 11"

                        Selit = ""
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 12"

                        If UBound(Teksti) >= j + 2 Then
                            ' kuukausimaksukohdan seuraavat sarakkeet: "5,54 Suora 14571821"
                            If Teksti(j + 2) = vainNumerot(Teksti(j + 2)) Then
                                Selit = ilmanEtunollia(vainNumerot(Teksti(j + 2)))
                            End If
                        Else
                            ' Kuukausimaksun tapauksessa on viides rivi "Suora 3232525"
                            If rivimaara = 4 Or rivimaara = 5 Then
                                ' This takes the third line after the cursor whenever the block
                                ' has four or five lines and no reference token was found on the
                                ' date line.
                                Selit = Rivit(rivilaskuri + 3)
                            End If
                        End If


                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 13"

                        Selit1 = "" 'Selitys
                        ' For a single-line block, the description is the third token of the
                        ' current line, or the fourth if the third reads as a number. For
                        ' "12.03.24 1 234,56 Kauppa", "234,56" is numeric, so "Kauppa" is used.
                        If rivimaara = 1 Then
                            If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 14"
                            If UBound(rows) >= 2 Then
                                Selit1 = rows(2)
                                If EuroYht.fe_yleisVal(Selit1) > 0 Then
                                    If UBound(rows) >= 3 Then
                                        Selit1 = rows(3)
                                    End If
                                End If
                            End If
                        ElseIf (Rivit(siirr + 1) & "      ").Substring(0, 6).Contains(".") Then
                            If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 15"
                            If UBound(rows) >= 2 Then
                                Selit1 = rows(2)
                                If EuroYht.fe_yleisVal(Selit1) > 0 Then
                                    If UBound(rows) >= 3 Then
                                        Selit1 = rows(3)
                                    End If
                                End If
                            End If
                        ElseIf Val((Rivit(siirr + 1) & " ").Substring(0, 1)) > 0 Then
                            If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 16"
                            If UBound(rows) >= 2 Then
                                Selit1 = rows(2)
                                If EuroYht.fe_yleisVal(Selit1) > 0 Then
                                    If UBound(rows) >= 3 Then
                                        Selit1 = rows(3)
                                    End If
                                End If
                            End If
                        ElseIf Rivit(siirr + 1).ToLower.StartsWith("fi") Then
                            If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 17"
                            If UBound(rows) >= 2 Then Selit1 = rows(2)
                            If EuroYht.fe_yleisVal(Selit1) > 0 AndAlso UBound(rows) >= 3 Then
                                Selit1 = rows(3)
                            End If
                            If Selit1 = "LUOTON" Then
                                Selit1 = "LUOTON MAKSU"
                            End If
                        Else
                            If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 18"
                            ' Otherwise the next line is the description, cut before an "fi"
                            ' followed by a digit. For "Kauppa *FI1234", InStr gives 9, the
                            ' character at index 10 is "1", the cut gives "Kauppa *", and removing
                            ' the trailing star leaves "Kauppa".
                            Selit1 = Rivit(siirr + 1)
                            Dim kohta As Integer
                            Dim Merkki As String
                            kohta = InStr(Selit1.ToLower, "fi")

                            ' InStr is 1-based and returns 0 when nothing is found, so "fi" at the
                            ' very start, or no "fi" at all, leaves the line whole.
                            If kohta > 1 Then
                                Merkki = (Selit1 & " ").Substring(kohta + 1, 1)
                                If Merkki = "0" Or Val(Merkki) > 0 Then
                                    Selit1 = Selit1.Substring(0, kohta - 1)
                                    Selit1 = Selit1.Trim
                                    If Selit1.EndsWith("*") Then
                                        If Selit1.Length > 1 Then
                                            Selit1 = Selit1.Substring(0, Selit1.Length - 1).Trim
                                        End If
                                    End If
                                End If
                            End If

                        End If
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 19"


                        If Selit1 = "" Then
                            If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 20"
                            ' One- and two-line blocks with no description fall back to the third
                            ' token of the date line, capped at 30 characters.
                            If rivimaara = 2 Or rivimaara = 1 Then
                                If UBound(Teksti) >= 2 Then
                                    If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 21"
                                    Selit1 = Selit1 & Teksti(2) & " "
                                    Selit1 = Selit1.Trim
                                    If Selit1.Length > 30 Then Selit1 = Selit1.Substring(0, 30)

                                End If
                            End If
                        End If
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 22"

                        ' This is the same "Viesti:" collection as in the four-digit method,
                        ' counted from rivilaskuri after any header skip.
                        If Selit = "" Then
                            If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 23"
                            For i = rivilaskuri To UBound(Rivit)
                                If i < rivilaskuri + rivimaara - 1 And Not Rivit(i).Contains("Viesti:") Then
                                    Continue For
                                End If
                                If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 24"
                                If i < rivilaskuri + rivimaara - 1 Then
                                    For kk As Integer = i - rivilaskuri + 1 To rivimaara - 2
                                        Selit = Selit & Rivit(rivilaskuri + kk) & " "
                                    Next
                                    Selit = Selit.Trim
                                    If Selit.Length > 30 Then Selit = Selit.Substring(0, 30)
                                End If
                                Exit For
                            Next
                        End If
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 25"


                        ' A minus sign puts txtTili in the second account column, and otherwise in
                        ' the first; the other column gets "????".
                        If Summa.Contains("-") Then
                            d2 = txtTili.Text
                            d1 = "????"
                        Else
                            d1 = txtTili.Text
                            d2 = "????"
                        End If
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 26"

                        Summa = fe_KorvaaMerkki(Summa, "-", "")
                        Summa = fe_KorvaaMerkki(Summa, "+", "")
                        Summa = Summana(Summa)
                        Summa = fe_KorvaaMerkki(Summa, Chr(160), "")
                        s1 = ""
                        ' Unlike the four-digit method, finding a text character does not trim the
                        ' leading amount. An all-numeric or empty Selit1 is kept, and only Selit
                        ' is replaced, from the fourth line below.
                        For k As Integer = 0 To Selit1.Length
                            If k >= Selit1.Length Then
                                'teksti on kaikilta osiltaan numeroita
                                If rivilaskuri + 4 <= UBound(Rivit) Then Selit = Rivit(rivilaskuri + 4).Trim
                                Exit For
                            End If
                            If Selit1.Substring(k, 1) = "," Or Selit1.Substring(k, 1) = "-" Or Selit1.Substring(k, 1) = "+" Or Selit1.Substring(k, 1) = " " Or Asc(Selit1.Substring(k, 1)) = 160 Or Selit1.Substring(k, 1) = vbTab Or Selit1.Substring(k, 1) = "0" Or Val(Selit1.Substring(k, 1)) > 0 Then
                            Else
                                If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 27"
                                ' At the first text character the row is added at once, with
                                ' Selit1 as it stands.
                                GoTo RiviLisataan
                            End If
                        Next

                        rows = Selit1.Split(" ")
                        If UBound(rows) > 0 Then
                            If rows(UBound(rows)).Contains("UTV") Then
                                Selit1 = ""
                                For k As Integer = 0 To UBound(rows) - 1
                                    Selit1 = Selit1 & rows(k) & " "
                                Next
                                Selit1 = Selit1.Trim
                            End If
                        End If
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 28"
RiviLisataan:
                        If naytaPaikka Then Me.Text = "tr = " & rivimaara & " / Paikka 29"

                        ' Same ten-column layout as the four-digit method, so rows from both
                        ' layouts line up in the grid.
                        grd.Rows.Add(txtTosno.Text, d0, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selit1, Selit, d1, d2, Summa)
                    End If
                End If
            End If
            ' The next pass starts after the cursor's current position, which header skips may
            ' have moved past the block.
            rivilaskuri = rivilaskuri + 1

        Loop
    End Sub

End Class
