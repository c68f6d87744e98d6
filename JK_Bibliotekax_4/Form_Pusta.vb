''' <summary>
''' The base form of the library's programs: a status strip at the top with the way into the options
''' panel, one at the bottom with TSL_Status (both hidden until the program shows them), and the
''' options panel _Form_Opcje.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    Public SS_Gorny As New StatusStrip With {.Dock = DockStyle.Top, .SizingGrip = False, .Visible = False}
    Public SS_Dolny As New StatusStrip With {.Visible = False}
    Public TSL_Status As New ToolStripStatusLabel
    Public WithEvents TSL_Opcje As New ToolStripStatusLabel("Opcje") With {.IsLink = True}
    Public _Form_Opcje As New Form_Opcje

    Public Sub New()
        SS_Gorny.Items.Add(TSL_Opcje)
        SS_Dolny.Items.Add(TSL_Status)
        Controls.AddRange({_Form_Opcje, SS_Gorny, SS_Dolny})
    End Sub

    Private Sub TSL_Opcje_Click(sender As Object, e As EventArgs) Handles TSL_Opcje.Click
        _Form_Opcje.Pokaz()
    End Sub
End Class

''' <summary>
''' The options panel: lists the settings registered through MyApp_Par_Dodatkowe with their group
''' and current value. A changed value is written to the registry under the setting's name.
''' </summary>
Public Class Form_Opcje
    Inherits Panel

    Public WithEvents DGV_Opcje As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
        .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Public WithEvents Button_Zamknij As New Button With {.Text = "Zamknij", .Dock = DockStyle.Bottom}

    Public Sub New()
        Size = New Size(500, 250)
        BorderStyle = BorderStyle.FixedSingle
        Visible = False
        DGV_Opcje.Columns.Add("Grupa", "Grupa")
        DGV_Opcje.Columns.Add("Nazwa", "Nazwa")
        DGV_Opcje.Columns.Add("Wartosc", "Wartość")
        DGV_Opcje.Columns(0).ReadOnly = True
        DGV_Opcje.Columns(1).ReadOnly = True
        Controls.AddRange({DGV_Opcje, Button_Zamknij})
    End Sub

    ''' <summary>Shows the panel in front of the form with the values now in the registry.</summary>
    Public Sub Pokaz()
        DGV_Opcje.Rows.Clear()
        For Each Parametr In MyApp_Par_Dodatkowe.Parametry
            DGV_Opcje.Rows.Add(Parametr.Value, Parametr.Key, Rejestr_Odczytaj(Parametr.Key, False))
        Next
        Visible = True
        BringToFront()
    End Sub

    Private Sub DGV_Opcje_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DGV_Opcje.CellValueChanged
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = 2 Then
            Dim Wiersz = DGV_Opcje.Rows(e.RowIndex)
            Rejestr_Zapisz(Wiersz.Cells(1).Value, If(Wiersz.Cells(2).Value, "").ToString, False)
        End If
    End Sub

    Private Sub Button_Zamknij_Click(sender As Object, e As EventArgs) Handles Button_Zamknij.Click
        Visible = False
    End Sub
End Class
