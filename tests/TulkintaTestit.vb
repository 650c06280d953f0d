''' <summary>
''' "Päivitä tulkintatulos" and the rules that follow the interpreter, through OP "tilitapahtumat
''' csv" (rows from the last to the first) unless a rule needs another interpreter.
''' </summary>
Public Class TulkintaTestit

    ''' <summary>
    ''' Two OP csv rows, each as date;Selite1;reference;signed amount. One is a 1234,50 deposit with
    ''' reference 1234567 and the other a 40,00 withdrawal with no reference.
    ''' </summary>
    Private Shared ReadOnly Tapahtumat As String() = {"05.03.2020;ASIAKAS OY;1234567;+1234,50", "09.03.2020;PAPERIKAUPPA OY;;-40,00"}

    ''' <summary>Interprets OP rows with asetukset; returns the columns asked for, with no dialog on the way.</summary>
    Private Shared Function Tulos(opRivit() As String, sarakkeet() As Integer, ParamArray asetukset() As String) As String()
        ' Assigned inside the lambda, because Aja runs it and hands back only the dialog texts.
        Dim r As String() = Nothing
        ' Aja returns the texts of the dialogs shown while the lambda ran, as
        ' IlmanPankkiaPyytaaValitsemaan shows, so any message fails Assert.Empty.
        Assert.Empty(Aja(Sub()
                             ' Each setting is a name=value string, and an option button is given
                             ' as its name with an empty value, as in VainOtotTaiPanot.
                             TulkitseOp(Nakyma, opRivit, asetukset)
                             r = Rivit(Nakyma, sarakkeet)
                         End Sub))
        Return r
    End Function

    <Fact>
    Public Sub IlmanPankkiaPyytaaValitsemaan()
        Dim ennen As String() = Nothing, jalkeen As String() = Nothing
        Dim dialogit = Aja(Sub()
                               TulkitseOp(Nakyma, Tapahtumat)
                               ennen = Rivit(Nakyma)
                               ' Clearing the bank choice and interpreting again must stop at the
                               ' Valitse pankki message and leave the two rows of the first run as
                               ' they were.
                               Nakyma.cboPankki.SelectedIndex = -1
                               Nakyma.cmdTulkitse.PerformClick()
                               jalkeen = Rivit(Nakyma)
                           End Sub)
        Assert.Equal({"Valitse pankki"}, dialogit)
        Assert.Equal(2, ennen.Length)
        Assert.Equal(ennen, jalkeen)
    End Sub

    <Fact>
    Public Sub Pakkopaivays()
        ' The forced date replaces both 5.3.2020 and 9.3.2020 in column 1.
        Assert.Equal({"1.2.2020", "1.2.2020"}, Tulos(Tapahtumat, {1}, "txtPakkopaivays=1.2.2020"))
    End Sub

    <Theory>
    <InlineData("optVainOtot", "9.3.2020|PAPERIKAUPPA OY||????|1910|40,00")>
    <InlineData("optVainPanot", "5.3.2020|ASIAKAS OY|1234567|1910|????|1234,50")>
    Public Sub VainOtotTaiPanot(valinta As String, odotettu As String)
        ' Columns 1 and 5 to 9 form the six-field row string. Keeping only withdrawals leaves the
        ' 9.3 row with 1910 as kredit, and keeping only deposits leaves the 5.3 row with 1910 as
        ' debet.
        Assert.Equal({odotettu}, Tulos(Tapahtumat, {1, 5, 6, 7, 8, 9}, valinta & "="))
    End Sub

    <Fact>
    Public Sub SeitsenbittisetMerkitSkandeiksi()
        ' Seven-bit letters in Selite1 map | to ö, { to ä, [ to Ä, ] to Å, \ to Ö, } to å, ^ to Ü
        ' and ~ to ü.
        Assert.Equal({"Pöytä Äkäs Åbo Üb ü Öå"}, Tulos({"05.03.2020;P|yt{ [k{s ]bo ^b ~ \};;+1,00"}, {5}))
    End Sub

    <Theory>
    <InlineData("optEiMuunneta", "kone  OY KOTI-oy")>
    <InlineData("optIsoiksi", "KONE  OY KOTI-OY")>
    <InlineData("optPieniksi", "kone  oy koti-oy")>
    <InlineData("optIsotAlkukirjaimet", "Kone  Oy Koti-oy")>
    Public Sub Kirjainkoko(valinta As String, odotettu As String)
        ' The double space survives every option, and a capital starts only after a space: OY
        ' becomes Oy, but KOTI-oy becomes Koti-oy.
        Assert.Equal({odotettu}, Tulos({"05.03.2020;kone  OY KOTI-oy;;+1,00"}, {5}, valinta & "="))
    End Sub

    ''' <summary>Lsno from the reference 1234567 of a deposit; the withdrawal keeps txtLsno.</summary>
    <Theory>
    <InlineData("optLsnoAina", "L", "L")>
    <InlineData("optLsnoViiteSellaisenaan", "L", "1234567")>
    <InlineData("optViiteIlmanTarkistetta", "L", "123456")>
    <InlineData("optViitteenLopusta", "L", "456")>
    <InlineData("optViiteMerkistaMerkkia", "L", "234")>
    Public Sub LsnoViitteesta(valinta As String, otto As String, pano As String)
        ' The withdrawal comes first and shows L in every case. For the deposit, dropping the last
        ' digit of 1234567 gives 123456, whose last three digits give 456, and characters 2 to 4
        ' give 234.
        Assert.Equal({otto, pano}, Tulos(Tapahtumat, {4}, valinta & "=", "txtLsno=L", "txtViitteenLopusta=3",
                                         "txtViitteenMerkista=2", "txtViitteenMerkkia=3"))
    End Sub

    ''' <summary>
    ''' Counter accounts: an exact Selite1 rule, a rule contained in Selite1, one contained in
    ''' Selite2, the receivables account for a deposit with an Lsno, and the defaults last.
    ''' </summary>
    <Fact>
    Public Sub Vastatilit()
        Dim r As String() = Nothing
        Assert.Empty(Aja(Sub()
                             Alusta(Nakyma)
                             ' Each rule is text=account. Here vuokra matches VUOKRA despite the
                             ' case, SÄHKÖ matches inside the longer SÄHKÖ OY HELSINKI, and 5672
                             ' matches the reference in Selite2.
                             Saannot(Nakyma, "vuokra=3100", "SÄHKÖ=4400", "5672=3200")
                             Valitse(Nakyma, "OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat csv")
                             Nakyma.txtLahdeAineisto.Text = OpTapahtumat("01.03.2020;VUOKRA;;+500,00", "02.03.2020;SÄHKÖ OY HELSINKI;;-80,00",
                                                                         "03.03.2020;KAUPPA;5672;-15,00", "04.03.2020;ASIAKAS OY;12344;+125,50",
                                                                         "05.03.2020;TUNTEMATON;;+1,00", "06.03.2020;TUNTEMATON;;-2,00")
                             ' Gives ASIAKAS OY the Lsno 12344 from its reference, and its deposit
                             ' goes to 1700. The TUNTEMATON deposit, which has no reference, falls
                             ' to 3999.
                             Nakyma.optLsnoViiteSellaisenaan.Checked = True
                             Nakyma.txtMyyntisaamistili.Text = "1700"
                             Nakyma.txtOletusdebet.Text = "4999"
                             Nakyma.txtOletuskredit.Text = "3999"
                             Nakyma.cmdTulkitse.PerformClick()
                             r = Rivit(Nakyma, 5, 7, 8)
                         End Sub))
        ' The last input row comes first. A withdrawal's counter account is its debet and a
        ' deposit's is its kredit, with 1910 on the other side.
        Assert.Equal({"TUNTEMATON|4999|1910", "TUNTEMATON|1910|3999", "ASIAKAS OY|1910|1700", "KAUPPA|3200|1910",
                      "SÄHKÖ OY HELSINKI|4400|1910", "VUOKRA|1910|3100"}, r)
    End Sub

    <Theory>
    <InlineData("optPPKKVVVV", "05.03.2020")>
    <InlineData("optPKVVVV", "5.3.2020")>
    <InlineData("optPKVV", "5.3.20")>
    <InlineData("optPPKKVV", "05.03.20")>
    Public Sub PaivamaaranMuoto(valinta As String, odotettu As String)
        ' Only the zero padding and the year width differ: day 5 and month 3 keep or drop their
        ' leading zero, and 2020 shortens to 20.
        Assert.Equal({odotettu}, Tulos({"05.03.2020;ASIAKAS OY;;+1,00"}, {1}, valinta & "="))
    End Sub

    ''' <summary>Running voucher numbers from txtTosno 100, by the bank's grouping.</summary>
    <Theory>
    <InlineData("Amex", "Amex", "korttitapahtumat csv", "tulkinnat/kortit/amex_csv.txt", "100 101")>
    <InlineData("TITO", "TITO", "TITO", "tyot/tito.txt", "100 100 100 101")>
    <InlineData("Revolut", "Revolut Business", "Transaction Statement (Fee omalle rivilleen)", "tulkinnat/muut/revolut_transaction_statement.txt", "100 100 100 101")>
    <InlineData("Muu pääkirja", "csv pääkirja", "csv pääkirja 1", "tyot/paakirja.txt", "100 100 101")>
    Public Sub JuoksevatTositenumerot(pankki As String, muoto As String, tapa As String, syote As String, odotetut As String)
        Dim r As String() = Nothing
        Assert.Empty(Aja(Sub()
                             Tulkitse(Nakyma, pankki, muoto, tapa, IO.File.ReadAllText(Data(syote)))
                             r = Rivit(Nakyma, 0, 7, 8)
                         End Sub))
        ' Only the first field, the voucher number, is compared, one per row in grid order. Rows
        ' that share a number, such as the three 100s for TITO, go under one voucher.
        Assert.Equal(odotetut.Split(" "c), r.Select(Function(x) x.Split("|"c)(0)).ToArray)
    End Sub

    <Fact>
    Public Sub TositenumeroIlmanJuoksevaa()
        ' With running numbering off, every row keeps the starting number 100.
        Assert.Equal({"100", "100"}, Tulos(Tapahtumat, {0}, "chkTosnoJuokseva=False"))
    End Sub

    ''' <summary>The totals follow the bank account, or the ledger's account for Evelia's purchase and sales ledgers.</summary>
    <Theory>
    <InlineData("OP", "Yrityksen OP-verkkopalvelu", "tilitapahtumat csv", "", "Panot 1 kpl, yhteensä      1 234,50", "Otot 1 kpl, yhteensä       40,00", 2)>
    <InlineData("Evelia", "Ostolaskupäiväkirja", "pdf Ostopäiväkirja", "tulkinnat/muut/evelia_pdf_ostopaivakirja.txt", "Panot 0 kpl, yhteensä       0,00", "Otot 1 kpl, yhteensä      1 240,00", 1)>
    <InlineData("Evelia", "Myyntilaskupäiväkirja", "pdf Laskupäiväkirja", "tulkinnat/muut/evelia_pdf_laskupaivakirja.txt", "Panot 1 kpl, yhteensä      1 240,00", "Otot 0 kpl, yhteensä       0,00", 1)>
    Public Sub SummatJaRivimaara(pankki As String, muoto As String, tapa As String, syote As String, panot As String, otot As String, riveja As Integer)
        Dim r As String() = Nothing
        Assert.Empty(Aja(Sub()
                             ' An empty syote turns the two shared rows into OP input text, so the
                             ' OP case reads no file.
                             Tulkitse(Nakyma, pankki, muoto, tapa, If(syote = "", OpTapahtumat(Tapahtumat), IO.File.ReadAllText(Data(syote))),
                                      "txtOstovelkatili=2871", "txtMyyntisaamistili=1700")
                             r = {Nakyma.lblPanotYht.Text, Nakyma.lblOtotYht.Text, Nakyma.lblRivejaKpl.Text}
                         End Sub))
        ' Totals group thousands with a space, so 1234,50 shows as 1 234,50. The Evelia purchase
        ' ledger's 1 240,00 counts as a withdrawal, and the sales ledger's counts as a deposit.
        Assert.Equal({panot, otot, "Rivejä:" & riveja & " kpl"}, r)
    End Sub

End Class
