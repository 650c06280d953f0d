' Turns bank statement text pasted into txtLahdeAineisto into rows of the grd grid, with one
' parsing routine per statement layout. Each routine removes LF characters, splits the text on CR,
' and moves a line cursor through the lines. For each entry it measures a block that ends at a
' line containing " J ", " A " or " K ", reads the amount, message and description, chooses the
' account columns by the amount's sign, and adds a row. A TILISIIRTO entry also adds one row per
' payment group listed in its block. Rows are appended to the grid and are never cleared here.
Imports dtg = System.Windows.Forms.DataGridView

Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one grid row per entry found in the filtered lines, plus one row per payment group
    ''' inside each TILISIIRTO entry. The date comes from the most recent line starting with
    ''' "KIRJAUSPÄIVÄ ", so no row is produced until such a line has been seen.
    ''' </summary>
    Public Sub tulk_op_yr_tiliote_pdf_tyyppi0()

        Dim pvm, osuudet(), pilkotut(), pilkotut2(), peruste, selite, summa As String
        Dim tmp1 As Boolean
        Dim li As Integer
        Dim saaja, selite2 As String
        Dim ot, avaus As Boolean
        Dim prior, viesti, milli3, pvmtx, summa2, milli4 As String
        Dim tmilli As Integer
        Dim tja, tilinumero As String
        Dim ss As Integer
        Dim rivit As Long
        Dim am As Double

        Dim aineisto As String = Me.txtLahdeAineisto.Text()
        ' Removing LF before splitting on CR gives one element per line for both CR LF and lone CR
        ' line endings. A text that uses only LF endings becomes a single line.
        aineisto = aineisto.Replace(vbLf, "")
        Dim listataulu() As String = aineisto.Split(vbCr)
        Dim i As Long
        ' Empty until a line is kept, so a text with no kept line gives no rows.
        osuudet = New String() {}

        ' With fewer than two lines nothing is kept and osuudet stays empty (UBound -1), so the
        ' main loop below does not run.
        If UBound(listataulu) > 0 Then

            avaus = True
            rivit = 0

            ' Keeping starts switched on. It stops at a line starting "Tiliote" or "Yhteystiedot
            ' Osoite Puhelin Internet", and that line is dropped because the off test runs before
            ' the keep. It resumes after a line starting "Tiliöinti Määrä euroa", and that line is
            ' also dropped when keeping was off, because the on test runs after the keep.
            For i = 0 To UBound(listataulu)

                If listataulu(i).StartsWith("Tiliote") Then
                    avaus = False
                End If

                If listataulu(i).StartsWith("Yhteystiedot Osoite Puhelin Internet") Then
                    avaus = False
                End If

                If avaus Then

                    ' The array grows by one slot for each kept line, so rivit always equals its
                    ' length.
                    ReDim Preserve osuudet(rivit)

                    osuudet(rivit) = listataulu(i)
                    rivit = rivit + 1
                End If

                If listataulu(i).StartsWith("Tiliöinti Määrä euroa") Then
                    avaus = True
                End If

            Next

        End If

        ' LaskinTiliOte is the line cursor. It moves inside the loop body as well as at the end of
        ' each pass.
        Dim LaskinTiliOte As Long = 0 ' For-Next tilata silmukkaa varten
        Dim apuRivi As Integer
        Dim Aiempi, Aiempi2 As String
        Dim valinRivit As Integer
        Dim SPv As String

        ' siirretaan tiliotteen tiedot taulukkoon
        Do While LaskinTiliOte < UBound(osuudet)

            ' The loop stops while the cursor is on the last line, so the last kept line never
            ' starts an entry. A line starting "KIRJAUSPÄIVÄ " (13 characters) holds the date in
            ' its next 10 characters, a dd.mm.yyyy value, so such a line must be at least 23
            ' characters long.
            If osuudet(LaskinTiliOte).StartsWith("KIRJAUSPÄIVÄ ") Then
                pvm = osuudet(LaskinTiliOte).Substring(13, 10)
            End If

            ' Tapahtuman tiedot kattavan kentän pituus
            apuRivi = LaskinTiliOte + 2

            ' valinRivit is the entry's length in lines, counted from the cursor. Near the end of
            ' the array the block simply runs to the last line; for example, cursor 8 with UBound
            ' 9 gives 2.
            If apuRivi >= UBound(osuudet) Then
                valinRivit = UBound(osuudet) - LaskinTiliOte + 1
            Else

                ' Padding with six spaces keeps both three-character Substring calls in range on
                ' short or empty lines.
                Aiempi = osuudet(apuRivi) & "      "
                Aiempi2 = Aiempi.Substring(0, 3)

                SPv = Aiempi.Substring(Aiempi2.Length, 3)

                Do While apuRivi < UBound(osuudet) And Not osuudet(apuRivi - 1).Contains(" J ") And Not osuudet(apuRivi - 1).Contains(" A ") And Not osuudet(apuRivi - 1).Contains(" K ")
                    apuRivi = apuRivi + 1
                    Aiempi = osuudet(apuRivi) & "      "
                    Aiempi2 = Aiempi.Substring(0, 3)

                    SPv = Aiempi.Substring(Aiempi2.Length, 3)
                Loop

                valinRivit = apuRivi - LaskinTiliOte

                ' When the scan ran into the last line, the count grows by one so that the last
                ' line is inside the block.
                If apuRivi = UBound(osuudet) Then
                    valinRivit = valinRivit + 1
                End If

            End If

            prior = osuudet(LaskinTiliOte)

            ' Both flags are cleared on every pass, so the message boxes they guard stay off.
            tmp1 = False
            ot = False

            ' Only lines longer than 35 characters can become entries, and only after a date has
            ' been seen. The first 20 characters are cut off and the rest is trimmed. The date
            ' must have dots at positions 2 and 5.
            If prior.Length > 35 And Not IsNothing(pvm) Then

                prior = prior.Substring(20).Trim()

                If pvm.Substring(2, 1) = "." And pvm.Substring(5, 1) = "." Then

                    ' The trimmed entry line needs a space at position 8, otherwise it is skipped.
                    ' That space also ensures the split below gives at least two parts, so
                    ' pilkotut(1) further down exists.
                    If prior.Substring(8, 1) <> " " Then

                        If tmp1 Then
                            MsgBox("ei tyhjä merkki rivillä = " & prior)
                        End If

                    Else

                        pilkotut = prior.Split(" ")
                        ' From here the cursor is on the entry's second line, which holds the
                        ' description and may itself refresh the date. When the block scan stopped
                        ' on a marker line, the bounds below written as LaskinTiliOte + valinRivit
                        ' - 1 therefore point one line past that marker.
                        LaskinTiliOte = LaskinTiliOte + 1

                        If osuudet(LaskinTiliOte).StartsWith("KIRJAUSPÄIVÄ ") Then
                            pvm = osuudet(LaskinTiliOte).Substring(13, 10)
                        End If

                        pilkotut2 = osuudet(LaskinTiliOte).Split(" ")
                        If ot Then
                            MsgBox("pvm = " & pvm)
                        End If

                        ' For a ten-character dd.mm.yyyy date, position Length - 5 is the second
                        ' dot. The test is repeated because pvm may have just been replaced from
                        ' the second line.
                        If pvm.Substring(pvm.Length - 5, 1) = "." Then
                            If ot Then
                                MsgBox("pvm kelpasi!")
                            End If

                            ' The amount starts at the last "+" or, failing that, "-". li = 0
                            ' means not found, and li - 1 converts it to a 0-based index. A line
                            ' containing both signs uses "+", and one with neither has no amount.
                            summa = ""
                            li = fe_cposr(prior, "+")

                            If li = 0 Then
                                li = fe_cposr(prior, "-")
                            End If

                            If li > 0 Then
                                summa = prior.Substring(li - 1)
                            End If

                            If ot Then
                                MsgBox("summa = " & summa)
                            End If

                            viesti = ""
                            ' The message starts as the line after the cursor, or stays empty when
                            ' the cursor is on the last line.
                            If LaskinTiliOte < UBound(osuudet) Then viesti = osuudet(LaskinTiliOte + 1)

                            ' A line starting with "viite" in any letter case loses its first
                            ' seven characters before SisainenTrim is applied.
                            If viesti.ToLower().StartsWith("viite") Then
                                viesti = SisainenTrim(viesti.Substring(7))
                            End If

                            ' tässä se etenee liikaa
                            If viesti.Length > 16 Then
                                ' A text of at least 17 characters with "viite" at position 9
                                ' loses its first 16 characters instead.
                                If viesti.Substring(9).ToLower().StartsWith("viite") Then
                                    viesti = SisainenTrim(viesti.Substring(16))
                                End If
                            End If

                            ' If vainNumerot changes the value, it is not a bare number, so the
                            ' message is taken two lines down instead. If that line is just
                            ' "Viesti:", the message is taken from the line after it. A line past
                            ' the end is not taken.
                            If viesti <> vainNumerot(viesti) AndAlso LaskinTiliOte + 2 <= UBound(osuudet) Then
                                viesti = osuudet(LaskinTiliOte + 2)
                            End If

                            If viesti.ToLower().Trim() = "viesti:" AndAlso LaskinTiliOte + 3 <= UBound(osuudet) Then
                                viesti = osuudet(LaskinTiliOte + 3)
                            End If

                            If ot Then
                                MsgBox("selite2 = " & viesti)
                            End If

                            Dim pala0 As String
                            pala0 = osuudet(LaskinTiliOte)

                            ' The description is the cursor line minus its first space-separated
                            ' word. Split keeps empty parts, so joining the rest with single
                            ' spaces restores the original spacing; for example, "X  TILISIIRTO"
                            ' becomes " TILISIIRTO ", which trims to "TILISIIRTO". A one-word line
                            ' leaves pala0 empty.
                            Dim taulu() As String = pala0.Split(" ")

                            pala0 = ""

                            If UBound(taulu) > 0 Then
                                For ss = 1 To UBound(taulu)
                                    pala0 = pala0 & taulu(ss) & " "
                                Next

                                pala0 = pala0.Trim()

                                ' If the second-last character is "/", the last two characters are
                                ' removed; for example, "MAKSU /X" becomes "MAKSU".
                                If pala0.Length > 1 AndAlso pala0.Substring(pala0.Length - 2, 1) = "/" Then
                                    pala0 = pala0.Substring(0, pala0.Length - 2).Trim()
                                End If

                            End If

                            If ot Then
                                MsgBox("selite1 = " & pala0)
                            End If

                            ' InStr is 1-based and returns 0 when there is no dot. If the
                            ' character three places after the first dot is also a dot, the first
                            ' tmilli + 5 characters are removed. For example, "11.22.33 MAKSU"
                            ' gives tmilli 3 and a dot at index 5, and Substring(8) trimmed is
                            ' "MAKSU". The length test keeps that Substring in range.
                            tmilli = InStr(pala0, ".")

                            If pala0.Length > tmilli + 5 Then
                                If pala0.Substring(tmilli + 2, 1) = "." Then
                                    pala0 = pala0.Substring(tmilli + 5).Trim()
                                End If
                            End If

                            ' If nothing is left, the second word of the trimmed first entry line
                            ' is used instead.
                            If pala0.Trim() = "" Then
                                pala0 = pilkotut(1)
                            End If

                            If viesti = "" Then

                                apuRivi = LaskinTiliOte

                                Do While apuRivi < LaskinTiliOte + valinRivit - 1 AndAlso Not osuudet(apuRivi).Contains("Viesti:")
                                    apuRivi = apuRivi + 1
                                Loop

                                If apuRivi < LaskinTiliOte + valinRivit - 1 Then

                                    For ss = apuRivi - LaskinTiliOte + 1 To valinRivit - 2
                                        viesti = viesti & osuudet(LaskinTiliOte + ss) & " "
                                    Next

                                    viesti = viesti.Trim()

                                    If viesti.Length > 30 Then
                                        viesti = viesti.Substring(0, 30)
                                    End If

                                End If

                            End If

                            If ot Then
                                MsgBox("huoliteltu selite2 = " & viesti)
                            End If

                            ' A "-" in the amount marks money going out. The own account from
                            ' txtTili goes into tilinumero, and tja gets "****" for a TILISIIRTO
                            ' entry or "????" otherwise. For an incoming amount the two columns
                            ' swap roles.
                            If summa.Contains("-") Then
                                tilinumero = txtTili.Text()
                                If pala0 = "TILISIIRTO" Then
                                    tja = "****"
                                Else
                                    tja = "????"
                                End If
                            Else
                                tja = txtTili.Text()
                                If pala0 = "TILISIIRTO" Then
                                    tilinumero = "****"
                                Else
                                    tilinumero = "????"
                                End If
                            End If

                            ' Spaces and both signs are removed before Summana. After this step
                            ' the direction shows only in which column holds the own account.
                            summa = fe_KorvaaMerkki(summa, " ", "")
                            summa = fe_KorvaaMerkki(summa, "-", "")
                            summa = fe_KorvaaMerkki(summa, "+", "")

                            summa = Summana(summa)

                            If ot Then
                                MsgBox("huoliteltu summa = " & summa)
                            End If

                            ' The first, third, fourth and fifth columns are copied from the
                            ' form's text boxes for every row. The other columns come from this
                            ' entry.
                            grd.Rows.Add(txtTosno.Text(), pvm, txtLaji.Text(), txtKustP.Text(), txtLsno.Text(), pala0, viesti, tja, tilinumero, summa)

                            ' laskunippupäivitykset

                            If pala0 = "TILISIIRTO" Then

                                Dim yks, kaks As String

                                If ot Then
                                    MsgBox("on laskunipputyyppinen")
                                End If

                                ' A TILISIIRTO entry can list several payments. Each group is a
                                ' "RAHAMÄÄRÄ:" line, then a "SAAJA:" line and an optional
                                ' "Viesti:" line, and each group adds one more row. fx scans from
                                ' the line after the cursor up to the block bound.
                                Dim fx As Long = LaskinTiliOte + 1

                                Do While fx < LaskinTiliOte + valinRivit - 1

                                    ' Each forward scan stops at its label, at the block bound, or
                                    ' at the last line, whichever comes first.
                                    Do While fx < UBound(osuudet) And Not osuudet(fx).StartsWith("RAHAMÄÄRÄ:") And fx < LaskinTiliOte + valinRivit - 1
                                        fx = fx + 1
                                    Loop

                                    If osuudet(fx).StartsWith("RAHAMÄÄRÄ:") Then
                                        ' The amount lies between the 11-character "RAHAMÄÄRÄ: "
                                        ' prefix and the 6-character " EUROA" suffix. For example,
                                        ' "RAHAMÄÄRÄ: 12,50 EUROA" (22 characters) gives
                                        ' Substring(11, 5) = "12,50".
                                        summa = osuudet(fx).Substring(Len("RAHAMÄÄRÄ: "), Len(osuudet(fx)) - Len("RAHAMÄÄRÄ: ") - Len(" EUROA"))
                                    Else
                                        ' No further amount before the block end or the last line, so
                                        ' the bundle is finished.
                                        If fx = LaskinTiliOte + valinRivit - 1 OrElse fx = UBound(osuudet) Then
                                            GoTo pappa
                                        End If
                                    End If

                                    fx = fx + 1

                                    Do While fx < UBound(osuudet) And Not osuudet(fx).StartsWith("SAAJA:") And fx < LaskinTiliOte + valinRivit - 1
                                        fx = fx + 1
                                    Loop

                                    If osuudet(fx).StartsWith("SAAJA:") Then
                                        ' Without a "SAAJA:" line in range, pala0 keeps its
                                        ' earlier value, so the row repeats the previous payee or
                                        ' the main description.
                                        pala0 = osuudet(fx).Substring(Len("SAAJA: "))
                                    End If

                                    fx = fx + 1

                                    ' This scan also stops at the next "RAHAMÄÄRÄ:", so a group
                                    ' with no message does not take one from the following group.
                                    ' In that case viesti keeps its earlier value.
                                    Do While fx < UBound(osuudet) And Not osuudet(fx).StartsWith("Viesti:") And Not osuudet(fx).StartsWith("RAHAMÄÄRÄ:") And fx < LaskinTiliOte + valinRivit - 1
                                        fx = fx + 1
                                    Loop

                                    If osuudet(fx).StartsWith("Viesti:") Then
                                        ' The message text is the line after the "Viesti:" label.
                                        viesti = osuudet(fx + 1)
                                    End If

                                    ' For these rows the sign decides which column gets "****" and
                                    ' which gets "????". txtTili is not used for them.
                                    If summa.Contains("-") Then
                                        tilinumero = "****"
                                        tja = "????"
                                    Else
                                        tja = "****"
                                        tilinumero = "????"
                                    End If

                                    summa = fe_KorvaaMerkki(summa, " ", "")
                                    summa = fe_KorvaaMerkki(summa, "-", "")
                                    summa = fe_KorvaaMerkki(summa, "+", "")

                                    summa = Summana(summa)

                                    grd.Rows.Add(txtTosno.Text(), pvm, txtLaji.Text(), txtKustP.Text(), txtLsno.Text(), pala0, viesti, tja, tilinumero, summa)

                                Loop

pappa:
                                ' Both the normal loop exit and the GoTo arrive here. Setting the
                                ' cursor to fx - 2 means the end-of-pass increment leaves it on fx
                                ' - 1. Because fx started two lines past the entry's first line
                                ' and only moved forward, every pass still advances at least one
                                ' line. The date is re-read if that line is a date line.
                                LaskinTiliOte = fx - 2

                                If osuudet(LaskinTiliOte).StartsWith("KIRJAUSPÄIVÄ ") Then
                                    pvm = osuudet(LaskinTiliOte).Substring(13, 10)
                                End If

                                If ot Then
                                    MsgBox("i = ti - 2")
                                End If

                            End If

                        End If

                    End If

                End If

            End If

            LaskinTiliOte = LaskinTiliOte + 1

            ' The date is refreshed here as well as at the loop head. The bounds test keeps the
            ' index in range when the cursor has moved past the end.
            If LaskinTiliOte <= UBound(osuudet) AndAlso osuudet(LaskinTiliOte).StartsWith("KIRJAUSPÄIVÄ ") Then
                pvm = osuudet(LaskinTiliOte).Substring(13, 10)
            End If

        Loop

    End Sub

    ''' <summary>
    ''' Parses entries the same way as tulk_op_yr_tiliote_pdf_tyyppi0, but over every line of the
    ''' pasted text with no section filtering. The date is read from each entry line itself, as its
    ''' first eight characters in dd.mm.yy form, instead of from "KIRJAUSPÄIVÄ " lines.
    ''' </summary>
    Public Sub tulk_op_yr_tiliote_pdf_tyyppi2()

        Dim pvm, osuudet(), pilkotut(), pilkotut2(), peruste, selite, summa As String
        Dim tmp1 As Boolean
        Dim li As Integer
        Dim saaja, selite2 As String
        Dim ot, avaus As Boolean
        Dim prior, viesti, milli3, summa2, milli4 As String
        Dim tmilli As Integer
        Dim tja, tilinumero As String
        Dim ss As Integer
        Dim rivit As Long
        Dim am As Double

        Dim aineisto As String = Me.txtLahdeAineisto.Text()
        aineisto = aineisto.Replace(vbLf, "")
        ' Splitting works as in the other variant. A text of one line gives UBound 0, so the loop
        ' below does not run.
        Dim listataulu() As String = aineisto.Split(vbCr)
        Dim i As Long

        Dim LaskinTiliOte As Long = 0 ' For-Next tilata silmukkaa varten
        Dim apuRivi As Integer
        Dim Aiempi, Aiempi2 As String
        Dim valinRivit As Integer
        Dim SPv As String

        ' siirretaan tiliotteen tiedot taulukkoon
        Do While LaskinTiliOte < UBound(listataulu)

            ' Tapahtuman tiedot kattavan kentän pituus
            apuRivi = LaskinTiliOte + 2

            ' The block length is measured as in tulk_op_yr_tiliote_pdf_tyyppi0, here over
            ' listataulu.
            If apuRivi >= UBound(listataulu) Then
                valinRivit = UBound(listataulu) - LaskinTiliOte + 1
            Else

                Aiempi = listataulu(apuRivi) & "      "
                Aiempi2 = Aiempi.Substring(0, 3)

                SPv = Aiempi.Substring(Aiempi2.Length, 3)

                Do While apuRivi < UBound(listataulu) And Not listataulu(apuRivi - 1).Contains(" J ") And Not listataulu(apuRivi - 1).Contains(" A ") And Not listataulu(apuRivi - 1).Contains(" K ")
                    apuRivi = apuRivi + 1
                    Aiempi = listataulu(apuRivi) & "      "
                    Aiempi2 = Aiempi.Substring(0, 3)

                    SPv = Aiempi.Substring(Aiempi2.Length, 3)
                Loop

                valinRivit = apuRivi - LaskinTiliOte

                If apuRivi = UBound(listataulu) Then
                    valinRivit = valinRivit + 1
                End If

            End If

            prior = listataulu(LaskinTiliOte)

            avaus = False
            tmp1 = False
            ' Whatever this test sets, tmp1 is cleared on the next statement, so every message box
            ' guarded by tmp1 stays off. avaus is cleared on each pass and only guards one message
            ' box.
            If prior.EndsWith("+4 657,40") Then
                tmp1 = True
            End If

            tmp1 = False

            If prior.Length > 35 Then

                ' After 20 characters are cut off and the rest is trimmed, the line must start
                ' with an eight-character date with dots at positions 2 and 5, followed by a space
                ' at position 8.
                prior = prior.Substring(20).Trim()

                pvm = prior.Substring(0, 8)

                If pvm.Substring(2, 1) = "." And pvm.Substring(5, 1) = "." Then

                    If prior.Substring(8, 1) <> " " Then


                        If avaus Then
                            MsgBox("ei tyhjä merkki rivillä = " & prior)
                        End If

                    Else

                        pilkotut = prior.Split(" ")
                        ' The date came from the first line, so stepping to the second line does
                        ' not change it.
                        LaskinTiliOte = LaskinTiliOte + 1

                        pilkotut2 = listataulu(LaskinTiliOte).Split(" ")
                        If tmp1 Then
                            MsgBox("pvm = " & pvm)
                        End If

                        ' Because pvm is eight characters long, position Length - 3 is 5, the dot
                        ' already tested above, so this check passes whenever it is reached.
                        If pvm.Substring(pvm.Length - 3, 1) = "." Then
                            If tmp1 Then
                                MsgBox("pvm kelpasi!")
                            End If

                            ' The amount starts at the last "+" or, failing that, "-". li - 1 is
                            ' the 0-based start. A line with neither sign has no amount.
                            summa = ""
                            li = fe_cposr(prior, "+")

                            If li = 0 Then
                                li = fe_cposr(prior, "-")
                            End If

                            If li > 0 Then
                                summa = prior.Substring(li - 1)
                            End If

                            If tmp1 Then
                                MsgBox("summa = " & summa)
                            End If

                            viesti = ""
                            ' The message follows the same rules as in
                            ' tulk_op_yr_tiliote_pdf_tyyppi0, and none of these steps reads past
                            ' the last line.
                            If LaskinTiliOte < UBound(listataulu) Then viesti = listataulu(LaskinTiliOte + 1)

                            If viesti.ToLower().StartsWith("viite") Then
                                viesti = SisainenTrim(viesti.Substring(7))
                            End If

                            ' tässä se etenee liikaa
                            If viesti.Length > 16 Then
                                If viesti.Substring(9).ToLower().StartsWith("viite") Then
                                    viesti = SisainenTrim(viesti.Substring(16))
                                End If
                            End If

                            If viesti <> vainNumerot(viesti) AndAlso LaskinTiliOte + 2 <= UBound(listataulu) Then
                                viesti = listataulu(LaskinTiliOte + 2)
                            End If

                            If viesti.ToLower().Trim() = "viesti:" AndAlso LaskinTiliOte + 3 <= UBound(listataulu) Then
                                viesti = listataulu(LaskinTiliOte + 3)
                            End If

                            If tmp1 Then
                                MsgBox("selite2 = " & viesti)
                            End If

                            Dim pala0 As String
                            pala0 = listataulu(LaskinTiliOte)

                            ' The description is built and cleaned as in the other variant: the
                            ' first word is dropped, a trailing "/x" is removed, and a leading
                            ' nn.nn.nn group is stripped.
                            Dim taulu() As String = pala0.Split(" ")

                            pala0 = ""

                            If UBound(taulu) > 0 Then
                                For ss = 1 To UBound(taulu)
                                    pala0 = pala0 & taulu(ss) & " "
                                Next

                                pala0 = pala0.Trim()

                                If pala0.Length > 1 AndAlso pala0.Substring(pala0.Length - 2, 1) = "/" Then
                                    pala0 = pala0.Substring(0, pala0.Length - 2).Trim()
                                End If

                            End If

                            If tmp1 Then
                                MsgBox("selite1 = " & pala0)
                            End If

                            tmilli = InStr(pala0, ".")

                            If pala0.Length > tmilli + 5 Then
                                If pala0.Substring(tmilli + 2, 1) = "." Then
                                    pala0 = pala0.Substring(tmilli + 5).Trim()
                                End If
                            End If

                            If pala0.Trim() = "" Then
                                pala0 = pilkotut(1)
                            End If

                            If viesti = "" Then

                                apuRivi = LaskinTiliOte

                                Do While apuRivi < LaskinTiliOte + valinRivit - 1 AndAlso Not listataulu(apuRivi).Contains("Viesti:")
                                    apuRivi = apuRivi + 1
                                Loop

                                If apuRivi < LaskinTiliOte + valinRivit - 1 Then

                                    For ss = apuRivi - LaskinTiliOte + 1 To valinRivit - 2
                                        viesti = viesti & listataulu(LaskinTiliOte + ss) & " "
                                    Next

                                    viesti = viesti.Trim()

                                    If viesti.Length > 30 Then
                                        viesti = viesti.Substring(0, 30)
                                    End If

                                End If

                            End If

                            If tmp1 Then
                                MsgBox("huoliteltu selite2 = " & viesti)
                            End If

                            ' The account columns are chosen by sign as in the other variant, with
                            ' the own account from txtTili.
                            If summa.Contains("-") Then
                                tilinumero = txtTili.Text()
                                If pala0 = "TILISIIRTO" Then
                                    tja = "****"
                                Else
                                    tja = "????"
                                End If
                            Else
                                tja = txtTili.Text()
                                If pala0 = "TILISIIRTO" Then
                                    tilinumero = "****"
                                Else
                                    tilinumero = "????"
                                End If
                            End If

                            summa = fe_KorvaaMerkki(summa, " ", "")
                            summa = fe_KorvaaMerkki(summa, "-", "")
                            summa = fe_KorvaaMerkki(summa, "+", "")

                            summa = Summana(summa)

                            If tmp1 Then
                                MsgBox("huoliteltu summa = " & summa)
                            End If

                            grd.Rows.Add(txtTosno.Text(), pvm, txtLaji.Text(), txtKustP.Text(), txtLsno.Text(), pala0, viesti, tja, tilinumero, summa)

                            ' laskunippupäivitykset

                            If pala0 = "TILISIIRTO" Then

                                Dim yks, kaks As String

                                If tmp1 Then
                                    MsgBox("on laskunipputyyppinen")
                                End If

                                ' Payment groups of a TILISIIRTO entry are read as in the other
                                ' variant, each group adding one row.
                                Dim fx As Long = LaskinTiliOte + 1

                                Do While fx < LaskinTiliOte + valinRivit - 1

                                    Do While fx < UBound(listataulu) And Not listataulu(fx).StartsWith("RAHAMÄÄRÄ:") And fx < LaskinTiliOte + valinRivit - 1
                                        fx = fx + 1
                                    Loop

                                    If listataulu(fx).StartsWith("RAHAMÄÄRÄ:") Then
                                        ' The amount lies between the 11-character prefix and the
                                        ' 6-character " EUROA" suffix.
                                        summa = listataulu(fx).Substring(Len("RAHAMÄÄRÄ: "), Len(listataulu(fx)) - Len("RAHAMÄÄRÄ: ") - Len(" EUROA"))
                                    Else
                                        If fx = LaskinTiliOte + valinRivit - 1 OrElse fx = UBound(listataulu) Then
                                            GoTo pappa
                                        End If
                                    End If

                                    fx = fx + 1

                                    Do While fx < UBound(listataulu) And Not listataulu(fx).StartsWith("SAAJA:") And fx < LaskinTiliOte + valinRivit - 1
                                        fx = fx + 1
                                    Loop

                                    If listataulu(fx).StartsWith("SAAJA:") Then
                                        pala0 = listataulu(fx).Substring(Len("SAAJA: "))
                                    End If

                                    fx = fx + 1

                                    Do While fx < UBound(listataulu) And Not listataulu(fx).StartsWith("Viesti:") And Not listataulu(fx).StartsWith("RAHAMÄÄRÄ:") And fx < LaskinTiliOte + valinRivit - 1
                                        fx = fx + 1
                                    Loop

                                    If listataulu(fx).StartsWith("Viesti:") Then
                                        viesti = listataulu(fx + 1)
                                    End If

                                    If summa.Contains("-") Then
                                        tilinumero = "****"
                                        tja = "????"
                                    Else
                                        tja = "****"
                                        tilinumero = "????"
                                    End If

                                    summa = fe_KorvaaMerkki(summa, " ", "")
                                    summa = fe_KorvaaMerkki(summa, "-", "")
                                    summa = fe_KorvaaMerkki(summa, "+", "")

                                    summa = Summana(summa)

                                    grd.Rows.Add(txtTosno.Text(), pvm, txtLaji.Text(), txtKustP.Text(), txtLsno.Text(), pala0, viesti, tja, tilinumero, summa)

                                Loop

pappa:
                                ' No date is re-read here, since each entry line supplies its own.
                                ' After the end-of-pass increment the cursor sits on fx - 1, which
                                ' is still past the line where this pass began.
                                LaskinTiliOte = fx - 2

                                If tmp1 Then
                                    MsgBox("i = ti - 2")
                                End If

                            End If

                        End If

                    End If

                End If

            End If

            ' Each pass ends at least one line past where it started, so the loop always finishes.
            LaskinTiliOte = LaskinTiliOte + 1

        Loop

    End Sub


End Class
