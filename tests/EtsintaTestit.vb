''' <summary>Finding a suitable rule: the first one, and the next one after the chosen rule.</summary>
Public Class EtsintaTestit

    ''' <summary>
    ''' The confirmation that the next-rule search opens first. The tests answer it Yes so the
    ''' search goes on, and a test that lists dialogs expects it as the first entry.
    ''' </summary>
    Private Const Kysymys As String = "Tehdään uusi tulkintatulos. Jos olet tehnyt tulkintatulokseen muutoksia, ne katoavat. Jatketaanko silti ?"

    ''' <summary>
    ''' One string holds the chosen bank, format, copy method and grid row count, so a single
    ''' equality check covers both the rule that was picked and the number of rows its
    ''' interpretation gave.
    ''' </summary>
    Private Shared Function Valinta(v As frmVerkkotiliote) As String
        Return v.cboPankki.Text & "|" & v.cboVerkkopankkimuoto.Text & "|" & v.cboKopiointitapa.Text & "|" & v.grd.Rows.Count
    End Function

    ''' <summary>TITO and camt.053 are known from the text itself; other text is tried rule by rule.</summary>
    <Theory>
    <InlineData("tyot/tito.txt", "TITO|TITO|TITO|4")>
    <InlineData("tulkinnat/muut/camt053.xml", "XML-tiliote|camt.053|camt.053|2")>
    <InlineData("tulkinnat/op/tapahtumat_csv.txt", "OP|Yrityksen OP-verkkopalvelu|tilitapahtumat csv|2")>
    Public Sub EnsimmainenSopiva(syote As String, odotettu As String)
        Dim valittu = ""
        ' No answers are passed, so any dialog would be closed with Cancel and still recorded.
        ' Assert.Empty therefore requires the first-fit search to finish without asking anything.
        Assert.Empty(Aja(Sub()
                             Alusta(Nakyma)
                             Nakyma.txtLahdeAineisto.Text = IO.File.ReadAllText(Data(syote))
                             Nakyma.cmdEtsiTulkintaohje.PerformClick()
                             valittu = Valinta(Nakyma)
                         End Sub))
        Assert.Equal(odotettu, valittu)
    End Sub

    <Fact>
    Public Sub SeuraavaSopiva()
        Dim valittu = ""
        ' Painike("Yes") answers only the first dialog. Any later one would be cancelled and would
        ' also appear in dialogit, so the check on dialogit proves there was exactly one.
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Nakyma.txtLahdeAineisto.Text = IO.File.ReadAllText(Data("tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla.txt"))
                               Nakyma.cmdEtsiTulkintaohje.PerformClick()
                               valittu = Valinta(Nakyma)
                               ' The search continues from the rule just chosen. This text fits
                               ' two rules that share bank and copy method, and the second is
                               ' found after the first.
                               Nakyma.cmdEtsiSeuraavaSopivaTulkintaohje.PerformClick()
                               valittu &= " > " & Valinta(Nakyma)
                           End Sub, Painike("Yes"))
        Assert.Equal({Kysymys}, dialogit)
        Assert.Equal("Nordea|Yrityksen Classic-verkkopankki|html-muotoinen verkkotiliote maalaamalla|2 > " &
                     "Nordea|Yrityksen verkkopankki (Corporate Netbank)|html-muotoinen verkkotiliote maalaamalla|2", valittu)
    End Sub

    ''' <summary>When no later rule fits, the search says so and the starting rule is interpreted again.</summary>
    <Fact>
    Public Sub EiEnempaaSopivia()
        Dim valittu = ""
        Dim dialogit = Aja(Sub()
                               ' TulkitseOp sets the starting rule directly and interprets with
                               ' it, so the next-rule search starts from that rule without a
                               ' first-fit search.
                               TulkitseOp(Nakyma, {"05.03.2020;ASIAKAS OY;12344;+1234,50", "09.03.2020;PAPERIKAUPPA OY;;-40,00"})
                               Nakyma.cmdEtsiSeuraavaSopivaTulkintaohje.PerformClick()
                               valittu = Valinta(Nakyma)
                           End Sub, Tulos(DialogResult.Yes), Tulos(DialogResult.OK))
        Assert.Equal({Kysymys, "Ei löydy enempää sopivia tulkintaohjeita"}, dialogit)
        ' The same rule as at the start, with its two rows, shows that the starting rule was
        ' interpreted again after the failed search.
        Assert.Equal("OP|Yrityksen OP-verkkopalvelu|tilitapahtumat csv|2", valittu)
    End Sub

    ''' <summary>With a pause between attempts, answering No to "Seuraava?" stops the search there.</summary>
    <Fact>
    Public Sub TaukoJaLopetus()
        Dim valittu = ""
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Nakyma.txtLahdeAineisto.Text = OpTapahtumat("05.03.2020;ASIAKAS OY;12344;+1234,50", "09.03.2020;PAPERIKAUPPA OY;;-40,00")
                               ' With the pause on, the search asks "Seuraava?" after an attempt.
                               ' Answering No leaves the selection at the rule that was being
                               ' tried, here another bank's csv rule with two rows.
                               Nakyma.chkTaukoTulkinnassa.Checked = True
                               Nakyma.cmdEtsiTulkintaohje.PerformClick()
                               valittu = Valinta(Nakyma)
                           End Sub, Tulos(DialogResult.No))
        Assert.Equal({"Seuraava?"}, dialogit)
        Assert.Equal("Danske Bank|Business Online|tilitapahtumat tiedostoon csv|2", valittu)
    End Sub

End Class
