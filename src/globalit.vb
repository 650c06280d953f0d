' Holds program-wide state that the forms read and write: folder paths, mode flags and the current
' work phase. It also has a helper that opens the form for the current phase and one that maps the
' bracket characters of the 7-bit Nordic ASCII variant to Finnish and Swedish letters.
Imports System.Data.OleDb

Module Globalit                                'Voi olla useita
    Public gJuurenPolku As String       '= "C:\winyr\"  C: tilalle vaihdetaan eri aseman kirjain koodissa
    Public gSoftanPolku As String
    Public gFirmanPolku As String
    Public gYrityksenNimi As String
    Public gTilikaudenNimi As String
    Public gTilirungonNimi As String
    Public gAppPath As String                   'Sovelluksen asennushakemisto
    Public gDemoversio As Boolean
    Public gKampanja As Boolean
    Public gTyovaihe As String      'Mita tehdaan ja miksi
    Public gMaxTahtia As Integer


    Public gTpSarakkeita As Integer
    Public myDataSet As DataSet

    Public gTulkinnanTyyppi As String           'Tilirunko / Tilinavaus

    Public gScrollKorkeusVaaka As Single = 45

    Public gScrollLeveysPysty As Single = 2
    Public gMDIformiLatautumassa As Boolean = True
    Public gKaikkiPvktKaynnissa As Boolean = False


    ''' <summary>
    ''' Any phase other than verkkotiliote does nothing here. The child is attached to the default
    ''' frmMDI instance.
    ''' </summary>
    Public Sub KaynnistaTyovaihe()
        If gTyovaihe = "verkkotiliote" Then
            frmVerkkotiliote.MdiParent = frmMDI
            frmVerkkotiliote.Show()
        End If


    End Sub


    ''' <summary>
    ''' Each Replace runs over the whole string and yields letters that are not among the inputs, so
    ''' the order does not matter. For example, "p{iv{" becomes "päivä".
    ''' </summary>
    Function sepa_DosSkanditWiniksi(ByVal t As String) As String
        t = t.Replace("[", "Ä")
        t = t.Replace("{", "ä")
        t = t.Replace("]", "Å")
        t = t.Replace("}", "å")
        t = t.Replace("\", "Ö")
        t = t.Replace("|", "ö")
        Return t
    End Function

End Module
