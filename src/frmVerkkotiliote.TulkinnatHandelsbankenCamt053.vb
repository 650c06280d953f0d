' Reads a bank statement pasted into txtLahdeAineisto and adds rows to grd, either from line-based
' statement text or from camt.053 XML. Each row holds the form's fixed fields (txtTosno, txtLaji,
' txtKustP, txtLsno), a date, counterparty text, a message, a debit column, a credit column and an
' amount. Where the form's account txtTili is written, it goes in the debit column for incoming
' money and in the credit column for outgoing money. The other column gets a "????" or "****"
' placeholder. Neither method clears grd, so new rows follow any already there.
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes each line on which tapahtumanPaivays finds a date as one transaction and reads its
    ''' amount, sign and payee from fixed character offsets around the decimal point.
    ''' </summary>
    Public Sub tulk_hand_yr_pdf_verkkotiliote_maal()
        Dim laus() As String
        Dim k As Integer
        Dim Tap_Kirjauspvm As String
        Dim nro As Integer
        Dim pp_kk_vvvv As String
        Dim pp As String


        ' Splitting on vbLf alone leaves any carriage return at the end of each line.
        laus = txtLahdeAineisto.Text.Split(vbLf)
        k = 0

        nro = 1
        Tap_Kirjauspvm = ""


        While k < UBound(laus) - 1
            Dim rivi, seuraava As String

            ' The ten padding spaces keep the fixed-offset Substring calls below inside the string
            ' near the line end.
            rivi = laus(k) & "          "

            ' Skips lines until one has a date. A KIRJAUSPÄIVÄ line met on the way sets the date
            ' for the next transaction only.
            Do While k < UBound(laus) And tapahtumanPaivays(rivi) = ""
                k += 1
                If laus(k).StartsWith("KIRJAUSPÄIVÄ") Then Tap_Kirjauspvm = laus(k).Substring(13, 8)
                rivi = laus(k) & "          "
            Loop

            ' Reaching the last line ends the method, so a date on that line adds no row.
            If k >= UBound(laus) Then Exit Sub

            pp_kk_vvvv = tapahtumanPaivays(rivi)

            ' The first four characters are read as DDMM, and the year comes from txtVuosi.
            pp_kk_vvvv = pp_kk_vvvv.Substring(0, 2) & "." & pp_kk_vvvv.Substring(2, 2) & "." & txtVuosi.Text

            If Tap_Kirjauspvm <> "" Then
                ' Reads the day at offset 0 and the month at offset 3 of the eight characters
                ' taken after the KIRJAUSPÄIVÄ prefix.
                pp_kk_vvvv = Tap_Kirjauspvm.Substring(0, 2) & "." & Tap_Kirjauspvm.Substring(3, 2) & "." & txtVuosi.Text
                Tap_Kirjauspvm = ""
            End If

            Dim Tapahtuma_Debit, Tapahtuma_Credit As String
            Tapahtuma_Debit = "????"
            Tapahtuma_Credit = "????"
            Dim eka_pilkku_sij As Integer = -1
            ' The result of fe_cposr minus one is used as a zero-based index of the decimal point.
            ' If the character after it is not a digit, the search is repeated on the text before
            ' it.
            If rivi.Contains(".") Then
                eka_pilkku_sij = fe_cposr(rivi, ".")
                eka_pilkku_sij = eka_pilkku_sij - 1
                Dim myöh As String = rivi.Substring(eka_pilkku_sij + 1, 1)
                If myöh <> "0" And Val(myöh) = 0 Then eka_pilkku_sij = fe_cposr(rivi.Substring(0, eka_pilkku_sij), ".") - 1
            End If

            If eka_pilkku_sij > 0 Then
                ' The sign sits four characters past the decimal point. A "+" puts the account in
                ' the debit column, and anything else puts it in the credit column.
                If rivi.Substring(eka_pilkku_sij + 4, 1) = "+" Then
                    Tapahtuma_Debit = txtTili.Text
                    Tapahtuma_Credit = "????"
                Else
                    Tapahtuma_Credit = txtTili.Text
                    Tapahtuma_Debit = "????"
                End If
            End If

            ' Keeps the text up to the second decimal digit, so the sign and anything after it
            ' drop out.
            Dim ttrivi As String = rivi.Substring(0, eka_pilkku_sij + 3).Trim
            Dim merk As String = ""
            Dim ii As Integer
            Dim mc As String
            ' Walks back from the end, keeping digits, spaces and minus signs, turning "." into
            ' "," and dropping "+". It stops at the first other character.
            For ii = ttrivi.Length - 1 To 0 Step -1
                mc = ttrivi.Substring(ii, 1)
                If Val(mc) <> 0 Or mc = "0" Or mc = "-" Or mc = " " Then merk = mc & merk : Continue For
                If mc = "." Then merk = "," & merk : Continue For
                If mc = "+" Then merk = merk : Continue For
                Exit For
            Next

            merk = merk.Trim
            If merk.Substring(0, 2) = ", " Then merk = merk.Substring(2)
            merk = merk.Trim
            merk = " " & merk

            ' The backward scan can take in the running number in front of the amount. For
            ' example, " 2 1 234,50" with nro 2 finds " 2 " at 1, and Substring(3) leaves "1
            ' 234,50".
            Dim hakuehto As String = " " & nro.ToString & " "
            Dim etusij As Integer = InStr(merk, hakuehto)
            If etusij > 0 Then etusij = etusij + Len(hakuehto) : merk = merk.Substring(etusij - 1)

            Dim hakuehto2 As String = " " & Trim("" & CStr(nro + 1)) & " "

            ' Also removes a leading next running number, for when the numbering is one ahead.
            If merk.StartsWith(hakuehto2) Then merk = merk.Substring(hakuehto2.Length)
            merk = SisainenTrim(merk)

            Dim pv As String

            pv = merk & "          "
            ' Text shaped like DD,MM,YY (a date whose dots became commas) is dropped together with
            ' its following space.
            If pv.Substring(2, 1) = "," And pv.Substring(5, 1) = "," Then merk = merk.Substring(8)

            ttrivi = tapahtumanPaivays(rivi)
            ' InStr gives the 1-based position of the leading space. Adding 6 and taking
            ' Substring(etusij - 1) starts just past a four-character date and its trailing space.
            etusij = InStr(rivi, " " & ttrivi & " ")

            pp = ""
            If etusij > 0 Then
                etusij = etusij + 6
                pp = rivi.Substring(etusij - 1)
                Dim osat = pp.Split("/"c)
                pp = osat(0).Trim
                ' Without a "/", trailing amount characters are trimmed off. For example, "SHOP
                ' 12.50-" becomes "SHOP".
                If UBound(osat) = 0 Then
                    Dim luku As Integer
                    luku = pp.Length - 1
                    mc = pp.Substring(luku, 1)
                    While luku > 0 And (mc = "+" Or mc = "-" Or mc = "." Or mc = " " Or mc = "0" Or Val(mc) <> 0)
                        luku = luku - 1
                        mc = pp.Substring(luku, 1)
                    End While
                    pp = pp.Substring(0, luku + 1)
                End If
            End If

            ' The message is taken from the line two below the date line, when the text has one.
            seuraava = ""
            If k + 2 <= UBound(laus) Then seuraava = laus(k + 2)

            merk = SisainenTrim(merk)
            grd.Rows.Add(txtTosno.Text, pp_kk_vvvv, txtLaji.Text, txtKustP.Text, txtLsno.Text, pp, seuraava,
            Tapahtuma_Debit, Tapahtuma_Credit, merk)
            ' nro follows the expected running number used to strip the amount text above.
            nro = nro + 1
            k += 1
        End While


    End Sub

    ''' <summary>
    ''' Reads camt.053 Ntry elements. An entry with several TxDtls gets a summary row followed by
    ''' one row per transaction, and any other entry gets a single row.
    ''' </summary>
    Public Sub tulk_camt053()
        Dim namspce As String
        Dim tied, p, t As String
        ' The text goes through a fixed temporary file under gJuurenPolku, which each call
        ' overwrites.
        Dim tied2 As String = gJuurenPolku & "~camt053.tmp"
        File.WriteAllText(tied2, txtLahdeAineisto.Text)
        Dim asetukset As New XmlReaderSettings()
        ' Ignoring DTDs and having no resolver means no external references are fetched while
        ' loading.
        asetukset.DtdProcessing = DtdProcessing.Ignore
        asetukset.XmlResolver = Nothing
        Dim xml As XDocument
        Using lukija As XmlReader = XmlReader.Create(tied2, asetukset)
            xml = XDocument.Load(lukija)
        End Using
        namspce = "{urn:iso:std:iso:20022:tech:xsd:camt.053.001.02}"

        Dim nodes = From node In xml.Descendants(namspce & "Ntry")

        ' When no namespaced Ntry exists, every later lookup uses unqualified names.
        If nodes.Count = 0 Then namspce = "" : nodes = From node In xml.Descendants(namspce & "Ntry")

        For Each node In nodes

            Dim maara As Integer = Val(node.Descendants(namspce & "NtryDtls").Descendants(namspce & "Btch").Descendants(namspce & "NbOfTxs").Value)

            Dim tapahtumat = From tapahtuma In node.Descendants(namspce & "NtryDtls").Descendants(namspce & "TxDtls")
            ' Failing that, TxDtls without a namespace are looked for. The namespace found above
            ' stays, so an entry without TxDtls still reads its own date and amount.
            If tapahtumat.Count = 0 Then tapahtumat = From tapahtuma In node.Descendants("NtryDtls").Descendants("TxDtls")

            ' An entry that has more than one TxDtls first gets a summary row holding the entry
            ' amount and its bank transaction code.
            If tapahtumat.Count > 1 Then

                p = node.Elements(namspce & "BookgDt").Elements(namspce & "Dt").Value
                If p Is Nothing Then p = node.Elements(namspce & "BookgDt").Elements(namspce & "DtTm").Value

                ' Rearranges the leading YYYY-MM-DD of Dt or DtTm into DD.MM.YYYY. The VB Value of
                ' an empty element sequence is Nothing, which makes the DtTm fallback possible.
                p = p.Substring(8, 2) & "." & p.Substring(5, 2) & "." & p.Substring(0, 4)
                Dim selite As String = ""


                If node.Elements(namspce & "CdtDbtInd").Value = "DBIT" Then
                    t = node.Elements(namspce & "BkTxCd").Elements(namspce & "Prtry").Elements(namspce & "Cd").Value
                    ' tied2, which held the temporary file path, is reused here for the credit
                    ' column.
                    tied2 = txtTili.Text : tied = "****"
                Else
                    t = node.Elements(namspce & "BkTxCd").Elements(namspce & "Prtry").Elements(namspce & "Cd").Value
                    tied = txtTili.Text : tied2 = "****"
                End If
                Dim summa As String = node.Elements(namspce & "Amt").Value

                grd.Rows.Add(txtTosno.Text, p, txtLaji.Text, txtKustP.Text, txtLsno.Text, t, selite, tied, tied2, summa)

                Dim tx As XElement


                For Each tx In tapahtumat
                    p = node.Elements(namspce & "BookgDt").Elements(namspce & "Dt").Value
                    If p Is Nothing Then p = node.Elements(namspce & "BookgDt").Elements(namspce & "DtTm").Value
                    p = p.Substring(8, 2) & "." & p.Substring(5, 2) & "." & p.Substring(0, 4)
                    Dim seliteEd As String
                    selite = ""

                    ' The creditor reference comes first, passed through ilmanEtunollia. When it
                    ' is missing, the unstructured remittance text is used, since VB compares
                    ' Nothing as equal to "".
                    selite = tx.Elements(namspce & "RmtInf").Elements(namspce & "Strd").Elements(namspce & "CdtrRefInf").Elements(namspce & "Ref").Value
                    If Not IsNothing(selite) Then
                        If Not IsDBNull(selite) Then
                            If selite.Length > 0 Then selite = ilmanEtunollia(selite)
                        End If
                    End If


                    If selite = "" Then selite = tx.Elements(namspce & "RmtInf").Elements(namspce & "Ustrd").Value


                    seliteEd = ""

                    ' Halves runs of spaces until nothing changes, so four spaces become two and
                    ' then one.
                    While seliteEd <> selite
                        seliteEd = selite
                        selite = selite.Replace("  ", " ")
                    End While

                    ' Transaction rows take the counterparty name from Cdtr for debits and from
                    ' Dbtr otherwise, and they hold only placeholders in both account columns.
                    If node.Elements(namspce & "CdtDbtInd").Value = "DBIT" Then
                        t = tx.Elements(namspce & "RltdPties").Elements(namspce & "Cdtr").Elements(namspce & "Nm").Value
                        tied2 = "****" : tied = "????"
                    Else
                        t = tx.Elements(namspce & "RltdPties").Elements(namspce & "Dbtr").Elements(namspce & "Nm").Value
                        tied = "****" : tied2 = "????"
                    End If

                    ' Each transaction row carries its own TxAmt, while the summary row carries
                    ' the entry total.
                    summa = tx.Elements(namspce & "AmtDtls").Elements(namspce & "TxAmt").Elements(namspce & "Amt").Value


                    grd.Rows.Add(txtTosno.Text, p, txtLaji.Text, txtKustP.Text, txtLsno.Text, t, selite, tied, tied2, summa)

                Next
            Else
                p = node.Elements(namspce & "BookgDt").Elements(namspce & "Dt").Value
                If p Is Nothing Then p = node.Elements(namspce & "BookgDt").Elements(namspce & "DtTm").Value
                p = p.Substring(8, 2) & "." & p.Substring(5, 2) & "." & p.Substring(0, 4)
                Dim seliteEd As String
                Dim selite As String
                selite = ""

                selite = node.Elements(namspce & "NtryDtls").Elements(namspce & "TxDtls").Elements(namspce & "RmtInf").Elements(namspce & "Strd").Elements(namspce & "CdtrRefInf").Elements(namspce & "Ref").Value
                ' Only a reference that Val reads as positive goes through ilmanEtunollia. Any
                ' other value still stops the fallbacks below unless it is empty.
                If Val(selite) > 0 Then selite = ilmanEtunollia(selite)

                If selite = "" Then
                    selite = node.Elements(namspce & "NtryDtls").Elements(namspce & "TxDtls").Elements(namspce & "Refs").Elements(namspce & "PmtInfId").Value

                    If Not IsNothing(selite) Then
                        If Not IsDBNull(selite) Then
                            If selite.Length > 0 Then selite = ilmanEtunollia(selite)
                        End If
                    End If

                End If

                ' Fallback order is batch payment ID, then unstructured text, then the bank
                ' transaction code. Each is tried only while the description is still empty.
                If selite = "" Then selite = node.Elements(namspce & "NtryDtls").Elements(namspce & "Btch").Elements(namspce & "PmtInfId").Value
                If selite = "" Then selite = node.Elements(namspce & "NtryDtls").Elements(namspce & "TxDtls").Elements(namspce & "RmtInf").Elements(namspce & "Ustrd").Value
                If selite = "" Then selite = node.Elements(namspce & "BkTxCd").Elements(namspce & "Prtry").Elements(namspce & "Cd").Value
                seliteEd = ""
                While seliteEd <> selite
                    seliteEd = selite
                    selite = selite.Replace("  ", " ")
                End While

                If node.Elements(namspce & "CdtDbtInd").Value = "DBIT" Then
                    t = node.Elements(namspce & "NtryDtls").Elements(namspce & "TxDtls").Elements(namspce & "RltdPties").Elements(namspce & "Cdtr").Elements(namspce & "Nm").Value
                    tied2 = txtTili.Text : tied = "????"
                Else
                    t = node.Elements(namspce & "NtryDtls").Elements(namspce & "TxDtls").Elements(namspce & "RltdPties").Elements(namspce & "Dbtr").Elements(namspce & "Nm").Value
                    tied = txtTili.Text : tied2 = "????"
                End If
                ' The single row uses the entry-level amount, even when one TxDtls exists.
                Dim summa As String = node.Elements(namspce & "Amt").Value

                grd.Rows.Add(txtTosno.Text, p, txtLaji.Text, txtKustP.Text, txtLsno.Text, t, selite, tied, tied2, summa)

            End If

        Next

    End Sub

End Class
