' Turns bank statement text pasted into txtLahdeAineisto into rows of the grd grid: one row per
' booked entry, plus one extra row for each transfer listed under a TILISIIRTO entry. Both parsers
' split the text into lines and walk them with an index that jumps to the next line holding a " J
' ", " A " or " K " marker. They read a dd.mm.yy date, a signed amount, an explanation and a
' message from fixed offsets and from the lines that follow. The century comes from txtVuosi and
' the own account from txtTili, while txtTosno, txtLaji, txtKustP and txtLsno are copied unchanged
' into every row. tulk_op_yr_tiliote_pdf_tyyppiD first drops page headers and, for tapa 2,
' non-entry sections; tulk_op_yr_tiliote_pdf_tyyppi5 parses the raw lines directly.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parses every line with no header filtering. An entry is a marked line whose text from column
    ''' 21 onward starts with a dd.mm.yy date and a space; each one gives a grid row, and a
    ''' TILISIIRTO entry adds one row per RAHAMÄÄRÄ: line below it.
    ''' </summary>
    Sub tulk_op_yr_tiliote_pdf_tyyppi5()

        ' Oma Säästöpankki
        '-----------------------------------------------------------------------------------------------------------
        ' Tositepäivä    Arvopäivä  Laji Kuitti/ Viitenumero /       Kirjausteksti tai maksajan nimi       Tilisiirto/        Tilisiirto/      Rahamäärä
        '                                        Tuentunnus /Laskun   Viesti                                Maksaja            Saaja             Euroa
        '                                        numero
        ' -----------------------------------------------------------------------------------------------------------

        Dim rchar As String = txtLahdeAineisto.Text
        ' Removing LF before splitting on CR makes CRLF and CR-only text split the same way; text
        ' with LF-only line ends stays a single element and the main loop never runs.
        rchar = rchar.Replace(vbLf, "")

        Dim t_rchar As String
        Dim Arvo As Long

        Dim Arr() As String
        Dim Arr2() As String
        Dim Arr3() As String
        Dim Row As Integer
        Dim Rivi As Integer
        Dim PrevRow As Long
        Dim TiliSaa As String

        Dim Tosite As String
        Dim Selite As String
        Dim Viesti As String
        Dim fs As String

        Dim hh1 As Integer
        Dim Kierr() As String
        Dim Kier_First As String
        Dim Kier_Alku As String
        Dim Kier_Last As String

        Dim KPos As Integer
        Dim vie As Integer

        Arr = rchar.Split(vbCr)

        Arvo = 0

        ' Arvo is the current line index; the loop stops before the last line because each entry
        ' also reads the lines after its dated line.
        Do While Arvo < UBound(Arr)
            Rivi = Arvo + 2
            If Rivi >= UBound(Arr) Then
                ' Too close to the end to search, so the block runs to the last line.
                Row = UBound(Arr) - Arvo + 1
            Else
                Kier_First = Arr(Rivi) & "      "
                Kier_Alku = Kier_First.Substring(0, 3)
                Kier_Last = Kier_First.Substring(Kier_Alku.Length, 3)
                Do While Rivi < UBound(Arr) And Arr(Rivi - 1).Contains(" J ") = False And Arr(Rivi - 1).Contains(" A ") = False And Arr(Rivi - 1).Contains(" K ") = False 'Jika useammalle riville yksi selit
                    Rivi = Rivi + 1
                    Kier_First = Arr(Rivi) & "      "
                    Kier_Alku = Kier_First.Substring(0, 3)
                    Kier_Last = Kier_First.Substring(Kier_Alku.Length, 3)
                Loop
                Row = Rivi - Arvo
                ' The marker search never tests the last line, so Row gets one more when the
                ' search stopped there.
                If Rivi = UBound(Arr) Then
                    Row = Row + 1
                End If
            End If

            ' Arvo now points at the line before Rivi, normally the marked line, which is read as
            ' the entry's dated line.
            Arvo = Rivi - 1
            '------------------------------------------------------------------------
            '----------------   tositePäivä  kirjausPäivä   ------------------------
            '------------------------------------------------------------------------
            t_rchar = Arr(Arvo)

            ' Lines of 36 characters or fewer are skipped; the date is expected to start after the
            ' first 20 characters.
            If t_rchar.Length > 35 Then

                t_rchar = t_rchar.Substring(20).Trim

                Tosite = t_rchar.Substring(0, 8)

                ' Accepts only dd.mm.yy followed by a space: for "03.07.2017" the eight characters
                ' are "03.07.20" and character 8 is "1", so the line jumps to NextRivi.
                If Tosite.Substring(2, 1) = "." And Tosite.Substring(5, 1) = "." Then
                    If Not t_rchar.Substring(8, 1) = " " Then GoTo NextRivi

                    ' Kierr(1) is the token right after the date when one space separates them; it
                    ' is the fallback explanation below.
                    Kierr = t_rchar.Split(" ")
                    ' Arvo moves to the line after the dated line; Arr(Arvo) is now read as the
                    ' explanation and Arr(Arvo + 1) onward as message candidates.
                    Arvo += 1
                    Arr2 = Arr(Arvo).Split(" ")

                    If Tosite.Substring(Tosite.Length - 3, 1) = "." Then
                        ' Inserts the century from the first two characters of txtVuosi.
                        ' "03.07.17" with txtVuosi "2017" becomes "03.07.2017". A blank or
                        ' one-character txtVuosi falls back to the century "20".
                        If Len(Trim(txtVuosi.Text)) < 2 Then
                            Tosite = Tosite.Substring(0, 6) + "20" + Tosite.Substring(6, 2)
                        Else
                            Tosite = Tosite.Substring(0, 6) + txtVuosi.Text.Substring(0, 2) + Tosite.Substring(6, 2)
                        End If

                        '------------------------------------------------------------------------
                        '-------------------    TiliNumerot        ------------------------------
                        '------------------------------------------------------------------------
                        KPos = fe_cposr(t_rchar, "+")

                        ' If fe_cposr gives 0 for "+", the minus sign is looked up instead; KPos
                        ' is used as a 1-based position, so fs runs from the sign to the end of
                        ' the trimmed line.
                        If KPos = 0 Then KPos = fe_cposr(t_rchar, "-")

                        ' If neither sign is found, fs keeps the amount of the previous entry.
                        If KPos > 0 Then fs = t_rchar.Substring(KPos - 1)

                        '------------------------------------------------------------------------
                        '---------------- Viestin teko Viite -----------------------------------
                        '------------------------------------------------------------------------

                        Viesti = ""
                        ' The first message candidate is two lines below the dated line. A leading
                        ' "viite" label loses its first seven characters, and the rest goes
                        ' through SisainenTrim.
                        Viesti = Arr(Arvo + 1)
                        ' S-Pankki Maksaja voi laittaa Viite nimi: () viesti:
                        If Viesti.ToLower.StartsWith("viite") Then Viesti = SisainenTrim(Viesti.Substring(7))

                        ' A second "viite" label starting at index 9 is cut as well, dropping the
                        ' first 16 characters.
                        If Viesti.Length > 16 Then
                            If Viesti.Substring(9).ToLower.StartsWith("viite") Then Viesti = SisainenTrim(Viesti.Substring(16))
                        End If

                        ' When vainNumerot returns something different from the text, the next
                        ' line is taken instead; a bare "viesti:" label there moves one more line
                        ' down.
                        If Viesti <> vainNumerot(Viesti) Then
                            Viesti = Arr(Arvo + 2)
                        End If

                        If Viesti.ToLower.Trim = "viesti:" Then Viesti = Arr(Arvo + 3)

                        '------------------------------------------------------------------------
                        Selite = Arr(Arvo)
                        ' Word 0 of the explanation line is dropped and the remaining words are
                        ' joined with single spaces. A slash in second-to-last place cuts the last
                        ' two characters, so "MAKSU /A" becomes "MAKSU".
                        Arr3 = Selite.Split(" ")

                        '--------- Selite -----------
                        Selite = ""
                        If UBound(Arr3) > 0 Then
                            For i2 As Integer = 1 To UBound(Arr3)
                                Selite = Selite & Arr3(i2) & " "
                            Next
                            Selite = Selite.Trim
                            If Selite.Length > 1 AndAlso Selite.Substring(Selite.Length - 2, 1) = "/" Then Selite = Selite.Substring(0, Selite.Length - 2).Trim
                        End If


                        ' Strips a leading dd.mm.yy date. For "03.07.17 VUOKRA", InStr gives 3 and
                        ' index 5 is a dot, so Substring(8) leaves "VUOKRA". With no dot InStr
                        ' gives 0, and a dot at index 2 then cuts five characters.
                        hh1 = InStr(Selite, ".")
                        If (Selite.Length > (hh1 + 5)) Then
                            If Selite.Substring(hh1 + 2, 1) = "." Then
                                Selite = Selite.Substring(hh1 + 5).Trim
                            End If
                        End If
                        If Selite.Trim = "" Then
                            Selite = Kierr(1)
                        End If

                        ' If there is still no message, a "Viesti:" line is looked for inside the
                        ' block, and every line after it up to Arvo + Row - 2 is joined with
                        ' spaces.
                        If Viesti = "" Then
                            vie = Arvo
                            Do While vie < Arvo + Row - 1 And Arr(vie).Contains("Viesti:") = False
                                vie += 1
                            Loop
                            If vie < Arvo + Row - 1 Then
                                For vie2 As Integer = vie - Arvo + 1 To Row - 2
                                    Viesti = Viesti & Arr(Arvo + vie2) & " "
                                Next
                                Viesti = Viesti.Trim
                            End If
                        End If

                        Dim TiliNro As String
                        ' A minus amount puts txtTili in the TiliSaa column, any other amount puts
                        ' it in TiliNro. The other account column gets "****" for TILISIIRTO and
                        ' "????" for anything else.
                        If fs.Contains("-") Then
                            TiliSaa = txtTili.Text
                            If Selite = "TILISIIRTO" Then
                                TiliNro = "****"
                            Else
                                TiliNro = "????"
                            End If
                        Else
                            TiliNro = txtTili.Text
                            If Selite = "TILISIIRTO" Then
                                TiliSaa = "****"
                            Else
                                TiliSaa = "????"
                            End If
                        End If


                        '----- Puhdistetaan Summattavasta -----
                        fs = fe_KorvaaMerkki(fs, " ", "")
                        ' Summana gets the amount with spaces and both signs removed, so after
                        ' this the direction is shown only by which account column holds txtTili.
                        fs = fe_KorvaaMerkki(fs, "-", "")
                        fs = fe_KorvaaMerkki(fs, "+", "")
                        fs = Summana(fs)

                        ' The message is cut to 30 characters, and any message containing SALDO in
                        ' any letter case is blanked.
                        If Viesti.Length > 30 Then Viesti = Viesti.Substring(0, 30)

                        If Viesti.ToUpper.Contains("SALDO") Then
                            Viesti = ""
                        End If
                        ' Ten columns: the four form fields, the date with century, explanation,
                        ' message, the two account columns and the amount.
                        grd.Rows.Add(txtTosno.Text, Tosite, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, Viesti, TiliNro, TiliSaa, fs)

                        '------------------------------------------------------------------------

                        If Selite = "TILISIIRTO" Then

                            ' Each RAHAMÄÄRÄ: line found before the block end Arvo + Row - 1
                            ' yields one extra row for the transfer it heads.
                            PrevRow = Arvo + 1
                            Do While PrevRow < (Arvo + Row - 1)
                                ' Etsitäään Tilisäästä kohta RAHAMÄÄRÄ 
                                Do While PrevRow < UBound(Arr) And Arr(PrevRow).StartsWith("RAHAMÄÄRÄ:") = False And PrevRow < (Arvo + Row - 1)
                                    PrevRow += 1
                                Loop

                                ' The amount lies between the 11-character prefix and the
                                ' 6-character suffix: "RAHAMÄÄRÄ: -55,00 EUROA" has 23 characters,
                                ' leaving 23 - 11 - 6 = 6 characters, "-55,00".
                                If Arr(PrevRow).StartsWith("RAHAMÄÄRÄ:") Then
                                    ' RAHAMÄÄRÄ: -55,00 EUROA
                                    fs = Arr(PrevRow).Substring(Len("RAHAMÄÄRÄ: "), Len(Arr(PrevRow)) - Len("RAHAMÄÄRÄ: ") - Len(" EUROA"))
                                Else
                                    ' tilisiirron jälkeen ei löytynut RAHAMÄÄRÄ: Kuten SdcSp_20200502
                                    If PrevRow = Arvo + Row - 1 Then GoTo SeuraaRivi
                                End If


                                '------------------------------------------------------------------------
                                '-------- HAetaan Saaja  ------------
                                '------------------------------------------------------------------------
                                PrevRow = PrevRow + 1
                                ' The text after "SAAJA: " replaces Selite for the extra row. If
                                ' no SAAJA: line is reached, Selite and Viesti keep the values of
                                ' the previous row.
                                If PrevRow < UBound(Arr) Then
                                    Do While Not Arr(PrevRow).StartsWith("SAAJA:") And PrevRow < (Arvo + Row - 1)
                                        PrevRow += 1
                                        ' Reaching the last array line jumps straight to writing
                                        ' the row with the current values.
                                        If PrevRow >= UBound(Arr) Then GoTo KirjoitaAlirivi
                                    Loop
                                    If Arr(PrevRow).StartsWith("SAAJA:") Then Selite = Arr(PrevRow).Substring(Len("SAAJA: "))
                                End If
                                '------------------------------------------------------------------------
                                '------------------------------------------------------------------------
                                '-------- HAetaan Viesti  ------------
                                '------------------------------------------------------------------------
                                PrevRow = PrevRow + 1
                                ' The message is the line after a "Viesti:" label. The search also
                                ' stops on the next "RAHAMÄÄRÄ:", so the next pass of the outer
                                ' loop finds that line at once.
                                If PrevRow < UBound(Arr) Then
                                    Do While Not Arr(PrevRow).StartsWith("Viesti:") And Not Arr(PrevRow).StartsWith("RAHAMÄÄRÄ:") And PrevRow < (Arvo + Row - 1)
                                        PrevRow += 1
                                        If PrevRow >= UBound(Arr) Then GoTo KirjoitaAlirivi
                                    Loop
                                    If Arr(PrevRow).StartsWith("Viesti:") Then Viesti = Arr(PrevRow + 1)
                                End If
                                '------------------------------------------------------------------------
KirjoitaAlirivi:
                                ' Extra rows never carry txtTili; the sign of the RAHAMÄÄRÄ amount
                                ' only decides which column gets "****" and which gets "????".
                                If fs.Contains("-") Then
                                    TiliSaa = "****"
                                    TiliNro = "????"
                                Else
                                    TiliNro = "****"
                                    TiliSaa = "????"
                                End If

                                fs = fe_KorvaaMerkki(fs, " ", "")
                                fs = fe_KorvaaMerkki(fs, "-", "")
                                fs = fe_KorvaaMerkki(fs, "+", "")
                                fs = Summana(fs)

                                If Viesti.Length > 30 Then Viesti = Viesti.Substring(0, 30)
                                If Viesti.ToUpper.Contains("SALDO") Then Viesti = ""

                                ' Each pass appends one row; the outer loop repeats while PrevRow
                                ' is still inside the block.
                                grd.Rows.Add(txtTosno.Text, Tosite, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, Viesti, TiliNro, TiliSaa, fs)
                            Loop
                            '------------------------------------------------------------------------
SeuraaRivi:
                            ' With the +1 at NextRivi, scanning resumes at PrevRow - 1, one line
                            ' before where the transfer search stopped.
                            Arvo = PrevRow - 2
                        End If
                    End If
                End If
            End If
NextRivi:
            ' After a handled entry, Arvo already points at the explanation line, so the next scan
            ' starts two lines below the dated line. After the jump from the date check, it starts
            ' one line below.
            Arvo = Arvo + 1
        Loop


    End Sub
    ''' <summary>
    ''' Runs the D parser with tapa 2, the only value that turns on the section filter.
    ''' </summary>
    Sub tulk_op_yr_tiliote_pdf_tyyppiD2()
        tulk_op_yr_tiliote_pdf_tyyppiD(2)
    End Sub
    ''' <summary>
    ''' Uses the same entry parsing as tulk_op_yr_tiliote_pdf_tyyppi5, but on lines filtered in two
    ''' passes; any tapa other than 2 keeps every line that survives the header pass.
    ''' </summary>
    Sub tulk_op_yr_tiliote_pdf_tyyppiD(ByVal tapa As Integer)

        'Danske_20180315.pdf
        'Danske_Bank_20171214.txt  tulk_op_yr_tiliote_pdf_tyyppiD2
        'OmaSdcSp_20170202.pdf     tulk_op_yr_tiliote_pdf_tyyppiD

        'Arvo             Laji Tositteen/   Viitenumero  Kirjausteksti tai   Tilisiirto/  Tilisiirto/      Rahamäärä
        '                        Kuitin                 maksajan nimi                Maksaja            Saaja             Euroa
        '                        numero
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        '03.07.2017 AL        106                              Omasp.Sofokles   5646+                                       -500,00
        '                                                                          Kreon/ Antigone
        '29.12.2017 AL    189                                Danske Bank     Oyj    0000-00000           -689,11
        '30.01 SALDO                                                                        3678.49
        'Tapa:
        '0: OmaSdcSp
        '2: Danske Bank

        Dim rchar As String = txtLahdeAineisto.Text
        ' Only CRLF counts as a line break here; Chr(255) is the split marker, so that character
        ' inside the text also splits a line.
        rchar = rchar.Replace(vbCrLf, Chr(255))

        Dim t_rchar As String
        Dim Arvo As Long

        Dim Arr() As String
        ' Empty until a line is copied, so with no line copied UBound gives -1 and the loops
        ' below do nothing.
        Dim Arr2() As String = {}
        Dim Arr3() As String = {}
        Dim RiviSanat() As String
        Dim SeliteSanat() As String
        Dim Row As Integer
        Dim Rivi As Integer
        Dim PrevRow As Long
        Dim TiliSaa As String

        Dim Tosite As String
        Dim Selite As String
        Dim Viesti As String
        Dim fs As String

        Dim hh1 As Integer
        Dim Kierr() As String
        Dim Kier_First As String
        Dim Kier_Alku As String
        Dim Kier_Last As String
        Dim Kopioidaan As Boolean

        Dim KPos As Integer
        Dim vie As Integer

        Arr = rchar.Split(Chr(255))

        Dim i, y As Long

        ' The header pass stops copying at a line starting "Tiliote" or "Yhteystiedot Osoite
        ' Puhelin Internet" and resumes after the "Tiliöinti Määrä euroa" line; none of these
        ' three lines is kept. Text with a single line keeps nothing.
        If UBound(Arr) > 0 Then
            Kopioidaan = True
            y = 0
            For i = 0 To UBound(Arr)
                If Arr(i).StartsWith("Tiliote") Then Kopioidaan = False
                If Arr(i).StartsWith("Yhteystiedot Osoite Puhelin Internet") Then Kopioidaan = False
                If Kopioidaan = True Then
                    ' ReDim Preserve grows Arr3 by one slot for each kept line.
                    ReDim Preserve Arr3(y)
                    Arr3(y) = Arr(i)
                    y = y + 1
                End If
                If Arr(i).StartsWith("Tiliöinti Määrä euroa") Then Kopioidaan = True
            Next
        End If

        ' The second pass needs at least four kept lines; with fewer, Arr2 stays empty and nothing
        ' is parsed.
        If UBound(Arr3) > 2 Then
            Kopioidaan = True
            y = 0
            For i = 0 To UBound(Arr3)
                If tapa = 2 Then
                    ' For tapa 2, a line starting with ";" stops copying; the string "false"
                    ' converts to the Boolean False.
                    If Mid(Arr3(i), 1, 1) = ";" Then
                        Kopioidaan = "false"
                    ElseIf Mid(Arr3(i), 1, 6) = "SALDO " Then
                        Kopioidaan = True
                    ElseIf Kopioidaan = False And Len(Arr3(i)) > 10 Then
                        If InStr(Arr3(i), " J ") > 0 Or InStr(Arr3(i), " A ") > 0 Or InStr(Arr3(i), " K ") > 0 Then
                            If Mid(Arr3(i), (Len(Arr3(i)) - 2), 1) = "," Then Kopioidaan = True
                        End If
                    End If
                End If
                If Kopioidaan = True Then
                    ReDim Preserve Arr2(y)
                    Arr2(y) = Arr3(i)
                    y = y + 1
                End If
            Next
        End If

        ' From here the walk matches tulk_op_yr_tiliote_pdf_tyyppi5 line for line, working on
        ' Arr2.
        Arvo = 0
        Do While Arvo < UBound(Arr2)
            Rivi = Arvo + 2
            If Rivi >= UBound(Arr2) Then
                Row = UBound(Arr2) - Arvo + 1
            Else
                Kier_First = Arr2(Rivi) & "      "
                Kier_Alku = Kier_First.Substring(0, 3)
                Kier_Last = Kier_First.Substring(Kier_Alku.Length, 3)
                Do While Rivi < UBound(Arr2) And Arr2(Rivi - 1).Contains(" J ") = False And Arr2(Rivi - 1).Contains(" A ") = False And Arr2(Rivi - 1).Contains(" K ") = False 'Jika useammalle riville yksi selit
                    Rivi = Rivi + 1
                    Kier_First = Arr2(Rivi) & "      "
                    Kier_Alku = Kier_First.Substring(0, 3)
                    Kier_Last = Kier_First.Substring(Kier_Alku.Length, 3)
                Loop
                Row = Rivi - Arvo
                If Rivi = UBound(Arr2) Then
                    Row = Row + 1
                End If
            End If

            Arvo = Rivi - 1
            '------------------------------------------------------------------------
            '----------------   tositePäivä  kirjausPäivä   ------------------------
            '------------------------------------------------------------------------

            t_rchar = Arr2(Arvo)

            If t_rchar.Length > 35 Then

                t_rchar = t_rchar.Substring(20).Trim

                Tosite = t_rchar.Substring(0, 8)

                If Tosite.Substring(2, 1) = "." And Tosite.Substring(5, 1) = "." Then
                    ' As in the other parser, only dd.mm.yy followed by a space is accepted after
                    ' the first 20 characters are dropped.
                    If Not t_rchar.Substring(8, 1) = " " Then GoTo NextRivi

                    Kierr = t_rchar.Split(" ")
                    Arvo += 1
                    RiviSanat = Arr2(Arvo).Split(" ")

                    If Tosite.Substring(Tosite.Length - 3, 1) = "." Then
                        If Len(Trim(txtVuosi.Text)) < 2 Then
                            Tosite = Tosite.Substring(0, 6) + "20" + Tosite.Substring(6, 2)
                        Else
                            Tosite = Tosite.Substring(0, 6) + txtVuosi.Text.Substring(0, 2) + Tosite.Substring(6, 2)
                        End If
                        '------------------------------------------------------------------------
                        '-------------------    TiliNumerot        ------------------------------
                        '------------------------------------------------------------------------
                        KPos = fe_cposr(t_rchar, "+")

                        If KPos = 0 Then KPos = fe_cposr(t_rchar, "-")

                        ' The amount runs from the sign found by fe_cposr; with no sign at all, fs
                        ' keeps the previous entry's amount.
                        If KPos > 0 Then fs = t_rchar.Substring(KPos - 1)

                        '------------------------------------------------------------------------
                        '---------------- Viestin teko Viite -----------------------------------
                        '------------------------------------------------------------------------

                        Viesti = ""
                        Viesti = Arr2(Arvo + 1)
                        ' S-Pankki Maksaja voi laittaa Viite nimi: () viesti:
                        If Viesti.ToLower.StartsWith("viite") Then Viesti = SisainenTrim(Viesti.Substring(7))

                        If Viesti.Length > 16 Then
                            If Viesti.Substring(9).ToLower.StartsWith("viite") Then Viesti = SisainenTrim(Viesti.Substring(16))
                        End If

                        If Viesti <> vainNumerot(Viesti) Then
                            Viesti = Arr2(Arvo + 2)
                        End If

                        If Viesti.ToLower.Trim = "viesti:" Then Viesti = Arr2(Arvo + 3)

                        '------------------------------------------------------------------------
                        Selite = Arr2(Arvo)
                        SeliteSanat = Selite.Split(" ")

                        '--------- Selite -----------
                        Selite = ""
                        If UBound(SeliteSanat) > 0 Then
                            For i2 As Integer = 1 To UBound(SeliteSanat)
                                Selite = Selite & SeliteSanat(i2) & " "
                            Next
                            Selite = Selite.Trim
                            ' A slash in second-to-last place drops the last two characters of the
                            ' explanation.
                            If Selite.Length > 1 AndAlso Selite.Substring(Selite.Length - 2, 1) = "/" Then Selite = Selite.Substring(0, Selite.Length - 2).Trim
                        End If


                        hh1 = InStr(Selite, ".")
                        If (Selite.Length > (hh1 + 5)) Then
                            If Selite.Substring(hh1 + 2, 1) = "." Then
                                Selite = Selite.Substring(hh1 + 5).Trim
                            End If
                        End If
                        If Selite.Trim = "" Then
                            Selite = Kierr(1)
                        End If

                        ' The message falls back to the lines after a "Viesti:" label inside the
                        ' block, up to Arvo + Row - 2.
                        If Viesti = "" Then
                            vie = Arvo
                            Do While vie < Arvo + Row - 1 And Arr2(vie).Contains("Viesti:") = False
                                vie += 1
                            Loop
                            If vie < Arvo + Row - 1 Then
                                For vie2 As Integer = vie - Arvo + 1 To Row - 2
                                    Viesti = Viesti & Arr2(Arvo + vie2) & " "
                                Next
                                Viesti = Viesti.Trim
                            End If
                        End If

                        Dim TiliNro As String
                        ' txtTili goes into TiliSaa for minus amounts and into TiliNro otherwise;
                        ' "****" marks the other side of a TILISIIRTO.
                        If fs.Contains("-") Then
                            TiliSaa = txtTili.Text
                            If Selite = "TILISIIRTO" Then
                                TiliNro = "****"
                            Else
                                TiliNro = "????"
                            End If
                        Else
                            TiliNro = txtTili.Text
                            If Selite = "TILISIIRTO" Then
                                TiliSaa = "****"
                            Else
                                TiliSaa = "????"
                            End If
                        End If


                        '----- Puhdistetaan Summattavasta -----
                        fs = fe_KorvaaMerkki(fs, " ", "")
                        fs = fe_KorvaaMerkki(fs, "-", "")
                        fs = fe_KorvaaMerkki(fs, "+", "")
                        fs = Summana(fs)

                        If Viesti.Length > 30 Then Viesti = Viesti.Substring(0, 30)

                        If Viesti.ToUpper.Contains("SALDO") Then
                            Viesti = ""
                        End If
                        grd.Rows.Add(txtTosno.Text, Tosite, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, Viesti, TiliNro, TiliSaa, fs)

                        '------------------------------------------------------------------------

                        If Selite = "TILISIIRTO" Then

                            ' Each RAHAMÄÄRÄ: line inside the block yields one extra row with its
                            ' own amount, payee and message.
                            PrevRow = Arvo + 1
                            Do While PrevRow < (Arvo + Row - 1)
                                ' Etsitäään Tilisäästä kohta RAHAMÄÄRÄ 
                                Do While PrevRow < UBound(Arr2) And Arr2(PrevRow).StartsWith("RAHAMÄÄRÄ:") = False And PrevRow < (Arvo + Row - 1)
                                    PrevRow += 1
                                Loop

                                ' If no RAHAMÄÄRÄ: is found and the search reached the block end,
                                ' the jump to SeuraaRivi only leaves the transfer loop.
                                If Arr2(PrevRow).StartsWith("RAHAMÄÄRÄ:") Then
                                    ' RAHAMÄÄRÄ: -55,00 EUROA
                                    fs = Arr2(PrevRow).Substring(Len("RAHAMÄÄRÄ: "), Len(Arr2(PrevRow)) - Len("RAHAMÄÄRÄ: ") - Len(" EUROA"))
                                Else
                                    ' tilisiirron jälkeen ei löytynut RAHAMÄÄRÄ: Kuten SdcSp_20200502
                                    If PrevRow = Arvo + Row - 1 Then GoTo SeuraaRivi
                                End If


                                '------------------------------------------------------------------------
                                '-------- HAetaan Saaja  ------------
                                '------------------------------------------------------------------------
                                PrevRow = PrevRow + 1
                                If PrevRow < UBound(Arr2) Then
                                    Do While Not Arr2(PrevRow).StartsWith("SAAJA:") And PrevRow < (Arvo + Row - 1)
                                        PrevRow += 1
                                        If PrevRow >= UBound(Arr2) Then GoTo KirjoitaAlirivi
                                    Loop
                                    ' Payee replaces Selite; missing labels leave the previous
                                    ' row's Selite and Viesti in place.
                                    If Arr2(PrevRow).StartsWith("SAAJA:") Then Selite = Arr2(PrevRow).Substring(Len("SAAJA: "))
                                End If
                                '------------------------------------------------------------------------
                                '------------------------------------------------------------------------
                                '-------- HAetaan Viesti  ------------
                                '------------------------------------------------------------------------
                                PrevRow = PrevRow + 1
                                If PrevRow < UBound(Arr2) Then
                                    Do While Not Arr2(PrevRow).StartsWith("Viesti:") And Not Arr2(PrevRow).StartsWith("RAHAMÄÄRÄ:") And PrevRow < (Arvo + Row - 1)
                                        PrevRow += 1
                                        If PrevRow >= UBound(Arr2) Then GoTo KirjoitaAlirivi
                                    Loop
                                    If Arr2(PrevRow).StartsWith("Viesti:") Then Viesti = Arr2(PrevRow + 1)
                                End If
                                '------------------------------------------------------------------------
