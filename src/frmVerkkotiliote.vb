' Holds the form's state (two pairs of empty data sets and tables, a filename, and flags) and
' builds its designer controls when the form is created.
Option Explicit On

Imports System.Data
Imports TapahtumatNetistaTaldaniaKirjanpitoon.Asetukset
Imports TapahtumatNetistaTaldaniaKirjanpitoon.Status
Imports TapahtumatNetistaTaldaniaKirjanpitoon.TiedostojenTrimmays

Partial Public Class frmVerkkotiliote

    Private dsVastatilit As New System.Data.DataSet("dsVastatilit")
    Private dtVastatilit As New System.Data.DataTable("dtVastatilit")

    Private dsViimeisimmatVastatilitiedostot As New System.Data.DataSet("dsViimeisimmatVastatilitiedostot")
    Private dtViimeisimmatVastatilitiedostot As New System.Data.DataTable("dtViimeisimmatVastatilitiedostot")

    Private filename As String = "" '(Tiedostonimi)

    ''' <summary>
    ''' Boolean fields start as False, so nothing counts as pending until other code sets them.
    ''' </summary>
    Dim mTartteeTallentaaVastatilit As Boolean

    Dim mEtsitaanSopivaaTulkintaohjetta As Boolean

    Dim mTulkintaTulos As String 'Kun etsitään, missä ryhmässä TITO tehtiin

    Dim mTulkitaankoTITO As String 'Otetaan mukaan lisättävään listariviin

    ''' <summary>
    ''' InitializeComponent runs first so the designer's controls exist before the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
