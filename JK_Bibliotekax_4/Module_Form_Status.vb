''' <summary>
''' The status window of a run: one line per call, a leading #C/#Z/#S/#P/#N/#R giving the line's
''' colour. After Form_Status_Dodaj_Opis_Ustaw_Baza_KNF(True) each line is also stored in dbo.JK_Stat
''' of the configuration database, with the calling program and this workstation.
''' </summary>
Public Module Module_Form_Status
    Private Okno As Form
    Private Tekst As RichTextBox
    Private Zapisuj_Do_Bazy As Boolean
    Private Aplikacja As String
    Private ReadOnly Kolory As New Dictionary(Of String, Color) From {
        {"#C", Color.Red}, {"#Z", Color.Green}, {"#S", Color.Gray},
        {"#P", Color.DarkOrange}, {"#N", Color.Blue}, {"#R", Color.Purple}}

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Sub Form_Status_Dodaj_Opis_Ustaw_Baza_KNF(Zapisuj As Boolean)
        Zapisuj_Do_Bazy = Zapisuj
        Aplikacja = Reflection.Assembly.GetCallingAssembly().GetName().Name
    End Sub

    ''' <summary>Adds one line; the last four arguments are not used.</summary>
    Public Sub Form_Status_Dodaj_Opis(Opis As String, Opcja1 As Boolean, Opcja2 As String, Opcja3 As Boolean, Opcja4 As Boolean)
        Dim Kolor = Color.Black
        If Opis.Length >= 2 AndAlso Kolory.ContainsKey(Opis.Substring(0, 2)) Then
            Kolor = Kolory(Opis.Substring(0, 2))
            Opis = Opis.Substring(2)
        End If
        If Okno Is Nothing OrElse Okno.IsDisposed Then
            Okno = New Form With {.Text = "Status", .Size = New Size(700, 400)}
            Tekst = New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}
            Okno.Controls.Add(Tekst)
            Okno.Show()
        End If
        Tekst.SelectionStart = Tekst.TextLength
        Tekst.SelectionColor = Kolor
        Tekst.AppendText(Opis & vbLf)
        If Zapisuj_Do_Bazy Then
            Wykonaj(Polaczenie_KNF, "INSERT INTO dbo.JK_Stat (STAT_Aplikacja, STAT_Stanowisko, STAT_Opis) VALUES (@p0, @p1, @p2)",
                    Aplikacja, Environment.MachineName, Opis)
        End If
    End Sub

    Public Sub Form_Status_Dodaj_Opis_Debug(Opis As String, Opcja1 As Boolean, Opcja2 As String, Opcja3 As Boolean)
        Form_Status_Dodaj_Opis(Opis, Opcja1, Opcja2, Opcja3, False)
    End Sub

    Public Sub Form_Status_Zamknij_Okno()
        If Okno IsNot Nothing Then Okno.Close()
        Okno = Nothing
    End Sub
End Module
