' A PLAIN STAND-IN for Optima's COM objects. Optima is a host program that cannot be had here; this
' is not it, only what lets the program's code run. It is written from the calls of Form1 and
' JK_Bibliotekax_4 alone, with only the members they use. It keeps a company's data in the
' PostgreSQL tables of db/firma.sql, named as the collections: Item(filter) answers with the row
' that the given SQL filter selects and fails when none does; Save stores new KB reports and their
' entries in CDN.BnkRaporty and CDN.BnkZapisy.

Namespace CDNBase
    Public Class ApplicationClass
        ''' <summary>Logs into the company database that the connection string names.</summary>
        Public Function Login(Modul As String, Polaczenie As String) As Login
            Using Baza As New Npgsql.NpgsqlConnection(Polaczenie)
                Baza.Open()
            End Using
            Return New Login(Polaczenie)
        End Function
    End Class

    Public Class Login
        Private ReadOnly Polaczenie As String

        Friend Sub New(Polaczenie As String)
            Me.Polaczenie = Polaczenie
        End Sub

        Public Function CreateSession() As AdoSession
            Return New AdoSession(Polaczenie)
        End Function
    End Class

    Public Class AdoSession
        Private ReadOnly Polaczenie As String
        Private ReadOnly Raporty As New List(Of OP_KASBOLib.RaportKBClass)

        Friend Sub New(Polaczenie As String)
            Me.Polaczenie = Polaczenie
        End Sub

        Public Function CreateObject(Nazwa As String) As Kolekcja
            Select Case Nazwa
                Case "CDN.Rachunki"
                    Return New Kolekcja(Me, Nazwa, "BRa_RachunekID, BRa_Symbol, BRa_Nazwa", Function() New OP_KASBOLib.Rachunek)
                Case "CDN.DefinicjeDokumentow"
                    Return New Kolekcja(Me, Nazwa, "DDf_DDfID, DDf_Symbol, DDf_Nazwa", Function() New Obiekt)
                Case "CDN.Kontrahenci"
                    Return New Kolekcja(Me, Nazwa, "Knt_KntID, Knt_Kod, Knt_Nazwa1", Function() New Obiekt)
                Case "CDN.Pracownicy"
                    Return New Kolekcja(Me, Nazwa, "Pra_PraID, Pra_Kod, Pra_Kod", Function() New CDNPrac.Pracownik)
                Case "CDN.RaportyKB"
                    Return New Kolekcja(Me, "CDN.BnkRaporty", "", Function() New OP_KASBOLib.RaportKBClass)
            End Select
            Throw New ArgumentException("Nieznany obiekt: " & Nazwa)
        End Function

        ''' <summary>Stores the reports added in this session, and their entries.</summary>
        Public Sub Save()
            Using Baza = Otworz()
                For Each Raport In Raporty
                    Raport.Zapisz(Baza)
                Next
            End Using
        End Sub

        Friend Sub Dodaj(Raport As OP_KASBOLib.RaportKBClass)
            Raporty.Add(Raport)
        End Sub

        Friend Function Otworz() As Npgsql.NpgsqlConnection
            Dim Baza As New Npgsql.NpgsqlConnection(Polaczenie)
            Baza.Open()
            Return Baza
        End Function
    End Class

    ''' <summary>A collection's table; its columns are the id, the code (Akronim) and the name (Nazwa1).</summary>
    Public Class Kolekcja
        Private ReadOnly Sesja As AdoSession
        Private ReadOnly Tabela As String
        Private ReadOnly Kolumny As String
        Private ReadOnly Nowy As Func(Of Obiekt)
        Private ReadOnly Kolumna_Rodzica As String
        Private ReadOnly Rodzic As Integer

        ''' <summary>With Kolumna_Rodzica, only the rows whose column holds Rodzic belong to it.</summary>
        Friend Sub New(Sesja As AdoSession, Tabela As String, Kolumny As String, Nowy As Func(Of Obiekt), Optional Kolumna_Rodzica As String = "", Optional Rodzic As Integer = 0)
            Me.Sesja = Sesja
            Me.Tabela = Tabela
            Me.Kolumny = Kolumny
            Me.Nowy = Nowy
            Me.Kolumna_Rodzica = Kolumna_Rodzica
            Me.Rodzic = Rodzic
        End Sub

        ''' <summary>The first row that the SQL filter selects; fails when there is none.</summary>
        Public Function Item(Filtr As String) As Obiekt
            Using Baza = Sesja.Otworz(), Polecenie As New Npgsql.NpgsqlCommand(
                    "SELECT " & Kolumny & " FROM " & Tabela & " WHERE (" & Filtr & ")" &
                    If(Kolumna_Rodzica = "", "", " AND " & Kolumna_Rodzica & " = @rodzic") & " LIMIT 1", Baza)
                Polecenie.Parameters.AddWithValue("rodzic", Rodzic)
                Using Wiersz = Polecenie.ExecuteReader()
                    If Not Wiersz.Read() Then Throw New InvalidOperationException("Brak obiektu w " & Tabela & " dla warunku: " & Filtr)
                    Dim Obiekt = Nowy()
                    Obiekt.ID = Wiersz.GetInt32(0)
                    Obiekt.Akronim = Wiersz(1).ToString
                    Obiekt.Nazwa1 = Wiersz(2).ToString
                    Obiekt.Sesja = Sesja
                    Return Obiekt
                End Using
            End Using
        End Function

        ''' <summary>A new KB report, stored by the session's Save.</summary>
        Public Function AddNew() As Obiekt
            Dim Raport As OP_KASBOLib.RaportKBClass = Nowy()
            Raport.Sesja = Sesja
            Sesja.Dodaj(Raport)
            Return Raport
        End Function
    End Class

    ''' <summary>A row of a collection.</summary>
    Public Class Obiekt
        Public Property ID As Integer
        Public Property Akronim As String
        Public Property Nazwa1 As String
        Friend Sesja As AdoSession
    End Class
End Namespace

Namespace OP_KASBOLib
    Public Class Rachunek
        Inherits CDNBase.Obiekt
    End Class

    Public Class RaportKBClass
        Inherits CDNBase.Obiekt

        Public Property Rachunek As Rachunek
        Public Property DataOtw As Date
        Public Property DataZam As Date
        Public Property NumerObcy As String
        Public Property Zamkniety As Integer
        Public ReadOnly Property ZapisyKB As New ZapisyKB

        ''' <summary>The report's name: RKB/id/year of opening/account symbol.</summary>
        Public ReadOnly Property Name As String
            Get
                Return "RKB/" & ID & "/" & DataOtw.Year & "/" & Rachunek?.Akronim
            End Get
        End Property

        Friend Sub Zapisz(Baza As Npgsql.NpgsqlConnection)
            Dim Sql = If(ID = 0,
                "INSERT INTO CDN.BnkRaporty (BRp_BRaID, BRp_DataOtw, BRp_DataZam, BRp_NumerObcy, BRp_Zamkniety) VALUES (@p0, @p1, @p2, @p3, @p4) RETURNING BRp_BRpID",
                "UPDATE CDN.BnkRaporty SET BRp_BRaID = @p0, BRp_DataOtw = @p1, BRp_DataZam = @p2, BRp_NumerObcy = @p3, BRp_Zamkniety = @p4 WHERE BRp_BRpID = @p5 RETURNING BRp_BRpID")
            ID = Wykonaj(Baza, Sql, Rachunek?.ID, DataOtw, DataZam, NumerObcy, Zamkniety, ID)
            For Each Zapis In ZapisyKB.Where(Function(z) z.ID = 0)
                Zapis.ID = Wykonaj(Baza, "INSERT INTO CDN.BnkZapisy (BZp_BRpID, BZp_BRaID, BZp_DDfID, BZp_DataDok, BZp_PodmiotID, BZp_PodmiotTyp, BZp_RachunekNr, BZp_Opis, BZp_Kierunek, BZp_Kwota) " &
                                   "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9) RETURNING BZp_BZpID",
                                   ID, Zapis.Rachunek?.ID, Zapis.DefinicjaDokumentu?.ID, Zapis.DataDok, Zapis.Podmiot?.ID, Zapis.PodTypZrodla,
                                   Zapis.RachunekNr, Zapis.Opis, Zapis.Kierunek, Zapis.KwotaKierunkowa)
            Next
        End Sub

        Private Shared Function Wykonaj(Baza As Npgsql.NpgsqlConnection, Sql As String, ParamArray Wartosci() As Object) As Integer
            Using Polecenie As New Npgsql.NpgsqlCommand(Sql, Baza)
                For i = 0 To Wartosci.Length - 1
                    Polecenie.Parameters.AddWithValue("p" & i, If(Wartosci(i), DBNull.Value))
                Next
                Return Polecenie.ExecuteScalar()
            End Using
        End Function
    End Class

    Public Class ZapisyKB
        Inherits List(Of ZapisKB)

        Public Function AddNew() As ZapisKB
            Dim Zapis As New ZapisKB
            Add(Zapis)
            Return Zapis
        End Function
    End Class

    Public Class ZapisKB
        Public Property ID As Integer
        Public Property Rachunek As Rachunek
        Public Property DefinicjaDokumentu As CDNBase.Obiekt
        Public Property DataDok As Date
        ''' <summary>A contractor, or with PodTypZrodla 3 an employee's history record.</summary>
        Public Property Podmiot As CDNBase.Obiekt
        Public Property PodTypZrodla As Integer = 1
        Public Property RachunekNr As String
        Public Property Opis As String
        ''' <summary>1 incoming, -1 outgoing.</summary>
        Public Property Kierunek As Integer
        Public Property KwotaKierunkowa As Double
    End Class
End Namespace

Namespace CDNPrac
    Public Class Pracownik
        Inherits CDNBase.Obiekt

        ''' <summary>The employee's history records (CDN.PracEtaty).</summary>
        Public ReadOnly Property Historia As CDNBase.Kolekcja
            Get
                Return New CDNBase.Kolekcja(Sesja, "CDN.PracEtaty", "PRE_PreID, PRE_Kod, PRE_Nazwisko || ' ' || PRE_Imie1", Function() New CDNBase.Obiekt, "PRE_PraID", ID)
            End Get
        End Property
    End Class
End Namespace
