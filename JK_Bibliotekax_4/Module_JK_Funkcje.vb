Public Module Module_JK_Funkcje
    ''' <summary>
    ''' Encodes text: its UTF-8 bytes XOR the key (default "JK"), in Base64. Encoding is the only
    ''' direction written.
    ''' </summary>
    Public Function JK_Kr(Tekst As String, Koduj As Boolean, Klucz As String) As String
        If Not Koduj Then Throw New NotSupportedException("JK_Kr tylko koduje.")
        If Klucz = "" Then Klucz = "JK"
        Dim Bajty = Text.Encoding.UTF8.GetBytes(Tekst)
        For i = 0 To Bajty.Length - 1
            Bajty(i) = CByte(Bajty(i) Xor (AscW(Klucz(i Mod Klucz.Length)) And 255))
        Next
        Return Convert.ToBase64String(Bajty)
    End Function

    ''' <summary>The text ending with Znak: Znak is added when the text does not end with it.</summary>
    Public Function JK_LastChar(Tekst As String, Znak As String) As String
        Return If(Tekst.EndsWith(Znak), Tekst, Tekst & Znak)
    End Function

    ''' <summary>The text followed by the separator, or "" when the text is empty.</summary>
    Public Function JK_Czy_Puste(Tekst As String, Separator As String, Opcja As Boolean) As String
        Return If(Tekst = "", "", Tekst & Separator)
    End Function

    ''' <summary>A marker that does nothing.</summary>
    Public Sub oo()
    End Sub
End Module

''' <summary>
''' No licence can be had for this program: it is the demo version (one statement, ten entries), and
''' no setting, key or assignment turns that off.
''' </summary>
Public Module Module_JK_Licencja
    Public Property _Czy_Wersja_Demo As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
            ' The demo state follows the licence alone; an assignment leaves it as it is.
        End Set
    End Property

    ''' <summary>The licensed version number: 0, as there is no licence.</summary>
    Public Property _Licencja_WersjaNr As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property
End Module

''' <summary>A progress window.</summary>
Public Class JK_Progress
    Inherits Form

    Public Sub New()
        Text = "Proszę czekać..."
        Size = New Size(300, 80)
        Controls.Add(New ProgressBar With {.Dock = DockStyle.Fill, .Style = ProgressBarStyle.Marquee})
    End Sub
End Class

Public Module module_jk_progres
    Public Sub JK_Progres_Ukryj(Postep As JK_Progress)
        Postep.Hide()
    End Sub
End Module

Public Module JK_Reduktor_Pamieci
    Public Sub JK_Redukuj_Pamiec()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub
End Module
