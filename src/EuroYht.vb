' Shared helpers for the program's forms. They parse numbers typed with either decimal separator,
' cut a path down to its directory, check for digit-only text, read a key from an ini-style file,
' open a document through the Windows shell, and save and restore form control values in a text
' file. se_TallennaFormi writes one "Name = value" line per supported control, and se_LueFormi
' parses that same spacing and those same True/False and index strings back, so the two must
' change together. Several functions keep their working values in the module-level fields instead
' of locals, so overlapping calls share that state.
Imports System.IO

Module EuroYht
 ''' <summary>
 ''' Scratch fields shared across calls: fe_yleisVal uses d, j, n, g and l; fe_PaljasHakemisto uses
 ''' c, h and q; fe_LueIni2 uses i and p. All six names here are String, because in VB.NET a
 ''' trailing As covers every name in the list.
 ''' </summary>
 Dim d, i, k, l, n, p As String
 Dim g, h, c, j, q As Integer

    ''' <summary>
    ''' ANSI entry point of ShellExecute, so the strings are marshalled as single-byte text.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias _
     "ShellExecuteA" (ByVal hwnd As IntPtr, _
     ByVal lpOperation As String, ByVal lpFile As String, _
     ByVal lpParameters As String, ByVal lpDirectory As String, _
     ByVal nShowCmd As Integer) As IntPtr

    Private Declare Function GetDesktopWindow Lib "user32" () As IntPtr

    'Muuttuja exeName ei jättämisessä mukana

    Public Function StartExe(ByVal exeName As String, _
                                   ByVal DocName As String) As Long

        Dim hwnd As IntPtr

        hwnd = GetDesktopWindow()

        ' Opens DocName with the program registered for it, through the "Open" verb, with the
        ' desktop window as owner and show mode 1 (normal window); the shell's returned handle is
        ' widened to Long.
        StartExe = ShellExecute(hwnd, "Open", _
        DocName, "", "c:\mik4\winkp\softa", 1).ToInt64()

    End Function


''' <summary>
''' Turns text such as "+1234,33" or "1.234,56" into a Double by treating only the last '.' or ','
''' as the decimal point and dropping spaces and every earlier separator.
''' </summary>
Public Function fe_yleisVal(ByVal lukuMerkkijono As String) As Double

   'Tavoitteena on  +1234,33 310.00 135.00
    'Tavoitteena on  +1234.33   310.00 135.00

 On Error GoTo L9

 ' j starts as the total count of '.' and ',' characters, found by the two loops below.
 j = 0: d = lukuMerkkijono

L1:
' Each pass cuts d after its first '.', so the loop repeats once per dot; the comma loop below
' works the same way on a fresh copy.
If InStr(d, ".") > 0 Then j = j + 1: d = Right(d, Len(d) - InStr(d, "."))
If InStr(d, ".") > 0 Then GoTo L1

 d = lukuMerkkijono

L2:
If InStr(d, ",") > 0 Then j = j + 1: d = Right(d, Len(d) - InStr(d, ","))
If InStr(d, ",") > 0 Then GoTo L2

 ' n is rebuilt character by character; separators count j down, so only the one that brings j to
 ' 0, the last one, becomes ".".
 n = ""
 For g = 1 To Len(lukuMerkkijono)
 l = Mid$(lukuMerkkijono, g, 1)
 Select Case l

   Case " "

   Case ".", ","
   
   ' Example "1.234,56": j=2, the '.' makes j=1 and is dropped, the ',' makes j=0 and becomes ".",
   ' giving n = "1234.56".
   j = j - 1
    If j = 0 Then
     n = n & "."
    End If
    
   Case Else
   n = n & l

 End Select

 Next g
 ' Val reads up to the first character that is not part of a number, so trailing letters are
 ' ignored, and it returns 0 for an empty n.
 fe_yleisVal = Val(n)
 Exit Function

' Any runtime error makes the result 0 instead of raising.
L9:

fe_yleisVal = 0

 End Function

''' <summary>
''' Returns the path up to, but not including, its last backslash.
''' </summary>
Public Function fe_PaljasHakemisto(ByVal polku As String) As String

