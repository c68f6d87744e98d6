
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Form1 as the program does, answers its dialogs and messages from a timer on the test's
''' thread, writes statement files, and reads and prepares the tests' company database.
''' </summary>
Public Class Pomocnik
    Implements IDisposable

    Public ReadOnly Okno As New Form1
    ''' <summary>The path typed into the file dialog; Nothing cancels it.</summary>
    Public Plik As String
    ''' <summary>Whether the folder dialog is answered with OK (on the folder it was opened at).</summary>
    Public Folder_OK As Boolean = True
    ''' <summary>The texts of the messages shown, each answered with its button.</summary>
    Public ReadOnly Komunikaty As New List(Of String)
    Public ReadOnly Katalog As String = IO.Path.Combine(IO.Path.GetTempPath(), "mt940_" & Guid.NewGuid().ToString("N"))
    Private WithEvents Zegar As New Timer With {.Interval = 100}
    ''' <summary>The tests' configuration database (App.config) and their company's database.</summary>
    Public Shared ReadOnly KNF As String = Configuration.ConfigurationManager.ConnectionStrings("JK_KNF").ConnectionString
    Public Shared ReadOnly Firma As String = New Npgsql.NpgsqlConnectionStringBuilder(KNF) With {.Database = "jk_firma_test"}.ConnectionString

    Public Sub New()
        IO.Directory.CreateDirectory(Katalog)
        Rejestr_Zapisz("Ostatnio użyta ścieżka", Katalog, False)
        Okno.Show()
        Application.DoEvents()
        Zegar.Start()
    End Sub

    Private Sub Zegar_Tick(sender As Object, e As EventArgs) Handles Zegar.Tick
        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim Kontrolki = Wszystkie(Dialog).ToList()
            Dim Przycisk = Function(Tekst As String) Kontrolki.OfType(Of Button).First(Function(b) b.Text = Tekst)
            If Dialog.Text = "Open" Then
                If Plik Is Nothing Then
                    Przycisk("Cancel").PerformClick()
                Else
                    Kontrolki.OfType(Of ComboBox).First(Function(c) c.Text = "*.txt").Text = Plik
                    Przycisk("Open").PerformClick()
                End If
            ElseIf Dialog.Text = "Browse For Folder" Then
                Przycisk(If(Folder_OK, "OK", "Cancel")).PerformClick()
            ElseIf Dialog.Modal Then
                Komunikaty.Add(String.Join(" ", Kontrolki.OfType(Of Label).Select(Function(k) k.Text)))
                Kontrolki.OfType(Of Button).First().PerformClick()
            End If
        Next
    End Sub

    Private Shared Function Wszystkie(Kontrolka As Control) As IEnumerable(Of Control)
        Return Kontrolka.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(Wszystkie(k)))
    End Function

    ''' <summary>Writes a statement file as the bank does: CRLF lines in code page 852.</summary>
    Public Function Zapisz_Plik(Nazwa As String, ParamArray Linie() As String) As String
        Dim Sciezka = IO.Path.Combine(Katalog, Nazwa)
        IO.File.WriteAllText(Sciezka, String.Join(vbCrLf, Linie) & vbCrLf, Text.Encoding.GetEncoding("ibm852"))
        Return Sciezka
    End Function

    ''' <summary>The lines of one statement with the given transactions (each ":61:" and ":86:" lines).</summary>
    Public Shared Function Wyciag(Numer As String, Rachunek As String, ParamArray Transakcje() As String) As String
        Return String.Join(vbCrLf, {":20:MT940", ":25:/PL" & Rachunek, ":28:" & Numer, ":60F:C190901PLN1000,00"}.
                           Concat(Transakcje).Concat({":62F:C190930PLN2000,00", ":64:C190930PLN2000,00", "-"}))
    End Function

    ''' <summary>A transaction of 2019-MM-DD: direction C or D, amount, ^38 account when given.</summary>
    Public Shared Function Transakcja(Dzien As String, Kierunek As String, Kwota As String, Rachunek As String,
                                      Optional Waluta As String = "N00", Optional Referencje As String = "NONREF//BANK1") As String
        Return ":61:19" & Dzien & Dzien & "190901" & Kierunek & Waluta & Kwota & "N641" & Referencje & vbCrLf &
               ":86:020 ^00PRZELEW^20Faktura " & Dzien & If(Rachunek = "", "", "^38" & Rachunek)
    End Function

    Public Sub Wczytaj(Sciezka As String)
        Plik = Sciezka
        Okno.Button_Wczytaj.PerformClick()
    End Sub

    Public Shared Sub Sql(Polecenie As String, Optional Baza As String = Nothing)
        Using Polaczenie As New Npgsql.NpgsqlConnection(If(Baza, Firma)), Komenda As New Npgsql.NpgsqlCommand(Polecenie, Polaczenie)
            Polaczenie.Open()
            Komenda.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Wiersze(Zapytanie As String, Optional Baza As String = Nothing) As List(Of String)
        Dim Wynik As New DataTable
        Using Adapter As New Npgsql.NpgsqlDataAdapter(Zapytanie, If(Baza, Firma))
            Adapter.Fill(Wynik)
        End Using
        Return Wynik.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToList()
    End Function

    ''' <summary>
    ''' The company's data: account 1 (BANK1), contractor 5 with account 11…1, employee 7 whose current
    ''' history record 70 has account 22…2; no reports.
    ''' </summary>
    Public Shared Sub Przygotuj_Firme()
        Sql("TRUNCATE cdn.bnkraporty, cdn.bnkzapisy, cdn.rachunki, cdn.schematplatnosci, cdn.pracownicy, cdn.pracetaty;
             DELETE FROM cdn.kontrahenci WHERE knt_kntid <> 1; DELETE FROM cdn.definicjedokumentow WHERE ddf_ddfid > 2;
             INSERT INTO cdn.rachunki VALUES (1, 'BANK1', 'Pekao', '61 1240 0001-1111 0000 1234 5678');
             INSERT INTO cdn.kontrahenci VALUES (5, 'ALFA', 'Alfa sp. z o.o.');
             INSERT INTO cdn.pracownicy VALUES (7, 'P007');
             INSERT INTO cdn.pracetaty VALUES (69, 7, 'P007', 'Nowak', 'Jan', '2018-12-31'), (70, 7, 'P007', 'Nowak', 'Jan', '2999-12-31');
             INSERT INTO cdn.schematplatnosci VALUES (5, 1, 'PL11111111111111111111111111'), (70, 3, 'PL22222222222222222222222222');")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Zegar.Stop()
        JK_Bibliotekax_4.Form_Status_Zamknij_Okno()
        Okno.Close()
        Okno.Dispose()
        IO.Directory.Delete(Katalog, True)
    End Sub
End Class
