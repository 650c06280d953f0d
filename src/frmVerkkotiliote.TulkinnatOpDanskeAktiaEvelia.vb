' Turns text pasted into txtLahdeAineisto into rows of the grid grd, with one method for each
' source layout. Each method splits the text on line feeds and finds where entries begin, either
' from a dot at index 2 or 5 or from a line starting with two numeric four-character groups. From
' each entry it cuts a date, text fields and an amount. The account in txtTili,
' txtMyyntisaamistili or txtOstovelkatili goes on the debit or credit side by the amount's sign,
' with "????" left on the other side for the user to fill. The form fields txtTosno, txtLaji,
' txtKustP, txtLsno and txtVuosi supply the shared columns. The two Evelia parsers also set
' gTulkinnanTyyppi.
Imports System.Data.OleDb
Imports System.Environment
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the text from the bottom up. Each entry is found by walking upward from its last line
    ''' to a line with a dot at index 2 or 5, and the entry's length in lines decides which lines
    ''' hold the two text fields and the amount. Rows therefore land in the grid in reverse text
    ''' order.
    ''' </summary>
    Public Sub tulk_op_yr_tapmaal_selain_2()

        Dim pvm As String
        Dim rr As Integer
        Dim mr As Integer
        Dim SiirtoS As String
        Dim SiirtoD As String
        Dim erittely As String = ""

        Dim teksti As String

        teksti = Me.txtLahdeAineisto.Text

        Dim rivit() As String
        rivit = teksti.Split(Chr(10))
        mr = UBound(rivit)

        ' Trailing lines shorter than three characters, such as empty lines or a lone carriage
        ' return, are skipped so the last entry ends on real text.
        While rivit(mr).Length < 3
            mr = mr - 1
        End While

        ' The loop ends once mr is 13 or less, so nothing in the top 14 lines is read as an entry.
        While mr > 13

            'etsitään ennen
            rr = mr
            ' The six padding spaces let Substring(5,1) run on short lines. Because the condition
            ' uses And, the walk stops at the first line upward where either index 2 or index 5 is
            ' a dot.
            Dim aika As String = rivit(rr) & "      "
            While aika.Substring(2, 1) <> "." And aika.Substring(5, 1) <> "."
                rr = rr - 1
                aika = rivit(rr) & "      "
            End While

            ' The entry spans from one line above the dotted line down to mr. For example, mr 40
            ' and rr 28 give MaxRivir 14 and ealku 27.
            Dim MaxRivir As Integer = mr - rr + 2
            ' This test is the same as ealku being negative, which would index before the first
            ' line.
            If mr < MaxRivir - 1 Then Exit Sub

            Dim ealku As Integer = mr - MaxRivir + 1 'erittelyn ensimmäisen rivin numero

            ' The entry's first line, trimmed and with the txtVuosi year appended, becomes the
            ' date.
            pvm = rivit(ealku).Trim & Me.txtVuosi.Text

            If MaxRivir = 14 Then
                SiirtoD = rivit(ealku + 3)
                SiirtoS = rivit(ealku + 4)
                erittely = rivit(ealku + MaxRivir - 3).Trim
            ElseIf MaxRivir = 15 Then
                SiirtoD = rivit(ealku + 6)
                SiirtoS = rivit(ealku + 4)
                erittely = rivit(ealku + MaxRivir - 3).Trim
            Else
                SiirtoD = rivit(ealku + 3)
                SiirtoS = rivit(ealku + 6)
                erittely = ""
                erittely = rivit(ealku + MaxRivir - 1).Trim
                If erittely.Trim = "" Then erittely = rivit(ealku + MaxRivir - 3).Trim
            End If

            Dim TiliD As String
            Dim TiliS As String

            ' A minus sign makes the amount a credit to txtTili and removes the sign; otherwise it
            ' is a debit and any "+" is removed.
            If erittely.Contains("-") Then
                TiliD = "????"
                TiliS = Me.txtTili.Text
                erittely = erittely.Replace("-", "").Trim
            Else
                TiliD = Me.txtTili.Text
                TiliS = "????"
                erittely = erittely.Replace("+", "").Trim
            End If

            grd.Rows.Add(Me.txtTosno.Text, pvm, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, SiirtoD, SiirtoS, TiliD, TiliS, erittely)

            ' The next pass starts at rr − 2, the line just above ealku, which is the previous
            ' entry's last line.
            mr = mr - MaxRivir

        End While

    End Sub

    ''' <summary>
    ''' Reads top-down. Each entry starts at its date line and ends just before the next line with a
    ''' dot at index 2 or 5.
    ''' </summary>
    Public Sub tulk_danske_busi_tapmaal()

        Dim pvm As String
        Dim rr As Integer
        Dim mr As Integer
        Dim SiirtoS As String
        Dim SiirtoD As String
        Dim erittely As String = ""

        Dim teksti As String

        ' Two extra line feeds give the last entry blank lines to end against, so its look-ahead
        ' indexes stay in range.
        teksti = Me.txtLahdeAineisto.Text & vbLf & vbLf

        Dim rivit() As String
        rivit = teksti.Split(Chr(10))
        mr = 0

        While rivit(mr).Trim.Length < 3
            mr = mr + 1
        End While

        Dim indeksi As Integer
        While mr <= UBound(rivit)
            'etsitään seuraavan rivin pvm
            indeksi = mr
            indeksi = indeksi + 2
            If indeksi > UBound(rivit) Then Exit Sub
            Dim aika As String = rivit(indeksi) & "      "
            Do While indeksi <= UBound(rivit) And aika.Substring(2, 1) <> "." And aika.Substring(5, 1) <> "."
                aika = rivit(indeksi) & "      "
                indeksi = indeksi + 1
            Loop

            Dim MaxRiviN As Integer = indeksi - mr

            If mr + MaxRiviN - 3 > UBound(rivit) Then Exit Sub
            If mr + 2 > UBound(rivit) Then Exit Sub

            rr = mr
            ' The date line is followed by SiirtoD and then SiirtoS.
            pvm = rivit(rr).Trim
            SiirtoS = rivit(rr + 2)

            SiirtoD = rivit(rr + 1)
            erittely = rivit(rr + MaxRiviN - 3)

            If rivit(rr + MaxRiviN - 2).Length < 4 Then erittely = rivit(rr + MaxRiviN - 4)

            ' Only the text before the first tab is kept as the amount.
            Dim arvo() As String = erittely.Split(Chr(9))
            erittely = arvo(0).Trim

            Dim TiliD As String
            Dim TiliS As String

            ' Only the minus case strips a sign; the positive branch keeps the amount text as
            ' read.
            If erittely.Contains("-") Then
                TiliD = "????"
                TiliS = Me.txtTili.Text
                erittely = erittely.Replace("-", "").Trim
            Else
                TiliS = "????"
                TiliD = Me.txtTili.Text
            End If

            ' SiirtoS goes into the sixth column, where the first parser puts SiirtoD.
            grd.Rows.Add(Me.txtTosno.Text, pvm, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, SiirtoS, SiirtoD, TiliD, TiliS, erittely)

            ' This equals k, the next entry's date line.
            mr = mr + MaxRiviN - 1

        End While

    End Sub

    ''' <summary>
    ''' Each entry line starts with two numeric four-character groups separated by a space. The
    ''' date, side, amount and description are all cut from that one line, and the lines below
    ''' supply the message.
    ''' </summary>
    Public Sub tulk_aktia_yr_tiliote_txt()

        Dim pvm As String
        Dim mr As Integer
        Dim SiirtoD As String
        Dim SiirtoS As String
        Dim erittely As String
        Dim erittely2 As String
        Dim viesti As String

        Dim arvo As String

        Dim teksti As String

        teksti = Me.txtLahdeAineisto.Text

        Dim rivit() As String
        rivit = teksti.Split(Chr(10))
        mr = 0
        Dim indeksi As Integer
        Dim nn As Integer

        Do While mr < UBound(rivit) - 1

            Dim rivi20 As String = rivit(mr) & "          "
            ' Skips ahead to a line whose characters 0–3 and 5–8 have a non-zero Val and whose
            ' index 4 is a space. The ten padding spaces keep these Substrings in range.
            While mr < UBound(rivit) And (Val(rivi20.Substring(0, 4)) = 0 Or Val(rivi20.Substring(5, 4)) = 0 Or rivi20.Substring(4, 1) <> " ")
                mr = mr + 1
                rivi20 = rivit(mr) & "          "
            End While

            ' Reaching the last line ends the parse, so an entry on the final line is never read.
            If mr >= UBound(rivit) Then
                Exit Sub
            End If

            ' The first group is read as day and month, so "0103" becomes "01.03." followed by
            ' txtVuosi.
            pvm = rivi20.Substring(0, 2) & "." & rivi20.Substring(2, 2) & "." & Me.txtVuosi.Text

            SiirtoD = "????"
            SiirtoS = "????"
            ' indeksi stays -1 when the line has no dot, and then both accounts stay "????".
            indeksi = -1
            If rivi20.Contains(".") Then
                indeksi = fe_cposr(rivi20, ".")
                indeksi = indeksi - 1
                arvo = rivi20.Substring(indeksi + 1, 1)
                ' If the character at that index is not a digit, the search repeats on the part of
                ' the line before it.
                If arvo <> "0" And Val(arvo) = 0 Then
                    indeksi = fe_cposr(rivi20.Substring(0, indeksi), ".") - 1
                End If
            End If

            If indeksi > 0 Then

                ' The character at indeksi + 4 decides the side: "+" debits txtTili, and anything
                ' else credits it.
                If rivi20.Substring(indeksi + 4, 1) = "+" Then
                    SiirtoD = Me.txtTili.Text
                    SiirtoS = "????"
                Else
                    SiirtoS = Me.txtTili.Text
                    SiirtoD = "????"
                End If

            End If

            ' kaikki ends just after the amount and is scanned backwards. Digits and "-" are kept,
            ' "." becomes the decimal comma and "+" is dropped. A space is crossed only while the
            ' collected length is a multiple of three, and any other character stops the scan. For
            ' example, "…  1 234.56" yields ",56", then "234,56" (6 characters, so the space is
            ' crossed), then "1234,56", and the next space stops the scan at length 7.
            Dim kaikki = rivi20.Substring(0, indeksi + 3).Trim
            erittely2 = ""
            For nn = kaikki.Length - 1 To 0 Step -1
                Dim merkki As String = kaikki.Substring(nn, 1)
                If Val(merkki) <> 0 Or merkki = "0" Or merkki = "-" Then
                    erittely2 = merkki & erittely2
                Else
                    If merkki = "." Then
                        erittely2 = "," & erittely2
                    ElseIf merkki = " " Then
                        If erittely2.Length Mod 3 = 0 Then
                            erittely2 = "" & erittely2
                        Else
                            Exit For
                        End If
                    Else
                        If merkki = " " Or merkki = "+" Then
                            erittely2 = "" & erittely2
                        Else
                            Exit For
                        End If
                    End If
                End If
            Next
            erittely2 = erittely2.Trim
            ' A leading minus is dropped only when more than three characters were collected.
            If Len(erittely2) > 3 Then
                If erittely2.Substring(0, 1) = "-" Then
                    erittely2 = erittely2.Substring(1, Len(erittely2) - 1)
                End If
            End If
            ' The description runs from index 10, past the two numeric groups, through index nn,
            ' where the amount scan stopped.
            erittely = kaikki.Substring(10, nn - 9)
            erittely = erittely.Trim()

            ' If the next line is "Girering", the message is the line five below, untrimmed. If it
            ' is "Serviceavgift", the message is the trimmed line three below. A "VIITE =" line
            ' two below overrides both, and its eight-character prefix is then removed.
            viesti = rivit(mr + 1).Trim
            If rivit(mr + 1).Trim = "Girering" Then viesti = rivit(mr + 5)
            If viesti = "Serviceavgift" Then
                viesti = rivit(mr + 3).Trim
            End If

            If Len(rivit(mr + 2)) > 8 Then
                If rivit(mr + 2).Substring(0, 7) = "VIITE =" Then
                    viesti = rivit(mr + 2)
                End If
            End If

            If viesti.Length > 7 Then
                If viesti.Substring(0, 7) = "VIITE =" Then
                    viesti = viesti.Substring(8, viesti.Length - 8)
                End If
            End If

            grd.Rows.Add(Me.txtTosno.Text, pvm, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, erittely, viesti, SiirtoD, SiirtoS, erittely2)
            ' Stepping one line lets the skip loop search for the next entry starting from the
            ' message line.
            mr = mr + 1

        Loop

    End Sub
    ''' <summary>
    ''' Reads spreadsheet rows from the last one up to row 1, so row 0 is never read and rows are
    ''' entered in reverse order.
    ''' </summary>
    Public Sub tulk_FloMembers_Ledgersummary_Excel()

        Dim pvm As String
        Dim arvo As String
        Dim TiliD As String
        Dim TiliS As String

        Dim teksti As String
        teksti = Me.txtLahdeAineisto.Text
        ' Carriage returns become line feeds, and one Replace pass collapses each pair, so CRLF
        ' line ends give single breaks.
        teksti = teksti.Replace(Chr(13), Chr(10))
        teksti = teksti.Replace(Chr(10) & Chr(10), Chr(10))  'rivien välistä pois
        teksti = teksti.Replace(Chr(9), ";")  'erotin ; 

        Dim rivit() As String
        rivit = teksti.Split(Chr(10))
        Dim i As Integer = UBound(rivit)

        While i >= 1
            Dim rivi2 As String = rivit(i)
            Dim osat() As String = rivi2.Split(";")
            ' Only rows whose first field is longer than nine characters are read. That field is
            ' taken as yyyy-mm-dd and rewritten as dd.mm.yyyy.
            If Len(osat(0)) > 9 Then

                Dim varmenne As String = ""

                pvm = osat(0).Substring(8, 2) & "." & osat(0).Substring(5, 2) & "." & osat(0).Substring(0, 4)

                Dim laji As String = ""
                Dim kustp As String = ""
                Dim lsno As String = ""

                ' Such rows need at least 12 fields, because index 11 is read below.
                Dim erittely As String = osat(2) & " " & osat(3) 'toiseleimin&vastpuol

                Dim InvoiceNo As String = osat(1)
                ' Field 11 replaces field 1 as the value for the seventh column.
                InvoiceNo = osat(11)  'invoice_no tilille

                TiliS = "????"
                ' Every row is debited to txtTili with the credit left "????". The amount comes
                ' from field 10, passed through Summana.
                TiliD = Me.txtTili.Text
                arvo = osat(10)
                arvo = Summana(arvo)
                grd.Rows.Add(Me.txtTosno.Text, pvm, laji, kustp, lsno, erittely, InvoiceNo, TiliD, TiliS, arvo)
            End If
            i = i - 1
        End While


    End Sub
    ''' <summary>
    ''' Works in two passes. The first rewrites rivit in place so each entry sits on one line
    ''' holding a "€", with its continuation text on the line below, and blanks other long lines.
    ''' The second reads those entries.
    ''' </summary>
    Public Sub tulk_eveliapdfmyyntipvk()

        Dim pvm As String
        Dim SiirtoD As String
        Dim SiirtoS As String
        Dim arvo As String
        Dim erittely As String = ""

        Dim erittelyKohta As Integer

        Dim teksti As String
        teksti = Me.txtLahdeAineisto.Text

        Dim rivit() As String
        rivit = teksti.Split(Chr(10))
        Dim i As Integer = 0
        ' The purchase parser sets "osto" here instead.
        gTulkinnanTyyppi = "myynti"
        While i < UBound(rivit) - 1
            'tulostumisessa voi olla erillinen rivi , jatkuu riseinerillä 
            If Len(rivit(i)) > 16 Then
                ' An entry line has a four-character code, a space, a ten-character date and a
                ' space at index 15.
                If rivit(i).Substring(4, 1) = " " And rivit(i).Substring(15, 1) = " " Then
                    ' Entries whose three euro amounts are all 0.00 are blanked and never entered.
                    If InStr(rivit(i), " 0.00€ 0.00€ 0.00€") > 0 Then
                        rivit(i) = ""
                    Else

                        'eventuaalinen erittelykin luetaan
                        While InStr(rivit(i), "€") = 0
                            rivit(i + 1) = rivit(i).Trim & " " & rivit(i + 1).Trim
                            rivit(i) = ""
                            i = i + 1
                        End While

                        i = i + 1  ' seuraavaan riviin

                        ' If the line below the entry has no "€", it collects the following lines
                        ' up to one that has a "€". That line is also appended and then blanked.
                        If InStr(rivit(i), "€") = 0 Then
                            'erittely jatkuu
                            erittelyKohta = i
                            i = i + 1
                            Do While i < UBound(rivit)
                                rivit(erittelyKohta) = rivit(erittelyKohta).Trim & " " & rivit(i).Trim
                                If InStr(rivit(i), "€") > 0 Then
                                    rivit(i) = ""
                                    Exit Do
                                Else
                                    rivit(i) = ""
                                    i = i + 1
                                End If
                            Loop
                        Else

                        End If
                    End If


                Else

                    ' Long lines that do not match the entry layout are blanked so the second pass
                    ' ignores them.
                    rivit(i) = ""
                End If
            End If
            i = i + 1
            If i >= UBound(rivit) Then Exit While
        End While

        i = 0
        While i < UBound(rivit)

            If Len(rivit(i)) > 11 Then
                ' Reading stops at the "Tilierittely" or "Veroerittely" section.
                If (rivit(i).Substring(0, 12) = "Tilierittely" Or rivit(i).Substring(0, 12) = "Veroerittely") Then
                    Exit While
                End If
            End If
            If Len(rivit(i)) > 16 Then
                If rivit(i).Substring(4, 1) = " " And rivit(i).Substring(15, 1) = " " Then

                    ' The four-character code fills the first grid column in place of txtTosno.
                    Dim laji As String = rivit(i).Substring(0, 4)
                    pvm = rivit(i).Substring(5, 10)

                    Dim kokoLaji As String

                    ' The text from index 21 is cut at each "€" position fe_cposr returns, up to
                    ' three times, dropping four characters before it each time. It is then cut at
                    ' the position returned for a space.
                    arvo = rivit(i).Substring(21).Trim

                    If fe_cposr(arvo, "€") > 0 Then
                        arvo = arvo.Substring(0, fe_cposr(arvo, "€") - 4)
                        If fe_cposr(arvo, "€") > 0 Then
                            arvo = arvo.Substring(0, fe_cposr(arvo, "€") - 4)
                            If fe_cposr(arvo, "€") > 0 Then
                                arvo = arvo.Substring(0, fe_cposr(arvo, "€") - 4)
                            End If
                        End If
                        arvo = arvo.Substring(0, fe_cposr(arvo, " ") - 1).Trim
                    End If
                    arvo.Trim()

                    Dim alv As String = rivit(i).Substring(16, 4).Trim
                    ' The description is the trimmed line after the position fe_cposr returns for
                    ' a space, minus its final character.
                    erittely = rivit(i).Trim
                    erittelyKohta = fe_cposr(erittely, " ")

                    erittely = erittely.Substring(erittelyKohta)
                    erittely = erittely.Substring(0, Len(erittely) - 1)

                    SiirtoD = Me.txtMyyntisaamistili.Text
                    ' The credit account is the first four characters of the line after the entry,
                    ' and that line is then skipped.
                    SiirtoS = rivit(i + 1).Substring(0, 4)

                    grd.Rows.Add(laji, pvm, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, arvo, alv, SiirtoD, SiirtoS, erittely)
                    i = i + 1 'lisäksi viearivi
                End If
            End If

            i = i + 1
        End While

    End Sub
    ''' <summary>
    ''' Finds entries the same way as the Aktia parser and collects the amount by the same backward
    ''' scan, siding it against txtOstovelkatili.
    ''' </summary>
    Public Sub tulk_eveliapdfostopvk()

        Dim pvm As String
        Dim SiirtoD As String
        Dim SiirtoS As String
        Dim arvo As String
        Dim erittely As String
        Dim viesti As String

        Dim teksti As String
        teksti = Me.txtLahdeAineisto.Text

        Dim rivit() As String
        rivit = teksti.Split(Chr(10))
        Dim i As Integer = 0
        gTulkinnanTyyppi = "osto"
        While i < UBound(rivit) - 1

            'erittelyrivin likettä on yleensä kaksi välilyöntiä

            Dim rivi20 As String = rivit(i) & "          "
            While i < UBound(rivit) And (Val(rivi20.Substring(0, 4)) = 0 Or Val(rivi20.Substring(5, 4)) = 0 Or rivi20.Substring(4, 1) <> " ")
                i = i + 1
                rivi20 = rivit(i) & "          "
            End While

            If i >= UBound(rivit) Then
                Exit Sub
            End If

            ' The date is taken as-is from characters 5–14.
            pvm = rivi20.Substring(5, 10)
            SiirtoD = "????"
            SiirtoS = "????"
            Dim indeksi As Integer = -1

            If rivi20.Contains(".") Then
                indeksi = fe_cposr(rivi20, ".")
                indeksi = indeksi - 1
                arvo = rivi20.Substring(indeksi + 1, 1)
                If arvo <> "0" And Val(arvo) = 0 Then
                    ' Unlike the Aktia parser, this repeated search does not subtract one.
                    indeksi = fe_cposr(rivi20.Substring(0, indeksi), ".")
                End If
            End If

            If indeksi > 0 Then

                If rivi20.Substring(indeksi + 4, 1) = "+" Then
                    SiirtoD = Me.txtOstovelkatili.Text
                    SiirtoS = "????"
                Else
                    SiirtoS = Me.txtOstovelkatili.Text
                    SiirtoD = "????"
                End If

            End If

            ' The backward amount scan is the same as in the Aktia parser, with the same rules for
            ' spaces, signs and the decimal comma.
            Dim kaikki = rivi20.Substring(0, indeksi + 3).Trim
            Dim erittely2 As String = ""
            For nn As Integer = kaikki.Length - 1 To 0 Step -1
                Dim merkki As String = kaikki.Substring(nn, 1)
                If Val(merkki) <> 0 Or merkki = "0" Or merkki = "-" Then
                    erittely2 = merkki & erittely2
                Else
                    If merkki = "." Then
                        erittely2 = "," & erittely2
                    ElseIf merkki = " " Then
                        If erittely2.Length Mod 3 = 0 Then
                            erittely2 = "" & erittely2
                        Else
                            Exit For
                        End If
                    Else
                        If merkki = " " Or merkki = "+" Then
                            erittely2 = "" & erittely2
                        Else
                            Exit For
                        End If
                    End If
                End If
            Next
            erittely2 = erittely2.Trim
            If Len(erittely2) > 3 Then
                If erittely2.Substring(0, 1) = "-" Then
                    erittely2 = erittely2.Substring(1, Len(erittely2) - 1)
                End If
            End If

            ' The description starts at index 16 and is cut at up to three "€" positions, the same
            ' way the sales parser cuts its amount.
            erittely = rivit(i).Substring(16)
            If fe_cposr(erittely, "€") > 0 Then
                erittely = erittely.Substring(0, fe_cposr(erittely, "€") - 4)
                If fe_cposr(erittely, "€") > 0 Then
                    erittely = erittely.Substring(0, fe_cposr(erittely, "€") - 4)
                    If fe_cposr(erittely, "€") > 0 Then
                        erittely = erittely.Substring(0, fe_cposr(erittely, "€") - 4)
                    End If
                End If
                erittely = erittely.Substring(0, fe_cposr(erittely, " ") - 1).Trim
            End If
            erittely = erittely.Trim()

            ' The four-character code fills the first column and is also written to debug output.
            Dim InvoiceNo As String = rivit(i).Substring(0, 4)

            Debug.Print(InvoiceNo)

            grd.Rows.Add(InvoiceNo, pvm, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, erittely, viesti, SiirtoD, SiirtoS, erittely2)
            i = i + 1
        End While
    End Sub

    ''' <summary>
    ''' Finds and sides entries like the Aktia parser against txtTili, but builds the amount from
    ''' space-separated tokens at the end of the line.
    ''' </summary>
    Public Sub tulk_hand_hlo_pdf_verkkotiliote_maal()

        Dim pvm As String
        Dim mr As Integer
        Dim arvo As String
        Dim SiirtoS As String
        Dim SiirtoD As String
        Dim erittely As String = ""

        Dim teksti As String

        teksti = Me.txtLahdeAineisto.Text

        Dim rivit() As String
        rivit = teksti.Split(Chr(10))
        mr = 0
        Dim indeksi As Integer

        Do While mr < UBound(rivit) - 1

            Dim rivi20 As String = rivit(mr) & "          "
            While mr < UBound(rivit) And (Val(rivi20.Substring(0, 4)) = 0 Or Val(rivi20.Substring(5, 4)) = 0 Or rivi20.Substring(4, 1) <> " ")
                mr = mr + 1
                rivi20 = rivit(mr) & "          "
            End While

            If mr >= UBound(rivit) Then
                Exit Sub
            End If

            pvm = rivi20.Substring(0, 2) & "." & rivi20.Substring(2, 2) & "." & Me.txtVuosi.Text

            SiirtoD = "????"
            SiirtoS = "????"
            indeksi = -1
            If rivi20.Contains(".") Then
                indeksi = fe_cposr(rivi20, ".")
                indeksi = indeksi - 1
                arvo = rivi20.Substring(indeksi + 1, 1)
                If arvo <> "0" And Val(arvo) = 0 Then
                    indeksi = fe_cposr(rivi20.Substring(0, indeksi), ".")
                End If
            End If

            If indeksi > 0 Then

                If rivi20.Substring(indeksi + 4, 1) = "+" Then
                    SiirtoD = Me.txtTili.Text
                    SiirtoS = "????"
                Else
                    SiirtoS = Me.txtTili.Text
                    SiirtoD = "????"
                End If

            End If
            ' The last two tokens are always taken. Earlier tokens are prepended while each has at
            ' most six characters, vainNumerot returns it unchanged, and the token after it has
            ' length 6 or 3. Token 0 is never taken.
            Dim arvo2() As String = rivi20.Trim().Split(" ")
            Dim yy As Integer = UBound(arvo2)
            Dim kaikki As String
            kaikki = ""
            kaikki = arvo2(yy)

            yy = yy - 1
            kaikki = arvo2(yy) & kaikki
            yy = yy - 1
            While yy > 0 And arvo2(yy).Length <= 6 And (arvo2(yy + 1).Length = 6 Or arvo2(yy + 1).Length = 3) And vainNumerot(arvo2(yy)) = arvo2(yy)
                kaikki = arvo2(yy) & kaikki
                yy = yy - 1
            End While


            erittely = rivi20.Substring(0, indeksi + 3).Trim
            kaikki = kaikki.Trim()
            kaikki = kaikki.Replace("-", "")
            kaikki = kaikki.Replace("+", "")
            kaikki = kaikki.Replace(".", ",")
            'HUOM  uusi  eurojen positio v Alla 12->13 (2016)
            Dim kokorivi As String = kaikki & "          "
            ' When the joined text has commas at index 2 and 5, its first eight characters are
            ' dropped.
            If kokorivi.Substring(2, 1) = "," And kokorivi.Substring(5, 1) = "," Then kaikki = kaikki.Substring(8)

            erittely = erittely & "          "
            ' Drops the first ten characters, plus the padding, one character and the amount's
            ' length from the end. For example, a 40-character text with a 7-character amount pads
            ' to 50 and keeps 22 characters from index 10.
            erittely = erittely.Substring(10, erittely.Length - 10 - 10 - 1 - kaikki.Length).Trim

            ' The message is the next line, with any "VIITE =" prefix removed.
            Dim viesti As String = rivit(mr + 1)
            If viesti.Length > 7 Then
                If viesti.Substring(0, 7) = "VIITE =" Then
                    viesti = viesti.Substring(8, viesti.Length - 8)
                End If
            End If

            grd.Rows.Add(Me.txtTosno.Text, pvm, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, erittely, viesti, SiirtoD, SiirtoS, kaikki)
            mr = mr + 1

        Loop

    End Sub


End Class