'polusta riisutaan hakemisto, jonka perään '\' tulee

 On Error GoTo L9

 ' c must be reset here because it is a module field, and a leftover -1 would skip the loop.
 c = 0 'osuma
 q = Len(polku)
 h = 0

While h < q And c = 0

 If Mid$(polku, q - h, 1) = "\" Then
  c = -1
 End If

 h = h + 1

End While

 ' h was raised once more after the match, so the backslash is excluded. Example "C:\a\b.txt": the
 ' match is at position 5, h ends at 6, and Left(…, 4) = "C:\a". With no backslash, h reaches q
 ' and the result is "".
 fe_PaljasHakemisto = Left(polku, q - h)

L9:

End Function

''' <summary>
''' Writes the form's control values to td in three passes: top-level controls, list box selections,
''' then the direct children of each GroupBox.
''' </summary>
Public Sub se_TallennaFormi(ByVal td As String, _
     ByVal f As Form)

 'Tallentaa formin asetukset tiedostoon td

  Dim hl As String, hlt As Boolean
  Dim i, j As Integer
  Dim opl As StreamWriter
  Dim b, c As Integer

  Dim x As CheckBox
  Dim z As ComboBox
  Dim y As RadioButton
  Dim listB As ListBox

  ' Any earlier file is deleted and the writer opens without append, so the file always holds only
  ' this save.
  hlt = File.Exists(td)
  If hlt = True Then Kill(td)
  opl = My.Computer.FileSystem.OpenTextFileWriter(td, False)

  For i = 0 To f.Controls.Count - 1

  j = -1

  ' Only TextBox, ComboBox, Label, RadioButton and CheckBox (or subclasses) get a line; each of
  ' them reaches a GoTo L1 below.
  If TypeOf (f.Controls(i)) Is TextBox Then
   j = -1
  ElseIf TypeOf (f.Controls(i)) Is ComboBox Then
   j = -1
  ElseIf TypeOf (f.Controls(i)) Is Label Then
   j = -1
  ElseIf TypeOf (f.Controls(i)) Is RadioButton Then
   j = -1
  ElseIf TypeOf (f.Controls(i)) Is CheckBox Then
   j = -1
  Else
   j = 0
  End If

    If j = -1 Then
       ' ComboBox stores SelectedIndex (-1 when nothing is selected); CheckBox and RadioButton
       ' store Checked as "True"/"False"; TextBox and Label store their Text.
       If TypeOf (f.Controls(i)) Is ComboBox Then 'tallennetaan indeksi
       z = (f.Controls(i))
       hl = f.Controls(i).Name & " = " & z.SelectedIndex
       opl.WriteLine(hl):       GoTo L1
       End If

       If TypeOf (f.Controls(i)) Is CheckBox Then 'Tallennetaan arvo
       x = (f.Controls(i))
       hl = f.Controls(i).Name & " = " & x.Checked
       opl.WriteLine(hl):       GoTo L1
       End If

       If TypeOf (f.Controls(i)) Is TextBox Then 'Tallennetaan arvo
       hl = f.Controls(i).Name & " = " & f.Controls(i).Text
       opl.WriteLine(hl): GoTo L1
       End If

      If TypeOf (f.Controls(i)) Is Label Then
      hl = f.Controls(i).Name & " = " & f.Controls(i).Text
       opl.WriteLine(hl): GoTo L1
      End If

       If TypeOf (f.Controls(i)) Is RadioButton Then
       y = (f.Controls(i))
       hl = f.Controls(i).Name & " = " & y.Checked
       opl.WriteLine(hl): GoTo L1
       End If

       If TypeOf (f.Controls(i)) Is GroupBox Then GoTo L1

      hl = ""
      opl.WriteLine(hl)

    End If

L1:
  Next i

' One line per list item, e.g. "lstX.GetSelected(3) = True"; ".GetSelected(" is 13 characters, the
' offset se_LueFormi uses to find the index.
For i = 0 To f.Controls.Count - 1

 If TypeOf (f.Controls(i)) Is ListBox Then

  listB = (f.Controls(i))
    If listB.Items.Count > 0 Then
      For b = 0 To listB.Items.Count - 1
       hl = listB.Name & ".GetSelected(" & b & ") = " & listB.GetSelected(b)
       opl.WriteLine(hl)
      Next b
    End If

 End If

 j = 0

