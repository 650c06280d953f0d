' Turns bank statement text, copied out of a PDF and then pasted, dropped or opened from a file
' into txtLahdeAineisto, into rows of the grd transaction grid, and saves and reloads the
' counter-account table and the form's settings. The two parsers split the text on line feeds,
' find a transaction by its date line, then find its amount line (it starts with the running
' transaction number and contains " + " or " - "), and add one grid row per transaction. The
' signed amount decides whether txtTili's account goes to the counter-account column or to the
' account column. mTartteeTallentaaVastatilit is a dirty flag: edits in grdVastatilit set it, and
' saving or loading clears it. lblTiedostonimi holds the path of the last file read, and the open
' dialogs use it as their starting folder.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

#Region "HOLVI - pdf-konvertoitu, joka on Holvin muotoa 2"

    ''' <summary>
    ''' Parses the dotted-date layout: each transaction is a date line, then a description line and
    ''' a reference line, with an optional "viesti:" or "viite:" line after those, and later an
    ''' amount line numbered 1, 2, 3 and so on in order.
    ''' </summary>
    Sub tulk_holvi_pdf_3()
        Dim selite As String, Viite As String

        Dim SumStr As String = ""
        Dim tapino As Long
        Dim tapstr As String
        Dim ots As String
        Dim rr As Integer
        Dim txt As String = txtLahdeAineisto.Text
        Dim rivit() As String = txt.Split(vbLf)
        Dim osat() As String
        Dim ots2() As String
        Dim tapvmstr As String


        tapino = 0
        rr = 0

        ' Stops at the first line that starts with "1 " or holds a spaced sign, whichever comes
        ' first; this only sets where the six-line step back begins.
        While rr < UBound(rivit) - 2 And Not rivit(rr).StartsWith("1 ") And Not (rivit(rr).Trim.Contains(" + ") Or rivit(rr).Trim.Contains(" - "))
            rr += 1
        End While


        ' Steps back six lines so that the date line of transaction 1 is still scanned when it
        ' lies up to six lines above its amount line. If the first match is within six lines of
        ' the top, scanning starts from the top.
        If rr > 6 Then rr -= 6 Else rr = 0

        While (rr < UBound(rivit) - 2)
            ' The two appended spaces make Split return at least three items, so ots2(1) exists
            ' even for an empty or one-word line.
            ots = rivit(rr) + Strings.Space(2)
            ots2 = ots.Split(Chr(32))


            ' A date line needs a dotted date as its first token and a non-blank second token.
            While rr < UBound(rivit) - 2 And (ots2(1).Trim = "" Or onkoPaivamaaraMuotoa(ots2(0)) = False)
                rr += 1
                ots = rivit(rr) + Strings.Space(2)
                ots2 = ots.Split(Chr(32))
            End While

            ' Stopping at the third-last line keeps the later reads of rivit(rr + 3) inside the
            ' array.
            If rr = UBound(rivit) - 2 Then
                Exit Sub

            End If

            ' The stored date is the second token; the first token is only checked for date form.
            tapvmstr = ots2(1)

            selite = rivit(rr + 1)
            Viite = rivit(rr + 2)


            ' When the fourth line carries a label, the description moves down one line and the
            ' labelled text, minus its prefix ("viesti:" is 7 characters), becomes the reference.
            If rivit(rr + 3).ToLower.StartsWith("viesti:") Then
                selite = Viite
                Viite = rivit(rr + 3).Substring(7).Trim()
            End If

            If rivit(rr + 3).ToLower.StartsWith("viite:") Then
                selite = Viite
                Viite = rivit(rr + 3).Substring(6).Trim()

            End If


            tapino += 1

            tapstr = tapino.ToString.Trim
            rr += 1

            ' Only a line that starts with this transaction's number and a space, and has a spaced
            ' sign, ends the search; this skips wrapped text lines in between.
            While rr < UBound(rivit) - 2 And Not (rivit(rr).StartsWith(tapstr & " ") And (rivit(rr).Trim.Contains(" + ") Or rivit(rr).Trim.Contains(" - ")))
                rr += 1
            End While


            osat = rivit(rr).Split(Chr(32))
            ' The sign and the number are the last two space-separated tokens, e.g. "3 Kauppa +
            ' 12,50" gives "+" and "12,50", joined as "+12,50".
            SumStr = osat(UBound(osat) - 1) + osat(UBound(osat))

            Dim vastTili As String
            Dim tili As String

            ' A plus amount puts txtTili's account in the counter-account column and "????" in the
            ' account column; any other amount does the reverse.
            If SumStr.Contains("+") Then
                vastTili = txtTili.Text
                tili = "????"

            Else
                tili = Me.txtTili.Text
                vastTili = "????"
            End If

            ' Drops the first character, the sign, so that "+12,50" becomes "12,50" before Summana
            ' converts it.
            SumStr = SumStr.Substring(1)
            SumStr = Summana(SumStr)   'muuttaa suomalaisen luvun eurooppalaiseksi

            If Viite.ToLower.StartsWith("viite:") Then Viite = Viite.Substring(6).Trim
            If Viite.ToLower.StartsWith("viesti:") Then Viite = Viite.Substring(7).Trim
            ' rr now points at the amount line, so these fallbacks take the description from five
            ' or six lines above it.
            If Viite.ToLower.StartsWith("lähtevä maksu") Then selite = rivit(rr - 5)
            If selite.ToLower.StartsWith("viesti:") Then selite = rivit(rr - 6)
            ' When the description starts with "FI", the description and reference swap places, so
            ' that text lands in the reference column.
            If selite.ToUpper.StartsWith("FI") Then                   'saajan tilinro
                Dim vapaaTeksti As String = selite
                selite = Viite
                Viite = vapaaTeksti
            End If

            grd.Rows.Add(Me.txtTosno.Text, tapvmstr, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, selite, Viite, vastTili, tili, SumStr)

            ' Steps past the amount line so the next date search starts on the line after it.
            rr += 1
        End While
    End Sub

#End Region

#Region "HOLVI - pdf-konvertoitu, joka on Holvin muotoa 2"  'LuotiInvoiceApp (viiteaineistoa)

    ''' <summary>
    ''' Same flow as tulk_holvi_pdf_3 for statements with slash dates and English labels
    ''' ("reference:", "message:", "reserved:"), with no "FI" swap.
    ''' </summary>
    Sub tulk_holvi_pdf_4()
        Dim selite As String, Viite As String

        Dim SumStr As String = ""
        Dim tapino As Long
        Dim tapstr As String
        Dim ots As String
        Dim rr As Integer
        Dim txt As String = txtLahdeAineisto.Text
        Dim rivit() As String = txt.Split(vbLf)
        Dim osat() As String
        Dim ots2() As String
        Dim tapvmstr As String


        tapino = 0
        rr = 0

        While rr < UBound(rivit) - 2 And Not rivit(rr).StartsWith("1 ") And Not (rivit(rr).Trim.Contains(" + ") Or rivit(rr).Trim.Contains(" - "))
            rr += 1
        End While


        If rr > 6 Then rr -= 6 Else rr = 0

        While (rr < UBound(rivit) - 2)
            ots = rivit(rr) + Strings.Space(2)
            ots2 = ots.Split(Chr(32))


            ' The date line test here is onkoPaivamaaraMuotoaSlash, so only a first token split by
            ' "/" ends the search.
            While rr < UBound(rivit) - 2 And (ots2(1).Trim = "" Or onkoPaivamaaraMuotoaSlash(ots2(0)) = False)
                rr += 1
                ots = rivit(rr) + Strings.Space(2)
                ots2 = ots.Split(Chr(32))
            End While

            If rr = UBound(rivit) - 2 Then
                Exit Sub

            End If

            ' After the search above, the first token is the slash date, and it becomes the stored
            ' date.
            If onkoPaivamaaraMuotoaSlash(ots2(0)) Then
                tapvmstr = ots2(0)
            Else
                tapvmstr = ots2(1)
            End If

            ' Slashes become dots, so a token such as 1/2/3 is stored as 1.2.3, like the dates
            ' from the dotted parser.
            tapvmstr = fe_KorvaaMerkki(tapvmstr, "/", ".")

            selite = rivit(rr + 1)
            Viite = rivit(rr + 2)


            ' The prefix lengths match the Substring offsets: "reference:" is 10 characters and
            ' "message:" is 8.
            If rivit(rr + 3).ToLower.StartsWith("reference:") Then
                selite = Viite
                Viite = rivit(rr + 3).Substring(10).Trim()
            End If

            If rivit(rr + 3).ToLower.StartsWith("message:") Then
                selite = Viite
                Viite = rivit(rr + 3).Substring(8).Trim()
            End If

            ' These English prefixes are stripped before the amount search, while rr still points
            ' at the date line.
            If Viite.ToLower.StartsWith("reference:") Then Viite = Viite.Substring(10).Trim
            If Viite.ToLower.StartsWith("reserved:") Then
                Viite = Viite.Substring(9).Trim
            End If

            If Viite.ToLower.StartsWith("message:") Then Viite = Viite.Substring(8).Trim

            tapino += 1

            tapstr = tapino.ToString.Trim
            rr += 1

            While rr < UBound(rivit) - 2 And Not (rivit(rr).StartsWith(tapstr & " ") And (rivit(rr).Trim.Contains(" + ") Or rivit(rr).Trim.Contains(" - ")))
                rr += 1
            End While

            ' These Finnish checks run after the amount search, so rr - 5 and rr - 6 count back
            ' from the amount line.
            If Viite.ToLower.StartsWith("viite:") Then Viite = Viite.Substring(6).Trim
            If Viite.ToLower.StartsWith("viesti:") Then Viite = Viite.Substring(7).Trim
            If Viite.ToLower.StartsWith("lähtevä maksu") Then selite = rivit(rr - 5)
            If selite.ToLower.StartsWith("viesti:") Then selite = rivit(rr - 6)

            osat = rivit(rr).Split(Chr(32))
            SumStr = osat(UBound(osat) - 1) + osat(UBound(osat))

            Dim vastTili As String
            Dim tili As String
            If SumStr.Contains("+") Then
                vastTili = txtTili.Text
                tili = "????"
            Else
                tili = Me.txtTili.Text
                vastTili = "????"
            End If


            ' As in the dotted parser, the first character (the sign) is dropped before Summana
            ' converts the number.
            SumStr = SumStr.Substring(1)
            SumStr = Summana(SumStr)   'muuttaa suomalaisen luvun eurooppalaiseksi

            grd.Rows.Add(Me.txtTosno.Text, tapvmstr, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, selite, Viite, vastTili, tili, SumStr)

            rr += 1
        End While
    End Sub

#End Region
    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub

    Private Sub optIsoiksi_CheckedChanged(sender As Object, e As EventArgs) Handles optIsoiksi.CheckedChanged

    End Sub

    Private Sub grdVastatilit_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdVastatilit.CellContentClick

    End Sub

    ''' <summary>
    ''' Resets the source text, the file name, the grid and the three total labels, so the next
    ''' parse starts from an empty grid.
    ''' </summary>
    Private Sub cmdTyhjenna_Click(sender As Object, e As EventArgs) Handles cmdTyhjenna.Click
        txtLahdeAineisto.Text = ""
        lblTiedostonimi.Text = ""
        grd.Rows.Clear()
        lblPanotYht.Text = ""
        lblOtotYht.Text = ""
        lblRivejaKpl.Text = ""
    End Sub

    Private Sub cmdLiita_Click(sender As Object, e As EventArgs) Handles cmdLiita.Click
        ' Clears the file name because the text no longer comes from a file.
        Me.txtLahdeAineisto.Text = Clipboard.GetText()
        lblTiedostonimi.Text = ""
    End Sub

    Private Sub frmVerkkotiliote_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The grid fills the height with a 100-pixel bottom margin, e.g. Height 700 with grd.Top
        ' 150 gives grd.Height 450; the buttons and the three labels follow the bottom edge.
        If Me.Height > grd.Top + 100 Then
            grd.Height = Me.Height - grd.Top - 100
            cmdLeikepoydalle.Top = Me.Height - 85
            cmdKTL.Top = Me.Height - 85
            lblPanotYht.Top = Me.Height - 90
            lblOtotYht.Top = Me.Height - 70
            lblRivejaKpl.Top = Me.Height - 50
            lblPanotYht.Left = cmdKTL.Left + cmdKTL.Width + 40
            ' lblOtotYht and lblRivejaKpl are right-aligned under lblPanotYht.
            lblOtotYht.Left = lblPanotYht.Left + lblPanotYht.Width - lblOtotYht.Width
            lblRivejaKpl.Left = lblPanotYht.Left + lblPanotYht.Width - lblRivejaKpl.Width
        End If
        If Me.Width > grd.Left + 100 Then
            grd.Width = Me.Width - grd.Left - 100
        End If
        If Me.Width > grdViimeisimmatVastatilitiedostot.Left + 50 Then
            grdViimeisimmatVastatilitiedostot.Width = Me.Width - grdViimeisimmatVastatilitiedostot.Left - 50
        End If
        If grdVastatilit.ColumnCount = 2 Then
            ' Splits the width, less 80 pixels, three to one between the two columns, e.g. width
            ' 480 gives 300 and 100.
            grdVastatilit.Columns.Item(0).Width = (grdVastatilit.Width - 80) * 3 / 4
            grdVastatilit.Columns.Item(1).Width = (grdVastatilit.Width - 80) * 1 / 4
        End If

    End Sub
    Private Sub cmdAvaaAlkuperainen_Click(sender As Object, e As EventArgs) Handles cmdAvaaAlkuperainen.Click
        Dim d As New OpenFileDialog()
        Dim apuHakemisto As String
        ' Starts in the folder of the last file read if that folder still exists, otherwise in
        ' gJuurenPolku.
        If System.IO.Directory.Exists(fe_PaljasHakemisto(lblTiedostonimi.Text)) Then
            apuHakemisto = fe_PaljasHakemisto(lblTiedostonimi.Text)
        Else
            apuHakemisto = gJuurenPolku
        End If
        d.InitialDirectory = apuHakemisto
        d.Filter = "Kaikki tiedostot (*.*)|*.*"
        d.FilterIndex = 1
        d.RestoreDirectory = True
        ' With chkMuunnaAakkoset unchecked, the file goes through
        ' merkisto_LueANSItiedostoUnicodeTiedostoksi and the text is read back from its temporary
        ' file; with it checked, the file is read as is.
        If Not chkMuunnaAakkoset.Checked Then
            If d.ShowDialog() = DialogResult.OK Then
                Dim tiedostonimi As String = d.FileName
                ' Compares the last four characters exactly, so only a lowercase ".pdf" ending is
                ' refused.
                If tiedostonimi.Substring(tiedostonimi.Length - 4, 4) = ".pdf" Then
                    MsgBox("En voi avata pdf-tiedostoa sellaisenaan. Tarkoitus on, että kävisit maalaamassa ja kopioimassa pdf-tiedoston sisällön ja liittäisit sen alla olevaan tekstikenttään. Taikka tallenna kopioitu tieto tekstitiedostoksi ja avaa tähän tekstitiedosto.")
                    Exit Sub
                End If
                lblTiedostonimi.Text = d.FileName

                merkisto_LueANSItiedostoUnicodeTiedostoksi(d.FileName)      'poistaa rivinvaihtomerkit ja muikkarit sekä tallentaa tekstinä unicode utf-8 ilman BOM:ia Globalit.gAppPath + "~unicode.tmp"-tiedostoon
                ' The shown text comes from the temporary file in gAppPath, not from the chosen
                ' file.
                Dim xx As String = System.IO.File.ReadAllText(gAppPath + "~unicode.tmp")
                txtLahdeAineisto.Text = xx
            End If

        Else
            If d.ShowDialog() = DialogResult.OK Then
                Dim tiedostonimi As String = d.FileName
                If tiedostonimi.Substring(tiedostonimi.Length - 4, 4) = ".pdf" Then
                    MsgBox("En voi avata pdf-tiedostoa sellaisenaan. Tarkoitus on, että kävisit maalaamassa ja kopioimassa pdf-tiedoston sisällön ja liittäisit sen alla olevaan tekstikenttään. Taikka tallenna kopioitu tieto tekstitiedostoksi ja avaa tähän tekstitiedosto.")
                    Exit Sub
                End If
                lblTiedostonimi.Text = d.FileName
                Dim xx As String = System.IO.File.ReadAllText(d.FileName)
                txtLahdeAineisto.Text = xx
            End If

        End If
    End Sub

    Private Sub txtLahdeAineisto_DragDrop(sender As Object, e As DragEventArgs) Handles txtLahdeAineisto.DragDrop
        ' Only a file drop sets the file name; the code below then reads whatever path
        ' lblTiedostonimi holds.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            lblTiedostonimi.Text = ""
            Dim MyFiles() As String
            Dim i As Integer

            ' Assign the files to an array.
            MyFiles = e.Data.GetData(DataFormats.FileDrop)
            ' When several files are dropped, only the first one is read.
            For i = 0 To MyFiles.Length - 1
                If i = 0 Then lblTiedostonimi.Text = MyFiles(i)
            Next
        End If
        ' Applies the same pdf refusal and the same conversion-or-raw choice as
        ' cmdAvaaAlkuperainen_Click.
        If Not chkMuunnaAakkoset.Checked Then
            If lblTiedostonimi.Text.Substring(lblTiedostonimi.Text.Length - 4, 4) = ".pdf" Then
                MsgBox("En voi avata pdf-tiedostoa sellaisenaan. Tarkoitus on, että kävisit maalaamassa ja kopioimassa pdf-tiedoston sisällön ja liittäisit sen alla olevaan tekstikenttään. Taikka tallenna kopioitu tieto tekstitiedostoksi ja avaa tähän tekstitiedosto.")
                Exit Sub
            End If
            lblTiedostonimi.Text = lblTiedostonimi.Text
            merkisto_LueANSItiedostoUnicodeTiedostoksi(lblTiedostonimi.Text)  'poistaa rivinvaihtomerkit ja muikkarit sekä tallentaa tekstinä unicode utf-8 ilman BOM:ia Globalit.gAppPath + "~unicode.tmp"-tiedostoon
            Dim xx As String = System.IO.File.ReadAllText(gAppPath + "~unicode.tmp")
            txtLahdeAineisto.Text = xx
        Else
            If lblTiedostonimi.Text.Substring(lblTiedostonimi.Text.Length - 4, 4) = ".pdf" Then
                MsgBox("En voi avata pdf-tiedostoa sellaisenaan. Tarkoitus on, että kävisit maalaamassa ja kopioimassa pdf-tiedoston sisällön ja liittäisit sen alla olevaan tekstikenttään. Taikka tallenna kopioitu tieto tekstitiedostoksi ja avaa tähän tekstitiedosto.")
                Exit Sub
            End If
            lblTiedostonimi.Text = lblTiedostonimi.Text
            Dim xx As String = System.IO.File.ReadAllText(lblTiedostonimi.Text)
            txtLahdeAineisto.Text = xx
        End If
    End Sub
    Private Sub txtLahdeAineisto_DragEnter(sender As Object, e As DragEventArgs) Handles txtLahdeAineisto.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Setting an effect here is what lets Windows Forms raise DragDrop; if it stays None,
            ' the drop is refused.
            e.Effect = DragDropEffects.All
        End If

    End Sub

    Private Sub txtLahdeAineisto_TextChanged(sender As Object, e As EventArgs) Handles txtLahdeAineisto.TextChanged

    End Sub
    Private Sub grdVastatilit_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdVastatilit.CellValueChanged
        ' Marks the counter-account table as edited, so cmdTallenna_Click asks before it
        ' overwrites the file.
        mTartteeTallentaaVastatilit = True
    End Sub
    Private Sub cmdTallenna_Click(sender As Object, e As EventArgs) Handles cmdTallenna.Click

        ' Any label text not starting with "(avatun" is treated as the path of an open
        ' counter-account file, and the table is written back there.
        If lblVastatilitiedosto.Text.Substring(0, 7) <> "(avatun" Then

            If mTartteeTallentaaVastatilit = True Then
                ' Answering No falls through to the Save As dialog below, so the data can go to
                ' another file.
                If MsgBox("Tallennetaanko vanhan " & Me.lblVastatilitiedosto.Text & "-tiedoston päälle?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    dsVastatilit.WriteXml(Me.lblVastatilitiedosto.Text, XmlWriteMode.IgnoreSchema)
                    mTartteeTallentaaVastatilit = False
                    Exit Sub
                End If
            Else
                dsVastatilit.WriteXml(Me.lblVastatilitiedosto.Text, XmlWriteMode.IgnoreSchema)
                mTartteeTallentaaVastatilit = False
                Exit Sub
            End If
        End If
        Dim d As New SaveFileDialog()
        Dim hakemisto As String = gJuurenPolku
        d.InitialDirectory = hakemisto
        d.Filter = "Vastatilimääritykset (*.vas)|*.vas|Kaikki tiedostot (*.*)|*.*"
        d.FilterIndex = 1
        d.RestoreDirectory = True
        If d.ShowDialog() = DialogResult.OK Then
            ' Writes the table as XML without schema, then stores the new path in the label for
            ' later saves and loads.
            Me.dsVastatilit.WriteXml(d.FileName, XmlWriteMode.IgnoreSchema)
            lblVastatilitiedosto.Text = d.FileName
            mTartteeTallentaaVastatilit = False

        End If

    End Sub
    Private Sub Button1_Click_2(sender As Object, e As EventArgs) Handles Button1.Click
        Dim d As New OpenFileDialog()
        Dim apuHakemisto As String
        If System.IO.Directory.Exists(fe_PaljasHakemisto(lblTiedostonimi.Text)) Then
            apuHakemisto = fe_PaljasHakemisto(lblTiedostonimi.Text)
        Else
            apuHakemisto = gJuurenPolku
        End If
        d.InitialDirectory = apuHakemisto
        d.Filter = "Kaikki tiedostot (*.*)|*.*"
        d.FilterIndex = 1
        d.RestoreDirectory = True
        ' Reads the chosen file as is, with no pdf check and no conversion.
        If d.ShowDialog() = DialogResult.OK Then
            lblTiedostonimi.Text = d.FileName
            Dim xx As String = System.IO.File.ReadAllText(d.FileName)
            txtLahdeAineisto.Text = xx
        End If
    End Sub

    Private Sub cmdTallennaValinnat_Click(sender As Object, e As EventArgs) Handles cmdTallennaValinnat.Click
        Dim hakemisto As String
        hakemisto = gSoftanPolku
        Dim d As New SaveFileDialog()
        d.InitialDirectory = hakemisto
        d.Filter = "Verkkopankkitapahtumien määrittelyt (*.pan)|*.pan|Kaikki tiedostot (*.*)|*.*"
        d.FilterIndex = 1
        d.RestoreDirectory = True

        If d.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' se_TallennaFormi writes the form's settings to the chosen .pan file.
            se_TallennaFormi(d.FileName, Me)
        End If
    End Sub

    Private Sub cmdLueValinnat_Click(sender As Object, e As EventArgs) Handles cmdLueValinnat.Click
        Dim d As New OpenFileDialog()
        d.InitialDirectory = gSoftanPolku
        d.Filter = "Verkkopankkitapahtumien määrittelyt (*.pan)|*.pan|Kaikki tiedostot (*.*)|*.*"
        d.FilterIndex = 1
        d.RestoreDirectory = True

        If d.ShowDialog() = DialogResult.OK Then
            ' Reads the settings file in passes 1 and 2, then reloads the counter-account table
            ' from the path the label holds at that point, then runs pass 3.
            se_LueFormi(d.FileName, Me, 1)
            se_LueFormi(d.FileName, Me, 2)
            Try
                ' The table is cleared before reading, so if reading fails it stays empty and the
                ' error text is shown.
                dsVastatilit.Clear()
                dsVastatilit.ReadXml(lblVastatilitiedosto.Text)
                mTartteeTallentaaVastatilit = False
            Catch ex As Exception
                MessageBox.Show(Err.Description)
            End Try
            se_LueFormi(d.FileName, Me, 3)

        End If
    End Sub
    ''' <summary>
    ''' Tests whether a token is a dotted date: it must split on "." into exactly three parts, with
    ''' the first and second at least 1 and the third from 0 to 9999 as read by Val; e.g. "1.2.3"
    ''' passes and "1.2" fails.
    ''' </summary>
    Function onkoPaivamaaraMuotoa(t As String) As Boolean

        Dim pv As String
        Dim vuosi As String

        Dim taul() As String
        Dim Kuu As String
        Dim piva As String
        ' Any runtime error in the checks jumps to errPvmm and gives False.
        On Error GoTo errPvmm
        onkoPaivamaaraMuotoa = True

        taul = t.Split(".")
        If UBound(taul) <> 2 Then
            onkoPaivamaaraMuotoa = False
        Else
            If Val(taul(0)) < 1 Or Val(taul(0) > 31) Then
                onkoPaivamaaraMuotoa = False
            Else
                If Val(taul(1)) < 1 Or Val(taul(1) > 12) Then
                    onkoPaivamaaraMuotoa = False
                Else
                    If Val(taul(2)) < 0 Or Val(taul(2)) > 9999 Then
                        onkoPaivamaaraMuotoa = False
                    End If
                End If
            End If

        End If
        Exit Function
