' Turns the statement text in txtLahdeAineisto into rows of grd, with one routine for camt.053 XML
' and three for plain text with one line per entry. Each routine adds the same ten columns:
' txtTosno, a dd.mm date with a year, txtLaji, txtKustP, txtLsno, two description fields, a debit
' and a credit account (one is txtTili and the other "????"), and the amount. The text routines
' take the year from txtVuosi and find entry lines through tapahtumanPaivays_alands or
' tapahtumanPaivays. None of these routines clears grd, so each call adds to the rows already
' there.
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports System.Collections.Generic

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    Sub ex_tulk_camt053()
        Dim strFilepath As String = Globalit.gJuurenPolku & "~camt053.tmp"

        ' The text is written to a file under Globalit.gJuurenPolku and read back, so XmlReader
        ' can be given its settings. A second run overwrites the same file.
        Dim sw As New StreamWriter(strFilepath)
        sw.Write(Me.txtLahdeAineisto.Text)
        sw.Close()

        Dim asetukset As New XmlReaderSettings()
        ' With DTD processing prohibited, a document that has a DOCTYPE throws an XmlException
        ' instead of loading. With no resolver, no external resource is fetched.
        asetukset.DtdProcessing = DtdProcessing.Prohibit
        asetukset.XmlResolver = Nothing
        asetukset.IgnoreWhitespace = True

        Dim myxml As XDocument
        Using lukija As XmlReader = XmlReader.Create(strFilepath, asetukset)
            myxml = XDocument.Load(lukija)
        End Using

        ' Every element name below is built as cns plus a local name. If cns is cleared, the same
        ' lookups match documents that have no namespace.
        Dim cns As String = "{urn:iso:std:iso:20022:tech:xsd:camt.053.001.02}"

        Dim merkinnat As IEnumerable(Of XElement)
        merkinnat = From n In myxml.Descendants(cns + "Ntry")
        ' If no Ntry is found in the namespace, the search is repeated without one. If that also
        ' finds nothing, the loop adds no rows.
        If merkinnat.Count = 0 Then
            cns = ""
            merkinnat = From n In myxml.Descendants(cns + "Ntry")

        End If

        Dim nd As XElement
        Dim t0 As String
        Dim selite1, selite2, summa1 As String
        Dim TiliD, TiliS As String
        For Each nd In merkinnat
            ' In Visual Basic, .Value on a sequence of elements gives the first element's text, or
            ' Nothing when there is none. That is why a missing Dt falls back to DtTm.
            t0 = nd.Elements(cns + "BookgDt").Elements(cns + "Dt").Value
            If t0 Is Nothing Then t0 = nd.Elements(cns + "BookgDt").Elements(cns + "DtTm").Value
            ' This needs BookgDt/Dt or BookgDt/DtTm with at least 10 characters, starting
            ' yyyy-mm-dd, which is reordered to dd.mm.yyyy. A missing or shorter value throws.
            t0 = t0.Substring(8, 2) & "." & t0.Substring(5, 2) & "." & t0.Substring(0, 4)

            selite1 = ""
            selite1 = nd.Elements(cns + "NtryDtls").Elements(cns + "TxDtls").Elements(cns + "Refs").Elements(cns + "PmtInfId").Value
            If Not IsNothing(selite1) Then
                If Not IsDBNull(selite1) Then
                    If selite1.Length > 0 Then selite1 = ilmanEtunollia(selite1)
                End If
            End If

            ' In Visual Basic, Nothing = "" is True, so a missing element also falls through. The
            ' order is Refs/PmtInfId, Btch/PmtInfId, RmtInf/Ustrd, then BkTxCd/Prtry/Cd.
            If selite1 = "" Then selite1 = nd.Elements(cns + "NtryDtls").Elements(cns + "Btch").Elements(cns + "PmtInfId").Value
            If selite1 = "" Then selite1 = nd.Elements(cns + "NtryDtls").Elements(cns + "TxDtls").Elements(cns + "RmtInf").Elements(cns + "Ustrd").Value
            If selite1 = "" Then selite1 = nd.Elements(cns + "BkTxCd").Elements(cns + "Prtry").Elements(cns + "Cd").Value


            ' Each pass halves runs of spaces until nothing changes, so "a    b" becomes "a  b"
            ' and then "a b". A Nothing value equals "", so the loop does not run.
            Dim s1 As String = ""
            Do While s1 <> selite1
                s1 = selite1
                selite1 = selite1.Replace("  ", " ")
            Loop
            ' For a debit, the counterparty is the creditor and txtTili goes in the credit column.
            ' Any other indicator takes the debtor name and puts txtTili in the debit column.
            If nd.Elements(cns + "CdtDbtInd").Value = "DBIT" Then
                selite2 = nd.Elements(cns + "NtryDtls").Elements(cns + "TxDtls").Elements(cns + "RltdPties").Elements(cns + "Cdtr").Elements(cns + "Nm").Value
                TiliS = txtTili.Text
                TiliD = "????"
            Else
                selite2 = nd.Elements(cns + "NtryDtls").Elements(cns + "TxDtls").Elements(cns + "RltdPties").Elements(cns + "Dbtr").Elements(cns + "Nm").Value
                TiliD = txtTili.Text
                TiliS = "????"
            End If

            ' The amount text is copied unsigned and unconverted. Its direction is shown only by
            ' which account column holds txtTili.
            summa1 = nd.Elements(cns + "Amt").Value
            grd.Rows.Add(txtTosno.Text, t0, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite2, selite1, TiliD, TiliS, summa1)

        Next ' (t)
    End Sub

    Sub tulk_alands_yr_pdf_verkkotiliote_maal()
        Dim strR As String
        Dim i As Integer, lasku As Long
        Dim t0 As String
        Dim selite1, selite2, summa1 As String
        Dim sel2, tp, summa2 As String
        Dim p1 As Integer
        Dim TiliD, TiliS As String

        strR = txtLahdeAineisto.Text
        ' Splitting on LF alone leaves any CR at the end of each row.
        Dim rows() As String = strR.Split(vbLf)

        i = 0
        lasku = 0
        Do While i < UBound(rows, 1) - 1
            selite1 = rows(i) & Space(10)

            ' Skips forward to the next row for which tapahtumanPaivays_alands returns text. The
            ' ten padding spaces keep the fixed-offset reads below inside the string.
            Do While i < UBound(rows, 1) And tapahtumanPaivays_alands(selite1) = ""
                i = i + 1
                selite1 = rows(i) & Space(10)
            Loop
            ' Reaching the last row without a date ends the whole scan.
            If i >= UBound(rows, 1) Then Exit Do

            t0 = tapahtumanPaivays_alands(selite1)
            ' The first two characters of the returned date become the day and the next two the
            ' month.
            t0 = t0.Substring(0, 2) & "." & t0.Substring(2, 2) & "." & txtVuosi.Text

            p1 = InStr(selite1, " " & tapahtumanPaivays_alands(selite1) & " ")

            selite2 = ""
            If p1 > 0 Then
                ' InStr is one-based, so p1 + 6 followed by Substring(p1 - 1) starts just past the
                ' space, the date and the second space. This assumes a four-character date.
                p1 = p1 + 6
                selite2 = selite1.Substring(p1 - 1)


                Dim x As String
                Dim p As Integer
                ' Walks back from the end past digits, signs, dots and spaces, then cuts after the
                ' first other character, so "VUOKRA 250.00-" becomes "VUOKRA". The walk stops at
                ' index 0.
                p = selite2.Length - 1
                x = selite2.Substring(p, 1)

                Do While p > 0 And (x = "+" Or x = "-" Or x = "." Or x = " " Or x = "0" Or Val(x) <> 0)
                    p = p - 1
                    x = selite2.Substring(p, 1)

                Loop

                selite2 = selite2.Substring(0, p + 1)
            End If


            sel2 = ""
            tp = ""
            p1 = -1

            ' lasku counts dated rows from 1. The text is split at " lasku ": the part before
            ' becomes the description and the part after becomes the amount text. If the number is
            ' not there, both stay empty.
            lasku = lasku + 1
            If selite2.Contains(" " & lasku & " ") Then
                p1 = InStr(selite2, " " & lasku & " ")
                If p1 > 0 Then
                    sel2 = selite2.Substring(0, p1 - 1)
                    tp = selite2.Substring(p1 - 1 + Len(" " & lasku & " "))
                End If
            End If

            selite2 = sel2

            summa2 = tp


            ' Any minus sign puts txtTili in the credit column. Otherwise txtTili goes in the
            ' debit column, including when the amount text is empty.
            If summa2.Contains("-") Then
                TiliS = txtTili.Text
                TiliD = "????"
            Else
                TiliD = txtTili.Text
                TiliS = "????"
            End If

            ' Signs, spaces and dots are removed before Summana, so the direction is carried only
            ' by the account columns.
            summa2 = fe_KorvaaMerkki(summa2, "-", "")
            summa2 = fe_KorvaaMerkki(summa2, "+", "")
            summa2 = fe_KorvaaMerkki(summa2, " ", "")
            summa2 = fe_KorvaaMerkki(summa2, ".", "")
            summa2 = Summana(summa2)

            ' A dated row on the last line but one has no row two below, and gets no message.
            If i + 2 <= UBound(rows, 1) Then selite1 = rows(i + 2) Else selite1 = ""

            selite1 = ilmanEtunollia(selite1)
            grd.Rows.Add(txtTosno.Text, t0, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite2, selite1, TiliD, TiliS, summa2)

            ' Only one row is advanced, so the next search starts right after this dated row.
            i = i + 1 'laskuri
        Loop


    End Sub

    Sub tulk_alands_yr_pdf_verkkotiliote_maal2()
        ' maaliskuu
        Dim strR As String
        ' "0000" marks that no booking date has been seen yet. vk is only used to rebuild the rows
        ' starting with "JE VIITESUORITUSPALV.,PANO".
        Dim vk As String = "0000"
        Dim i As Long, p As Integer, lask, lask_ai, lask_vp As Long
        Dim t0 As String
        Dim selite1, selite2, summa1, seli2 As String
        Dim aa() As String
        Dim siv() As String
        Dim TiliD, TiliS As String

        strR = txtLahdeAineisto.Text
        Dim vRows() As String = strR.Split(vbLf)

        i = 0

        ' The last row is never examined, because the loop stops before UBound.
        Do While i < UBound(vRows)
            '  ensin "kirjauspäivä"

            If Len(vRows(i)) > 20 Then
                If vRows(i).Substring(0, 13) = "KIRJAUSPÄIVÄ " Then
                    ' Takes characters 13–14 and 16–17 and skips the separator, so "ab.cd" becomes
                    ' "abcd".
                    vk = vRows(i).Substring(13, 2) & vRows(i).Substring(16, 2)
                End If
            End If

            If Len(vRows(i)) > 28 Then
                If vRows(i).Substring(0, 26) = "JE VIITESUORITUSPALV.,PANO" Then
                    ' Inserting vk as the second token lets this row match the four-digit branch
                    ' below, with "JE" as its first token. Substring(27) drops the 26-character
                    ' prefix and one more character.
                    vRows(i) = "JE " & vk & " VIITESUORITUSPALV.,PANO " & vRows(i).Substring(27)
                End If
            End If

            ' The split is on single spaces, so repeated spaces give empty tokens and shift the
            ' token positions.
            siv = vRows(i).Split(" ")
            If UBound(siv) >= 4 Then
                ' First row type: token 1 is one of the codes A, AP, J, JE or K, token 2 is the
                ' date, and the last token carries the sign.
                If (siv(1) = "A" Or siv(1) = "AP" Or siv(1) = "J" Or siv(1) = "JE" Or siv(1) = "K") And
                        (siv(UBound(siv)).Contains("+") Or siv(UBound(siv)).Contains("-")) Then


                    t0 = siv(2).Substring(0, 2) & "." & siv(2).Substring(2, 2) & "." & txtVuosi.Text

                    If vk = "0000" Then vk = siv(2)

                    selite1 = ""
                    If UBound(siv) >= 5 Then
                        ' The description joins tokens 3 up to the last but two, leaving out the
                        ' last two tokens. With exactly five tokens the guard leaves it empty.
                        For p = 3 To UBound(siv) - 2
                            selite1 = selite1 & siv(p) & " "
                        Next
                    End If
                    selite1 = selite1.Trim
                    summa1 = siv(UBound(siv))
                    ' The message is the row two below, or empty when that row does not exist.
                    If i + 2 <= UBound(vRows) Then selite2 = ilmanEtunollia(vRows(i + 2)) Else selite2 = ""

                    If summa1.Contains("-") Then
                        TiliS = txtTili.Text
                        TiliD = "????"
                    Else
                        TiliD = txtTili.Text
                        TiliS = "????"
                    End If

                    summa1 = fe_KorvaaMerkki(summa1, ".", "") ' euromäärän pilkku piste
                    summa1 = fe_KorvaaMerkki(summa1, "-", "")
                    summa1 = fe_KorvaaMerkki(summa1, "+", "")
                    summa1 = Summana(summa1)

                    grd.Rows.Add(txtTosno.Text, t0, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite1, selite2, TiliD, TiliS, summa1)

                ElseIf siv(1).Length = 4 And vainNumerot(siv(1)) = siv(1) And (siv(UBound(siv)).Contains("+") Or siv(UBound(siv)).Contains("-")) Then

                    ' Second row type: token 1 is a four-digit date and the description starts at
                    ' token 2.
                    t0 = siv(1).Substring(0, 2) & "." & siv(1).Substring(2, 2) & "." & txtVuosi.Text

                    If vk = "0000" Then vk = siv(1)

                    selite1 = ""
                    For p = 2 To UBound(siv) - 2
                        selite1 = selite1 & siv(p) & " "
                    Next
                    selite1 = selite1.Trim


                    summa1 = siv(UBound(siv))
                    ' For JE rows, including the rebuilt ones above, the message is the very next
                    ' row, trimmed.
                    If siv(0) = "JE" Then
                        selite2 = Trim(vRows(i + 1))
                    ElseIf i + 2 <= UBound(vRows) Then
                        selite2 = ilmanEtunollia(vRows(i + 2))
                    Else
                        selite2 = ""
                    End If


                    If summa1.Contains("-") Then
                        TiliS = txtTili.Text
                        TiliD = "????"
                    Else
                        TiliD = txtTili.Text
                        TiliS = "????"
                    End If

                    summa1 = fe_KorvaaMerkki(summa1, ".", "") ' euromäärän pilkku piste
                    summa1 = fe_KorvaaMerkki(summa1, "-", "")
                    summa1 = fe_KorvaaMerkki(summa1, "+", "")
                    summa1 = Summana(summa1)

                    grd.Rows.Add(txtTosno.Text, t0, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite1, selite2, TiliD, TiliS, summa1)

                End If

            End If

            i = i + 1
        Loop

    End Sub

    Sub tulk_aktia_yr_pdf_verkkotiliote_maal()
        Dim strR As String
        strR = txtLahdeAineisto.Text
        ' Carriage returns are removed first, so rows end cleanly at LF.
        strR = strR.Replace(vbCr, "")
        Dim rows() As String = strR.Split(vbLf)
        Dim i, ii As Integer
        Dim vk As String
        Dim t0 As String
        Dim selite1, TiliD, selite0, summa1, s1, TiliS As String
        Dim laji As Integer
        Dim p, p2 As Integer
        Dim p1 As Integer
        Dim iie As Long
        Dim aa() As String
        Dim laske_vk As Integer
        Dim laske_kpv As Long

        i = 0
        ii = 1
        laske_kpv = i

        vk = ""
        Do While i < UBound(rows) - 1

            selite1 = rows(i) & Space(10)
            ' While it looks for the next dated row, it remembers the 8 characters after any
            ' KIRJAUSPÄIVÄ header.
            Do While i < UBound(rows) And tapahtumanPaivays(selite1) = ""
                i = i + 1
                If rows(i).StartsWith("KIRJAUSPÄIVÄ") Then
                    vk = rows(i).Substring(13, 8)
                End If

                selite1 = rows(i) & Space(10)

            Loop
            If i >= UBound(rows) Then Exit Sub

            ' Counts the rows from this entry to the next dated row, or to the last row. iie later
            ' picks which row holds the message.
            laske_vk = i + 1

            Dim ss1 As String = rows(laske_vk) & Space(10)
            Do While laske_vk < UBound(rows) And tapahtumanPaivays(ss1) = ""
                laske_vk = laske_vk + 1
                ss1 = rows(laske_vk) & Space(10)
            Loop


            iie = laske_vk - i

            laske_kpv = i


            t0 = tapahtumanPaivays(selite1)

            ' The two character pairs are swapped before formatting, so "abcd" becomes "cdab" and
            ' then "cd.ab.year".
            t0 = t0.Substring(2, 2) & t0.Substring(0, 2)
            t0 = t0.Substring(0, 2) & "." & t0.Substring(2, 2) & "." & txtVuosi.Text

            ' A pending header date overrides the entry date once and is then cleared, so it
            ' applies only to the first entry after the header.
            If vk <> "" Then
                t0 = vk.Substring(0, 2) & "." & vk.Substring(3, 2) & "." & txtVuosi.Text
                vk = ""
            End If

            TiliD = "????"
            TiliS = "????"

            p = -1

            ' p is set one below the position fe_cposr gives for ".". If the character after p is
            ' neither a digit nor "0", the search is repeated on the text before p. When no "." is
            ' found, p stays -1 and both accounts remain "????".
            If selite1.Contains(".") Then
                p = fe_cposr(selite1, ".")
                p = p - 1

                s1 = selite1.Substring(p + 1, 1)

                If s1 <> "0" And Val(s1) = 0 Then
                    p = fe_cposr(selite1.Substring(0, p), ".") - 1
                End If

            End If

            If p > 0 Then

                ' The sign sits four characters after p, right after the two decimals.
                If selite1.Substring(p + 4, 1) = "+" Then
                    TiliD = txtTili.Text
                    TiliS = "????"
                Else
                    TiliS = txtTili.Text
                    TiliD = "????"
                End If

            End If

            ' Takes the first p + 3 characters. When p is -1, this is the first two characters.
            summa1 = selite1.Substring(0, p + 3).Trim

            Dim s2 As String = ""

            ' Reads from the end, keeping digits, minus signs and spaces, turning dots into commas
            ' and dropping plus signs, and stops at any other character. For example, "OSTO 12.5"
            ' gives " 12,5".
            For p1 = summa1.Length - 1 To 0 Step -1
                Dim kir As String = summa1.Substring(p1, 1)
                If Val(kir) <> 0 Or kir = "0" Or kir = "-" Or kir = " " Then
                    s2 = kir & s2
                ElseIf kir = "." Then
                    s2 = "," & s2
                ElseIf kir = "+" Then
                    s2 = s2
                Else
                    Exit For
                End If
            Next

            ' A leading " n " holding the next entry's number (ii + 1) is removed, then a leading
            ' ", ".
            s1 = " " & Trim("" & (ii + 1)) & " "
            If s2.StartsWith(s1) Then s2 = s2.Substring(s1.Length)
            s2 = s2.Trim

            If s2.StartsWith(", ") Then s2 = s2.Substring(2)
            s2 = s2.Trim

            s2 = " " & s2

            ' The text up to and including " ii " (this entry's number) is dropped, leaving what
            ' follows it.
            s1 = " " & ii.ToString & " "
            p1 = InStr(s2, s1)
            If p1 > 0 Then
                p1 = p1 + Len(s1)

                s2 = s2.Substring(p1 - 1)
            End If

            s2 = SisainenTrim(s2)


            s1 = s2 & Space(10)

            ' The padding keeps both index reads in range. When characters 2 and 5 are commas, the
            ' first eight characters are dropped.
            If s1.Substring(2, 1) = "," And s1.Substring(5, 1) = "," Then
                s2 = s2.Substring(8)
            End If

            s1 = tapahtumanPaivays(selite1)

            p1 = InStr(selite1, " " & s1 & " ")

            selite0 = ""
            If p1 > 0 Then
                ' As in the routine above, +6 skips the space, a four-character date and a space.
                ' Only the part before any "/" is kept.
                p1 = p1 + 6

                selite0 = selite1.Substring(p1 - 1)

                aa = selite0.Split("/")

                selite0 = aa(0).Trim


                ' Trailing amount characters are stripped only when there was no "/".
                If UBound(aa) = 0 Then



                    Dim x As String
                    p = selite0.Length - 1
                    x = selite0.Substring(p, 1)

                    Do While p > 0 And (x = "+" Or x = "-" Or x = "." Or x = " " Or x = "0" Or Val(x) <> 0)
                        p = p - 1
                        x = selite0.Substring(p, 1)

                    Loop

                    selite0 = selite0.Substring(0, p + 1)
                End If

            End If


            ' The message row depends on the gap to the next entry: a gap of 1 or 2 gives no
            ' message, and a gap of 4 uses row i + 2. Larger or other gaps start from row i + 2
            ' and move on to later rows when certain markers appear.
            If rows(i).Contains(" JE ") Then
                selite1 = rows(i + 1).Trim
            ElseIf iie = 1 Then
                selite1 = ""
            ElseIf iie = 2 Then
                selite1 = ""
            ElseIf iie = 4 Then
                selite1 = rows(i + 2).Trim
            Else
                selite1 = rows(i + 2).Trim

                p2 = 2
                If vainNumerot(selite1) <> selite1 And Not selite1.StartsWith("PROVISIO") Then
                    selite1 = rows(i + 3).Trim
                    p2 = 3
                End If
                If selite1.ToLower.Contains("fihh") Or selite1.ToLower.Contains("fi22") Or selite1.ToLower.Contains("luottokunta") Or selite1.ToLower.Contains("nets") Then
                    selite1 = rows(i + 4).Trim
                    p2 = 4
                End If
                If selite1.ToLower.Contains("alv-%") Then selite1 = rows(i + 2).Trim
                If selite1.ToLower.Contains("maksajan viite") Then selite1 = rows(i + p2 + 1).Trim
            End If

            ' Val reads the leading digits of up to three characters as the entry code. For
            ' example, "702 X" gives 702, and non-numeric text gives 0.
            Dim lj As Integer
            If selite0.Length < 3 Then
                lj = Val(selite0)
            Else
                lj = Val(selite0.Substring(0, 3))
            End If

            If lj = 720 Then
                selite1 = rows(i + 2)
            End If

            If lj = 710 Then
                selite1 = ""
            End If

            ' Codes from 700 to 799 have their first four characters removed, which is the code
            ' and its space. This happens before the check for code 702.
            If lj >= 700 And lj <= 799 Then
                selite0 = Mid(selite0, 5)
            End If

            If lj = 702 Then
                If rows(i + 1).Trim.StartsWith("LÄHTEVÄT") Then
                    selite0 = rows(i + 1)
                    selite1 = rows(i + 2)
                End If
            End If

            ' A "760 " anywhere in the next row overrides every earlier choice of message.
            If rows(i + 1).Contains("760 ") Then
                selite1 = "PANKKITAKAUSPROVISIO"
            End If


            s2 = SisainenTrim(s2)


            grd.Rows.Add(txtTosno.Text, t0, txtLaji.Text, txtKustP.Text, txtLsno.Text, selite0, selite1, TiliD, TiliS, s2)


            ' ii numbers the entries from 1. It matches the entry numbers removed from the amount
            ' text above.
            ii = ii + 1
            i = i + 1
        Loop
    End Sub


End Class