Next i

 ' Only one level inside each GroupBox is visited, and CheckBoxes there are not in the accepted
 ' types, so they are not saved.
 For i = 0 To f.Controls.Count - 1

 If TypeOf (f.Controls(i)) Is GroupBox Then 'Groupboxin alla olevat elementit

  For c = 0 To f.Controls(i).Controls.Count - 1

    If TypeOf (f.Controls(i).Controls(c)) Is TextBox Then
     j = -1
    ElseIf TypeOf (f.Controls(i).Controls(c)) Is ComboBox Then
     j = -1
    ElseIf TypeOf (f.Controls(i).Controls(c)) Is Label Then
     j = -1
    ElseIf TypeOf (f.Controls(i).Controls(c)) Is RadioButton Then
     j = -1
    Else
     j = 0
    End If

    If j = -1 Then

    If TypeOf (f.Controls(i).Controls(c)) Is ComboBox Then 'tallennetaan indeksi
        z = (f.Controls(i).Controls(c))
         hl = f.Controls(i).Controls(c).Name & " = " & z.SelectedIndex
       Else
        If TypeOf (f.Controls(i).Controls(c)) Is TextBox Then 'tallennetaan teksti
         hl = f.Controls(i).Controls(c).Name & " = " & f.Controls(i).Controls(c).Text
         Else
          If TypeOf (f.Controls(i).Controls(c)) Is Label Then 'tallennetaan teksti
           hl = f.Controls(i).Controls(c).Name & " = " & f.Controls(i).Controls(c).Text
           Else
            If TypeOf (f.Controls(i).Controls(c)) Is RadioButton Then
            y = (f.Controls(i).Controls(c))
            hl = f.Controls(i).Controls(c).Name & " = " & y.Checked
          Else
            hl = ""
          End If

          End If
        End If
     End If

     opl.WriteLine(hl)
     j = 0

     End If

  Next c

   j = 0

 End If

 Next i

 opl.Close(): opl = Nothing

End Sub

''' <summary>
''' Applies the lines saved by se_TallennaFormi to f; kerta picks the subset: 1 restores top-level
''' controls, the lstPaivakirjat list and GroupBox children; 2 restores GroupBox combo boxes and the
''' lstKustannuspaikat list; 3 restores only the three named bank combo boxes. Other kerta values
''' apply nothing.
''' </summary>
Public Sub se_LueFormi(ByVal td As String, _
    ByVal f As Form, Optional ByVal kerta As Integer = 1)

'Lukee formin asetukset tiedostosta td

 Dim hl As String, st, st2 As String
 Dim i As Integer
 Dim ipl As StreamReader
 Dim ab As Long
 Dim ind As Integer, vv As Integer
 Dim x As TextBox
 Dim z As ComboBox
 Dim t As Label
 Dim y As RadioButton
 Dim w As CheckBox
 Dim listB As ListBox
 Dim asetus As Boolean
 Dim c1 As Control
 Dim x2 As TextBox
 Dim z2 As ComboBox
 Dim t2 As Label
 Dim y2 As RadioButton
 Dim x3 As Control
 Dim z3 As ComboBox
 Dim listB2 As ListBox
 Dim asetus2 As Boolean
 Dim c13 As Control
 Dim z5, z6, z7 As ComboBox

 ' A missing file leaves the form unchanged.
 If File.Exists(td) = False Then Exit Sub
 ipl = New StreamReader(td)

 Try

 ab = -1
 i = 0

 Do Until ipl.EndOfStream = True

      i = i + 1
      hl = ipl.ReadLine
      ind = InStr(hl, "=")

  If ind > 0 Then

      ' The name ends two characters before the first "=" and the value starts two after it,
      ' matching the " = " spacing. Example "txtA = abc": "=" at 6, st = "txtA", st2 = "abc". A
      ' line starting with "=" makes Left throw, which ends reading through the outer Catch.
      st = Left(hl, ind - 2)
      st2 = Mid(hl, ind + 2)

      If kerta = 1 Then

       For i = 0 To f.Controls.Count - 1
        If f.Controls(i).Name = st Then
          If TypeOf (f.Controls(i)) Is TextBox Then
           x = (f.Controls(i))
           x.Text = st2
           Else
           If TypeOf (f.Controls(i)) Is ComboBox Then
            z = (f.Controls(i))
            ' These top-level settings have no local Try: an index out of range throws, and the
            ' outer Catch stops reading the remaining lines.
            z.SelectedIndex = Val(st2)
          Else
          If TypeOf (f.Controls(i)) Is Label Then
            t = (f.Controls(i))
            t.Text = st2
          Else
        If TypeOf (f.Controls(i)) Is RadioButton Then
         y = (f.Controls(i))
         If st2 = "True" Then
          y.Checked = True: GoTo L1
         Else
          y.Checked = False: GoTo L1
         End If
        Else
         If TypeOf (f.Controls(i)) Is CheckBox Then
         w = (f.Controls(i))
         ' Any value other than "True" or "False" leaves the CheckBox unchanged.
         If st2 = "True" Then
          w.Checked = True: GoTo L1
         Else
          If st2 = "False" Then
           w.Checked = False: GoTo L1
          End If
         End If
        End If
       End If

          End If
         End If
        End If
       End If

