Imports System.Reflection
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
                                                                End Sub, {Painike("Cancel")})
                               valmis.Set()
                               System.Windows.Forms.Application.Run()
                           End Sub)
        mSaie.SetApartmentState(ApartmentState.STA)
        mSaie.IsBackground = True
        mSaie.Start()
        valmis.WaitOne()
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

    Private Function Kaikki(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Kaikki(x)))
    End Function

End Module
