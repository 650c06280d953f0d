' Turns bank statement and card bill text pasted into txtLahdeAineisto into rows of grd, with one
' row per transaction. Each method splits the text into lines and reads fixed line or field
' positions to get the date, description, reference and amount. The voucher, type, cost centre and
' ledger fields come from txtTosno, txtLaji, txtKustP and txtLsno. The sign of the amount decides
' which side gets txtTili (or "****" for cards) and which side gets the placeholder "????". The
' sign is then removed, so the grid amount itself carries no direction. The methods share only the
' form's controls, and tulk_eurocard_elasku_visualisointi_Aktia_ie cleans the text box before
' handing over to the Chrome variant.
Imports TapahtumatNetistaTaldaniaKirjanpitoon.Asetukset
Imports TapahtumatNetistaTaldaniaKirjanpitoon.yhteiset
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports TapahtumatNetistaTaldaniaKirjanpitoon.OmaTietotyyppi
Imports TapahtumatNetistaTaldaniaKirjanpitoon.EuroYht

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

#Region "Tulk danske_yksit_pdf_tyyppi2 2013-10-04 lähtien käytössä"
    ''' <summary>
    ''' Parses a Danske Bank PDF statement where one transaction spans a variable number of lines.
    ''' Each pass measures the block length k, parses the block as either a multi-line entry or a
    ''' short one-line entry, and then handles the "dd.mm. dd.mm." payment-date lines that switch
    ''' FoundMaksuTs on.
    ''' </summary>
    Public Sub tulk_danske_yksit_pdf_tyyppi2()
        Dim t() As String = txtLahdeAineisto.Text.Split(vbLf)
        Dim i As Long = 0
        Dim maara As String
        Dim päivä As String
        Dim lisät As String = ""
        Dim kat, kat1 As String
        Dim b2 As Integer
        Dim k As Integer
        Dim n As Integer
        Dim d As Integer
        Dim lnsno As String
        Dim summa, s As String
        Dim debtili, krtili As String
        Dim sd As Integer
        Dim vsno As Integer
        Dim osat() As String

        ' Once set, this flag stays True for the rest of the run. From then on blocks take the
        ' multi-line branch and no text is read from the date line itself.
        Dim FoundMaksuTs As Boolean = False 'Viittausnumerorivin yhteydestä

        kat1 = "         "
        Do While i < UBound(t)
            ' The block starts at i and is scanned from two lines ahead. Near the end of the input
            ' the block simply runs to the last line.
            b2 = i + 2
            If b2 >= UBound(t) Then
                k = UBound(t) - i + 1
            Else
                ' Lines are padded with spaces so the Substring(2,1) and Substring(5,1) checks for
                ' a "dd.mm." prefix cannot run past a short line.
                kat1 = t(b2) & "          "
                Do
                    ' Advances b2 until it reaches the next date-prefixed line, a totals line, or
                    ' a page break (the bank name line followed by the "Rekisteröity" line). That
                    ' line ends the current transaction.
                    If kat1.Contains("Laskunmaksut/Tilisiirrot yhteensä") = False And kat1.Contains("Danske-tili - Tiliotenumero") = False And kat1.StartsWith("Danske Bank Oyj") = False And t(b2 + 1).StartsWith("Rekisteröity") = False And _
                        b2 < UBound(t) And (kat1.Substring(2, 1) <> "." Or kat1.Substring(5, 1) <> ".") Then
                        b2 = b2 + 1
                        kat1 = t(b2) & "          "
                        If b2 + 1 > UBound(t) Then Exit Do
                    Else
                        ' If the scan stopped at a page break whose own line ends in an amount
                        ' such as "12,34" (comma third from the end), the block boundary cannot be
                        ' used, so control jumps to the page-break handling.
                        If (kat1.Contains("Danske-tili - Tiliotenumero") Or (kat1.StartsWith("Danske Bank Oyj") And t(b2 + 1).StartsWith("Rekisteröity"))) And kat1.Trim.Substring(kat1.Trim.Length - 3, 1) = "," Then
                            ' Summaan ei osunut
                            GoTo viittausRivi
                        End If
                        Exit Do
                    End If
                Loop
                ' k counts the block's lines from i. For example, i=10 with the next date at b2=14
                ' gives k=4. When the scan ends on the last line, that line belongs to the block,
                ' hence the extra one.
                k = b2 - i
                If b2 = UBound(t) Then k = k + 1

            End If
