''' <summary>
''' The program's SQL connection. Ustal_Connection opens the configuration database named "JK_KNF"
''' in the program's settings (App.config); Tabela_* run the SQL given to them unchanged on the
''' current database, which a login into a company points at that company's database.
''' </summary>
Public Module Module_JK_Tabele
    Public _Wspolpraca_Z_Optima As Boolean
    Public _Sprawdzac_Wersje As Boolean
    ''' <summary>The configuration database (the companies list and dbo.JK_Stat).</summary>
    Public Polaczenie_KNF As String
    ''' <summary>The database that Tabela_* work on now.</summary>
    Public Polaczenie As String

    ''' <summary>
    ''' Sets Okno.Tag to True when the configuration database can be opened; otherwise says why and
    ''' leaves Tag False. Of the further arguments only the form is used.
    ''' </summary>
    Public Sub Ustal_Connection(Okno As Form, Opcja1 As Boolean, Moduly As String, Opcja2 As Boolean)
        Okno.Tag = False
        Try
            Dim Ustawienie = Configuration.ConfigurationManager.ConnectionStrings("JK_KNF")
            If Ustawienie Is Nothing Then Throw New Configuration.ConfigurationErrorsException("Plik konfiguracyjny programu nie ma połączenia JK_KNF.")
            Using Baza As New Npgsql.NpgsqlConnection(Ustawienie.ConnectionString)
                Baza.Open()
            End Using
            Polaczenie_KNF = Ustawienie.ConnectionString
            Polaczenie = Polaczenie_KNF
            Okno.Tag = True
        Catch ex As Exception
            JK_Komunikat(_Tlo.Blad, _Ikona.Blad, "Brak połączenia z bazą danych", ex.Message, "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak, Nothing)
        End Try
    End Sub

    ''' <summary>SELECT of the given parts; the last two arguments are not used.</summary>
    Public Function Tabela_Select(Kolumny As String, Tabela As String, Warunek As String, Sortowanie As String, Opcja1 As Boolean, Opcja2 As Integer) As DataTable
        Return Pobierz(Polaczenie, "SELECT " & Kolumny & " FROM " & Tabela &
                       If(Warunek.Trim = "", "", " WHERE " & Warunek) &
                       If(Sortowanie.Trim = "", "", " ORDER BY " & Sortowanie))
    End Function

    ''' <summary>Runs the command; the last two arguments are not used.</summary>
    Public Function Tabela_WykonajPolecenie(Sql As String, Opcja1 As Boolean, Opcja2 As Integer) As Integer
        Return Wykonaj(Polaczenie, Sql)
    End Function

    Friend Function Pobierz(Baza As String, Sql As String) As DataTable
        Dim Wynik As New DataTable
        Using Adapter As New Npgsql.NpgsqlDataAdapter(Sql, Baza)
            Adapter.Fill(Wynik)
        End Using
        Return Wynik
    End Function

    ''' <summary>Runs the command with the values as parameters @p0, @p1, …</summary>
    Friend Function Wykonaj(Baza As String, Sql As String, ParamArray Wartosci() As Object) As Integer
        Using Polacz As New Npgsql.NpgsqlConnection(Baza), Polecenie As New Npgsql.NpgsqlCommand(Sql, Polacz)
            For i = 0 To Wartosci.Length - 1
                Polecenie.Parameters.AddWithValue("p" & i, Wartosci(i))
            Next
            Polacz.Open()
            Return Polecenie.ExecuteNonQuery()
        End Using
    End Function
End Module
