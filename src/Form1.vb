' Imports bank statements from MT940 text files and writes them as cash/bank reports into CDN
' company databases. Button_Wczytaj_Click calls Wczytaj_PLIK_PROFFICE_MT940, which reads one file
' or every .txt file of a folder and splits it into statements and transaction elements. These
' fill Dokumenty_MT940_Wyciagi and the flat list Dokumenty_MT940_Wyciagi_Pozycje, which the two
' grids show. Button_Zapisz_Click then runs Zapisz_PLIK, which logs in to each database the
' statements name and calls Dodaj_Raporty. Dodaj_Raporty creates one report per statement and
' calls Dodaj_Zapisy to add one entry per element. The card-statement register choice is
' recognised in each method but does no work.
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.JK_Struktury
Imports JK_Bibliotekax_4.JK_Struktury.JK_Sql
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_Form_Status
Imports JK_Bibliotekax_4.JK_Module_Optima
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.module_jk_progres
Imports JK_Bibliotekax_4.JK_Reduktor_Pamieci
Imports JK_Bibliotekax_4.JK_Struktury.JK_MT940_Wyciagi_Class
Public Class Form1

    Public GenerujDokumenty_BLAD As Boolean = False
    Public JK_Progres As New JK_Bibliotekax_4.JK_Progress
    Public _load As Boolean = True

    ''' <summary>
    ''' Holds every statement parsed by the last load. Its Lista_Baz_CDN drives Zapisz_PLIK, and
    ''' Oddaj_Wyciagi_per_Nazwa_Bazy_CDN feeds Dodaj_Raporty. A new instance replaces it on every
    ''' load.
    ''' </summary>
    Public Dokumenty_MT940_Wyciagi As New JK_MT940_Wyciagi
    ''' <summary>
    ''' Flat list of the elements of all statements, used for the lower grid. The same elements also
    ''' sit inside each statement's Pozycje.
    ''' </summary>
    Public Dokumenty_MT940_Wyciagi_Pozycje As New List(Of JK_MT940_Pozycja_Element)

    Public _Acc_OObId As Integer = -1

    Public JKDGV As JKDGV_Class
    Public JKDGV_Pozycje As JKDGV_Class

    Public Sub New()
        InitializeComponent()
        ' Registers the two document-definition symbols, with defaults BP and BW. Dodaj_Zapisy
        ' reads them back through Rejestr_Odczytaj under these exact names, so the strings must
        ' stay identical in both places.
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew("Symbol dokumentu przychodowego", "BP", "Ustawienia KB")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew("Symbol dokumentu rozchodowego", "BW", "Ustawienia KB")
        JK_Bibliotekax_4.JK_Funkcje_Graficzne.JK_Dodaj_Handler_MouseEnter_Leave(Me)
        ' These two module flags are set before Ustal_Connection runs, so the connection setup
        ' sees them.
        JK_Bibliotekax_4.Module_JK_Tabele._Wspolpraca_Z_Optima = True
        JK_Bibliotekax_4.Module_JK_Tabele._Sprawdzac_Wersje = False
        JK_Bibliotekax_4.Module_JK_Tabele.Ustal_Connection(Me, True, "KB;KP", True)
        ' The form's Tag is tested right after the connection setup. When it is False the
        ' application ends at once, before the form is ever shown.
        If Me.Tag = False Then End
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SS_Dolny.Visible = True
        SS_Gorny.Visible = True
        _Czy_Wersja_Demo = _Czy_Wersja_Demo
        _Licencja_WersjaNr = _Licencja_WersjaNr
        JK_Rejestry.Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)

        ' Fills the company-database combo, which is then disabled because Zapisz_PLIK selects the
        ' database itself for each group of statements.
        JK_Wielofirmowosc_Module.JK_OPT_Wielofirmowosc(Me, False)
        ComboBox_Bazy_Wielofirmowosc.Enabled = False
        My.Application.DoEvents()
        ' Index 0 makes the first register active. Every parsing and saving method branches on
        ' ComboBox_Rejestr.Text, so this text must match the strings tested there.
        ComboBox_Rejestr.SelectedIndex = 0


        ' Binds the upper grid to the statement collection as a single structure object. The grid
        ' receives this first, empty instance, and each load creates a new one, so
        ' Button_Wczytaj_Click passes the current instance to Odswiez_DGV.
        JKDGV = New JKDGV_Class(DGV, New JKDGV_Class.Kolumny_Class,
                                        New CheckBox With {.Name = "CheckBox_EditOnGrid", .Checked = False},
                                        Nothing, Nothing, Nothing,
                                        New CheckBox With {.Name = "CheckBox_AutoSzukanie", .Checked = True},
                                        New Button With {.Name = "Button_Odswiez"},
                                        True,
                                        Nothing, Nothing, Nothing, Nothing, Nothing,
                                        JKDGV_Class.DataSource_Type_Enum.Struktura,
                                        Nothing, Nothing, "", "", False, -1, Nothing,
                                        Dokumenty_MT940_Wyciagi)

        ' Binds the lower grid to the flat element list in the same way, with the
        ' list-of-structures source type.
        JKDGV_Pozycje = New JKDGV_Class(DGV_Pozycje, New JKDGV_Class.Kolumny_Class,
                                        New CheckBox With {.Name = "CheckBox_EditOnGrid", .Checked = False},
                                        Nothing, Nothing, Nothing,
                                        New CheckBox With {.Name = "CheckBox_AutoSzukanie", .Checked = True},
                                        New Button With {.Name = "Button_Odswiez"},
                                        True,
                                        Nothing, Nothing, Nothing, Nothing, Nothing,
                                        JKDGV_Class.DataSource_Type_Enum.Lista_Struktur,
                                        Nothing, Nothing, "", "", False, -1, Nothing,
                                        Dokumenty_MT940_Wyciagi_Pozycje)

        _load = False
        TSL_Status.Visible = True
        TSL_Status.Text = ""
    End Sub

    ''' <summary>
    ''' Returns the currently selected database name in upper case. The account number passed in
    ''' does not change the result, so every statement of a load gets the database shown in the
    ''' combo.
    ''' </summary>
    Public Function Odszukaj_Baze_CDN_by_NrRachunku(ByVal NrRachunku_Bankowego As String) As String
        oo()
        Return ComboBox_Bazy_Wielofirmowosc.Text.ToUpper
    End Function

    Private Sub Wczytaj_PLIK_PROFFICE_MT940()

        If ComboBox_Rejestr.Text = "Pekao SA (PROFFICE MT940)" Then
            Button_Zapisz.Text = "Rozpocznij import"
            Button_Zapisz.Enabled = False
            ' Starts as an empty array. It stays empty when the dialog is cancelled, and the file
            ' loop below then does nothing.
            Dim NazwyPlikow(-1) As String

            Dim Ostatnia As String = (Rejestr_Odczytaj_DopiszJakNieMa("Ostatnio użyta ścieżka", ""))
            Ostatnia = IIf(Ostatnia.Trim <> "", JK_LastChar(Ostatnia.Trim, "\"), "")
            ' With CheckBox1 unchecked, one file is picked. With it checked, a folder is picked
            ' and every .txt file directly in that folder is read.
            If CheckBox1.Checked = False Then
                OpenFileDialog1.InitialDirectory = Ostatnia
                OpenFileDialog1.Filter = "Plik MT940 txt|*.txt|Plik MT940 inne pliki|*.*"
                OpenFileDialog1.FileName = "*.txt"
                OpenFileDialog1.ShowDialog()
                ' A cancelled dialog leaves the preset mask in FileName, and that is how
                ' cancellation is detected here.
                If OpenFileDialog1.FileName <> "*.txt" And OpenFileDialog1.FileName <> "*.*" Then
                    ' Stores only the folder part by cutting the file name out of the full path,
                    ' so folder\name.txt is stored as folder\.
                    JK_Rejestry.Rejestr_Zapisz("Ostatnio użyta ścieżka", OpenFileDialog1.FileName.Replace(OpenFileDialog1.SafeFileName, ""), False)
                    ReDim NazwyPlikow(0)
                    NazwyPlikow(0) = OpenFileDialog1.FileName
                End If
            Else
                FolderBrowserDialog1.SelectedPath = Ostatnia
                If FolderBrowserDialog1.ShowDialog() <> DialogResult.OK Then FolderBrowserDialog1.SelectedPath = ""
                If FolderBrowserDialog1.SelectedPath.Trim <> "" Then
                    JK_Rejestry.Rejestr_Zapisz("Ostatnio użyta ścieżka", FolderBrowserDialog1.SelectedPath.Trim, False)
                    NazwyPlikow = System.IO.Directory.GetFiles(FolderBrowserDialog1.SelectedPath, "*.txt")
                End If
            End If

            Me.Refresh()

            ' Each load discards statements from earlier loads, even when no file was chosen.
            Dokumenty_MT940_Wyciagi = New JK_MT940_Wyciagi()
            Dokumenty_MT940_Wyciagi_Pozycje = New List(Of JK_MT940_Pozycja_Element)

            For Each Nazwa_Pliku As String In NazwyPlikow
                If CheckBox1.Checked = False Then
                    ' Shows the file name after the last backslash on the import button.
                    Button_Zapisz.Text = "Rozpocznij import (" & Mid(Nazwa_Pliku, InStrRev(Nazwa_Pliku, "\") + 1) & ")"
                End If


                Try
                    ' Files are decoded with code page 852 (DOS Latin-2), so Polish letters in the
                    ' descriptions are read correctly.
                    Dim FileReader = My.Computer.FileSystem.OpenTextFileReader(Nazwa_Pliku, System.Text.Encoding.GetEncoding("ibm852"))
                    Dim Plik As String = FileReader.ReadToEnd()
                    FileReader.Close()

                    Dim Plik_A As String = Plik.Trim


                    ' Each pass handles one statement. Plik_A is advanced to the next ':20:' tag,
                    ' and the tail trimmed at the end of the pass makes the next search move on.
                    Do While InStr(Plik_A, ":20:") > 0
                        Plik_A = Mid(Plik_A, InStr(Plik_A, ":20:"))
                        ' The statement ends where the next ":20:" starts, so no tag of the next
                        ' statement is read into this one.
                        Dim Lin As String = Mid(Plik_A, 1, IIf(InStr(5, Plik_A, ":20:") > 0, InStr(5, Plik_A, ":20:") - 1, Len(Plik_A)))

                        Dim Wyciag As New JK_MT940_Wyciagi_Class.JK_MT940_Wyciag()
                        ' Skips ':25:' and one more character. The account number is then taken
                        ' from the third character on, so three characters after the tag are
                        ' dropped in total.
                        Lin = Mid(Lin, InStr(Lin, ":25:") + 5)
                        If InStr(Lin, ":28:") > 0 Then
                            Wyciag.Numer_Rachunku = Mid(Lin, 3, InStr(Lin, ":28:") - 3).Trim
                            Lin = Mid(Lin, InStr(Lin, ":28:") + 4)
                        Else
                            oo()
                        End If
                        ' Statements without an account number still get the selected database
                        ' name, so Nazwa_Bazy_CDN is set on both paths.
                        Wyciag.Nazwa_Bazy_CDN = IIf(Not IsNothing(Wyciag.Numer_Rachunku), Odszukaj_Baze_CDN_by_NrRachunku(Wyciag.Numer_Rachunku), ComboBox_Bazy_Wielofirmowosc.Text.ToUpper)

                        If InStr(Lin, ":60F:") > 0 Then
                            ' The text between ':28:' and ':60F:' becomes the statement number.
                            Wyciag.Numer_Wyciągu = (Mid(Lin, 1, InStr(Lin, ":60F:") - 1)).Trim()
                            Lin = Mid(Lin, InStr(Lin, ":60F:"))
                            If InStr(Lin, ":61:") > 0 Then
                                ' Skips ':60F:' (5 characters) plus 10 more: the debit/credit
                                ' mark, the six-digit date and the three-letter currency of the
                                ' opening-balance field. Lin then begins at the amount.
                                Lin = Mid(Lin, 16)

                                ' A length of the tag position minus 3 drops the two characters
                                ' just before ':61:', which are the line break, so the balance
                                ' text ends at the amount.
                                Wyciag.Saldo_Otwarcia = (Mid(Lin, 1, InStr(Lin, ":61:") - 3)).Trim()
                            Else
                                oo()
                            End If
                        Else
                            oo()
                        End If
                        If InStr(Lin, ":61:") > 0 Then
                            Lin = Mid(Lin, InStr(Lin, ":61:"))
                            Dim PozycjeOpis As String = Lin
                            ' Cuts the transaction text at the first line starting with '-'. The
                            ' loop below runs only while ':62F:' is still inside this text.
                            If InStr(PozycjeOpis, vbCrLf & "-") > 0 Then
                                PozycjeOpis = Mid(PozycjeOpis, 1, InStr(Lin, vbCrLf & "-") - 1)
                            End If
                            Dim Pozycja As New JK_MT940_Wyciagi_Class.JK_MT940_Pozycja()

                            ' Each pass parses one ':61:' transaction with its ':86:' description,
                            ' then moves PozycjeOpis to the next ':61:'. After the last
                            ' transaction it moves past ':62F:', which ends the loop.
                            Do While (InStr(PozycjeOpis, ":61:") > 0 And InStr(PozycjeOpis, ":62F:") > 0)

                                Dim Index As Integer
                                Try
                                    Dim Element As New JK_MT940_Wyciagi_Class.JK_MT940_Pozycja_Element()


                                    ' Example: if the next ':61:' starts at position 120 of
                                    ' PozycjeOpis, it is found at 116 in the text from position 5,
                                    ' so Index is 123. txt_pom then runs through that whole tag,
                                    ' and the cut at Index minus 3 starts PozycjeOpis at 120.
                                    If InStr(Mid(PozycjeOpis, 5), ":61:") > 0 Then
                                        Index = InStr(Mid(PozycjeOpis, 5), ":61:") + 7

                                    ElseIf InStr(PozycjeOpis, ":62F:") > 0 Then
                                        ' For the last transaction, Index points 3 characters past
                                        ' the end of ':62F:'. The cut at Index minus 3 therefore
                                        ' starts right after the tag, and no ':62F:' remains.
                                        Index = InStr(PozycjeOpis, ":62F:") + 8
                                    End If
                                    Dim txt_pom = Mid(PozycjeOpis, 1, Index).Trim

                                    ' txt_pom starts with ':61:', so characters 5 to 10 are the
                                    ' YYMMDD value date, and the year gets the prefix 20.
                                    Element.Data_Waluty = CDate("20" & Mid(txt_pom, 5, 2) &
                                                                "-" & Mid(txt_pom, 7, 2) &
                                                                "-" & Mid(txt_pom, 9, 2))

                                    txt_pom = Mid(txt_pom, 11)
                                    ' Characters 11 to 14 are the MMDD entry date, combined with
                                    ' the year of the value date, or the year next to it when
                                    ' that puts the two dates more than half a year apart.
                                    Element.Data_Ksiegowania = CDate(Year(Element.Data_Waluty) & "-" & Mid(txt_pom, 1, 2) & "-" & Mid(txt_pom, 3, 2))
                                    ' Example: an entry date that comes out 200 days after the
                                    ' value date is moved back one year.
                                    If DateDiff(DateInterval.Day, Element.Data_Waluty, Element.Data_Ksiegowania) > 183 Then Element.Data_Ksiegowania = Element.Data_Ksiegowania.AddYears(-1)
                                    ' Example: a difference of -350 days is below -183, so one
                                    ' year is added.
                                    If DateDiff(DateInterval.Day, Element.Data_Waluty, Element.Data_Ksiegowania) < -183 Then Element.Data_Ksiegowania = Element.Data_Ksiegowania.AddYears(1)
                                    ' Skips the four MMDD characters. The next step skips six more
                                    ' before the direction mark is read.
                                    txt_pom = Mid(txt_pom, 5)

                                    txt_pom = Mid(txt_pom, 7)
                                    ' A 'C' mark makes the element a receipt (Wplata). Any other
                                    ' character makes it a payment (Wyplata).
                                    Element.Kierunek = IIf(Mid(txt_pom, 1, 1).Trim.ToUpper = "C", JK_MT940_Pozycja_Element.Kierunek_Kwoty.Wplata, JK_MT940_Pozycja_Element.Kierunek_Kwoty.Wyplata)
                                    txt_pom = Mid(txt_pom, 2)
                                    '---------
                                    'Rozchód przy waliucię N00 jest w Złotych krajowych
                                    If Mid(txt_pom, 1, 3) <> "N00" Then
                                        Element.Litera_Kodu_Waluty = Mid(txt_pom, 1, 13)
                                    End If
                                    ' Three characters are skipped on both branches, so the amount
                                    ' must start right after them.
                                    txt_pom = Mid(txt_pom, 4)

                                    ' The amount is the text up to the first 'N', where the
                                    ' transaction code starts. For example, '150,00N641' yields
                                    ' 150,00, which CDbl reads with the current culture's decimal
                                    ' separator.
                                    Element.Kwota = CDbl(Mid(txt_pom, 1, InStr(txt_pom, "N") - 1))

                                    txt_pom = Mid(txt_pom, InStr(txt_pom, "N"))
                                    ' The transaction code is the 'N' and the three characters
                                    ' after it.
                                    Element.Kod_Tranzakcji = Mid(txt_pom, 1, 4).Trim
                                    txt_pom = Mid(txt_pom, 5)

                                    ' Text before '//' becomes the customer reference, and text
                                    ' after it up to ':86:' becomes the bank reference. Without
                                    ' '//', both get the same text up to ':86:'.
                                    If InStr(txt_pom, "//") > 0 Then
                                        'NOWE//ADF2019090100000/4
                                        Element.Referencje_klienta = Mid(txt_pom, 1, InStr(txt_pom, "//") - 1).Trim
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "//") + 2)
                                        Element.Referencje_banku = Mid(txt_pom, 1, InStr(txt_pom, ":86:") - 1).Trim
                                    Else
                                        Element.Referencje_klienta = Mid(txt_pom, 1, InStr(txt_pom, ":86:") - 1).Trim
                                        Element.Referencje_banku = Mid(txt_pom, 1, InStr(txt_pom, ":86:") - 1).Trim


                                    End If
                                    ' Moves past ':86:' and then four more characters before
                                    ' searching for the '^' sub-fields.
                                    txt_pom = Mid(txt_pom, InStr(txt_pom, ":86:") + 4)
                                    txt_pom = Mid(txt_pom, 5)


                                    Dim Dodatkowy_opis As String = ""
                                    ' Sub-fields ^00 and ^20 to ^28 are appended in this order,
                                    ' separated by spaces. Each ends at the next '^', otherwise at
                                    ' ':61:' or ':62F:', otherwise after at most 100000
                                    ' characters. Each search continues after the previous tag, so
                                    ' a tag placed earlier in the text than one already read is
                                    ' not found.
                                    If InStr(txt_pom, "^00") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^00") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^20") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^20") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^21") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^21") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^22") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^22") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^23") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^23") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^24") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^24") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^25") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^25") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^26") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^26") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^27") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^27") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^28") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^28") + 3)
                                        Dodatkowy_opis = JK_Czy_Puste(Dodatkowy_opis, " ", True) & Mid(txt_pom, 1, IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000))) - 1).Trim
                                    End If
                                    If InStr(txt_pom, "^38") > 0 Then
                                        txt_pom = Mid(txt_pom, InStr(txt_pom, "^38") + 3)
                                        ' ^38 fills the counterparty account, cut first at ':26:',
                                        ' then at '^', ':61:' or ':62F:'. Dodaj_Zapisy uses this
                                        ' account to look up the counterparty.
                                        Element.Rachunek_Klienta = Mid(txt_pom, 1, IIf(InStr(txt_pom, ":26:") > 0, InStr(txt_pom, ":26:"), IIf(InStr(txt_pom, "^") > 0, InStr(txt_pom, "^"), IIf(InStr(txt_pom, ":61:") > 0, InStr(txt_pom, ":61:"), IIf(InStr(txt_pom, ":62F:") > 0, InStr(txt_pom, ":62F:"), 100000)))) - 1).Trim
                                    End If

                                    Element.Dodatkowy_opis = Dodatkowy_opis.Trim
                                    Pozycja.Dodaj_Element_Pozycji(Element)

                                Catch ex As Exception
                                    JK_Progres_Ukryj(JK_Progres)
                                    JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Blad, JK_Funkcje_Graficzne._Ikona.Blad, "Błąd", ex.Message, "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                                End Try
                                If PozycjeOpis.Length > 4 Then PozycjeOpis = Mid(PozycjeOpis, Index - 3)


                            Loop
                            ' Each statement gets one Pozycja holding all its elements, and the
                            ' same elements are added to the flat grid list.
                            Wyciag.Dodaj_Pozycje(Pozycja)
                            Dokumenty_MT940_Wyciagi_Pozycje.AddRange(Pozycja.Elementy)
                        Else
                            ' Without ':61:', no transactions are read, and Saldo_Opening takes
                            ' all text up to ':62F:' with line breaks turned into spaces.
                            Wyciag.Saldo_Otwarcia = (Mid(Lin, 1, InStr(Lin, ":62F:") - 1)).Trim().Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " ")
                        End If
                        ' Lin now starts right after ':62F:'.
                        Lin = Mid(Lin, InStr(Lin, ":62F:") + 5)

                        ' The closing balance skips the mark, date and currency (10 characters)
                        ' and ends at ':64:'.
                        Wyciag.Saldo_Koncowe = (Mid(Mid(Lin, 11), 1, InStr(Mid(Lin, 11), ":64:") - 1)).Trim()

                        ' The statement date comes from the closing balance: characters 2 to 7,
                        ' after the one-character mark, hold YYMMDD.
                        Wyciag.Data_Wyciagu = CDate("20" & Mid(Lin, 2, 2) & "-" & Mid(Lin, 4, 2) & "-" & Mid(Lin, 6, 2))

                        Dokumenty_MT940_Wyciagi.DodajWyciag(Wyciag)
                        ' Dropping the first three characters breaks the current tag, so ':20:ABC'
                        ' becomes ':ABC' and the next search finds the following statement.
                        If Plik_A.Length > 4 Then
                            Plik_A = Mid(Plik_A, 4).Trim
                        Else
                            Plik_A = ""
                        End If

                    Loop
                    ' Import is enabled once a file has been parsed without an exception reaching
                    ' this level.
                    Button_Zapisz.Enabled = True
                Catch ex As Exception
                    JK_Progres_Ukryj(JK_Progres)
                    JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Blad, JK_Funkcje_Graficzne._Ikona.Blad, "Błąd", ex.Message, "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                End Try
                JK_Progres_Ukryj(JK_Progres)
            Next

            oo()
        ElseIf ComboBox_Rejestr.Text = "ING (wyciąg z kart)" Then


        End If

    End Sub

    Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj.Click

        Button_Zapisz.Text = "Rozpocznij import"

        Wczytaj_PLIK_PROFFICE_MT940()


        ' Filters are removed before refreshing. The current collections are passed in because the
        ' grids were bound to earlier instances.
        JKDGV.Usun_Filtry_DGV()
        JKDGV.Odswiez_DGV(True, Dokumenty_MT940_Wyciagi.Wyciagi, False)

        JKDGV_Pozycje.Usun_Filtry_DGV()
        JKDGV_Pozycje.Odswiez_DGV(True, Dokumenty_MT940_Wyciagi_Pozycje, False)
    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        ' Clears the JK_Stat rows for this application and computer name, with quotes doubled
        ' inside the literals, before the new status log starts.
        Tabela_WykonajPolecenie("Delete from dbo.JK_Stat where STAT_Aplikacja ='" & My.Application.Info.AssemblyName.Trim().Replace("'", "''") & "' and STAT_Stanowisko ='" & My.Computer.Name.Trim().Replace("'", "''") & "'", True, 0)
        Form_Status_Zamknij_Okno()
        Form_Status_Dodaj_Opis_Ustaw_Baza_KNF(True)
        Zapisz_PLIK()
        Form_Status_Dodaj_Opis("#ZKoniec importu.", False, "", False, False)
    End Sub

    Private Sub Zapisz_PLIK()
        Me.Enabled = False
        ' The selection is cleared first, so each database is then picked by its key text inside
        ' the loop.
        ComboBox_Bazy_Wielofirmowosc.SelectedIndex = -1
        ' One pass per database name collected from the parsed statements.
        For Each Nazwa_Bazy_CDN As String In Dokumenty_MT940_Wyciagi.Lista_Baz_CDN
            Dim Baza_Znaleziona As Boolean = False

            For Each pozycja As System.Collections.DictionaryEntry In ComboBox_Bazy_Wielofirmowosc.Items
                ' Items are DictionaryEntry pairs. The key is upper-cased and trimmed, compared
                ' with the name, and the first match is selected.
                If pozycja.Key.ToUpper.Trim = Nazwa_Bazy_CDN.ToUpper Then

                    ComboBox_Bazy_Wielofirmowosc.Text = pozycja.Key
                    Baza_Znaleziona = True
                    Exit For
                Else
                    oo()
                End If
            Next
            If Baza_Znaleziona = True Then
                ' Logs in to the KB module of the selected database with a new application object.
                ' Reports are added only when login succeeds, while logout runs in both cases.
                If JK_CDN_Logowanie_OPT("KB", ComboBox_Bazy_Wielofirmowosc, New CDNBase.ApplicationClass(), JK_OPT_Login, False, Nothing, False) = True Then
                    Form_Status_Dodaj_Opis("#Z      Aktywna baza: " & ComboBox_Bazy_Wielofirmowosc.SelectedItem.value, False, "", False, False)
                    Dodaj_Raporty(Nazwa_Bazy_CDN)
                    Button_Zapisz.Enabled = False
                End If
                Wylogowanie(Nothing, False)
                Application.DoEvents()
            Else
                ' A name with no matching combo item is reported with a CDN_ prefix, and its
                ' statements are not written.
                Form_Status_Dodaj_Opis("#CNie znalazłem bazy: " & ("CDN_" & Nazwa_Bazy_CDN).ToUpper.Trim & "...", False, "", False, False)
            End If
        Next
        Me.Enabled = True
    End Sub

    Public Sub Dodaj_Raporty(ByVal pom_Baza As String)
        If ComboBox_Rejestr.Text = "Pekao SA (PROFFICE MT940)" Then

            ' Number of statements for this database. When it is zero, nothing is written.
            Dim Pom_Count As Integer = Dokumenty_MT940_Wyciagi.Oddaj_Wyciagi_per_Nazwa_Bazy_CDN(pom_Baza).Lenght
            If Pom_Count > 0 Then
                Form_Status_Dodaj_Opis((IIf(_Czy_Wersja_Demo, "#C", "") & "Liczba wyciągów do przeniesienia: " & Pom_Count & IIf(_Czy_Wersja_Demo, " - wersja DEMO przenosi 1 wyciąg oraz max 10 pozycji.", "")), False, "", False, False)
                Dim licznik As Integer = 0
                For Each Wyciag As JK_MT940_Wyciagi_Class.JK_MT940_Wyciag In Dokumenty_MT940_Wyciagi.Oddaj_Wyciagi_per_Nazwa_Bazy_CDN(pom_Baza).Wyciagi
                    licznik += 1
                    ' Each statement has its own Try, so a failing statement is reported and the
                    ' remaining ones still run.
                    Try

                        ' Mid from 4 leaves the first three characters of the account number out
                        ' of the message.
                        Form_Status_Dodaj_Opis("(" & licznik & " z " & Pom_Count & " ) Generuję raport dla wyciągu (" & Mid(Wyciag.Numer_Rachunku, 4) & ") nr: " & Wyciag.Numer_Wyciągu & " z dnia: " & Format(Wyciag.Data_Wyciagu, "yyyy-MM-dd"), False, "", False, False)
                        TSL_Status.Text = "(" & licznik & " z " & Pom_Count & " ) Generuję raport dla wyciągu nr: " & Wyciag.Numer_Wyciągu & " z dnia: " & Format(Wyciag.Data_Wyciagu, "yyyy-MM-dd")

                        My.Application.DoEvents()
                        ' A new session is created for each statement, and objects created in it
                        ' are stored by its Save calls.
                        JK_OPT_Sesja = JK_OPT_Login.CreateSession
                        ' The lookup strips dashes and spaces from the stored account number in
                        ' SQL, so a number stored with separators still matches the compact number
                        ' from the file. Quotes are doubled.
                        Dim Rachunek As Object = JK_OPT_Sesja.CreateObject("CDN.Rachunki").Item("replace(replace(BRa_RachunekNr,'-',''),' ','') = '" & Wyciag.Numer_Rachunku.Trim.Replace("'", "''") & "'")

                        Dim RaportKB As OP_KASBOLib.RaportKBClass = JK_OPT_Sesja.CreateObject("CDN.RaportyKB").AddNew()
                        With RaportKB
                            .Rachunek = Rachunek
                            ' The opening and closing dates start at sentinels beyond any real
                            ' entry date and narrow to the earliest and latest entry dates. A
                            ' statement without elements keeps the sentinels.
                            Dim DataMinimalna As Date = CDate("2999-01-01")
                            Dim DataMaxymalna As Date = CDate("2001-01-01")
                            For Each Pozycja As JK_MT940_Wyciagi_Class.JK_MT940_Pozycja In Wyciag.Pozycje
                                For Each pElement As JK_MT940_Wyciagi_Class.JK_MT940_Pozycja_Element In Pozycja.Elementy
                                    If DataMinimalna > pElement.Data_Ksiegowania Then DataMinimalna = pElement.Data_Ksiegowania
                                    If DataMaxymalna < pElement.Data_Ksiegowania Then DataMaxymalna = pElement.Data_Ksiegowania
                                Next
                            Next
                            .DataOtw = DataMinimalna
                            .NumerObcy = Wyciag.Numer_Wyciągu
                            .DataZam = DataMaxymalna
                            .Zamkniety = 0

                        End With
                        ' The report is saved before its entries are added and saved again after
                        ' Dodaj_Zapisy.
                        JK_OPT_Sesja.Save()
                        If Wyciag.Pozycje.Length > 0 Then
                            Dodaj_Zapisy(Wyciag, RaportKB)
                            Form_Status_Dodaj_Opis("#SZapisuję wyciąg do bazy...", False, "", False, False)
                            TSL_Status.Text = "Zapisuję wyciąg do bazy..."
                            JK_OPT_Sesja.Save()
                            Form_Status_Dodaj_Opis("#ZZapisano wyciąg do bazy.", False, "", False, False)
                            TSL_Status.Text = "Zapisano wyciąg do bazy."
                            JK_Redukuj_Pamiec()
                            oo()
                        End If
                        oo()

                    Catch ex As Exception
                        If Not IsNothing(ex.InnerException) Then
                            Form_Status_Dodaj_Opis("#CBłąd generowania raportu! " & vbCrLf & ex.Message & vbCrLf & ex.InnerException.Message, False, "", False, False)
                        Else
                            Form_Status_Dodaj_Opis("#CBłąd generowania raportu! " & vbCrLf & ex.Message, False, "", False, False)
                        End If
                    End Try

                    ' In demo mode, only the first statement of each database is processed.
                    If _Czy_Wersja_Demo = True Then Exit For

                Next
                If _Czy_Wersja_Demo = True Then Form_Status_Dodaj_Opis("#CWersja DEMO przenosi 1 wyciąg oraz max 10 pozycji.", False, "", False, False)
                My.Application.DoEvents()
            End If


        ElseIf ComboBox_Rejestr.Text = "ING (wyciąg z kart)" Then
            oo()
        Else

        End If
        TSL_Status.Visible = True
        TSL_Status.Text = ""
    End Sub

    Private Sub Dodaj_Zapisy(ByVal pom_Wyciag As JK_MT940_Wyciagi_Class.JK_MT940_Wyciag, ByRef RaportKB As OP_KASBOLib.RaportKBClass)
        If ComboBox_Rejestr.Text = "Pekao SA (PROFFICE MT940)" Then
            If (pom_Wyciag.Pozycje.Length > 0) Then
                Form_Status_Dodaj_Opis("Liczba zapisów do przeniesienia: " & pom_Wyciag.Pozycje.Length, False, "", False, False)
                Dim licznik As Integer = 0
                ' Definitions are looked up by the symbols stored under the parameter names
                ' registered in the constructor, trimmed and upper-cased. Receipts use the first
                ' definition and payments the second.
                Dim Def_Przychodowa = JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow").Item("DDf_Symbol='" & (Rejestr_Odczytaj("Symbol dokumentu przychodowego", False)).ToString.Trim.ToUpper.Replace("'", "''") & "'")
                Dim Def_Rozchodowa = JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow").Item("DDf_Symbol='" & (Rejestr_Odczytaj("Symbol dokumentu rozchodowego", False)).ToString.Trim.ToUpper.Replace("'", "''") & "'")

                ' One Try covers all elements. The first exception stops entry creation for this
                ' statement, and entries added before it stay in the report that Dodaj_Raporty
                ' saves afterwards.
                Try

                    For Each Pozycja As JK_MT940_Wyciagi_Class.JK_MT940_Pozycja In pom_Wyciag.Pozycje
                        ' The message shows the counter against the element count of the current
                        ' position, but licznik itself keeps counting across all positions.
                        Dim Pozycje_w_transakcji As Integer = Pozycja.Elementy.Length
                        For Each pElement As JK_MT940_Wyciagi_Class.JK_MT940_Pozycja_Element In Pozycja.Elementy
                            licznik += 1
                            Form_Status_Dodaj_Opis("(" & licznik & " z " & Pozycje_w_transakcji & " ) Generuję zapisy dla raportu " & RaportKB.Name & " numer wyciągu " & RaportKB.NumerObcy, False, "", False, False)
                            TSL_Status.Text = "(" & licznik & " z " & Pozycje_w_transakcji & " ) Generuję zapisy dla raportu " & RaportKB.Name & " numer wyciągu " & RaportKB.NumerObcy
                            My.Application.DoEvents()

                            ' Each entry takes the report's bank account.
                            Dim Zapis As OP_KASBOLib.ZapisKB = RaportKB.ZapisyKB.AddNew
                            With Zapis

                                .Rachunek = RaportKB.Rachunek

                                .DefinicjaDokumentu = IIf(pElement.Kierunek = JK_MT940_Wyciagi_Class.JK_MT940_Pozycja_Element.Kierunek_Kwoty.Wplata,
                                                          Def_Przychodowa,
                                                          Def_Rozchodowa)
                                ' The entry date is the booking date, not the value date.
                                .DataDok = pElement.Data_Ksiegowania
                                'BLOK.Poczatek
                                'Wyszukuje kontrahenta po nr rachunku jeżeli nazwa jest pomocnicza (Taki ktory ma podobnie przypisane rachunki)
                                Dim Kontrahent_NrRachunku As String = If(pElement.Rachunek_Klienta, "").Trim
                                ' Payment-schema rows matching the counterparty account supply the
                                ' subject ID and type. An empty account sends the element to the
                                ' fallback branch below.
                                Dim RecSet_SPL = Tabela_Select("SPL_PodmiotID, SPL_PodmiotTyp, SPL_RachunekNr0", "CDN.SchematPlatnosci", "  ( SPL_RachunekNr0  = N'" & Kontrahent_NrRachunku.Replace("'", "''") & "')", "", False, 0)

                                If Kontrahent_NrRachunku.Trim <> "" Then
                                    'Jeżeli numer rachunku jest wypełniony to szukam

                                    Try
                                        ' The filter '1 = type' matches only when the schema row's
                                        ' subject type is 1. Any other type, or no schema row at
                                        ' all, throws and falls through to the employee search.
                                        .Podmiot = (JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" 1 = " & RecSet_SPL.Rows(0)("SPL_PodmiotTyp") & " and  Knt_kntID = " & RecSet_SPL.Rows(0)("SPL_PodmiotID")))
                                        .RachunekNr = RecSet_SPL.Rows(0)("SPL_RachunekNr0")
                                        .Opis = pElement.Dodatkowy_opis.Trim

                                        Form_Status_Dodaj_Opis_Debug("#N     znaleziony kontrahent: [" & .Podmiot.Akronim & "] " & .Podmiot.Nazwa1, False, "", False)
                                    Catch ex2 As Exception

                                        Try
                                            ' Employee path: subject type 3 is resolved through
                                            ' the employment rows to an employee. The history
                                            ' record whose end date equals the value in the filter
                                            ' becomes the subject.
                                            Dim RecSet_PRE = Tabela_Select("PRE_PraId", "CDN.PracEtaty", "( 3 = " & RecSet_SPL.Rows(0)("SPL_PodmiotTyp") & " and  PRE_PreId = " & RecSet_SPL.Rows(0)("SPL_PodmiotID") & ")", "", False, 0)
                                            Dim Pracownik As CDNPrac.Pracownik = JK_OPT_Sesja.CreateObject("CDN.Pracownicy").Item("Pra_PraId = " & RecSet_PRE.Rows(0)("PRE_PraId"))
                                            Dim Pracownik_record As Object = Pracownik.Historia.Item("Pre_dataDo = '2999-12-31'")

                                            .PodTypZrodla = 3
                                            .Podmiot = (Pracownik_record)
                                            .Opis = pElement.Dodatkowy_opis.Trim

                                            Form_Status_Dodaj_Opis_Debug("#R     znaleziony pracownik: [" & .Podmiot.Akronim & "] " & .Podmiot.Nazwa1, False, "", False)
                                        Catch ex3 As Exception
                                            ' When neither lookup succeeds, the contractor with ID
                                            ' 1 is used. The description prefers Opis_Tranzakcji
                                            ' when it has text.
                                            Form_Status_Dodaj_Opis("#P" & "Brak podmiotu z rachunkiem: " & IIf(Kontrahent_NrRachunku.Trim = "", "puste pole nr rachunku - ", Kontrahent_NrRachunku) & " zostanie użyty kontrahent !NIEOKREŚLONY!", False, "", False, False)
                                            .Podmiot = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_kntID = 1 ")
                                            If Not IsNothing(pElement.Opis_Tranzakcji) AndAlso pElement.Opis_Tranzakcji.Length > 0 Then
                                                .Opis = pElement.Opis_Tranzakcji.Trim
                                            Else
                                                .Opis = pElement.Dodatkowy_opis.Trim
                                            End If
                                        End Try
                                    End Try
                                    oo()
                                Else
                                    ' The same fallback applies when the file gave no counterparty
                                    ' account.
                                    Form_Status_Dodaj_Opis("#P" & "Brak podmiotu z rachunkiem: " & IIf(Kontrahent_NrRachunku.Trim = "", "puste pole nr rachunku - ", Kontrahent_NrRachunku) & " zostanie użyty kontrahent !NIEOKREŚLONY!", False, "", False, False)
                                    .Podmiot = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_kntID = 1 ")
                                    If Not IsNothing(pElement.Opis_Tranzakcji) AndAlso pElement.Opis_Tranzakcji.Length > 0 Then
                                        .Opis = pElement.Opis_Tranzakcji.Trim
                                    Else
                                        .Opis = pElement.Dodatkowy_opis.Trim
                                    End If
                                End If
                                'BLOK.KONIEC

                                .Kierunek = CInt(pElement.Kierunek)
                                .KwotaKierunkowa = CDbl(pElement.Kwota.ToString.Replace(".", ","))
                            End With
                            ' In demo mode, the inner loop stops once the running count reaches
                            ' 10.
                            If _Czy_Wersja_Demo = True And licznik >= 10 Then
                                Exit For
                            End If
                        Next
                    Next

                Catch ex As Exception
                    If Not IsNothing(ex.InnerException) Then
                        Form_Status_Dodaj_Opis("#CBłąd generowania zapisu! " & vbCrLf & ex.Message & vbCrLf & ex.InnerException.Message, False, "", False, False)
                    Else
                        Form_Status_Dodaj_Opis("#CBłąd generowania zapisu! " & vbCrLf & ex.Message, False, "", False, False)
                    End If
                End Try
                My.Application.DoEvents()
            End If
        ElseIf ComboBox_Rejestr.Text = "ING (wyciąg z kart)" Then
            oo()
        Else

        End If

    End Sub

End Class
