' Turns the lines of txtLahdeAineisto into rows of grd, one row for each entry that begins with a
' line having "." at positions 2 and 5 (a dd.mm.yyyy date). Lines are grouped into blocks that end
' before the next such date line, before a page break or at the end of the text. A page break is a
' "Tuloste Business Onlinesta" line, or a "Danske Bank Oyj" line followed by a "Rekisteröity"
' line. From each block the code takes the date, one or two message texts and an amount, which is
' the second-to-last space-separated token of a chosen line. The amount's sign decides whether
' txtTili goes in the debit or the credit column, and the other side gets "????". jrno walks the
' lines, ncut and seurrivi hold the lookahead stop line, and ylipvm switches parsing to one-line
' entries reached through GoTo CLN1.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    Public Sub tulk_danske_pdf_tyyppi2()
        Dim tsno As Integer
        Dim debtilno, credtilno As String
        Dim ncut As Integer
        Dim viesti1 As String, viesti2 As String = ""
        Dim ylipvm As Boolean
        Dim lastp As String
        Dim pvmr2 As Integer
        Dim strtmp1 As String
        Dim seurrivi As String
        Dim varapvm As String
        Dim rivit() As String
        Dim viiva_pit As Integer
        Dim taulu() As String
        Dim taulu2() As String
        Dim lohkon_pit As Integer
        Dim apustr, apustr2, apustr3 As String
        Dim ii As Integer
        Dim jj As Integer
        Dim uusipvm As String
        Dim summastr, varattu2 As String
        Dim jrno As Long

        ' A final line break is dropped first, so the last line is never an empty one. Splitting
        ' on line feed alone leaves any carriage return at the end of each other line.
        rivit = txtLahdeAineisto.Text.TrimEnd(Chr(13), Chr(10)).Split(Chr(10))
        jrno = 0
        ' The padding lets the fixed-position tests at indices 2 and 5 run on seurrivi before any
        ' real line has been read.
        seurrivi = "         "
        ylipvm = False
        ' The loop stops once jrno reaches the last index, so the last line begins an entry only
        ' through the jump back to CLN1.
        Do Until jrno >= UBound(rivit)
            ' The search for the block's end starts two lines below the current line, so a block
            ' found by the search holds at least two lines.
            ncut = (jrno + 2)
            If ncut >= UBound(rivit) Then
                ' With fewer than two lines left, the block runs to the end. For example, with ten
                ' lines (last index 9) and jrno 8, lohkon_pit is 2.
                lohkon_pit = UBound(rivit) - jrno + 1
            Else
                ' The search stops at the next date line that has a space at index 10 or is short,
                ' at a page-break line, or at the last line.
                seurrivi = rivit(ncut) & "          "
                ' And binds tighter than Or, so the length test inside the parentheses only
                ' qualifies the space test at index 10. AndAlso reads rivit(ncut + 1) and the
                ' characters of seurrivi only while ncut is below the last index.
                Do While Not seurrivi.Contains("Tuloste Business Onlinesta") _
                        And Not seurrivi.StartsWith("Danske Bank Oyj") _
                        And ncut < UBound(rivit) _
                        AndAlso Not rivit(ncut + 1).StartsWith("Rekisteröity") _
                        AndAlso (seurrivi.Substring(2, 1) <> "." Or seurrivi.Substring(5, 1) <> "." Or seurrivi.Substring(10, 1) <> " " _
                        And seurrivi.Trim.Length > 10)
                    ncut += 1
                    seurrivi = rivit(ncut) & "          "
                Loop
                ' When the stop line is a page-break line whose trimmed text has "," third from
                ' the end, no row is made from the current block.
                If (seurrivi.Contains("Tuloste Business Onlinesta") Or
                        (seurrivi.StartsWith("Danske Bank Oyj") AndAlso rivit(ncut + 1).StartsWith("Rekisteröity"))) _
                        AndAlso (seurrivi.Trim.Substring(seurrivi.Trim.Length - 3, 1) = ",") Then
                    GoTo CLN2
                End If
                lohkon_pit = ncut - jrno
                If ncut = UBound(rivit) Then lohkon_pit = lohkon_pit + 1
            End If
