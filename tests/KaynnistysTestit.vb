''' <summary>
''' Starting the program with the key prompt cancelled shows one startup dialog, turns on demo mode
''' and opens the visible statement view inside frmMDI.
''' </summary>
Public Class KaynnistysTestit

    <Fact>
    Public Sub Kaynnistys_PeruutettuAvainAvaaTilioteNakymanDemona()
        Dim mdi = Ohjelma.Mdi
        Assert.Equal({"Tapahtumat netistä Taldania Kirjanpitoon 15.12.2020"}, KaynnistyksenDialogit)
        Aja(Sub()
                Assert.True(gDemoversio)
                Dim nakyma = Ohjelma.Nakyma
                Assert.Same(mdi, nakyma.MdiParent)
                Assert.True(nakyma.Visible)
                Assert.StartsWith("Demoversio - ", nakyma.Text)
            End Sub)
    End Sub

End Class
