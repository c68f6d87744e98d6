''' <summary>"Rozpocznij import" makes KB reports through the Optima stand-in.</summary>
Public Class Import
    ''' <summary>
    ''' Account number without its "PL" prefix. The tests expect reports on it to be linked to
    ''' cdn.rachunki row 1 (brp_braid 1), which Przygotuj_Firme inserts with spaces and dashes in
    ''' the number.
    ''' </summary>
    Private Const Rachunek = "61124000011111000012345678"

    ''' <summary>
    ''' xUnit builds a new instance for every Fact, so this runs before each test. It resets the
    ''' company data and sets the income symbol back to "BP", because
    ''' Symbol_Zmieniony_w_Opcjach_Jest_Uzyty changes it through the options grid.
    ''' </summary>
    Public Sub New()
        Pomocnik.Przygotuj_Firme()
        Rejestr_Zapisz("Symbol dokumentu przychodowego", "BP", False)
    End Sub

    ''' <summary>
    ''' Writes the statements into one file and loads it through the Open dialog, which Pomocnik's
    ''' timer answers. It then clicks import and returns the status table of the configuration
    ''' database as "program|workstation|text" rows in insertion order.
    ''' </summary>
    Private Shared Function Importuj(P As Pomocnik, ParamArray Wyciagi() As String) As List(Of String)
        P.Wczytaj(P.Zapisz_Plik("wyciag.txt", Wyciagi))
        P.Okno.Button_Zapisz.PerformClick()
        Return Pomocnik.Wiersze("SELECT stat_aplikacja, stat_stanowisko, stat_opis FROM dbo.jk_stat ORDER BY stat_id", Pomocnik.KNF)
    End Function

    <Fact>
    Public Sub Raport_z_Zapisami_i_Podmiotami()
        ' Left here so the test can check that an import removes the earlier rows of the same
        ' program and workstation.
        Pomocnik.Sql("INSERT INTO dbo.jk_stat (stat_aplikacja, stat_stanowisko, stat_opis) VALUES ('JKOPTMT940PKO', '" & Environment.MachineName & "', 'stary')", Pomocnik.KNF)
        Using P As New Pomocnik
            ' The four transactions cover the ways a counterparty is found. 11…1 belongs to
            ' contractor 5 and 22…2 to employee history record 70. 99…9 matches nobody, and the
            ' last transaction has no ^38 account.
            Dim Status = Importuj(P, Pomocnik.Wyciag("00123", Rachunek,
                Pomocnik.Transakcja("0905", "C", "100,25", "PL11111111111111111111111111"),
                Pomocnik.Transakcja("0902", "D", "20,00", "PL22222222222222222222222222"),
                Pomocnik.Transakcja("0903", "D", "3,00", "PL99999999999999999999999999"),
                Pomocnik.Transakcja("0904", "C", "4,00", "")))

            ' One report on account 1 with number 00123 from ":28:", not closed. It opens at the
            ' earliest entry date (09-02) and closes at the latest (09-05), although the file
            ' lists 09-05 first.
            Assert.Equal({"1|2019-09-02|2019-09-05|00123|0"}, Pomocnik.Wiersze("SELECT brp_braid, to_char(brp_dataotw, 'YYYY-MM-DD'), to_char(brp_datazam, 'YYYY-MM-DD'), brp_numerobcy, brp_zamkniety FROM cdn.bnkraporty"))
            ' Inflows get definition 1 and direction 1; outflows get definition 2 and -1. The
            ' contractor is subject 5 of type 1 and keeps its account. The employee is stored as
            ' history record 70 of type 3, without an account. Unknown and empty accounts fall
            ' back to subject 1 of type 1.
            Assert.Equal({"1|1|2019-09-05|5|1|PL11111111111111111111111111|1|100,25",
                          "1|2|2019-09-02|70|3||-1|20,00",
                          "1|2|2019-09-03|1|1||-1|3,00",
                          "1|1|2019-09-04|1|1||1|4,00"},
                         Pomocnik.Wiersze("SELECT bzp_braid, bzp_ddfid, to_char(bzp_datadok, 'YYYY-MM-DD'), bzp_podmiotid, bzp_podmiottyp, bzp_rachuneknr, bzp_kierunek, bzp_kwota FROM cdn.bnkzapisy ORDER BY bzp_bzpid"))
            ' Each description joins the ^00 and ^20 subfields of ":86:" with one space.
            Assert.Equal({"PRZELEW Faktura 0905", "PRZELEW Faktura 0902", "PRZELEW Faktura 0903", "PRZELEW Faktura 0904"},
                         Pomocnik.Wiersze("SELECT bzp_opis FROM cdn.bnkzapisy ORDER BY bzp_bzpid"))

            ' The status log: the old rows of this program and workstation are gone, each line is
            ' stored without its colour code.
            Assert.All(Status, Sub(w) Assert.StartsWith("JKOPTMT940PKO|" & Environment.MachineName & "|", w))
            Dim Opisy = Status.Select(Function(w) w.Split("|"c)(2)).ToList()
            Assert.DoesNotContain("stary", Opisy)
            Assert.Contains("     znaleziony kontrahent: [ALFA] Alfa sp. z o.o.", Opisy)
            Assert.Contains("     znaleziony pracownik: [P007] Nowak Jan", Opisy)
            Assert.Contains("Brak podmiotu z rachunkiem: PL99999999999999999999999999 zostanie użyty kontrahent !NIEOKREŚLONY!", Opisy)
            Assert.Contains("Brak podmiotu z rachunkiem: puste pole nr rachunku -  zostanie użyty kontrahent !NIEOKREŚLONY!", Opisy)
            Assert.Equal("Koniec importu.", Opisy.Last())
            Assert.False(Opisy.Any(Function(o) o.StartsWith("#")))
            ' Import leaves the button disabled, so a second run needs it re-enabled by hand, as
            ' Bledy_Rachunku_i_Firmy does.
            Assert.False(P.Okno.Button_Zapisz.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Wersja_Demo_Przenosi_Jeden_Wyciag_i_Dziesiec_Zapisow()
        Using P As New Pomocnik
            ' Range(10, 12) yields days 10 to 21. Each statement therefore carries 12 inflows of
            ' 10,00 to 21,00 dated 2019-09-10 to 2019-09-21.
            Dim Transakcje = Enumerable.Range(10, 12).Select(Function(d) Pomocnik.Transakcja("09" & d, "C", d & ",00", "")).ToArray()
            ' Two statements with 24 transactions in all are offered. Only statement "1" and ten
            ' of its entries must end up in the company database.
            Importuj(P, Pomocnik.Wyciag("1", Rachunek, Transakcje), Pomocnik.Wyciag("2", Rachunek, Transakcje))

            Assert.Equal({"1"}, Pomocnik.Wiersze("SELECT brp_numerobcy FROM cdn.bnkraporty"))
            Assert.Equal({"10"}, Pomocnik.Wiersze("SELECT count(*) FROM cdn.bnkzapisy"))
        End Using
    End Sub

    <Fact>
    Public Sub Bledy_Rachunku_i_Firmy()
        Using P As New Pomocnik
            ' Account 99…9 has no row in cdn.rachunki, so the log reports a generation error and
            ' no report row is written.
            Dim Status = Importuj(P, Pomocnik.Wyciag("1", "99999999999999999999999999", Pomocnik.Transakcja("0902", "C", "1,00", "")))
            Assert.Contains(Status, Function(w) w.Contains("Błąd generowania raportu!"))
            Assert.Empty(Pomocnik.Wiersze("SELECT * FROM cdn.bnkraporty"))

            ' With the first database gone from the combo box and the button re-enabled, a second
            ' run must log that CDN_FIRMA was not found.
            P.Okno.ComboBox_Bazy_Wielofirmowosc.Items.RemoveAt(0)
            P.Okno.Button_Zapisz.Enabled = True
            P.Okno.Button_Zapisz.PerformClick()
            ' Read straight from the status table, because Status holds only the first run's log.
            Assert.Contains(Pomocnik.Wiersze("SELECT stat_opis FROM dbo.jk_stat", Pomocnik.KNF), Function(w) w = "Nie znalazłem bazy: CDN_FIRMA...")
        End Using
    End Sub

    <Fact>
    Public Sub Symbol_Zmieniony_w_Opcjach_Jest_Uzyty()
        ' Definition 3 with symbol BP2. Przygotuj_Firme deletes definitions above id 2, so the
        ' next test no longer sees it.
        Pomocnik.Sql("INSERT INTO cdn.definicjedokumentow VALUES (3, 'BP2', 'Bank przyjmie 2')")
        Using P As New Pomocnik
            P.Okno.TSL_Opcje.PerformClick()
            Dim Opcje = P.Okno._Form_Opcje
            Assert.True(Opcje.Visible)
            ' Each grid row flattened to its cell values joined with "|".
            Dim Wiersze = Opcje.DGV_Opcje.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToList()
            Assert.Equal({"Ustawienia KB|Symbol dokumentu przychodowego|BP", "Ustawienia KB|Symbol dokumentu rozchodowego|BW"}, Wiersze)

            ' Editing cell 2 of row 0 and closing the form must store "BP2". The inflow below is
            ' then expected to use definition 3 instead of 1.
            Opcje.DGV_Opcje.Rows(0).Cells(2).Value = "BP2"
            Opcje.Button_Zamknij.PerformClick()
            Assert.False(Opcje.Visible)
            Importuj(P, Pomocnik.Wyciag("1", Rachunek, Pomocnik.Transakcja("0902", "C", "1,00", "")))

            Assert.Equal({"3"}, Pomocnik.Wiersze("SELECT bzp_ddfid FROM cdn.bnkzapisy"))
        End Using
    End Sub
End Class
