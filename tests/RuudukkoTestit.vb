''' <summary>The grid tools and the search in the grid, on three interpreted OP rows (C, B, A).</summary>
Public Class RuudukkoTestit

    Private Shared Sub Tulkitse3()
        TulkitseOp(Nakyma, {"05.03.2020;A OY;111;+1,00", "06.03.2020;B OY;222;+2,00", "07.03.2020;C OY;333;-3,00"}, "optLsnoViiteSellaisenaan=")
    End Sub

    ''' <summary>Each tool asks first; rows as "Tosno|Pvm|Lsno|Selite1|Selite2".</summary>
    <Theory>
    <InlineData("cmdTyhjennaSelite2", "100|7.3.2020||C OY|", "101|6.3.2020|222|B OY|", "102|5.3.2020|111|A OY|")>
    <InlineData("cmdKaannaSelite1Selite2", "100|7.3.2020||333|C OY", "101|6.3.2020|222|222|B OY", "102|5.3.2020|111|111|A OY")>
    <InlineData("cmdSiirraLsnoTosno", "|7.3.2020||C OY|333", "222|6.3.2020||B OY|222", "111|5.3.2020||A OY|111")>
    <InlineData("cmdSiirraSelite2Lsno", "100|7.3.2020|333|C OY|", "101|6.3.2020|222|B OY|", "102|5.3.2020|111|A OY|")>
    Public Sub Tyokalu(painike As String, ParamArray odotetut() As String)
        Dim r As String() = Nothing
        Dim dialogit = Aja(Sub()
                               Tulkitse3()
                               Napsauta(painike)
                               r = Rivit(Nakyma, 0, 1, 4, 5, 6)
                           End Sub, Tulos(DialogResult.Yes))
        Assert.Single(dialogit)
        Assert.Equal(odotetut, r)
    End Sub

    <Fact>
    Public Sub TyokaluKieltavallaVastauksella()
        Dim ennen As String() = Nothing, jalkeen As String() = Nothing
        Aja(Sub()
                Tulkitse3()
                ennen = Rivit(Nakyma, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9)
                Nakyma.cmdKaannaSelite1Selite2.PerformClick()
                jalkeen = Rivit(Nakyma, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9)
            End Sub, Tulos(DialogResult.No))
        Assert.Equal(ennen, jalkeen)
    End Sub

    ''' <summary>An empty row goes before the current row and takes the voucher number and date of the row above it.</summary>
    <Fact>
    Public Sub LisaaTyhjaRiviValiin()
        Dim r As String() = Nothing
        Assert.Empty(Aja(Sub()
                             Tulkitse3()
                             Nakyma.grd.CurrentCell = Nakyma.grd(5, 2)
                             Nakyma.cmdLisaaTyhjaRiviValiin.PerformClick()
                             r = Rivit(Nakyma, 0, 1, 5)
                         End Sub))
        Assert.Equal({"100|7.3.2020|C OY", "101|6.3.2020|B OY", "101|6.3.2020|", "102|5.3.2020|A OY"}, r)
    End Sub

    ''' <summary>Search forward and backward from the current cell, wrapping round the grid; "Selite1" cells hold the names.</summary>
    <Theory>
    <InlineData("cmdEtsi", 1, "b oy", 1)>
    <InlineData("cmdEtsi", 1, "c oy", 0)>
    <InlineData("cmdEtsiEd", 1, "a oy", 2)>
    <InlineData("cmdEtsiEd", 1, "b oy", 1)>
    Public Sub Etsi(painike As String, alkurivi As Integer, haku As String, odotettuRivi As Integer)
        Dim solu = ""
        Assert.Empty(Aja(Sub()
                             Tulkitse3()
                             Nakyma.grd.CurrentCell = Nakyma.grd(0, alkurivi)
                             Nakyma.txtEtsi.Text = haku
                             Napsauta(painike)
                             solu = Nakyma.grd.CurrentCell.ColumnIndex & "," & Nakyma.grd.CurrentCell.RowIndex
                         End Sub))
        Assert.Equal("5," & odotettuRivi, solu)
    End Sub

End Class
