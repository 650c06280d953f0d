''' <summary>
''' Shared helpers turn text into other forms: English date strings become day.month.year, a
''' delimited line yields one field, and a reference number gets a weighted 7-3-1 check digit. Other
''' helpers pad or cut fixed-width columns, replace or strip characters, and copy a DataGridView to
''' the clipboard or to a tab-separated file. The byte-reading routines decode each byte with Chr,
''' so the ANSI code page decides the resulting characters. Many functions build on fe_KorvaaMerkki
''' and fe_etsiSana, and onsumma runs its text through Summana before checking it. The module reads
''' globals such as gScrollKorkeusVaaka, gAppPath and gYrityksenNimi but never assigns them, and
''' functions with an On Error label return Nothing when any step fails.
''' </summary>
Module yhteiset

    ''' <summary>
    ''' Turns "day Month year" into "day.month.year" using space-separated words 1, 2 and 3, so "17
    ''' August 2017" becomes "17.8.2017".
    ''' </summary>
    Public Function fe_september(rivi As Object) As String
        Dim tulos As String
        Dim kk As Object
        Dim vv, pp As String
        ' The second word must be a month name spelled out in full; abbreviations such as "Aug"
        ' fall to Case Else, and the function then returns an empty string without reading the day
        ' or year.
        kk = fe_etsiSana(rivi, 2, " ")

        Select Case kk
            Case "January"
                tulos = "1"

            Case "February"
                tulos = "2"

            Case "March"
                tulos = "3"

            Case "April"
                tulos = "4"

            Case "May"
                tulos = "5"

            Case "June"
                tulos = "6"

            Case "July"
                tulos = "7"

            Case "August"
                tulos = "8"

            Case "September"
                tulos = "9"

            Case "October"
                tulos = "10"

            Case "November"
                tulos = "11"

            Case "December"
                tulos = "12"

            Case Else
                tulos = ""
        End Select

        ' Day and year are copied exactly as they stand, without any check that they are numbers.
        If tulos <> "" Then
            pp = fe_etsiSana(rivi, 1, " ")
            vv = fe_etsiSana(rivi, 3, " ")
            tulos = pp & "." & tulos & "." & vv
        End If

        Return tulos

    End Function


    ''' <summary>
    ''' Reads "Mon dd, yyyy" or "Mon d, yyyy": the year follows the comma, the comma is removed
    ''' from the day part, and an unknown month gives "xx".
    ''' </summary>
    Public Function fe_augtopvm(pvm) As String
        'Aug 17, 2017
        Dim kuukausi, paiva, vuosi As String

        ' InStr counts from 1 but Substring counts from 0, so adding 1 skips the space after the
        ' comma: in "Aug 17, 2017" the comma has InStr 7, and Substring(8, 4) gives "2017".
        vuosi = pvm.substring(InStr(pvm, ",") + 1, 4)
        ' Two characters from index 4 give "17" or, for a one-digit day, "7,"; the comma is
        ' removed on the next line.
        paiva = pvm.substring(4, 2)
        paiva = fe_KorvaaMerkki(paiva, ",", "")

        kuukausi = pvm.substring(0, 3)

        Select Case kuukausi
            Case "Jan"
                kuukausi = "1"
            Case "Feb"
                kuukausi = "2"
            Case "Mar"
                kuukausi = "3"
            Case "Apr"
                kuukausi = "4"
            Case "May"
                kuukausi = "5"

            Case "Jun"
                kuukausi = "6"
            Case "Jul"
                kuukausi = "7"
            Case "Aug"
                kuukausi = "8"
            Case "Sep"
                kuukausi = "9"
            Case "Oct"
                kuukausi = "10"

            Case "Nov"
                kuukausi = "11"

            Case "Dec"
                kuukausi = "12"

            Case Else
                kuukausi = "xx"

        End Select

        Return paiva & "." & kuukausi & "." & vuosi


    End Function

    ''' <summary>
    ''' Accepts whatever IsDate accepts, and otherwise retries a date that ends in a two-digit year
    ''' after widening the year to four digits.
    ''' </summary>
    Public Function fe_isdate(vertpvm As String) As Boolean
        ' These Static values survive between calls, but each one is assigned before it is read,
        ' so no call depends on an earlier one.
        Static apu As String
        Static onko As Boolean
        Static apupvm As String
        If IsDate(vertpvm) Then
            Return True
        End If
        ' The retry runs only when the current culture rejects the probe "27.7.20", meaning it
        ' does not read two-digit years in dotted dates.
        If Not IsDate("27.7.20") Then
            apu = vertpvm.Trim
            apu = fe_KorvaaMerkki(apu, Chr(13), "")
            apu = fe_KorvaaMerkki(apu, Chr(10), "")
            onko = False
            If Len(apu) > 5 Then
                ' The character third from the end must be a dot: "27.7.20" is rebuilt as "27.7."
                ' & "20" & "20" = "27.7.2020" and tested again.
                If apu.Substring(Len(apu) - 3, 1) = "." Then
                    apupvm = apu.Substring(0, Len(apu) - 2)
                    apupvm = apupvm & "20"
                    apupvm = apupvm & apu.Substring(Len(apu) - 2, 2)
                    onko = IsDate(apupvm)
                End If
            End If
            Return onko
        End If
        ' Reached when the culture accepts the probe; the input has already failed IsDate, so no
        ' retry is made.
        Return False
    End Function
    ''' <summary>
    ''' Places the grid at the form's left edge, below a strip of height gScrollKorkeusVaaka, and
    ''' makes it as large as the form minus the scrollbar allowances.
    ''' </summary>
    Public Sub formit_SovitaGridiFormiin(grd As DataGridView, f As Form)
        grd.Left = 0
        grd.Top = gScrollKorkeusVaaka
        grd.Width = f.Width
        grd.Height = f.Height
        ' Without this guard a short form would get a zero or negative grid height, so the full
        ' form height is kept instead.
        If f.Height > 2 * gScrollKorkeusVaaka Then
            grd.Height = f.Height - 2 * gScrollKorkeusVaaka
        End If
        If f.Height > gScrollLeveysPysty Then
            grd.Width = CInt(f.Width - gScrollLeveysPysty)
        End If
    End Sub


    ''' <summary>
    ''' Reads the file one byte at a time, maps each byte to a character through Chr and the ANSI
    ''' code page, and puts the whole text on the clipboard.
    ''' </summary>
    Public Sub merkisto_LueANSItiedostoLeikepoydalle()
        Dim tekstiANSI As String
        Dim i As Integer

        tekstiANSI = ""
        Using sp As New System.IO.BinaryReader(System.IO.File.Open("c:\mirezo\roska.txt", System.IO.FileMode.Open))
            Do
                Try
                    ' ReadByte throws at end of stream, and the Catch is the only way out of the
                    ' loop, so any other read error also ends the text early without being
                    ' reported.
                    i = sp.ReadByte
                Catch
                    Exit Do
                End Try
                tekstiANSI = tekstiANSI & Chr(i)
            Loop
        End Using
        Clipboard.SetText(tekstiANSI)
    End Sub
    ''' <summary>
    ''' Works like Mid with a 1-based pos: a pituus2 of -1 means "to the end", a pos beyond the text
    ''' gives "", and a length that runs past the end is cut back.
    ''' </summary>
    Public Function fe_mid(ByVal teksti As String, ByVal pos As Integer, ByVal pituus2 As Integer) As String
        Dim tulos As String
        Dim pituus As Integer
        tulos = ""
        pituus = pituus2
        If pituus = -1 Then
            pituus = Len(teksti)
        End If
        If pos > Len(teksti) Then
            Return tulos
        End If
        ' For "abcdef", pos 3 and length 10: 6 - 3 = 3 is below 10, so the length becomes 4 and
        ' the result is "cdef"; a pos below 1 makes Substring throw.
        If Len(teksti) - pos < pituus Then
            pituus = Len(teksti) - pos + 1
        End If
        tulos = teksti.Substring((pos - 1), pituus)
        Return tulos
    End Function
    ''' <summary>
    ''' Tests a reference number: spaces are removed, an "RF" prefix and the two characters after it
    ''' are dropped, and the last digit must equal fe_viitteentarkiste of the digits before it.
    ''' </summary>
    Public Function fe_onkoviite(viite2 As String) As Boolean
        Dim viite As String
        fe_onkoviite = False
        viite = SisainenTrim(viite2)
        ' Only values longer than six characters lose their first four characters, and the two
        ' characters after "RF" are never checked.
        If Len(viite) > 6 Then
            If viite.Substring(0, 2) = "RF" Then
                viite = viite.Substring(4)
            End If
        End If
        If Len(viite) < 3 Then
            fe_onkoviite = False
            Exit Function
        End If
        'us eurooppaa
        If viite.Substring(0, 2) = "RF" Then
            fe_onkoviite = True
            Exit Function
        End If
        If Not fe_vainNumeroita(viite) Then
            fe_onkoviite = False
            Exit Function
        End If
        ' Any value that reaches the end without matching keeps the False assigned at the top.
        If fe_viitteentarkiste(viite.Substring(0, Len(viite) - 1)) = viite.Substring(Len(viite) - 1, 1) Then
            fe_onkoviite = True
            Exit Function
        End If
    End Function


    ''' <summary>
    ''' Weights the digits 7, 3, 1, 7, 3, 1… starting from the rightmost and returns the distance to
    ''' the next multiple of ten: "1234" gives 4×7 + 3×3 + 2×1 + 1×7 = 46, so the result is "4". An
    ''' empty string gives "0".
    ''' </summary>
    Public Function fe_viitteentarkiste(viite As String) As String
        Dim kerroin As Integer
        Dim laskuri3 As Integer
        Dim numero As Integer
        Dim tulo As Integer
        Dim summa As Integer
        Dim seuraava As Integer
        Dim evarvo As Integer


        For laskuri3 = Len(viite) To 1 Step -1
            ' The one-character string is converted to Integer, so a non-digit character throws
            ' InvalidCastException.
            numero = viite.Substring(laskuri3 - 1, 1)
            Select Case kerroin
                Case 0 : tulo = numero * 7
                Case 1 : tulo = numero * 3
                Case 2 : tulo = numero * 1 : kerroin = -1
            End Select
            summa = summa + tulo
            kerroin += 1
        Next
        ' Fix truncates, so a sum of 46 gives 50 and a sum of 40 gives 50 as well; the difference
        ' of 10 is then turned into 0.
        seuraava = 10 * Fix(summa / 10) + 10
        evarvo = seuraava - summa
        If evarvo = 10 Then evarvo = 0
        Return "" & evarvo
    End Function


    ''' <summary>
    ''' Drops leading zeros, so "00120" becomes "120"; an empty string or one made only of zeros
    ''' returns "".
    ''' </summary>
    Public Function fe_etunollatpois(arvo As String) As Object
        Dim i As Integer
        Dim v As String
        Dim tulos As String
        tulos = ""
        v = arvo
        For i = 1 To Len(v)
            If v.Substring(i - 1, 1) <> "0" Then
                tulos = v.Substring(i - 1)
                Exit For
            End If
        Next i
        Return tulos
    End Function
    ''' <summary>
    ''' Returns 0 for any text containing E or e, so Val never reads an exponent such as "1E3" as
    ''' 1000; "EUR 5" also gives 0.
    ''' </summary>
    Public Function fe_numero(numero As String) As Double
        Dim tulos As Double
        tulos = 0
        If InStr(UCase(numero), "E") = 0 Then
            Try
                ' Val reads only the leading numeric part and takes only a period as the decimal
                ' point, so "12,5" gives 12.
                tulos = Val(numero)
            Catch
                tulos = 0
            End Try
        End If
        Return tulos
    End Function
    Public Function merkisto_MerkkijonoUnicodestaANSIksi(m As String) As String
        'Unicode merkistön muuttaminen ANSIksi
        Dim i As Integer
        Dim tulos As String
        tulos = ""
        If Len(m) > 0 Then
            For i = 1 To Len(m)
                Try

                    ' AscW gives the UTF-16 code, and Chr maps it back through the ANSI code page;
                    ' a code that Chr rejects becomes a space, so the output is always as long as
                    ' the input.
                    tulos = tulos & Chr(AscW(Mid(m, i, 1)))
                Catch
                    tulos = tulos & " "
                End Try
            Next
        End If
        Return tulos
    End Function
    ''' <summary>
    ''' Decodes tsto byte by byte through Chr and writes the text to "~unicode.tmp" under gAppPath,
    ''' never back to tsto; a missing tsto only shows a message box.
    ''' </summary>
    Public Sub merkisto_LueANSItiedostoUnicodeTiedostoksi(tsto As String)
        Dim tekstiANSI As String
        Dim tekstiUnicode As String
        Dim i As Integer
        Dim a As String
        Dim utmp As String

        tekstiANSI = ""
        i = 0
        a = ""
        tekstiUnicode = ""
        utmp = gAppPath & "~unicode.tmp"
        If Not System.IO.File.Exists(tsto) Then
            MsgBox("Tiedostoa " & tsto & " ei löydy")
            Exit Sub
        End If
        Using sp As New System.IO.BinaryReader(System.IO.File.Open(tsto, System.IO.FileMode.Open))
            ' FileMode.Create empties any earlier temporary file, so every call replaces its
            ' contents.
            Using out As New System.IO.BinaryWriter(System.IO.File.Open(utmp, System.IO.FileMode.Create))
                Do
                    Try
                        i = sp.ReadByte
                    Catch
                        Exit Do
                    End Try
                    a = Chr(i)
                    tekstiUnicode = tekstiUnicode & a
                Loop
                ' A BinaryWriter created without an encoding writes these characters as UTF-8,
                ' with no byte order mark.
                out.Write(tekstiUnicode.ToCharArray())
                out.Close()
            End Using
            sp.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Writes the text one character at a time, then a two-character terminator made of LF followed
    ''' by CR, in that order.
    ''' </summary>
    Public Sub merkisto_KirjoitaBinaaritiedostoon(sw As System.IO.BinaryWriter, teksti As String)
        Dim i As Integer
        Dim t, sana As String

        t = teksti
        If t.Length > 0 Then
            For i = 1 To t.Length
                sana = t.Substring((i - 1), 1)
                ' BinaryWriter.Write(String) puts a length prefix before each string, so every
                ' character in the stream is preceded by its own length byte.
                sw.Write(sana)
            Next
        End If
        sw.Write(vbLf & vbCr)
    End Sub
    ''' <summary>
    ''' Returns the monesko-th field (counting from 1) of rivi split on a one-character erotin; a
    ''' monesko of zero or less, or a field past the end, gives "".
    ''' </summary>
    Public Function fe_etsiSana(rivi As String, monesko As Integer, erotin As String) As Object
        On Error GoTo virhe
        Dim merkki, sana As String
        Dim laskuri, paikka As Long
        Dim laskuri3 As Integer
        sana = ""
        If monesko > 0 Then
            merkki = ""
            ' Padding the end with monesko + 1 delimiters ensures InStr always finds one: for "17
            ' August 2017" with monesko 2, the loop strips " 17 " and leaves "August 2017   ", and
            ' Left stops before the next space, giving "August".
            For laskuri3 = 1 To monesko + 1
                merkki = merkki & erotin
            Next
            sana = erotin & rivi & merkki
            For laskuri = 1 To monesko
                paikka = InStr(sana, erotin)
                ' Only one character is skipped after each match, which is why erotin must be one
                ' character long; two delimiters in a row yield an empty field.
                sana = Mid(sana, paikka + 1)
            Next
            paikka = InStr(sana, erotin)
            sana = Left(sana, paikka - 1)
        End If
        Return sana
' An error jumps here and the function returns Nothing instead of a string.
virhe:
    End Function
    ''' <summary>
    ''' Returns the monesko-th field counting from the right: for "a;b;c" with ";" a monesko of 1
    ''' gives "c" and a monesko of 2 gives "b".
    ''' </summary>
    Public Function fe_etsiSanaOik(rivi As String, monesko As Integer, erotin As String) As Object
        On Error GoTo virhe
        Dim merkki, sana As String
        Dim lask As Long
        Dim laskuri As Long = 0
        sana = ""

        For lask = Len(rivi) To 1 Step -1
            merkki = rivi.Substring((lask - 1), 1)
            If merkki = erotin Then
                laskuri += 1
                ' When rivi has fewer delimiters than monesko, the loop runs out and returns the
                ' leftmost field; with no delimiter at all it returns the whole of rivi. A monesko
                ' of 0 acts like 1.
                If laskuri >= monesko Then
                    Exit For
                Else
                    merkki = ""
                    sana = ""
                End If
            End If
            sana = merkki & sana
        Next

        Return sana
virhe:
    End Function

    ''' <summary>
    ''' Builds tab-separated text with an optional header of company name, period name and column
    ''' titles, then the first riveja rows, and replaces the clipboard contents with it.
    ''' </summary>
    Public Sub gridi_Leikepoydalle(grd As DataGridView, otsikot As Boolean, riveja As Integer)
        Dim rivi, sarake As Integer
        Dim tiedosto As String
        tiedosto = ""

        tiedosto = ""
        If otsikot = True Then
            tiedosto = tiedosto & gYrityksenNimi & vbTab
            tiedosto = tiedosto & vbCrLf
            tiedosto = tiedosto & gTilikaudenNimi & vbTab
            tiedosto = tiedosto & vbCrLf
            For sarake = 0 To grd.Columns.Count - 1
                tiedosto = tiedosto & grd.Columns.Item(sarake).HeaderText & vbTab
            Next
            tiedosto = tiedosto & vbCrLf
        End If
        ' riveja must not exceed the grid's row count and the grid needs at least one column, or
        ' grd.Item throws; a cell holding Nothing adds empty text.
        For rivi = 0 To riveja - 1
            ' The last column is written outside the loop so that data rows end without a trailing
            ' tab, unlike the header lines.
            For sarake = 0 To grd.Columns.Count - 2
                tiedosto = tiedosto & grd.Item(sarake, rivi).Value & vbTab
            Next
            sarake = grd.Columns.Count - 1
            tiedosto = tiedosto & grd.Item(sarake, rivi).Value
            tiedosto = tiedosto & vbCrLf
        Next
        Clipboard.Clear()
        Clipboard.SetText(tiedosto)
    End Sub

    ''' <summary>
    ''' Appends a tab-separated copy of the whole grid (company, period, titles, then every row) to
    ''' tsto and then opens the file with the program the system associates with it.
    ''' </summary>
    Public Sub gridi_Exceliin(grd As DataGridView, tsto As String)
        Dim rivi, sarake As Integer
        Dim tiedosto As String
        Dim sw As IO.StreamWriter
        ' The True argument appends, so exporting twice to the same path leaves two blocks in the
        ' file; Encoding.Unicode writes UTF-16.
        sw = My.Computer.FileSystem.OpenTextFileWriter(tsto, True, System.Text.Encoding.Unicode)
        tiedosto = ""
        tiedosto = ""
        tiedosto = tiedosto & gYrityksenNimi & vbTab
        sw.WriteLine(tiedosto)
        tiedosto = ""
        tiedosto = tiedosto & gTilikaudenNimi & vbTab
        sw.WriteLine(tiedosto)
        tiedosto = ""
        For sarake = 0 To grd.Columns.Count - 1
            tiedosto = tiedosto & grd.Columns.Item(sarake).HeaderText & vbTab
        Next
        sw.WriteLine(tiedosto)
        tiedosto = ""
        ' Rows.Count includes every row the grid holds, and each line ends with a tab.
        For rivi = 0 To grd.Rows.Count - 1
            For sarake = 0 To grd.Columns.Count - 1
                tiedosto = tiedosto & grd.Item(sarake, rivi).Value & vbTab
            Next
            sw.WriteLine(tiedosto)
            tiedosto = ""
        Next
        sw.Close()
        System.Diagnostics.Process.Start(tsto)
    End Sub
    ''' <summary>
    ''' Checks that text looks like an amount: signs, spaces and periods are removed, Summana
    ''' rewrites the result, and every remaining character must come from the allowed set.
    ''' </summary>
    Public Function onsumma(alkupsumma As String) As Boolean
        Dim sum As String
        Dim pp As Long
        sum = alkupsumma
        sum = fe_KorvaaMerkki(sum, "+", "")
        sum = fe_KorvaaMerkki(sum, "-", "")
        sum = fe_KorvaaMerkki(sum, " ", "")
        sum = fe_KorvaaMerkki(sum, ".", "")
        ' Summana treats the character third from the end as the decimal separator, so "1.234,56"
        ' becomes "1234,56" before the check.
        sum = Summana(sum)
        onsumma = True
        For pp = 1 To Len(sum)
            ' After Summana only digits, the inserted comma or other characters remain, so
            ' "12a,50" fails on "a"; empty input becomes "," and passes.
            If InStr("1234567890,. +-", Mid(sum, pp, 1)) = 0 Then
                onsumma = False
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Replaces every occurrence of merkki, rescanning from the start after each replacement, so
    ''' text created by a replacement is replaced again: "aaa" with "aa"→"a" becomes "a".
    ''' </summary>
    Public Function fe_KorvaaMerkki(teksti As String, merkki As String, uusimerkki As String) As String
        Dim tulos As String
        Dim ekamerkki As Long
        tulos = teksti
        Do
            ' merkki must not be empty or contained in uusimerkki; otherwise InStr keeps finding a
            ' match and the loop never ends.
            ekamerkki = InStr(tulos, merkki)
            If ekamerkki > 0 Then
                tulos = Microsoft.VisualBasic.Left(tulos, ekamerkki - 1) & uusimerkki & Microsoft.VisualBasic.Mid(tulos, ekamerkki + Len(merkki))
            End If
        Loop Until ekamerkki = 0
        Return tulos
    End Function
    ''' <summary>
    ''' Removes every space character, including those inside the text; tabs stay, and a Nothing
    ''' argument throws on apu.Length.
    ''' </summary>
    Public Function SisainenTrim(teksti As String) As String
        Dim lask As Integer
        Dim mk, m, apu As String
        apu = teksti
        m = ""
        mk = ""
        If apu.Length > 0 Then
            For lask = 0 To apu.Length - 1
                mk = apu.Substring(lask, 1)
                If mk <> " " Then
                    m = m & mk
                End If
            Next
        End If
        Return m
    End Function
    Public Function ilmanRivinvaihtoja(teksti As String) As String
        Dim lask As Integer
        Dim mk, m, apu As String
        ' Prefixing "" turns a Nothing argument into an empty string, so the function returns ""
        ' instead of throwing.
        apu = "" & teksti
        m = ""
        mk = ""
        If apu.Length > 0 Then
            For lask = 0 To apu.Length - 1
                mk = apu.Substring(lask, 1)
                If Asc(mk) <> 10 And Asc(mk) <> 13 Then
                    m = m & mk
                End If
            Next
        End If
        Return m
    End Function
    ''' <summary>
    ''' Returns the 1-based position of the last occurrence of etsittava, or 0 if there is none: for
    ''' "a.b.c" and "." the result is 4.
    ''' </summary>
    Public Function fe_cposr(tiedosto As String, etsittava As String) As Integer
        Static sijainti As Integer
        sijainti = InStr(tiedosto, etsittava)
        If sijainti > 0 Then
            Do While InStr(sijainti + 1, tiedosto, etsittava) > 0
                sijainti = InStr(sijainti + 1, tiedosto, etsittava)
            Loop

        End If
        Return sijainti
    End Function
    ''' <summary>
    ''' Keeps the last two characters as decimals after a comma, removes the character before them
    ''' as the old separator, and removes commas, periods and spaces from the rest: "1 234,56"
    ''' becomes "1234,56".
    ''' </summary>
    Public Function Summana(lahto As String) As String
        'Apufunktioita
        Dim m, tark As String
        Dim merkki As String
        Dim laskuri As Integer
        tark = lahto.Trim
        m = ""
        m = Microsoft.VisualBasic.Right(tark, 2)
        m = "," & m
        ' Starting at Length - 4 skips index Length - 3, the position taken to be the separator;
        ' text shorter than four characters produces only the comma and the last two characters.
        For laskuri = tark.Length - 4 To 0 Step -1
            merkki = tark.Substring(laskuri, 1)
            If merkki <> "," And merkki <> "." And merkki <> " " Then
                m = merkki & m
            End If
        Next
        Return m
    End Function
    ''' <summary>
    ''' Right-aligns teksti in a field of pituus spaces, so ("42", 5) gives "   42"; longer text
    ''' keeps its left pituus characters, or "" when pituus is zero or less.
    ''' </summary>
    Public Function oit(teksti As String, pituus As Integer) As String
        Dim tapu1 As String
        Static tulos As String
        On Error GoTo virhe
        ' Math.Max stops the pad count from going negative when teksti is longer than the field.
        tapu1 = New String(" ", Math.Max(0, pituus - Len(teksti)))
        tulos = Trim(tulos)
        If Not Len(teksti) > pituus Then
            tulos = tapu1 & teksti
        Else
            If pituus > 0 Then
                tulos = Left(teksti, pituus)
            Else
                tulos = ""
            End If
        End If
        Return tulos
