Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports TapahtumatNetistaTaldaniaKirjanpitoon.My

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One running program for all tests: frmMDI is started on its own UI thread as the program starts
''' it, the key prompt is answered with Cancel, and every test body runs on that thread.
''' </summary>
Public Module Ohjelma

    Private mSaie As Thread
    Private mMdi As frmMDI
    ''' <summary>The texts of the dialogs that opened while frmMDI loaded.</summary>
    Public KaynnistyksenDialogit As List(Of String)

    Public ReadOnly Property Mdi As frmMDI
        Get
            Kaynnista()
            Return mMdi
        End Get
    End Property

    Private Sub Kaynnista()
        If mSaie IsNot Nothing Then Exit Sub
        Dim valmis As New ManualResetEvent(False)
        mSaie = New Thread(Sub()
                               KaynnistyksenDialogit = Vastaten(Sub()
                                                                    mMdi = MyProject.Forms.frmMDI
                                                                    mMdi.Show()
                                                                    ' As large as on a desktop: with no window manager to maximize it, the
                                                                    ' window stays so low that the result grid shows no row.
                                                                    mMdi.Size = New Drawing.Size(1600, 1100)
                                                                End Sub, {Painike("Cancel")})
                               valmis.Set()
                               System.Windows.Forms.Application.Run()
                           End Sub)
        mSaie.SetApartmentState(ApartmentState.STA)
        mSaie.IsBackground = True
        mSaie.Start()
        valmis.WaitOne()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() mMdi.Invoke(Sub() System.Windows.Forms.Application.ExitThread())
    End Sub

    ''' <summary>The statement view inside frmMDI, as its Load opened it.</summary>
    Public ReadOnly Property Nakyma As frmVerkkotiliote
        Get
            Return Mdi.MdiChildren.OfType(Of frmVerkkotiliote).Single
        End Get
    End Property

    ''' <summary>
    ''' Runs toimi on the UI thread. Each dialog that opens meanwhile is answered by the next of
    ''' vastaukset, and those past the answers are closed with Cancel. Returns the dialogs' texts.
    ''' </summary>
    Public Function Aja(toimi As Action, ParamArray vastaukset() As Action(Of Form)) As List(Of String)
        Dim tulos As List(Of String) = Nothing
        Mdi.Invoke(Sub() tulos = Vastaten(toimi, vastaukset))
        Return tulos
    End Function

    Private Function Vastaten(toimi As Action, vastaukset() As Action(Of Form)) As List(Of String)
        Dim tekstit As New List(Of String)
        Dim vanhat As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim ajastin As New System.Windows.Forms.Timer With {.Interval = 30}
        AddHandler ajastin.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                         If vanhat.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
                                         vanhat.Add(f)
                                         Dim kentta = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         tekstit.Add(If(kentta Is Nothing, f.Text, CStr(kentta.GetValue(f))))
                                         If tekstit.Count <= vastaukset.Length Then
                                             vastaukset(tekstit.Count - 1)(f)
                                         Else
                                             f.DialogResult = DialogResult.Cancel
                                         End If
                                     Next
                                 End Sub
        ajastin.Start()
        Try
            toimi()
        Finally
            ajastin.Stop()
            ajastin.Dispose()
        End Try
        Return tekstit
    End Function

    ''' <summary>Answers a dialog by clicking its button with this text.</summary>
    Public Function Painike(teksti As String) As Action(Of Form)
        Return Sub(f) Kaikki(f).OfType(Of Button).First(Function(b) b.Text = teksti).PerformClick()
    End Function

    ''' <summary>Answers a message box with this result.</summary>
    Public Function Tulos(vastaus As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = vastaus
    End Function

    ''' <summary>Types text into an input box and clicks OK.</summary>
    Public Function Syota(teksti As String) As Action(Of Form)
        Return Sub(f)
                   Kaikki(f).OfType(Of TextBox).First.Text = teksti
                   Painike("OK")(f)
               End Sub
    End Function

    ''' <summary>Answers a file dialog with this path, as typed into its name box.</summary>
    Public Function Tiedosto(polku As String) As Action(Of Form)
        Return Sub(f)
                   Dim dialogi = f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                   Dim t = GetType(FileDialog)
                   CType(t.GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogi), ComboBox).Text = polku
                   CType(t.GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogi), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Puts the statement view back to its designer defaults for the controls that the tests use,
    ''' with txtTili 1910, txtTosno 100 and txtVuosi 2020, an empty grid, an empty rules table saved
    ''' to a file of its own and nothing unsaved, so that no save dialog interrupts an interpret.
    ''' The current cell is let go before the grid is cleared: Mono's grid keeps its row otherwise.
    ''' </summary>
    Public Sub Alusta(v As frmVerkkotiliote)
        For Each t In {v.txtLahdeAineisto, v.txtLaji, v.txtKustP, v.txtLsno, v.txtViitteenLopusta, v.txtViitteenMerkista,
                       v.txtViitteenMerkkia, v.txtPakkopaivays, v.txtOletusdebet, v.txtOletuskredit, v.txtMyyntisaamistili,
                       v.txtOstovelkatili, v.txtEtsi}
            t.Text = ""
        Next
        v.txtTili.Text = "1910" : v.txtTosno.Text = "100" : v.txtVuosi.Text = "2020"
        For Each o In {v.optEiMuunneta, v.optLsnoAina, v.optPKVVVV, v.optKaikkiTapahtumat}
            o.Checked = True
        Next
        v.chkTosnoJuokseva.Checked = True : v.chkKysyEnnenKorvausta.Checked = True
        v.chkMuunnaAakkoset.Checked = False : v.chkTaukoTulkinnassa.Checked = False
        v.chkAvaaTallennettuTulkintatulosMuistiossa.Checked = False
        v.grd.CurrentCell = Nothing
        v.grd.Rows.Clear()
        Saannot(v)
        v.lblVastatilitiedosto.Text = gJuurenPolku & "testit.vas"
        v.lblTiedostonimi.Text = "(avatun tiedoston nimi)"
        gTulkinnanTyyppi = ""
    End Sub

    ''' <summary>
    ''' Fills the counter-account rules table with "key=account" rules, marked saved, and binds the
    ''' grid to it again as Load does: Mono's grid keeps stale rows after the table is cleared.
    ''' </summary>
    Public Sub Saannot(v As frmVerkkotiliote, ParamArray saannot() As String)
        Dim taulu = CType(v.grdVastatilit.DataSource, DataView).Table
        taulu.Clear()
        For Each s In saannot
            taulu.Rows.Add(s.Split("="c))
        Next
        v.grdVastatilit.DataSource = Nothing
        v.grdVastatilit.DataSource = taulu.DefaultView
        GetType(frmVerkkotiliote).GetField("mTartteeTallentaaVastatilit", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(v, False)
    End Sub

    ''' <summary>Chooses the bank, format and copy method as a user picks them from the lists.</summary>
    Public Sub Valitse(v As frmVerkkotiliote, pankki As String, muoto As String, tapa As String)
        For Each pari In {(v.cboPankki, pankki), (v.cboVerkkopankkimuoto, muoto), (v.cboKopiointitapa, tapa)}
            Dim i = pari.Item1.Items.IndexOf(pari.Item2)
            Assert.True(i >= 0, pari.Item2 & " puuttuu listasta")
            pari.Item1.SelectedIndex = i
        Next
    End Sub

    ''' <summary>
    ''' Interprets teksti with the chosen rule from the defaults of Alusta; asetukset are
    ''' "control=value" pairs set before the click ("opt...=" checks an option, "chk...=False" clears).
    ''' </summary>
    Public Sub Tulkitse(v As frmVerkkotiliote, pankki As String, muoto As String, tapa As String, teksti As String,
                        ParamArray asetukset() As String)
        Alusta(v)
        Valitse(v, pankki, muoto, tapa)
        For Each a In asetukset
            Dim osat = a.Split({"="c}, 2)
            Dim c = v.Controls.Find(osat(0), True).Single
            If TypeOf c Is RadioButton Then
                CType(c, RadioButton).Checked = True
            ElseIf TypeOf c Is CheckBox Then
                CType(c, CheckBox).Checked = CBool(osat(1))
            Else
                c.Text = osat(1)
            End If
        Next
        v.txtLahdeAineisto.Text = teksti
        v.cmdTulkitse.PerformClick()
    End Sub

    ''' <summary>Clicks the statement view's button of this name.</summary>
    Public Sub Napsauta(nimi As String)
        CType(Nakyma.Controls.Find(nimi, True).Single, Button).PerformClick()
    End Sub

    ''' <summary>The grid's rows as "Pvm|Selite1|Selite2|Debet|Kredit|Summa", or the columns asked for.</summary>
    Public Function Rivit(v As frmVerkkotiliote, ParamArray sarakkeet() As Integer) As String()
        If sarakkeet.Length = 0 Then sarakkeet = {1, 5, 6, 7, 8, 9}
        Return v.grd.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
            Select(Function(r) String.Join("|", sarakkeet.Select(Function(c) CStr(r.Cells(c).Value)))).ToArray
    End Function

    ''' <summary>The full path of a file under the tests' data folder.</summary>
    Public Function Data(nimi As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", nimi)
    End Function

    ''' <summary>
    ''' The interpreter test: the data file syote is interpreted with the rule, with asetukset as
    ''' space-separated "control=value" pairs ("@" stands for the file's path), and the rows must be
    ''' odotetut, with no dialog on the way.
    ''' </summary>
    Public Sub TarkistaTulkinta(pankki As String, muoto As String, tapa As String, syote As String, asetukset As String, odotetut() As String)
        Dim polku = Data(syote)
        Dim tulos As String() = Nothing
        Dim dialogit = Aja(Sub()
                               Tulkitse(Nakyma, pankki, muoto, tapa, IO.File.ReadAllText(polku),
                                        asetukset.Replace("@", polku).Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
                               tulos = Rivit(Nakyma)
                           End Sub)
        Assert.Empty(dialogit)
        Assert.Equal(odotetut, tulos)
    End Sub

    ''' <summary>
    ''' OP "tilitapahtumat csv" text from "pvm;nimi;viite;summa" rows, under its header line. The
    ''' interpreter gives the rows back from the last to the first.
    ''' </summary>
    Public Function OpTapahtumat(ParamArray rivit() As String) As String
        Return """Kirjauspäivä"";""Saaja/Maksaja"";""Tilinumero"";""Viite"";""Määrä EUR""" & vbCrLf &
            String.Concat(rivit.Select(Function(r) r.Split(";"c)).Select(Function(k) String.Format("""{0}"";""{1}"";""FI00"";""{2}"";""{3}""", k(0), k(1), k(2).PadLeft(20, "0"c), k(3)) & vbCrLf))
    End Function

    ''' <summary>Interprets OP "tilitapahtumat csv" rows as OpTapahtumat writes them.</summary>
    Public Sub TulkitseOp(v As frmVerkkotiliote, rivit() As String, ParamArray asetukset() As String)
        Tulkitse(v, "OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat csv", OpTapahtumat(rivit), asetukset)
    End Sub

    <DllImport("libc")> Private Function dup(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function dup2(fd As Integer, fd2 As Integer) As Integer
    End Function

    ''' <summary>
    ''' Runs toimi as Aja does, with the standard output that the programs it starts inherit going to
    ''' a file, and returns what they print there within five seconds.
    ''' </summary>
    Public Function Tuloste(toimi As Action, ParamArray vastaukset() As Action(Of Form)) As String
        Dim polku = IO.Path.GetTempFileName()
        Dim vanha = dup(1)
        Using tiedosto = IO.File.Open(polku, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite)
            dup2(CInt(tiedosto.SafeFileHandle.DangerousGetHandle()), 1)
            Try
                Aja(toimi, vastaukset)
                For i = 1 To 50
                    If New IO.FileInfo(polku).Length > 0 Then Exit For
                    Thread.Sleep(100)
                Next
                Thread.Sleep(200)
            Finally
                dup2(vanha, 1)
            End Try
        End Using
        Return IO.File.ReadAllText(polku)
    End Function

    Private Function Kaikki(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Kaikki(x)))
    End Function

End Module
