Namespace JK_Struktury
    ''' <summary>Statements read from MT940 files: statements, their positions and transaction elements.</summary>
    Public Class JK_MT940_Wyciagi_Class

        ''' <summary>
        ''' Groups statements so they can be counted, listed by company and split into one group per
        ''' company database.
        ''' </summary>
        Public Class JK_MT940_Wyciagi
            Public Property Wyciagi As New List(Of JK_MT940_Wyciag)

            ''' <summary>The number of statements (spelt so by its caller).</summary>
            Public ReadOnly Property Lenght As Integer
                Get
                    Return Wyciagi.Count
                End Get
            End Property

            ''' <summary>The company names of the statements, each once.</summary>
            Public ReadOnly Property Lista_Baz_CDN As List(Of String)
                Get
                    ' Distinct keeps the order in which names first appear: statements for
                    ' companies A, B, A give the list A, B. An empty group gives an empty list.
                    Return Wyciagi.Select(Function(w) w.Nazwa_Bazy_CDN).Distinct().ToList()
                End Get
            End Property

            ''' <summary>
            ''' Adds without checking for duplicates or Nothing, so the same statement added twice
            ''' is counted twice by Lenght.
            ''' </summary>
            Public Sub DodajWyciag(Wyciag As JK_MT940_Wyciag)
                Wyciagi.Add(Wyciag)
            End Sub

            Public Function Oddaj_Wyciagi_per_Nazwa_Bazy_CDN(Nazwa_Bazy_CDN As String) As JK_MT940_Wyciagi
                ' The new group holds a new list but the same statement objects, so a change to a
                ' statement shows in both groups. The names are compared exactly, case included,
                ' and no match gives an empty group.
                Return New JK_MT940_Wyciagi With {.Wyciagi = Wyciagi.FindAll(Function(w) w.Nazwa_Bazy_CDN = Nazwa_Bazy_CDN)}
            End Function
        End Class

        Public Class JK_MT940_Wyciag
            Public Property Numer_Rachunku As String
            Public Property Nazwa_Bazy_CDN As String
            Public Property Numer_Wyciągu As String
            Public Property Saldo_Otwarcia As String
            Public Property Saldo_Koncowe As String
            Public Property Data_Wyciagu As Date
            ''' <summary>
            ''' Grids that build their columns from the bound data skip this property, so a bound
            ''' list of statements shows no column for the positions array.
            ''' </summary>
            <ComponentModel.Browsable(False)>
            Public Property Pozycje As JK_MT940_Pozycja() = {}

            Public Sub Dodaj_Pozycje(Pozycja As JK_MT940_Pozycja)
                ' Each call copies the whole array into a new one that is one longer, so an array
                ' read earlier does not see the new position. Starting from the empty default,
                ' three calls give a length of 3.
                Pozycje = Pozycje.Append(Pozycja).ToArray()
            End Sub
        End Class

        Public Class JK_MT940_Pozycja
            Public Property Elementy As JK_MT940_Pozycja_Element() = {}

            Public Sub Dodaj_Element_Pozycji(Element As JK_MT940_Pozycja_Element)
                ' Adding copies the array here too: the element array is replaced, not grown in
                ' place.
                Elementy = Elementy.Append(Element).ToArray()
            End Sub
        End Class

        Public Class JK_MT940_Pozycja_Element
            ''' <summary>The direction, with the sign of a KB entry's Kierunek.</summary>
            Public Enum Kierunek_Kwoty
                Wplata = 1
                Wyplata = -1
            End Enum

            Public Property Data_Waluty As Date
            Public Property Data_Ksiegowania As Date
            Public Property Kierunek As Kierunek_Kwoty
            Public Property Litera_Kodu_Waluty As String
            Public Property Kwota As Double
            Public Property Kod_Tranzakcji As String
            Public Property Referencje_klienta As String
            Public Property Referencje_banku As String
            Public Property Rachunek_Klienta As String
            Public Property Dodatkowy_opis As String
            Public Property Opis_Tranzakcji As String
        End Class
    End Class
End Namespace
