''' <summary>The result: copied to the clipboard, written as a KTL file, saved and read back.</summary>
Public Class TulosTestit

    Private Shared ReadOnly Tapahtumat As String() = {"05.03.2020;ASIAKAS OY;12344;+125,50", "06.03.2020;ÄÄNI KY;1232;+10,00",
                                                      "07.03.2020;KOLMAS OY;1245;+1,00", "08.03.2020;PAPERI OY;;-40,00"}

    ''' <summary>The demo copies two rows, after saving the form state.</summary>
    <Fact>
    Public Sub LeikepoydalleKaksiRivia()
        Dim oma = ""
        Dim teksti = ""
        Assert.Empty(Aja(Sub()
                             TulkitseOp(Nakyma, Tapahtumat)
                             oma = gJuurenPolku & "verkkote.oma"
                             IO.File.Delete(oma)
                             Nakyma.cmdLeikepoydalle.PerformClick()
                             teksti = Clipboard.GetText()
                         End Sub))
        Assert.Equal("100" & vbTab & "8.3.2020" & vbTab & vbTab & vbTab & vbTab & "PAPERI OY" & vbTab & vbTab & "????" & vbTab & "1910" & vbTab & "40,00" & vbCrLf &
                     "101" & vbTab & "7.3.2020" & vbTab & vbTab & vbTab & vbTab & "KOLMAS OY" & vbTab & "1245" & vbTab & "1910" & vbTab & "????" & vbTab & "1,00" & vbCrLf, teksti)
        Assert.True(IO.File.Exists(oma))
    End Sub

    ''' <summary>
    ''' The KTL file: a header with the service code twice, a record per reference payment (two in
    ''' the demo) and a trailer. Opening the file afterwards fails under Mono, after it is written.
    ''' </summary>
    <Fact>
    Public Sub KtlTiedosto()
        Aja(Sub() TulkitseOp(Nakyma, Tapahtumat))
        Dim tiedosto = gJuurenPolku & "~ktltulo.txt"
        IO.File.Delete(tiedosto)
        Record.Exception(Sub() Aja(Sub() Nakyma.cmdKTL.PerformClick(), Syota("12345")))
        Const Loppu As String = "Taldania Tapahtumat Netistä -ohjelman luoma apuaineisto"
        Assert.Equal({"0" & Space(12) & "12345    1" & "12345    " & Loppu,
                      "3" & Space(14) & "200307200307" & Space(16) & "00000000000000001245" & "KOLMAS OY   " & "1 " & "0000000100" & "0 0",
                      "3" & Space(14) & "200306200306" & Space(16) & "00000000000000001232" & "AANI KY     " & "1 " & "0000001000" & "0 0",
                      "9" & Space(52) & Loppu, ""}, IO.File.ReadAllText(tiedosto).Split({vbCrLf}, StringSplitOptions.None))
    End Sub

    ''' <summary>A result saved under a timestamp is read back; reading over rows asks first, and No keeps them.</summary>
    <Fact>
    Public Sub TallennaJaLueTulkinta()
        Dim polku = ""
        Dim alkuperainen As String() = Nothing, kielletty As String() = Nothing, luettu As String() = Nothing
        Dim dialogit = Aja(Sub()
                               TulkitseOp(Nakyma, Tapahtumat)
                               alkuperainen = Rivit(Nakyma, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9)
                               Nakyma.cmdTallennaTulkinta.PerformClick()
                               polku = Nakyma.lblRivejaKpl.Text.Replace("Tallennettu tulkinta nimelle ", "")
                               Nakyma.grd(5, 0).Value = "MUUTETTU"
                               Nakyma.cmdLueTulkinta.PerformClick()
                               kielletty = Rivit(Nakyma, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9)
                               Nakyma.cmdLueTulkinta.PerformClick()
                               luettu = Rivit(Nakyma, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9)
                           End Sub, Tulos(DialogResult.No), Tulos(DialogResult.Yes), Sub(f) Tiedosto(polku)(f))
        Assert.StartsWith(gJuurenPolku & Now.ToString("yyyy-MM-dd-"), polku)
        Assert.EndsWith(".tul", polku)
        Assert.StartsWith("100|8.3.2020||||MUUTETTU|", kielletty(0))
        Assert.Equal(3, dialogit.Count)
        Assert.Equal(alkuperainen, luettu)
    End Sub

    ''' <summary>
    ''' Saved under a timestamp in the data folder or with a chosen name, and opened in Notepad, the
    ''' stand-in that prints it.
    ''' </summary>
    <Theory>
    <InlineData("cmdTallennaTulkinta", False)>
    <InlineData("cmdTallennaTulkintaNimella", True)>
    Public Sub TallennaJaAvaaMuistiossa(painike As String, nimella As Boolean)
        Dim polku = IO.Path.Combine(IO.Path.GetTempPath(), "tulkinta.tul")
        IO.File.Delete(polku)
        Aja(Sub() TulkitseOp(Nakyma, {"05.03.2020;ASIAKAS OY;12344;+125,50"}, "chkAvaaTallennettuTulkintatulosMuistiossa=True"))
        Dim tuloste = Ohjelma.Tuloste(Sub() Napsauta(painike), Tiedosto(polku))
        Dim tallennettu = Nakyma.lblRivejaKpl.Text.Replace("Tallennettu tulkinta nimelle ", "")
        Dim odotettu = "100" & vbTab & "5.3.2020" & vbTab & vbTab & vbTab & vbTab & "ASIAKAS OY" & vbTab & "12344" & vbTab & "1910" & vbTab & "????" & vbTab & "125,50" & vbTab & vbCrLf
        If nimella Then Assert.Equal(polku, tallennettu)
        Assert.Equal(odotettu, IO.File.ReadAllText(tallennettu))
        Assert.Equal(odotettu, tuloste)
    End Sub

    ''' <summary>With no rows, saving and searching say so.</summary>
    <Theory>
    <InlineData("cmdTallennaTulkinta", "ei tallennettavia rivejä. Tulkitse ensin")>
    <InlineData("cmdTallennaTulkintaNimella", "ei tallennettavia rivejä. Tulkitse ensin")>
    <InlineData("cmdEtsi", "Ei tulkittuja rivejä, joista etsiä. Tulkitse ensin tiliote")>
    <InlineData("cmdEtsiEd", "Ei tulkittuja rivejä, joista etsiä. Tulkitse ensin tiliote")>
    Public Sub IlmanRiveja(painike As String, viesti As String)
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Napsauta(painike)
                           End Sub)
        Assert.Equal({viesti}, dialogit)
    End Sub

    ''' <summary>Reading a saved result skips a line of fewer than ten fields.</summary>
    <Fact>
    Public Sub LueTulkinta_LyhytRivi()
        Dim polku = IO.Path.Combine(IO.Path.GetTempPath(), "lyhyt.tul")
        IO.File.WriteAllText(polku, String.Join(vbTab, "100", "5.3.2020", "", "", "", "ASIAKAS OY", "12344", "1910", "????", "125,50", "") & vbCrLf &
                                    String.Join(vbTab, "101", "6.3.2020", "", "", "", "KAUPPA AB", "", "????", "1910") & vbCrLf)
        Dim luettu As String() = Nothing
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Nakyma.cmdLueTulkinta.PerformClick()
                               luettu = Rivit(Nakyma)
                           End Sub, Tiedosto(polku))
        Assert.Single(dialogit)
        Assert.Equal({"5.3.2020|ASIAKAS OY|12344|1910|????|125,50"}, luettu)
    End Sub

End Class