CLN1:
            ' CLN1 is also the re-entry point for one-line entries, where lohkon_pit is 1.
            varapvm = rivit(jrno)
            varapvm = varapvm.Trim
            If varapvm.Length > 9 Then
                If (varapvm.Substring(2, 1) = "." And varapvm.Substring(5, 1) = ".") Then

                    If jrno < UBound(rivit) Then uusipvm = rivit(jrno + 1) & "          " Else uusipvm = "          "

                    ' And binds tighter than Or, so this reads as ylipvm Or (next line is not a
                    ' date line And no page break follows). In one-line mode this branch is always
                    ' taken.
                    If ylipvm Or (uusipvm.Substring(2, 1) <> "." Or uusipvm.Substring(5, 1) <> ".") And
                            (Not uusipvm.Contains("Tuloste Business Onlinesta") And
                            Not uusipvm.StartsWith("Danske Bank Oyj") And
                            Not (jrno + 2 <= UBound(rivit) AndAlso rivit(jrno + 2).StartsWith("Rekisteröity"))) Then
                        lastp = varapvm.Substring(0, 10) 'pvm
                        viesti2 = ""
                        If Not ylipvm Then
                            ' viesti2 is whatever follows the 10-character date on the date line.
                            If varapvm.Length > 11 Then viesti2 = varapvm.Substring(11).Trim
                        End If

                        pvmr2 = jrno
                        tsno = jrno
                        ' jrno moves to the block's last line. With jrno 0 and lohkon_pit 3, it
                        ' becomes 2, and the amount is read from that line.
                        jrno = jrno + lohkon_pit - 1

                        varapvm = rivit(jrno)
                        summastr = ""
                        viesti1 = ""

                        ' Splitting on a single space gives empty tokens for runs of spaces. The
                        ' last token can carry the carriage return left by the line split. For
                        ' "MAKSU ABC 12,50- X", summastr is "12,50-" and viesti1 is "MAKSU ABC".
                        ' In one-line mode token 0 is the date and is skipped.
                        taulu = varapvm.Split(" ")
                        If UBound(taulu) >= 1 Then
                            varattu2 = taulu(UBound(taulu))
                            summastr = taulu(UBound(taulu) - 1)
                            If UBound(taulu) >= 1 Then
                                If ylipvm Then
                                    For ii = 1 To UBound(taulu) - 2
                                        viesti1 = viesti1 & taulu(ii) & " "
                                    Next ii
                                Else
                                    For ii = 0 To UBound(taulu) - 2
                                        viesti1 = viesti1 & taulu(ii) & " "
                                    Next ii
                                End If
                            End If
                        End If
                        viesti1 = viesti1.Trim
                        ' If the amount line held nothing before the amount, the line after the
                        ' date line becomes the message.
                        If viesti1 = "" Then viesti1 = rivit(pvmr2 + 1)

                        apustr = rivit(tsno) & "          "
                        If tsno < UBound(rivit) Then apustr2 = rivit(tsno + 1) & "          " Else apustr2 = "          "
                        apustr3 = rivit(tsno).Trim

                        ' When the date line is followed by another date line and does not end in
                        ' an amount, the message comes from three lines below, if the text reaches
                        ' that far. If that line is itself a date line, it comes from two lines
                        ' below.
                        If apustr.Substring(2, 1) = "." And apustr.Substring(5, 1) = "." _
                                And apustr2.Substring(2, 1) = "." And apustr2.Substring(5, 1) = "." _
                                And apustr3.Length > 3 Then
                            If apustr3.Substring(apustr3.Length - 3, 1) <> "," And tsno + 3 <= UBound(rivit) Then
                                If Not rivit(tsno + 3).Contains("Tuloste Business Onlinesta") And Not rivit(tsno + 3).StartsWith("Danske Bank Oyj") And
                                        Not (tsno + 4 <= UBound(rivit) AndAlso rivit(tsno + 4).StartsWith("Rekisteröity")) Then
                                    viesti1 = rivit(tsno + 3)
                                    strtmp1 = viesti1 & "          "
                                    If strtmp1.Substring(2, 1) = "." And strtmp1.Substring(5, 1) = "." Then
                                        viesti1 = rivit(tsno + 2)
                                    End If
                                End If
                            End If
                        End If

                        ' A "-" anywhere in the amount puts txtTili on the credit side. Any other
                        ' amount puts it on the debit side.
                        If summastr.Contains("-") Then
                            credtilno = txtTili.Text
                            debtilno = "????"
                        Else
                            debtilno = txtTili.Text
                            credtilno = "????"
                        End If

                        summastr = yhteiset.fe_KorvaaMerkki(summastr, "-", "")
                        summastr = yhteiset.fe_KorvaaMerkki(summastr, "+", "")

                        summastr = yhteiset.Summana(summastr)

                        ' Columns in order: voucher, date, type, cost centre, running number, two
                        ' messages, debit account, credit account, amount. The values come from
                        ' the form's text boxes except the parsed ones.
                        grd.Rows.Add(txtTosno.Text, lastp, txtLaji.Text, txtKustP.Text, txtLsno.Text, viesti1, viesti2, debtilno, credtilno, summastr)

                    Else
                        ' Reached when the next line is a date line or a page break follows. The
                        ' date line's own tokens are tried first.
                        taulu2 = varapvm.Split(" ")
                        lastp = taulu2(0)
                        ' This path is for three-line blocks. If the date line holds only the
                        ' date, the amount and message come from the block's last line.
                        If lohkon_pit - 1 = 2 Then
                            If UBound(taulu2) = 0 Then
                                jrno = jrno + lohkon_pit - 1
                                varapvm = rivit(jrno)
                                taulu2 = varapvm.Split(" ")
                            End If
                            ' When the date line has more tokens, the amount is its second-to-last
                            ' token.
                            If UBound(taulu2) >= 1 Then summastr = taulu2(UBound(taulu2) - 1) Else summastr = ""
                            viesti1 = ""
                            For jj = 1 To UBound(taulu2) - 2
                                viesti1 = viesti1 & " " & taulu2(jj)
                            Next jj
                            viesti1 = viesti1.Trim
                            viesti2 = ""
                        Else
                            ' For other block lengths, the message is the line three below the
                            ' date line. The amount comes from the block's last line only when the
                            ' date line has no other tokens.
                            viiva_pit = jrno + lohkon_pit - 1
                            jrno = jrno + 3
                            viesti1 = rivit(jrno)
                            If UBound(taulu2) = 0 Then
                                jrno = viiva_pit
                                varapvm = rivit(jrno)
                                taulu2 = varapvm.Split(" ")
                            End If
                            If UBound(taulu2) >= 1 Then summastr = taulu2(UBound(taulu2) - 1) Else summastr = ""
                        End If

                        If summastr.Contains("-") Then
                            credtilno = txtTili.Text
                            debtilno = "????"
                        Else
                            debtilno = txtTili.Text
                            credtilno = "????"
                        End If

                        summastr = yhteiset.fe_KorvaaMerkki(summastr, "-", "")
                        summastr = yhteiset.fe_KorvaaMerkki(summastr, "+", "")

                        summastr = yhteiset.Summana(summastr)

                        grd.Rows.Add(txtTosno.Text, lastp, txtLaji.Text, txtKustP.Text, txtLsno.Text, viesti1, viesti2, debtilno, credtilno, summastr)

                    End If
                End If
            End If