' Re-entered by GoTo with k=1 after a payment-date line has been found.
flatLoppuun:
            kat = t(i)
            lnsno = t(i + 1)
            kat = kat.Trim()

            If kat.Length > 9 Then
                ' Only a trimmed line longer than nine characters that starts with "dd.mm." begins
                ' a transaction.
                If kat.Substring(2, 1) = "." And kat.Substring(5, 1) = "." Then
                    kat1 = t(i + 1) & "          "

                    ' Multi-line entry applies when a payment-date line was already seen, or when
                    ' the next line is not another date and no page break follows directly.
                    If FoundMaksuTs Or (kat1.Substring(2, 1) <> "." Or kat1.Substring(5, 1) <> ".") And (Not kat1.Contains("Danske-tili - Tiliotenumero") And Not kat1.StartsWith("Danske Bank Oyj") And Not (i + 2 <= UBound(t) AndAlso t(i + 2).StartsWith("Rekisteröity"))) Then
                        ' The statement shows only day and month, so "22.08." plus 2013 from
                        ' txtVuosi gives "22.08.2013".
                        päivä = kat.Substring(0, 6) + txtVuosi.Text
                        lisät = ""
                        If Not FoundMaksuTs Then
                            ' Everything after the first 14 characters (the date columns) holds
                            ' the description and the amount.
                            If kat.Length > 14 Then lisät = kat.Substring(14).Trim
                        End If
                        If lisät.StartsWith("E-lasku") Or lisät.StartsWith("Verkkopankki") Then
                            ' InStr is 1-based, so Substring(0, pp + 2) keeps the text through the
                            ' space after the " - " separator; RTrim then drops that space.
                            Dim pp As Integer = InStr(lisät, " - ")
                            lisät = RTrim(lisät.Substring(0, pp + 2))
                        End If
                        s = SisainenTrim(lisät)
                        ' Locates the amount from the comma position given by fe_cposr. d starts
                        ' left of the comma and moves left over digits and thousands dots, so
                        ' summa runs from the amount's first digit to the end of s. Its dots are
                        ' then removed, so "1.234,56-" becomes "1234,56-".
                        sd = fe_cposr(s, ",")
                        d = sd - 2
                        Do While d > 0 AndAlso (Val(s.Substring(d, 1)) <> 0 Or s.Substring(d, 1) = "0" Or s.Substring(d, 1) = ".")
                            d = d - 1
                        Loop
                        summa = s.Substring(Math.Max(d + 1, 0))
                        summa = summa.Replace(".", "")


                        ' Strips the trailing amount, signs and spaces from the description, so
                        ' "KAUPPA OY 12,50-" becomes "KAUPPA OY". Index 0 is never removed.
                        n = lisät.Length - 1
                        Do While n > 0 AndAlso (Val(lisät.Substring(n, 1)) <> 0 Or lisät.Substring(n, 1) = "0" Or lisät.Substring(n, 1) = "." Or lisät.Substring(n, 1) = "," Or lisät.Substring(n, 1) = " " Or lisät.Substring(n, 1) = "+" Or lisät.Substring(n, 1) = "-")
                            n = n - 1
                        Loop
                        lisät = lisät.Substring(0, n + 1)

                        vsno = i
                        sd = i
                        kat = t(i + 1)
                        ' i jumps to the block's last line, and the increment at the bottom of the
                        ' outer loop normally moves past it.
                        i = i + k - 1

                        ' A minus sign puts txtTili on the credit side; the other side is left as
                        ' "????".
                        If summa.Contains("-") Then
                            krtili = txtTili.Text
                            debtili = "????"
                        Else
                            debtili = txtTili.Text
                            krtili = "????"
                        End If
                        ' Signs are removed before Summana formats the amount, so the direction is
                        ' kept only in the account columns.
                        summa = fe_KorvaaMerkki(summa, "-", "")
                        summa = fe_KorvaaMerkki(summa, "+", "")
                        summa = Summana(summa)

                        grd.Rows.Add(txtTosno.Text, päivä, txtLaji.Text, txtKustP.Text, txtLsno.Text, lnsno, lisät, debtili, krtili, summa)
                    Else
                        '22.08.PALVELUMAKSU 2,00

                        osat = kat.Split(" ")
                        ' For short entries like "22.08.PALVELUMAKSU 2,00", the first
                        ' space-separated token is the date as printed, with no year from txtVuosi
                        ' added.
                        päivä = osat(0)
                        ' A three-line block reads the amount from this line, or from the next
                        ' line when this one has no spaces. Longer blocks move i forward by three
                        ' and fall back to the block's last line when the line has no spaces.
                        If k - 1 = 2 Then
                            If UBound(osat) = 0 Then
                                kat = t(i + 1)
                                i = i + k - 1
                                osat = kat.Split(" ")
                            End If
                            ' The amount is the second-to-last token, so the line is expected to
                            ' end with one more token after it.
                            maara = osat(UBound(osat) - 1)
                            lisät = ""
                        Else

                            sd = i + k - 1
                            i = i + 3
                            If UBound(osat) = 0 Then
                                i = sd
                                kat = t(i)
                                osat = kat.Split(" ")
                            End If
                            maara = osat(UBound(osat) - 1)

                        End If
                        If maara.Contains("-") Then
                            krtili = txtTili.Text
                            debtili = "????"
                        Else
                            debtili = txtTili.Text
                            krtili = "????"
                        End If
                        maara = fe_KorvaaMerkki(maara, "-", "")
                        maara = fe_KorvaaMerkki(maara, "+", "")
                        maara = Summana(maara)
                        grd.Rows.Add(txtTosno.Text, päivä, txtLaji.Text, txtKustP.Text, txtLsno.Text, lnsno, lisät, debtili, krtili, maara)

                    End If


                End If
            End If

            ' A line of the form "dd.mm. dd.mm. text" (dots at 2, 5, 9 and 12) is a payment-date
            ' line. Its text from position 13 of t(i) becomes the reference, and FoundMaksuTs
            ' switches on.
            If lnsno.Length > 13 And t(i).Length > 13 Then
                If lnsno.Substring(2, 1) = "." And lnsno.Substring(5, 1) = "." And lnsno.Substring(9, 1) = "." And lnsno.Substring(12, 1) = "." Then
                    lnsno = t(i).Substring(13)
                    FoundMaksuTs = True
                End If
            End If

