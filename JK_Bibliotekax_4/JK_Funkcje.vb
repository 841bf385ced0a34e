Imports System.Configuration
Imports System.Data.SqlClient

''' <summary>
''' Holds the program's shared state: server settings, one open connection and one reusable command,
''' the main form and the status window. Ustal_Connection fills them first; Tabela_Select,
''' Tabeal_STAT and JK_OPT_Wielofirmowosc use them without checking.
''' </summary>
Public Module JK_Funkcje
    Public Enum _Tlo
        Niebieski
        Czerwony
    End Enum

    Public Enum _Ikona
        Niebieska_Informacja
        Czerwona_Klatka
    End Enum

    ''' <summary>A company of the strip: the name shown and its database.</summary>
    Public Class Firma
        Public text As String
        ''' <summary>
        ''' The database name: Polaczenie puts it in Initial Catalog, and JK_OPT_Wielofirmowosc
        ''' compares it with Connection_Baza.Database.
        ''' </summary>
        Public value As String

        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    ' No licence mechanism exists: the program runs as the demo.
    Public _Czy_Wersja_Demo As Boolean = True
    Public _Licencja_WersjaNr As Integer = 0

    Public _Bledy_Do_Logu As Boolean = False
    ''' <summary>
    ''' Filled through AddNew; Rejestr_Odczytaj takes defaults from it and Form_Opcje lists it.
    ''' </summary>
    Public MyApp_Par_Dodatkowe As New JK_Struktury.MyApp_Par_Dodatkowe_Class

    Public _Serwer As String
    Public _Serwer_Integrated_Security As Boolean
    Public _Serwer_User As String
    Public _Serwer_Haslo As String
    Public Connection_Baza As SqlConnection
    ''' <summary>
    ''' One command for every Tabela_Select call: its CommandText is overwritten each time, so calls
    ''' must not overlap.
    ''' </summary>
    Public Tabela_WykonajPolecenie_Baza_Command As SqlCommand
    Public JK_OPT_Login As CDNBase.Login

    ''' <summary>
    ''' Set by Ustal_Connection; stays Nothing when the form given there is not a Form_Pusta, and
    ''' then the status labels are left alone.
    ''' </summary>
    Private Forma_Glowna As Form_Pusta
    Private Status As Form_Status

    Public Function JK_Czy_Demo() As Boolean
        If _Czy_Wersja_Demo Then JK_Komunikat(_Tlo.Czerwony, _Ikona.Czerwona_Klatka, "Wersja DEMO", "||Import danych nie jest dostępny w wersji DEMO.")
        Return _Czy_Wersja_Demo
    End Function

    ''' <summary>Shows a message; "||" in the text is a line break.</summary>
    Public Sub JK_Komunikat(ByVal Tlo As _Tlo, ByVal Ikona As _Ikona, ByVal Tytul As String, ByVal Tresc As String, Optional ByVal Wlasciciel As IWin32Window = Nothing)
        ' Every "||" becomes a line break, so text starting with "||" opens with an empty line;
        ' Czerwona_Klatka picks the error icon, the other value the information icon.
        MessageBox.Show(Wlasciciel, Tresc.Replace("||", vbNewLine), Tytul, MessageBoxButtons.OK, If(Ikona = _Ikona.Czerwona_Klatka, MessageBoxIcon.Error, MessageBoxIcon.Information))
    End Sub

    Public Sub _Bledy_Obsluga_Komunikatow_Catch(ByVal Tytul As String, ByVal ex As Exception, ByVal Tlo As _Tlo, ByVal Ikona As _Ikona)
        ' The log gets ex.ToString with the stack trace, the user sees only ex.Message.
        If _Bledy_Do_Logu Then IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Bledy.log"), Now & " " & Tytul & ": " & ex.ToString & vbNewLine)
        JK_Komunikat(Tlo, Ikona, Tytul, ex.Message)
    End Sub

    ''' <summary>The stored value of a registered parameter, else its default (stored too when Czy_Zapisz_Domyslna).</summary>
    Public Function Rejestr_Odczytaj(ByVal Nazwa As String, Optional ByVal Czy_Zapisz_Domyslna As Boolean = False) As Object
        Dim p As JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy = MyApp_Par_Dodatkowe.Find(Function(x) x.Nazwa = Nazwa)
        ' GetSetting reads the user's VB settings for this product, section Parametry; a name
        ' never registered and never stored gives an empty string.
        Dim w As String = GetSetting(Application.ProductName, "Parametry", Nazwa, If(p Is Nothing, "", p.Wartosc_Domyslna))
        If Czy_Zapisz_Domyslna Then Rejestr_Zapisz(Nazwa, w)
        Return w
    End Function

    Public Sub Rejestr_Zapisz(ByVal Nazwa As String, ByVal Wartosc As String)
        SaveSetting(Application.ProductName, "Parametry", Nazwa, Wartosc)
    End Sub

    Private Function Firmy() As List(Of Firma)
        Dim l As New List(Of Firma)
        ' AppSettings "Firmy" holds "name=database" entries split by ';', e.g. "Alfa =
        ' DB_A;Beta=DB_B" gives Alfa/DB_A and Beta/DB_B after trimming; an entry without '='
        ' throws IndexOutOfRangeException.
        For Each f As String In ConfigurationManager.AppSettings("Firmy").Split(";"c)
            l.Add(New Firma With {.text = f.Split("="c)(0).Trim, .value = f.Split("="c)(1).Trim})
        Next
        Return l
    End Function

    Private Function Polaczenie(ByVal Baza As String) As String
        ' E.g. server S, base D: "Data Source=S;Initial Catalog=D;Integrated Security=True", or
        ' with user U and password P "...;Initial Catalog=D;user id=U;password=P".
        Return "Data Source=" & _Serwer & ";Initial Catalog=" & Baza & ";" & IIf(_Serwer_Integrated_Security, "Integrated Security=True", "user id=" & _Serwer_User & ";password=" & _Serwer_Haslo).ToString
    End Function

    ''' <summary>Connects to the first configured company's database; the form's Tag tells whether it worked.
    ''' Moduly names the ERP modules of the program; the connection does not depend on them.</summary>
    Public Sub Ustal_Connection(ByVal Forma As Form, ByVal Czy_Komunikat As Boolean, ByVal Moduly As String, ByVal Czy_Status As Boolean)
        Try
            _Serwer = ConfigurationManager.AppSettings("Serwer")
            _Serwer_Integrated_Security = CBool(ConfigurationManager.AppSettings("Serwer_Integrated_Security"))
            _Serwer_User = ConfigurationManager.AppSettings("Serwer_User")
            _Serwer_Haslo = ConfigurationManager.AppSettings("Serwer_Haslo")
            ' Set before opening, as Tabeal_STAT below writes to this form's labels.
            Forma_Glowna = TryCast(Forma, Form_Pusta)
            ' Always the first configured company; the strip's selection only affects
            ' JK_CDN_Logowanie_OPT.
            Connection_Baza = New SqlConnection(Polaczenie(Firmy()(0).value))
            Connection_Baza.Open()
            Tabela_WykonajPolecenie_Baza_Command = New SqlCommand()
            Tabela_WykonajPolecenie_Baza_Command.Connection = Connection_Baza
            Tabela_WykonajPolecenie_Baza_Command.CommandTimeout = 15
            Tabela_WykonajPolecenie_Baza_Command.CommandType = CommandType.Text
            If Czy_Status Then Tabeal_STAT()
            ' The Tag tells the caller the outcome: True only when every step above ran; any
            ' exception, a bad configuration included, lands in the Catch, which sets False.
            Forma.Tag = True
        Catch ex As Exception
            If Czy_Komunikat Then JK_Komunikat(_Tlo.Czerwony, _Ikona.Czerwona_Klatka, "Błąd połączenia", "||Nie udało się połączyć z serwerem " & _Serwer & ".||" & ex.Message)
            Forma.Tag = False
        End Try
    End Sub

    ''' <summary>Fills the company strip and selects the connected company.</summary>
    Public Sub JK_OPT_Wielofirmowosc(ByVal Forma As Form_Pusta, ByVal Czy_Pokaz As Boolean)
        ' Needs Connection_Baza from Ustal_Connection: the company whose database matches the
        ' connected one is selected, and with no match none is.
        Forma.TSCB_Wielofirmowosc.Items.Clear()
        For Each f As Firma In Firmy()
            Forma.TSCB_Wielofirmowosc.Items.Add(f)
            If f.value = Connection_Baza.Database Then Forma.TSCB_Wielofirmowosc.SelectedItem = f
        Next
        ' Only the combo is shown or hidden; SS_Gorny's own Visible is not changed here.
        Forma.TSCB_Wielofirmowosc.Visible = Czy_Pokaz
    End Sub

    Public Function Tabela_Select(ByVal Kolumny As String, ByVal Tabela As String, ByVal Warunek As String, ByVal Sortowanie As String) As DataTable
        Dim dt As New DataTable
        ' The parts are joined as given, e.g. ("*", "T", "", "A") gives "SELECT * FROM T ORDER BY
        ' A"; an empty condition or sort drops its clause.
        Tabela_WykonajPolecenie_Baza_Command.CommandText = "SELECT " & Kolumny & " FROM " & Tabela & IIf(Warunek <> "", " WHERE " & Warunek, "") & IIf(Sortowanie <> "", " ORDER BY " & Sortowanie, "")
        Dim a As New SqlDataAdapter(Tabela_WykonajPolecenie_Baza_Command)
        a.Fill(dt)
        Return dt
    End Function

    Public Sub Tabeal_STAT()
        If Forma_Glowna IsNot Nothing Then Forma_Glowna.TSSL_Polaczenie.Text = "Serwer: " & Connection_Baza.DataSource & "   Baza: " & Connection_Baza.Database
    End Sub

    Public Sub Tabeal_Komunikaty(ByVal Tekst As String)
        If Forma_Glowna IsNot Nothing Then Forma_Glowna.TSSL_Komunikat.Text = Tekst
    End Sub

    ''' <summary>Logs in to the ERP for the company chosen in the strip.</summary>
    Public Function JK_CDN_Logowanie_OPT(ByVal Moduly As String, ByVal Firma As ToolStripComboBox, ByVal Aplikacja As CDNBase.Application, ByRef Login As CDNBase.Login, ByVal Czy_Komunikat_OK As Boolean, ByVal Wlasciciel As IWin32Window, ByVal Czy_Rzuc_Blad As Boolean) As Boolean
        Try
            ' Connects to the strip's selected company with the server settings from
            ' Ustal_Connection; with nothing selected the late-bound .value fails into the Catch.
            ' Login is assigned only on success.
            Login = Aplikacja.Login(ConfigurationManager.AppSettings("Operator"), ConfigurationManager.AppSettings("Operator_Haslo"), Polaczenie(Firma.SelectedItem.value))
            If Czy_Komunikat_OK Then JK_Komunikat(_Tlo.Niebieski, _Ikona.Niebieska_Informacja, "Logowanie", "||Zalogowano do firmy " & Firma.Text, Wlasciciel)
            Return True
        Catch ex As Exception
            ' Rethrows with the original stack and no message, for callers that handle the error
            ' themselves.
            If Czy_Rzuc_Blad Then Throw
            JK_Komunikat(_Tlo.Czerwony, _Ikona.Czerwona_Klatka, "Błąd logowania", "||Nie udało się zalogować do firmy " & Firma.Text & ".||" & ex.Message, Wlasciciel)
            Return False
        End Try
    End Function

    Public Sub Wylogowanie(ByVal Wlasciciel As IWin32Window, ByVal Czy_Komunikat As Boolean)
        ' Only the module's JK_OPT_Login is cleared; a Login a caller got through the ByRef
        ' argument stays.
        JK_OPT_Login = Nothing
        If Czy_Komunikat Then JK_Komunikat(_Tlo.Niebieski, _Ikona.Niebieska_Informacja, "Logowanie", "||Wylogowano.", Wlasciciel)
    End Sub

    Public Sub JK_Progres_Pokaz_Center_Form(ByVal Forma As Form, ByVal Progres As JK_Progress)
        ' Centres on the form with integer division: a form at Left 100, Width 800 and the
        ' 260-wide window give Left 100 + 270 = 370.
        Progres.Location = New Point(Forma.Left + (Forma.Width - Progres.Width) \ 2, Forma.Top + (Forma.Height - Progres.Height) \ 2)
        Progres.Show()
        Progres.Refresh()
    End Sub

    Public Sub JK_Progres_Ukryj(ByVal Progres As JK_Progress)
        Progres.Hide()
    End Sub

    Private Function Okno_Statusu() As Form_Status
        ' Created on first use and again once disposed, so callers get a window they can write to.
        If Status Is Nothing OrElse Status.IsDisposed Then Status = New Form_Status
        Return Status
    End Function

    ''' <summary>Adds a line to the status window; a line starting "#C" is shown red, without the prefix.</summary>
    Public Sub Form_Status_Dodaj_Opis(ByVal Opis As String)
        Dim t As RichTextBox = Okno_Statusu().Opis
        ' Moving the caret to the end and setting SelectionColor first makes AppendText use that
        ' colour: "#CBłąd" is appended as "Błąd" in red, other lines in the box's own colour.
        t.SelectionStart = t.TextLength
        t.SelectionColor = If(Opis.StartsWith("#C"), Color.Red, t.ForeColor)
        t.AppendText(If(Opis.StartsWith("#C"), Opis.Substring(2), Opis) & vbNewLine)
        ' Status was set by Okno_Statusu above; Show is modeless, so work continues while the
        ' window is open.
        If Not Status.Visible Then Status.Show()
    End Sub

    ''' <summary>A debug line: to the debug output, to the status window when Czy_Pokaz, to the file Plik when named.</summary>
    Public Sub Form_Status_Dodaj_Opis_Debug(ByVal Opis As String, ByVal Czy_Pokaz As Boolean, ByVal Plik As String)
        Debug.WriteLine(Opis)
        If Czy_Pokaz Then Form_Status_Dodaj_Opis(Opis)
        ' A Plik of Nothing compares equal to "" in VB, so it also skips the file.
        If Plik <> "" Then IO.File.AppendAllText(Plik, Now & " " & Opis & vbNewLine)
    End Sub

    ''' <summary>Brackets a long operation: True clears the status window and starts it, False ends it.</summary>
    Public Sub JK_Powiedz(ByVal Czy_Poczatek As Boolean)
        If Czy_Poczatek Then
            Okno_Statusu().Opis.Clear()
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
        Form_Status_Dodaj_Opis(If(Czy_Poczatek, "Start: ", "Koniec: ") & Now)
    End Sub

    Public Sub JK_Redukuj_Pamiec()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Public Function JK_Null(ByVal Wartosc As Object, ByVal Domyslna As Object) As Object
        ' Covers both Nothing and DBNull, e.g. JK_Null(DBNull.Value, "") gives "" and JK_Null(5,
        ' "") gives 5.
        If Wartosc Is Nothing OrElse IsDBNull(Wartosc) Then Return Domyslna
        Return Wartosc
    End Function

    ''' <summary>An anchor for a debugger breakpoint; does nothing.</summary>
    Public Sub oo()
    End Sub
End Module
