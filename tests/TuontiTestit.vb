''' <summary>Bringing in the text: paste, open or drop a file with and without "Muunna ääkköset", clear.</summary>
Public Class TuontiTestit

    ''' <summary>
    ''' Each line holds €, – and Ä, whose bytes differ between UTF-8 and Windows-1252, so a file
    ''' read with the wrong encoding changes the text; in Windows-1252 a line is 45 bytes.
    ''' </summary>
    Private Const Teksti As String = "05.03.2020 KÄSITYÖ OY € 12,50 – viite 12344" & vbCrLf

    ''' <summary>
    ''' Pasting replaces the source text and drops the old file name but keeps the interpreted grid;
    ''' only clearing empties the text, the totals, the row count and the grid.
    ''' </summary>
    <Fact>
    Public Sub LiitaJaTyhjenna()
        Aja(Sub()
                Dim v = Nakyma
                TulkitseOp(v, {"05.03.2020;ASIAKAS OY;12344;+10,00"})
                v.lblTiedostonimi.Text = "/tmp/vanha.txt"
                Clipboard.SetText("liitetty teksti")
                v.cmdLiita.PerformClick()
                Assert.Equal("liitetty teksti", v.txtLahdeAineisto.Text)
                Assert.Equal("", v.lblTiedostonimi.Text)
                ' The single row comes from the one OP line interpreted before the paste, which
                ' shows that pasting leaves the grid alone.
                Assert.Equal(1, v.grd.Rows.Count)
                v.cmdTyhjenna.PerformClick()
                ' Joining the four texts checks that all of them are empty in one assertion.
                Assert.Equal("", v.txtLahdeAineisto.Text & v.lblPanotYht.Text & v.lblOtotYht.Text & v.lblRivejaKpl.Text)
                Assert.Equal(0, v.grd.Rows.Count)
            End Sub)
    End Sub

    ''' <summary>
    ''' Checked, the file is read as it is (UTF-8); unchecked, its bytes are read as ANSI text, so
    ''' €, – and Ä come through from Windows-1252 bytes, here from a file over 16 KB.
    ''' </summary>
    <Theory>
    <InlineData(True, 65001, 4)>
    <InlineData(False, 1252, 400)>
    Public Sub AvaaAlkuperainen(muunnaAakkoset As Boolean, koodisivu As Integer, kertaa As Integer)
        Dim sisalto = String.Concat(Enumerable.Repeat(Teksti, kertaa))
        Dim polku = IO.Path.Combine(IO.Path.GetTempPath(), "tiliote" & koodisivu & ".txt")
        ' The bytes are written in the given code page, so the unchecked case passes only if the
        ' program decodes them as Windows-1252; 400 lines × 45 bytes = 18000 bytes, which is over
        ' 16 KB.
        IO.File.WriteAllBytes(polku, Text.Encoding.GetEncoding(koodisivu).GetBytes(sisalto))
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Nakyma.chkMuunnaAakkoset.Checked = muunnaAakkoset
                               Nakyma.cmdAvaaAlkuperainen.PerformClick()
                           End Sub, Tiedosto(polku))
        ' The only recorded dialog is the file chooser answered with polku.
        Assert.Single(dialogit)
        Assert.Equal(sisalto, Nakyma.txtLahdeAineisto.Text)
        Assert.Equal(polku, Nakyma.lblTiedostonimi.Text)
    End Sub

    ''' <summary>A file dropped on the text box is read as "Avaa.." reads it, here a short line as ANSI text.</summary>
    <Fact>
    Public Sub PudotaTiedosto()
        Dim sisalto = "05.03.2020 Hämeenlinna € 12,50" & vbCrLf
        Dim polku = IO.Path.Combine(IO.Path.GetTempPath(), "pudotettu.txt")
        IO.File.WriteAllBytes(polku, Text.Encoding.GetEncoding(1252).GetBytes(sisalto))
        Dim pudotus As New DragEventArgs(New DataObject(DataFormats.FileDrop, {polku}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               ' OnDragDrop is protected on Control, so it is invoked through
                               ' reflection to raise DragDrop on the text box without a real drag.
                               GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Nakyma.txtLahdeAineisto, {pudotus})
                           End Sub)
        ' A drop reads the file straight away, so no dialog is recorded.
        Assert.Empty(dialogit)
        Assert.Equal(sisalto, Nakyma.txtLahdeAineisto.Text)
        Assert.Equal(polku, Nakyma.lblTiedostonimi.Text)
    End Sub

    ''' <summary>
    ''' In both modes a chosen PDF is refused with a message, and the text box keeps what it held.
    ''' </summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub AvaaAlkuperainen_PdfTorjutaan(muunnaAakkoset As Boolean)
        Dim polku = IO.Path.Combine(IO.Path.GetTempPath(), "tiliote.pdf")
        IO.File.WriteAllText(polku, "%PDF-1.4")
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Nakyma.chkMuunnaAakkoset.Checked = muunnaAakkoset
                               Nakyma.txtLahdeAineisto.Text = "ennallaan"
                               Nakyma.cmdAvaaAlkuperainen.PerformClick()
                           End Sub, Tiedosto(polku), Tulos(DialogResult.OK))
        ' The first dialog is the file chooser and the second is the refusal, answered with OK.
        Assert.Equal(2, dialogit.Count)
        Assert.StartsWith("En voi avata pdf-tiedostoa sellaisenaan.", dialogit(1))
        Assert.Equal("ennallaan", Nakyma.txtLahdeAineisto.Text)
    End Sub

    ''' <summary>Of several files dropped at once, the first is read.</summary>
    <Fact>
    Public Sub PudotaKaksiTiedostoa()
        Dim ensimmainen = IO.Path.Combine(IO.Path.GetTempPath(), "pudotettu1.txt")
        Dim toinen = IO.Path.Combine(IO.Path.GetTempPath(), "pudotettu2.txt")
        ' The texts are plain ASCII, so reading them as UTF-8 or as ANSI gives the same result.
        IO.File.WriteAllText(ensimmainen, "05.03.2020 ASIAKAS OY 12,50" & vbCrLf)
        IO.File.WriteAllText(toinen, "06.03.2020 KAUPPA AB 3,00" & vbCrLf)
        Dim pudotus As New DragEventArgs(New DataObject(DataFormats.FileDrop, {ensimmainen, toinen}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Nakyma.txtLahdeAineisto, {pudotus})
                           End Sub)
        Assert.Empty(dialogit)
        ' Only the first file's line appears, so the second dropped path is not read.
        Assert.Equal("05.03.2020 ASIAKAS OY 12,50" & vbCrLf, Nakyma.txtLahdeAineisto.Text)
        Assert.Equal(ensimmainen, Nakyma.lblTiedostonimi.Text)
    End Sub

End Class