' After a payment-date line, a page header right after the current line is skipped by scanning to
' the next date-prefixed line, which leaves i just before it.
viittausRivi:
            If FoundMaksuTs Then
                If i + 2 <= UBound(t) Then
                    If t(i + 1).Contains("Danske-tili - Tiliotenumero") Or (t(i + 1).StartsWith("Danske Bank Oyj") And t(i + 2).StartsWith("Rekisteröity")) Then
                        b2 = i + 2
                        kat1 = t(b2) & "          "
                        If b2 < UBound(t) Then
                            Do While kat1.Contains("Danske-tili - Tiliotenumero") = False And kat1.StartsWith("Danske Bank Oyj") = False And t(b2 + 1).StartsWith("Rekisteröity") = False And b2 < UBound(t) And (kat1.Substring(2, 1) <> "." Or kat1.Substring(5, 1) <> ".")
                                b2 = b2 + 1
                                kat1 = t(b2) & "          "
                                If b2 >= UBound(t) Then Exit Do
                            Loop
                            i = b2 - 1
                        End If
                    End If
                End If
            End If

            ' If the current line is itself a payment-date line, parsing restarts at b2 as a
            ' one-line block instead of moving on by one.
            If t(i).Length > 13 Then
                If t(i).Substring(2, 1) = "." And t(i).Substring(5, 1) = "." And t(i).Substring(9, 1) = "." And t(i).Substring(12, 1) = "." Then
                    i = b2
                    k = 1
                    b2 = b2 + 1
                    kat1 = t(b2) & "          "
                    FoundMaksuTs = True

                    GoTo flatLoppuun
                Else
                    i = i + 1
                End If
            Else
                i = i + 1
            End If
        Loop
    End Sub
#End Region

