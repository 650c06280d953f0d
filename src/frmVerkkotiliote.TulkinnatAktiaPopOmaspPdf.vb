' Three parsers turn statement text pasted into txtLahdeAineisto into rows of grd, one row per
' transaction, each tuned to a different line layout. Each one splits the text into lines and
' skips ahead to the next line for which tapahtumanPaivays returns a non-empty token. From that
' line and a few lines below it, it builds a date, a text (jatko), a payee (saaja), debit and
' credit columns and an amount kept in selite. The year, account and fixed column values are read
' from the form's text boxes for every row. A date header met while skipping overrides the date of
' the next dated line only, and the row counter kpl, which starts at 1, is used to cut that row
' number, or the next one, out of the amount text.
Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in three passes: it overwrites page-header blocks with a marker, copies the unmarked
    ''' lines into a shorter array, and then adds a grid row for each dated line. Beyond the steps
    ''' it shares with the other two methods, it knows REGISTR.DAG headers, reads transaction codes
    ''' from jatko, and swaps payee and text for code 209.
    ''' </summary>
    Public Sub tulk_aktia_yr_pdf_kontoutdrag()

        Dim lahtotiedot As String = Me.txtLahdeAineisto.Text

        ' Carriage returns are dropped so that splitting on line feeds alone gives the same lines
        ' for CRLF and LF text.
        lahtotiedot = lahtotiedot.Replace("" & vbCr, "")
        Dim s() As String = lahtotiedot.Split(vbLf)

        ' alkaen is true inside a block that begins at a line containing TILIOTE N:o and ends at
        ' the literal address line. Every line of the block, both ends included, is overwritten
        ' with the asterisk marker, and if the address line never follows, every later line is
        ' marked.
        Dim alkaen As Boolean = False
        Dim i As Integer = 0
        Do While i < UBound(s)
            Dim rivi As String = s(i).Trim
            If s(i).Contains("TILIOTE N:o") Then
                alkaen = True

            End If
            If alkaen = True Then
                s(i) = "*********************"

            End If
            ' The address test uses the trimmed line, so surrounding spaces do not stop the match,
            ' while the TILIOTE test uses the raw line and matches anywhere in it.
            If rivi = "Aktia Pankki Oyj, Mannerheimintie 14, 00101 Helsinki, Y-tunnus 2181702-8" Then
                alkaen = False

            End If
            i = i + 1
        Loop

        ' apu2 grows by one element for each kept line and then replaces s, so every index used
        ' below counts only the lines that survived the marking pass.
        Dim apu2() As String
        Dim k As Integer = 0
        i = 0
        Do While i < UBound(s)
            If s(i) <> "*********************" Then
                ReDim Preserve apu2(k)
                apu2(k) = s(i)
                k = k + 1
            End If
            i = i + 1
        Loop

        s = apu2


        Dim indeksi As Integer = 0
        Dim kpl As Integer = 1

        Dim paivays As Long = indeksi

        ' paiva holds a date taken from a header line while skipping. It is applied to the next
        ' dated line only and then cleared, so later transactions under the same header use their
        ' own token.
        Dim paiva As String = ""

        ' Each pass finds one dated line and adds at most one row. indeksi then moves one line
        ' past it, so the next search starts right below.
        Do While indeksi < UBound(s) - 1

            ' Ten spaces are appended so that fixed-offset Substring calls near the end of a short
            ' line stay inside the string.
            Dim y As String = s(indeksi) & Space(10)


            Do While indeksi < UBound(s) And tapahtumanPaivays(y) = ""
                indeksi = indeksi + 1
                ' REGISTR.DAG has 11 characters and KIRJAUSPÄIVÄ has 12, so offsets 12 and 13 skip
                ' the label and one separator and take ten characters of date text.
                If s(indeksi).StartsWith("REGISTR.DAG") Then

                    paiva = s(indeksi).Substring(12, 10)
                End If
                If s(indeksi).StartsWith("KIRJAUSPÄIVÄ") Then
                    paiva = s(indeksi).Substring(13, 10)
                End If
                y = s(indeksi) & Space(10)
            Loop


            ' Reaching the last line ends the whole method without a row, even if that line is
            ' dated.
            If indeksi >= UBound(s) Then
                Exit Sub
            End If



            ' seuraava stops at the next dated line or at the last line, so rivejä is the number
            ' of lines this transaction spans, its own line included. A transaction with no detail
            ' lines gives 1.
            Dim seuraava As Integer = indeksi + 1

            Dim y2 As String = s(seuraava) & Space(10)
            Do While seuraava < UBound(s) And tapahtumanPaivays(y2) = ""
                seuraava = seuraava + 1
                y2 = s(seuraava) & Space(10)
            Loop

            Dim rivejä As Long = seuraava - indeksi

            paivays = indeksi

            ' The token is reordered: its characters 3–4 go first, then characters 1–2, then the
            ' year. For a token 0312 this gives 12.03. followed by txtVuosi.
            Dim paiv As String = Me.tapahtumanPaivays(y)
            paiv = paiv.Substring(2, 2) & paiv.Substring(0, 2)
            paiv = paiv.Substring(0, 2) & "." & paiv.Substring(2, 2) & "." & Me.txtVuosi.Text

            ' A header date wins over the token. Only its characters 1–2 and 4–5 are used, so
            ' 15.03.2024 becomes 15.03. followed by txtVuosi.
            If paiva <> "" Then
                paiv = paiva.Substring(0, 2) & "." & paiva.Substring(3, 2) & "." & Me.txtVuosi.Text
                paiva = ""
            End If

            Dim deb As String = "????"
            Dim kred As String = "????"

            ' LahtoKohta is one less than the position fe_cposr gives for a '.'. When the
            ' character after that position is not a digit, the search repeats on the text before
            ' it. It stays -1 when the line has no '.'.
            Dim LahtoKohta As Integer = -1

            If y.Contains(".") = True Then
                LahtoKohta = fe_cposr(y, ".")
                LahtoKohta = LahtoKohta - 1
                Dim numeroTarkistus As String = y.Substring(LahtoKohta + 1, 1)
                If numeroTarkistus <> "0" And Val(numeroTarkistus) = 0 Then
                    LahtoKohta = fe_cposr(y.Substring(0, LahtoKohta), ".") - 1
                End If
            End If


            ' A '+' four characters past LahtoKohta puts the txtTili account in debit, and any
            ' other character there puts it in credit. When LahtoKohta is 0 or below, both columns
            ' keep ????.
            If LahtoKohta > 0 Then
                If y.Substring(LahtoKohta + 4, 1) = "+" Then
                    deb = txtTili.Text
                    kred = "????"
                Else
                    kred = txtTili.Text
                    deb = "????"
                End If

            End If

            Dim selite As String


            ' selestr ends two characters past LahtoKohta. The loop reads it right to left, keeps
            ' digits, minus signs and spaces, turns '.' into ',', drops '+', and stops at the
            ' first other character. Example: 'ABC 2 1250.00' gives ' 2 1250,00'.
            Dim selestr As String = y.Substring(0, LahtoKohta + 3).Trim()
            selite = ""
            For j = selestr.Length - 1 To 0 Step -1
                Dim z As String = selestr.Substring(j, 1)
                If Val(z) <> 0 Or z = "0" Or z = "-" Or z = " " Then
                    selite = z & selite
                ElseIf z = "." Then
                    selite = "," & selite
                ElseIf z = "+" Then
                    selite = selite
                Else
                    Exit For
                End If
            Next

            ' This only matches while selite still starts with a space, which the backward walk
            ' leaves behind when it stops at a word.
            Dim boo As String = " " & Trim("" & kpl + 1) & " "
            If selite.StartsWith(boo) Then
                selite = selite.Substring(boo.Length)
            End If

            selite = selite.Trim

            ' A leading ', ' comes from a '.' followed by a space in the source text.
            If selite.StartsWith(", ") Then
                selite = selite.Substring(2)
            End If


            selite = selite.Trim

            ' The added space lets boo2 match at the very start, and everything up to and
            ' including the first ' kpl ' is dropped. With kpl 2, ' 2 1250,00' becomes '1250,00'.
            selite = " " & selite

            Dim boo2 As String = " " & kpl.ToString & " "
            Dim SisätekstinPaikka As Integer = InStr(selite, boo2)
            If SisätekstinPaikka > 0 Then
                Dim Sisaltekstipaikka2 As Integer = SisätekstinPaikka + Len(boo2)
                selite = selite.Substring(Sisaltekstipaikka2 - 1)
            End If

            selite = SisainenTrim(selite)
            ' When characters 3 and 6 are commas, selite starts with a date-like prefix whose dots
            ' became commas, and its first eight characters are removed. Example: '12,03,24 45,00'
            ' becomes ' 45,00'.
            Dim selite2 As String = selite & Space(10)
            If selite2.Substring(2, 1) = "," And selite2.Substring(5, 1) = "," Then
                selite = selite.Substring(8)
            End If

            ' jatko is the text after the date token. InStr gives the 1-based position of the
            ' space before the token, and adding 6 skips that space, four characters and one more
            ' space.
            Dim tosStr As String = Me.tapahtumanPaivays(y)
            Dim LohkoPoisto As Integer = InStr(y, " " & tosStr & " ")

            Dim jatko As String = ""
            If LohkoPoisto > 0 Then
                LohkoPoisto = LohkoPoisto + 6
                jatko = y.Substring(LohkoPoisto - 1)

                ' Only the part before the first '/' is kept. Without a '/', trailing digits,
                ' signs, dots and spaces are cut from the right, which removes the amount: '720
                ' ABC 12.50 +' becomes '720 ABC'. The walk stops at index 0, so the first
                ' character always stays.
                Dim jat() As String = jatko.Split("/")
                jatko = jat(0).Trim
                If UBound(jat) = 0 Then
                    Dim ch As String
                    Dim xx As Integer = jatko.Length - 1
                    ch = jatko.Substring(xx, 1)
                    Do While xx > 0 And (ch = "+" Or ch = "-" Or ch = "." Or ch = " " Or ch = "0" Or Val(ch) <> 0)
                        xx = xx - 1
                        ch = jatko.Substring(xx, 1)
                    Loop
                    jatko = jatko.Substring(0, xx + 1)
                End If

            End If



            ' A ' JE ' line takes its payee from the next line, blocks of one or two lines get
            ' none, and four-line blocks use the line two below. Other blocks start two below and
            ' move to four below on one of four listed markers, return to two below for moms-% or
            ' alv-%, and go one past the offset in ii for the two reference labels.
            Dim saaja As String
            If s(indeksi).Contains(" JE ") Then
                saaja = s(indeksi + 1).Trim
            ElseIf rivejä = 1 Then
                saaja = ""
            ElseIf rivejä = 2 Then
                saaja = ""
            ElseIf rivejä = 4 Then
                saaja = s(indeksi + 2).Trim
            Else
                saaja = s(indeksi + 2).Trim
                Dim ii As Integer = 2

                If saaja.ToLower.Contains("fihh") Or saaja.ToLower.Contains("fi22") Or saaja.ToLower.Contains("luottokunta") Or saaja.ToLower.Contains("nets") Then
                    saaja = s(indeksi + 4).Trim
                    ii = 4
                End If

                If saaja.ToLower.Contains("moms-%") Then saaja = s(indeksi + 2).Trim
                If saaja.ToLower.Contains("alv-%") Then saaja = s(indeksi + 2).Trim
                If saaja.ToLower.Contains("transaktionens identifikation") Then saaja = s(indeksi + ii + 1).Trim
                If saaja.ToLower.Contains("maksajan viite") Then saaja = s(indeksi + ii + 1).Trim
            End If

            ' A jatko shorter than two characters is replaced by the whole next line, untrimmed,
            ' so the code can come from there.
            If jatko.Length < 2 Then
                jatko = s(indeksi + 1)
            End If

            Dim lajikoodi As Integer

            ' Val reads only a leading number, so a text that starts with letters gives 0 and no
            ' code rule applies.
            If jatko.Length < 3 Then
                lajikoodi = Val(jatko)
            Else
                lajikoodi = Val(jatko.Substring(0, 3))
            End If
            ' lajikoodi is the number in jatko's first three characters. 720 takes the untrimmed line
            ' two below as payee, and 710 clears the payee.
            If lajikoodi = 720 Then
                saaja = s(indeksi + 2)
            End If

            If lajikoodi = 710 Then
                saaja = ""
            End If

            ' For codes 700–799 the code and the following space are cut from jatko; a bare code
            ' leaves it empty.
            If lajikoodi >= 700 And lajikoodi <= 799 Then
                jatko = Mid(jatko, 5)
            End If

            ' For code 702, when the trimmed next line starts with LÄHTEVÄT, that line and the one
            ' below replace the text and the payee, untrimmed.
            If lajikoodi = 702 Then

                If s(indeksi + 1).Trim.StartsWith("LÄHTEVÄT") Then

                    jatko = s(indeksi + 1)
                    saaja = s(indeksi + 2)
                End If

            End If

            ' Any next line containing '760 ' forces this fixed payee, whatever the code was.
            If s(indeksi + 1).Contains("760 ") Then
                saaja = "PANKKITAKAUSPROVISIO"
            End If

            ' A NOTPROVIDED payee is replaced by ilmanEtunollia of the line four below.
            If saaja.StartsWith("NOTPROVIDED") Then
                saaja = ilmanEtunollia(s(indeksi + 4))
            End If

            ' For a text starting with 209, payee and text trade columns.
            If jatko.Trim.StartsWith("209 ") Then

                Dim vaihto As String = saaja
                saaja = jatko
                jatko = vaihto

            End If

            ' selite may have lost its first eight characters since the earlier SisainenTrim call.
            selite = SisainenTrim(selite)


            ' Columns in order: txtTosno, date, txtLaji, txtKustP, txtLsno, text, payee, debit,
            ' credit, and selite, which now holds the amount.
            grd.Rows.Add(Me.txtTosno.Text, paiv, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, jatko, saaja, deb, kred, selite)

            kpl = kpl + 1
            indeksi = indeksi + 1
        Loop

    End Sub

    ''' <summary>
    ''' Follows the same flow as the first method, minus the header-block pass, the date reordering,
    ''' REGISTR.DAG, the jatko fallback and the NOTPROVIDED and 209 rules. It adds a vainNumerot
    ''' test when choosing the payee.
    ''' </summary>
    Public Sub tulk_pop_yr_pdf()

        Dim lahtotiedot As String = Me.txtLahdeAineisto.Text

        lahtotiedot = lahtotiedot.Replace("" & vbCr, "")
        Dim s() As String = lahtotiedot.Split(vbLf)

        ' Lines are used exactly as split, with no header blocks removed.
        Dim indeksi As Integer = 0
        Dim kpl As Integer = 1

        Dim paivays As Long = indeksi

        Dim paiva As String = ""

        Do While indeksi < UBound(s) - 1

            Dim y As String = s(indeksi) & Space(10)

            Do While indeksi < UBound(s) And tapahtumanPaivays(y) = ""
                indeksi = indeksi + 1
                If s(indeksi).StartsWith("KIRJAUSPÄIVÄ") Then
                    ' Only eight characters of header date are taken here, but the override below
                    ' still reads characters 1–2 and 4–5.
                    paiva = s(indeksi).Substring(13, 8)
                End If

                y = s(indeksi) & Space(10)
            Loop


            If indeksi >= UBound(s) Then
                Exit Sub
            End If



            Dim seuraava As Integer = indeksi + 1

            Dim y2 As String = s(seuraava) & Space(10)
            Do While seuraava < UBound(s) And tapahtumanPaivays(y2) = ""
                seuraava = seuraava + 1
                y2 = s(seuraava) & Space(10)
            Loop

            Dim rivejä As Long = seuraava - indeksi

            paivays = indeksi

            Dim paiv As String = Me.tapahtumanPaivays(y)

            ' No reordering here: a token 0312 gives 03.12. followed by txtVuosi.
            paiv = paiv.Substring(0, 2) & "." & paiv.Substring(2, 2) & "." & Me.txtVuosi.Text

            If paiva <> "" Then
                paiv = paiva.Substring(0, 2) & "." & paiva.Substring(3, 2) & "." & Me.txtVuosi.Text
                paiva = ""
            End If

            Dim deb As String = "????"
            Dim kred As String = "????"

            Dim LahtoKohta As Integer = -1

            ' Same point search and sign test as the first method: '+' four past LahtoKohta means
            ' debit.
            If y.Contains(".") = True Then
                LahtoKohta = fe_cposr(y, ".")
                LahtoKohta = LahtoKohta - 1
                Dim numeroTarkistus As String = y.Substring(LahtoKohta + 1, 1)
                If numeroTarkistus <> "0" And Val(numeroTarkistus) = 0 Then
                    LahtoKohta = fe_cposr(y.Substring(0, LahtoKohta), ".") - 1
                End If
            End If


            If LahtoKohta > 0 Then
                If y.Substring(LahtoKohta + 4, 1) = "+" Then
                    deb = txtTili.Text
                    kred = "????"
                Else
                    kred = txtTili.Text
                    deb = "????"
                End If

            End If

            Dim selite As String


            ' Same amount extraction as the first method: backward walk, then cutting kpl + 1, a
            ' leading ', ', the current kpl and a date-like prefix.
            Dim selestr As String = y.Substring(0, LahtoKohta + 3).Trim()
            selite = ""
            For j = selestr.Length - 1 To 0 Step -1
                Dim z As String = selestr.Substring(j, 1)
                If Val(z) <> 0 Or z = "0" Or z = "-" Or z = " " Then
                    selite = z & selite
                ElseIf z = "." Then
                    selite = "," & selite
                ElseIf z = "+" Then
                    selite = selite
                Else
                    Exit For
                End If
            Next

            Dim boo As String = " " & Trim("" & kpl + 1) & " "
            If selite.StartsWith(boo) Then
                selite = selite.Substring(boo.Length)
            End If

            selite = selite.Trim

            If selite.StartsWith(", ") Then
                selite = selite.Substring(2)
            End If


            selite = selite.Trim

            selite = " " & selite
            Dim boo2 As String = " " & kpl.ToString & " "
            Dim SisätekstinPaikka As Integer = InStr(selite, boo2)
            If SisätekstinPaikka > 0 Then
                Dim Sisaltekstipaikka2 As Integer = SisätekstinPaikka + Len(boo2)
                selite = selite.Substring(Sisaltekstipaikka2 - 1)
            End If

            selite = SisainenTrim(selite)
            Dim selite2 As String = selite & Space(10)
            If selite2.Substring(2, 1) = "," And selite2.Substring(5, 1) = "," Then
                selite = selite.Substring(8)
            End If

            Dim tosStr As String = Me.tapahtumanPaivays(y)
            Dim LohkoPoisto As Integer = InStr(y, " " & tosStr & " ")

            ' Same text extraction after the date token, with '/' splitting and the trailing
            ' amount cut.
            Dim jatko As String = ""
            If LohkoPoisto > 0 Then
                LohkoPoisto = LohkoPoisto + 6
                jatko = y.Substring(LohkoPoisto - 1)

                Dim jat() As String = jatko.Split("/")
                jatko = jat(0).Trim
                If UBound(jat) = 0 Then
                    Dim ch As String
                    Dim xx As Integer = jatko.Length - 1
                    ch = jatko.Substring(xx, 1)
                    Do While xx > 0 And (ch = "+" Or ch = "-" Or ch = "." Or ch = " " Or ch = "0" Or Val(ch) <> 0)
                        xx = xx - 1
                        ch = jatko.Substring(xx, 1)
                    Loop
                    jatko = jatko.Substring(0, xx + 1)
                End If

            End If

            Dim saaja As String
            If s(indeksi).Contains(" JE ") Then
                saaja = s(indeksi + 1).Trim
            ElseIf rivejä = 1 Then
                saaja = ""
            ElseIf rivejä = 2 Then
                saaja = ""
            ElseIf rivejä = 4 Then
                saaja = s(indeksi + 2).Trim
            Else
                saaja = s(indeksi + 2).Trim
                Dim ii As Integer = 2

                ' When vainNumerot changes the line two below and that line does not start with
                ' PROVISIO, the line three below is used, and ii becomes 3 so that the
                ' reference-label step counts from there.
                If vainNumerot(saaja) <> saaja And Not saaja.StartsWith("PROVISIO") Then
                    saaja = s(indeksi + 3).Trim
                    ii = 3
                End If

                If saaja.ToLower.Contains("fihh") Or saaja.ToLower.Contains("fi22") Or saaja.ToLower.Contains("luottokunta") Or saaja.ToLower.Contains("nets") Then
                    saaja = s(indeksi + 4).Trim
                    ii = 4
                End If

                If saaja.ToLower.Contains("alv-%") Then saaja = s(indeksi + 2).Trim

                If saaja.ToLower.Contains("maksajan viite") Then saaja = s(indeksi + ii + 1).Trim
            End If


            ' Mid accepts a jatko shorter than three characters, so an empty jatko gives code 0.
            ' The 720, 710, 700–799 and 702 rules then match the first method.
            Dim lajikoodi As Integer = Val(Mid(jatko, 1, 3))
            If lajikoodi = 720 Then
                saaja = s(indeksi + 2)
            End If

            If lajikoodi = 710 Then
                saaja = ""
            End If

            If lajikoodi >= 700 And lajikoodi <= 799 Then
                jatko = Mid(jatko, 5)
            End If

            If lajikoodi = 702 Then

                If s(indeksi + 1).Trim.StartsWith("LÄHTEVÄT") Then

                    jatko = s(indeksi + 1)
                    saaja = s(indeksi + 2)
                End If

            End If

            ' The '760 ' test looks at the raw next line and overrides any payee chosen above.
            If s(indeksi + 1).Contains("760 ") Then
                saaja = "PANKKITAKAUSPROVISIO"
            End If

            selite = SisainenTrim(selite)
            ' The row goes to the grid in the same column order as in the first method.
            grd.Rows.Add(Me.txtTosno.Text, paiv, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, jatko, saaja, deb, kred, selite)

            kpl = kpl + 1
            indeksi = indeksi + 1
        Loop

    End Sub

    ''' <summary>
    ''' Tulkitsee verkkotilioteohjelmaa seuraavaa ohjelmaa: 
    ''' Liitän verkkopankista tammikuun kirjoissamme näkyvät tapahtumat suoraan reskontraa käyttävään kirjanpito-ohjelmaamme. Helpointa ja luotettavinta on kopioida liitettävistä tapahtumista niin ikään kuin suoraan paperilla tuleva tiliote olisi kyseessä. Valitse :
    ''' Tulosta tietoni alkaen voit valita vapaasti 1.1. - 31.12. välisen ajanjakson
    ''' Tulosta teksti: tarpeen tulostusasetukset löytyvät vasemmasta alalaidasta "Asetukset"
    ''' Siitä edelleen
    ''' Tulosta tilioteseloste
    ''' tietojen tuloste, jota hiiren oikean näppäimen mukaisen verkon kautta saadaan valmiiksi avattua automaattiyksikköön (txt-tiedostoa)
    ''' Siirrä edelleen kirjaa Omasp-ohjelmaan ja avatuista tapahtumista voit kopioida ja liittää rivit suoraan kirjanpito-ohjelmaamme.
    ''' </summary>
    Public Sub tulk_omasp_yr_pdf_verkkotiliote_maal()

        ' Only KIRJAUSPÄIVÄ headers override the date here, and the payee is taken from one or two
        ' lines below.
        Dim lahtotiedot As String = Me.txtLahdeAineisto.Text

        ' Carriage returns are removed before splitting, as in the other methods.
        lahtotiedot = lahtotiedot.Replace("" & vbCr, "")
        Dim s() As String = lahtotiedot.Split(vbLf)

        Dim indeksi As Integer = 0
        Dim kpl As Integer = 1

        Dim paiva As String = ""

        ' There is no block-length count here, so the payee does not depend on how many lines a
        ' transaction spans.
        Do While indeksi < UBound(s) - 1

            Dim y As String = s(indeksi) & Space(10)

            Do While indeksi < UBound(s) And tapahtumanPaivays(y) = ""
                indeksi = indeksi + 1
                If s(indeksi).StartsWith("KIRJAUSPÄIVÄ") Then
                    paiva = s(indeksi).Substring(13, 8)
                End If

                y = s(indeksi) & Space(10)
            Loop


            If indeksi >= UBound(s) Then
                Exit Sub
            End If


            Dim paiv As String = Me.tapahtumanPaivays(y)

            ' The token is not reordered: 0312 gives 03.12. followed by txtVuosi, unless a
            ' KIRJAUSPÄIVÄ header date overrides it.
            paiv = paiv.Substring(0, 2) & "." & paiv.Substring(2, 2) & "." & Me.txtVuosi.Text

            If paiva <> "" Then
                paiv = paiva.Substring(0, 2) & "." & paiva.Substring(3, 2) & "." & Me.txtVuosi.Text
                paiva = ""
            End If

            Dim deb As String = "????"
            Dim kred As String = "????"

            Dim LahtoKohta As Integer = -1

            If y.Contains(".") = True Then
                LahtoKohta = fe_cposr(y, ".")
                LahtoKohta = LahtoKohta - 1
                Dim numeroTarkistus As String = y.Substring(LahtoKohta + 1, 1)
                If numeroTarkistus <> "0" And Val(numeroTarkistus) = 0 Then
                    LahtoKohta = fe_cposr(y.Substring(0, LahtoKohta), ".") - 1
                End If
            End If


            If LahtoKohta > 0 Then
                If y.Substring(LahtoKohta + 4, 1) = "+" Then
                    deb = txtTili.Text
                    kred = "????"
                Else
                    kred = txtTili.Text
                    deb = "????"
                End If

            End If

            Dim selite As String


            ' An '&' ends the backward walk before any other test on that character.
            Dim selestr As String = y.Substring(0, LahtoKohta + 3).Trim()
            selite = ""
            For j = selestr.Length - 1 To 0 Step -1
                Dim z As String = selestr.Substring(j, 1)
                If z = "&" Then Exit For
                If Val(z) <> 0 Or z = "0" Or z = "-" Or z = " " Then
                    selite = z & selite
                ElseIf z = "." Then
                    selite = "," & selite
                ElseIf z = "+" Then
                    selite = selite
                Else
                    Exit For
                End If
            Next

            selite = selite.Trim

            If selite.StartsWith(", ") Then
                selite = selite.Substring(2)
            End If


            selite = selite.Trim

            ' Here the current row number kpl is cut before kpl + 1, the reverse of the other two
            ' methods, so the kpl + 1 test runs after the leading space has been added.
            selite = " " & selite
            Dim boo2 As String = " " & kpl.ToString & " "
            Dim SisätekstinPaikka As Integer = InStr(selite, boo2)
            If SisätekstinPaikka > 0 Then
                Dim Sisaltekstipaikka2 As Integer = SisätekstinPaikka + Len(boo2)
                selite = selite.Substring(Sisaltekstipaikka2 - 1)
            End If

            Dim boo As String = " " & Trim("" & kpl + 1) & " "
            If selite.StartsWith(boo) Then
                selite = selite.Substring(boo.Length)
            End If

            selite = SisainenTrim(selite)
            Dim selite2 As String = selite & Space(10)
            If selite2.Substring(2, 1) = "," And selite2.Substring(5, 1) = "," Then
                selite = selite.Substring(8)
            End If

            Dim tosStr As String = Me.tapahtumanPaivays(y)
            Dim LohkoPoisto As Integer = InStr(y, " " & tosStr & " ")

            Dim jatko As String = ""
            If LohkoPoisto > 0 Then
                LohkoPoisto = LohkoPoisto + 6
                jatko = y.Substring(LohkoPoisto - 1)

                Dim jat() As String = jatko.Split("/")
                jatko = jat(0).Trim
                If UBound(jat) = 0 Then
                    Dim ch As String
                    Dim xx As Integer = jatko.Length - 1
                    ch = jatko.Substring(xx, 1)
                    ' An '&' at the end, or one met while walking left, stops the trailing cut, so
                    ' the '&' and everything before it stay in jatko.
                    If ch <> "&" Then
                        Do While xx > 0 And (ch = "+" Or ch = "-" Or ch = "." Or ch = " " Or ch = "0" Or Val(ch) <> 0)
                            xx = xx - 1
                            ch = jatko.Substring(xx, 1)
                            If ch = "&" Then Exit Do
                        Loop
                    End If
                    jatko = jatko.Substring(0, xx + 1)
                End If

            End If

            Dim saaja As String
            ' The payee comes from the next line for ' JE ' lines and otherwise from the line two
            ' below, with no code or keyword rules.
            If s(indeksi).Contains(" JE ") Then
                saaja = s(indeksi + 1).Trim
            ElseIf indeksi + 2 > UBound(s) Then
                ' A dated line on the last line has no line two below, and gets no payee.
                saaja = ""
            Else
                saaja = s(indeksi + 2).Trim

                If vainNumerot(saaja) = saaja Then
                    saaja = s(indeksi + 2).Trim
                End If

            End If


            ' No transaction codes are read and no payee is rewritten, so the row goes straight to
            ' the grid in the shared column order.
            grd.Rows.Add(Me.txtTosno.Text, paiv, Me.txtLaji.Text, Me.txtKustP.Text, Me.txtLsno.Text, jatko, saaja, deb, kred, selite)

            kpl = kpl + 1
            indeksi = indeksi + 1
        Loop


    End Sub
End Class
