<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtLahdeAineisto As System.Windows.Forms.TextBox
    Friend WithEvents grd As System.Windows.Forms.DataGridView
    Friend WithEvents cmdLeikepoydalle As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboKopiointitapa As System.Windows.Forms.ComboBox
    Friend WithEvents cboVerkkopankkimuoto As System.Windows.Forms.ComboBox
    Friend WithEvents cboPankki As System.Windows.Forms.ComboBox
    Friend WithEvents cmdTulkitse As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTosno As System.Windows.Forms.TextBox
    Friend WithEvents txtLaji As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtKustP As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTili As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optIsotAlkukirjaimet As System.Windows.Forms.RadioButton
    Friend WithEvents optPieniksi As System.Windows.Forms.RadioButton
    Friend WithEvents optIsoiksi As System.Windows.Forms.RadioButton
    Friend WithEvents optEiMuunneta As System.Windows.Forms.RadioButton
    Friend WithEvents cmdVastatilitAvaa As System.Windows.Forms.Button
    Friend WithEvents cmdVastatilitTallenna As System.Windows.Forms.Button
    Friend WithEvents grdVastatilit As System.Windows.Forms.DataGridView
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtViitteenLopusta As System.Windows.Forms.TextBox
    Friend WithEvents txtLsno As System.Windows.Forms.TextBox
    Friend WithEvents optViitteenLopusta As System.Windows.Forms.RadioButton
    Friend WithEvents optViiteIlmanTarkistetta As System.Windows.Forms.RadioButton
    Friend WithEvents optLsnoViiteSellaisenaan As System.Windows.Forms.RadioButton
    Friend WithEvents optLsnoAina As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtViitteenMerkkia As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtViitteenMerkista As System.Windows.Forms.TextBox
    Friend WithEvents optViiteMerkistaMerkkia As System.Windows.Forms.RadioButton
    Friend WithEvents cmdTyhjenna As System.Windows.Forms.Button
    Friend WithEvents cmdLiita As System.Windows.Forms.Button
    Friend WithEvents txtVuosi As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents chkTosnoJuokseva As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAvaaAlkuperainen As System.Windows.Forms.Button
    Friend WithEvents lblTiedostonimi As System.Windows.Forms.Label
    Friend WithEvents lblVastatilitiedosto As System.Windows.Forms.Label
    Friend WithEvents cmdTallenna As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmdTallennaValinnat As System.Windows.Forms.Button
    Friend WithEvents cmdLueValinnat As System.Windows.Forms.Button
    Friend WithEvents chkMuunnaAakkoset As System.Windows.Forms.CheckBox
    Friend WithEvents grdViimeisimmatVastatilitiedostot As System.Windows.Forms.DataGridView
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmdAvaaViimeisimmista As System.Windows.Forms.Button
    Friend WithEvents cmdUusi As System.Windows.Forms.Button
    Friend WithEvents cmdKTL As System.Windows.Forms.Button
    Friend WithEvents cmdEtsiTulkintaohje As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents optPPKKVV As System.Windows.Forms.RadioButton
    Friend WithEvents optPKVV As System.Windows.Forms.RadioButton
    Friend WithEvents optPPKKVVVV As System.Windows.Forms.RadioButton
    Friend WithEvents optPKVVVV As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents optKaikkiTapahtumat As System.Windows.Forms.RadioButton
    Friend WithEvents optVainOtot As System.Windows.Forms.RadioButton
    Friend WithEvents optVainPanot As System.Windows.Forms.RadioButton
    Friend WithEvents cmdSyotaKayttoonottovain As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtPakkopaivays As System.Windows.Forms.TextBox
    Friend WithEvents cmdEtsiSeuraavaSopivaTulkintaohje As System.Windows.Forms.Button
    Friend WithEvents lblPanotYht As System.Windows.Forms.Label
    Friend WithEvents lblOtotYht As System.Windows.Forms.Label
    Friend WithEvents cmdTyhjennaSelite2 As System.Windows.Forms.Button
    Friend WithEvents cmdKaannaSelite1Selite2 As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtOletusdebet As System.Windows.Forms.TextBox
    Friend WithEvents txtOletuskredit As System.Windows.Forms.TextBox
    Friend WithEvents txtMyyntisaamistili As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmdEtaTaldania As System.Windows.Forms.Button
    Friend WithEvents cmdLisaaTyhjaRiviValiin As System.Windows.Forms.Button
    Friend WithEvents chkTaukoTulkinnassa As System.Windows.Forms.CheckBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtOstovelkatili As System.Windows.Forms.TextBox
    Friend WithEvents cmdSiirraLsnoTosno As System.Windows.Forms.Button
    Friend WithEvents lblRivejaKpl As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents cmdSiirraSelite2Lsno As System.Windows.Forms.Button
    Friend WithEvents lblEtsi As System.Windows.Forms.Label
    Friend WithEvents txtEtsi As System.Windows.Forms.TextBox
    Friend WithEvents cmdEtsi As System.Windows.Forms.Button
    Friend WithEvents cmdEtsiEd As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdTallennaTulkinta As System.Windows.Forms.Button
    Friend WithEvents cmdLueTulkinta As System.Windows.Forms.Button
    Friend WithEvents cmdTallennaTulkintaNimella As System.Windows.Forms.Button
    Friend WithEvents chkKysyEnnenKorvausta As System.Windows.Forms.CheckBox
    Friend WithEvents chkAvaaTallennettuTulkintatulosMuistiossa As System.Windows.Forms.CheckBox

End Class
