''' <summary>
''' Choices: a .pan file saved and read, the form state kept in verkkote.oma from one start to the
''' next, and the quit from the menu that saves it first.
''' </summary>
Public Class ValinnatTestit

    Private Shared Function Tila(v As frmVerkkotiliote) As String
        Return String.Join("|", v.txtTili.Text, v.cboPankki.Text, v.cboVerkkopankkimuoto.Text, v.cboKopiointitapa.Text, v.optPPKKVVVV.Checked)
    End Function

    <Fact>
    Public Sub TallennaJaLueValinnat()
        Dim polku = IO.Path.Combine(IO.Path.GetTempPath(), "valinnat.pan")
        IO.File.Delete(polku)
        Dim luettu = ""
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Valitse(Nakyma, "OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat csv")
                               Nakyma.txtTili.Text = "1999"
                               Nakyma.optPPKKVVVV.Checked = True
                               Nakyma.cmdTallennaValinnat.PerformClick()
                               Alusta(Nakyma)
                               Valitse(Nakyma, "Aktia", "Verkkopankki", "tilitapahtumat maalaamalla")
                               Nakyma.cmdLueValinnat.PerformClick()
                               luettu = Tila(Nakyma)
                           End Sub, Tiedosto(polku), Tiedosto(polku))
        Assert.Equal(2, dialogit.Count)
        Assert.Equal("1999|OP|Yrityksen OP-verkkopalvelu|tilitapahtumat csv|True", luettu)
    End Sub

    ''' <summary>Interpreting saves the form state, and the statement view reads it back when it next opens.</summary>
    <Fact>
    Public Sub TilaSailyySeuraavaanKaynnistykseen()
        Dim palautettu = ""
        Aja(Sub()
                TulkitseOp(Nakyma, {"05.03.2020;ASIAKAS OY;;+10,00"}, "txtTili=1999", "optPPKKVVVV=")
                Nakyma.Close()
                KaynnistaTyovaihe()
                palautettu = Tila(Nakyma)
            End Sub)
        Assert.Equal("1999|OP|Yrityksen OP-verkkopalvelu|tilitapahtumat csv|True", palautettu)
    End Sub

    Private Shared Function Xdotool(komento As String) As String
        Using p = Process.Start(New ProcessStartInfo("timeout", "30 xdotool " & komento) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim tulos = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return tulos.Trim
        End Using
    End Function

    ''' <summary>
    ''' Tiedosto > Lopeta ends the process with End, so the program is started on its own here and
    ''' used as a user would: Cancel at the key prompt, then the menu.
    ''' </summary>
    <Fact>
    Public Sub LopetusTallentaaTilan()
        Dim oma = IO.Path.Combine(IO.Path.GetPathRoot(Environment.CurrentDirectory), "winyr", "verkkote.oma")
        If IO.File.Exists(oma) Then IO.File.Delete(oma)
        Dim ohjelma = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TapahtumatNetistaTaldaniaKirjanp.exe")
        Using p = Process.Start(New ProcessStartInfo("mono", """" & ohjelma & """") With {.UseShellExecute = False})
            Try
                Dim peru = Xdotool("search --sync --onlyvisible --name ""^Cancel$""").Split(CChar(vbLf)).First
                Xdotool("mousemove --window " & peru & " 5 5 click 1")
                Dim valikko = Xdotool("search --sync --onlyvisible --name ""^MenuStrip1$""").Split(CChar(vbLf)).Last
                Threading.Thread.Sleep(1000)
                Xdotool("mousemove --window " & valikko & " 70 12 click 1")
                Threading.Thread.Sleep(500)
                Xdotool("key Down Return")
                Assert.True(p.WaitForExit(30000))
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
            Assert.Equal(0, p.ExitCode)
        End Using
        Assert.Contains("txtTili = ", IO.File.ReadAllText(oma))
    End Sub

    ''' <summary>
    ''' The view opens with a state saved when the bank was chosen but the format was not, while
    ''' a copy method still was: the copy-method list is then empty and nothing is chosen in it,
    ''' and the rest of the opening, such as reading the saved rules file, still happens.
    ''' </summary>
    <Fact>
    Public Sub TilaIlmanMuotoaAukeaa()
        Dim oma = ""
        Dim saannot = IO.Path.Combine(IO.Path.GetTempPath(), "tila.vas")
        IO.File.WriteAllText(saannot, "<dsVastatilit><dtVastatilit><SelitteenOsa>VUOKRA</SelitteenOsa><Vastatili>3100</Vastatili></dtVastatilit></dsVastatilit>")
        Dim palautettu = ""
        Dim luetut As String() = Nothing
        Try
            Dim dialogit = Aja(Sub()
                                   Nakyma.Close()
                                   oma = gSoftanPolku & "verkkote.oma"
                                   IO.File.WriteAllLines(oma, {"txtTili = 1999", "lblVastatilitiedosto = " & saannot,
                                                               "cboKopiointitapa = 0", "cboVerkkopankkimuoto = -1", "cboPankki = 3"})
                                   KaynnistaTyovaihe()
                                   palautettu = Tila(Nakyma)
                                   luetut = CType(Nakyma.grdVastatilit.DataSource, DataView).Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & "=" & CStr(r(1))).ToArray
                               End Sub)
            Assert.Empty(dialogit)
        Finally
            If oma <> "" Then IO.File.Delete(oma)
        End Try
        Assert.Equal("1999|Nordea|||False", palautettu)
        Assert.Equal({"VUOKRA=3100"}, luetut)
    End Sub

End Class