L1:
     Next i

      For i = 0 To f.Controls.Count - 1

       If TypeOf (f.Controls(i)) Is ListBox Then

        If f.Controls(i).Name = "lstPaivakirjat" Then
         If st.Length >= f.Controls(i).Name.Length Then
          If f.Controls(i).Name = st.Substring(0, f.Controls(i).Name.Length) Then

           listB = (f.Controls(i))
            If listB.Items.Count > 0 Then

             ' Skips the name plus ".GetSelected(" to reach the index; Val("3)") stops at ')' and
             ' gives 3.
             vv = Val(st.Substring(f.Controls(i).Name.Length + 13))
        If st2 = "True" Then asetus = True Else asetus = False
              listB.SetSelected(vv, asetus)

             End If
          End If
         End If

        End If
       End If

      Next i

      For i = 0 To f.Controls.Count - 1

       If TypeOf (f.Controls(i)) Is GroupBox Then ' Groupboxin alla olevat elementit

        For Each c1 In f.Controls(i).Controls

         If c1.Name = st Then 'tärkeä 

          If TypeOf (c1) Is TextBox Then
           x2 = (c1): x2.Text = st2

           Else
           If TypeOf (c1) Is ComboBox Then
            z2 = (c1)
            ' Inside group boxes a bad index clears the selection instead of ending the read.
            Try
            z2.SelectedIndex = Val(st2)
            Catch
            z2.SelectedIndex = -1
            End Try

           Else
            If TypeOf (c1) Is Label Then
            t2 = (c1): t2.Text = st2
          Else
        If TypeOf (c1) Is RadioButton Then
         y2 = (c1)
          If st2 = "True" Then
          y2.Checked = True: GoTo L31
         Else
          y2.Checked = False: GoTo L31
         End If
        End If

                 End If
              End If
         End If
        End If