virhe:
    End Function
    ''' <summary>
    ''' Pads teksti on the left with zeros, so ("7", 3) gives "007"; longer text keeps its rightmost
    ''' characters, so ("12345", 3) gives "345".
    ''' </summary>
    Public Function no(teksti As String, pituus As Integer) As String
        Dim tapu1 As String
        Dim erotus As Integer
        Static tulos As String
        On Error GoTo virhe
        erotus = pituus - teksti.Length
        tapu1 = New String("0", Math.Max(0, erotus))
        tulos = ""
        If Not teksti.Length > pituus Then
            tulos = tapu1 & teksti
        Else
            If pituus > 0 Then
                tulos = Right(teksti, pituus)
            Else
                tulos = ""
            End If
        End If
        Return tulos
virhe:
    End Function
    ''' <summary>
    ''' Right-aligns like oit, but overflowing text keeps its rightmost characters, and a "&gt;"
    ''' replaces the first of them when fe_yleisVal of the text is not zero.
    ''' </summary>
    Public Function oi(teksti As String, pituus As Integer) As String
        Dim tapu1 As String
        Static tulos As String
        On Error GoTo virhe
        tapu1 = New String(" ", Math.Max(0, pituus - teksti.Length))
        tulos = Trim(tulos)
        If Not teksti.Length > pituus Then
            tulos = tapu1 & teksti
        Else
            If pituus > 0 Then
                ' For "123456" in a field of 4 the result is ">456"; with pituus 1 only ">"
                ' remains.
                If fe_yleisVal(teksti) <> 0 Then
                    tulos = ">" & Right(teksti, pituus - 1)
                Else
                    tulos = Right(teksti, pituus)
                End If
            Else
                tulos = ""
            End If
        End If
        Return tulos
