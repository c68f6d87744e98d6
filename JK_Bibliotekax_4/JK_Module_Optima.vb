''' <summary>
''' The login into Optima (here the stand-in in stubs/) for the company selected in the combo.
''' </summary>
Public Module JK_Module_Optima
    Public JK_OPT_Login As CDNBase.Login
    Public JK_OPT_Sesja As CDNBase.AdoSession

    ''' <summary>
    ''' Logs into the company whose database is the Value of the combo's selected item and points
    ''' Tabela_* at that database. On failure says why and returns False. Of the last three
    ''' arguments none is used.
    ''' </summary>
    Public Function JK_CDN_Logowanie_OPT(Modul As String, Combo As ComboBox, Aplikacja As CDNBase.ApplicationClass, ByRef Login As CDNBase.Login,
                                         Opcja1 As Boolean, Opcja2 As Object, Opcja3 As Boolean) As Boolean
        Try
            Dim Baza = New Npgsql.NpgsqlConnectionStringBuilder(Polaczenie_KNF) With {.Database = CType(Combo.SelectedItem, DictionaryEntry).Value}
            Login = Aplikacja.Login(Modul, Baza.ConnectionString)
            Polaczenie = Baza.ConnectionString
            Return True
        Catch ex As Exception
            JK_Komunikat(_Tlo.Blad, _Ikona.Blad, "Logowanie do Optimy nie powiodło się", ex.Message, "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>Logs out and points Tabela_* back at the configuration database.</summary>
    Public Sub Wylogowanie(Opcja1 As Object, Opcja2 As Boolean)
        JK_OPT_Sesja = Nothing
        JK_OPT_Login = Nothing
        Polaczenie = Polaczenie_KNF
    End Sub
End Module

Public Module JK_Wielofirmowosc_Module
    ''' <summary>
    ''' Fills the form's ComboBox_Bazy_Wielofirmowosc with the companies of the configuration
    ''' database, Key = company name and Value = its database, shown by Key, and selects the first.
    ''' </summary>
    Public Sub JK_OPT_Wielofirmowosc(Okno As Form, Opcja As Boolean)
        Dim Combo As ComboBox = Okno.Controls.Find("ComboBox_Bazy_Wielofirmowosc", True)(0)
        Combo.DisplayMember = "Key"
        Combo.Items.Clear()
        For Each Firma As DataRow In Pobierz(Polaczenie_KNF, "SELECT baz_nazwa, baz_baza FROM cdn.bazy ORDER BY baz_nazwa").Rows
            Combo.Items.Add(New DictionaryEntry(Firma(0), Firma(1)))
        Next
        If Combo.Items.Count > 0 Then Combo.SelectedIndex = 0
    End Sub
End Module
