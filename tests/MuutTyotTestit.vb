''' <summary>The demo's purchase note, remote support and the "testi" button.</summary>
Public Class MuutTyotTestit

    ''' <summary>
    ''' Demo mode comes from the key prompt cancelled at startup. The button must be visible then,
    ''' and its single message is checked only at both ends of its text.
    ''' </summary>
    <Fact>
    Public Sub DemoNayttaaOstoohjeen()
        Dim nakyvissa = False
        Dim dialogit = Aja(Sub()
                               nakyvissa = Nakyma.cmdSyotaKayttoonottovain.Visible
                               Nakyma.cmdSyotaKayttoonottovain.PerformClick()
                           End Sub)
        Assert.True(nakyvissa)
        Assert.Single(dialogit)
        Assert.StartsWith("Näin muunnat demoversion täysversioksi:", dialogit(0))
        Assert.EndsWith("Saat käyttöönottoavaimen, jonka voit syöttää ohjelman uudelleenkäynnistyksen yhteydessä.", dialogit(0))
    End Sub

    ''' <summary>"etäAsteri" starts the remote-support client found on PATH: the stand-in in stubs/.</summary>
    <Fact>
    Public Sub EtatukiKaynnistyy()
        Assert.Equal("Etätuki: tukiistuntoa pyydetty." & vbLf, Tuloste(Sub() Nakyma.cmdEtaTaldania.PerformClick()))
    End Sub

    <Fact>
    Public Sub EtatukiPuuttuu()
        ' PATH is process-wide. The Finally block restores it so later tests find the client stub
        ' again, and disabled test parallelization keeps other tests from seeing the change.
        Dim polku = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", "/nonexistent")
        Try
            Dim dialogit = Aja(Sub() Nakyma.cmdEtaTaldania.PerformClick())
            Assert.Single(dialogit)
            Assert.StartsWith("Etätukiohjelmaa etatukiasiakas ei voitu käynnistää.", dialogit(0))
        Finally
            Environment.SetEnvironmentVariable("PATH", polku)
        End Try
    End Sub

    <Fact>
    Public Sub TestiNayttaaPakkopaivayksenMerkit3_7()
        Dim dialogit = Aja(Sub()
                               Alusta(Nakyma)
                               Nakyma.txtPakkopaivays.Text = "12.03.2020"
                               Nakyma.Button2.PerformClick()
                           End Sub)
        ' The button shows the five characters that start at the third, so "12.03.2020" gives
        ' ".03.2".
        Assert.Equal({".03.2"}, dialogit)
    End Sub

End Class
