Public Module JK_Module1
    ''' <summary>The settings that a program registers beside the library's own.</summary>
    Public MyApp_Par_Dodatkowe As New Parametry_Dodatkowe
End Module

''' <summary>
''' Registered settings, name and group; each value lives in the registry under its name. The
''' options panel lists them.
''' </summary>
Public Class Parametry_Dodatkowe
    Public ReadOnly Parametry As New Dictionary(Of String, String)

    ''' <summary>Registers a setting and writes its default to the registry when it is absent.</summary>
    Public Sub AddNew(Nazwa As String, Domyslna As String, Grupa As String)
        Parametry(Nazwa) = Grupa
        Rejestr_Odczytaj_DopiszJakNieMa(Nazwa, Domyslna)
    End Sub
End Class
