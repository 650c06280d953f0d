''' <summary>
''' One test per OP interpreting rule, through the real form: the input in tests/data/tulkinnat/op,
''' the rows as "Pvm|Selite1|Selite2|Debet|Kredit|Summa".
''' </summary>
Public Class TulkinnatOpTestit

    ''' <summary>
    ''' Each case gives the bank, format and method to choose, an input file under the test data, a
    ''' settings string, and then the expected rows. Deposits carry 1910 as debet and withdrawals
    ''' carry it as kredit, with ???? on the side no rule decides. In the bundled cases, one total
    ''' row has **** as debet and its parts have **** as kredit, and the parts add up to the total:
    ''' 100,00 + 50,00 = 150,00. Some files recur under another method, under the personal service
    ''' or with txtVuosi cleared, and they must give the same rows.
    ''' </summary>
    <Theory>
    <InlineData("OP", "Tulostettu asiakkaalla", "Yritystili", "tulkinnat/op/tulostettu_yritystili.txt", "",
                "5.3.2020|705 VIITESIIRTO|00000000000000012344|1910|????|234,50", "9.3.2020|PAPERIKAUPPA OY|Viesti: Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Tulostettu asiakkaalla", "Yritystili NETS tapahtumat eritellen", "tulkinnat/op/tulostettu_yritystili_nets.txt", "",
                "5.3.2020|NETS lasku|1234561|1910|????|100,00", "5.3.2020|NETS hyvityslasku|1234587|????|1910|30,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat maalaamalla", "tulkinnat/op/yr_tapmaal.txt", "",
                "9.3.2020|FI98 7654 3210 9876 54|PAPERIKAUPPA OY|????|1910|40,00", "5.3.2020|FI12 3456 7890 1234 56|ASIAKAS OY|1910|????|1234,50")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat maalaamalla", "tulkinnat/op/yr_tapmaal_otsikot.txt", "",
                "9.3.2020|FI98 7654 3210 9876 54|PAPERIKAUPPA OY|????|1910|40,00", "5.3.2020|FI12 3456 7890 1234 56|ASIAKAS OY|1910|????|1234,50")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat maalaamalla, selaintyyppi 2", "tulkinnat/op/yr_tapmaal_selain2.txt", "",
                "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00", "5.3.2020|ASIAKAS OY|Viite: 12344|1910|????|234,50")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat maalaamalla, selaintyyppi 3", "tulkinnat/op/yr_tapmaal_selain3.txt", "",
                "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat maalaamalla, selaintyyppi 3", "tulkinnat/op/yr_tapmaal_selain3_otsikot.txt", "",
                "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat csv", "tulkinnat/op/tapahtumat_csv.txt", "",
                "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote csv", "tulkinnat/op/yr_tiliote_csv.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote csv, muoto 2", "tulkinnat/op/yr_tiliote_csv_muoto2.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote csv, muoto 2", "tulkinnat/op/yr_tiliote_csv_muoto2_tyhjarivi.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote csv sis. maksupalvelu", "tulkinnat/op/yr_tiliote_csv_maksupalvelu.txt", "",
                "5.3.2020|106 VIITESIIRTO||1910|????|1234,50", "9.3.2020|106 MAKSUPALVELU||****|1910|100,00", "9.3.2020|PAPERIKAUPPA OY|00000000000000012357|????|****|100,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi D", "tulkinnat/op/yr_tiliote_pdf_tyyppiD.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi D", "tulkinnat/op/yr_tiliote_pdf_tyyppiD_tyhjanimi.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|J|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi D", "tulkinnat/op/yr_tiliote_pdf_tyyppiD_yksirivi.txt", "chkTosnoJuokseva=False")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi D2", "tulkinnat/op/yr_tiliote_pdf_tyyppiD2.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi F", "tulkinnat/op/yr_tiliote_pdf_tyyppiF.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi F", "tulkinnat/op/yr_tiliote_pdf_tyyppiF_lyhytrivi.txt", "",
                "5.3.2020|ABC|12344|1910|????|1234,50", "7.3.2020|VERKKOKAUPPA.FI||????|1910|12,00", "9.3.2020|||????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi F", "tulkinnat/op/yr_tiliote_pdf_tyyppiF_tyhjarivi.txt", "",
                "9.3.2020|||????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/op/yr_tiliote_pdf_tyyppiK.txt", "",
                "5.3.2020|PAPERIKAUPPA OY||????|1910|40,00", "9.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/op/yr_tiliote_pdf_tyyppiK_miinus.txt", "",
                "5.3.2020|PAPERIKAUPPA OY||????|1910|40,00", "9.3.2020|OSUUSPANKKI Kuukausimaksu -||????|1910|15,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/op/yr_tiliote_pdf_tyyppiK_loppu.txt", "",
                "9.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "12.3.2020|OSUUSPANKKI||????|1910|15,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 0", "tulkinnat/op/yr_tiliote_pdf_tyyppi0.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 0", "tulkinnat/op/yr_tiliote_pdf_tyyppi0_ei_tapahtumia.txt", "chkTosnoJuokseva=False")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 0", "tulkinnat/op/yr_tiliote_pdf_tyyppi0_loppu.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|,", "9.3.2020|J||????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 0", "tulkinnat/op/yr_tiliote_pdf_tyyppi0_viesti.txt", "",
                "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 0", "tulkinnat/op/yr_tiliote_pdf_tyyppi0_nippu.txt", "",
                "9.3.2020|TILISIIRTO|SAAJA: PAPERIKAUPPA OY|****|1910|150,00", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|****|????|100,00", "9.3.2020|SIIVOUS OY|Lasku 99|****|????|50,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla", "tulkinnat/op/yr_tiliote_pdf.txt", "",
                "5.3.2020|ASIAKAS OY|12345|1910|????|1234,50", "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla", "tulkinnat/op/yr_tiliote_pdf_tyhjarivi.txt", "",
                "6.3.2020||Lasku 123|????|1910|45,20", "7.3.2020|OSUUSPANKKI||????|1910|5,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/op/yr_tiliote_pdf_tyyppi2.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012345|1910|????|1234,50", "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/op/yr_tiliote_pdf_tyyppi2_loppu.txt", "",
                "5.3.2020|VIITESIIRTO|00000000000000012345|1910|????|1234,50", "6.3.2020|KAUPPA OY||????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/op/yr_tiliote_pdf_tyyppi2_viesti.txt", "",
                "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/op/yr_tiliote_pdf_tyyppi2_nippu.txt", "",
                "9.3.2020|TILISIIRTO|SAAJA: PAPERIKAUPPA OY|****|1910|150,00", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|****|????|100,00", "9.3.2020|SIIVOUS OY|Lasku 99|****|????|50,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 4", "tulkinnat/op/yr_tiliote_pdf_tyyppi4.txt", "",
                "5.3.2020|VIITESIIRTO 00000000000000012345|12345|1910|????|1234,50", "6.3.2020|TILISIIRTO KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 4", "tulkinnat/op/yr_tiliote_pdf_tyyppi4_numeroselite.txt", "",
                "5.3.2020|VIITESIIRTO 00000000000000012345|12345|1910|????|1234,50", "6.3.2020|KAUPPA OY||????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 5", "tulkinnat/op/yr_tiliote_pdf_tyyppi5.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012345|1910|????|1234,50", "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 5", "tulkinnat/op/yr_tiliote_pdf_tyyppi5_tyhjanimi.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012345|1910|????|1234,50", "6.3.2020|TILIMAKSU|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 5", "tulkinnat/op/yr_tiliote_pdf_tyyppi5.txt", "txtVuosi=",
                "5.3.2020|ASIAKAS OY|00000000000000012345|1910|????|1234,50", "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 6", "tulkinnat/op/yr_tiliote_pdf_tyyppi6.txt", "",
                "5.3.2020|ASIAKAS OY|12345|1910|????|1234,50", "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 6", "tulkinnat/op/yr_tiliote_pdf_tyyppi6_tilisana.txt", "",
                "5.3.2020||12345|1910|????|1234,50", "6.3.2020|KAUPPA OY||????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tiliote Kultalinkistä maalaamalla", "tulkinnat/op/yr_tiliote_kultalinkki.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS||1910|????|1234,50", "6.3.2020|TILISIIRTO KAUPPA||????|1910|45,20")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tiliote Kultalinkistä maalaamalla", "tulkinnat/op/yr_tiliote_kultalinkki_eitapahtumia.txt", "chkTosnoJuokseva=False")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tiliote Kultalinkistä maalaamalla, sis. maksupalvelu", "tulkinnat/op/yr_tiliote_kultalinkki_maksupalvelu.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS||1910|????|1234,50", "6.3.2020|TILISIIRTO KAUPPA||****|1910|100,00", "6.3.2020|KAUPPA OY|00000000000000054321|????|****|100,00")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tiliote Kultalinkistä maalaamalla, sis. maksupalvelu", "tulkinnat/op/yr_tiliote_kultalinkki_maksupalvelu_eitapahtumia.txt", "chkTosnoJuokseva=False")>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tapahtumat Kultalinkistä, tab-eroteltu", "tulkinnat/op/kultalinkki_tab.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012345|1910|????|1234,50", "6.3.2020|KAUPPA OY||????|1910|45,20")>
    <InlineData("OP", "OP-verkkopalvelu", "tilitapahtumat maalaamalla", "tulkinnat/op/hlo_tapmaal.txt", "",
                "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20", "5.3.2020|ASIAKAS OY|Viite: 00000000000000012345|1910|????|1234,50")>
    <InlineData("OP", "OP-verkkopalvelu", "tilitapahtumat maalaamalla", "tulkinnat/op/hlo_tapmaal_otsikot.txt", "",
                "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20", "5.3.2020|ASIAKAS OY|Viite: 00000000000000012345|1910|????|1234,50")>
    <InlineData("OP", "OP-verkkopalvelu", "tilitapahtumat maalaamalla, selaintyyppi 2", "tulkinnat/op/hlo_tapmaal_selain2.txt", "",
                "6.3.2020|KAUPPA OY||????|1910|45,20", "5.3.2020|ASIAKAS OY||1910|????|1234,50")>
    <InlineData("OP", "OP-verkkopalvelu", "verkkotiliote csv", "tulkinnat/op/yr_tiliote_csv.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|Lasku 1234|????|1910|40,00")>
    <InlineData("OP", "OP-verkkopalvelu", "verkkotiliote pdf maalaamalla", "tulkinnat/op/yr_tiliote_pdf.txt", "",
                "5.3.2020|ASIAKAS OY|12345|1910|????|1234,50", "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/op/yr_tiliote_pdf_tyyppi2.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012345|1910|????|1234,50", "6.3.2020|KAUPPA OY|Lasku 123|????|1910|45,20")>
    <InlineData("OP", "OP-verkkopalvelu", "verkkotiliote pdf maalaamalla, tyyppi 3", "tulkinnat/op/hlo_tiliote_pdf_tyyppi3.txt", "",
                "5.3.2020|PALVELUMAKSU Tilin hinta|Tilin hinta|????|1910|5,00", "6.3.2020|ASIAKAS OY|12345|1910|????|1234,50")>
    Public Sub Tulkinta(pankki As String, muoto As String, tapa As String, syote As String, asetukset As String, ParamArray odotetut() As String)
        ' TarkistaTulkinta gets the three choices, the input file, the settings and the rows to
        ' compare. A case whose InlineData ends after the settings passes no row strings, so
        ' ParamArray hands over an empty odotetut array. Every such case sets
        ' chkTosnoJuokseva=False. In the other cases the settings string stays empty or, as with
        ' txtVuosi=, clears a field.
        TarkistaTulkinta(pankki, muoto, tapa, syote, asetukset, odotetut)
    End Sub

End Class
