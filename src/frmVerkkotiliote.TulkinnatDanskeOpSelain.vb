' Turns bank statement text pasted into txtLahdeAineisto into rows of grd, one row per transaction
' block. Each method splits the text on line feeds and finds block boundaries by testing lines for
' periods at character index 2 and 5. The two Danske methods walk forward from the top, and the
' two OP methods walk backward from the bottom. Within a block, line offsets pick the date, the
' texts and the amount, and the amount's minus sign decides whether txtTili goes in the first or
' the second account column, with "????" in the other. Every row also copies txtTosno, txtLaji,
' txtKustP and txtLsno unchanged.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A block starts at line i and ends just before the next line that passes the period test,
    ''' searched from i + 4 on, so rnro is at least 4. rnro is both the block length and the offset
    ''' to the next block start.
    ''' </summary>
    Public Sub tulk_danske_business_tapmaal_selain3()
        Dim tilino1, tilino2 As String
        Dim lause, lause_o As String
        Dim taulu() As String
        Dim i, rnro, apu, apu2 As Integer

        Dim pm, pv, pp, pm_o, pp_o, pv_o, str_uusi As String
        Dim temp As String = ""

        Dim tap As String = txtLahdeAineisto.Text
        taulu = tap.Split(vbLf)
        i = 0
        ' Leading lines shorter than six characters are skipped, and the first longer line is
        ' taken as the first block's date line.
        Do While Len(taulu(i)) < 6
            i = i + 1
        Loop
        ' Needs seven lines from i, which also keeps the offset 5 read in Case Else for rnro = 4
        ' inside the array.
        Do While i + 6 <= UBound(taulu)
            apu = i + 4
            ' The padding lets Substring(2, 1) and Substring(5, 1) run on short or empty lines; a
            ' line such as "03.05." passes the test.
            pm_o = taulu(apu) & "      "
            pv_o = taulu(apu + 2) & "      "
            ' The scan stops at the last line even without a match, so the final block runs to the
            ' end of the text.
            Do While apu < UBound(taulu) And (pm_o.Substring(2, 1) <> "." Or pm_o.Substring(5, 1) <> ".")
                apu += 1
                pm_o = taulu(apu) & "      "
            Loop

            ' Every index read below is under i + rnro, which is at most UBound(taulu).
            rnro = apu - i

            If i >= taulu.Length() - 1 Then Exit Sub

            pm = ilmanRivinvaihtoja(taulu(i))

            pv = ""
            pp_o = ""

            ' Each case picks lines by offset from the block start. The branches that leave pp_o
            ' empty rely on the upward scan that follows.
            Select Case rnro
                Case 7
                    pv = ilmanRivinvaihtoja(taulu(i + 3))
                    pp = ilmanRivinvaihtoja(taulu(i + 4))

                Case 8
                    ' Case 8 tells its two layouts apart by whether offset 6 holds a comma, taken
                    ' as the amount.
                    If taulu(i + 6).Contains(",") Then
                        pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                        pv = ilmanRivinvaihtoja(taulu(i + 5))
                        pp = ilmanRivinvaihtoja(taulu(i + 6))

                    Else
                        pp_o = ""
                        pv = ilmanRivinvaihtoja(taulu(i + 3))
                        pp = ilmanRivinvaihtoja(taulu(i + 4))
                    End If

                Case 9
                    ' If offset 7 passes the period test, the block is read with the case 7
                    ' layout; otherwise it uses the case 10 layout.
                    str_uusi = taulu(i + 7) & "       "

                    If str_uusi.Substring(2, 1) = "." And str_uusi.Substring(5, 1) = "." Then
                        pv = ilmanRivinvaihtoja(taulu(i + 3))
                        pp = ilmanRivinvaihtoja(taulu(i + 4))
                    Else
                        pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                        pv = ilmanRivinvaihtoja(taulu(i + 5))
                        pp = ilmanRivinvaihtoja(taulu(i + 6))
                    End If

                Case 10
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 6))

                Case 11
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 8))

                Case 12
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 9))

                Case 13
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 8))

                Case 14
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 11))


                ' Covers lengths 4 to 6 and 15 or more. pp comes from the third-last line and pp_o
                ' from the line above it, so for rnro = 16, pp_o is offset 12 and pp is offset 13.
                Case Else
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp_o = ilmanRivinvaihtoja(taulu(i + rnro - 4))
                    pp = ilmanRivinvaihtoja(taulu(i + rnro - 3))
            End Select

            ' Scans upward from the fourth-last line past blank lines, but never above offset 5.
            ' For rnro = 12 the scan starts at offset 8 and ends at offset 5 at the latest. A
            ' result equal to pv is dropped, so the same text does not fill both columns.
            If pp_o.Trim = "" Then
                apu = 4
                Do While rnro - apu > 5 And ilmanRivinvaihtoja(taulu(i + rnro - apu)).Trim = ""
                    apu += 1
                Loop
                pp_o = ilmanRivinvaihtoja(taulu(i + rnro - apu))
                If pp_o.Trim = pv.Trim Then pp_o = ""
            End If

            pp = pp.Trim
            ' When the picked amount has no comma, the first line of the block with a comma
            ' becomes pp and pp_o is cleared. apu holds the line index, while apu2 only counts
            ' rnro steps.
            If ((Not pp.Contains(","))) Then
                apu = i
                For apu2 = i To i + rnro - 1
                    If taulu(apu).Contains(",") Then
                        pp = ilmanRivinvaihtoja(taulu(apu))
                        ' This loop only checks that a nonblank line exists at or above the comma
                        ' line; when it finds one, pv is set from the line directly above the
                        ' comma line.
                        For apu3 = apu To i Step -1
                            If Trim(ilmanRivinvaihtoja(taulu(apu3))) <> "" Then
                                pv = ilmanRivinvaihtoja(taulu(apu - 1))
                                Exit For
                            End If
                        Next
                        pp_o = ""
                        Exit For
                    End If

                    apu += 1
                Next
            End If


            ' tarkistetaan tapahtuman merkki
            lause = ""
            apu = 0
            Dim merkki As Boolean
            merkki = False
            ' Keeps digits, "-", "+" and the comma, drops other characters, skips spaces before
            ' the comma and stops at the first space after it. Example: "-1 234,56 EUR" becomes
            ' "-1234,56".
            Do While apu < pp.Length
                Dim A As String = pp.Substring(apu, 1)

                Select Case A
                    Case ","
                        merkki = True
                        lause = lause & A
                    Case " "
                        If merkki = True Then
                            Exit Do
                        Else
                            lause = lause
                        End If
                    Case "0", "-", "+"
                        lause = lause & A
                    Case Else
                        ' Val of a nonzero digit is nonzero, while letters and periods give 0 and
                        ' are dropped; that is why "0" needs its own case.
                        If Val(A) <> 0 Then
                            lause = lause & A
                        End If
                End Select
                apu = apu + 1

            Loop

            pp = lause

            ' A minus sign puts txtTili in the second account column and "????" in the first, and
            ' a missing sign does the reverse.
            If pp.Contains("-") Then
                tilino2 = txtTili.Text
                tilino1 = "????"
            Else
                tilino1 = txtTili.Text
                tilino2 = "????"
            End If

            ' The sign is now carried by the column choice when the amount goes through
            ' fe_KorvaaMerkki with "-" and an empty string.
            pp = fe_KorvaaMerkki(pp, "-", "")
            pp = pp.Trim
            ' Column order is txtTosno, pm, txtLaji, txtKustP, txtLsno, pv, pp_o, the two account
            ' columns, then the amount.
            grd.Rows.Add(txtTosno.Text, pm, txtLaji.Text, txtKustP.Text, txtLsno.Text, pv, pp_o, tilino1, tilino2, pp)

            ' rnro is the distance to the next boundary line, so i lands on the first line of the
            ' next block.
            i = i + rnro
        Loop
    End Sub

    ''' <summary>
    ''' Parses the same way as tulk_danske_business_tapmaal_selain3, but the boundary search starts
    ''' at i + 3, so a block can have three lines, and cases 4 to 6 add short layouts.
    ''' </summary>
    Public Sub tulk_danske_business_tapmaal_selain4()
        Dim tilino1, tilino2 As String
        Dim lause, lause_o As String
        Dim taulu() As String
        Dim i, rnro, apu, apu2 As Integer

        Dim pm, pv, pp, pm_o, pp_o, pv_o, str_uusi As String
        Dim temp As String = ""

        Dim tap As String = txtLahdeAineisto.Text
        taulu = tap.Split(vbLf)
        i = 0
        Do While Len(taulu(i)) < 6
            i = i + 1
        Loop
        Do While i + 4 <= UBound(taulu)
            apu = i + 3
            pm_o = taulu(apu) & "      "
            Do While apu < UBound(taulu) And (pm_o.Substring(2, 1) <> "." Or pm_o.Substring(5, 1) <> ".")
                apu += 1
                pm_o = taulu(apu) & "      "
            Loop

            rnro = apu - i

            If i >= taulu.Length() - 1 Then Exit Sub

            pm = ilmanRivinvaihtoja(taulu(i))
            pv = ""
            pp_o = ""

            Select Case rnro
                ' Cases 4 and 6 read pv and pp at offsets 2 and 3, while case 5 reads them one
                ' line higher.
                Case 4
                    pv = ilmanRivinvaihtoja(taulu(i + 2))
                    pp = ilmanRivinvaihtoja(taulu(i + 3))

                Case 5
                    pv = ilmanRivinvaihtoja(taulu(i + 1))
                    pp = ilmanRivinvaihtoja(taulu(i + 2))

                Case 6
                    pv = ilmanRivinvaihtoja(taulu(i + 2))
                    pp = ilmanRivinvaihtoja(taulu(i + 3))

                Case 7
                    pv = ilmanRivinvaihtoja(taulu(i + 2))
                    pp = ilmanRivinvaihtoja(taulu(i + 4))

                Case 8
                    If taulu(i + 6).Contains(",") Then
                        pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                        pv = ilmanRivinvaihtoja(taulu(i + 5))
                        pp = ilmanRivinvaihtoja(taulu(i + 6))
                    Else
                        pp_o = ""
                        pv = ilmanRivinvaihtoja(taulu(i + 3))
                        pp = ilmanRivinvaihtoja(taulu(i + 4))
                    End If

                Case 9
                    str_uusi = taulu(i + 7) & "       "

                    If str_uusi.Substring(2, 1) = "." And str_uusi.Substring(5, 1) = "." Then
                        pv = ilmanRivinvaihtoja(taulu(i + 3))
                        pp = ilmanRivinvaihtoja(taulu(i + 4))
                    Else
                        pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                        pv = ilmanRivinvaihtoja(taulu(i + 5))
                        pp = ilmanRivinvaihtoja(taulu(i + 6))
                    End If

                Case 10
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 6))

                Case 11
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 8))

                Case 12
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 9))

                Case 13
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 8))

                Case 14
                    pp_o = ilmanEtunollia(ilmanRivinvaihtoja(taulu(i + 3)))
                    pv = ilmanRivinvaihtoja(taulu(i + 5))
                    pp = ilmanRivinvaihtoja(taulu(i + 11))


                ' A three-line block has no fourth-last line, and line i + 5 lies beyond it. The
                ' date line taken as the amount has no comma, so the comma search below finds the
                ' amount and the payee.
                Case Else
                    If rnro > 3 Then pv = ilmanRivinvaihtoja(taulu(i + 5))
                    If rnro > 3 Then pp_o = ilmanRivinvaihtoja(taulu(i + rnro - 4))
                    pp = ilmanRivinvaihtoja(taulu(i + rnro - 3))
            End Select

            ' With rnro = 3 and apu = 4, the scan would read index i - 1, which is why three-line
            ' blocks are excluded here.
            If pp_o.Trim = "" And rnro > 3 Then
                apu = 4
                Do While rnro - apu > 5 And ilmanRivinvaihtoja(taulu(i + rnro - apu)).Trim = ""
                    apu += 1
                Loop
                pp_o = ilmanRivinvaihtoja(taulu(i + rnro - apu))
                If pp_o.Trim = pv.Trim Then pp_o = ""
            End If

            pp = pp.Trim
            If ((Not pp.Contains(","))) Then
                apu = i
                For apu2 = i To i + rnro - 1
                    If taulu(apu).Contains(",") Then
                        pp = ilmanRivinvaihtoja(taulu(apu))
                        For apu3 = apu To i Step -1
                            If Trim(ilmanRivinvaihtoja(taulu(apu3))) <> "" Then
                                pv = ilmanRivinvaihtoja(taulu(apu - 1))
                                Exit For
                            End If
                        Next
                        pp_o = ""
                        Exit For
                    End If

                    apu += 1
                Next
            End If

            ' tarkistetaan tapahtuman merkki
            lause = ""
            apu = 0
            Dim merkki As Boolean
            merkki = False
            Do While apu < pp.Length
                Dim A As String = pp.Substring(apu, 1)

                Select Case A
                    Case ","
                        merkki = True
                        lause = lause & A
                    Case " "
                        If merkki = True Then
                            Exit Do
                        Else
                            lause = lause
                        End If
                    Case "0", "-", "+"
                        lause = lause & A
                    Case Else
                        If Val(A) <> 0 Then
                            lause = lause & A
                        End If
                End Select
                apu = apu + 1

            Loop

            pp = lause

            If pp.Contains("-") Then
                tilino2 = txtTili.Text
                tilino1 = "????"
            Else
                tilino1 = txtTili.Text
                tilino2 = "????"
            End If

            pp = fe_KorvaaMerkki(pp, "-", "")
            pp = pp.Trim
            grd.Rows.Add(txtTosno.Text, pm, txtLaji.Text, txtKustP.Text, txtLsno.Text, pv, pp_o, tilino1, tilino2, pp)
            i = i + rnro
        Loop
    End Sub

    ''' <summary>
    ''' Reads blocks from the last line upward, taking the amount from the block's bottom line and
    ''' the other fields from lines counted off the boundary line apu.
    ''' </summary>
    Public Sub tulk_op_hlo_tapmaal()
        Dim tilino1, tilino2 As String
        Dim lause, lause_o, pm_o, pv_o, pp_o As String
        Dim taulu() As String
        Dim i, rnro, apu, apu2 As Integer

        Dim pm, pv, pp As String

        Dim apu_ As String = ""

        Dim tap As String = txtLahdeAineisto.Text
        taulu = tap.Split(vbLf)
        i = UBound(taulu)
        ' Trailing short lines are skipped, including the empty piece that Split leaves after a
        ' final line feed.
        Do While Len(taulu(i)) < 6
            i = i - 1
        Loop
        Do While i > 4
            apu = i
            pp_o = taulu(apu) & "      "
            ' Scanning continues only while both index 2 and index 5 lack a period, so a single
            ' period is enough to stop it.
            Do While apu > 0 And pp_o.Substring(2, 1) <> "." And pp_o.Substring(5, 1) <> "."
                apu = apu - 1
                pp_o = taulu(apu) & "      "
            Loop

            rnro = i - apu + 2
            If i < rnro - 1 Then Exit Sub

            lause = taulu(i)
            If Len(lause) >= 3 Then
                apu_ = ""
                lause_o = lause.Trim
                ' Reads the trimmed line from its right end. It keeps digits, commas and minus
                ' signs, skips spaces, periods and plus signs, and stops at any other character.
                ' Example: "Text 1.234,56-" gives "1234,56-". A line under three characters leaves
                ' apu_ as the previous block set it.
                For apu = lause_o.Length - 1 To 0 Step -1
                    Dim A As String = lause_o.Substring(apu, 1)
                    If Val(A) <> 0 Or A = "0" Or A = "," Or A = "-" Then
                        apu_ = A & apu_
                    ElseIf A = " " Or A = "." Or A = "+" Then
                        apu_ = apu_
                    Else
                        Exit For
                    End If
                Next
                apu_ = apu_.Trim
            End If

            If rnro = 5 Then
                i = i - 1
            Else
                i = i - (2 + rnro - 7)
            End If

            pp = taulu(i)
            If rnro = 5 Then
                i = i - 1
            Else
                i = i - 2
            End If

            pp = taulu(i)
            pv_o = taulu(i + 1)

            i = i - 2
            ' The line above the boundary line is the date, completed with txtVuosi.Text.
            pm = taulu(i) & txtVuosi.Text

            If apu_.Contains("-") Then
                tilino2 = txtTili.Text
                tilino1 = "????"
            Else
                tilino1 = txtTili.Text
                tilino2 = "????"
            End If
            ' apu_ goes through fe_KorvaaMerkki for "-" and for "." only after its sign has chosen
            ' the account column.
            apu_ = fe_KorvaaMerkki(apu_, "-", "")
            apu_ = fe_KorvaaMerkki(apu_, ".", "")
            apu_ = apu_.Trim

            ' pp and pv_o fill the columns that the Danske methods use for pv and pp_o.
            grd.Rows.Add(txtTosno.Text, pm, txtLaji.Text, txtKustP.Text, txtLsno.Text, pp, pv_o, tilino1, tilino2, apu_)

            ' i moves to apu - 2, the line above the date, which becomes the bottom line of the
            ' next block.
            i = i - 1
        Loop

    End Sub

    ''' <summary>
    ''' Reads blocks bottom-up like tulk_op_hlo_tapmaal, with a stricter boundary test and the text
    ''' lines one line lower.
    ''' </summary>
    Public Sub tulk_op_yr_tapmaal_selain_3()
        Dim tilino1, tilino2 As String
        Dim lause, lause_o, pm_o, pv_o, pp_o As String
        Dim taulu() As String
        Dim i, rnro, apu, apu2 As Integer

        Dim pm, pv, pp As String


        Dim apu_ As String = ""

        Dim tap As String = txtLahdeAineisto.Text
        taulu = tap.Split(vbLf)
        i = UBound(taulu)
        Do While Len(taulu(i)) < 6
            i = i - 1
        Loop
        Do While i > 4
            apu = i
            pp_o = taulu(apu) & "      "
            ' The boundary line must also start with a nonzero number, since Val reads a leading
            ' numeric prefix. A line with a period at index 2 but text at its start keeps the scan
            ' going.
            Do While apu > 0 And ((pp_o.Substring(2, 1) <> "." And pp_o.Substring(5, 1) <> ".") Or Val(pp_o) = 0)
                apu = apu - 1
                pp_o = taulu(apu) & "      "
            Loop

            rnro = i - apu + 2
            If i < rnro - 1 Then Exit Sub

            lause = taulu(i)
            ' When the bottom line is blank, the amount is taken from two lines higher.
            If lause.Trim = "" Then lause = taulu(i - 2)
            If Len(lause) >= 3 Then
                apu_ = ""
                lause_o = lause.Trim
                For apu = lause_o.Length - 1 To 0 Step -1
                    Dim A As String = lause_o.Substring(apu, 1)
                    If Val(A) <> 0 Or A = "0" Or A = "," Or A = "-" Then
                        apu_ = A & apu_
                    ElseIf A = " " Or A = "." Or A = "+" Then
                        apu_ = apu_
                    Else
                        Exit For
                    End If
                Next
                apu_ = apu_.Trim
            End If

            If rnro = 5 Then
                i = i - 1
            Else
                i = i - (2 + rnro - 7)
            End If

            pp = taulu(i)
            If rnro = 5 Then
                i = i - 1
            Else
                i = i - 2
            End If

            ' At this point i is apu + 1, so pp is line apu + 2 and pv_o is line apu + 3, while pm
            ' is still read at apu - 1.
            pp = taulu(i + 1)
            pv_o = taulu(i + 2)

            i = i - 2
            pm = taulu(i) & txtVuosi.Text

            If apu_.Contains("-") Then
                tilino2 = txtTili.Text
                tilino1 = "????"
            Else
                tilino1 = txtTili.Text
                tilino2 = "????"
            End If
            apu_ = fe_KorvaaMerkki(apu_, "-", "")
            apu_ = fe_KorvaaMerkki(apu_, ".", "")
            apu_ = apu_.Trim

            grd.Rows.Add(txtTosno.Text, pm, txtLaji.Text, txtKustP.Text, txtLsno.Text, pp, pv_o, tilino1, tilino2, apu_)

            i = i - 1
        Loop

    End Sub


End Class
