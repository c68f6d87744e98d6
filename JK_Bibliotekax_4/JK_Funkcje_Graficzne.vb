Public Module JK_Funkcje_Graficzne
    Public Enum _Tlo
        Blad
    End Enum

    Public Enum _Ikona
        Blad
    End Enum

    Public Enum _Button_Ikona
        Brak
        OK
    End Enum

    ''' <summary>Gives every button on the control, and on those inside it, a wider border under the mouse.</summary>
    Public Sub JK_Dodaj_Handler_MouseEnter_Leave(Okno As Control)
        For Each Kontrolka As Control In Okno.Controls
            If TypeOf Kontrolka Is Button Then
                AddHandler Kontrolka.MouseEnter, Sub(s, e) CType(s, Button).FlatAppearance.BorderSize = 2
                AddHandler Kontrolka.MouseLeave, Sub(s, e) CType(s, Button).FlatAppearance.BorderSize = 1
            End If
            JK_Dodaj_Handler_MouseEnter_Leave(Kontrolka)
        Next
    End Sub
End Module

Public Module Module_Komunikat
    ''' <summary>
    ''' A modal message with its title, text and error icon, and a button for each pair of text and
    ''' button icon whose icon is not Brak; each button answers Wynik.
    ''' </summary>
    Public Function JK_Komunikat(Tlo As _Tlo, Ikona As _Ikona, Tytul As String, Tresc As String,
                                 Tekst1 As String, Przycisk1 As _Button_Ikona, Tekst2 As String, Przycisk2 As _Button_Ikona,
                                 Opcja1 As Boolean, Opcja2 As Integer, Wynik As DialogResult, Opcja3 As Integer,
                                 Tekst3 As String, Przycisk3 As _Button_Ikona, Opcja4 As Object) As DialogResult
        Using Okno As New Form With {.Text = Tytul, .BackColor = Color.MistyRose, .Size = New Size(440, 200),
                                     .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterScreen}
            Dim Przyciski As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 35, .FlowDirection = FlowDirection.RightToLeft}
            For Each Przycisk In {(Tekst1, Przycisk1), (Tekst2, Przycisk2), (Tekst3, Przycisk3)}
                If Przycisk.Item2 <> _Button_Ikona.Brak Then
                    Przyciski.Controls.Add(New Button With {.Text = If(Przycisk.Item1 = "", Przycisk.Item2.ToString, Przycisk.Item1), .DialogResult = Wynik})
                End If
            Next
            Okno.Controls.Add(New Label With {.Name = "Tresc", .Text = Tresc, .Dock = DockStyle.Fill})
            Okno.Controls.Add(New PictureBox With {.Image = SystemIcons.Error.ToBitmap, .Dock = DockStyle.Left, .Width = 48, .SizeMode = PictureBoxSizeMode.CenterImage})
            Okno.Controls.Add(Przyciski)
            Return Okno.ShowDialog()
        End Using
    End Function
End Module