KirjoitaAlirivi:
                                ' The transfer's sign only decides where "****" and "????" go;
                                ' txtTili is not written to extra rows.
                                If fs.Contains("-") Then
                                    TiliSaa = "****"
                                    TiliNro = "????"
                                Else
                                    TiliNro = "****"
                                    TiliSaa = "????"
                                End If

                                fs = fe_KorvaaMerkki(fs, " ", "")
                                fs = fe_KorvaaMerkki(fs, "-", "")
                                fs = fe_KorvaaMerkki(fs, "+", "")
                                fs = Summana(fs)

                                If Viesti.Length > 30 Then Viesti = Viesti.Substring(0, 30)
                                If Viesti.ToUpper.Contains("SALDO") Then Viesti = ""

                                ' One extra row per pass, with the same 30-character and SALDO
                                ' rules applied to the message.
                                grd.Rows.Add(txtTosno.Text, Tosite, txtLaji.Text, txtKustP.Text, txtLsno.Text, Selite, Viesti, TiliNro, TiliSaa, fs)
                            Loop

                        End If
                        '------------------------------------------------------------------------
SeuraaRivi:
                    End If
                End If
            End If
NextRivi:
            ' SeuraaRivi assigns nothing in this method, so even after transfer rows Arvo is still
            ' the explanation line and scanning resumes two lines below the dated line.
            Arvo = Arvo + 1
        Loop

    End Sub

End Class
