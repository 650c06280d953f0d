''' <summary>
''' One test per card, payment-service, e-invoice, ledger and other-statement interpreting rule
''' (Amex, Eurocard, Mastercard, PayPal, Finvoice, Holvi, palkka.fi, Ropo, camt.053, TITO, Ecom,
''' Muu pääkirja, Muu tiliote, Revolut, TransferWise, Evelia, FloMembers), through the real form:
''' the input in tests/data/tulkinnat/kortit or tests/data/tulkinnat/muut, the rows as
''' "Pvm|Selite1|Selite2|Debet|Kredit|Summa".
''' </summary>
Public Class TulkinnatKortitMuutTestit

    ''' <summary>
    ''' Unlike the bank cases, some rows here pass asetukset, and the account named there reappears
    ''' in the expected rows. txtMyyntisaamistili=1700 puts 1700 in Debet or Kredit for Ropo myynti,
    ''' Ecom and Evelia sales, and txtOstovelkatili=2871 puts 2871 there for Ecom and Evelia
    ''' purchases. Several cases check derived sums. The Nordea Business Card closing row 58,45
    ''' equals 45,90 + 12,55. PayPal tyyppi 3 splits gross 100,00 into net 96,80 and fees 3,20.
    ''' Revolut's fee variant splits 100.00 into 98,50 and 1.50.
    ''' </summary>
    <Theory>
    <InlineData("Amex", "Amex", "korttitapahtumat csv", "tulkinnat/kortit/amex_csv.txt", "",
                "5.3.2020|K-MARKET KAMPPI HELSINKI||????|****|45,90", "12.3.2020|MAKSU - KIITOS||****|????|100,00")>
    <InlineData("Eurocard", "Eurocard", "korttitapahtumat csv", "tulkinnat/kortit/eurocard_csv.txt", "",
                "5.3.2020|K-MARKET KAMPPI||????|****|45,90", "15.3.2020|PALAUTUS K-MARKET KAMPPI||****|????|12,00")>
    <InlineData("Eurocard", "Eurocard", "korttitapahtumat csv, muoto 2", "tulkinnat/kortit/eurocard_csv_muoto2.txt", "",
                "5.3.2020|K-MARKET KAMPPI||????|****|45,90", "15.3.2020|PALAUTUS K-MARKET||****|????|12,00")>
    <InlineData("Eurocard", "Eurocard", "e-laskun visualisoinnin tapahtumarivit maalattuna (IE, Aktia)", "tulkinnat/kortit/eurocard_elasku_ie.txt", "",
                "5.3.2020|K-MARKET KAMPPI|Ruokakaupat|????|1910|45,90", "15.3.2020|PALAUTUS K-MARKET|Ruokakaupat|1910|????|12,00")>
    <InlineData("Eurocard", "Eurocard", "e-laskun visualisoinnin tapahtumarivit maalattuna (Chrome, Aktia)", "tulkinnat/kortit/eurocard_elasku_chrome.txt", "",
                "5.3.2020|K-MARKET KAMPPI|Ruokakaupat|????|1910|45,90", "15.3.2020|PALAUTUS K-MARKET|Ruokakaupat|1910|????|12,00")>
    <InlineData("Eurocard", "Eurocard", "e-laskun visualisoinnin tapahtumarivit maalattuna (Tapa 3)", "tulkinnat/kortit/eurocard_elasku_tapa3.txt", "",
                "5.3.2020|K-MARKET KAMPPI|Ruokakaupat|????|1910|45,90", "15.3.2020|PALAUTUS K-MARKET|Ruokakaupat|1910|????|12,00")>
    <InlineData("Mastercard", "Mastercard", "lasku txt", "tulkinnat/kortit/mastercard_lasku_txt.txt", "",
                "5.3.2020|K-MARKET KAMPPI HELSINKI||????|****|45,90", "15.3.2020|K-MARKET KAMPPI HELSINKI||****|????|12,00")>
    <InlineData("Mastercard", "Nordea Business Card", "korttilasku maalaamalla", "tulkinnat/kortit/nordea_business_card.txt", "",
                "15.4.2020|K-MARKET KAMPPI|HELSINKI|????|****|     45,90",
                "15.4.2020|HOTELLI TORNI|HELSINKI|????|****|     12,55",
                "15.4.2020|Nordea Business Card||****|1910|58,45")>
    <InlineData("Mastercard", "Nordea Business Card", "korttilasku maalaamalla, malli 2", "tulkinnat/kortit/nordea_business_card_2.txt", "",
                "5.3.2020|K-MARKET KAMPPI HELSINKI||????|****|45,90",
                "12.3.2020|HOTELLI TORNI HELSINKI||????|****|12,55",
                "12.3.2020|Nordea Business Card||****|1910|58,45")>
    <InlineData("Mastercard", "Nordea Business Card", "korttilasku maalaamalla, malli 2", "tulkinnat/kortit/nordea_business_card_2_edellinen_vuosi.txt", "",
                "28.12.2019|K-MARKET KAMPPI HELSINKI||????|****|45,90",
                "12.1.2020|HOTELLI TORNI HELSINKI||????|****|12,55",
                "12.1.2020|Nordea Business Card||****|1910|58,45")>
    <InlineData("Mastercard", "Nordea Business Card", "korttilasku maalaamalla, malli 2", "tulkinnat/kortit/nordea_business_card_2_tyhjarivi.txt", "",
                "5.3.2020|K-MARKET KAMPPI HELSINKI||????|****|45,90",
                "5.3.2020|Nordea Business Card||****|1910|45,9")>
    <InlineData("PayPal", "PayPal", "tapahtumat csv", "tulkinnat/kortit/paypal_csv.txt", "",
                "12.3.2020|Verkkokauppa Ltd||****|????|45,90", "5.3.2020|Asiakas Oy||????|****|96,80")>
    <InlineData("PayPal", "PayPal", "tapahtumat csv, tyyppi 2", "tulkinnat/kortit/paypal_csv_2.txt", "",
                "14.3.2020|US Shop Inc|USD -20.00|****|????|0,00",
                "5.3.2020|Asiakas Oy||????|****|96,80",
                "2.3.2020|US Shop Inc|USD -10.00|****|????|0,00")>
    <InlineData("PayPal", "PayPal", "tapahtumat csv, tyyppi 3", "tulkinnat/kortit/paypal_csv_3.txt", "",
                "5.3.2020|PayPal bruttomyynti|Asiakas Oy|****|????|100,00",
                "5.3.2020|PayPal nettomyynti|Asiakas Oy|????|****|96,80",
                "5.3.2020|PayPal kulut|Asiakas Oy|????|****|3,20",
                "12.3.2020|PayPal bruttomyynti|Verkkokauppa Ltd|????|****|45,90",
                "12.3.2020|PayPal nettomyynti|Verkkokauppa Ltd|****|????|45,90")>
    <InlineData("Finvoice", "Finvoice", "Finvoice verkkolasku xml", "tulkinnat/kortit/finvoice.xml", "lblTiedostonimi=@",
                "5.3.2020|TUOTE-1||????|****|45,90", "15.3.2020|HYVITYS-1||****|????|12,00")>
    <InlineData("Finvoice", "Finvoice", "Finvoice verkkolasku xml", "tulkinnat/kortit/finvoice_ei_tuotetunnusta.xml", "lblTiedostonimi=@",
                "5.3.2020|||????|****|45,90")>
    <InlineData("Holvi", "Holvi käyttötili", "Tiliote pdf maalaamalla", "tulkinnat/kortit/holvi_pdf.txt", "",
                "5.3.2020|Asiakas Oy|12345|1910|????|100,00", "12.3.2020|Paperikauppa Oy|Lasku 55|????|1910|45,90")>
    <InlineData("Holvi", "Holvi käyttötili", "Tiliote pdf maalaamalla, tyyppi 2", "tulkinnat/kortit/holvi_pdf_2.txt", "",
                "5.3.2020|Lasku 1001|12345|1910|????|100,00", "12.3.2020|Paperikauppa Oy|Lähtevä maksu|????|1910|45,90")>
    <InlineData("Holvi", "Holvi käyttötili", "Tiliote pdf maalaamalla, tyyppi 3", "tulkinnat/kortit/holvi_pdf_3.txt", "",
                "5.3.2020|Asiakas Oy|12345|1910|????|100,00", "12.3.2020|Paperikauppa Oy|Lasku 55|????|1910|45,90")>
    <InlineData("Holvi", "Holvi käyttötili", "Tiliote pdf maalaamalla, tyyppi 3", "tulkinnat/kortit/holvi_pdf_3_alussa.txt", "",
                "5.3.2020|Asiakas Oy|12345|1910|????|100,00", "12.3.2020|Paperikauppa Oy|Lasku 55|????|1910|45,90")>
    <InlineData("Holvi", "Holvi käyttötili", "Account Statement, tyyppi 2", "tulkinnat/kortit/holvi_pdf_4.txt", "",
                "5.3.2020|Asiakas Oy|12345|1910|????|100,00", "12.3.2020|Paperikauppa Oy|Invoice 55|????|1910|45,90")>
    <InlineData("Holvi", "Holvi käyttötili", "Account Statement, tyyppi 2", "tulkinnat/kortit/holvi_pdf_4_alussa.txt", "",
                "5.3.2020|Asiakas Oy|12345|1910|????|100,00", "12.3.2020|Paperikauppa Oy|Invoice 55|????|1910|45,90")>
    <InlineData("palkka.fi", "palkka.fi", "palkkojen tiliöintitosite csv", "tulkinnat/kortit/palkka_fi_csv.txt", "",
                "31.3.2020|Palkat|1.3.2020-31.3.2020 Palkat maaliskuu 12|5000|****|2500,00",
                "31.3.2020|Nettopalkat|1.3.2020-31.3.2020 Palkat maaliskuu 12|****|1910|2500,00",
                "30.4.2020|Palkat|1.4.2020-30.4.2020 Palkat huhtikuu 13|5000|****|2600,00",
                "30.4.2020|Nettopalkat|1.4.2020-30.4.2020 Palkat huhtikuu 13|****|1910|2600,00")>
    <InlineData("Ropo", "Ropo", "ostolaskujen laskuluettelo", "tulkinnat/kortit/ropo_osto.txt", "",
                "5.3.2020|Paperikauppa Oy|Toimistotarvikkeet|????|1910|45,90", "15.3.2020|Paperikauppa Oy|Hyvityslasku|1910|????|12,00")>
    <InlineData("Ropo", "Ropo", "myyntilaskujen laskuluettelo", "tulkinnat/kortit/ropo_myynti.txt", "txtMyyntisaamistili=1700",
                "19.3.2020|Asiakas Oy|Konsultointi|1700|????|100,00", "29.3.2020|Asiakas Oy|Hyvitys|????|1700|12,00")>
    <InlineData("XML-tiliote", "camt.053", "camt.053", "tulkinnat/muut/camt053.xml", "",
                "5.3.2020|Asiakas Oy|12344|1910|????|125.50", "9.3.2020|Paperikauppa|Toimistotarvikkeet|????|1910|40.00")>
    <InlineData("XML-tiliote", "camt.053", "camt.053", "tulkinnat/muut/camt053_ilman_txdtls.xml", "",
                "5.3.2020|Asiakas Oy|12344|1910|????|125.50", "6.3.2020||PALVELUMAKSU|????|1910|2.50",
                "9.3.2020|Paperikauppa|Toimistotarvikkeet|????|1910|40.00")>
    <InlineData("XML-tiliote", "camt.053", "camt.053", "tulkinnat/muut/camt053_pvm_ja_aika.xml", "",
                "5.3.2020|Asiakas Oy|12344|1910|????|125.50", "9.3.2020|MAKSUT||****|1910|60.00",
                "9.3.2020|Paperikauppa|Toimistotarvikkeet|????|****|40.00", "9.3.2020|Kauppa Oy|Lasku 12|????|****|20.00")>
    <InlineData("TITO", "TITO", "TITO", "tulkinnat/muut/tito.txt", "",
                "5.3.2020|ASIAKAS OY                         |12344|1910|????|125,50",
                "9.3.2020|PAPERIKAUPPA                       |KORTTIOSTO                         |????|1910|40,00")>
    <InlineData("TITO", "TITO", "TITO", "tulkinnat/muut/tito_lyhyt.txt", "",
                "5.3.2020|ASIAKAS OY                         |12344|1910|????|125,50",
                "9.3.2020|PAPERIKAUPPA                       |KORTTIOSTO                         |????|1910|40,00")>
    <InlineData("Ecom", "Ecom", "Ostopäiväkirja", "tulkinnat/muut/ecom_ostopaivakirja.txt", "txtOstovelkatili=2871",
                "5.3.2020| Paperi Oy ||4000|2871|1240,00", "20.3.2020| Paperi Oy ||2871|4000|50,00")>
    <InlineData("Ecom", "Ecom", "Laskutuspäiväkirjan tilierittely", "tulkinnat/muut/ecom_laskutuspaivakirjan_tilierittely.txt", "txtMyyntisaamistili=1700",
                "31.3.2020| Myynti 24 %||1700|3000|1240,00", "31.3.2020| Myynnin hyvitykset 24 %||3000|1700|124,00")>
    <InlineData("Ecom", "Ecom", "Laskutuspäiväkirja laskuittain", "tulkinnat/muut/ecom_laskutuspaivakirja_laskuittain.txt", "txtMyyntisaamistili=1700",
                "12.3.2020|Kauppa Ky||1700|3000|248,56")>
    <InlineData("Muu pääkirja", "csv pääkirja", "csv pääkirja 1", "tulkinnat/muut/csv_paakirja_1.txt", "",
                "0.0.2000|Pankkitili||1910|****|1234,50", "0.0.2000|Myynti||****|3000|5000,00")>
    <InlineData("Muu pääkirja", "csv pääkirja", "csv pääkirja 2", "tulkinnat/muut/csv_paakirja_2.txt", "",
                "0.0.2000|Pankkitili||1910|****|1234,50", "0.0.2000|Myynti||****|3000|5000,00")>
    <InlineData("Muu pääkirja", "csv pääkirja", "csv pääkirja 3", "tulkinnat/muut/csv_paakirja_3.txt", "",
                "5.3.2020|Asiakas Oy maksu||1910|****|1240,00", "12.3.2020|Paperi Oy lasku||****|1910|310,50")>
    <InlineData("Muu pääkirja", "csv pääkirja", "csv pääkirja 3", "tulkinnat/muut/csv_paakirja_3_yhteensa.txt", "",
                "5.3.2020|Asiakas Oy maksu||1910|****|1240,00", "12.3.2020|Paperi Oy lasku||****|1910|310,50")>
    <InlineData("Muu pääkirja", "csv pääkirja", "Lean System (Roima)", "tulkinnat/muut/csv_paakirja_4_lean_system.txt", "",
                "5.3.2020|Asiakas Oy maksu||1910|****|1240,00", "12.3.2020|Paperi Oy lasku||****|1910|310,50")>
    <InlineData("Muu pääkirja", "csv pääkirja", "Lean System (Roima)", "tulkinnat/muut/csv_paakirja_4_lean_system_yhteensa.txt", "",
                "5.3.2020|Asiakas Oy maksu||1910|****|1240,00", "12.3.2020|Paperi Oy lasku||****|1910|310,50")>
    <InlineData("Muu tiliote", "muu tiliote", "muu tiliote K", "tulkinnat/muut/muu_tiliote_K.txt", "",
                "5.3.2020|Maksu Asiakas Oy||****|1700|1240,00",
                "5.3.2020|Maksu Asiakas Oy||1910|****|1240,00",
                "5.3.2020|Ostolasku Paperi Oy||2871|****|310,50",
                "5.3.2020|Ostolasku Paperi Oy||****|1910|310,50")>
    <InlineData("Muu tiliote", "muu tiliote", "muu tiliote K", "tulkinnat/muut/muu_tiliote_K_ilman_rivinvaihtoa.txt", "",
                "5.3.2020|Maksu Asiakas Oy||****|1700|1240,00",
                "5.3.2020|Maksu Asiakas Oy||1910|****|1240,00",
                "5.3.2020|Ostolasku Paperi Oy||2871|****|310,50",
                "5.3.2020|Ostolasku Paperi Oy||****|1910|310,50")>
    <InlineData("Muu tiliote", "muu tiliote", "muu tiliote 1", "tulkinnat/muut/muu_tiliote_1.txt", "",
                "5.3.2020|1001||1910|3000|1240,00", "12.3.2020|1002||4000|1910|310,50")>
    <InlineData("Muu tiliote", "muu tiliote", "muu tiliote 2", "tulkinnat/muut/muu_tiliote_2.txt", "",
                "5.3.2020|Asiakas Oy|Lasku 1001|1910|????|240,00", "12.3.2020|Paperi Oy|Lasku 55|????|1910|310,50")>
    <InlineData("Revolut", "Revolut Business", "Transaction Statement", "tulkinnat/muut/revolut_transaction_statement.txt", "",
                "20.3.2020|Supplier Inc|Fee: €1.50|????|1910|100.00", "5.3.2020|Asiakas Oy||1910|????|240.00")>
    <InlineData("Revolut", "Revolut Business", "Transaction Statement (Fee omalle rivilleen)", "tulkinnat/muut/revolut_transaction_statement.txt", "",
                "20.3.2020|Supplier Inc||****|1910|100.00",
                "20.3.2020|Supplier Inc||????|****|98,50",
                "20.3.2020|Fee||????|****|1.50",
                "5.3.2020|Asiakas Oy||1910|????|240.00")>
    <InlineData("Revolut", "Revolut Business", "Transaction Statement", "tulkinnat/muut/revolut_transaction_statement_viimeinen_rivi.txt", "",
                "12.3.2020|Paperi Oy||????|1910|310.50", "5.3.2020|Asiakas Oy||1910|????|240.00")>
    <InlineData("Revolut", "Revolut Business", "Transaction Statement (Fee omalle rivilleen)", "tulkinnat/muut/revolut_transaction_statement_fee_viimeisena.txt", "",
                "20.3.2020|Supplier Inc||****|1910|100.00",
                "20.3.2020|Supplier Inc||????|****|98,50",
                "20.3.2020|Fee||????|****|1.50",
                "5.3.2020|Asiakas Oy||1910|????|240.00")>
    <InlineData("TransferWise", "TransferWise", "EUR statement", "tulkinnat/muut/transferwise_eur_statement.txt", "",
                "12.3.2020|Paperi Oy||????|1910|310.50", "5.3.2020|Asiakas Oy||1910|????|240.00")>
    <InlineData("TransferWise", "TransferWise", "EUR statement", "tulkinnat/muut/transferwise_eur_statement_tuntematon.txt", "",
                "12.3.2020|Paperi Oy||????|1910|310.50", "5.3.2020|||1910|????|91.00")>
    <InlineData("Evelia", "Ostolaskupäiväkirja", "pdf Ostopäiväkirja", "tulkinnat/muut/evelia_pdf_ostopaivakirja.txt", "txtOstovelkatili=2871",
                "5.3.2020|Paperi Oy||????|2871|1240,00")>
    <InlineData("Evelia", "Myyntilaskupäiväkirja", "pdf Laskupäiväkirja", "tulkinnat/muut/evelia_pdf_laskupaivakirja.txt", "txtMyyntisaamistili=1700",
                "5.3.2020|Asiakas Oy|24 %|1700|3000|1240.00")>
    <InlineData("FloMembers", "Ledger-summary", "Excel kopiointitulos", "tulkinnat/muut/flomembers_ledger_summary_excel.txt", "",
                "5.3.2020|Matti Meikäläinen|1001|1910|????|25,00")>
    Public Sub Tulkinta(pankki As String, muoto As String, tapa As String, syote As String, asetukset As String, ParamArray odotetut() As String)
        ' The body is identical to the bank tests' Tulkinta, so TarkistaTulkinta alone decides how
        ' each expected string is checked, and this class only adds cases. Write one string per
        ' expected row in Pvm|Selite1|Selite2|Debet|Kredit|Summa form, keeping the separators and
        ' padding exactly as the format gives them: camt.053 writes 125.50, TITO pads Selite, and
        ' Nordea Summa has leading spaces. For example, camt053_pvm_ja_aika.xml expects a MAKSUT
        ' row of 60.00 followed by its 40.00 and 20.00 parts with **** opposite.
        ' nordea_business_card_2_tyhjarivi.txt expects its single 45,90 purchase to produce a
        ' total row written as 45,9.
        TarkistaTulkinta(pankki, muoto, tapa, syote, asetukset, odotetut)
    End Sub

End Class
