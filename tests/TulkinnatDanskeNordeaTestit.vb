''' <summary>
''' One test per Danske Bank and Nordea interpreting rule, through the real form: the input in
''' tests/data/tulkinnat/danske and tests/data/tulkinnat/nordea, the rows as
''' "Pvm|Selite1|Selite2|Debet|Kredit|Summa".
''' </summary>
Public Class TulkinnatDanskeNordeaTestit

    ''' <summary>
    ''' xUnit runs Tulkinta once for each InlineData row below. Each row gives, in order: the bank,
    ''' the banking service, the way the statement was taken, the input path under tests/data, a
    ''' settings string, and then one to three expected rows. The settings string is empty in every
    ''' row except the sata.txt case, which passes "optVainOtot="; there, only the 12,00 row with
    ''' Kredit 1910 is expected. In these rows, amounts with Debet 1910, such as 1234,50, come from
    ''' the customer, and amounts with Kredit 1910, such as 40,00 or 12,00, go to shops. Empty
    ''' fields show as nothing between bars, so "9.3.2020|||1910|????|," expects empty names and a
    ''' bare comma as the sum.
    ''' </summary>
    <Theory>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat maalaamalla", "tulkinnat/danske/danske_busi_tapmaal.txt", "",
                "5.3.2020|ASIAKAS OY|LASKU 1234|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat maalaamalla, selaintyyppi 2", "tulkinnat/danske/danske_business_tapmaal_selain2.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat maalaamalla, selaintyyppi 2", "tulkinnat/danske/danske_business_tapmaal_selain2_tyhjasumma.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat maalaamalla, selaintyyppi 2", "tulkinnat/danske/danske_business_tapmaal_selain2_viimeinenilmansummaa.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat maalaamalla, selaintyyppi 3", "tulkinnat/danske/danske_business_tapmaal_selain3.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat maalaamalla, selaintyyppi 4", "tulkinnat/danske/danske_business_tapmaal_selain4.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat maalaamalla, selaintyyppi 4", "tulkinnat/danske/danske_business_tapmaal_selain4_kolmerivia.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat maalaamalla, selaintyyppi 4", "tulkinnat/danske/danske_business_tapmaal_selain4_kesken.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat tiedostoon csv, tyyppi 2", "tulkinnat/danske/danske_csv_tapa2.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|RF18539007547034|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "tilitapahtumat tiedostoon csv", "tulkinnat/danske/danske_csv.txt", "",
                "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00", "5.3.2020|ASIAKAS OY||1910|????|1234,50")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/danske/danske_pdf_tyyppiK.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/danske/danske_pdf_tyyppiK_yksirivinen.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY||1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/danske/danske_pdf_tyyppiK_rivinvaihto.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY||1910|????|1234,50", "9.3.2020|KORTTIOSTO PAPERIKAUPPA||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/danske/danske_pdf_tyyppiK_loppu.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/danske/danske_pdf_tyyppiK_nelirivinen.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/danske/danske_pdf_tyyppiK_paivarivit.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K", "tulkinnat/danske/danske_pdf_tyyppiK_loppurivinvaihto.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K2", "tulkinnat/danske/danske_pdf_tyyppiK2.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY||1910|????|1234,50", "9.3.2020|KORTTIOSTO PAPERIKAUPPA||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K2", "tulkinnat/danske/danske_pdf_tyyppiK2_yksirivinen.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY||1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K2", "tulkinnat/danske/danske_pdf_tyyppiK2_rivinvaihto.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY||1910|????|1234,50", "9.3.2020|KORTTIOSTO PAPERIKAUPPA||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K2", "tulkinnat/danske/danske_pdf_tyyppiK2_loppu.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K2", "tulkinnat/danske/danske_pdf_tyyppiK2_nelirivinen.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K2", "tulkinnat/danske/danske_pdf_tyyppiK2_paivarivit.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi K2", "tulkinnat/danske/danske_pdf_tyyppiK2_loppurivinvaihto.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla", "tulkinnat/danske/danske_pdf.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|OSTOPÄIVÄ 08.03.|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla", "tulkinnat/danske/danske_pdf_tyhjarivi.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|OSTOPÄIVÄ 08.03.|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla", "tulkinnat/danske/danske_pdf_kolmirivinen.txt", "",
                "5.3.2020|||1910|????|1234,50", "9.3.2020|FI12 3456 7890 1234 56||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla", "tulkinnat/danske/danske_pdf_tiliotteeton.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/danske/danske_pdf_tyyppi2.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/danske/danske_pdf_tyyppi2_pitkaloppu.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|TILISIIRTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/danske/danske_pdf_tyyppi2_yksi.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/danske/danske_pdf_tyyppi2_yksirivinen.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "6.3.2020|KIOSKI OY||????|1910|5,00", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/danske/danske_pdf_tyyppi2_kaksipaivaa.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "6.3.2020|KIOSKI OY||????|1910|5,00", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/danske/danske_pdf_tyyppi2_pvmrivit.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|||1910|????|,")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/danske/danske_pdf_tyyppi2_loppurivinvaihto.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|TILISIIRTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 3", "tulkinnat/danske/danske_pdf_tyyppi3.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 3", "tulkinnat/danske/danske_pdf_tyyppi3_tyhjarivi.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "7.3.2020|FI12 3456 7890 1234 56||????|1910|40,00", "9.3.2020|||????|1910|5,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 3", "tulkinnat/danske/danske_pdf_tyyppi3_tiliotteeton.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 4", "tulkinnat/danske/danske_pdf_tyyppi4.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "verkkotiliote pdf maalaamalla, tyyppi 4", "tulkinnat/danske/danske_pdf_tyyppi4_tyhjarivi.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "7.3.2020|FI12 3456 7890 1234 56||????|1910|40,00", "9.3.2020|||????|1910|5,00")>
    <InlineData("Danske Bank", "Business Online", "tulosta taulukkoon csv", "tulkinnat/danske/danske_taulukkoon_csv.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Danske Bank", "Business Online", "tulosta taulukkoon csv", "tulkinnat/danske/danske_taulukkoon_csv_tyhjamaksaja.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "10.3.2020|||????|1910|5,00")>
    <InlineData("Danske Bank", "Henkilöasiakkaan verkkopankki", "verkkotiliote pdf maalaamalla", "tulkinnat/danske/danske_yksit_pdf.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Henkilöasiakkaan verkkopankki", "verkkotiliote pdf maalaamalla", "tulkinnat/danske/danske_yksit_pdf_rivinvaihto.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|VUOKRANANTAJA OY|TILISIIRTO|????|1910|100,00")>
    <InlineData("Danske Bank", "Henkilöasiakkaan verkkopankki", "verkkotiliote pdf maalaamalla", "tulkinnat/danske/danske_yksit_pdf_loppu.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Danske Bank", "Henkilöasiakkaan verkkopankki", "verkkotiliote pdf maalaamalla", "tulkinnat/danske/danske_yksit_pdf_ilman_etumerkkia.txt", "",
                "5.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00", "6.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|KAUPPA OY|KORTTIOSTO|????|1910|12,00")>
    <InlineData("Danske Bank", "Henkilöasiakkaan verkkopankki", "verkkotiliote pdf maalaamalla, Firefox 52.0", "tulkinnat/danske/danske_yksit_pdf_firefox52.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "tilitapahtumat maalaamalla, tyyppi 2", "tulkinnat/nordea/nordea_classic_tapmaal_tyyppi2.txt", "",
                "5.3.2020|TILISIIRTO|ASIAKAS OY|1910|????|1234,50", "9.3.2020|KORTTIOSTO|KAUPPA AB|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "tilitapahtumat maalaamalla, tyyppi 2", "tulkinnat/nordea/nordea_classic_tapmaal_tyyppi2_lyhytrivi.txt", "",
                "5.3.2020|TILISIIRTO|ASIAKAS OY|1910|????|1234,50", "9.3.2020|KORTTIOSTO|KAUPPA AB|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/nordea/nordea_classic_tapmaal.txt", "",
                "5.3.2020|ASIAKAS OY|TILISIIRTO|1910|????|1234,50", "9.3.2020|KAUPPA AB|KORTTIOSTO|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/nordea/nordea_classic_tapmaal_lyhytrivi.txt", "",
                "5.3.2020|ASIAKAS OY|TILISIIRTO|1910|????|1234,50", "9.3.2020|KAUPPA AB|KORTTIOSTO|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_eirivinvaihtoa.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_kesken.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_sentit.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|NORDEA|Tilinhoitomaksu|????|1910|0,50",
                "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, selain IE", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_IE.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "6.3.2020|SÄHKÖ OY||????|1910|45,60")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, selain IE", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_IE_eirivinvaihtoa.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "9.3.2020|KAUPPA AB|KORTTIOSTO|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_nbsp.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_kesken.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_ilman_summaa.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_ilman_summaa_pitka.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain IE", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_IE.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain IE", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_IE_nbsp.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain IE", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_IE_kesken.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain IE", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_IE_ilman_summaa.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain IE", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_IE_ilman_summaa_pitka.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain Firefox", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_firefox.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain Firefox", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_firefox_nbsp_kesken.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain Firefox", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_firefox_ilman_summaa.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "html-verkkotiliote maalaamalla, muoto 2, selain Firefox", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_firefox_ilman_summaa_pitka.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "tekstimuotoinen verkkotiliote", "tulkinnat/nordea/nordea_cn_tiliote_txt.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|OSTOPÄIVÄ 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_yr_pdf_tiliote_maalaamalla.txt", "",
                "5.3.2020|ASIAKAS OY|Viite 12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_yr_pdf_tiliote_maalaamalla_keskinumero.txt", "",
                "5.3.2020|ASIAKAS OY|Viite 12344|1910|????|1234,50", "9.3.2020|KORTTIOSTO||????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen Classic-verkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_yr_pdf_tiliote_maalaamalla_sata.txt", "optVainOtot=",
                "9.3.2020|KORTTIOSTO||????|1910|12,00")>
    <InlineData("Nordea", "Henkilöasiakkaan verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/nordea/nordea_hlo_tapmaal.txt", "",
                "5.3.2020|ASIAKAS OY|FI98 7654 3210 9876 54|1910|????|1234,50", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Henkilöasiakkaan verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/nordea/nordea_hlo_tapmaal_pvmrivi.txt", "",
                "5.3.2020|ASIAKAS OY|FI98 7654 3210 9876 54|1910|????|1234,50", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Henkilöasiakkaan verkkopankki", "tapahtumaluettelo ajalta txt", "tulkinnat/nordea/nordea_hlo_tapahtumaluettelo_ajalta_txt.txt", "",
                "5.3.2020|Asiakas Oy|12344|1910|????|1234,50", "6.3.2020|Sähkö Oy|Sähkölasku maaliskuu|????|1910|45,60")>
    <InlineData("Nordea", "Henkilöasiakkaan verkkopankki", "tapahtumaluettelo ajalta txt", "tulkinnat/nordea/nordea_hlo_tapahtumaluettelo_ajalta_txt_lyhytkentta.txt", "",
                "5.3.2020|Asiakas Oy|12344|1910|????|1234,50")>
    <InlineData("Nordea", "Henkilöasiakkaan verkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_hlo_pdf_tiliote_maalaamalla.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "tilitapahtumat maalaamalla", "tulkinnat/nordea/nordea_cn_tapmaal.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "tilitapahtumat maalaamalla", "tulkinnat/nordea/nordea_cn_tapmaal_pitkavali.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "tilitapahtumat maalaamalla, selaintyyppi 2", "tulkinnat/nordea/nordea_cn_tapmaal_selain2.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "tilitapahtumat maalaamalla, selaintyyppi 3", "tulkinnat/nordea/nordea_cn_tapmaal_selain3.txt", "",
                "9.3.2020|KAUPPA AB||????|1910|12,00", "5.3.2020|ASIAKAS OY||1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "tilitapahtumat maalaamalla, selaintyyppi 3", "tulkinnat/nordea/nordea_cn_tapmaal_selain3_tyhjarivi.txt", "",
                "9.3.2020|KAUPPA AB||????|1910|12,00", "5.3.2020|ASIAKAS OY||1910|????|1234,50")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|Ostopäivä 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "html-verkkotiliote maalaamalla, selain IE", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_IE.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "6.3.2020|SÄHKÖ OY||????|1910|45,60")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "html-verkkotiliote maalaamalla, selain Firefox", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_firefox.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "html-verkkotiliote maalaamalla, selain Firefox", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_firefox_tyhjarivi.txt", "",
                "5.3.2020|ASIAKAS OY||1910|????|1234,50", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "html-verkkotiliote maalaamalla, selain Firefox", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_firefox_kesken.txt", "",
                "5.3.2020|ASIAKAS OY|00000000000000012344|1910|????|1234,50", "9.3.2020|KAUPPA AB||1910|????|")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "html-verkkotiliote maalaamalla, selain Firefox", "tulkinnat/nordea/nordea_cn_html_tiliote_maalaamalla_firefox_viiva.txt", "",
                "5.3.2020|ASIAKAS OY|-|1910|????|", "9.3.2020|KAUPPA AB||????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "tekstimuotoinen verkkotiliote", "tulkinnat/nordea/nordea_cn_tiliote_txt.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KAUPPA AB|OSTOPÄIVÄ 08.03.2020|????|1910|12,00")>
    <InlineData("Nordea", "Yrityksen verkkopankki (Corporate Netbank)", "tapahtumat csv", "tulkinnat/nordea/nordea_csv.txt", "",
                "5.3.2020|Tilisiirto|Asiakas Oy|1910|????|1234,50", "9.3.2020|Korttiosto|Kauppa Ab|????|1910|12,00")>
    <InlineData("Nordea", "Nordea Business", "Tapahtumat", "tulkinnat/nordea/nordea_business_tapahtumat.txt", "",
                "5.3.2020|Asiakas Oy|12344|1910|????|1234,50", "6.3.2020|Sähkö Oy Sähkölasku maaliskuu||????|1910|45,60")>
    Public Sub Tulkinta(pankki As String, muoto As String, tapa As String, syote As String, asetukset As String, ParamArray odotetut() As String)
        ' The work is all in TarkistaTulkinta. Every argument goes to it unchanged, and the
        ' ParamArray odotetut goes as one array. A row with a single expected string, such as the
        ' nordea_cn_html_tiliote_maalaamalla_muoto_2_kesken.txt case with only the 5.3.2020 line,
        ' therefore reaches it as a one-element array. Extra InlineData values bind to odotetut
        ' only after the first five parameters. A new case must keep the bank, service and way
        ' strings in that order, with the settings string fifth, even when it is empty. Otherwise
        ' the values shift and an expected row ends up in the settings slot.
        TarkistaTulkinta(pankki, muoto, tapa, syote, asetukset, odotetut)
    End Sub

End Class
