''' <summary>Counter-account rule files: new, open, save, save as, open from the recent list.</summary>
Public Class VastatiliTestit

    Private Shared ReadOnly Hakemisto As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "vastatilit")).FullName

    ''' <summary>A rule file as the program writes it, with "key=account" rules.</summary>
    Private Shared Function Tiedosto(nimi As String, ParamArray saannot() As String) As String
        Dim ds As New DataSet("dsVastatilit")
        Dim t = ds.Tables.Add("dtVastatilit")
        t.Columns.Add("SelitteenOsa") : t.Columns.Add("Vastatili")
        For Each s In saannot
            t.Rows.Add(s.Split("="c))
        Next
        Dim polku = IO.Path.Combine(Hakemisto, nimi)
        ds.WriteXml(polku, XmlWriteMode.IgnoreSchema)
        Return polku
    End Function

    Private Shared Function Luettu(polku As String) As String()
        Dim ds As New DataSet
        ds.ReadXml(polku)
        Return If(ds.Tables.Count = 0, {}, SaantoRivit(ds.Tables(0)))
    End Function

    Private Shared Function Taulu() As String()
        Return SaantoRivit(CType(Nakyma.grdVastatilit.DataSource, DataView).Table)
    End Function

    Private Shared Function SaantoRivit(t As DataTable) As String()
        Return t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & "=" & CStr(r(1))).ToArray
    End Function

    ''' <summary>Chooses polku in the recent list and opens it, as a user does.</summary>
    Private Shared Sub ValitseViimeisimmista(polku As String)
        Dim lista = Nakyma.grdViimeisimmatVastatilitiedostot
        lista.CurrentCell = lista.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = polku).Cells(0)
        Nakyma.cmdAvaaViimeisimmista.PerformClick()
    End Sub

    <Fact>
    Public Sub Uusi()
        Dim polku = IO.Path.Combine(Hakemisto, "uusi.vas")
        IO.File.Delete(polku)
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Saannot(Nakyma, "VUOKRA=3100")
                               Nakyma.cmdUusi.PerformClick()
                           End Sub, Tulos(DialogResult.Yes), Ohjelma.Tiedosto(polku))
        Assert.Equal("Tyhjennetäänkö vastatilitaulukko?", dialogit(0))
        Assert.Empty(Taulu())
        Assert.Equal(polku, Nakyma.lblVastatilitiedosto.Text)
        Assert.Empty(Luettu(polku))
    End Sub

    ''' <summary>Opening stores the open file first, and adds the new file to the recent list and viimvast.xml.</summary>
    <Fact>
    Public Sub Avaa()
        Dim polku = Tiedosto("avattava.vas", "VUOKRA=3100", "SÄHKÖ=4400")
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Saannot(Nakyma, "VANHA=1")
                               Nakyma.cmdVastatilitAvaa.PerformClick()
                           End Sub, Ohjelma.Tiedosto(polku))
        Assert.Single(dialogit)
        Assert.Equal({"VANHA=1"}, Luettu(gJuurenPolku & "testit.vas"))
        Assert.Equal({"VUOKRA=3100", "SÄHKÖ=4400"}, Taulu())
        Assert.Equal(polku, Nakyma.lblVastatilitiedosto.Text)
        Assert.Contains(polku, CType(Nakyma.grdViimeisimmatVastatilitiedostot.DataSource, DataView).Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Contains(polku, IO.File.ReadAllText(gJuurenPolku & "viimvast.xml"))
    End Sub

    ''' <summary>An edit in the grid marks the rules unsaved, so saving asks first; unedited rules are saved as they are.</summary>
    <Fact>
    Public Sub Tallenna()
        Dim polku = Tiedosto("tallennettava.vas")
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Saannot(Nakyma, "VUOKRA=3100")
                               Nakyma.lblVastatilitiedosto.Text = polku
                               Nakyma.grdVastatilit.Rows(0).Cells(1).Value = "3200"
                               Nakyma.cmdTallenna.PerformClick()
                           End Sub, Tulos(DialogResult.Yes))
        Assert.Equal({"Tallennetaanko vanhan " & polku & "-tiedoston päälle?"}, dialogit)
        Assert.Equal({"VUOKRA=3200"}, Luettu(polku))
        Assert.Empty(Aja(Sub()
                             CType(Nakyma.grdVastatilit.DataSource, DataView).Table.Rows.Add("SÄHKÖ", "4400")
                             Nakyma.cmdTallenna.PerformClick()
                         End Sub))
        Assert.Equal({"VUOKRA=3200", "SÄHKÖ=4400"}, Luettu(polku))
    End Sub

    <Fact>
    Public Sub TallennaNimella()
        Dim polku = IO.Path.Combine(Hakemisto, "nimella.vas")
        IO.File.Delete(polku)
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Saannot(Nakyma, "VUOKRA=3100")
                               Nakyma.cmdVastatilitTallenna.PerformClick()
                           End Sub, Ohjelma.Tiedosto(polku))
        Assert.Single(dialogit)
        Assert.Equal({"VUOKRA=3100"}, Luettu(polku))
        Assert.Equal(polku, Nakyma.lblVastatilitiedosto.Text)
    End Sub

    ''' <summary>A file chosen in the recent list is opened, after the open file is stored.</summary>
    <Fact>
    Public Sub AvaaViimeisimmista()
        Dim ensimmainen = Tiedosto("viimeisin1.vas", "VUOKRA=3100")
        Dim toinen = Tiedosto("viimeisin2.vas", "SÄHKÖ=4400")
        Aja(Sub()
                Alusta(Nakyma)
                Nakyma.cmdVastatilitAvaa.PerformClick()
            End Sub, Ohjelma.Tiedosto(ensimmainen))
        Aja(Sub() Nakyma.cmdVastatilitAvaa.PerformClick(), Ohjelma.Tiedosto(toinen))
        Dim dialogit = Aja(Sub() ValitseViimeisimmista(ensimmainen))
        Assert.Empty(dialogit)
        Assert.Equal({"VUOKRA=3100"}, Taulu())
        Assert.Equal(ensimmainen, Nakyma.lblVastatilitiedosto.Text)
        Assert.Equal({"SÄHKÖ=4400"}, Luettu(toinen))
    End Sub

    ''' <summary>
    ''' A recent file that can no longer be read leaves the table empty and no file named, so the
    ''' next switch asks for a name and the file that was open keeps its rules.
    ''' </summary>
    <Fact>
    Public Sub AvaaViimeisimmista_LukukelvotonTiedosto()
        Dim poistettu = Tiedosto("viimeisin3.vas", "VUOKRA=3100")
        Dim seuraava = Tiedosto("viimeisin4.vas", "VESI=4500")
        Dim avoin = Tiedosto("viimeisin5.vas", "SÄHKÖ=4400")
        Aja(Sub()
                Alusta(Nakyma)
                Nakyma.cmdVastatilitAvaa.PerformClick()
            End Sub, Ohjelma.Tiedosto(poistettu))
        Aja(Sub() Nakyma.cmdVastatilitAvaa.PerformClick(), Ohjelma.Tiedosto(seuraava))
        Aja(Sub() Nakyma.cmdVastatilitAvaa.PerformClick(), Ohjelma.Tiedosto(avoin))
        IO.File.Delete(poistettu)
        Assert.Single(Aja(Sub() ValitseViimeisimmista(poistettu)))
        ' Mono's grid adds empty rows to the recent list while the error is shown; they are let go
        ' so that the list is as the program keeps it.
        Aja(Sub()
                For Each r In CType(Nakyma.grdViimeisimmatVastatilitiedostot.DataSource, DataView).Table.Rows.Cast(Of DataRow).Where(Function(x) IsDBNull(x(0))).ToList
                    r.Delete()
                Next
            End Sub)
        Aja(Sub() ValitseViimeisimmista(seuraava))
        Assert.Equal({"VESI=4500"}, Taulu())
        Assert.Equal(seuraava, Nakyma.lblVastatilitiedosto.Text)
        Assert.Equal({"SÄHKÖ=4400"}, Luettu(avoin))
    End Sub

    ''' <summary>A file that can't be read leaves the table empty and no file named, so the next open keeps the old file's rules.</summary>
    <Fact>
    Public Sub Avaa_LukukelvotonTiedosto()
        Dim avoin = Tiedosto("avaa_avoin.vas", "VUOKRA=3100")
        Dim rikki = IO.Path.Combine(Hakemisto, "rikki.vas")
        IO.File.WriteAllText(rikki, "ei sääntöjä")
        Aja(Sub()
                Alusta(Nakyma)
                Saannot(Nakyma, "VUOKRA=3100")
                Nakyma.lblVastatilitiedosto.Text = avoin
                Nakyma.cmdVastatilitAvaa.PerformClick()
            End Sub, Ohjelma.Tiedosto(rikki))
        Assert.Empty(Taulu())
        Aja(Sub() Nakyma.cmdVastatilitAvaa.PerformClick())
        Assert.Equal({"VUOKRA=3100"}, Luettu(avoin))
    End Sub

    ''' <summary>Cancelling the save of a cleared table leaves no file named, so the next switch keeps the old file's rules.</summary>
    <Fact>
    Public Sub Uusi_TallennusPeruttu()
        Dim polku = Tiedosto("uusi_peruttu.vas", "VUOKRA=3100")
        Aja(Sub()
                Alusta(Nakyma)
                Saannot(Nakyma, "VUOKRA=3100")
                Nakyma.lblVastatilitiedosto.Text = polku
                Nakyma.cmdUusi.PerformClick()
            End Sub, Tulos(DialogResult.Yes))
        Assert.Empty(Taulu())
        Aja(Sub() Nakyma.cmdVastatilitAvaa.PerformClick())
        Assert.Equal({"VUOKRA=3100"}, Luettu(polku))
    End Sub

End Class
