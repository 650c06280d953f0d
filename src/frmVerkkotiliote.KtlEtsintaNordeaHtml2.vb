' Parses dates and pasted bank-statement text into the grid grd, and keeps the table in
' dsVastatilit in step with the .vas XML file it was loaded from or saved to. The three tulk_
' parsers split txtLahdeAineisto into lines and find each record by its "dd.mm." date line. Each
' record adds one ten-column row: txtTosno, date, txtLaji, txtKustP, txtLsno, description,
' message, maksaja, saaja and amount. The cmdKTL handler reads columns 1, 5, 6, 7 and 9 of those
' rows back to write a fixed-width file. The interpretation search clicks cmdTulkitse once per
' combination of three combo boxes and relies on mTulkintaTulos to stop. The open and new handlers
' keep lblVastatilitiedosto and mTartteeTallentaaVastatilit matched to the file the table belongs
' to.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.IO.Ports
Imports System.Xml
Imports System.Xml.Serialization

Partial Public Class frmVerkkotiliote
    Inherits Form

    ''' <summary>
    ''' Returns a day and month as the four characters "ddmm", or "" when none is found. A line
    ''' qualifies only if it holds a comma and a "-" or "+" and has a four-digit field bounded by
    ''' spaces. Because And and Or here evaluate every operand, a line that passes the first test
    ''' must be at least 26 characters long for the Substring calls.
    ''' </summary>
    Function tapahtumanPaivays_alands(t As String) As String
        If t.Contains(",") And (t.Contains("-") Or t.Contains("+")) Then
        Else
            Return ""
        End If
        ' And binds tighter than Or, so this reads as (spaces at 18 and 23 with digits 19–22) Or
        ' (spaces at 20 and 25 with digits 21–24).
        If t.Substring(18, 1) = " " And t.Substring(23, 1) = " " And vainNumerot(t.Substring(19, 4)) = t.Substring(19, 4) Or t.Substring(20, 1) = " " And t.Substring(25, 1) = " " And vainNumerot(t.Substring(21, 4)) = t.Substring(21, 4) Then
            Dim lk As String
            Dim pp As Integer
            Dim kk As Integer

            ' Markers are tried in the order " A ", " J ", " K ". A marker that is present with a
            ' valid date returns the four characters after it, and one with an invalid date moves
            ' on to the next marker. The first absent marker falls back to the fixed field at 19.
            For I As Integer = 1 To 3
                lk = Choose(I, " A ", " J ", " K ")
                If t.Contains(lk) Then
                    ' InStr is 1-based, so InStr(t, lk) + 2 used as a 0-based index is the first
                    ' character after the three-character marker. For "... A 0503 ..." this gives
                    ' pp = 5 and kk = 3 and returns "0503".
                    pp = Val(t.Substring(InStr(t, lk) + 2, 2))
                    kk = Val(t.Substring(InStr(t, lk) + 4, 2))
                    If pp >= 1 And pp <= 31 And kk >= 1 And kk <= 12 Then Return t.Substring(InStr(t, lk) + 2, 4)
                Else
                    pp = Val(t.Substring(19, 2))
                    kk = Val(t.Substring(21, 2))
                    If pp >= 1 And pp <= 31 And kk >= 1 And kk <= 12 Then Return t.Substring(19, 4)
                End If
            Next
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Reads a ddmm pair at 0-based position 23 of lines longer than 28 characters. The four
    ''' characters are returned unchanged when the day is 1–31 and the month 1–12, otherwise "". A
    ''' field that starts with a non-digit gives Val 0 and fails the range test.
    ''' </summary>
    Function htmlTapahtumanPaivays(t As String) As String
        Dim pp As Integer
        Dim kk As Integer
        If t.Length > 23 + 5 Then
            pp = Val(t.Substring(23, 2))
            kk = Val(t.Substring(25, 2))
            If pp >= 1 And pp <= 31 And kk >= 1 And kk <= 12 Then Return t.Substring(23, 4)
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Keeps only the digits and any "&amp;" characters of a, in their order; spaces, signs, dots
    ''' and letters are dropped. A single non-digit character gives Val 0, so the "0" test is what
    ''' keeps zeros. For example "Viite 00 1234" gives "001234", and an empty string gives "".
    ''' Callers compare the result with the input to test whether a text is all digits.
    ''' </summary>
    Function vainNumerot(a As String) As String
        Dim j As Integer
        vainNumerot = ""
        For j = 0 To a.Length - 1
            Dim m As String = a.Substring(j, 1)
            If m = "&" Then
                vainNumerot += m
            ElseIf m = "0" Or Val(m) <> 0 Then
                vainNumerot += m
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns a from its first non-zero character on, so "000120" gives "120". An empty or
    ''' all-zero string gives "", because the function value starts as "" and is only set when a
    ''' non-zero character is found.
    ''' </summary>
    Function ilmanEtunollia(a As String) As String
        Dim j As Integer
        ilmanEtunollia = ""

        j = 0
        Do While j < a.Length
            If a.Substring(j, 1) <> "0" Then
                ilmanEtunollia = a.Substring(j)
                Exit Do
            End If
            j += 1
        Loop

    End Function


    ''' <summary>
    ''' Loads the file named in the current cell of grdViimeisimmatVastatilitiedostot into
    ''' dsVastatilit, first storing the current table. If the label names a file, the table is
    ''' written there without asking when nothing is marked unsaved, or after a Yes when it is. A No
    ''' falls through to the save dialog so another name can be picked. Cancelling that dialog skips
    ''' the save but still loads the new file.
    ''' </summary>
    Private Sub cmdAvaaViimeisimmista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAvaaViimeisimmista.Click
        ' The label must hold at least seven characters for this Substring; the "(avatun"
        ' placeholder sends the table straight to the save dialog.
        If Not lblVastatilitiedosto.Text.Substring(0, 7) = "(avatun" Then
            If mTartteeTallentaaVastatilit Then
                If MsgBox("Tallennetaanko vastatilimääritykset vanhan " & lblVastatilitiedosto.Text & "-tiedoston päälle?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    dsVastatilit.WriteXml(lblVastatilitiedosto.Text, XmlWriteMode.IgnoreSchema)
                    mTartteeTallentaaVastatilit = False
                    ' The table is already stored, so the jump skips the save dialog.
                    GoTo a
                End If
            Else
                dsVastatilit.WriteXml(lblVastatilitiedosto.Text, XmlWriteMode.IgnoreSchema)
                mTartteeTallentaaVastatilit = False
                GoTo a
            End If
        End If
        Dim ofd As New SaveFileDialog()
        ofd.InitialDirectory = gJuurenPolku
        ofd.Filter = "Vastatilimääritykset (*.vas)|*.vas|Kaikki tiedostot (*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True

        If ofd.ShowDialog() = DialogResult.OK Then
            dsVastatilit.WriteXml(ofd.FileName, XmlWriteMode.IgnoreSchema)
            lblVastatilitiedosto.Text = ofd.FileName
            mTartteeTallentaaVastatilit = False
        End If
a:
        Try

            ' Clearing before ReadXml keeps rows from the previous file from being merged with the
            ' loaded ones.
            dsVastatilit.Clear()
            dsVastatilit.ReadXml(grdViimeisimmatVastatilitiedostot.CurrentCell.Value)
            lblVastatilitiedosto.Text = grdViimeisimmatVastatilitiedostot.CurrentCell.Value
            mTartteeTallentaaVastatilit = False
        Catch Exx As Exception
            MessageBox.Show(Err.Description)
            ' The table was cleared above, so no file is named for it any more: a later save asks
            ' for a name instead of writing the empty table over the old file.
            lblVastatilitiedosto.Text = "(avatun tiedoston nimi)"
        End Try


    End Sub

    ''' <summary>
    ''' After a confirmation that defaults to No, this empties dtVastatilit and asks where to store
    ''' the empty table. A chosen file is written at once and becomes the current file.
    ''' </summary>
    Private Sub cmdUusi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUusi.Click
        If MsgBox("Tyhjennetäänkö vastatilitaulukko?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
            ' The table is cleared before the dialog; cancelling leaves it empty with no file
            ' named, so the old file is not overwritten later.
            dtVastatilit.Clear()

            Dim ofd As New SaveFileDialog()
            ofd.InitialDirectory = gJuurenPolku
            ofd.Filter = "Vastatilimääritykset (*.vas)|*.vas|Kaikki tiedostot (*.*)|*.*"
            ofd.FilterIndex = 1
            ofd.RestoreDirectory = True

            If ofd.ShowDialog() = DialogResult.OK Then
                dsVastatilit.WriteXml(ofd.FileName, XmlWriteMode.IgnoreSchema)
                lblVastatilitiedosto.Text = ofd.FileName
                mTartteeTallentaaVastatilit = False
            Else
                lblVastatilitiedosto.Text = "(avatun tiedoston nimi)"
            End If
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Writes a fixed-width text file from the grid rows whose column 7 equals txtTili. It has a
    ''' header line starting "0" that holds the service code typed into the InputBox, one line
    ''' starting "3" per qualifying row, and a trailer line starting "9". A row needs a non-empty
    ''' message of digits only, plus a non-empty column 5 and column 9. The result replaces any
    ''' earlier ~ktltulo.txt under gJuurenPolku and is then opened.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKTL.Click
        Dim j, putk, v As Integer
        Dim ro As String
        Dim tied As String = gJuurenPolku & "~ktl.tmp"
        Dim pt, vi, km As String
        Dim t As String = ""
        pt = InputBox("Palvelutunnus", "")
        t += "0" + Space(12) + va(pt, 9) + "1" + va(pt, 9) + "Taldania Tapahtumat Netistä -ohjelman luoma apuaineisto" & ControlChars.NewLine

        j = 0
        putk = 0
        Do While j < grd.Rows.Count
            If grd.Item(7, j).Value = txtTili.Text Then
                ' Column 5 is trimmed in the grid itself, not just in the output, so the row's
                ' visible text changes too.
                grd.Item(5, j).Value = grd.Item(5, j).Value.trim
                ro = grd.Item(6, j).Value
                ro = ro.Replace(vbLf, "")
                ro = ro.Replace(vbCr, "")
                ro = ro.Trim
                ' vainNumerot keeps only digits and "&", so this equality holds just for messages
                ' made of those characters; free-text messages are skipped.
                If ro = vainNumerot(ro) Then
                    ' vi starts as the last two digits of the year from column 1, so 2024 gives
                    ' "24". Month and day are then appended after each passes through no with
                    ' width 2.
                    v = Year(grd.Item(1, j).Value)
                    vi = v.ToString.Substring(2, 2)
                    Dim kk As Integer = Month(grd.Item(1, j).Value)
                    km = no(kk.ToString, 2)
                    Dim pp As Integer = Microsoft.VisualBasic.Day(grd.Item(1, j).Value)
                    vi = vi + km + no(pp.ToString, 2)
                    Dim arkist As String = "0"
                    If ro.Length > 0 And grd.Item(5, j).Value.length > 0 And grd.Item(9, j).Value.length > 0 Then
                        putk += 1

                        ' putk is counted before this check, so in demo mode the third qualifying
                        ' row jumps to the trailer and at most two detail lines are written.
                        If gDemoversio And putk >= 3 Then GoTo WhilianLoppu

                        ' The detail line holds the date twice after 14 spaces, then 16 spaces,
                        ' the message, the column 5 text and the amount.
                        t += "3"
                        t += Space(14)
                        t += vi
                        t += vi
                        t += Space(16)

                        t += no(ro, 20)
                        t += sepa_IlmanSkandeja(va(grd.Item(5, j).Value, 12)) + "1 "
                        ' Adding 0.005 before Int rounds to the nearest cent instead of
                        ' truncating. For example 7.999 gives Int(800.4) = 800 rather than 799.
                        t += no("" & Int(100 * (fe_yleisVal(grd.Item(9, j).Value) + 0.005)), 10) + "0 0" & ControlChars.NewLine
                    End If
                End If
            End If

            j = j + 1
        Loop
WhilianLoppu:
        t += "9" + Space(52) + "Taldania Tapahtumat Netistä -ohjelman luoma apuaineisto" & ControlChars.NewLine

        Dim iedsijainti As String = gJuurenPolku + "~ktltulo.txt"

        If File.Exists(iedsijainti) Then Kill(iedsijainti)

        File.WriteAllText(iedsijainti, t)
        ' Process.Start on a file path opens the file with the program the shell associates with
        ' .txt files.
        Process.Start(iedsijainti)
    End Sub

    ''' <summary>
    ''' Chooses how txtLahdeAineisto is interpreted. Text starting with "T00" or containing
    ''' "camt.053.001.02" selects a fixed format. Any other text is tried against every combination
    ''' of the bank, format and copy-method items, clicking cmdTulkitse for each. The search stops
    ''' when mTulkintaTulos reads "sopiva" after a click, when the user stops at a pause, or when
    ''' all combinations are used; 4 × 3 × 2 items give up to 24 tries.
    ''' </summary>
    Private Sub cmdEtsiTulkintaohje_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEtsiTulkintaohje.Click
        ' The warning is shown only when this option is checked and the grid already has rows that
        ' a new interpretation would replace.
        If chkKysyEnnenKorvausta.Checked Then
            If grd.Rows.Count > 0 Then
                If MsgBox("Tehdään uusi tulkintatulos. Jos olet tehnyt tulkintatulokseen muutoksia, ne katoavat. Jatketaanko silti ?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "PÄIVITETÄÄN TULKINTATULOS") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
        End If
        If txtLahdeAineisto.Text.StartsWith("T00") Then
            cboPankki.Text = "TITO"
            cboVerkkopankkimuoto.Text = "TITO"
            cboKopiointitapa.Text = "TITO"
            cmdTulkitse.PerformClick()
        ElseIf txtLahdeAineisto.Text.Contains("camt.053.001.02") Then
            cboPankki.Text = "XML-tiliote"
            cboVerkkopankkimuoto.Text = "camt.053"
            cboKopiointitapa.Text = "camt.053"
            cmdTulkitse.PerformClick()
        Else
            ' The flag stays True for the whole search and is reset at TulkintaLoppu on every way
            ' out of the loops, including both early jumps.
            mEtsitaanSopivaaTulkintaohjetta = True

            For cbo0 As Integer = 0 To cboPankki.Items.Count - 1
                cboPankki.SelectedIndex = cbo0
                For cbo1 As Integer = 0 To cboVerkkopankkimuoto.Items.Count - 1
                    cboVerkkopankkimuoto.SelectedIndex = cbo1
                    For cbo As Integer = 0 To cboKopiointitapa.Items.Count - 1
                        ' The whole search runs inside this click handler, so DoEvents lets the
                        ' form repaint and handle input between tries.
                        Application.DoEvents()
                        cboKopiointitapa.SelectedIndex = cbo
                        cmdTulkitse.PerformClick()
                        If mTulkintaTulos = "sopiva" Then GoTo TulkintaLoppu
                        If chkTaukoTulkinnassa.Checked Then
                            ' The pause question comes up only when the last try left more than
                            ' one grid row.
                            If grd.Rows.Count > 1 Then
                                If MsgBox("Seuraava?", MsgBoxStyle.YesNo, "KOKEILLAAN SEURAAVAA TULKINTAA") = MsgBoxResult.No Then GoTo TulkintaLoppu
                            End If
                        End If
                    Next
                Next
            Next
TulkintaLoppu:
            mEtsitaanSopivaaTulkintaohjetta = False
        End If
    End Sub

    Private Sub cboKopiointitapa_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKopiointitapa.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Only builds and shows a message box with purchase instructions; no key is read or stored
    ''' here.
    ''' </summary>
    Private Sub cmdSyotaKayttoonottovain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSyotaKayttoonottovain.Click
        Dim o As String = "Demoversion muuntaminen täysversioksi" + vbCr
        Dim t As String = "Näin muunnat demoversion täysversioksi:" + vbCr + vbCr
        t = t & "Ota yhteyttä Atsoftiin" + vbCr
        t = t & "   puh. 09-1234567" + vbCr
        t = t & "   lannenex@lannenex.example" + vbCr
        t = t & "   www.lannenex.example/osto.htm" + vbCr
        t = t & "ja osta ohjelma." + vbCr + vbCr
        t = t & "Saat käyttöönottoavaimen, jonka voit syöttää ohjelman uudelleenkäynnistyksen yhteydessä."
        MsgBox(t, , o)

    End Sub

    ''' <summary>
    ''' Parses pasted text where each record starts at a "dd.mm." line. Description, message and
    ''' amount lines sit at fixed offsets from it; a record without enough following lines ends
    ''' the parse.
    ''' </summary>
    Sub tulk_nordea_cn_html_tiliote_maalaamalla_muoto_2()
        ' ct joins the six-character date line with txtVuosi, so "05.03." and "2024" give
        ' "05.03.2024". The amount is taken from line +6 or +8 when that line ends in "-" or "+".
        ' Otherwise it is the first line from +9 on that ends in a sign; the scan stops at the
        ' last line and takes it even without a sign.
        Dim bb, b, c() As String, ctm As Integer, ctt, cm, ct, saaja As String, tali, maksaja, aka As String, ims, ima As Integer

        bb = txtLahdeAineisto.Text
        c = bb.Split(ControlChars.Lf)
        ims = 0
        ' Lines +2, +4 and +6 are always read, so a record needs six more lines.
        Do While ims < UBound(c) - 5
            b = c(ims)
            b = b.Replace(ControlChars.Cr, "")
            b = b.Trim
            If b.Length = 6 Then
                If b.Substring(2, 1) = "." And b.Substring(5, 1) = "." Then
                    ct = b & txtVuosi.Text
                    tali = c(ims + 2)
                    ' A leading "/" is removed together with the character after it.
                    If tali.StartsWith("/") Then tali = tali.Substring(2)
                    cm = c(ims + 4)
                    ' A message starting with "Viite" keeps only its digits, so "Viite 12345"
                    ' gives "12345".
                    If cm.StartsWith("Viite") Then cm = vainNumerot(cm)
                    ctm = 2
                    ctt = c(ims + 6)
                    ctt = ctt.Replace(ControlChars.Cr, "").Trim
                    If ctt.EndsWith("-") Or ctt.EndsWith("+") Then
                        ctm = 6
                    ElseIf ims + 8 > UBound(c) Then
                        ' The text ends before the amount.
                        Exit Sub
                    Else
                        ctt = c(ims + 8)
                        ctt = ctt.Replace(ControlChars.Cr, "").Trim
                        If ctt.EndsWith("-") Or ctt.EndsWith("+") Then
                            ctm = 8
                        ElseIf ims + 9 > UBound(c) Then
                            Exit Sub
                        Else
                            ima = 9
                            ctt = c(ims + ima)
                            ctt = ctt.Replace(ControlChars.Cr, "").Trim
                            Do While ims + ima < UBound(c) And Not (ctt.EndsWith("-") Or ctt.EndsWith("+"))
                                ima += 1
                                ctt = c(ims + ima)
                                ctt = ctt.Replace(ControlChars.Cr, "").Trim
                            Loop
                            ctm = ima
                        End If
                    End If
                    aka = c(ims + ctm)
                    ' A "-" anywhere in the amount line puts txtTili in the saaja column and
                    ' "????" as maksaja; otherwise txtTili goes to maksaja. Signs, spaces and dots
                    ' are then removed, so "1.234,50-" becomes "1234,50".
                    If aka.Contains("-") Then
                        saaja = txtTili.Text
                        maksaja = "????"
                    Else
                        maksaja = txtTili.Text
                        saaja = "????"
                    End If
                    aka = aka.Replace("-", "")
                    aka = aka.Replace("+", "")
                    aka = aka.Replace(" ", "")
                    aka = aka.Replace(".", "")
                    ' The column order here is what Button2_Click_1 reads: 1 date, 5 description,
                    ' 6 message, 7 maksaja, 9 amount.
                    grd.Rows.Add(txtTosno.Text, ct, txtLaji.Text, txtKustP.Text, txtLsno.Text, tali, cm, maksaja, saaja, aka)
                End If
            End If
            ' After a record the search resumes two lines on, then moves one line at a time. It
            ' stops when two consecutive lines both have the dd.mm. shape or the next-to-last line
            ' is reached, and the outer loop then parses the first line of the pair.
            ims += 2
            If ims < UBound(c) - 2 Then
GoTo tarkista2:
a:
                ims += 1
tarkista2:
                ' Padding with six spaces keeps the Substring calls in range for short lines. The
                ' padded length is 12 only when the trimmed line has exactly six characters.
                Dim d = c(ims).Replace(ControlChars.Cr, "").Trim & "      "
                Dim e = c(ims + 1).Replace(ControlChars.Cr, "").Trim & "      "
                If ims < UBound(c) - 1 And (d.Length <> 12 Or
                                        d.Substring(2, 1) <> "." Or
                                        d.Substring(5, 1) <> "." Or
                                        e.Length <> 12 Or
                                        e.Substring(2, 1) <> "." Or
                                        e.Substring(5, 1) <> ".") Then
                    GoTo a
                End If
            Else
                ' Fewer than three lines remain, which is too few for another record.
                Exit Sub
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Runs the same parse as tulk_nordea_cn_html_tiliote_maalaamalla_muoto_2 for text with one
    ''' more line per field. The description is at +3, the message at +5, and the amount is tried
    ''' only at +7, +9 and +11. The loop bound keeps line +7 within the array.
    ''' </summary>
    Sub tulk_nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_IE()
        Dim bb, b, c() As String, ctm As Integer, ctt, cm, ct, saaja As String, tali, maksaja, aka As String, ims As Integer

        bb = txtLahdeAineisto.Text
        c = bb.Split(ControlChars.Lf)
        ims = 0
        Do While ims < UBound(c) - 6
            b = c(ims)
            b = b.Replace(ControlChars.Cr, "")
            b = b.Trim
            If b.Length = 6 Then
                If b.Substring(2, 1) = "." And b.Substring(5, 1) = "." Then
                    ct = b & txtVuosi.Text
                    tali = c(ims + 3)
                    If tali.StartsWith("/") Then tali = tali.Substring(2)
                    cm = c(ims + 5)
                    ' Trimming before StartsWith lets an indented "Viite" line match.
                    If cm.Trim.StartsWith("Viite") Then cm = vainNumerot(cm)
                    ctm = 2
                    ctt = c(ims + 7)
                    ctt = ctt.Replace(ControlChars.Cr, "").Trim
                    If ctt.EndsWith("-") Or ctt.EndsWith("+") Then
                        ctm = 7
                    ElseIf ims + 9 > UBound(c) Then
                        Exit Sub
                    Else
                        ctt = c(ims + 9)
                        ctt = ctt.Replace(ControlChars.Cr, "").Trim
                        If ctt.EndsWith("-") Or ctt.EndsWith("+") Then
                            ctm = 9
                        ElseIf ims + 11 > UBound(c) Then
                            Exit Sub
                        Else
                            ctt = c(ims + 11)
                            ctt = ctt.Replace(ControlChars.Cr, "").Trim
                            If ctt.EndsWith("-") Or ctt.EndsWith("+") Then
                                ctm = 11
                            End If
                        End If
                    End If
                    aka = c(ims + ctm)
                    If aka.Contains("-") Then
                        saaja = txtTili.Text
                        maksaja = "????"
                    Else
                        maksaja = txtTili.Text
                        saaja = "????"
                    End If
                    aka = aka.Replace("-", "")
                    aka = aka.Replace("+", "")
                    aka = aka.Replace(" ", "")
                    aka = aka.Replace(".", "")
                    grd.Rows.Add(txtTosno.Text, ct, txtLaji.Text, txtKustP.Text, txtLsno.Text, tali, cm, maksaja, saaja, aka)
                End If
            End If
            ims += 2
            If ims < UBound(c) - 2 Then
GoTo tarkista2:
a:
                ims += 1
tarkista2:
                Dim d = c(ims).Replace(ControlChars.Cr, "").Trim & "      "
                ' The second line of the pair loses its first character before the shape test.
                ' PadRight(1) makes an empty line one space long, so Substring(1) does not throw.
                Dim e = c(ims + 1).PadRight(1).Substring(1).Replace(ControlChars.Cr, "").Trim & "      "
                If ims < UBound(c) - 1 And (d.Length <> 12 Or
                                        d.Substring(2, 1) <> "." Or
                                        d.Substring(5, 1) <> "." Or
                                        e.Length <> 12 Or
                                        e.Substring(2, 1) <> "." Or
                                        e.Substring(5, 1) <> ".") Then
                    GoTo a
                End If
            Else
                Exit Sub
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Runs the same parse with wider spacing: the description is at +4, the message at +6, or at
    ''' +7 when +6 is blank. The amount is tried at +14, +17 and +18. The loop bound UBound(c) - 13
    ''' keeps line +14 within the array.
    ''' </summary>
    Sub tulk_nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_firefox()
        Dim bb, b, c() As String, ctm As Integer, ctt, cm, ct, saaja As String, tali, maksaja, aka As String, ims As Integer

        bb = txtLahdeAineisto.Text
        c = bb.Split(ControlChars.Lf)
        ims = 0
        Do While ims < UBound(c) - 13
            b = c(ims)
            b = b.Replace(ControlChars.Cr, "")
            b = b.Trim
            If b.Length = 6 Then
                If b.Substring(2, 1) = "." And b.Substring(5, 1) = "." Then
                    ct = b & txtVuosi.Text
                    tali = c(ims + 4)
                    If tali.StartsWith("/") Then tali = tali.Substring(2)
                    cm = c(ims + 6)
                    If cm.Trim = "" Then cm = c(ims + 7)
                    If cm.Trim.StartsWith("Viite") Then cm = vainNumerot(cm)
                    ctm = 2
                    ctt = c(ims + 14)
                    ctt = ctt.Replace(ControlChars.Cr, "").Trim
                    If ctt.EndsWith("-") Or ctt.EndsWith("+") Then
                        ctm = 14
                    ElseIf ims + 17 > UBound(c) Then
                        Exit Sub
                    Else
                        ctt = c(ims + 17)
                        ctt = ctt.Replace(ControlChars.Cr, "").Trim
                        If ctt.EndsWith("-") Or ctt.EndsWith("+") Then
                            ctm = 17
                        ElseIf ims + 18 > UBound(c) Then
                            Exit Sub
                        Else
                            ctt = c(ims + 18)
                            ctt = ctt.Replace(ControlChars.Cr, "").Trim
                            If ctt.EndsWith("-") Or ctt.EndsWith("+") Then
                                ctm = 18
                            End If
                        End If
                    End If
                    aka = c(ims + ctm)
                    If aka.Contains("-") Then
                        saaja = txtTili.Text
                        maksaja = "????"
                    Else
                        maksaja = txtTili.Text
                        saaja = "????"
                    End If
                    aka = aka.Replace("-", "")
                    aka = aka.Replace("+", "")
                    aka = aka.Replace(" ", "")
                    aka = aka.Replace(".", "")
                    grd.Rows.Add(txtTosno.Text, ct, txtLaji.Text, txtKustP.Text, txtLsno.Text, tali, cm, maksaja, saaja, aka)
                End If
            End If
            ims += 2
            If ims < UBound(c) - 2 Then
GoTo tarkista2:
a:
                ims += 1
tarkista2:
                Dim d = c(ims).Replace(ControlChars.Cr, "").Trim & "      "
                Dim e = c(ims + 1).Replace(ControlChars.Cr, "").Trim & "      "
                If ims < UBound(c) - 1 And (d.Length <> 12 Or
                                        d.Substring(2, 1) <> "." Or
                                        d.Substring(5, 1) <> "." Or
                                        e.Length <> 12 Or
                                        e.Substring(2, 1) <> "." Or
                                        e.Substring(5, 1) <> ".") Then
                    GoTo a
                End If
            Else
                Exit Sub
            End If
        Loop
    End Sub


End Class
