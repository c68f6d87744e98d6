''' <summary>
''' The program's settings in the registry (Mono keeps it in a file in the user's profile): under
''' the program's own key, or with Wspolny under the key that all the library's programs share.
''' </summary>
Public Module JK_Rejestry
    Private Function Klucz(Wspolny As Boolean) As Microsoft.Win32.RegistryKey
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\JK\" & If(Wspolny, "Wspolne", Application.ProductName))
    End Function

    Public Sub Rejestr_Zapisz(Nazwa As String, Wartosc As String, Wspolny As Boolean)
        Using Rejestr = Klucz(Wspolny)
            Rejestr.SetValue(Nazwa, Wartosc)
        End Using
    End Sub

    ''' <summary>The value stored under the name, or "" when there is none.</summary>
    Public Function Rejestr_Odczytaj(Nazwa As String, Wspolny As Boolean) As String
        Using Rejestr = Klucz(Wspolny)
            Return Rejestr.GetValue(Nazwa, "").ToString
        End Using
    End Function

    ''' <summary>The value stored under the name; the default is written first when there is none.</summary>
    Public Function Rejestr_Odczytaj_DopiszJakNieMa(Nazwa As String, Domyslna As String) As String
        Using Rejestr = Klucz(False)
            If Rejestr.GetValue(Nazwa) Is Nothing Then Rejestr.SetValue(Nazwa, Domyslna)
            Return Rejestr.GetValue(Nazwa).ToString
        End Using
    End Function
End Module
