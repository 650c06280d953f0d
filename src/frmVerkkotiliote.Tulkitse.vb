' Turns text or a file copied from an online bank, card statement or bookkeeping export into
' ten-column voucher rows in grd. The Click handler first saves the counter-account table
' (dsVastatilit) and form settings, then picks a parser routine from three combo-box selections.
' It then runs the rows through a fixed chain: forced date, line-break removal, deposit/withdrawal
' filter, character substitution, case change, invoice number from reference, counter-account
' matching against grdVastatilit, date formatting, voucher numbering and totals. When
' mEtsitaanSopivaaTulkintaohjetta is True it reports through mTulkintaTulos instead of message
' boxes, and gTulkinnanTyyppi is cleared after each run.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one complete interpretation. The order of the steps matters: each post-processing step
    ''' reads cells that earlier steps have already normalised, by column index, so a parser routine
    ''' must leave its rows in the ten-column layout set up below. Everything from the parser
    ''' dispatch onward is inside one Try, so a failure in any step ends the run with the grid in
    ''' whatever state it had reached.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles cmdTulkitse.Click
        ' All three selections are required. An empty one shows a message and returns before the
        ' grid, the labels or any file is touched.
        If cboPankki.Text = "" Then MsgBox("Valitse pankki") : Exit Sub
        If cboVerkkopankkimuoto.Text = "" Then MsgBox("Valitse verkkopankkimuoto") : Exit Sub
        If cboKopiointitapa.Text = "" Then MsgBox("Valitse kopiointitapa") : Exit Sub
        ' The overwrite question is asked only in interactive use, only when chkKysyEnnenKorvausta
        ' is checked and only when the grid already has rows. An automated search over parser
        ' routines (mEtsitaanSopivaaTulkintaohjetta True) never stops here. Answering No, which is
        ' the default button, leaves the earlier result and its totals in place.
        If Not mEtsitaanSopivaaTulkintaohjetta Then
            If chkKysyEnnenKorvausta.Checked Then
                If grd.Rows.Count > 0 Then
                    If MsgBox("Päivitetään tulkintatulos. Jos olet tehnyt tulkintatulokseen muutoksia, ne katoavat. Päivitetäänkö silti ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "PÄIVITETÄÄN TULKINTATULOS") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        ' The totals labels are cleared here and again after the grid is rebuilt, so no stale
        ' totals remain visible while the save prompts are open.
        lblPanotYht.Text = ""
        lblOtotYht.Text = ""
        ' A label text beginning with "(avatun" means no counter-account file name is known, and
        ' control goes straight to the save dialog. Otherwise the label holds the file path. With
        ' unsaved changes flagged, the user is asked whether to overwrite it; Yes writes and skips
        ' the dialog, No falls through to the dialog so another file can be chosen. Without the
        ' flag, the table is written to the same file without asking.
        If Not lblVastatilitiedosto.Text.Substring(0, 7) = "(avatun" Then
            If mTartteeTallentaaVastatilit Then
                If MsgBox("Tallennetaanko vastatilimääritykset vanhan " & lblVastatilitiedosto.Text & "-tiedoston päälle?",
                          MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' IgnoreSchema writes only the data rows of the dataset, without an inline XML
                    ' schema.
                    dsVastatilit.WriteXml(lblVastatilitiedosto.Text, XmlWriteMode.IgnoreSchema)
                    mTartteeTallentaaVastatilit = False
                    ' Jumps past the save dialog, because the table has already been written to
                    ' the known file.
                    GoTo VastatilitTallennettu
                End If
            Else
                dsVastatilit.WriteXml(lblVastatilitiedosto.Text, XmlWriteMode.IgnoreSchema)
                mTartteeTallentaaVastatilit = False
                ' Same jump for the silent rewrite of an unchanged table.
                GoTo VastatilitTallennettu
            End If
        End If
        ' Reached when no file is known yet or the user declined the overwrite. The dialog opens
        ' in gJuurenPolku with the .vas filter selected. If it is cancelled, nothing is written
        ' and the pending-changes flag stays set, but parsing still continues.
        Dim sfd As SaveFileDialog = New SaveFileDialog()
        Dim a As String = gJuurenPolku
        sfd.InitialDirectory = a
        sfd.Filter = "Vastatilimääritykset (*.vas)|*.vas|Kaikki tiedostot (*.*)|*.*"
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True


        ' The chosen path is kept in the label, so the next run can write to it directly through
        ' the branch above.
        If sfd.ShowDialog() = DialogResult.OK Then
            dsVastatilit.WriteXml(sfd.FileName, XmlWriteMode.IgnoreSchema)
            lblVastatilitiedosto.Text = sfd.FileName
            mTartteeTallentaaVastatilit = False
        End If
' Both the dialog path and the direct-save path continue here.
VastatilitTallennettu:
        ' The form's settings are written to verkkote.oma under gSoftanPolku before any parsing,
        ' so the current selections are stored even if the parser throws.
        se_TallennaFormi(gSoftanPolku & "verkkote.oma", Me)
        ' This is the fixed layout that the rest of the method relies on: 0 Tosno, 1 Pvm, 4 Lsno,
        ' 5 Selite1, 6 Selite2, 7 Debet, 8 Kredit, 9 Summa. Adding, removing or reordering a
        ' column would shift every index used below.
        grd.ColumnCount = 10
        grd.Columns(0).HeaderText = "Tosno"
        grd.Columns(1).HeaderText = "Pvm"
        grd.Columns(2).HeaderText = "Laji"
        grd.Columns(3).HeaderText = "KustP"
        grd.Columns(4).HeaderText = "Lsno"
        grd.Columns(5).HeaderText = "Selite1"
        grd.Columns(6).HeaderText = "Selite2"
        grd.Columns(7).HeaderText = "Debet"
        grd.Columns(8).HeaderText = "Kredit"
        grd.Columns(9).HeaderText = "Summa"
        grd.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' The parser routines start from an empty grid. The row-count label is reset together with
        ' the totals, so a failed run does not show old figures.
        grd.Rows.Clear()
        lblPanotYht.Text = ""
        lblOtotYht.Text = ""
        lblRivejaKpl.Text = ""
        Try

            ' Three nested levels choose the parser: source, then service type, then copy method,
            ' all matched as exact combo-box text. A combination that matches no Case calls
            ' nothing, so the post-processing below runs over zero rows and the result is an empty
            ' grid with a row count of 0. The combo-box item texts and these Case strings must
            ' stay identical.
            Select Case cboPankki.Text
                Case "Handelsbanken"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Yritysverkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_hand_yr_tapmaal()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 1"
                                    ' Browser type 1 under the business service calls the same
                                    ' routine that the personal service uses.
                                    tulk_hand_hlo_tapmaal()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 2"
                                    tulk_hand_hlo_tapmaal_selain_2()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 3"
                                    tulk_hand_hlo_tapmaal_selain_3()
                                Case "tilitapahtumat tiedostoon"
                                    tulk_hand_yr_tiedostoon()
                                Case "pdf-muotoinen verkkotiliote maalaamalla"
                                    tulk_hand_yr_pdf_verkkotiliote_maal()
                                Case "html-muotoinen verkkotiliote maalaamalla"
                                    tulk_hand_yr_html_verkkotiliote_maal()
                            End Select
                        Case "Henkilöasiakkaan verkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_hand_hlo_tapmaal()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 2"
                                    tulk_hand_hlo_tapmaal_selain_2()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 3"
                                    tulk_hand_hlo_tapmaal_selain_3()
                                Case "tilitapahtumat tiedostoon"
                                    ' The file-based option is the only one here whose routine
                                    ' differs from the business-service option of the same name.
                                    tulk_hand_hlo_tiedostoon()
                                Case "pdf-muotoinen verkkotiliote maalaamalla"
                                    tulk_hand_hlo_pdf_verkkotiliote_maal()
                            End Select
                    End Select
                Case "Aktia"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Yritysverkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_aktia_yr_tapmaal()
                                Case "html-muotoinen verkkotiliote maalaamalla"
                                    tulk_aktia_yr_html_verkkotiliote_maal()
                                Case "pdf-muotoinen verkkotiliote maalaamalla"
                                    tulk_aktia_yr_pdf_verkkotiliote_maal()
                                Case "tiliote/kontoutdrag pdf"
                                    tulk_aktia_yr_pdf_kontoutdrag()
                            End Select
                        ' The text-file statement option of this personal service calls a routine
                        ' from the business-service group.
                        Case "Verkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_aktia_hlo_tapmaal()
                                Case "etsi tilitapahtumat, maalaamalla"
                                    tulk_aktia_hlo_etsitapmaal()
                                Case "tiliote tekstitiedostona"
                                    tulk_aktia_yr_tiliote_txt()
                            End Select
                    End Select
                Case "OmaSp"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Yritysverkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "html-muotoinen verkkotiliote maalaamalla"
                                    tulk_omasp_yr_html_verkkotiliote_maal()
                                Case "pdf-muotoinen verkkotiliote maalaamalla"
                                    tulk_omasp_yr_pdf_verkkotiliote_maal()
                            End Select
                    End Select
                Case "Danske Bank"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Business Online"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_danske_busi_tapmaal()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 2"
                                    tulk_danske_business_tapmaal_selain2()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 3"
                                    tulk_danske_business_tapmaal_selain3()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 4"
                                    tulk_danske_business_tapmaal_selain4()
                                Case "tilitapahtumat tiedostoon csv, tyyppi 2"
                                    tulk_danske_csv_tapa2()
                                Case "tilitapahtumat tiedostoon csv"
                                    tulk_danske_csv()
                                Case "verkkotiliote pdf maalaamalla, tyyppi K"
                                    tulk_danske_pdf_tyyppiK()
                                Case "verkkotiliote pdf maalaamalla, tyyppi K2"
                                    tulk_danske_pdf_tyyppiK2()
                                Case "verkkotiliote pdf maalaamalla"
                                    tulk_danske_pdf()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 2"
                                    tulk_danske_pdf_tyyppi2()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 3"
                                    tulk_danske_pdf_tyyppi3()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 4"
                                    tulk_danske_pdf_tyyppi4()
                                Case "tulosta taulukkoon csv"
                                    tulk_danske_taulukkoon_csv()
                            End Select
                        Case "Henkilöasiakkaan verkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "verkkotiliote pdf maalaamalla"
                                    tulk_danske_yksit_pdf()
                                Case "verkkotiliote pdf maalaamalla, Firefox 52.0"
                                    tulk_danske_yksit_pdf_firefox52()
                            End Select
                    End Select
                Case "BankNorwegian"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "luottokortti"
                            Select Case cboKopiointitapa.Text
                                Case "tapahtumat"
                                    ' This card branch has only one option, and it reuses the
                                    ' routine for browser type 3 of the first source's personal
                                    ' service.
                                    tulk_hand_hlo_tapmaal_selain_3()
                            End Select
                    End Select
                Case "Nordea"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Yrityksen Classic-verkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla, tyyppi 2"
                                    tulk_nordea_classic_tapmaal_tyyppi2()
                                Case "tilitapahtumat maalaamalla"
                                    tulk_nordea_classic_tapmaal()
                                Case "html-muotoinen verkkotiliote maalaamalla"
                                    ' The html statement options are shared with the Corporate
                                    ' Netbank branch below, which calls the same routines for the
                                    ' same labels.
                                    tulk_nordea_cn_html_tiliote_maalaamalla()
                                Case "html-verkkotiliote maalaamalla, selain IE"
                                    tulk_nordea_cn_html_tiliote_maalaamalla_IE()
                                Case "html-verkkotiliote maalaamalla, muoto 2"
                                    tulk_nordea_cn_html_tiliote_maalaamalla_muoto_2()
                                Case "html-verkkotiliote maalaamalla, muoto 2, selain IE"
                                    tulk_nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_IE()
                                Case "html-verkkotiliote maalaamalla, muoto 2, selain Firefox"
                                    tulk_nordea_cn_html_tiliote_maalaamalla_muoto_2_selain_firefox()
                                Case "tekstimuotoinen verkkotiliote"
                                    tulk_nordea_cn_tiliote_txt()
                                Case "pdf-muotoinen verkkotiliote maalaamalla"
                                    tulk_nordea_yr_pdf_tiliote_maalaamalla()
                            End Select
                        Case "Henkilöasiakkaan verkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_nordea_hlo_tapmaal()
                                Case "tapahtumaluettelo ajalta txt"
                                    tulk_nordea_hlo_tapahtumaluettelo_ajalta_txt()
                                Case "pdf-muotoinen verkkotiliote maalaamalla"
                                    tulk_nordea_hlo_pdf_tiliote_maalaamalla()
                            End Select
                        Case "Yrityksen verkkopankki (Corporate Netbank)"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_nordea_cn_tapmaal()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 2"
                                    tulk_nordea_cn_tapmaal_selain2()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 3"
                                    tulk_nordea_cn_tapmaal_selain3()
                                Case "html-muotoinen verkkotiliote maalaamalla"
                                    tulk_nordea_cn_html_tiliote_maalaamalla()
                                Case "html-verkkotiliote maalaamalla, selain IE"
                                    tulk_nordea_cn_html_tiliote_maalaamalla_IE()
                                Case "html-verkkotiliote maalaamalla, selain Firefox"
                                    tulk_nordea_cn_html_tiliote_maalaamalla_firefox()
                                Case "tekstimuotoinen verkkotiliote"
                                    tulk_nordea_cn_tiliote_txt()
                                Case "tapahtumat csv"
                                    tulk_nordea_csv()
                            End Select

                        Case "Nordea Business"
                            Select Case cboKopiointitapa.Text
                                Case "Tapahtumat"
                                    tulk_nordea_business_tapahtumat()
                            End Select
                    End Select
                Case "S-Pankki"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Yritysten verkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "LähiTapiola verkkotiliote pdf maalaamalla"
                                    tulk_spankki_lahitapiola_yr_tiliote_pdf()
                                Case "LähiTapiola päivätyypin pdf-verkkotiliote maalaamalla"
                                    tulk_spankki_lahitapiola_yr_paivatyypin_tiliote_pdf()
                                Case "verkkotiliote pdf maalaamalla"
                                    tulk_spankki_yr_tiliote_pdf()
                            End Select
                        Case "Verkkopankki"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_spankki_hlo_tapmaal()
                                Case "verkkotiliote pdf maalaamalla"
                                    tulk_spankki_hlo_tiliote_pdf()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 2"
                                    tulk_spankki_hlo_tiliote_pdf_tyyppi2()
                                Case "VISA pdf-laskun tapahtumat maalaamalla"
                                    tulk_spankki_hlo_visa_pdf_tapmaal()
                            End Select
                    End Select
                Case "OP"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Tulostettu asiakkaalla"
                            Select Case cboKopiointitapa.Text
                                Case "Yritystili"
                                    ' Both options call one routine, passing 0 or 2 to choose the
                                    ' variant.
                                    tulk_op_tulostettu_asiakkalla_yritystili(0)
                                Case "Yritystili NETS tapahtumat eritellen"
                                    tulk_op_tulostettu_asiakkalla_yritystili(2)
                            End Select
                        Case "Yrityksen OP-verkkopalvelu"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_op_yr_tapmaal()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 2"
                                    tulk_op_yr_tapmaal_selain_2()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 3"
                                    tulk_op_yr_tapmaal_selain_3()
                                Case "tilitapahtumat csv"
                                    tulk_op_tapahtumat_csv()
                                Case "verkkotiliote csv"
                                    tulk_op_yr_tiliote_csv()
                                Case "verkkotiliote csv, muoto 2"
                                    tulk_op_yr_tiliote_csv_muoto2()
                                Case "verkkotiliote csv sis. maksupalvelu"
                                    tulk_op_yr_tiliote_csv_maksupalvelu()
                                Case "verkkotiliote pdf maalaamalla, tyyppi D"
                                    ' Type D passes 0 to its routine; type D2 has a routine of its
                                    ' own.
                                    tulk_op_yr_tiliote_pdf_tyyppiD(0)
                                Case "verkkotiliote pdf maalaamalla, tyyppi D2"
                                    tulk_op_yr_tiliote_pdf_tyyppiD2()
                                Case "verkkotiliote pdf maalaamalla, tyyppi F"
                                    tulk_op_yr_tiliote_pdf_tyyppiF()
                                Case "verkkotiliote pdf maalaamalla, tyyppi K"
                                    tulk_op_yr_tiliote_pdf_tyyppiK()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 0"
                                    tulk_op_yr_tiliote_pdf_tyyppi0()
                                Case "verkkotiliote pdf maalaamalla"
                                    tulk_op_yr_tiliote_pdf()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 2"
                                    tulk_op_yr_tiliote_pdf_tyyppi2()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 4"
                                    tulk_op_yr_tiliote_pdf_tyyppi4()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 5"
                                    tulk_op_yr_tiliote_pdf_tyyppi5()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 6"
                                    tulk_op_yr_tiliote_pdf_tyyppi6()
                                Case "tiliote Kultalinkistä maalaamalla"
                                    tulk_op_yr_tiliote_kultalinkki()
                                Case "tiliote Kultalinkistä maalaamalla, sis. maksupalvelu"
                                    tulk_op_yr_tiliote_kultalinkki_maksupalvelu()
                                Case "tapahtumat Kultalinkistä, tab-eroteltu"
                                    tulk_kultalinkki_tab()
                            End Select
                        Case "OP-verkkopalvelu"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_op_hlo_tapmaal()
                                Case "tilitapahtumat maalaamalla, selaintyyppi 2"
                                    tulk_op_hlo_tapmaal_selain2()
                                Case "verkkotiliote csv"
                                    ' This personal service calls the business-service routines
                                    ' for csv and for the plain and type-2 pdf statements; only
                                    ' type 3 has a personal routine.
                                    tulk_op_yr_tiliote_csv()
                                Case "verkkotiliote pdf maalaamalla"
                                    tulk_op_yr_tiliote_pdf()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 2"
                                    tulk_op_yr_tiliote_pdf_tyyppi2()
                                Case "verkkotiliote pdf maalaamalla, tyyppi 3"
                                    tulk_op_hlo_tiliote_pdf_tyyppi3()
                            End Select
                    End Select
                Case "POP"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Yritysverkkopalvelu"
                            Select Case cboKopiointitapa.Text
                                Case "html-muotoinen verkkotiliote maalaamalla"
                                    tulk_pop_yr_html()
                                Case "pdf-muotoinen verkkotiliote maalaamalla"
                                    tulk_pop_yr_pdf()
                                Case "tilitapahtumat maalaamalla"
                                    tulk_pop_yr_tapmaal()
                            End Select
                    End Select
                Case "Ålandsbanken"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Internetkonttori"
                            Select Case cboKopiointitapa.Text
                                Case "tilitapahtumat maalaamalla"
                                    tulk_alands_yr_tapmaal()
                                Case "pdf-muotoinen verkkotiliote maalaamalla"
                                    tulk_alands_yr_pdf_verkkotiliote_maal()
                                Case "pdf-muotoinen verkkotiliote maalaamalla 2"
                                    tulk_alands_yr_pdf_verkkotiliote_maal2()
                            End Select

                    End Select
                Case "XML-tiliote"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "camt.053"
                            Select Case cboKopiointitapa.Text
                                Case "camt.053"
                                    tulk_camt053()
                            End Select
                    End Select

                Case "Amex"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Amex"
                            Select Case cboKopiointitapa.Text
                                Case "korttitapahtumat csv"
                                    tulk_amex_csv()
                            End Select
                    End Select
                Case "Eurocard"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Eurocard"
                            Select Case cboKopiointitapa.Text
                                Case "korttitapahtumat csv"
                                    tulk_eurocard_csv()
                                Case "korttitapahtumat csv, muoto 2"
                                    tulk_eurocard_csv_muoto2()
                                Case "e-laskun visualisoinnin tapahtumarivit maalattuna (IE, Aktia)"
                                    tulk_eurocard_elasku_visualisointi_Aktia_ie()
                                Case "e-laskun visualisoinnin tapahtumarivit maalattuna (Chrome, Aktia)"
                                    tulk_eurocard_elasku_visualisointi_Aktia_chrome()
                                Case "e-laskun visualisoinnin tapahtumarivit maalattuna (Tapa 3)"
                                    tulk_eurocard_elasku_visualisointi_tapa3()
                            End Select
                    End Select
                Case "Mastercard"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Mastercard"
                            Select Case cboKopiointitapa.Text
                                Case "lasku txt"
                                    tulk_mastercard_lasku_txt()
                            End Select
                        Case "Nordea Business Card"
                            Select Case cboKopiointitapa.Text
                                Case "korttilasku maalaamalla"
                                    tulk_mastercard_nordea_business_card_maalaamalla()
                                Case "korttilasku maalaamalla, malli 2"
                                    tulk_mastercard_nordea_business_card_maalaamalla_2()
                            End Select
                    End Select
                Case "PayPal"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "PayPal"
                            Select Case cboKopiointitapa.Text
                                Case "tapahtumat csv"
                                    tulk_paypal_csv()
                                Case "tapahtumat csv, tyyppi 2"
                                    tulk_paypal_csv_2()
                                Case "tapahtumat csv, tyyppi 3"
                                    tulk_paypal_csv_3()
                            End Select
                    End Select
                Case "Finvoice"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Finvoice"
                            Select Case cboKopiointitapa.Text
                                Case "Finvoice verkkolasku xml"
                                    tulk_finvoice()
                            End Select
                    End Select
                Case "Holvi"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Holvi käyttötili"
                            Select Case cboKopiointitapa.Text
                                Case "Tiliote pdf maalaamalla"
                                    tulk_holvi_pdf()
                                Case "Tiliote pdf maalaamalla, tyyppi 2"
                                    tulk_holvi_pdf_2()
                                Case "Tiliote pdf maalaamalla, tyyppi 3"
                                    tulk_holvi_pdf_3()
                                Case "Account Statement, tyyppi 2"
                                    tulk_holvi_pdf_4()
                            End Select
                    End Select
                Case "TITO"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "TITO"
                            Select Case cboKopiointitapa.Text
                                Case "TITO"
                                    tulk_tito()
                            End Select
                    End Select
                Case "palkka.fi"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "palkka.fi"
                            Select Case cboKopiointitapa.Text
                                Case "palkkojen tiliöintitosite csv"
                                    tulk_palkka_fi_csv()
                            End Select
                    End Select
                Case "Ropo"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Ropo"
                            Select Case cboKopiointitapa.Text
                                Case "ostolaskujen laskuluettelo"
                                    ' One routine handles both invoice lists, and the string
                                    ' argument chooses purchase or sales. The totals step further
                                    ' down also branches on the values "osto" and "myynti",
                                    ' through gTulkinnanTyyppi.
                                    tulk_ropo_ostoluettelo("osto")
                                Case "myyntilaskujen laskuluettelo"
                                    tulk_ropo_ostoluettelo("myynti")
                            End Select
                    End Select
                Case "Ecom"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Ecom"
                            Select Case cboKopiointitapa.Text
                                Case "Ostopäiväkirja"
                                    tulk_ecom_ostopaivakirja()
                                Case "Laskutuspäiväkirjan tilierittely"
                                    tulk_ecom_laskutuspaivakirjantilierittely()
                                Case "Laskutuspäiväkirja laskuittain"
                                    tulk_ecom_laskutuspvk()
                            End Select
                    End Select
                Case "Muu pääkirja"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "csv pääkirja"
                            Select Case cboKopiointitapa.Text
                                Case "csv pääkirja 1"
                                    tulk_csv_paakirja_1()
                                Case "csv pääkirja 2"
                                    tulk_csv_paakirja_2()
                                Case "csv pääkirja 3"
                                    tulk_csv_paakirja_3()
                                Case "Lean System (Roima)"
                                    tulk_csv_paakirja_4()
                            End Select
                    End Select
                Case "Muu tiliote"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "muu tiliote"
                            Select Case cboKopiointitapa.Text
                                Case "muu tiliote K"
                                    ' The K option uses the sulkuinen variant of the routine that
                                    ' also serves option 2.
                                    tulk_vismamp20_tiliote_sulkuinen()
                                Case "muu tiliote 1"
                                    tulk_muu_tiliote()
                                Case "muu tiliote 2"
                                    tulk_vismamp20_tiliote()
                            End Select
                    End Select
                Case "Revolut"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Revolut Business"
                            Select Case cboKopiointitapa.Text
                                Case "Transaction Statement"
                                    ' One routine serves both options. Argument 2 is passed for
                                    ' the option that puts the fee on its own row, and 1 for the
                                    ' other.
                                    tulk_RevolutBusiness(1)
                                Case "Transaction Statement (Fee omalle rivilleen)"
                                    tulk_RevolutBusiness(2)
                            End Select
                    End Select
                Case "TransferWise"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "TransferWise"
                            Select Case cboKopiointitapa.Text
                                Case "EUR statement"
                                    tulk_transferwise()
                            End Select
                    End Select
                Case "Evelia"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Ostolaskupäiväkirja"
                            Select Case cboKopiointitapa.Text
                                Case "pdf Ostopäiväkirja"
                                    tulk_eveliapdfostopvk()
                            End Select
                        Case "Myyntilaskupäiväkirja"
                            Select Case cboKopiointitapa.Text
                                Case "pdf Laskupäiväkirja"
                                    tulk_eveliapdfmyyntipvk()
                            End Select

                    End Select
                Case "FloMembers"
                    Select Case cboVerkkopankkimuoto.Text
                        Case "Ledger-summary"
                            Select Case cboKopiointitapa.Text
                                Case "Excel kopiointitulos"
                                    tulk_FloMembers_Ledgersummary_Excel()
                            End Select
                    End Select
            End Select

            ' A forced date replaces Pvm on every row before the date-formatting pass, so it is
            ' reformatted in the same way as dates from the parser. An entry of only spaces counts
            ' as empty.
            If txtPakkopaivays.Text.Trim <> "" Then
                For i = 0 To grd.Rows.Count - 1
                    grd.Item(1, i).Value = txtPakkopaivays.Text.Trim
                Next
            End If
            ' Line breaks are removed from every cell before filtering and matching, so equality
            ' tests against txtTili and the keyword searches below compare single-line text.
            For r = 0 To grd.Rows.Count - 1
                For t = 0 To grd.Columns.Count - 1
                    grd.Item(t, r).Value = ilmanRivinvaihtoja(grd.Item(t, r).Value)
                Next
            Next
            ' The loop runs backwards because RemoveAt shifts the following rows up; a forward
            ' loop would skip the row after each removal. "Vain otot" drops rows whose Debet is
            ' txtTili and keeps the rest. "Vain panot" drops rows whose Kredit is txtTili. With
            ' neither option set, no row is removed.
            For r1 = grd.Rows.Count - 1 To 0 Step -1
                If optVainOtot.Checked Then
                    If grd.Item(7, r1).Value = txtTili.Text Then
                        grd.Rows.RemoveAt(r1)
                    End If
                ElseIf optVainPanot.Checked Then
                    If grd.Item(8, r1).Value = txtTili.Text Then
                        grd.Rows.RemoveAt(r1)
                    End If
                End If
            Next
            ' Each listed substitute character is replaced by the letter shown, in every cell; for
            ' example "K{yt|" becomes "Käytö". The replacements run one after another on the same
            ' value, and the substitution comes before matching, so keywords in grdVastatilit
            ' should be written with the real letters.
            For r = 0 To grd.Rows.Count - 1
                For t = 0 To grd.Columns.Count - 1
                    If grd.Item(t, r).Value.ToString.Contains("{") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("{", "ä")
                    If grd.Item(t, r).Value.ToString.Contains("|") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("|", "ö")
                    If grd.Item(t, r).Value.ToString.Contains("}") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("}", "å")
                    If grd.Item(t, r).Value.ToString.Contains("~") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("~", "ü")
                    If grd.Item(t, r).Value.ToString.Contains("[") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("[", "Ä")
                    If grd.Item(t, r).Value.ToString.Contains("\") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("\", "Ö")
                    If grd.Item(t, r).Value.ToString.Contains("]") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("]", "Å")
                    If grd.Item(t, r).Value.ToString.Contains("^") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("^", "Ü")
                    If grd.Item(t, r).Value.ToString.Contains("¡") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("¡", "ä")
                    If grd.Item(t, r).Value.ToString.Contains("´") Then grd.Item(t, r).Value = grd.Item(t, r).Value.ToString.Replace("´", "Ä")
                Next
            Next
            If optIsoiksi.Checked Then ' varmistetaan että selite1 ja selite2 kirjoitetaan isoin kirjaimin
                For r = 0 To grd.Rows.Count - 1
                    ' Only Selite1 and Selite2 change case. Account, date and amount columns keep
                    ' their text.
                    grd.Item(5, r).Value = grd.Item(5, r).Value.ToString.ToUpper
                    grd.Item(6, r).Value = grd.Item(6, r).Value.ToString.ToUpper
                Next
            ElseIf optPieniksi.Checked Then
                For r = 0 To grd.Rows.Count - 1
                    grd.Item(5, r).Value = grd.Item(5, r).Value.ToString.ToLower
                    grd.Item(6, r).Value = grd.Item(6, r).Value.ToString.ToLower
                Next
            ElseIf optIsotAlkukirjaimet.Checked Then
                ' Words are split on single spaces only, so a double space produces an empty
                ' piece, which is kept. Rejoining with spaces therefore keeps inner space runs,
                ' and Trim removes only the outer ones; for example "KAUPPA  oy" becomes "Kauppa
                ' Oy". An empty description is left as it is.
                Dim s As String
                Dim osat() As String
                Dim c As String
                For r = 0 To grd.Rows.Count - 1
                    For t = 5 To 6 ' tutkitaan sarakkeet 5 ja 6
                        s = grd.Item(t, r).Value
                        If s.Length > 0 Then
                            c = ""
                            osat = s.Split(" ")
                            For i = 0 To UBound(osat)
                                If osat(i).Length > 0 Then
                                    ' The first character is upper-cased and the rest lower-cased.
                                    ' For a one-letter word the rest is the empty string.
                                    osat(i) = osat(i).Substring(0, 1).ToUpper & osat(i).Substring(1, osat(i).Length - 1).ToLower
                                End If
                                c &= osat(i) & " "
                            Next i
                            c = c.Trim
                            grd.Item(t, r).Value = c
                        End If
                    Next t
                Next r
            End If

            ' This inner Try limits a failure in building the invoice number to a message.
            ' Counter-account matching and the later steps still run, unlike failures elsewhere,
            ' which end the whole run.
            Try
                ' With "Lsno aina" checked, the whole step is skipped and Lsno keeps what the
                ' parser wrote. Otherwise only rows whose Kredit is still "????" are considered,
                ' because this runs before any counter-account matching has filled that cell.
                If Not optLsnoAina.Checked Then
                    For i = 0 To grd.Rows.Count - 1
                        If grd.Item(8, i).Value = "????" Then
                            ' A character counts as a digit when Val gives non-zero or the
                            ' character is "0". A space, a letter or "&" marks the reference as
                            ' non-numeric, and the row's Lsno is then left unchanged. An empty
                            ' Selite2 still counts as numeric.
                            Dim s As String = SisainenTrim(grd.Item(6, i).Value)
                            Dim vainNumerot As Boolean = True
                            For t = 0 To s.Length - 1
                                Dim krs As String = s.Substring(t, 1)
                                If krs <> "&" Then
                                    If Val(krs) = 0 And krs <> "0" Then
                                        vainNumerot = False
                                        Exit For
                                    End If
                                Else
                                    vainNumerot = False
                                    Exit For
                                End If
                            Next t

                            If vainNumerot Then
                                ' As-is copies the whole digit string. "Without check" drops only
                                ' the last character; for example 1234565 becomes 123456.
                                If optLsnoViiteSellaisenaan.Checked Then
                                    grd.Item(4, i).Value = s
                                ElseIf optViiteIlmanTarkistetta.Checked Then
                                    If s.Length > 0 Then grd.Item(4, i).Value = s.Substring(0, s.Length - 1)
                                ElseIf optViitteenLopusta.Checked Then
                                    If s.Length > 0 Then
                                        s = s.Substring(0, s.Length - 1)
                                    End If
                                    If s.Length >= Val(txtViitteenLopusta.Text) Then
                                        grd.Item(4, i).Value = s.Substring(s.Length - Val(txtViitteenLopusta.Text))
                                        If grd.Item(4, i).Value.length > Val(txtViitteenLopusta.Text) Then
                                            grd.Item(4, i).Value = grd.Item(4, i).Value.substring(0, Val(txtViitteenLopusta.Text))
                                        End If
                                    End If
                                ElseIf optViiteMerkistaMerkkia.Checked Then
                                    If s.Length > 0 Then
                                        s = s.Substring(0, s.Length - 1)
                                        If s.Length >= Val(txtViitteenMerkista.Text) Then
                                            grd.Item(4, i).Value = s.Substring(Val(txtViitteenMerkista.Text) - 1)

                                            If grd.Item(4, i).Value.length > Val(txtViitteenMerkkia.Text) Then
                                                grd.Item(4, i).Value = grd.Item(4, i).Value.substring(0, Val(txtViitteenMerkkia.Text))
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next i
                End If
            Catch ex As Exception
                ' The exception text is shown together with the program version, and the run
                ' continues with the rows as they are.
                MsgBox(ex.Message & vbLf & vbLf & "Laskunnumeron muodostaminen viitenumerosta antoi virheen. Jatketaan eteenpäin", MsgBoxStyle.OkOnly, "Tapahtumat netistä Taldania Kirjanpitoon - versio:" & gVersioPvm)
            End Try

            ' The defaults stay "????" when their text boxes are empty, so a row that no pass
            ' resolves still shows the marker.
            Dim ar As String = "????"
            If txtOletusdebet.Text <> "" Then ar = txtOletusdebet.Text
            Dim yr As String = "????"
            If txtOletuskredit.Text <> "" Then yr = txtOletuskredit.Text
            ' First pass: Selite1 must equal a keyword from column 0 of grdVastatilit, ignoring
            ' case, and the account in column 1 is then written to each side still marked "????".
            ' The inner loop does not stop at a match, so among several matching keywords the last
            ' one in the table wins. The last row of grdVastatilit is never examined, and rows
            ' with a blank keyword or a blank account are skipped.
            For r = 0 To grd.Rows.Count - 1
                If Not IsDBNull(grd.Item(7, r).Value) Then
                    If grd.Item(7, r).Value = "????" Then
                        For r1 = 0 To grdVastatilit.Rows.Count - 2
                            If Not IsDBNull(grdVastatilit.Item(0, r1).Value) Then
                                If grdVastatilit.Item(0, r1).Value.trim <> "" Then
                                    If Not IsDBNull(grdVastatilit.Item(1, r1).Value) Then
                                        If grdVastatilit.Item(1, r1).Value.trim <> "" Then
                                            If Not IsNothing(grd.Item(5, r).Value) Then
                                                If grd.Item(5, r).Value.ToString.ToUpper = grdVastatilit.Item(0, r1).Value.ToString.ToUpper Then
                                                    grd.Item(7, r).Value = grdVastatilit.Item(1, r1).Value
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
                If Not IsDBNull(grd.Item(8, r).Value) Then
                    If grd.Item(8, r).Value = "????" Then
                        For r1 = 0 To grdVastatilit.Rows.Count - 2
                            If Not IsDBNull(grdVastatilit.Item(0, r1).Value) Then
                                If grdVastatilit.Item(0, r1).Value.trim <> "" Then
                                    If Not IsDBNull(grdVastatilit.Item(1, r1).Value) Then
                                        If grdVastatilit.Item(1, r1).Value.trim <> "" Then
                                            If Not IsNothing(grd.Item(5, r).Value) Then
                                                If grd.Item(5, r).Value.ToString.ToUpper = grdVastatilit.Item(0, r1).Value.ToString.ToUpper Then
                                                    grd.Item(8, r).Value = grdVastatilit.Item(1, r1).Value
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next r1
                    End If
                End If
            Next r
            ' Second pass: Selite1 only needs to contain the keyword, ignoring case. A keyword
            ' VUOKRA matches "Vuokra huhtikuu". It touches only sides the exact pass left as
            ' "????", so an exact match always takes precedence. The blank-keyword check matters
            ' most here, because every string contains the empty string.
            For r = 0 To grd.Rows.Count - 1
                If Not IsDBNull(grd.Item(7, r).Value) Then
                    If grd.Item(7, r).Value = "????" Then
                        For r1 = 0 To grdVastatilit.Rows.Count - 2
                            If Not IsDBNull(grdVastatilit.Item(0, r1).Value) Then
                                If grdVastatilit.Item(0, r1).Value.trim <> "" Then
                                    If Not IsDBNull(grdVastatilit.Item(1, r1).Value) Then
                                        If grdVastatilit.Item(1, r1).Value.trim <> "" Then
                                            If Not IsNothing(grd.Item(5, r).Value) Then
                                                If grd.Item(5, r).Value.ToString.ToUpper.Contains(grdVastatilit.Item(0, r1).Value.ToString.ToUpper) Then
                                                    grd.Item(7, r).Value = grdVastatilit.Item(1, r1).Value
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
                If Not IsDBNull(grd.Item(8, r).Value) Then
                    If grd.Item(8, r).Value = "????" Then
                        For r1 = 0 To grdVastatilit.Rows.Count - 2
                            If Not IsDBNull(grdVastatilit.Item(0, r1).Value) Then
                                If grdVastatilit.Item(0, r1).Value.trim <> "" Then
                                    If Not IsDBNull(grdVastatilit.Item(1, r1).Value) Then
                                        If grdVastatilit.Item(1, r1).Value.trim <> "" Then
                                            If Not IsNothing(grd.Item(5, r).Value) Then
                                                If grd.Item(5, r).Value.ToString.ToUpper.Contains(grdVastatilit.Item(0, r1).Value.ToString.ToUpper) Then
                                                    grd.Item(8, r).Value = grdVastatilit.Item(1, r1).Value
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next r1
                    End If
                End If

                ' This sits between the Selite1 and Selite2 passes. A row debited to txtTili whose
                ' Lsno is non-empty and accepted by fe_vainNumeroita gets the receivable account
                ' as Kredit. That replaces any counter account found so far, and since
                ' the cell is no longer '????', the Selite2 pass leaves it alone.
                If Not txtMyyntisaamistili.Text.Trim = "" Then
                    If (fe_vainNumeroita(grd.Item(4, r).Value) And grd.Item(4, r).Value <> "") And grd.Item(7, r).Value = txtTili.Text Then
                        grd.Item(8, r).Value = txtMyyntisaamistili.Text
                    End If
                End If
            Next

            ' Third pass: the same substring test on Selite2, run after the receivable-account
            ' rule. A Selite1 match therefore wins over a Selite2 match.
            For r = 0 To grd.Rows.Count - 1
                If Not IsDBNull(grd.Item(7, r).Value) Then
                    If grd.Item(7, r).Value = "????" Then
                        For r1 = 0 To grdVastatilit.Rows.Count - 2
                            If Not IsDBNull(grdVastatilit.Item(0, r1).Value) Then
                                If grdVastatilit.Item(0, r1).Value.trim <> "" Then
                                    If Not IsDBNull(grdVastatilit.Item(1, r1).Value) Then
                                        If grdVastatilit.Item(1, r1).Value.trim <> "" Then
                                            If Not IsNothing(grd.Item(6, r).Value) Then
                                                If grd.Item(6, r).Value.ToString.ToUpper.Contains(grdVastatilit.Item(0, r1).Value.ToString.ToUpper) Then
                                                    grd.Item(7, r).Value = grdVastatilit.Item(1, r1).Value
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
                If Not IsDBNull(grd.Item(8, r).Value) Then
                    If grd.Item(8, r).Value = "????" Then
                        For r1 = 0 To grdVastatilit.Rows.Count - 2
                            If Not IsDBNull(grdVastatilit.Item(0, r1).Value) Then
                                If grdVastatilit.Item(0, r1).Value.trim <> "" Then
                                    If Not IsDBNull(grdVastatilit.Item(1, r1).Value) Then
                                        If grdVastatilit.Item(1, r1).Value.trim <> "" Then
                                            If Not IsNothing(grd.Item(6, r).Value) Then
                                                If grd.Item(6, r).Value.ToString.ToUpper.Contains(grdVastatilit.Item(0, r1).Value.ToString.ToUpper) Then
                                                    grd.Item(8, r).Value = grdVastatilit.Item(1, r1).Value
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next r1
                    End If
                End If
                ' The defaults are the last fallback, for a side that no pass above resolved.
                If grd.Item(7, r).Value = "????" Then
                    grd.Item(7, r).Value = ar
                End If
                If grd.Item(8, r).Value = "????" Then
                    grd.Item(8, r).Value = yr
                End If
            Next

            ' Pvm can arrive in three shapes: with dots (day.month.year), as six digits (DDMMYY)
            ' or as eight digits (DDMMYYYY). A year below 100 is taken as 2000 plus that value, so
            ' "5.3.24" and "050324" both give day 5, month 3 and year 2024.
            Dim vappPaiva As Integer = 0
            Dim vappKuu As Integer = 0
            Dim vappVuosi As Integer = 0
            Dim sv As String = ""
            Dim vv() As String
            For i = 0 To grd.Rows.Count - 1

                sv = grd.Item(1, i).Value
                If sv.Contains(".") Then
                    vv = sv.Split(".")
                    vappPaiva = Val(vv(0))
                    vappKuu = Val(vv(1))
                    vappVuosi = Val(vv(2))
                ElseIf sv.Length = 6 Then
                    vappPaiva = Val(sv.Substring(0, 2))
                    vappKuu = Val(sv.Substring(2, 2))
                    vappVuosi = Val(sv.Substring(4, 2))
                ElseIf sv.Length = 8 Then
                    vappPaiva = Val(sv.Substring(0, 2))
                    vappKuu = Val(sv.Substring(2, 2))
                    vappVuosi = Val(sv.Substring(4, 4))
                End If
                If vappVuosi < 100 Then vappVuosi += 2000
                ' In the four output formats, PP/KK pad the day and month to two digits and VVVV
                ' writes four year digits. With 5.3.2024 the results are 05.03.2024, 5.3.2024,
                ' 5.3.24 and 05.03.24.
                If optPPKKVVVV.Checked Then
                    grd.Item(1, i).Value = ("" & Format(vappPaiva, "00") & "." & Format(vappKuu, "00") & "." & Format(vappVuosi, "0000"))
                ElseIf optPKVVVV.Checked Then
                    grd.Item(1, i).Value = ("" & vappPaiva & "." & vappKuu & "." & vappVuosi)
                ElseIf optPKVV.Checked Then
                    ' The two-digit forms subtract 2000 from the year, so 2024 is written as 24.
                    grd.Item(1, i).Value = ("" & vappPaiva & "." & vappKuu & "." & Format(vappVuosi - 2000, "00"))
                ElseIf optPPKKVV.Checked Then
                    grd.Item(1, i).Value = ("" & Format(vappPaiva, "00") & "." & Format(vappKuu, "00") & "." & Format(vappVuosi - 2000, "00"))
                End If
            Next i
            ' Running numbering starts from the number the parser put on the first row. The rule
            ' depends on the source: card sources count every row up by one, TITO groups rows
            ' until their "****" amounts net to zero, one source is left as parsed, and one counts
            ' only rows that touch txtTili.
            If chkTosnoJuokseva.Checked Then
                Select Case cboPankki.Text
                    Case "Amex", "Eurocard", "Mastercard"
                        Dim t As Integer = Val(grd.Item(0, 0).Value)
                        If grd.Rows.Count > 1 Then
                            For r = 1 To grd.Rows.Count - 1
                                t += 1
                                grd.Item(0, r).Value = t.ToString
                            Next r
                        End If
                    Case "TITO"
                        ' Amounts with Debet "****" are subtracted from a running balance, and
                        ' those with Kredit "****" are added. The number stays the same until the
                        ' balance is within 0.01 of zero and then moves on. For example, Kredit
                        ' 100, Debet 60 and Debet 40 share one number, and the next row gets the
                        ' following one. Any other row always gets a number of its own.
                        Dim tositeSaldo As Double = 0
                        Dim t As Integer = Val(grd.Item(0, 0).Value)
                        If grd.Rows.Count > 0 Then
                            For r = 0 To grd.Rows.Count - 1
                                If grd.Item(7, r).Value = "****" Then
                                    tositeSaldo -= EuroYht.fe_yleisVal(grd.Item(9, r).Value)
                                    grd.Item(0, r).Value = t.ToString
                                    If Math.Abs(tositeSaldo) < 0.01 Then
                                        t += 1
                                        tositeSaldo = 0
                                    End If
                                ElseIf grd.Item(8, r).Value = "****" Then
                                    tositeSaldo += EuroYht.fe_yleisVal(grd.Item(9, r).Value)
                                    grd.Item(0, r).Value = t.ToString
                                    If Math.Abs(tositeSaldo) < 0.01 Then
                                        t += 1
                                        tositeSaldo = 0
                                    End If
                                Else
                                    grd.Item(0, r).Value = t.ToString
                                    t += 1
                                    tositeSaldo = 0
                                End If
                            Next r
                        End If
                    ' This source keeps the numbers its parser assigned.
                    Case "Evelia"
                    Case "Revolut"
                        ' The number moves on only at rows where Debet or Kredit is txtTili. A
                        ' following row that touches neither takes the same number as the account
                        ' row before it.
                        Dim t As Integer = Val(grd.Item(0, 0).Value) - 1
                        For r = 0 To grd.Rows.Count - 1
                            If grd.Item(7, r).Value = txtTili.Text Or grd.Item(8, r).Value = txtTili.Text Then t += 1
                            grd.Item(0, r).Value = t.ToString
                        Next r
                    Case Else
                        ' A "****" row on one side keeps the current number when the flag for the
                        ' opposite side is set; otherwise it takes a new number and sets its own
                        ' flag. Ordinary rows always take a new number and leave both flags as
                        ' they are. Starting from 10, the rows normal, Kredit****, Debet****,
                        ' Debet**** are numbered 10, 11, 11, 11. A grid with a single row keeps
                        ' the number the parser gave it.
                        Dim debetTahti As Boolean = False
                        Dim kreditTahti As Boolean = False
                        Dim t As Integer = Val(grd.Item(0, 0).Value) - 1
                        If grd.Rows.Count > 1 Then
                            For r = 0 To grd.Rows.Count - 1
                                If grd.Item(7, r).Value = "****" Then
                                    If kreditTahti Then
                                        t = t
                                        debetTahti = False
                                    Else
                                        t += 1
                                        debetTahti = True
                                    End If
                                ElseIf grd.Item(8, r).Value = "****" Then
                                    If debetTahti Then
                                        t = t
                                        kreditTahti = False
                                    Else
                                        t += 1
                                        kreditTahti = True
                                    End If
                                Else
                                    t += 1
                                End If
                                grd.Item(0, r).Value = t.ToString
                            Next r
                        End If
                End Select
            End If

            grd.AutoResizeColumns()
            ' During an automated search, the result counts as suitable only when there is at
            ' least one row and every row passes three checks: Pvm is a date, the year is 2000 or
            ' later, and Summa has "," or "." as its third character from the end and digits
            ' elsewhere. For example, "123,45" passes, while "12,5" fails because its third
            ' character from the end is "1". A zero amount fails unless it reads exactly "0,00".
            If mEtsitaanSopivaaTulkintaohjetta Then
                mTulkintaTulos = "sopiva"
                If grd.Rows.Count = 0 Then
                    mTulkintaTulos = "epäsopiva"
                Else
                    For i = 0 To grd.Rows.Count - 1
                        If Not yhteiset.fe_isdate(grd.Item(1, i).Value) Then mTulkintaTulos = "epäsopiva" : Exit For
                        If Year(grd.Item(1, i).Value) < 2000 Then mTulkintaTulos = "epäsopiva" : Exit For
                        Dim s As String = SisainenTrim(grd.Item(9, i).Value)
                        If Not s.Substring(s.Length - 3, 1) = "," And Not s.Substring(s.Length - 3, 1) = "." Then mTulkintaTulos = "epäsopiva" : Exit For
                        s = s.Replace(",", "")
                        s = s.Replace(".", "")
                        If Not s = vainNumerot(s) Or fe_yleisVal(s) = 0 Then
                            If Not SisainenTrim(grd.Item(9, i).Value) = "0,00" Then
                                mTulkintaTulos = "epäsopiva"
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            ' Tosno is turned into a numeric value by Val, but only when there are two or more
            ' rows; a single row keeps its text.
            If grd.Rows.Count > 1 Then
                For i = 0 To grd.Rows.Count - 1
                    grd.Item(0, i).Value = Val(grd.Item(0, i).Value)
                Next
            End If

            ' Rows whose Debet is the chosen account are counted as deposits, and rows whose
            ' Kredit is that account as withdrawals. The chosen account is the payables account
            ' for "osto", the receivables account for "myynti" and txtTili otherwise. The variable
            ' for the credit total carries the payables name but holds the credit total in all
            ' three cases.
            Dim summa As Double = 0
            Dim summaOstovelkatilinKredit As Double = 0
            Dim panotLukumaara As Long = 0
            Dim ototLukumaara As Long = 0
            Select Case gTulkinnanTyyppi
                Case "osto"
                    For r As Integer = 0 To grd.Rows.Count - 1
                        If grd.Item(7, r).Value = txtOstovelkatili.Text Then
                            summa += EuroYht.fe_yleisVal(grd.Item(9, r).Value)
                            panotLukumaara += 1
                        End If
                        If grd.Item(8, r).Value = txtOstovelkatili.Text Then
                            summaOstovelkatilinKredit += EuroYht.fe_yleisVal(grd.Item(9, r).Value)
                            ototLukumaara += 1
                        End If
                    Next
                Case "myynti"
                    For r As Integer = 0 To grd.Rows.Count - 1
                        If grd.Item(7, r).Value = txtMyyntisaamistili.Text Then
                            summa += EuroYht.fe_yleisVal(grd.Item(9, r).Value)
                            panotLukumaara += 1
                        End If
                        If grd.Item(8, r).Value = txtMyyntisaamistili.Text Then
                            summaOstovelkatilinKredit += EuroYht.fe_yleisVal(grd.Item(9, r).Value)
                            ototLukumaara += 1
                        End If
                    Next
                Case Else
                    For r As Integer = 0 To grd.Rows.Count - 1
                        If grd.Item(7, r).Value = txtTili.Text Then
                            summa += EuroYht.fe_yleisVal(grd.Item(9, r).Value)
                            panotLukumaara += 1
                        End If
                        If grd.Item(8, r).Value = txtTili.Text Then
                            summaOstovelkatilinKredit += EuroYht.fe_yleisVal(grd.Item(9, r).Value)
                            ototLukumaara += 1
                        End If
                    Next

            End Select
            ' The type is cleared after use, so the next run totals against txtTili unless it is
            ' set again.
            gTulkinnanTyyppi = ""
            ' The totals are shown only when at least one of them is non-zero; otherwise both
            ' labels stay empty as set earlier. The format pattern groups thousands with literal
            ' spaces.
            If summa <> 0 Or summaOstovelkatilinKredit <> 0 Then
                lblPanotYht.Text = "Panot " & panotLukumaara & " kpl, yhteensä     " & summa.ToString("### ### ##0.00")
                lblOtotYht.Text = "Otot " & ototLukumaara & " kpl, yhteensä     " & summaOstovelkatilinKredit.ToString("### ### ##0.00")
            Else
            End If
            ' The deposit label sits 40 pixels to the right of cmdKTL, and the withdrawal and
            ' row-count labels are right-aligned to its right edge.
            lblPanotYht.Left = cmdKTL.Left + cmdKTL.Width + 40
            lblOtotYht.Left = lblPanotYht.Left + lblPanotYht.Width - lblOtotYht.Width
            lblRivejaKpl.Left = lblPanotYht.Left + lblPanotYht.Width - lblRivejaKpl.Width
            lblRivejaKpl.Text = "Rivejä:" & grd.Rows.Count & " kpl"

            ' OtaKampanjaHuomioonGdemoversiossa is called before gDemoversio is read below. In
            ' demo mode clipboard copy is turned off and the button texts state the two-row limit;
            ' the full version turns copy back on with column headers included.
            OtaKampanjaHuomioonGdemoversiossa()
            If gDemoversio Then
                grd.ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable
                cmdLeikepoydalle.Text = "Kopioi leikepöydälle (demossa vain kaksi riviä)"
                cmdKTL.Text = "Tallenna KTL:ksi reskontraa varten (demossa vain kaksi riviä)"
                Text = "Demoversio - " & Me.Text
                cmdSyotaKayttoonottovain.Visible = True
            Else
                cmdLeikepoydalle.Text = "Kopioi leikepöydälle"
                cmdKTL.Text = "Tallenna KTL:ksi reskontraa varten"
                grd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithAutoHeaderText
                cmdSyotaKayttoonottovain.Visible = False
            End If

        Catch ex As Exception
            ' During an automated search, a failing parser is recorded as "pulmailmoitus" with no
            ' dialog, so the search can go on to the next routine. In interactive use the
            ' exception text is shown with tips for preparing the pasted text. Rows that the
            ' failed parser had already added stay in the grid.
            If mEtsitaanSopivaaTulkintaohjetta Then
                mTulkintaTulos = "pulmailmoitus"
            Else
                Dim s As String = "Vinkkejä:" & vbLf
                s &= "- kokeile valita jokin muu tulkintaohje" & vbLf
                s &= "- tyhjennä iso tekstikenttä ennen liittämistä" & vbLf
                s &= "- poista kopioidun tekstin alusta ja lopusta turhat tyhjät rivit" & vbLf
                s &= "- jos tekstien välissä turhia rivinvaihtoja, muokkaa ne pois tekstistä" & vbLf
                s &= "- selaintyyppi 1 = IE7 ym., selaintyyppi 2 = Chrome 37 ym." & vbLf
                s &= "- jos ei silti toimi tai jos sopiva tulkintaohje puuttuu, ota yhteyttä tuki@ohjelmatoimittaja.example" & vbLf

                MsgBox(ex.Message & vbLf & vbLf & s)
            End If


        End Try

    End Sub

End Class