#Region "tulk_hand_yr_tiedostoon käytössä"
    ''' <summary>
    ''' Reads a semicolon-separated export from the last line to the first, so grid rows come out in
    ''' reverse file order. Only lines whose first field has a digit 1–9 or "=" as its second
    ''' character are used; other lines are ignored.
    ''' </summary>
    Public Sub tulk_hand_yr_tiedostoon()
        Dim t() As String = txtLahdeAineisto.Text.Split(vbCrLf)
        Dim lnsno, e, p, s7 As String
        Dim debtili, krtili As String
        Dim summa As String
        Dim d As String
        Dim st() As String
        Dim i As Integer = UBound(t)
        Do While i >= 0
            s7 = t(i)
            If s7.Length > 5 Then
                st = s7.Split(";")
                ' The first field must have at least two characters here.
                e = st(0).Substring(1, 1)

                If Val(e) <> 0 Or e = "=" Then
                    p = st(0)
                    p = p.Replace("'", "")
                    ' Field 1 goes into the sixth grid column and field 3 into the seventh. Field
                    ' 2 is not used.
                    d = st(1)
                    d = d.Replace("'", "")
                    lnsno = st(3)
                    lnsno = lnsno.Replace("'", "")
                    summa = st(4)
                    summa = summa.Replace("'", "")

                    If summa.Contains("-") Then
                        krtili = txtTili.Text
                        debtili = "????"
                    Else
                        debtili = txtTili.Text
                        krtili = "????"

                    End If
                    summa = fe_KorvaaMerkki(summa, "-", "")
                    ' Pads the amount to two decimals, so "12" becomes "12,00" and "12,5" becomes
                    ' "12,50". Unlike the other parsers, this method does not call Summana.
                    If Not summa.Contains(",") Then
                        summa = summa & ",00"
                    ElseIf summa.Substring(summa.Length - 2, 1) = "," Then
                        summa = summa & "0"
                    End If

                    grd.Rows.Add(txtTosno.Text, p, txtLaji.Text, txtKustP.Text, txtLsno.Text, d, lnsno, debtili, krtili, summa)

                End If
            End If
            i = i - 1
        Loop
    End Sub
#End Region

#Region "tulk_eurocard_elasku_visualisointi_Aktia_ie 14.11.2013 lähtien käytössä"
    ''' <summary>
    ''' Removes a leading line break, spaces before line breaks and doubled line breaks in the text
    ''' box itself, then runs the Chrome parser on the result. The text box keeps the cleaned text
    ''' afterwards.
    ''' </summary>
    Public Sub tulk_eurocard_elasku_visualisointi_Aktia_ie()
        If txtLahdeAineisto.Text.StartsWith(vbCrLf) Then txtLahdeAineisto.Text = txtLahdeAineisto.Text.Substring(2)
        txtLahdeAineisto.Text = fe_KorvaaMerkki(txtLahdeAineisto.Text, " " & vbCrLf, vbCrLf)
        txtLahdeAineisto.Text = fe_KorvaaMerkki(txtLahdeAineisto.Text, vbCrLf & vbCrLf, vbCrLf)

        tulk_eurocard_elasku_visualisointi_Aktia_chrome()
    End Sub
#End Region

