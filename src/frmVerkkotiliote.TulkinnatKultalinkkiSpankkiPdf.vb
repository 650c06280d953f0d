' Turns bank statement text pasted into txtLahdeAineisto into voucher rows in grd, with one method
' for each statement layout. Every method splits the text into lines, finds the transaction lines
' by their layout, and takes a date, a description, a signed amount and sometimes a second
' description or reference from each. The sign decides which of the debit and credit columns gets
' the account in txtTili; the other side gets the placeholder "????" or "****". Each row also
' copies the voucher, type, cost centre and line number fields, so those fields should be filled
' before a method runs.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    Public Sub tulk_op_yr_tiliote_kultalinkki()

        Dim rivit() As String
        Dim rivilaskuri As Long
        Dim palat() As String
        Dim tamasumma As String
        Dim tamadebet As String
        Dim tamakredit As String
        Dim tulosarake As Long
        Dim ekaerittely As Boolean
        Dim tamapvm As String
        Dim tamaselite As String
        Dim tamapvm1 As String
        Dim tami As Integer
        Dim erittelyrivi As Integer
        Dim tamaselite2 As String
        Dim loppu As Long
        Dim montakotelaskuri As Long
        Dim rivimaara As Integer
        Dim rivi As String

        montakotelaskuri = 0
        ' Splitting on line feed alone can leave a carriage return at the end of each line, which
        ' is why lines pass through ilmanRivinvaihtoja before they are tested.
        rivit = txtLahdeAineisto.Text.Split(Chr(10))
        rivilaskuri = 0
        ' The ten padding spaces stop Substring(0, 6) and Substring(6, 1) from throwing on short
        ' or empty lines.
        rivi = ilmanRivinvaihtoja(rivit(rivilaskuri)) & "          "
        ' A header line is one whose first six characters are unchanged by vainNumerot and whose
        ' seventh character is a space; everything before the first header is skipped.
        Do While (rivilaskuri < UBound(rivit)) And ((rivi.Substring(0, 6) <> vainNumerot(rivi.Substring(0, 6))) Or (rivi.Substring(6, 1) <> " "))
            rivilaskuri += 1
            rivi = ilmanRivinvaihtoja(rivit(rivilaskuri)) & "          "
        Loop
        ' Each pass handles one block: a header line plus the lines up to the next header. The
        ' last line is never taken as a header on its own.
        Do While rivilaskuri < UBound(rivit)
            ' The search starts two lines on, so the line right after a header always belongs to
            ' its block.
            loppu = rivilaskuri + 2
            If loppu >= UBound(rivit) Then
                rivimaara = UBound(rivit) - rivilaskuri + 1
            Else
                rivi = ilmanRivinvaihtoja(rivit(loppu)) & "          "
                Do While (loppu < UBound(rivit)) And ((rivi.Substring(0, 6) <> vainNumerot(rivi.Substring(0, 6))) Or (rivi.Substring(6, 1) <> " "))
                    loppu += 1
                    rivi = ilmanRivinvaihtoja(rivit(loppu)) & "          "
                Loop
                rivimaara = loppu - rivilaskuri
                If loppu = UBound(rivit) Then rivimaara += 1
            End If

            tamapvm1 = rivit(rivilaskuri)
            ' The first six characters become a dotted date, e.g. "120324" gives "12.03.24".
            tamapvm = tamapvm1.Substring(0, 2) & "." & tamapvm1.Substring(2, 2) & "." & tamapvm1.Substring(4, 2)
            palat = tamapvm1.Split(" ")
            tamasumma = ""
            ' Headers are counted as they appear, and the amount is expected to follow a token
            ' equal to that count.
            montakotelaskuri += 1
            tulosarake = 0
            ' Example: for the third block, the tokens "3", "1", "234,50-" give the amount
            ' "1234,50-", because the tokens after the count are joined without spaces.
            Do While (tulosarake < UBound(palat)) And (palat(tulosarake) <> "" & montakotelaskuri)
                tulosarake += 1
            Loop
            If palat(tulosarake) = "" & montakotelaskuri Then
                For tami = tulosarake + 1 To UBound(palat)
                    tamasumma = tamasumma & palat(tami)
                Next
            End If
            ' If no token equals the count, or nothing follows it, the amount is built from the
            ' tokens at index 4 onward instead.
            If tamasumma = "" Then
                For tami = 4 To UBound(palat)
                    tamasumma = tamasumma & palat(tami)
                Next
            End If

            tamaselite = palat(1) & " " & palat(2)
            tamaselite2 = ""
            ' A minus anywhere in the amount puts the account on the credit side; otherwise it
            ' goes on the debit side, and the other side is left as "????".
            If tamasumma.Contains("-") Then
                tamakredit = txtTili.Text
                tamadebet = "????"
            Else
                tamadebet = txtTili.Text
                tamakredit = "????"
            End If
            ' The sign is removed once it has chosen the column, so grd gets an unsigned amount.
            tamasumma = fe_KorvaaMerkki(tamasumma, "-", "")
            tamasumma = fe_KorvaaMerkki(tamasumma, "+", "")
            tamasumma = Summana(tamasumma)

            ' Column 7 is debit and column 8 is credit; the itemisation step below reads and
            ' overwrites them on this newest row.
            grd.Rows.Add(txtTosno.Text, tamapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, tamaselite, tamaselite2, tamadebet, tamakredit, tamasumma)

            erittelyrivi = rivilaskuri + 1
            ekaerittely = True
            Do
                ' Itemisation lines are found inside the current block only. Stopping before the
                ' last line also makes sure the description line at erittelyrivi + 1 exists.
                Do While (erittelyrivi < UBound(rivit)) And (erittelyrivi < rivilaskuri + rivimaara) And (Not rivit(erittelyrivi).StartsWith(("702 Laskujen maksupalvelu")))
                    erittelyrivi += 1
                Loop
                If Not ((erittelyrivi < UBound(rivit)) And (erittelyrivi < rivilaskuri + rivimaara)) Then Exit Do
                ' When a header has at least one itemisation, its remaining "????" side becomes
                ' "****", so it can be told apart from unsplit rows.
                If ekaerittely Then
                    If grd(7, grd.Rows.Count - 1).Value = "????" Then grd(7, grd.Rows.Count - 1).Value = "****"
                    If grd(8, grd.Rows.Count - 1).Value = "????" Then grd(8, grd.Rows.Count - 1).Value = "****"
                    ekaerittely = False
                End If
                tamasumma = ""
                palat = rivit(erittelyrivi).Split(" ")
                ' In itemisation lines the amount starts at token 3, because the three tokens
                ' before it are the words of the "702 Laskujen maksupalvelu" marker.
                For tami = 3 To UBound(palat)
                    tamasumma = tamasumma & palat(tami)
                Next
                tamaselite = rivit(erittelyrivi + 1)
                ' If the second-to-last character is "/", the last two are cut off, e.g. "Viite
                ' 123/" followed by a leftover carriage return becomes "Viite 123".
                If tamaselite.Substring(tamaselite.Length - 2, 1) = "/" Then tamaselite = tamaselite.Substring(0, tamaselite.Length - 2)
                tamaselite2 = ""
                ' Itemisation rows take the opposite orientation from the header: a negative
                ' amount puts "****" in credit.
                If tamasumma.Contains("-") Then
                    tamakredit = "****"
                    tamadebet = "????"
                Else
                    tamadebet = "****"
                    tamakredit = "????"
                End If
                tamasumma = fe_KorvaaMerkki(tamasumma, "-", "")
                tamasumma = fe_KorvaaMerkki(tamasumma, "+", "")
                tamasumma = Summana(tamasumma)
                grd.Rows.Add(txtTosno.Text, tamapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, tamaselite, tamaselite2, tamadebet, tamakredit, tamasumma)
                ' Steps past the description line just used, then searches again from the line
                ' after it.
                erittelyrivi += 2
            Loop
            ' Jumps to the next header, which is the first line after the block.
            rivilaskuri += rivimaara
        Loop

    End Sub

    ''' <summary>
    ''' Works like tulk_op_yr_tiliote_kultalinkki, except that lines containing "702 Laskujen
    ''' maksupalvelu" also start blocks, and their amount and descriptions come from fixed
    ''' positions.
    ''' </summary>
    Public Sub tulk_op_yr_tiliote_kultalinkki_maksupalvelu()

        Dim rivit() As String
        Dim rivilaskuri As Long
        Dim palat() As String
        Dim tamasumma As String
        Dim tamadebet As String
        Dim tamakredit As String
        Dim tulosarake As Long
        Dim ekaerittely As Boolean
        Dim tamapvm As String
        Dim tamaselite As String
        Dim tamapvm1 As String
        Dim tamaselite2 As String
        Dim tami As Integer
        Dim erittelyrivi As Integer
        Dim loppu As Long
        Dim montakotelaskuri As Long
        Dim rivimaara As Integer
        Dim rivi As String

        montakotelaskuri = 0
        rivit = txtLahdeAineisto.Text.Split(Chr(10))
        rivilaskuri = 0
        rivi = ilmanRivinvaihtoja(rivit(rivilaskuri)) & "                                   "
        ' A line that contains "702 Laskujen maksupalvelu" counts as a block start even without
        ' the six-digit prefix.
        Do While (rivilaskuri < UBound(rivit)) And ((rivi.Substring(0, 6) <> vainNumerot(rivi.Substring(0, 6))) Or (rivi.Substring(6, 1) <> " ")) And Not rivi.Contains("702 Laskujen maksupalvelu")
            rivilaskuri += 1
            rivi = ilmanRivinvaihtoja(rivit(rivilaskuri)) & "                                   "
        Loop
        Do While (rivilaskuri < UBound(rivit))
            loppu = rivilaskuri + 2
            If loppu >= UBound(rivit) Then
                rivimaara = UBound(rivit) - rivilaskuri + 1
            Else
                rivi = ilmanRivinvaihtoja(rivit(loppu)) & "                                  "
                Do While (loppu < UBound(rivit)) And ((rivi.Substring(0, 6) <> vainNumerot(rivi.Substring(0, 6))) Or (rivi.Substring(6, 1) <> " ")) _
                    And Not rivi.Contains("702 Laskujen maksupalvelu")
                    loppu += 1
                    rivi = ilmanRivinvaihtoja(rivit(loppu)) & "                                   "
                Loop
                rivimaara = loppu - rivilaskuri
                If loppu = UBound(rivit) Then rivimaara += 1
            End If

            tamapvm1 = rivit(rivilaskuri)
            ' A line that starts with two spaces or is too short keeps the date of the previous
            ' block.
            If tamapvm1.Length > 2 Then
                If tamapvm1.Substring(0, 2) <> "  " Then tamapvm = tamapvm1.Substring(0, 2) & "." & tamapvm1.Substring(2, 2) & "." & tamapvm1.Substring(4, 2)
            End If
            palat = tamapvm1.Split(" ")
            tamasumma = ""
            montakotelaskuri += 1
            tulosarake = 0
            Do While (tulosarake < UBound(palat)) And (palat(tulosarake) <> "" & montakotelaskuri)
                tulosarake += 1
            Loop
            If palat(tulosarake) = "" & montakotelaskuri Then
                For tami = tulosarake + 1 To UBound(palat)
                    tamasumma = tamasumma & palat(tami)
                Next
            End If
            ' If no amount follows the running count, it is read from a fixed column: 50 on
            ' payment service lines and 66 on other lines. SisainenTrim is applied to the rest of
            ' the line.
            If rivit(rivilaskuri).Contains("702 Laskujen maksupalvelu") Then
                If tamasumma = "" Then
                    tamasumma = SisainenTrim(rivit(rivilaskuri).Substring(50).Trim)
                End If
            ElseIf tamasumma = "" Then
                tamasumma = SisainenTrim(rivit(rivilaskuri).Substring(66).Trim)
            End If

            ' A payment service row takes its description from the next line and its second
            ' description from the line after that, minus its first seven characters once trimmed.
            If rivit(rivilaskuri).Contains("702 Laskujen maksupalvelu") Then
                tamaselite = rivit(rivilaskuri + 1).Trim
                tamaselite2 = SisainenTrim(rivit(rivilaskuri + 2).Trim.Substring(7).Trim)
            Else
                tamaselite = palat(2) & " " & palat(3)
                tamaselite2 = ""
            End If

            ' Payment service rows get placeholders on both sides, "702 TILISIIRTO" rows pair the
            ' account with "****", and all other rows pair it with "????".
            If rivit(rivilaskuri).Contains("702 Laskujen maksupalvelu") Then
                If tamasumma.Contains("-") Then
                    tamadebet = "????"
                    tamakredit = "****"
                Else
                    tamadebet = "****"
                    tamakredit = "????"
                End If
            ElseIf rivit(rivilaskuri).Contains("702 TILISIIRTO") Then
                If tamasumma.Contains("-") Then
                    tamadebet = "****"
                    tamakredit = txtTili.Text
                Else
                    tamadebet = txtTili.Text
                    tamakredit = "****"
                End If
            Else
                If tamasumma.Contains("-") Then
                    tamakredit = txtTili.Text
                    tamadebet = "????"
                Else
                    tamadebet = txtTili.Text
                    tamakredit = "????"
                End If
            End If

            tamasumma = fe_KorvaaMerkki(tamasumma, "-", "")
            tamasumma = fe_KorvaaMerkki(tamasumma, "+", "")
            tamasumma = Summana(tamasumma)

            grd.Rows.Add(txtTosno.Text, tamapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, tamaselite, tamaselite2, tamadebet, tamakredit, tamasumma)

            erittelyrivi = rivilaskuri + 1
            ekaerittely = True
            Do
                ' Payment service lines also end blocks once the search is two lines past the
                ' header, so this scan can only match the line right after the header.
                Do While (erittelyrivi < UBound(rivit)) And (erittelyrivi < rivilaskuri + rivimaara) And (Not rivit(erittelyrivi).StartsWith(("702 Laskujen maksupalvelu")))
                    erittelyrivi += 1
                Loop
                If Not ((erittelyrivi < UBound(rivit)) And (erittelyrivi < rivilaskuri + rivimaara)) Then Exit Do
                If ekaerittely Then
                    If grd(7, grd.Rows.Count - 1).Value = "????" Then grd(7, grd.Rows.Count - 1).Value = "****"
                    If grd(8, grd.Rows.Count - 1).Value = "????" Then grd(8, grd.Rows.Count - 1).Value = "****"
                    ekaerittely = False
                End If
                tamasumma = ""
                palat = rivit(erittelyrivi).Split(" ")
                For tami = 3 To UBound(palat)
                    tamasumma = tamasumma & palat(tami)
                Next
                tamaselite = rivit(erittelyrivi + 1)
                If tamaselite.Substring(tamaselite.Length - 2, 1) = "/" Then tamaselite = tamaselite.Substring(0, tamaselite.Length - 2)
                tamaselite2 = ""
                If tamasumma.Contains("-") Then
                    tamakredit = "****"
                    tamadebet = "????"
                Else
                    tamadebet = "****"
                    tamakredit = "????"
                End If
                tamasumma = fe_KorvaaMerkki(tamasumma, "-", "")
                tamasumma = fe_KorvaaMerkki(tamasumma, "+", "")
                tamasumma = Summana(tamasumma)
                grd.Rows.Add(txtTosno.Text, tamapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, tamaselite, tamaselite2, tamadebet, tamakredit, tamasumma)
                erittelyrivi += 2
            Loop

            rivilaskuri += rivimaara
        Loop

    End Sub

    ''' <summary>
    ''' Reads statements where each transaction line starts with two dotted dates, such as
    ''' "01.02.2024 03.02.2024", followed by a description and an amount as the last token.
    ''' </summary>
    Public Sub tulk_spankki_hlo_tiliote_pdf()
        Dim rivit() As String
        Dim rivilaskuri As Long
        Dim tamasumma As String
        Dim tamadebet As String
        Dim tamakredit As String
        Dim tamapvm As String
        Dim tamaselite As String
        Dim tapahtumarivi As String
        Dim tamaselite2 As String
        Dim TamaRivi As String
        Dim RiviLaskuri2 As Integer
        Dim RiviLaskuri3 As Integer
        Dim sisaltaa_sivu As Boolean

        rivit = txtLahdeAineisto.Text.Split(Chr(10))
        rivilaskuri = 0

        Do While (rivilaskuri <= UBound(rivit))
            RiviLaskuri2 = rivilaskuri
            TamaRivi = rivit(RiviLaskuri2) & "                            "
            ' The dots must sit at positions 2, 5, 13 and 16, which fits two ten-character dates
            ' separated by one space. The 28 padding spaces keep Substring(16, 1) in range.
            Do While (RiviLaskuri2 < UBound(rivit)) And ((TamaRivi.Substring(2, 1) <> ".") Or (TamaRivi.Substring(5, 1) <> ".") Or (TamaRivi.Substring(13, 1) <> ".") Or (TamaRivi.Substring(16, 1) <> "."))
                RiviLaskuri2 += 1
                TamaRivi = rivit(RiviLaskuri2) & "                            "
            Loop
            ' The scan stops on the last line without testing it, so that line is tested here.
            If RiviLaskuri2 = UBound(rivit) And ((TamaRivi.Substring(2, 1) <> ".") Or (TamaRivi.Substring(5, 1) <> ".") Or (TamaRivi.Substring(13, 1) <> ".") Or (TamaRivi.Substring(16, 1) <> ".")) Then Exit Do
            rivilaskuri = RiviLaskuri2
            ' The date is the first of the two dates.
            tamapvm = rivit(rivilaskuri).Substring(0, 10)
            tapahtumarivi = rivit(rivilaskuri)
            sisaltaa_sivu = tapahtumarivi.Contains("SIVU ")
            If sisaltaa_sivu Then
                ' InStr is one-based, so subtracting one gives the zero-based start of "SIVU ";
                ' the page text and everything after it is dropped before the line is split.
                RiviLaskuri2 = InStr(tapahtumarivi, "SIVU ")
                tapahtumarivi = tapahtumarivi.Substring(0, RiviLaskuri2 - 1)
            End If
            Dim jako() As String

            jako = tapahtumarivi.Split(" ")
            ' The last token is the amount. Tokens 0 and 1 are the dates, so the description is
            ' made of the tokens between them and the amount.
            tamasumma = jako(UBound(jako))
            tamaselite = ""
            For RiviLaskuri3 = 2 To UBound(jako) - 1
                tamaselite = tamaselite & jako(RiviLaskuri3) & " "
            Next
            tamaselite = tamaselite.Trim
            If tamasumma.Contains("-") Then
                tamakredit = txtTili.Text
                tamadebet = "????"
            Else
                tamadebet = txtTili.Text
                tamakredit = "????"
            End If
            tamasumma = fe_KorvaaMerkki(tamasumma, "-", "")
            tamasumma = fe_KorvaaMerkki(tamasumma, "+", "")
            tamasumma = Summana(tamasumma)
            grd.Rows.Add(txtTosno.Text, tamapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, tamaselite, tamaselite2, tamadebet, tamakredit, tamasumma)
            ' The search for the next transaction line starts after the one just handled.
            rivilaskuri += 1
        Loop

    End Sub

    ''' <summary>
    ''' Reads statements whose transaction lines end in "+" or "-" and carry a four-digit
    ''' day-and-month token. A reference, if present, is taken from the line after a "TILISIIRTO"
    ''' line.
    ''' </summary>
    Public Sub tulk_spankki_hlo_tiliote_pdf_tyyppi2()
        Dim rivit() As String
        Dim rivilaskuri As Long
        Dim tamasumma As String
        Dim tamadebet As String
        Dim tamakredit As String
        Dim tamapvm As String
        Dim viite As String
        Dim alku As Integer
        Dim laskuri As Integer
        Dim TamaRivi As String

        TamaRivi = txtLahdeAineisto.Text
        ' Both CRLF and bare LF are turned into CR before splitting, so every line ending gives
        ' exactly one break and no line keeps a stray terminator.
        TamaRivi = TamaRivi.Replace(Chr(13) & Chr(10), Chr(13))
        TamaRivi = TamaRivi.Replace(Chr(10), Chr(13))
        rivit = TamaRivi.Split(Chr(13))
        rivilaskuri = 0
        ' The last line is never examined, so rivit(rivilaskuri + 1) below always exists.
        Do While (rivilaskuri < UBound(rivit))
            If rivit(rivilaskuri).Length > 10 Then

                If rivit(rivilaskuri).EndsWith("+") Or rivit(rivilaskuri).EndsWith("-") Then
                    Dim jako() As String
                    jako = rivit(rivilaskuri).Split(Chr(32))
                    ' A transaction line has a first token that passes fe_vainNumeroita, and a
                    ' four-character token at index 2 or at index 1 that also passes it; index 2
                    ' is preferred.
                    If fe_vainNumeroita(jako(0)) Then
                        If (fe_vainNumeroita(jako(2)) And jako(2).Length = 4) Or (fe_vainNumeroita(jako(1)) And jako(1).Length = 4) Then
                            If fe_vainNumeroita(jako(2)) And jako(2).Length = 4 Then
                                ' The year comes from txtVuosi, e.g. "0503" with 2024 gives
                                ' "05.03.2024".
                                tamapvm = jako(2).Substring(0, 2) & "." & jako(2).Substring(2, 2) & "." & txtVuosi.Text

                            Else
                                tamapvm = jako(1).Substring(0, 2) & "." & jako(1).Substring(2, 2) & "." & txtVuosi.Text
                            End If
                            tamasumma = jako(UBound(jako))
                            ' Dots are removed from the amount but the trailing sign is kept, e.g.
                            ' "1.234,56-" becomes "1234,56-".
                            tamasumma = tamasumma.Replace(".", "")
                            TamaRivi = ""

                            ' The description starts after the date token and stops before the
                            ' second-to-last token, so the token just before the amount is left
                            ' out.
                            If fe_vainNumeroita(jako(2)) And jako(2).Length = 4 Then alku = 3 Else alku = 2
                            For laskuri = alku To UBound(jako) - 2
                                TamaRivi = TamaRivi & jako(laskuri) & " "
                            Next
                            TamaRivi = TamaRivi.Trim
                            viite = ""
                            ' A 15-character next line whose characters 5 to 14 read "TILISIIRTO"
                            ' means the reference is on the line after it. A 15-character line
                            ' without that word ends the lookup with no reference.
                            If Len(rivit(rivilaskuri + 1)) = 15 Then
                                If rivit(rivilaskuri + 1).Substring(5, 10) = "TILISIIRTO" Then
                                    viite = rivit(rivilaskuri + 2)
                                End If
                            Else

                                ' Otherwise later lines are scanned for a "TILISIIRTO" line, but
                                ' the scan stops at the next transaction line so that a reference
                                ' is never taken from a later transaction.
                                For laskuri = rivilaskuri + 2 To UBound(rivit) - 1

                                    If rivit(laskuri).Length > 10 Then
                                        If rivit(laskuri).EndsWith("+") Or rivit(laskuri).EndsWith("-") Then
                                            Dim jako2() As String
                                            jako2 = rivit(laskuri).Split(Chr(32))
                                            If fe_vainNumeroita(jako2(0)) Then
                                                If (fe_vainNumeroita(jako2(2)) And jako2(2).Length = 4) Or (fe_vainNumeroita(jako2(1)) And jako2(1).Length = 4) Then

                                                    Exit For
                                                End If
                                            End If
                                        End If

                                    End If

                                    If Len(rivit(laskuri)) = 15 Then
                                        If rivit(laskuri).Substring(5, 10) = "TILISIIRTO" Then
                                            viite = rivit(laskuri + 1)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If viite <> "" Then

                                ' After fe_etunollatpois, the reference is kept only if it starts
                                ' with "RF" or passes fe_vainNumeroita; otherwise it is cleared.
                                viite = fe_etunollatpois(viite)

                                If viite.Substring(0, 2) = "RF" Or fe_vainNumeroita(viite) Then
                                Else
                                    viite = ""
                                End If
                            End If

                            ' The last character is always the sign and is cut off in both
                            ' branches; a trailing "-" puts the account on the credit side.
                            If tamasumma.EndsWith("-") Then
                                tamadebet = "????"
                                tamakredit = txtTili.Text
                                tamasumma = tamasumma.Substring(0, tamasumma.Length - 1)
                            Else
                                tamakredit = "????"
                                tamadebet = txtTili.Text
                                tamasumma = tamasumma.Substring(0, tamasumma.Length - 1)
                            End If
                            Me.grd.Rows.Add(txtTosno.Text, tamapvm, txtLaji.Text, txtKustP.Text, txtLsno.Text, TamaRivi, viite, tamadebet, tamakredit, tamasumma)

                        End If
                    End If
                End If

            End If

            rivilaskuri += 1
        Loop

    End Sub

End Class