virhe:
    End Function
    ''' <summary>
    ''' Left-aligns teksti and fills with spaces to pituus, so ("abc", 5) gives "abc  "; longer text
    ''' is cut to its first pituus characters.
    ''' </summary>
    Public Function va(teksti As String, pituus As Integer) As String
        Dim tapu1, tapu2 As String
        On Error GoTo virhe
        ' With pituus zero or less tapu1 is never assigned, and the function returns Nothing.
        If pituus > 0 Then
            tapu1 = Left(teksti, pituus)
            If tapu1.Length < pituus Then
                tapu2 = New String(" ", pituus - tapu1.Length)
                tapu1 = tapu1 & tapu2
            End If
        End If
        Return tapu1
virhe:
    End Function
    ''' <summary>
    ''' Replaces the accented and Nordic letters listed below with plain ASCII letters, one
    ''' fe_KorvaaMerkki pass per letter; letters not listed pass through unchanged.
    ''' </summary>
    Public Function sepa_IlmanSkandeja(teksti As String) As String
        Static tulos As String
        On Error GoTo virhe
        tulos = teksti
        tulos = fe_KorvaaMerkki(tulos, "Å", "A")
        tulos = fe_KorvaaMerkki(tulos, "Ä", "A")
        tulos = fe_KorvaaMerkki(tulos, "Ö", "O")
        tulos = fe_KorvaaMerkki(tulos, "å", "a")
        tulos = fe_KorvaaMerkki(tulos, "ä", "a")
        tulos = fe_KorvaaMerkki(tulos, "ö", "o")
        tulos = fe_KorvaaMerkki(tulos, "á", "a")
        tulos = fe_KorvaaMerkki(tulos, "à", "a")
        tulos = fe_KorvaaMerkki(tulos, "é", "e")
        tulos = fe_KorvaaMerkki(tulos, "è", "e")
        tulos = fe_KorvaaMerkki(tulos, "ë", "e")
        tulos = fe_KorvaaMerkki(tulos, "ï", "i")
        tulos = fe_KorvaaMerkki(tulos, "í", "i")
        tulos = fe_KorvaaMerkki(tulos, "ì", "i")
        tulos = fe_KorvaaMerkki(tulos, "ó", "o")
        tulos = fe_KorvaaMerkki(tulos, "ò", "o")
        tulos = fe_KorvaaMerkki(tulos, "õ", "o")
        tulos = fe_KorvaaMerkki(tulos, "ü", "u")
        tulos = fe_KorvaaMerkki(tulos, "ú", "u")
        tulos = fe_KorvaaMerkki(tulos, "ù", "u")
        tulos = fe_KorvaaMerkki(tulos, "ý", "y")
        tulos = fe_KorvaaMerkki(tulos, "ÿ", "y")
        tulos = fe_KorvaaMerkki(tulos, "ñ", "n")
        tulos = fe_KorvaaMerkki(tulos, "â", "a")
        tulos = fe_KorvaaMerkki(tulos, "ê", "e")
        tulos = fe_KorvaaMerkki(tulos, "î", "i")
        tulos = fe_KorvaaMerkki(tulos, "ô", "o")
        tulos = fe_KorvaaMerkki(tulos, "û", "u")
        ' UCase produces the capital form of each accented letter, so capitals are mapped to
        ' capital base letters.
        tulos = fe_KorvaaMerkki(tulos, UCase("á"), UCase("a"))
        tulos = fe_KorvaaMerkki(tulos, UCase("à"), UCase("a"))
        tulos = fe_KorvaaMerkki(tulos, UCase("é"), UCase("e"))
        tulos = fe_KorvaaMerkki(tulos, UCase("è"), UCase("e"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ë"), UCase("e"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ï"), UCase("i"))
        tulos = fe_KorvaaMerkki(tulos, UCase("í"), UCase("i"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ì"), UCase("i"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ó"), UCase("o"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ò"), UCase("o"))
        tulos = fe_KorvaaMerkki(tulos, UCase("õ"), UCase("o"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ü"), UCase("u"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ú"), UCase("u"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ù"), UCase("u"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ý"), UCase("y"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ÿ"), UCase("y"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ñ"), UCase("n"))
        tulos = fe_KorvaaMerkki(tulos, UCase("â"), UCase("a"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ê"), UCase("e"))
        tulos = fe_KorvaaMerkki(tulos, UCase("î"), UCase("i"))
        tulos = fe_KorvaaMerkki(tulos, UCase("ô"), UCase("o"))
        tulos = fe_KorvaaMerkki(tulos, UCase("û"), UCase("u"))
        Return tulos
virhe:
    End Function
End Module
