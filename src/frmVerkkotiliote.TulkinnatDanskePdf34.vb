' Turns the statement text in txtLahdeAineisto into rows appended to grd, one row per transaction
' block. Both methods split the text on line feeds and look for the "Financial account - Statement
' of Account" marker to choose between two layouts. They then walk the lines: a block begins at a
' start line with dots at fixed positions and runs to the next start line or a closing line. The
' block's line count decides where the detail text is read. Date, sign and amount come from the
' start line, the year from txtVuosi, and the other columns from the form's text boxes and
' txtTili. The two methods share only the form controls, and nothing here clears grd first.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads txtLahdeAineisto, txtVuosi, txtTili and the other header text boxes and appends one
    ''' grd row for each start line it finds. It returns from inside the loop as soon as no further
    ''' start line is left.
    ''' </summary>
    Public Sub tulk_danske_pdf_tyyppi3()

        Dim intI As Long
        Dim intJ As Integer
        Dim intM As Integer
        Dim strPv As String
        Dim strUlosRivit() As String
        Dim strMuuttuja As String = ""
        Dim strTarkenne As String
        Dim strLahdeAineisto As String = txtLahdeAineisto.Text
        Dim strTap As String
        Dim blTililla As Boolean
        Dim intPvAlku As Integer
        Dim strRivi As String
        Dim intRivit As Integer
        Dim strPvRivi As String
        Dim intV As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intZ As Integer
        Dim intA1 As Integer
        Dim intA2 As Integer
        Dim intA3 As Integer
        Dim intA4 As Integer
        Dim intA5 As Integer
        Dim strAlatili As String
        Dim strVastatili As String

        ' Splitting on vbLf alone leaves any carriage return at the end of each element, so every
        ' line read below goes through ilmanRivinvaihtoja before its fixed-column tests.
        strUlosRivit = strLahdeAineisto.Split(vbLf)

        ' True selects the default layout. It turns False only when the marker text is found, and
        ' that switches every later start-line test and detail lookup to the other branch.
        blTililla = True

        intI = 0
        ' Like every loop here, the search stops before the last element, so a marker that appears
        ' only in that element is not seen.
        While intI < UBound(strUlosRivit)

            If strUlosRivit(intI).Contains("Financial account - Statement of Account") Then
                blTililla = False ' Ei ollut Tiliote

                Exit While
            End If

            intI = intI + 1
        End While

        If Not blTililla Then ' Jos ei ollut Tililla Tiliote

            intI = 0
            ' In the marker layout a leading "- " is removed from each line so that the position
            ' tests below look at the same columns as they would without the dash.
            While intI < UBound(strUlosRivit)
                If strUlosRivit(intI).StartsWith("- ") Then
                    strUlosRivit(intI) = strUlosRivit(intI).Substring(2)
                End If

                intI = intI + 1
            End While

        End If

        intI = 0

        ' intM counts added rows from 1; it is searched for as " n " inside 721 and 730 detail
        ' text.
        intM = 1

        While intI < UBound(strUlosRivit)

            ' The seven padding spaces keep Substring at indexes 2, 5 and 6 in range on short or
            ' empty lines.
            strTap = ilmanRivinvaihtoja(strUlosRivit(intI)) & "       "

            If blTililla Then

                ' Skips forward to the next start line. In the default layout that needs "." at
                ' index 2 and index 5 and a space at index 6, as in a line shaped like "nn.nn
                ' text".
                While intI < UBound(strUlosRivit) And (strTap.Substring(2, 1) <> "." Or strTap.Substring(5, 1) <> "." Or strTap.Substring(6, 1) <> " ")
                    intI = intI + 1
                    strTap = ilmanRivinvaihtoja(strUlosRivit(intI)) & "       "
                End While

            Else

                ' And binds tighter than Or, so a start line here needs "." at index 2 and either
                ' "." or a space at index 5. Index 6 is not tested, and the six-space padding
                ' still covers index 5.
                While intI < UBound(strUlosRivit) And (strTap.Substring(2, 1) <> "." Or strTap.Substring(5, 1) <> "." And strTap.Substring(5, 1) <> " ")
                    intI = intI + 1
                    strTap = ilmanRivinvaihtoja(strUlosRivit(intI)) & "      "
                End While

            End If

            ' The skip loop stops on the last element when no start line is left, and that ends
            ' the method; the last element is therefore never read as a start line.
            If intI = UBound(strUlosRivit) Then
                Exit Sub
            End If

            intJ = intI + 1

            ' intJ can only equal UBound here, so a start line that is the second-to-last element
            ' gets a two-line block. For example, with UBound 20 and intI 19, intRivit is 2.
            If intJ >= UBound(strUlosRivit) Then

                intRivit = UBound(strUlosRivit) - intI + 1

            Else

                If blTililla Then

                    strPvRivi = ilmanRivinvaihtoja(strUlosRivit(intJ)) & "              "

                    ' The scan stops at the next start line, at a closing line ("0", a tab then
                    ' "0", "Panot yhteensä" or "Total Deposits") or at the last element. The 14
                    ' padding spaces let Substring(0, 14) run on short lines.
                    While intJ < UBound(strUlosRivit) And strPvRivi <> "0              " And Not strPvRivi = vbTab & "0              " And strPvRivi.Substring(0, 14) <> "Panot yhteensä" And strPvRivi.Substring(0, 14) <> "Total Deposits" And (strPvRivi.Substring(2, 1) <> "." Or strPvRivi.Substring(5, 1) <> "." Or strPvRivi.Substring(6, 1) <> " ")
                        intJ = intJ + 1
                        strPvRivi = ilmanRivinvaihtoja(strUlosRivit(intJ)) & "              "
                    End While

                Else

                    strPvRivi = ilmanRivinvaihtoja(strUlosRivit(intJ)) & "              "

                    While intJ < UBound(strUlosRivit) And strPvRivi <> "0              " And Not strPvRivi = vbTab & "0              " And strPvRivi.Substring(0, 14) <> "Panot yhteensä" And strPvRivi.Substring(0, 14) <> "Total Deposits" And (strPvRivi.Substring(2, 1) <> "." Or strPvRivi.Substring(5, 1) <> "." And strPvRivi.Substring(5, 1) <> " ")
                        intJ = intJ + 1
                        strPvRivi = ilmanRivinvaihtoja(strUlosRivit(intJ)) & "              "
                    End While

                End If

                ' intRivit counts from the start line up to, but not including, the line that
                ' stopped the scan: a start at 5 and the next start at 9 give 4. If the scan ran
                ' out at the last element, that element counts too, so a start at 5 with UBound 12
                ' gives 8.
                intRivit = intJ - intI
                If intJ = UBound(strUlosRivit) Then intRivit = intRivit + 1

            End If

            ' After trimming, the start line is read at fixed columns: the date at 0 to 4, a code
            ' at 14 to 17 and text from 18. A trimmed line shorter than 18 characters makes the
            ' Substring calls throw.
            strTap = strTap.Trim()
            ' Takes the first five characters as day and month and appends "." and the year text
            ' from txtVuosi.
            strPv = strTap.Substring(0, 5) & "." & txtVuosi.Text ' PÄIVÄMÄÄRÄ!

            ' LAHDE 

            strRivi = strTap

            strTarkenne = ""

            ' Codes 721 and 730 take the detail straight from the start line, from index 18. InStr
            ' is 1-based: if " 3 " (intM = 3) starts at position 10, Substring(0, 10) keeps the
            ' text up to and including the space before the counter. A non-empty result here skips
            ' the whole block lookup further down.
            If strRivi.Substring(14, 4) = "721 " Or strRivi.Substring(14, 4) = "730 " Then
                strTarkenne = strRivi.Substring(18)
                intV = InStr(strTarkenne, " " & intM & " ")
                If intV > 0 Then
                    strTarkenne = strTarkenne.Substring(0, intV)
                End If
            End If

            ' MSÄÄRÄ

            intPvAlku = fe_cposr(strTap, "Maksupäivä")
            ' A positive fe_cposr result is used as a 1-based position, so the amount is searched
            ' only in the trimmed text before the label. If "Payment Date" is also found, its cut
            ' wins, because it is taken from strTap again.
            If intPvAlku > 0 Then
                strRivi = strTap.Substring(0, intPvAlku - 1).Trim
            End If

            intPvAlku = fe_cposr(strTap, "Payment Date") '' INT
            If intPvAlku > 0 Then
                strRivi = strTap.Substring(0, intPvAlku - 1).Trim
            End If

            ' Drops the second-to-last character and then, if more than four characters remain,
            ' the fourth-to-last: "ABCDEFG" becomes "ABCDEG" and then "ABDEG". strRivi needs at
            ' least two characters here, or Substring throws.
            strRivi = strRivi.Substring(0, strRivi.Length - 2) & strRivi.Substring(strRivi.Length - 1, 1)

            If strRivi.Length > 4 Then
                strRivi = strRivi.Substring(0, strRivi.Length - 4) & strRivi.Substring(strRivi.Length - 3, 3)
            End If

            ' SELITE

            Dim strSummaSana As String = ""

            ' Removing ". " joins text such as "1. 234,56" into the single token "1234,56", so the
            ' backwards scan below takes it whole.
            strRivi = strRivi.Replace(". ", "")

            ' Collects the last space-free token, which is the signed amount. strSummaTeksti keeps
            ' it so its length can be subtracted when the detail is cut from the start line.
            intX = strRivi.Length - 1
            While intX >= 0 And strRivi.Substring(intX, 1) <> " "
                strSummaSana = strRivi.Substring(intX, 1) & strSummaSana
                intX = intX - 1
            End While

            strRivi = strSummaSana

            Dim strSummaTeksti As String = strSummaSana

            ' A minus anywhere in the token puts txtTili in the counter account column, while an
            ' unsigned or plus token puts it in the sub account column. "????" fills the other
            ' side in both cases.
            If strRivi.Contains("-") Then
                strVastatili = txtTili.Text
                strAlatili = "????"
            Else
                strAlatili = txtTili.Text
                strVastatili = "????"
            End If

            strRivi = fe_KorvaaMerkki(strRivi, "-", "")
            strRivi = fe_KorvaaMerkki(strRivi, "+", "")

            ' With dots, commas and spaces gone, the last two digits become the decimals: the
            ' token "1.234,56" gives "123456" and then "1234,56". At least two characters must
            ' remain, or Substring throws.
            strRivi = strRivi.Replace(",", "")
            strRivi = strRivi.Replace(".", "")
            strRivi = strRivi.Replace(" ", "")

            strRivi = strRivi.Substring(0, strRivi.Length - 2) & "," & strRivi.Substring(strRivi.Length - 2, 2)

            strRivi = Yhteiset.Summana(strRivi)

            ' PANO, maksaja tai IBAN

            If strTarkenne = "" Then

                ' Runs only when the 721/730 step left the detail empty. In the marker layout the
                ' block length picks the source line: lengths of 10, and lengths not matched by a
                ' specific case, read intI+3; 7 reads intI+4; 11 reads intI+5; and over 15 gives
                ' four spaces.
                If Not blTililla Then

                    If intRivit = 10 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 3))
                    ElseIf intRivit = 11 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 5)) ' Jos ei ollut rekisterinumetoa
                    ElseIf intRivit = 7 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                    ElseIf intRivit = 3 Or intRivit = 4 Then
                        ' For 3- and 4-line blocks the detail is on the untrimmed start line from
                        ' index 16 and is cut before the first digit from 1 to 9. Val of "0" or of
                        ' a letter is 0, so zeros and letters stay in the text.
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI)).Substring(16)
                        For intY = 0 To strTarkenne.Length - 1
                            If Val(strTarkenne.Substring(intY, 1)) > 0 Then
                                strTarkenne = strTarkenne.Substring(0, intY)
                                Exit For
                            End If
                        Next
                    ElseIf intRivit > 15 Then
                        strTarkenne = "    "
                    ElseIf intRivit <> 3 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 3))
                    Else
                        strTarkenne = strTap.Substring(18, strTap.Length - 18 - strSummaTeksti.Length - 1).Trim
                        intA1 = fe_cposr(strTarkenne, " ")
                        strTarkenne = strTarkenne.Substring(0, intA1).Trim
                    End If

                    ' Padding to at least three characters keeps Substring(2) in the next test in
                    ' range. The non-short-circuit And evaluates it even when the FI/SE test
                    ' fails.
                    If strTarkenne.Length < 3 Then strTarkenne = strTarkenne & "   "

                    ' By precedence this reads ((FI or SE) And digit check) Or "REF:". On a match
                    ' the line is picked again: 10-line blocks and blocks not matched by a
                    ' specific case move from intI+3 to intI+4, while 7, 11 and 3/4 read the same
                    ' text again.
                    If (strTarkenne.StartsWith("FI") Or strTarkenne.StartsWith("SE")) And EuroYht.fe_vainNumeroita(SisainenTrim(strTarkenne.Substring(2))) Or strTarkenne.StartsWith("REF:") Then

                        If intRivit = 10 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        ElseIf intRivit = 11 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 5)) ' Jos ei ollut rekisterinumetoa
                        ElseIf intRivit = 7 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        ElseIf intRivit = 3 Or intRivit = 4 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI)).Substring(16)
                            For intZ = 0 To strTarkenne.Length - 1
                                If Val(strTarkenne.Substring(intZ, 1)) > 0 Then
                                    strTarkenne = strTarkenne.Substring(0, intZ)
                                    Exit For
                                End If
                            Next
                        ElseIf intRivit > 15 Then
                            strTarkenne = "    "
                        ElseIf intRivit <> 3 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        Else
                            strTarkenne = strTap.Substring(18, strUlosRivit(intI + 1).Length - 18 - strSummaTeksti.Length - 1).Trim
                            intA2 = fe_cposr(strTarkenne, " ")
                            strTarkenne = strTarkenne.Substring(0, intA2).Trim
                        End If
                    End If


                    ' A third pass repeats the test on the new pick. Here a 3-line block reads the
                    ' start line from index 12 without the digit cut. Lengths 4, 7 and 11, and
                    ' lengths not matched by a specific case, all read intI+4, so an 11-line block
                    ' moves back from intI+5.
                    If (strTarkenne.StartsWith("FI") Or strTarkenne.StartsWith("SE")) And EuroYht.fe_vainNumeroita(SisainenTrim(strTarkenne.Substring(2))) Or strTarkenne.StartsWith("REF:") Then

                        If intRivit = 10 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        ElseIf intRivit = 3 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI)).Substring(12)
                        ElseIf intRivit > 15 Then
                            strTarkenne = "    "
                        ElseIf intRivit <> 3 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        Else
                            strTarkenne = strTap.Substring(18, strUlosRivit(intI + 1).Length - 18 - strSummaTeksti.Length - 1).Trim
                            intA3 = fe_cposr(strTarkenne, " ")
                            strTarkenne = strTarkenne.Substring(0, intA3).Trim
                        End If
                    End If


                Else

                    ' In the default layout, any block not exactly three lines long reads its
                    ' detail from intI+3. A 3-line block takes the start-line text between index
                    ' 18 and the amount. For a 40-character line and a 6-character token that is
                    ' 40 - 18 - 6 - 1 = 15 characters, which is then cut at the length fe_cposr
                    ' gives for a space and trimmed.
                    If intRivit <> 3 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 3))
                    Else
                        strTarkenne = strTap.Substring(18, strTap.Length - 18 - strSummaTeksti.Length - 1).Trim
                        intA4 = fe_cposr(strTarkenne, " ")
                        strTarkenne = strTarkenne.Substring(0, intA4).Trim
                    End If

                    ' AndAlso skips Substring(2) when the text does not start with FI. On a match,
                    ' blocks other than three lines move their detail to intI+4.
                    If (strTarkenne.StartsWith("FI") AndAlso EuroYht.fe_vainNumeroita(SisainenTrim(strTarkenne.Substring(2)))) Then

                        If intRivit <> 3 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        Else
                            strTarkenne = strTap.Substring(18, strTap.Length - 18 - strSummaTeksti.Length - 1).Trim
                            intA5 = fe_cposr(strTarkenne, " ")
                            strTarkenne = strTarkenne.Substring(0, intA5).Trim
                        End If

                    End If

                End If

            End If

            ' Each block that gets this far adds one row. The values go in this order: txtTosno,
            ' date, txtLaji, txtKustP, txtLsno, detail, strMuuttuja, sub account, counter account,
            ' amount. grd's columns must follow the same order.
            grd.Rows.Add(txtTosno.Text, strPv, txtLaji.Text, txtKustP.Text, txtLsno.Text, strTarkenne, strMuuttuja, strAlatili, strVastatili, strRivi)

            intM = intM + 1

            ' The next pass resumes at the line after this start line, not at intJ. The skip loop
            ' at the top then walks over the block's other lines, so a block line that itself
            ' passes the start-line test would begin a new row.
            intI = intI + 1

        End While

    End Sub

    ''' <summary>
    ''' Follows tulk_danske_pdf_tyyppi3 step by step. It differs in one place: in the statement
    ''' layout the detail comes from the line right after the start line.
    ''' </summary>
    Public Sub tulk_danske_pdf_tyyppi4()

        Dim intI As Long
        Dim intJ As Integer
        Dim intM As Integer
        Dim strPv As String
        Dim strUlosRivit() As String
        Dim strMuuttuja As String = ""
        Dim strTarkenne As String
        Dim strLahdeAineisto As String = txtLahdeAineisto.Text
        Dim strTap As String
        Dim blTililla As Boolean
        Dim intPvAlku As Integer
        Dim strRivi As String
        Dim intRivit As Integer
        Dim strPvRivi As String
        Dim intV As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intZ As Integer
        Dim intA1 As Integer
        Dim intA2 As Integer
        Dim intA3 As Integer
        Dim intA4 As Integer
        Dim intA5 As Integer
        Dim strAlatili As String
        Dim strVastatili As String

        strUlosRivit = strLahdeAineisto.Split(vbLf)

        blTililla = True

        intI = 0
        ' As in tyyppi3, the marker text alone decides the layout, and one line that contains it
        ' switches the whole text.
        While intI < UBound(strUlosRivit)

            If strUlosRivit(intI).Contains("Financial account - Statement of Account") Then
                blTililla = False ' Ei ollut Tiliote

                Exit While
            End If

            intI = intI + 1
        End While

        If Not blTililla Then ' Jos ei ollut Tililla Tiliote

            intI = 0
            While intI < UBound(strUlosRivit)
                If strUlosRivit(intI).StartsWith("- ") Then
                    strUlosRivit(intI) = strUlosRivit(intI).Substring(2)
                End If

                intI = intI + 1
            End While

        End If

        intI = 0

        intM = 1

        While intI < UBound(strUlosRivit)

            strTap = ilmanRivinvaihtoja(strUlosRivit(intI)) & "       "

            If blTililla Then ' TÄRKEÄ

                While intI < UBound(strUlosRivit) And (strTap.Substring(2, 1) <> "." Or strTap.Substring(5, 1) <> "." Or strTap.Substring(6, 1) <> " ")
                    intI = intI + 1
                    strTap = ilmanRivinvaihtoja(strUlosRivit(intI)) & "       "
                End While

            Else

                While intI < UBound(strUlosRivit) And (strTap.Substring(2, 1) <> "." Or strTap.Substring(5, 1) <> "." And strTap.Substring(5, 1) <> " ")
                    intI = intI + 1
                    strTap = ilmanRivinvaihtoja(strUlosRivit(intI)) & "      "
                End While

            End If

            ' Returns once no start line remains; the rows already added stay in grd.
            If intI = UBound(strUlosRivit) Then
                Exit Sub
            End If

            intJ = intI + 1

            If intJ >= UBound(strUlosRivit) Then

                ' A start line just before the last element gets a two-line block. In the default
                ' layout such a block reads its detail from intI+1, which is the last element.
                intRivit = UBound(strUlosRivit) - intI + 1


            Else

                If blTililla Then

                    strPvRivi = ilmanRivinvaihtoja(strUlosRivit(intJ)) & "              "

                    While intJ < UBound(strUlosRivit) And strPvRivi <> "0              " And Not strPvRivi = vbTab & "0              " And strPvRivi.Substring(0, 14) <> "Panot yhteensä" And strPvRivi.Substring(0, 14) <> "Total Deposits" And (strPvRivi.Substring(2, 1) <> "." Or strPvRivi.Substring(5, 1) <> "." Or strPvRivi.Substring(6, 1) <> " ")
                        intJ = intJ + 1
                        strPvRivi = ilmanRivinvaihtoja(strUlosRivit(intJ)) & "              "
                    End While

                Else

                    strPvRivi = ilmanRivinvaihtoja(strUlosRivit(intJ)) & "              "

                    While intJ < UBound(strUlosRivit) And strPvRivi <> "0              " And Not strPvRivi = vbTab & "0              " And strPvRivi.Substring(0, 14) <> "Panot yhteensä" And strPvRivi.Substring(0, 14) <> "Total Deposits" And (strPvRivi.Substring(2, 1) <> "." Or strPvRivi.Substring(5, 1) <> "." And strPvRivi.Substring(5, 1) <> " ")
                        intJ = intJ + 1
                        strPvRivi = ilmanRivinvaihtoja(strUlosRivit(intJ)) & "              "
                    End While


                End If

                intRivit = intJ - intI
                If intJ = UBound(strUlosRivit) Then intRivit = intRivit + 1

            End If

            ' PÄIVÄYS

            strTap = strTap.Trim()
            strPv = strTap.Substring(0, 5) & "." & txtVuosi.Text ' PÄIVÄMÄÄRÄ!

            ' LAHDE 

            strRivi = strTap

            strTarkenne = ""

            ' The 721/730 detail lookup matches tyyppi3 exactly and takes priority in both
            ' layouts.
            If strRivi.Substring(14, 4) = "721 " Or strRivi.Substring(14, 4) = "730 " Then
                strTarkenne = strRivi.Substring(18)
                intV = InStr(strTarkenne, " " & intM & " ")
                If intV > 0 Then
                    strTarkenne = strTarkenne.Substring(0, intV)
                End If
            End If

            ' MSÄÄRÄ

            intPvAlku = fe_cposr(strTap, "Maksupäivä")
            If intPvAlku > 0 Then
                strRivi = strTap.Substring(0, intPvAlku - 1).Trim
            End If

            intPvAlku = fe_cposr(strTap, "Payment Date") '' INT
            If intPvAlku > 0 Then
                strRivi = strTap.Substring(0, intPvAlku - 1).Trim
            End If

            ' The label cut above means a number printed after "Payment Date" or "Maksupäivä" can
            ' never be taken as the amount, because the token scan starts at the end of the
            ' shortened text.
            strRivi = strRivi.Substring(0, strRivi.Length - 2) & strRivi.Substring(strRivi.Length - 1, 1)

            If strRivi.Length > 4 Then
                strRivi = strRivi.Substring(0, strRivi.Length - 4) & strRivi.Substring(strRivi.Length - 3, 3)
            End If

            ' SELITE

            Dim strSummaSana As String = ""

            strRivi = strRivi.Replace(". ", "")

            intX = strRivi.Length - 1
            While intX >= 0 And strRivi.Substring(intX, 1) <> " "
                strSummaSana = strRivi.Substring(intX, 1) & strSummaSana
                intX = intX - 1
            End While

            strRivi = strSummaSana

            Dim strSummaTeksti As String = strSummaSana

            If strRivi.Contains("-") Then
                strVastatili = txtTili.Text
                strAlatili = "????"
            Else
                strAlatili = txtTili.Text
                strVastatili = "????"
            End If

            strRivi = fe_KorvaaMerkki(strRivi, "-", "")
            strRivi = fe_KorvaaMerkki(strRivi, "+", "")

            strRivi = strRivi.Replace(",", "")
            strRivi = strRivi.Replace(".", "")
            strRivi = strRivi.Replace(" ", "")

            ' Example: the token "250.00" loses its dot to give "25000" and becomes "250,00", so a
            ' dot or a comma before the decimals gives the same result.
            strRivi = strRivi.Substring(0, strRivi.Length - 2) & "," & strRivi.Substring(strRivi.Length - 2, 2)

            strRivi = Yhteiset.Summana(strRivi)

            ' PANO, maksaja tai IBAN

            If strTarkenne = "" Then

                If Not blTililla Then

                    ' The marker layout keeps tyyppi3's choice of line by block length unchanged.
                    If intRivit = 10 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 3))
                    ElseIf intRivit = 11 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 5)) ' Jos ei ollut rekisterinumetoa
                    ElseIf intRivit = 7 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                    ElseIf intRivit = 3 Or intRivit = 4 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI)).Substring(16)
                        For intY = 0 To strTarkenne.Length - 1
                            If Val(strTarkenne.Substring(intY, 1)) > 0 Then
                                strTarkenne = strTarkenne.Substring(0, intY)
                                Exit For
                            End If
                        Next
                    ElseIf intRivit > 15 Then
                        strTarkenne = "    "
                    ElseIf intRivit <> 3 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 3))
                    Else
                        strTarkenne = strTap.Substring(18, strTap.Length - 18 - strSummaTeksti.Length - 1).Trim
                        intA1 = fe_cposr(strTarkenne, " ")
                        strTarkenne = strTarkenne.Substring(0, intA1).Trim
                    End If

                    If strTarkenne.Length < 3 Then strTarkenne = strTarkenne & "   "

                    If (strTarkenne.StartsWith("FI") Or strTarkenne.StartsWith("SE")) And EuroYht.fe_vainNumeroita(SisainenTrim(strTarkenne.Substring(2))) Or strTarkenne.StartsWith("REF:") Then

                        If intRivit = 10 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        ElseIf intRivit = 11 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 5)) ' Jos ei ollut rekisterinumetoa
                        ElseIf intRivit = 7 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        ElseIf intRivit = 3 Or intRivit = 4 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI)).Substring(16)
                            For intZ = 0 To strTarkenne.Length - 1
                                If Val(strTarkenne.Substring(intZ, 1)) > 0 Then
                                    strTarkenne = strTarkenne.Substring(0, intZ)
                                    Exit For
                                End If
                            Next
                        ElseIf intRivit > 15 Then
                            strTarkenne = "    "
                        ElseIf intRivit <> 3 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        Else
                            strTarkenne = strTap.Substring(18, strUlosRivit(intI + 1).Length - 18 - strSummaTeksti.Length - 1).Trim
                            intA2 = fe_cposr(strTarkenne, " ")
                            strTarkenne = strTarkenne.Substring(0, intA2).Trim
                        End If
                    End If


                    If (strTarkenne.StartsWith("FI") Or strTarkenne.StartsWith("SE")) And EuroYht.fe_vainNumeroita(SisainenTrim(strTarkenne.Substring(2))) Or strTarkenne.StartsWith("REF:") Then

                        If intRivit = 10 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        ElseIf intRivit = 3 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI)).Substring(12)
                        ElseIf intRivit > 15 Then
                            strTarkenne = "    "
                        ElseIf intRivit <> 3 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        Else
                            strTarkenne = strTap.Substring(18, strUlosRivit(intI + 1).Length - 18 - strSummaTeksti.Length - 1).Trim
                            intA3 = fe_cposr(strTarkenne, " ")
                            strTarkenne = strTarkenne.Substring(0, intA3).Trim
                        End If
                    End If


                Else

                    If intRivit <> 3 Then
                        strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 1))
                    Else
                        strTarkenne = strTap.Substring(18, strTap.Length - 18 - strSummaTeksti.Length - 1).Trim
                        intA4 = fe_cposr(strTarkenne, " ")
                        strTarkenne = strTarkenne.Substring(0, intA4).Trim
                    End If

                    ' When the line after the start line starts with FI and passes the digit
                    ' check, the detail jumps past intI+2 and intI+3 to intI+4. That line lies
                    ' inside the block only when the block has at least five lines.
                    If (strTarkenne.StartsWith("FI") AndAlso EuroYht.fe_vainNumeroita(SisainenTrim(strTarkenne.Substring(2)))) Then

                        If intRivit <> 3 Then
                            strTarkenne = ilmanRivinvaihtoja(strUlosRivit(intI + 4))
                        Else
                            strTarkenne = strTap.Substring(18, strTap.Length - 18 - strSummaTeksti.Length - 1).Trim
                            intA5 = fe_cposr(strTarkenne, " ")
                            strTarkenne = strTarkenne.Substring(0, intA5).Trim
                        End If

                    End If

                End If

            End If


            grd.Rows.Add(txtTosno.Text, strPv, txtLaji.Text, txtKustP.Text, txtLsno.Text, strTarkenne, strMuuttuja, strAlatili, strVastatili, strRivi)

            ' intM is advanced only here, so during the next pass it equals the 1-based number of
            ' the row this call is about to add.
            intM = intM + 1

            intI = intI + 1

        End While

    End Sub

End Class