CLN2:
            ' After a one-line entry followed by a page break, the lines up to the next date line,
            ' page-break line or end are skipped.
            If ylipvm Then
                If jrno + 2 <= UBound(rivit) Then
                    If (rivit(jrno + 1).Contains("Tuloste Business Onlinesta") Or (rivit(jrno + 1).StartsWith("Danske Bank Oyj") And rivit(jrno + 2).StartsWith("Rekisteröity"))) Then
                        ncut = jrno + 2
                        seurrivi = rivit(ncut) & "          "
                        If ncut < UBound(rivit) Then
                            Do While Not seurrivi.Contains("Tuloste Business Onlinesta") _
                                    And Not seurrivi.StartsWith("Danske Bank Oyj") _
                                    And Not rivit(ncut + 1).StartsWith("Rekisteröity") _
                                    And ncut < UBound(rivit) _
                                    And (seurrivi.Substring(2, 1) <> "." Or seurrivi.Substring(5, 1) <> ".")
                                ncut += 1
                                seurrivi = rivit(ncut) & "          "
                                If ncut >= UBound(rivit) Then
                                    Exit Do
                                End If
                            Loop
                            ' jrno lands one line before the stop line, so the step below or the
                            ' one-line jump starts on it.
                            jrno = ncut - 1
                        End If
                    End If
                End If
            End If
            ' And and AndAlso share one precedence level and are evaluated left to right, so the
            ' index 2 and 5 tests run even when the length test fails; the padding keeps them in
            ' range. The test asks whether the stop line is a date line whose trimmed text has ","
            ' third from the end, as with an amount such as "12,50".
            If seurrivi.Trim.Length > 2 AndAlso (seurrivi.Trim.Substring(seurrivi.Trim.Length - 3, 1) = ",") And (seurrivi.Substring(2, 1) = ".") And (seurrivi.Substring(5, 1) = ".") Then
                jrno = ncut
                lohkon_pit = 1
                ncut += 1
                If ncut <= UBound(rivit) Then seurrivi = rivit(ncut) & "          " Else seurrivi = "          "
                ' ylipvm stays True for the rest of the text, so every later date line takes the
                ' one-line path.
                ylipvm = True
                GoTo CLN1
            Else
                ' Otherwise scanning goes on from the next line, which the block search above
                ' examines again.
                jrno = jrno + 1
            End If
        Loop

    End Sub

End Class
