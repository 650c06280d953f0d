' Saves and loads a DataSet of XML definitions through file dialogs. The label
' lblVastatilitiedosto holds the current file's path, or a placeholder starting with "(avatun"
' when no file is named, and mTartteeTallentaaVastatilit flags unsaved changes. Opening a file
' first writes the current data, either to the labelled file or under a name the user picks. It
' then replaces the DataSet's contents with the chosen file. Each newly opened path is added to a
' recent-files table, which is written to viimvast.xml under gJuurenPolku.
Imports System.IO
Partial Public Class frmVerkkotiliote

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Saving comes first because loading clears dsVastatilit, so any rows not written here are
    ''' lost.
    ''' </summary>
    Private Sub cmdVastatilitAvaa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVastatilitAvaa.Click

        ' This stays True only when the label shows the placeholder or the user answers No, and
        ' the user is then offered a Save dialog.
        Dim kysyTallennusnimi As Boolean = True
        ' The placeholder's first seven characters are "(avatun", so any other label text is
        ' treated as a real file path to write to.
        If lblVastatilitiedosto.Text.Substring(0, 7) <> "(avatun" Then
            If mTartteeTallentaaVastatilit Then
                If MsgBox("Tallennetaanko vastatilimääritykset vanhan " & lblVastatilitiedosto.Text & "-tiedoston päälle?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    dsVastatilit.WriteXml(lblVastatilitiedosto.Text, XmlWriteMode.IgnoreSchema)
                    mTartteeTallentaaVastatilit = False
                    kysyTallennusnimi = False
                End If
            Else
                ' With no pending changes, the labelled file is still rewritten, without asking.
                dsVastatilit.WriteXml(lblVastatilitiedosto.Text, XmlWriteMode.IgnoreSchema)
                mTartteeTallentaaVastatilit = False
                kysyTallennusnimi = False
            End If

        End If

        Dim polku As String
        ' If this dialog is cancelled, the open step still runs and the unsaved rows are discarded
        ' by Clear.
        If kysyTallennusnimi Then
            Dim tallennustiedostonvalitsin As New SaveFileDialog

            polku = gJuurenPolku
            tallennustiedostonvalitsin.InitialDirectory = polku
            tallennustiedostonvalitsin.Filter = "Vastatilimääritykset (*.vas)|*.vas|Kaikki tiedostot (*.*)|*.*"
            tallennustiedostonvalitsin.FilterIndex = 1
            tallennustiedostonvalitsin.RestoreDirectory = True
            If tallennustiedostonvalitsin.ShowDialog() = Windows.Forms.DialogResult.OK Then
                dsVastatilit.WriteXml(tallennustiedostonvalitsin.FileName, XmlWriteMode.IgnoreSchema)
                lblVastatilitiedosto.Text = tallennustiedostonvalitsin.FileName
                mTartteeTallentaaVastatilit = False
            End If
        End If

        Dim tiedostonvalitsin As New OpenFileDialog
        ' The open dialog starts in the folder of the labelled file, or in gJuurenPolku when that
        ' folder does not exist, for example while the placeholder is shown.
        If Directory.Exists(fe_PaljasHakemisto(lblVastatilitiedosto.Text)) Then
            polku = fe_PaljasHakemisto(lblVastatilitiedosto.Text)
        Else
            polku = gJuurenPolku
        End If

        tiedostonvalitsin.InitialDirectory = polku
        tiedostonvalitsin.Filter = "Vastatilimääritykset (*.vas)|*.vas|Kaikki tiedostot (*.*)|*.*"
        tiedostonvalitsin.FilterIndex = 1
        tiedostonvalitsin.RestoreDirectory = True
        If tiedostonvalitsin.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Try
                ' Clearing first keeps rows of the previous file from merging with the new ones.
                ' If ReadXml throws, the unsaved-changes flag keeps its earlier value and no file
                ' is named for the cleared table.
                dsVastatilit.Clear()
                dsVastatilit.ReadXml(tiedostonvalitsin.FileName)
                lblVastatilitiedosto.Text = tiedostonvalitsin.FileName
                mTartteeTallentaaVastatilit = False
                Dim onkouusi As Boolean = True
                ' Only column 0 of each grid row is compared, and the loop checks every row even
                ' after a match is found.
                If grdViimeisimmatVastatilitiedostot.Rows.Count > 0 Then
                    For i As Integer = 0 To grdViimeisimmatVastatilitiedostot.Rows.Count - 1
                        If tiedostonvalitsin.FileName = grdViimeisimmatVastatilitiedostot(0, i).Value Then
                            onkouusi = False
                        End If
                    Next
                End If

                If onkouusi Then
                    dtViimeisimmatVastatilitiedostot.Rows.Add(tiedostonvalitsin.FileName)
                    ' gJuurenPolku is joined directly to the file name, so it must already end
                    ' with a path separator for the list to land inside that folder.
                    dsViimeisimmatVastatilitiedostot.WriteXml(gJuurenPolku & "viimvast.xml", XmlWriteMode.IgnoreSchema)
                    grdViimeisimmatVastatilitiedostot.AutoResizeColumns()
                End If
            Catch Err As Exception
                MessageBox.Show(Information.Err.Description)
                ' A later save asks for a name instead of writing the empty table over the old file.
                lblVastatilitiedosto.Text = "(avatun tiedoston nimi)"
            End Try
        End If

    End Sub


    ''' <summary>
    ''' This handler always asks for a name, starting in gJuurenPolku. If the dialog is cancelled,
    ''' the label and the unsaved-changes flag stay as they were.
    ''' </summary>
    Private Sub cmdVastatilitTallenna_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVastatilitTallenna.Click
        Dim tallennustiedostonvalitsin As New SaveFileDialog

        Dim polku As String
        polku = gJuurenPolku
        tallennustiedostonvalitsin.InitialDirectory = polku
        tallennustiedostonvalitsin.Filter = "Vastatilimääritykset (*.vas)|*.vas|Kaikki tiedostot (*.*)|*.*"
        tallennustiedostonvalitsin.FilterIndex = 1
        tallennustiedostonvalitsin.RestoreDirectory = True
        If tallennustiedostonvalitsin.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dsVastatilit.WriteXml(tallennustiedostonvalitsin.FileName, XmlWriteMode.IgnoreSchema)
            lblVastatilitiedosto.Text = tallennustiedostonvalitsin.FileName
            mTartteeTallentaaVastatilit = False
        End If

    End Sub

End Class