errPvmm:
        onkoPaivamaaraMuotoa = False
    End Function
    ''' <summary>
    ''' The same test for "/", with explicit upper limits: day 1–31, month 1–12, year 0–9999; Val
    ''' reads leading digits, so a non-numeric part counts as 0 and fails.
    ''' </summary>
    Function onkoPaivamaaraMuotoaSlash(t As String) As Boolean

        Dim taul() As String
        onkoPaivamaaraMuotoaSlash = True

        taul = t.Split("/")
        If UBound(taul) <> 2 Then onkoPaivamaaraMuotoaSlash = False : Exit Function

        If Val(taul(0)) < 1 Or Val(taul(0)) > 31 Then
            onkoPaivamaaraMuotoaSlash = False
            Exit Function
        End If

        If Val(taul(1)) < 1 Or Val(taul(1)) > 12 Then
            onkoPaivamaaraMuotoaSlash = False
            Exit Function
        End If

        If Val(taul(2)) < 0 Or Val(taul(2)) > 9999 Then
            onkoPaivamaaraMuotoaSlash = False
            Exit Function
        End If
        Exit Function

    End Function
    ''' <summary>
    ''' Finds a four-digit day-and-month code after a marker in a line: first " A ", " J " and " K "
    ''' in that order, then " JE ", " AP " and " AE "; it returns the code text or an empty string.
    ''' </summary>
    Function tapahtumanPaivays(t As String) As String
        Dim tapstr As String
        For i = 1 To 3

            tapstr = Choose(i, " A ", " J ", " K ")
            If t.Contains(tapstr) Then
                Dim eme As Integer
                Dim kuu As Integer
                ' InStr is 1-based, so InStr + 2 is the 0-based index of the first character after
                ' a three-character marker; e.g. "x K 0312" reads "03" and "12".
                eme = Val(t.Substring(InStr(t, tapstr) + 2, 2))
                kuu = Val(t.Substring(InStr(t, tapstr) + 4, 2))
                ' Accepts either order, day then month or month then day, so "0312" and "1231"
                ' both pass; a marker with an invalid code goes on to the next marker.
                If eme >= 1 And eme <= 31 And kuu >= 1 And kuu <= 12 Or kuu >= 1 And kuu <= 31 And eme >= 1 And eme <= 12 Then
                    ' If SisainenTrim changes the four characters, the result is an empty string
                    ' and no later marker is tried.
                    If (t.Substring(InStr(t, tapstr) + 2, 4) <> SisainenTrim(t.Substring(InStr(t, tapstr) + 2, 4))) Then
                        Return ""
                    Else
                        Return t.Substring(InStr(t, tapstr) + 2, 4)

                    End If

                End If

            End If

        Next
        ' The two-letter markers are four characters long, so the code starts at InStr + 3, with
        ' the same two-order check and no SisainenTrim test.
        tapstr = " JE "
        If t.Contains(tapstr) Then
            Dim eme As Integer
            Dim kuu As Integer
            eme = Val(t.Substring(InStr(t, tapstr) + 3, 2))
            kuu = Val(t.Substring(InStr(t, tapstr) + 5, 2))
            If eme >= 1 And eme <= 31 And kuu >= 1 And kuu <= 12 Or kuu >= 1 And kuu <= 31 And eme >= 1 And eme <= 12 Then
                Return t.Substring(InStr(t, tapstr) + 3, 4)

            End If
        End If
        tapstr = " AP "
        If t.Contains(tapstr) Then
            Dim eme As Integer
            Dim kuu As Integer
            eme = Val(t.Substring(InStr(t, tapstr) + 3, 2))
            kuu = Val(t.Substring(InStr(t, tapstr) + 5, 2))
            If eme >= 1 And eme <= 31 And kuu >= 1 And kuu <= 12 Or kuu >= 1 And kuu <= 31 And eme >= 1 And eme <= 12 Then
                Return t.Substring(InStr(t, tapstr) + 3, 4)

            End If
        End If
        tapstr = " AE "
        If t.Contains(tapstr) Then
            Dim eme As Integer
            Dim kuu As Integer
            eme = Val(t.Substring(InStr(t, tapstr) + 3, 2))
            kuu = Val(t.Substring(InStr(t, tapstr) + 5, 2))
            If eme >= 1 And eme <= 31 And kuu >= 1 And kuu <= 12 Or kuu >= 1 And kuu <= 31 And eme >= 1 And eme <= 12 Then
                Return t.Substring(InStr(t, tapstr) + 3, 4)

            End If
        End If
        ' No marker followed by a valid code was found.
        Return ""

    End Function
End Class
