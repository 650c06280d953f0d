''' <summary>
''' One test per Handelsbanken, OmaSp, BankNorwegian, Aktia, POP, Ålandsbanken and S-Pankki
''' interpreting rule, through the real form: the input in tests/data/tulkinnat/hand or
''' tests/data/tulkinnat/aktia, the rows as "Pvm|Selite1|Selite2|Debet|Kredit|Summa".
''' </summary>
Public Class TulkinnatHandelsbankenAktiaTestit

    ''' <summary>
    ''' xUnit runs Tulkinta once per InlineData row. The first five strings fill pankki, muoto,
    ''' tapa, syote and asetukset, and every later string goes into odotetut, so a case may list two
    ''' expected rows or, as the perakkain case does, three. In each expected row, one of Debet and
    ''' Kredit is 1910 and the other is ????, with two exceptions: VISA rows use **** instead of
    ''' 1910, and the ei_summaa rows leave both as ???? with Summa empty. Several input files serve
    ''' more than one rule. For example, hand_hlo_tapmaal_selain_3.txt is read under two
    ''' Handelsbanken rules and BankNorwegian with identical expected rows, so editing it changes
    ''' all three cases.
    ''' </summary>
    <Theory>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/hand/hand_yr_tapmaal.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/hand/hand_yr_tapmaal_saldo.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "tilitapahtumat maalaamalla, selaintyyppi 1", "tulkinnat/hand/hand_hlo_tapmaal.txt", "",
                "9.3.2020|KORTTIOSTO|PAPERIKAUPPA|????|1910|40,00", "5.3.2020|VIITESIIRTO|ASIAKAS OY|1910|????|234,50")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "tilitapahtumat maalaamalla, selaintyyppi 2", "tulkinnat/hand/hand_hlo_tapmaal_selain_2.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY||1910|????|234,50")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "tilitapahtumat maalaamalla, selaintyyppi 3", "tulkinnat/hand/hand_hlo_tapmaal_selain_3.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "tilitapahtumat tiedostoon", "tulkinnat/hand/hand_tiedostoon.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/hand_yr_pdf.txt", "",
                "5.3.2020|ASIAKAS OY|VIITE 12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA|TOIMISTOTARVIKKEET|????|1910|40,00")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/hand_yr_pdf_lyhenne.txt", "",
                "5.3.2020|ASIAKAS OY 1 1 234.50 + ESIM|VIITE 12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA|TOIMISTOTARVIKKEET|????|1910|40,00")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/hand_yr_pdf_viimeinen.txt", "",
                "5.3.2020|ASIAKAS OY|VIITE 12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA||????|1910|40,00")>
    <InlineData("Handelsbanken", "Yritysverkkopankki", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/hand_yr_html.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA|TOIMISTOTARVIKKEET|????|1910|40,00")>
    <InlineData("Handelsbanken", "Henkilöasiakkaan verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/hand/hand_hlo_tapmaal.txt", "",
                "9.3.2020|KORTTIOSTO|PAPERIKAUPPA|????|1910|40,00", "5.3.2020|VIITESIIRTO|ASIAKAS OY|1910|????|234,50")>
    <InlineData("Handelsbanken", "Henkilöasiakkaan verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/hand/hand_hlo_tapmaal_lyhytrivi.txt", "",
                "9.3.2020|KORTTIOSTO|PAPERIKAUPPA|????|1910|40,00", "5.3.2020|VIITESIIRTO|ASIAKAS OY|1910|????|234,50")>
    <InlineData("Handelsbanken", "Henkilöasiakkaan verkkopankki", "tilitapahtumat maalaamalla, selaintyyppi 2", "tulkinnat/hand/hand_hlo_tapmaal_selain_2.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY||1910|????|234,50")>
    <InlineData("Handelsbanken", "Henkilöasiakkaan verkkopankki", "tilitapahtumat maalaamalla, selaintyyppi 3", "tulkinnat/hand/hand_hlo_tapmaal_selain_3.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Handelsbanken", "Henkilöasiakkaan verkkopankki", "tilitapahtumat tiedostoon", "tulkinnat/hand/hand_tiedostoon.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("Handelsbanken", "Henkilöasiakkaan verkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/hand_hlo_pdf.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|KORTTIOSTO PAPERIKAUPPA|TOIMISTOTARVIKKEET|????|1910|40,00")>
    <InlineData("BankNorwegian", "luottokortti", "tapahtumat", "tulkinnat/hand/hand_hlo_tapmaal_selain_3.txt", "",
                "9.3.2020|PAPERIKAUPPA||????|1910|40,00", "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50")>
    <InlineData("OmaSp", "Yritysverkkopankki", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/omasp_yr_html.txt", "",
                "5.3.2020|VIITESIIRTO|12344|1910|????|1234,50", "9.3.2020|KORTTIOSTO|PAPERIKAUPPA|????|1910|40,00")>
    <InlineData("OmaSp", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/omasp_yr_pdf.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA|TOIMISTOTARVIKKEET|????|1910|40,00")>
    <InlineData("OmaSp", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/omasp_yr_pdf_piste_viimeinen.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA||????|1910|40,00")>
    <InlineData("OmaSp", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/hand/omasp_yr_pdf_ei_summaa.txt", "",
                "5.3.2020|ASIAKAS OY|12344|1910|????|1234,50", "9.3.2020|PAPERIKAUPPA|200309123456789012|????|????|")>
    <InlineData("Aktia", "Yritysverkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/aktia/aktia_yr_tapmaal.txt", "",
                "5.3.2020|VIITESIIRTO|ASIAKAS OY|1910|????|1234,50", "6.3.2020|KORTTIOSTO|PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("Aktia", "Yritysverkkopankki", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/aktia_yr_html.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|00000000000000012344|1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA|PAPERIKAUPPA OY HELSINKI|????|1910|40,00")>
    <InlineData("Aktia", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/aktia_yr_pdf.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020|KORTTIOSTO|PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("Aktia", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/aktia_yr_pdf_piste_koodi.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020||PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("Aktia", "Yritysverkkopankki", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/aktia_yr_pdf_ei_summaa.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020|PALVELUMAKSU||????|????|")>
    <InlineData("Aktia", "Yritysverkkopankki", "tiliote/kontoutdrag pdf", "tulkinnat/aktia/aktia_yr_pdf_kontoutdrag.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020|KORTTIOSTO|PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("Aktia", "Yritysverkkopankki", "tiliote/kontoutdrag pdf", "tulkinnat/aktia/aktia_yr_pdf_piste_koodi.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020||PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("Aktia", "Yritysverkkopankki", "tiliote/kontoutdrag pdf", "tulkinnat/aktia/aktia_yr_pdf_ei_summaa.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020|PALVELUMAKSU||????|????|")>
    <InlineData("Aktia", "Verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/aktia/aktia_hlo_tapmaal.txt", "",
                "5.3.2020|VIITESIIRTO|ASIAKAS OY|1910|????|234,50", "6.3.2020|KORTTIOSTO|PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("Aktia", "Verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/aktia/aktia_hlo_tapmaal_pvmrivi.txt", "",
                "5.3.2020|VIITESIIRTO|ASIAKAS OY|1910|????|234,50", "6.3.2020|KORTTIOSTO|PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("Aktia", "Verkkopankki", "etsi tilitapahtumat, maalaamalla", "tulkinnat/aktia/aktia_hlo_etsitapmaal.txt", "",
                "5.3.2020|ASIAKAS OY |VIITESIIRTO|1910|????|234,50", "6.3.2020|PAPERIKAUPPA OY |KORTTIOSTO|????|1910|40,00")>
    <InlineData("Aktia", "Verkkopankki", "etsi tilitapahtumat, maalaamalla", "tulkinnat/aktia/aktia_hlo_etsitapmaal_ryhmat.txt", "",
                "5.3.2020|ASIAKAS OY |VIITESIIRTO|1910|????|1234,50", "6.3.2020|PAPERIKAUPPA OY |KORTTIOSTO|????|1910|40,00")>
    <InlineData("Aktia", "Verkkopankki", "etsi tilitapahtumat, maalaamalla", "tulkinnat/aktia/aktia_hlo_etsitapmaal_pvmrivi.txt", "",
                "5.3.2020|ASIAKAS OY |VIITESIIRTO|1910|????|234,50", "6.3.2020|PAPERIKAUPPA OY |KORTTIOSTO|????|1910|40,00")>
    <InlineData("Aktia", "Verkkopankki", "tiliote tekstitiedostona", "tulkinnat/aktia/aktia_yr_tiliote_txt.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO|PAPERIKAUPPA OY HELSINKI|????|1910|40,00")>
    <InlineData("Aktia", "Verkkopankki", "tiliote tekstitiedostona", "tulkinnat/aktia/aktia_yr_tiliote_txt_lyhenne.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO|PAPERIKAUPPA OY HELSINKI|????|1910|40,00")>
    <InlineData("S-Pankki", "Yritysten verkkopankki", "LähiTapiola verkkotiliote pdf maalaamalla", "tulkinnat/aktia/spankki_lahitapiola_yr_pdf.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA|OSTOT|????|1910|40,00")>
    <InlineData("S-Pankki", "Yritysten verkkopankki", "LähiTapiola päivätyypin pdf-verkkotiliote maalaamalla", "tulkinnat/aktia/spankki_lahitapiola_yr_paivatyypin_pdf.txt", "",
                "5.3.2020|00000000000000012344|ASIAKAS OY|1910|????|234,50", "6.3.2020|000000000000|PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("S-Pankki", "Yritysten verkkopankki", "LähiTapiola päivätyypin pdf-verkkotiliote maalaamalla", "tulkinnat/aktia/spankki_lahitapiola_yr_paivatyypin_pdf_tyhjarivi.txt", "",
                "5.3.2020|00000000000000012344|ASIAKAS OY|1910|????|234,50", "6.3.2020|000000000000|PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("S-Pankki", "Yritysten verkkopankki", "verkkotiliote pdf maalaamalla", "tulkinnat/aktia/spankki_yr_tiliote_pdf.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "6.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("S-Pankki", "Yritysten verkkopankki", "verkkotiliote pdf maalaamalla", "tulkinnat/aktia/spankki_yr_tiliote_pdf_ilman_kauttaviivaa.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50", "6.3.2020|PALVELUMAKSU 2 -5,00||????|1910|5,00")>
    <InlineData("S-Pankki", "Verkkopankki", "tilitapahtumat maalaamalla", "tulkinnat/aktia/spankki_hlo_tapmaal.txt", "",
                "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|234,50", "6.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00")>
    <InlineData("S-Pankki", "Verkkopankki", "verkkotiliote pdf maalaamalla", "tulkinnat/aktia/spankki_hlo_tiliote_pdf.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY||1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("S-Pankki", "Verkkopankki", "verkkotiliote pdf maalaamalla", "tulkinnat/aktia/spankki_hlo_tiliote_pdf_perakkain.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY||1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA OY||????|1910|40,00", "7.3.2020|PALVELUMAKSU||????|1910|5,00")>
    <InlineData("S-Pankki", "Verkkopankki", "verkkotiliote pdf maalaamalla, tyyppi 2", "tulkinnat/aktia/spankki_hlo_tiliote_pdf_tyyppi2.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA||????|1910|40,00")>
    <InlineData("S-Pankki", "Verkkopankki", "VISA pdf-laskun tapahtumat maalaamalla", "tulkinnat/aktia/spankki_hlo_visa_pdf_tapmaal.txt", "",
                "5.3.2020|PAPERIKAUPPA OY HELSINKI||????|****|40,00", "10.3.2020|SUORITUS KIITOS||****|????|500,00")>
    <InlineData("S-Pankki", "Verkkopankki", "VISA pdf-laskun tapahtumat maalaamalla", "tulkinnat/aktia/spankki_hlo_visa_pdf_tapmaal_valit.txt", "",
                "5.3.2020|PAPERIKAUPPA OY HELSINKI||????|****|40,00", "10.3.2020|SUORITUS KIITOS||****|????|500,00")>
    <InlineData("POP", "Yritysverkkopalvelu", "html-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/pop_yr_html.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY||1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("POP", "Yritysverkkopalvelu", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/pop_yr_pdf.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020|KORTTIOSTO|PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("POP", "Yritysverkkopalvelu", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/pop_yr_pdf_piste_tab.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020||PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("POP", "Yritysverkkopalvelu", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/pop_yr_pdf_koodi.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020||PAPERIKAUPPA OY|????|1910|40,00")>
    <InlineData("POP", "Yritysverkkopalvelu", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/pop_yr_pdf_ei_summaa.txt", "",
                "5.3.2020|VIITESIIRTO||1910|????|1234,50", "6.3.2020|PALVELUMAKSU||????|????|")>
    <InlineData("POP", "Yritysverkkopalvelu", "tilitapahtumat maalaamalla", "tulkinnat/aktia/pop_yr_tapmaal.txt", "",
                "6.3.2020|PAPERIKAUPPA OY|KORTTIOSTO|????|1910|40,00", "5.3.2020|ASIAKAS OY|VIITESIIRTO|1910|????|1234,50")>
    <InlineData("Ålandsbanken", "Internetkonttori", "tilitapahtumat maalaamalla", "tulkinnat/aktia/alands_yr_tapmaal.txt", "",
                "5.3.2020|ASIAKAS OY|FI12 3456 7890 1234 56|1910|????|1234,50", "6.3.2020|PAPERIKAUPPA OY|FI98 7654 3210 9876 54|????|1910|40,00")>
    <InlineData("Ålandsbanken", "Internetkonttori", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/alands_yr_pdf.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA OY|OSTOT|????|1910|40,00")>
    <InlineData("Ålandsbanken", "Internetkonttori", "pdf-muotoinen verkkotiliote maalaamalla", "tulkinnat/aktia/alands_yr_pdf_viimeinen.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Ålandsbanken", "Internetkonttori", "pdf-muotoinen verkkotiliote maalaamalla 2", "tulkinnat/aktia/alands_yr_pdf2.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA OY|OSTOT|????|1910|40,00")>
    <InlineData("Ålandsbanken", "Internetkonttori", "pdf-muotoinen verkkotiliote maalaamalla 2", "tulkinnat/aktia/alands_yr_pdf2_viimeinen.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("Ålandsbanken", "Internetkonttori", "pdf-muotoinen verkkotiliote maalaamalla 2", "tulkinnat/aktia/alands_yr_pdf2_viimeinen_ilman_lajia.txt", "",
                "5.3.2020|VIITESIIRTO ASIAKAS OY|12344|1910|????|1234,50", "6.3.2020|KORTTIOSTO PAPERIKAUPPA OY||????|1910|40,00")>
    Public Sub Tulkinta(pankki As String, muoto As String, tapa As String, syote As String, asetukset As String, ParamArray odotetut() As String)
        ' All checking happens in TarkistaTulkinta, which both test classes call with the same six
        ' arguments. The data rows above are therefore the whole specification of each rule, and a
        ' change to that helper affects every case in both files. asetukset is an empty string in
        ' every row of this class, so no case here passes settings. odotetut arrives as the array
        ' xUnit built from the trailing InlineData strings, in the order written. That order
        ' varies by format: 5.3.2020 comes first for the Aktia cases, but 9.3.2020 comes first for
        ' hand_yr_tapmaal.txt.
        TarkistaTulkinta(pankki, muoto, tapa, syote, asetukset, odotetut)
    End Sub

End Class
