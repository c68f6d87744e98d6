''' <summary>
''' Binds a DataGridView to the records it is given (a list or an array of structures) and shows
''' them again on refresh.
''' </summary>
Public Class JKDGV_Class
    Public Enum DataSource_Type_Enum
        Struktura
        Lista_Struktur
    End Enum

    ''' <summary>Column settings; the program passes none.</summary>
    Public Class Kolumny_Class
    End Class

    Public ReadOnly DGV As DataGridView

    ''' <summary>Of the arguments only the grid and the records are used.</summary>
    Public Sub New(DGV As DataGridView, Kolumny As Kolumny_Class, CheckBox_EditOnGrid As CheckBox,
                   Opcja1 As Object, Opcja2 As Object, Opcja3 As Object,
                   CheckBox_AutoSzukanie As CheckBox, Button_Odswiez As Button, Opcja4 As Boolean,
                   Opcja5 As Object, Opcja6 As Object, Opcja7 As Object, Opcja8 As Object, Opcja9 As Object,
                   Typ As DataSource_Type_Enum, Opcja10 As Object, Opcja11 As Object, Opcja12 As String,
                   Opcja13 As String, Opcja14 As Boolean, Opcja15 As Integer, Opcja16 As Object, Dane As Object)
        Me.DGV = DGV
        ' Mono draws no text in a row lower than the font's height + 5.
        DGV.RowTemplate.Height = Math.Max(DGV.RowTemplate.Height, DGV.Font.Height + 5)
        Odswiez_DGV(True, Dane, False)
    End Sub

    ''' <summary>Binds the grid to these records; a structure that is not a list shows none.</summary>
    Public Sub Odswiez_DGV(Opcja1 As Boolean, Dane As Object, Opcja2 As Boolean)
        DGV.DataSource = Nothing
        DGV.DataSource = TryCast(Dane, IList)
    End Sub

    ''' <summary>Shows every row again.</summary>
    Public Sub Usun_Filtry_DGV()
        For Each Wiersz As DataGridViewRow In DGV.Rows
            Wiersz.Visible = True
        Next
    End Sub
End Class
