''' <summary>"Otwórz plik" reads PROFFICE MT940 files into the two grids.</summary>
Public Class Wczytywanie

    ''' <summary>
    ''' The entry objects bound to the lower grid, in row order.
    ''' </summary>
    Private Shared Function Elementy(P As Pomocnik) As List(Of JK_MT940_Pozycja_Element)
        Return P.Okno.DGV_Pozycje.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, JK_MT940_Pozycja_Element)).ToList()
    End Function

    ''' <summary>
    ''' The statement objects bound to the upper grid, in row order.
    ''' </summary>
    Private Shared Function Wyciagi(P As Pomocnik) As List(Of JK_MT940_Wyciag)
        Return P.Okno.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, JK_MT940_Wyciag)).ToList()
    End Function

    <Fact>
    Public Sub Jeden_Plik_w_Obu_Tabelach()
        Using P As New Pomocnik
            ' The second transaction has no ^38 account and an extra ^21 subfield with Polish
            ' letters. These must survive the file's code page 852.
            P.Wczytaj(P.Zapisz_Plik("wyciag.txt", Pomocnik.Wyciag("00123", "61124000011111000012345678",
                Pomocnik.Transakcja("0902", "C", "1234,56", "PL11111111111111111111111111"),
                Pomocnik.Transakcja("0903", "D", "50,00", "") & "^21Zażółć")))

            Dim W = Assert.Single(Wyciagi(P))
            ' Balances keep only the amount text after the currency. The statement date is
            ' 2019-09-30 from the closing lines, not 2019-09-01 from ":60F:".
            Assert.Equal({"61124000011111000012345678", "FIRMA", "00123", "1000,00", "2000,00", "2019-09-30"},
                         {W.Numer_Rachunku, W.Nazwa_Bazy_CDN, W.Numer_Wyciągu, W.Saldo_Otwarcia, W.Saldo_Koncowe, W.Data_Wyciagu.ToString("yyyy-MM-dd")})
            Dim E = Elementy(P)
            Assert.Equal(2, E.Count)
            ' The value date comes from the six digits "190902" and the entry date from the next
            ' four, "0902". C maps to Wplata, and "NONREF//BANK1" splits at "//" into customer and
            ' bank references.
            Assert.Equal({"2019-09-02", "2019-09-02", "Wplata", "1234,56", "N641", "NONREF", "BANK1", "PL11111111111111111111111111", "PRZELEW Faktura 0902"},
                         {E(0).Data_Waluty.ToString("yyyy-MM-dd"), E(0).Data_Ksiegowania.ToString("yyyy-MM-dd"), E(0).Kierunek.ToString, E(0).Kwota.ToString,
                          E(0).Kod_Tranzakcji, E(0).Referencje_klienta, E(0).Referencje_banku, E(0).Rachunek_Klienta, E(0).Dodatkowy_opis})
            ' D maps to Wyplata. Kwota is numeric, so "50,00" prints as 50, and ^21 is appended to
            ' the description after a space.
            Assert.Equal({"Wyplata", "50", "PRZELEW Faktura 0903 Zażółć"}, {E(1).Kierunek.ToString, E(1).Kwota.ToString, E(1).Dodatkowy_opis})
            Assert.Null(E(1).Rachunek_Klienta)
            Assert.True(P.Okno.Button_Zapisz.Enabled)
            Assert.Matches("^Rozpocznij import \(.*wyciag\.txt\)$", P.Okno.Button_Zapisz.Text)
            ' Loading stores the file's folder, with a trailing "/", as the last used path.
            Assert.Equal(P.Katalog & "/", Rejestr_Odczytaj("Ostatnio użyta ścieżka", False))
            Assert.Empty(P.Komunikaty)
        End Using
    End Sub

    <Fact>
    Public Sub Folder_Czyta_Kazdy_Txt()
        Using P As New Pomocnik
            P.Zapisz_Plik("a.txt", Pomocnik.Wyciag("1", "61124000011111000012345678", Pomocnik.Transakcja("0902", "C", "1,00", "")))
            P.Zapisz_Plik("b.txt", Pomocnik.Wyciag("2", "61124000011111000012345678", Pomocnik.Transakcja("0903", "C", "2,00", "")))
            P.Zapisz_Plik("c.csv", Pomocnik.Wyciag("3", "61124000011111000012345678", Pomocnik.Transakcja("0904", "C", "3,00", "")))
            ' With the box ticked, the button opens the folder dialog. The timer confirms it on
            ' the last used path, Katalog, and only the .txt files there are read, so c.csv is
            ' skipped.
            P.Okno.CheckBox1.Checked = True
            P.Okno.Button_Wczytaj.PerformClick()

            ' Sorted, since the order in which the folder's files are read is not asserted.
            Assert.Equal({"1", "2"}, Wyciagi(P).Select(Function(w) w.Numer_Wyciągu).OrderBy(Function(n) n))
            Assert.Equal({1.0, 2.0}, Elementy(P).Select(Function(e) e.Kwota).OrderBy(Function(k) k))
            Assert.True(P.Okno.Button_Zapisz.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Reguly_Wyciagow()
        Using P As New Pomocnik
            ' Currency letters and references without "//" in the first statement, a second
            ' statement in the same file without ":61:", a third whose entry dates lie across
            ' a year end from their value dates.
            P.Wczytaj(P.Zapisz_Plik("trzy.txt",
                Pomocnik.Wyciag("7", "61124000011111000012345678",
                    Pomocnik.Transakcja("0902", "D", "10,50", "PL33333333333333333333333333", "EUR", "REFKLIENTA"),
                    Pomocnik.Transakcja("0903", "C", "20,00", "PL44444444444444444444444444")),
                Pomocnik.Wyciag("8", "99124000011111000012345678"),
                Pomocnik.Wyciag("9", "99124000011111000012345678",
                    Pomocnik.Transakcja("1231", "C", "1,00", "").Replace("12311231", "12310102"),
                    Pomocnik.Transakcja("0101", "C", "2,00", "").Replace("01010101", "01011231"))))

            Dim W = Wyciagi(P)
            Assert.Equal({"7", "8", "9"}, W.Select(Function(x) x.Numer_Wyciągu))
            ' Statement 8 has no ":61:" lines and yields no entries.
            Assert.Equal({2, 0, 2}, W.Select(Function(x) x.Pozycje.Sum(Function(o) o.Elementy.Length)))
            ' Without transactions, the opening balance keeps the whole ":60F:" line instead of
            ' just the amount.
            Assert.Equal(":60F:C190901PLN1000,00", W(1).Saldo_Otwarcia)
            Dim E = Elementy(P)
            ' Entry dates take the year nearest their value date. 2019-12-31 with entry 0102
            ' becomes 2020-01-02, and 2019-01-01 with entry 1231 becomes 2018-12-31.
            Assert.Equal({"2020-01-02", "2018-12-31"}, E.Skip(2).Select(Function(x) x.Data_Ksiegowania.ToString("yyyy-MM-dd")))
            ' With "EUR" in place of "N00", the currency letter field holds "EUR10,50N641R" while
            ' the amount still parses as 10,5. A reference without "//" fills both the customer
            ' and bank fields.
            Assert.Equal({"EUR10,50N641R", "10,5", "REFKLIENTA", "REFKLIENTA", "PL33333333333333333333333333"},
                         {E(0).Litera_Kodu_Waluty, E(0).Kwota.ToString, E(0).Referencje_klienta, E(0).Referencje_banku, E(0).Rachunek_Klienta})
            Assert.Null(E(1).Litera_Kodu_Waluty)
            Assert.Equal("PL44444444444444444444444444", E(1).Rachunek_Klienta)
        End Using
    End Sub

    <Fact>
    Public Sub Anulowane_Dialogi_Nic_Nie_Wczytuja()
        Using P As New Pomocnik
            P.Zapisz_Plik("a.txt", Pomocnik.Wyciag("1", "61124000011111000012345678", Pomocnik.Transakcja("0902", "C", "1,00", "")))
            ' Nothing makes the timer cancel the Open dialog; the folder dialog below is cancelled
            ' too.
            P.Wczytaj(Nothing)
            P.Okno.CheckBox1.Checked = True
            P.Folder_OK = False
            P.Okno.Button_Wczytaj.PerformClick()

            Assert.Equal(0, P.Okno.DGV.Rows.Count + P.Okno.DGV_Pozycje.Rows.Count)
            Assert.False(P.Okno.Button_Zapisz.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Bledy_Sa_Zglaszane_a_Czytanie_Trwa()
        Using P As New Pomocnik
            ' a.txt ends without ":64:"; in b.txt the first transaction has the date 2019-02-30.
            P.Zapisz_Plik("a.txt", Pomocnik.Wyciag("1", "61124000011111000012345678").Replace(":64:", ":65:"))
            P.Zapisz_Plik("b.txt", Pomocnik.Wyciag("2", "61124000011111000012345678",
                Pomocnik.Transakcja("0230", "C", "1,00", ""), Pomocnik.Transakcja("0903", "C", "2,00", "")))
            P.Okno.CheckBox1.Checked = True
            P.Okno.Button_Wczytaj.PerformClick()

            ' One message per faulty file, and reading goes on. a.txt gives no statement, while
            ' b.txt keeps only its valid 2,00 entry.
            Assert.Equal(2, P.Komunikaty.Count)
            Assert.Equal("2", Assert.Single(Wyciagi(P)).Numer_Wyciągu)
            Assert.Equal(2.0, Assert.Single(Elementy(P)).Kwota)
        End Using
    End Sub
End Class
