' Event handlers for the grid grd: moving one column's text into another, case-insensitive search
' forward and backward that wraps around the grid, saving the grid as a tab-separated .tul text
' file and loading such a file back. Saving and loading share one format: every cell is followed
' by a tab and every row ends with a newline, so a saved line carries one more field than the grid
' has columns. The loader asks before overwriting rows only while chkKysyEnnenKorvausta is
' checked, and that checkbox's Click handler asks again before letting it be cleared.
Imports System.IO

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Across every row, copies column 6 (Selite2) into column 4 (Lsno) and then empties column 6;
    ''' whatever Lsno held before is overwritten. DefaultButton2 makes No the default answer, so
    ''' pressing Enter changes nothing.
    ''' </summary>
    Private Sub cmdSiirraSelite2Lsno_Click(sender As Object, e As EventArgs) Handles cmdSiirraSelite2Lsno.Click
        If grd.Rows.Count <= 0 Then Exit Sub
        If MsgBox("Siirretäänkö Selite2 kenttä Lsno kenttään?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
            Dim iFromPerus As Integer = 0
            Dim sTosNo As String
            For i As Integer = iFromPerus To grd.Rows.Count - 1
                sTosNo = grd.Item(0, i).Value
                grd.Item(4, i).Value = grd.Item(6, i).Value
                grd.Item(6, i).Value = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' Forward search in row-major order, starting at the cell just after the current one. After
    ''' the bottom row it wraps to the top and stops on returning to the starting cell, so the
    ''' current cell itself is never tested. An empty search text matches the first cell scanned.
    ''' </summary>
    Private Sub cmdEtsi_Click(sender As Object, e As EventArgs) Handles cmdEtsi.Click
        Dim rStart As Integer
        Dim cStart As Integer
        Dim bFound As Boolean = False
        Dim sEtsittava As String = txtEtsi.Text.ToLower
        If grd.RowCount < 1 Then
            MsgBox("Ei tulkittuja rivejä, joista etsiä. Tulkitse ensin tiliote", MsgBoxStyle.OkCancel, "EI ETSITTÄVÄÄ")
        Else
            rStart = grd.CurrentCell.RowIndex
            cStart = grd.CurrentCell.ColumnIndex + 1
            Dim iSelRow As Integer = grd.CurrentCell.RowIndex
            Dim iSelCol As Integer = grd.CurrentCell.ColumnIndex
            ' Stepping past the last column moves to column 0 of the next row; for example, with
            ' 10 columns and the current cell at row 3, column 9, the search starts at row 4,
            ' column 0.
            If cStart > grd.ColumnCount - 1 Then
                cStart = 0
                rStart = rStart + 1
            End If

            ' Starting after the very last cell wraps to row 0; in a one-cell grid this lands
            ' straight on the current cell, so nothing is found.
            If rStart > grd.Rows.Count - 1 Then rStart = 0

            Do
                For r As Integer = rStart To grd.Rows.Count - 1
                    For c As Integer = cStart To grd.ColumnCount - 1
                        ' Reaching the starting cell means a full circle without a match, so the
                        ' search ends and the selection stays where it was.
                        If r = iSelRow And c = iSelCol Then
                            If bFound = False Then Exit Do ' mennään takaisin nykyiseen soluun. Siinä ei löytynyt, joten ei etsitä enää.
                        End If
                        If grd.Item(c, r).Value.ToString.ToLower.Contains(sEtsittava) Then
                            grd.CurrentCell = grd(c, r)
                            bFound = True
                            Exit Do
                        End If
                    Next c
                    ' Only the first row scanned begins mid-row; every later row starts from
                    ' column 0.
                    If cStart > 0 Then cStart = 0
                Next r
                ' After the last row the Do loop rescans from row 0 until it meets the starting
                ' cell or a match.
                If rStart > 0 Then rStart = 0
            Loop
        End If

    End Sub
    ''' <summary>
    ''' Backward mirror of cmdEtsi_Click: starts at the cell just before the current one, walks
    ''' right to left and bottom to top, and wraps from row 0 to the last row.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles cmdEtsiEd.Click
        Dim rStart As Integer
        Dim cStart As Integer
        Dim bFound As Boolean = False
        Dim sEtsittava As String = txtEtsi.Text.ToLower
        If grd.RowCount < 1 Then
            MsgBox("Ei tulkittuja rivejä, joista etsiä. Tulkitse ensin tiliote", MsgBoxStyle.OkCancel, "EI ETSITTÄVÄÄ")
        Else
            rStart = grd.CurrentCell.RowIndex
            cStart = grd.CurrentCell.ColumnIndex - 1
            Dim iSelRow As Integer = grd.CurrentCell.RowIndex
            Dim iSelCol As Integer = grd.CurrentCell.ColumnIndex
            ' Stepping before column 0 moves to the last column of the previous row; from row 0,
            ' column 0, the row becomes -1 and is wrapped to the last row below.
            If cStart < 0 Then
                cStart = grd.ColumnCount - 1
                rStart = rStart - 1
            End If

            If rStart < 0 Then rStart = grd.Rows.Count - 1

            Do
                For r As Integer = rStart To 0 Step -1
                    For c As Integer = cStart To 0 Step -1
                        If r = iSelRow And c = iSelCol Then
                            If bFound = False Then Exit Do ' mennään takaisin nykyiseen soluun. Siinä ei löytynyt, joten ei etsitä enää.
                        End If
                        If grd.Item(c, r).Value.ToString.ToLower.Contains(sEtsittava) Then
                            grd.CurrentCell = grd(c, r)
                            bFound = True
                            Exit Do
                        End If
                    Next c
                    ' After the first partial row, each earlier row is scanned from its last
                    ' column.
                    If cStart < grd.Columns.Count - 1 Then cStart = grd.Columns.Count - 1
                Next r
                ' After row 0, the Do loop restarts from the last row.
                If rStart < grd.Rows.Count - 1 Then rStart = grd.Rows.Count - 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Saves to gJuurenPolku followed by a timestamp down to the second and .tul; no separator is
    ''' added, so the file lands inside that folder only if gJuurenPolku ends with one.
    ''' </summary>
    Private Sub cmdTallennaTulkinta_Click(sender As Object, e As EventArgs) Handles cmdTallennaTulkinta.Click
        If grd.Rows.Count > 0 Then
            Dim tiedosto As String = Globalit.gJuurenPolku & Format(Now, "yyyy-MM-dd-HH-mm-ss") & ".tul"
            Dim txt As String = ""
            For r As Integer = 0 To grd.Rows.Count - 1
                For c As Integer = 0 To grd.Columns.Count - 1
                    ' A cell holding Nothing is written as empty text, which keeps the column
                    ' positions in the line intact.
                    txt = txt & grd.Item(c, r).Value & vbTab
                Next
                txt = txt & vbNewLine
            Next
            If IO.File.Exists(tiedosto) Then Kill(tiedosto)
            File.WriteAllText(tiedosto, txt)
            lblRivejaKpl.Text = "Tallennettu tulkinta nimelle " & tiedosto
            ' Shows the saved file in Notepad only while the checkbox is ticked.
            If chkAvaaTallennettuTulkintatulosMuistiossa.Checked = True Then Process.Start("notepad", tiedosto)
        Else
            MsgBox("ei tallennettavia rivejä. Tulkitse ensin", , "EI TULKITTUJA RIVEJÄ")
        End If
    End Sub
    ''' <summary>
    ''' Asks before replacing rows only when confirmation is enabled and the grid already has rows;
    ''' an empty grid is loaded without asking.
    ''' </summary>
    Private Sub cmdLueTulkinta_Click(sender As Object, e As EventArgs) Handles cmdLueTulkinta.Click
        If chkKysyEnnenKorvausta.Checked = True Then
            ' varmistetaan ettei korvata ilman varmistusta
            If grd.Rows.Count > 0 Then
                If MsgBox("Luetaan tulkintatulos nykyisen päälle. Jos olet tehnyt tulkintatulokseen muutoksia, ne katoavat. Luetaanko silti ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "LUETAAN TULKINTATULOS NYKYISEN TILALLE") = MsgBoxResult.No Then
                    Exit Sub ' ei luetakaan, vaan kun tämä katkaistaan tässä ja lähdetään pois
                End If
            End If
        End If
        Dim polku As String = Globalit.gJuurenPolku
        Dim ofDlg As New OpenFileDialog
        ofDlg.Title = "Avaa tallennettu tulkinta. Luetaan se ruudukkoon"
        ofDlg.InitialDirectory = polku
        ofDlg.Filter = "Tulkinta (*.tul)|*.tul|Kaikki tiedostot (*.*)|*.*"
        ofDlg.FilterIndex = 1
        ofDlg.RestoreDirectory = True
        If ofDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim tiedosto As String = ofDlg.FileName
            Dim txt As String = File.ReadAllText(tiedosto)
            ' Lines split only on CRLF, which matches the vbNewLine that the save handlers write
            ' on Windows.
            Dim rivit() As String = txt.Split({vbCrLf}, StringSplitOptions.None)
            ' The ten columns are set up before any rows are added, so each Rows.Add call receives
            ' exactly one value per column.
            grd.ColumnCount = 10
            grd.Columns(0).HeaderText = "Tosno"
            grd.Columns(1).HeaderText = "Pvm"
            grd.Columns(2).HeaderText = "Laji"
            grd.Columns(3).HeaderText = "KustP"
            grd.Columns(4).HeaderText = "Lsno"
            grd.Columns(5).HeaderText = "Selite1"
            grd.Columns(6).HeaderText = "Selite2"
            grd.Columns(7).HeaderText = "Debet"
            grd.Columns(8).HeaderText = "Kredit"
            grd.Columns(9).HeaderText = "Summa"
            grd.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            grd.Rows.Clear()

            lblPanotYht.Text = ""
            lblOtotYht.Text = ""
            lblRivejaKpl.Text = ""

            For L As Integer = 0 To UBound(rivit) ' Lukee tiedoston loppuun.
                Dim rivi As String = rivit(L)
                Dim kentat() As String = rivi.Split(vbTab)
                ' A saved line has 11 fields because of its trailing tab, and only the first 10
                ' are used. The empty piece after the final line break has a single field, so it
                ' is skipped, as is any line with fewer than 10 fields.
                If UBound(kentat) >= 9 Then
                    Dim TOSNO As String = kentat(0)
                    Dim PVM As String = kentat(1)
                    Dim LAJI As String = kentat(2)
                    Dim KUSTP As String = kentat(3)
                    Dim LSNO As String = kentat(4)
                    Dim SELITE1 As String = kentat(5)
                    Dim SELITE2 As String = kentat(6)
                    Dim DEBET As String = kentat(7)
                    Dim KREDIT As String = kentat(8)
                    Dim SUMMA As String = kentat(9)

                    grd.Rows.Add(TOSNO, PVM, LAJI, KUSTP, LSNO, SELITE1, SELITE2, DEBET, KREDIT, SUMMA)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same output format as cmdTallennaTulkinta_Click, but the user picks the path; cancelling the
    ''' dialog writes nothing.
    ''' </summary>
    Private Sub cmdTallennaTulkintaNimella_Click(sender As Object, e As EventArgs) Handles cmdTallennaTulkintaNimella.Click
        If grd.Rows.Count > 0 Then
            Dim tiedosto As String = Globalit.gJuurenPolku & Format(Now, "yyyy-MM-dd-HH-mm-ss")
            Dim tallennaDlg As New SaveFileDialog
            Dim polku As String = Globalit.gJuurenPolku
            tallennaDlg.InitialDirectory = polku
            tallennaDlg.Filter = "Tulkinta (*.tul)|*.tul|Kaikki tiedostot (*.*)|*.*"
            tallennaDlg.FilterIndex = 1
            tallennaDlg.RestoreDirectory = True
            tallennaDlg.Title = "Tallennetaan tulkinta (esim. varmuuskopioksi)"
            ' The suggested name is the timestamped path under gJuurenPolku with no .tul extension
            ' of its own.
            tallennaDlg.FileName = tiedosto

            If tallennaDlg.ShowDialog() = DialogResult.OK Then
                tiedosto = tallennaDlg.FileName
                Dim txt As String = ""
                For r As Integer = 0 To grd.Rows.Count - 1
                    For c As Integer = 0 To grd.Columns.Count - 1
                        txt = txt & grd.Item(c, r).Value & vbTab
                    Next
                    txt = txt & vbNewLine
                Next
                If IO.File.Exists(tiedosto) Then Kill(tiedosto)
                File.WriteAllText(tiedosto, txt)
                lblRivejaKpl.Text = "Tallennettu tulkinta nimelle " & tiedosto
                If chkAvaaTallennettuTulkintatulosMuistiossa.Checked = True Then Process.Start("notepad", tiedosto)

            End If
        Else
            MsgBox("ei tallennettavia rivejä. Tulkitse ensin", , "EI TULKITTUJA RIVEJÄ")
        End If
    End Sub

    Private Sub chkKysyEnnenKorvausta_CheckedChanged(sender As Object, e As EventArgs) Handles chkKysyEnnenKorvausta.CheckedChanged
    End Sub

    Private Sub chkKysyEnnenKorvausta_CheckStateChanged(sender As Object, e As EventArgs) Handles chkKysyEnnenKorvausta.CheckStateChanged
    End Sub

    ''' <summary>
    ''' Click runs after the check has already toggled, so Checked = False means the user just
    ''' cleared it; answering No restores the check and keeps the confirmation before loading.
    ''' </summary>
    Private Sub chkKysyEnnenKorvausta_Click(sender As Object, e As EventArgs) Handles chkKysyEnnenKorvausta.Click

        If chkKysyEnnenKorvausta.Checked = False Then
            If MsgBox("Haluatko poistaa varmistuskysymyksen ennen nykyisen tulkintatuloksen korvaamista, että ei kysytä vahvistuskysymystä ""korvataanko nykyinen tulkinta""", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "HALUATKO POISTAA VARMISTUSKYSYMYKSEN?") = MsgBoxResult.No Then
                chkKysyEnnenKorvausta.Checked = True
            End If


        End If
    End Sub

End Class