#Region "tulk_eurocard_elasku_visualisointi_Aktia_chrome käytössä"
    ''' <summary>
    ''' Parses a card e-invoice copied from a browser. Counted from i, line i+1 up to "/" is the
    ''' reference, i+5 the date, i+7 the amount, and i+12 or i+14 the merchant text. The
    ''' "Tuote/palvelu" line is searched to find how far to advance for the next transaction.
    ''' </summary>
    Public Sub tulk_eurocard_elasku_visualisointi_Aktia_chrome()
        Dim t() As String = txtLahdeAineisto.Text.Replace(vbCr, "").Split(vbLf)
        Dim s(), krtili As String
        Dim sr As String
        Dim i, j, n As Integer
        Dim k As String
        Dim debtili As String
        Dim s1, s2 As String
        Dim TapMonttako As Boolean = False ' Tapahtumia on yhdelle riville

        i = 0
        Do While i < UBound(t) - 9
            If TapMonttako = False Then
                j = 1
            Else
                j = 0
            End If
            n = 0
            ' n becomes the distance to one line past the marker. A marker at j=3 gives n=4, and 5
            ' after the increment below. With no marker before the last line, n becomes j+2 and
            ' then j+3.
            Do While j + i < UBound(t)
                If t(j + i).Trim = "Tuote/palvelu" Then
                    n = j + 1
                    Exit Do

                End If
                j = j + 1
            Loop
            If j + i = UBound(t) Then n = j + 2

            n = n + 1
            If TapMonttako Then i = i - 1
            s = t(i + 1).Trim.Split("/")
            k = s(0).Trim
            s1 = t(i + 5).Trim
            s2 = t(i + 7).Trim
            sr = t(i + 12).Trim
            ' 12 is the length of the "MCC selite: " prefix. If line i+12 lacks it, line i+14 is
            ' used whether or not it has the prefix.
            If sr.StartsWith("MCC selite: ") Then
                sr = sr.Substring(12)
            Else
                sr = t(i + 14).Trim
                If sr.StartsWith("MCC selite: ") Then sr = sr.Substring(12)

            End If


            ' A positive amount debits txtTili. A negative amount credits it and loses its minus
            ' sign. Zero leaves both sides as "????".
            If fe_yleisVal(s2) > 0 Then
                debtili = txtTili.Text
                krtili = "????"
            ElseIf fe_yleisVal(s2) < 0 Then
                debtili = "????"
                krtili = txtTili.Text
                s2 = fe_KorvaaMerkki(s2, "-", "")
            Else
                krtili = "????"
                debtili = "????"
            End If
            ' The credit account is written to the eighth column and the debit account to the
            ' ninth, the same order as the other card parsers.
            grd.Rows.Add(txtTosno.Text, s1, txtLaji.Text, txtKustP.Text, txtLsno.Text, k, sr, krtili, debtili, s2)
            If Not TapMonttako Then
                TapMonttako = True
                i = i - 1
            End If
            i = i + n

        Loop
    End Sub
#End Region

#Region "tulk_eurocard_elasku_visualisointi_tapa3 käytössä"
    ''' <summary>
    ''' Same record walk as the Chrome parser, except that the line marking the record length is
    ''' "Kuvaus" instead of "Tuote/palvelu".
    ''' </summary>
    Public Sub tulk_eurocard_elasku_visualisointi_tapa3()
        Dim t() As String = txtLahdeAineisto.Text.Replace(vbCr, "").Split(vbLf)
        Dim s(), krtili As String
        Dim sr As String
        Dim i, j, n As Integer
        Dim k As String
        Dim debtili As String
        Dim s1, s2 As String
        Dim TapMonttako As Boolean = False ' Tapahtumia on yhdelle riville

        i = 0
        Do While i < UBound(t) - 9
            If TapMonttako = False Then
                j = 1
            Else
                j = 0
            End If
            n = 0
            Do While j + i < UBound(t)
                If t(j + i).Trim = "Kuvaus" Then
                    n = j + 1
                    Exit Do

                End If
                j = j + 1
            Loop
            If j + i = UBound(t) Then n = j + 2

            n = n + 1
            If TapMonttako Then i = i - 1
            s = t(i + 1).Trim.Split("/")
            k = s(0).Trim
            s1 = t(i + 5).Trim
            s2 = t(i + 7).Trim
            sr = t(i + 12).Trim
            If sr.StartsWith("MCC selite: ") Then
                sr = sr.Substring(12)
            Else
                sr = t(i + 14).Trim
                If sr.StartsWith("MCC selite: ") Then sr = sr.Substring(12)

            End If


            If fe_yleisVal(s2) > 0 Then
                debtili = txtTili.Text
                krtili = "????"
            ElseIf fe_yleisVal(s2) < 0 Then
                debtili = "????"
                krtili = txtTili.Text
                s2 = fe_KorvaaMerkki(s2, "-", "")
            Else
                krtili = "????"
                debtili = "????"
            End If
            grd.Rows.Add(txtTosno.Text, s1, txtLaji.Text, txtKustP.Text, txtLsno.Text, k, sr, krtili, debtili, s2)
            If Not TapMonttako Then
                TapMonttako = True
                i = i - 1
            End If
            i = i + n

        Loop
    End Sub
#End Region

#Region "tulk_eurocard_csv Vanha taldania tyylinen"
    ''' <summary>
    ''' Parses an older card CSV where field 6 holds the date as yyyymmdd, field 3 the description
    ''' and field 14 the amount. Lines must have at least 15 fields.
    ''' </summary>
    Public Sub tulk_eurocard_csv()

        Dim t() As String = txtLahdeAineisto.Text.Split(vbLf)
        Dim s(), s57, summa, krtili, debtili As String
        Dim i As Integer = 0
        Dim p, m, d As String

        For i = 0 To UBound(t)
            s57 = t(i)
            If s57.Length > 5 Then
                s = s57.Split(";")
                d = s(6)
                If d.Length >= 8 Then

                    ' Val drops leading zeros, so "20200305" becomes "5.3.2020".
                    d = Val(d.Substring(6, 2)).ToString.Trim & "." &
                    Val(d.Substring(4, 2)).ToString.Trim & "." &
                    Val(d.Substring(0, 4)).ToString.Trim
                    p = s(3)
                    m = ""
                    summa = s(14)

                    ' Card rows use "****" for the card side instead of txtTili.
                    If summa.Contains("-") Then
                        krtili = "****"
                        debtili = "????"
                    Else
                        debtili = "****"
                        krtili = "????"
                    End If

                    summa = fe_KorvaaMerkki(summa, "-", "")
                    summa = Summana(summa)

                    grd.Rows.Add(txtTosno.Text, d, txtLaji.Text, txtKustP.Text, txtLsno.Text, p, m, krtili, debtili, summa)

                End If
            End If
        Next
    End Sub
#End Region

#Region "tulk_eurocard_csv_muoto2 25.03.2020"
    ''' <summary>
    ''' Parses a second card CSV layout: date as written in field 3, payer in field 2 and amount in
    ''' field 4.
    ''' </summary>
    Public Sub tulk_eurocard_csv_muoto2()
        Dim t() As String = txtLahdeAineisto.Text.Replace(vbCr, "").Split(vbLf)
        Dim s(), s57, summa, krtili, debtili As String
        Dim i As Integer

        Dim m, d As String
        Dim maksaja As String

        For i = 0 To UBound(t)
            s57 = t(i)
            If s57.Length > 5 Then
                s = s57.Split(";")
                d = s(3)
                ' Lines whose date field is shorter than eight characters, or does not start with
                ' a non-zero number, are skipped.
                If d.Length >= 8 And Val(d) <> 0 Then
                    maksaja = s(2)
                    m = ""
                    summa = s(4)

                    If summa.Contains("-") Then
                        krtili = "****"
                        debtili = "????"
                    Else
                        debtili = "****"
                        krtili = "????"
                    End If

                    summa = fe_KorvaaMerkki(summa, "-", "")
                    summa = Summana(summa)

                    grd.Rows.Add(txtTosno.Text, d, txtLaji.Text, txtKustP.Text, txtLsno.Text, maksaja, m, krtili, debtili, summa)

                End If
            End If
        Next

        Exit Sub

    End Sub
#End Region

#Region "tulk_mastercard_lasku_txt 04.03.2020 asti"
    ''' <summary>
    ''' Parses a plain-text card bill. Each transaction starts at a line accepted by fe_isdate,
    ''' which is stored as the date. The amount is line i+3 without its first character, and the
    ''' description is line i+6 from position 13.
    ''' </summary>
    Public Sub tulk_mastercard_lasku_txt()
        Dim t() As String = txtLahdeAineisto.Text.Split(vbLf)
        Dim krtili, debtili, s77 As String
        Dim i As Integer = 0
        Dim summa, summap As String

        Dim p, k As String
        Dim ln As String
        Do While i < UBound(t)
            p = t(i).Trim
            p = yhteiset.ilmanRivinvaihtoja(p)
            ' Skips lines until one passes fe_isdate. If none is left, the method ends.
            Do While Not fe_isdate(p)
                i = i + 1
                If i > UBound(t) Then Exit Do
                p = t(i).Trim
                p = yhteiset.ilmanRivinvaihtoja(p)
            Loop
            If i > UBound(t) Then Exit Sub
            k = t(i).Trim

            summa = t(i + 3).Substring(1).Trim
            summa = yhteiset.ilmanRivinvaihtoja(summa)

            ' Padding lets Substring(13) succeed on short lines.
            s77 = t(i + 6) & "                      "

            ln = s77.Substring(13).Trim
            ln = yhteiset.ilmanRivinvaihtoja(ln)

            summap = ""

            If summa.Contains("-") Then
                krtili = "****"
                debtili = "????"
            Else
                debtili = "****"
                krtili = "????"
            End If

            summa = fe_KorvaaMerkki(summa, "-", "")
            summa = Summana(summa)

            grd.Rows.Add(txtTosno.Text, k, txtLaji.Text, txtKustP.Text, txtLsno.Text, ln, summap, krtili, debtili, summa)
            ' Moves one line past the date line; the next search then skips the rest of this
            ' transaction because those lines are not dates.
            i = i + 1
        Loop
    End Sub
#End Region

End Class
