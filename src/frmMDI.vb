''' <summary>
''' Main MDI window. On load it sets the shared folder paths, checks a marker file to choose between
''' full, demo and campaign mode, sets its title, maximizes itself and opens the statement form as a
''' child when the work phase is verkkotiliote. Its menu handlers arrange the child windows and save
''' the statement form's state to a file before quitting or changing phase. Changing phase closes
''' every child and reopens through KaynnistaTyovaihe. The paths and flags it sets are shared fields
''' in Globalit, and they are set before the child form is shown.
''' </summary>
Public Class frmMDI
    Private Sub mdi_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        versio_historia()  '29.6.2010
        'Tehtävät kun formi luodaan, lataamisen aikana

        gJuurenPolku = IO.Path.GetPathRoot(CurDir) & "winyr" & IO.Path.DirectorySeparatorChar
        ' gJuurenPolku is the root of the current directory's drive plus winyr, so running from
        ' D:\work gives D:\winyr\. The folder is created if it is missing.
        If FileIO.FileSystem.DirectoryExists(gJuurenPolku) = False Then
            FileIO.FileSystem.CreateDirectory(gJuurenPolku)
        End If
        gSoftanPolku = gJuurenPolku
        ' The trailing separator lets callers append file names directly.
        gAppPath = Application.StartupPath & IO.Path.DirectorySeparatorChar

        'Tunnistuskoodien määrittelyt pinnaksi 10.3.2020
        gDemoversio = False : gKampanja = False
        ' If the marker file exists on the current drive, there is no prompt and both mode flags
        ' keep the False set just above.
        Dim tunnistepolku As String = CurDir.Substring(0, 1) & ":\asterits\" & "tnperus2.oma"
        If System.IO.File.Exists(tunnistepolku) = False Then
            ' Either of the two full keys writes the marker file, so later starts skip this
            ' prompt. The campaign key sets both the campaign and demo flags. Any other text,
            ' including the empty string a cancelled InputBox returns, sets demo only.
            Dim maa As String = InputBox("Syötä vuoden 2020 käyttöönottoavain (demoversiossa 'demo')",
          "Tapahtumat netistä Taldania Kirjanpitoon " & gVersioPvm)
            If maa = "tulvaniitty" Or maa = "keskuspuisto20" Then
                Dim tunpolku As String = CurDir.Substring(0, 1) & ":\asterits"
                ' CreateText fails if the folder is missing, so the folder is created first.
                If System.IO.Directory.Exists(tunpolku) = False Then System.IO.Directory.CreateDirectory(tunpolku)
                Dim tunnus1 As IO.StreamWriter   ' Määrittää tunnus1:n IO.StreamWriteriksi
                tunnus1 = System.IO.File.CreateText(tunnistepolku)      ' Avaa tekstitiedoston kirjoitusta varten

                ' Only the file's existence is checked later, so its content does not matter.
                tunnus1.WriteLine("x")
                tunnus1.Flush()
                tunnus1.Close()
            ElseIf maa = "kXampanja20!" Then
                gKampanja = True : gDemoversio = True
            Else
                gDemoversio = True
            End If
        End If

        Me.Text = "Tapahtumat netistä Taldania Kirjanpitoon    (C) Lannenex Oy Synonor " & gVersioPvm

        Me.WindowState = FormWindowState.Maximized

        ' If no phase has been chosen yet, the statement phase is used, so the statement form
        ' opens on startup.
        If gTyovaihe = "" Then gTyovaihe = "verkkotiliote"

        If gTyovaihe = "verkkotiliote" Then

            Dim NaytetaankoOhje As Boolean = False : If NaytetaankoOhje = True Then
                Dim ohje As Boolean
                If IsDate("27.7.20") = False Then
                    tunnistepolku = CurDir.Substring(0, 1) & ":\winyr\" & "tarkmaa.oma"
                    If System.IO.File.Exists(tunnistepolku) = False Then
                        ohje = MsgBox("Järjestelmä ei tunnistanut päivämäärää 27.7.20 päivämääräksi. Tarkista alueasetuksista, että kellonajan erottimena on kaksoispiste (:) ja päivämäärä muotoa p.kk.vvvv." & vbCrLf &
                     "Avataanko ohjesivu?", vbQuestion + vbYesNo, "TARKISTA MAA-ASETUKSET") = vbYes
                        If ohje = True Then
                            System.Diagnostics.Process.Start("https://www.lannenex.fi/kellonajan-erottimeksi-kaksoispiste.htm")
                        End If
                        ohje = MsgBox("Tarkastetaanko maa-asetukset jatkossakin ja huomautetaan, jos ei tunnistettu?", vbQuestion + vbYesNo, "TARKASTETAANKO MAA-ASETUKSET JATKOSSAKIN?") = vbNo
                        If ohje = True Then
                            Dim tunnus1 As IO.StreamWriter   ' Määrittää tunnus1:n IO.StreamWriteriksi
                            tunnus1 = System.IO.File.CreateText(tunnistepolku)      ' Avaa tekstitiedoston kirjoitusta varten

                            tunnus1.WriteLine("Now:" & Now)
                            tunnus1.Flush()
                            tunnus1.Close()
                        End If
                    End If
                End If
            End If

            ' MdiParent is set before Show so the form opens inside this window.
            frmVerkkotiliote.MdiParent = Me
            frmVerkkotiliote.Show()
        End If


    End Sub

    Private Sub LopetaToolStripMenuItem_Click(sender As Object, e As EventArgs)
        End
    End Sub

    Private Sub IkkunaToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub VierekkäinToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub AllekkainToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub LimittäinToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub LopetaToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles LopetaToolStripMenuItem.Click
        ' The form's state is saved only in the statement phase, because only then is that form
        ' open. End then stops the process at once.
        If gTyovaihe = "verkkotiliote" Then EuroYht.se_TallennaFormi(gSoftanPolku & "verkkote.oma", frmVerkkotiliote)

        End
    End Sub

    Private Sub VerkkotiliotteenSisäänlukuToolStripMenuItem_Click(sender As Object, e As EventArgs)

        ' Closing disposes each child. The next reference to frmVerkkotiliote therefore makes a
        ' new default instance.
        For Each forimi As Form In Me.MdiChildren
            forimi.Close()
        Next

        gTyovaihe = "verkkotiliote"
        KaynnistaTyovaihe()
    End Sub

    Private Sub TilirunkolaskelmavertailuToolStripMenuItem_Click(sender As Object, e As EventArgs)

        ' The state is saved before the children are closed. KaynnistaTyovaihe opens a form only
        ' for verkkotiliote, so after this change no child is shown.
        If gTyovaihe = "verkkotiliote" Then EuroYht.se_TallennaFormi(gSoftanPolku & "verkkote.oma", frmVerkkotiliote)

        For Each forimi As Form In Me.MdiChildren
            forimi.Close()
        Next

        gTyovaihe = "tilirunkolaskelmavertailu"
        KaynnistaTyovaihe()
    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub
End Class
