''' <summary>
''' One test per OP interpreting rule, through the real form: the input in tests/data/tulkinnat/op,
''' the rows as "Pvm|Selite1|Selite2|Debet|Kredit|Summa".
''' </summary>
Public Class TulkinnatOpTestit

    <Theory>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat csv", "tulkinnat/op/tapahtumat_csv.txt", "",
                "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tapahtumat Kultalinkistä, tab-eroteltu", "tulkinnat/op/kultalinkki_tab.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012345|1910|????|1234,50", "6.3.2020|KAUPPA OY||????|1910|45,20")>
    <InlineData("OP", "OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 3", "tulkinnat/op/hlo_tiliote_pdf_tyyppi3.txt", "",
                "5.3.2020|PALVELUMAKSU Tilin hinta|Tilin hinta|????|1910|5,00", "6.3.2020|ASIAKAS OY|12345|1910|????|1234,50")>
    Public Sub Tulkinta(pankki As String, muoto As String, tapa As String, syote As String, asetukset As String, ParamArray odotetut() As String)
        TarkistaTulkinta(pankki, muoto, tapa, syote, asetukset, odotetut)
    End Sub

End Class
