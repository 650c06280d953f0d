' Sets up the bank-statement import form. On load it applies demo or full-version limits, fills
' the bank list and restores saved choices from verkkote.oma. It also loads the counter-account
' rules and the recent-files list from XML into bound grids. Choosing a bank rebuilds the format
' list and empties the copy-method list, so the saved bank index must be restored before the saved
' format index. The copy button writes the form state back to the same file and then copies grid
' rows to the clipboard, at most two rows in demo mode.
Option Strict Off
Option Explicit On

Imports System.IO


Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills grd with a fixed sample block of six rows by ten columns, under the ten voucher column
    ''' headings, so the grid layout can be seen without parsing any source material.
    ''' </summary>
    Private Sub cmdTulkitse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Rows and total labels are cleared first, so a repeated click replaces the sample instead
        ' of appending to it.
        grd.Rows.Clear()
        lblPanotYht.Text = ""
        lblOtotYht.Text = ""
        lblRivejaKpl.Text = ""

        Dim i As Integer
        ' sarake starts at 0 and is incremented before use, so the text numbers columns 1 to 10
        ' while the array index i runs 0 to 9; for example, i = 3 gives "rivi1, sara 4".
        Dim sarake As Integer

        ' Each array has ten slots (0 to 9), one per grid column set below, so Rows.Add fills
        ' exactly one cell per column.
        Dim rivi0(9) As String
        Dim rivi1(9) As String
        Dim rivi2(9) As String
        Dim rivi3(9) As String
        Dim rivi4(9) As String
        Dim rivi5(9) As String

        i = 0

        Do
            sarake = sarake + 1

            ' Only the first cell of the first row holds the current time, so each run shows when
            ' the sample was produced.
            If i = 0 Then
                rivi0(i) = Now.ToString
            Else
                rivi0(i) = "rivi0, sara " & CStr(sarake)
            End If
            rivi1(i) = "rivi1, sara " & CStr(sarake)
            rivi2(i) = "rivi2, sara " & CStr(sarake)
            rivi3(i) = "rivi3, sara " & CStr(sarake)
            rivi4(i) = "rivi4, sara " & CStr(sarake)
            rivi5(i) = "rivi5, sara " & CStr(sarake)

            i = i + 1
        Loop Until i = 10

        ' The column count must be set before headers are named and rows are added, or the
        ' ten-element row arrays would have no columns to fill.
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

        grd.Rows.Add(rivi0)
        grd.Rows.Add(rivi1)
        grd.Rows.Add(rivi2)
        grd.Rows.Add(rivi3)
        grd.Rows.Add(rivi4)
        grd.Rows.Add(rivi5)

        grd.AutoResizeColumns()

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeikepoydalle.Click
        ' The form state is saved first, so verkkote.oma always holds the choices in use at the
        ' last copy; Load reads it back when the form next opens.
        se_TallennaFormi(gSoftanPolku & "verkkote.oma", Me)

        If gDemoversio Then

            ' In demo mode the row limit passed is the smaller of 2 and the row count: 5 rows give
            ' 2, and 1 row gives 1.
            If grd.Rows.Count > 2 Then
                gridi_Leikepoydalle(grd, False, 2)
            Else
                gridi_Leikepoydalle(grd, False, grd.Rows.Count)
            End If

        Else

            gridi_Leikepoydalle(grd, False, grd.Rows.Count)

        End If

    End Sub


    Private Sub frmVerkkotiliote_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim virhe As Exception

        If gDemoversio Then

            ' Turning off the grid's own copy mode stops Ctrl+C from getting around the two-row
            ' limit that the copy button applies.
            grd.ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable

            cmdLeikepoydalle.Text = "Kopioi leikepöydälle (demossa vain kaksi riviä)"
            cmdKTL.Text = "Tallenna KTL:ksi reskontraa varten (demossa vain kaksi riviä)"

            Me.Text = "Demoversio - " & Me.Text

            cmdSyotaKayttoonottovain.Visible = True
        Else
            cmdLeikepoydalle.Text = "Kopioi leikepöydälle"
            cmdKTL.Text = "Tallenna KTL:ksi reskontraa varten"

            grd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithAutoHeaderText

            cmdSyotaKayttoonottovain.Visible = False
        End If


        ' This state is reset on every load, so each opened form starts from the same parsing
        ' state.
        mTulkitaankoTITO = "ei vielä kysytty"
        mEtsitaanSopivaaTulkintaohjetta = False

        ' The saved bank is restored by its position in this list, so the order must stay fixed;
        ' inserting or moving an item would make a stored index select a different bank. Each text
        ' must also match a Case in cboPankki_SelectedIndexChanged exactly.
        cboPankki.Items.Clear()
        cboPankki.Items.Add("Aktia")
        cboPankki.Items.Add("Danske Bank")
        cboPankki.Items.Add("Handelsbanken")
        cboPankki.Items.Add("Nordea")
        cboPankki.Items.Add("BankNorwegian")
        cboPankki.Items.Add("OmaSp")
        cboPankki.Items.Add("OP")
        cboPankki.Items.Add("POP")
        cboPankki.Items.Add("S-Pankki")
        cboPankki.Items.Add("Ålandsbanken")
        cboPankki.Items.Add("XML-tiliote")
        cboPankki.Items.Add("Amex")
        cboPankki.Items.Add("Eurocard")
        cboPankki.Items.Add("Mastercard")
        cboPankki.Items.Add("PayPal")
        cboPankki.Items.Add("Finvoice")
        cboPankki.Items.Add("Holvi")
        cboPankki.Items.Add("TITO")
        cboPankki.Items.Add("palkka.fi")
        cboPankki.Items.Add("Ropo")
        cboPankki.Items.Add("Muu pääkirja")
        cboPankki.Items.Add("Muu tiliote")
        cboPankki.Items.Add("Ecom")
        cboPankki.Items.Add("Revolut")
        cboPankki.Items.Add("TransferWise")
        cboPankki.Items.Add("Evelia")
        cboPankki.Items.Add("FloMembers")

        EuroYht.se_LueFormi(gSoftanPolku & "verkkote.oma", Me, 1)

        ' Setting the bank index raises SelectedIndexChanged, which rebuilds the format list; only
        ' after that does the stored format index have items to point at. A stored index beyond
        ' the item count makes the setter throw.
        cboPankki.SelectedIndex = Val(EuroYht.fe_LueIni2(gSoftanPolku & "verkkote.oma", "", "cboPankki"))

        cboVerkkopankkimuoto.SelectedIndex = Val(EuroYht.fe_LueIni2(gSoftanPolku & "verkkote.oma", "", "cboVerkkopankkimuoto"))

        ' The copy-method list is filled only when the format choice above changes it, so it can
        ' be empty here; then nothing is chosen.
        If cboKopiointitapa.Items.Count > 0 Then cboKopiointitapa.SelectedIndex = Val(EuroYht.fe_LueIni2(gSoftanPolku & "verkkote.oma", "", "cboKopiointitapa"))


        txtLahdeAineisto.Text = ""

        ' The label keeps only what fe_PaljasHakemisto returns, plus a trailing backslash.
        lblTiedostonimi.Text = fe_PaljasHakemisto(lblTiedostonimi.Text) & "\"


        ' The table and its two string columns are created before ReadXml, so the XML rows load
        ' into this schema. Tables.Add throws if a table of that name already exists, so this
        ' setup can run only once per form instance.
        dtVastatilit = dsVastatilit.Tables.Add("dtVastatilit")
        dtVastatilit.Columns.Add("SelitteenOsa", GetType(String))
        dtVastatilit.Columns.Add("Vastatili", GetType(String))

        'load_tallennetut_vastatilisaannot
        filename = lblVastatilitiedosto.Text

        ' The shared field filename was just set from the label's text; it is overwritten below
        ' with the recent-files path.
        With grdVastatilit
            .DataSource = dtVastatilit.DefaultView
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

        End With

        grdVastatilit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        ' A missing file leaves the rule table empty; a read error is shown in a message box and
        ' loading continues.
        If File.Exists(filename) Then
            Try
                dsVastatilit.ReadXml(filename)
            Catch virhe
                MessageBox.Show(Err.Description)
            End Try
        End If


        ' This uses the same pattern as the rule table: the schema is built first, then bound,
        ' then filled from XML.
        dtViimeisimmatVastatilitiedostot = dsViimeisimmatVastatilitiedostot.Tables.Add("dtViimeisimmatVastatilitiedostot")
        dtViimeisimmatVastatilitiedostot.Columns.Add("Tiedostonimi", GetType(String))

        'load_tallennetut_vastatilisaannot
        filename = gJuurenPolku & "viimvast.xml"

        With grdViimeisimmatVastatilitiedostot
            .DataSource = dtViimeisimmatVastatilitiedostot.DefaultView
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

        End With

        grdViimeisimmatVastatilitiedostot.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None


        If File.Exists(filename) Then
            Try
                dsViimeisimmatVastatilitiedostot.ReadXml(filename)
                ' Columns are resized only after a successful read; on an error the grid keeps its
                ' fixed widths.
                grdViimeisimmatVastatilitiedostot.AutoResizeColumns()
            Catch virhe
                MessageBox.Show(Err.Description)
            End Try
        End If


        Me.WindowState = FormWindowState.Maximized

        ' The totals labels are cleared again at the end, so no restored text from the saved form
        ' state remains in them.
        lblPanotYht.Text = ""
        lblOtotYht.Text = ""
        lblRivejaKpl.Text = ""

    End Sub

    Private Sub cboPankki_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPankki.SelectedIndexChanged
        ' Both dependent lists are emptied first, so options from the previously chosen bank never
        ' remain. The copy-method list is only cleared here and is not refilled.
        cboVerkkopankkimuoto.Text = ""
        cboVerkkopankkimuoto.Items.Clear()

        cboKopiointitapa.Text = ""
        cboKopiointitapa.Items.Clear()

        ' Matching uses the exact item text added in Load, and every item added there has a Case
        ' here. A new bank added to the list without a Case would leave the format list empty.
        Select Case cboPankki.Text
            Case "Aktia"
                cboVerkkopankkimuoto.Items.Add("Yritysverkkopankki")
                cboVerkkopankkimuoto.Items.Add("Verkkopankki")

            Case "OmaSp"
                cboVerkkopankkimuoto.Items.Add("Yritysverkkopankki")

            Case "Danske Bank"
                cboVerkkopankkimuoto.Items.Add("Business Online")
                cboVerkkopankkimuoto.Items.Add("Henkilöasiakkaan verkkopankki")

            Case "Handelsbanken"
                cboVerkkopankkimuoto.Items.Add("Yritysverkkopankki")
                cboVerkkopankkimuoto.Items.Add("Henkilöasiakkaan verkkopankki")

            Case "Nordea"
                cboVerkkopankkimuoto.Items.Add("Yrityksen Classic-verkkopankki")
                cboVerkkopankkimuoto.Items.Add("Yrityksen verkkopankki (Corporate Netbank)")
                cboVerkkopankkimuoto.Items.Add("Henkilöasiakkaan verkkopankki")
                cboVerkkopankkimuoto.Items.Add("Nordea Business")

            Case "BankNorwegian"
                cboVerkkopankkimuoto.Items.Add("luottokortti")

            Case "S-Pankki"
                cboVerkkopankkimuoto.Items.Add("Yritysten verkkopankki")
                cboVerkkopankkimuoto.Items.Add("Verkkopankki")

            Case "OP"
                cboVerkkopankkimuoto.Items.Add("Yrityksen OP-verkkopalvelu")
                cboVerkkopankkimuoto.Items.Add("OP-verkkopalvelu")
                cboVerkkopankkimuoto.Items.Add("Tulostettu asiakkaalla")

            Case "POP"
                cboVerkkopankkimuoto.Items.Add("Yritysverkkopalvelu")

            Case "Ålandsbanken"
                cboVerkkopankkimuoto.Items.Add("Internetkonttori")

            Case "XML-tiliote"
                cboVerkkopankkimuoto.Items.Add("camt.053")

            Case "Amex"
                cboVerkkopankkimuoto.Items.Add("Amex")

            Case "Eurocard"
                cboVerkkopankkimuoto.Items.Add("Eurocard")

            Case "Mastercard"
                cboVerkkopankkimuoto.Items.Add("Mastercard")
                ' Mastercard offers two formats; which one is chosen decides the format index that
                ' is later saved and restored.
                cboVerkkopankkimuoto.Items.Add("Nordea Business Card") 'Enterprise

            Case "PayPal"
                cboVerkkopankkimuoto.Items.Add("PayPal")


            Case "Finvoice"
                cboVerkkopankkimuoto.Items.Add("Finvoice")

            Case "Holvi"
                cboVerkkopankkimuoto.Items.Add("Holvi käyttötili")

            Case "TITO"
                cboVerkkopankkimuoto.Items.Add("TITO")

            Case "palkka.fi"
                cboVerkkopankkimuoto.Items.Add("palkka.fi")

            Case "Ropo"
                cboVerkkopankkimuoto.Items.Add("Ropo")
            Case "Ecom"
                cboVerkkopankkimuoto.Items.Add("Ecom")

            Case "Muu pääkirja"
                cboVerkkopankkimuoto.Items.Add("csv pääkirja")
            Case "Muu tiliote"
                cboVerkkopankkimuoto.Items.Add("muu tiliote")

            Case "Revolut"
                cboVerkkopankkimuoto.Items.Add("Revolut Business")
            Case "TransferWise"
                cboVerkkopankkimuoto.Items.Add("TransferWise")

            Case "Evelia"
                cboVerkkopankkimuoto.Items.Add("Ostolaskupäiväkirja")
                cboVerkkopankkimuoto.Items.Add("Myyntilaskupäiväkirja")

            Case "FloMembers"
                cboVerkkopankkimuoto.Items.Add("Ledger-summary")


        End Select

    End Sub

End Class