L31:    Next

       End If 'GroupBox

              Next i

      Else

     ' Second pass restores selections that depend on earlier ones; list selection errors here are
     ' swallowed.
     If kerta = 2 Then

   '************************************************************************
     For i = 0 To f.Controls.Count - 1

       If TypeOf (f.Controls(i)) Is GroupBox Then
        For Each x3 In f.Controls(i).Controls
         If x3.Name = st Then
          If TypeOf (x3) Is ComboBox Then
            z3 = (x3)
            Try
            z3.SelectedIndex = Val(st2)
            Catch
            z3.SelectedIndex = -1
            End Try
          End If
       End If

        Next
    End If
  Next
 '************************************************************************

       For i = 0 To f.Controls.Count - 1

       If TypeOf (f.Controls(i)) Is ListBox Then

        If f.Controls(i).Name = "lstKustannuspaikat" Then
         If st.Length >= f.Controls(i).Name.Length Then
          If f.Controls(i).Name = st.Substring(0, f.Controls(i).Name.Length) Then

           listB2 = (f.Controls(i))
            If listB2.Items.Count > 0 Then

             vv = Val(st.Substring(f.Controls(i).Name.Length + 13))
             If st2 = "True" Then asetus2 = True Else asetus2 = False
            Try
              listB2.SetSelected(vv, asetus2)
               Catch
               End Try

             End If
          End If
         End If

        End If
       End If

      Next i

    Else

     ' The extra comparison of st with a fixed name limits this mode to those three combo boxes.
     If kerta = 3 Then

      For i = 0 To f.Controls.Count - 1

       If TypeOf (f.Controls(i)) Is GroupBox Then ' Groupboxin alla olevat elementit

        For Each c13 In f.Controls(i).Controls
         If c13.Name = "cboPankki" And st = "cboPankki" Then 'tärkeä
         If TypeOf (c13) Is ComboBox Then
            z5 = (c13)
             Try
            z5.SelectedIndex = Val(st2)
            Catch
            z5.SelectedIndex = -1
            End Try
          End If
         End If
        Next

        For Each c13 In f.Controls(i).Controls

         If c13.Name = "cboVerkkopankkimuoto" And st = "cboVerkkopankkimuoto" Then 'tärkeä
         If TypeOf (c13) Is ComboBox Then
            z6 = (c13)
             Try
            z6.SelectedIndex = Val(st2)
            Catch
            z6.SelectedIndex = -1
            End Try
          End If
         End If
        Next

        For Each c13 In f.Controls(i).Controls

         If c13.Name = "cboKopiointitapa" And st = "cboKopiointitapa" Then 'tärkeä
         If TypeOf (c13) Is ComboBox Then
            z7 = (c13)
            Try
            z7.SelectedIndex = Val(st2)
            Catch
            z7.SelectedIndex = -1
            End Try
          End If
         End If
        Next

       End If 'GroupBox

              Next i

           End If

          End If

     End If

  End If

 Loop
 ipl.Close(): ipl = Nothing

 Catch

 ' Any unhandled exception above ends the read and closes the reader; values already applied stay.
 ipl.Close(): ipl = Nothing

 End Try

End Sub

''' <summary>
''' True when every character is a digit or '-', at any position, so "1-2" passes; an empty string
''' returns False because the loop never runs.
''' </summary>
Public Function fe_vainNumeroitaTaiMiinus(ByVal a As String) As Boolean

 Dim j As Integer

 For j = 0 To a.Length - 1
  Select Case a.Substring(j, 1)
   Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "-"
   fe_vainNumeroitaTaiMiinus = True
   Case Else
   fe_vainNumeroitaTaiMiinus = False: Exit Function
  End Select

 Next

End Function

''' <summary>
''' Same check without '-'; an empty string also returns False.
''' </summary>
Public Function fe_vainNumeroita(ByVal a As String) As Boolean

 Dim j As Integer

 For j = 0 To a.Length - 1
  Select Case a.Substring(j, 1)
   Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
   fe_vainNumeroita = True
   Case Else
   fe_vainNumeroita = False: Exit Function

  End Select

 Next

End Function

''' <summary>
''' Returns the text after "key=" on the first matching line of the file, or "" when no line matches
''' or the file cannot be read.
''' </summary>
Public Function fe_LueIni2(ByVal tiedosto As String, ByVal lohko As String,
                           ByVal avain As String) As String

    'Funktio lukee avaimen arvon *.ini-tiedostosta

    On Error GoTo L0

    ' Example: avain " Polku " gives the prefix "Polku=", so a line read as "Polku=abc" returns
    ' "abc".
    i = Trim(avain) & "="
    EuroYht.p = ""

    Dim y As Integer
    Dim lines() As String
    lines = System.IO.File.ReadAllLines(tiedosto)
    Dim frn As String

    For y = LBound(lines) To UBound(lines)

        frn = lines(y)
        ' Lines are compared after SisainenTrim, and StartsWith is case-sensitive.
        frn = SisainenTrim(frn)

        If frn.StartsWith(EuroYht.i) Then
            EuroYht.p = frn.Substring(Len(EuroYht.i))
            Exit For
        End If

    Next

    Return EuroYht.p

L0:
    ' Reached only through On Error, e.g. when the file is missing.
    Return ""

End Function

End Module
