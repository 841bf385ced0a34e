Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

''' <summary>The SQL Server stand-in on the port of the tests' App.config, with fresh databases for the run.</summary>
Public Class Serwer_SQL
    Implements IDisposable
    Private Shared Proces As Process
    ''' <summary>
    ''' The GUID makes the directory unique to this test process, and because the field is Shared, a
    ''' restart through Uruchom hands the server the same path again.
    ''' </summary>
    Private Shared ReadOnly Dane As String = IO.Path.Combine(IO.Path.GetTempPath(), "JKImportKiP2_testy_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Uruchom()
    End Sub

    Public Shared Sub Uruchom()
        Dim Bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        ' BaseDirectory ends in a separator, and the trim removes it. With forward slashes, a Bin
        ' of root/tests/bin/Debug/net10.0 then gives "Debug" as the configuration folder's name.
        ' Four ".." steps climb back to root, so the DLL is looked for at
        ' root/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll.
        Dim Dll As String = IO.Path.GetFullPath(IO.Path.Combine(Bin, "..", "..", "..", "..", "stubs", "SqlServer", "bin", IO.Path.GetFileName(IO.Path.GetDirectoryName(Bin)), "net10.0", "SqlServer.dll"))
        ' Both paths are quoted so spaces survive. The server gets the port 14330 and the data
        ' directory as its two arguments.
        Proces = Process.Start(New ProcessStartInfo("dotnet", """" & Dll & """ 14330 """ & Dane & """") With {.UseShellExecute = False})
        ' Polls the port up to 100 times, 100 ms apart, so it waits about ten seconds. If the port
        ' never answers, the loop ends without an error.
        For i As Integer = 1 To 100
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", 14330)
                    Exit For
                End Using
            Catch ex As Net.Sockets.SocketException
                Thread.Sleep(100)
            End Try
        Next
        ' Pooled connections to an earlier server process would be dead, so the pools are emptied
        ' after each start and each stop.
        SqlClient.SqlConnection.ClearAllPools()
    End Sub

    Public Shared Sub Zatrzymaj()
        Proces.Kill()
        ' Waiting for the exit lets the port be reused by a following Uruchom.
        Proces.WaitForExit()
        SqlClient.SqlConnection.ClearAllPools()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Zatrzymaj()
    End Sub
End Class

''' <summary>
''' One Serwer_SQL is created for all test classes in the "Program" collection and disposed after
''' them, so the server starts once per run of that collection.
''' </summary>
<CollectionDefinition("Program")>
Public Class Program_Kolekcja
    Implements ICollectionFixture(Of Serwer_SQL)
End Class

''' <summary>Runs the tests' window code on one thread, closes message boxes and answers the file dialog.</summary>
Public Module UI
    Private ReadOnly Zadania As New BlockingCollection(Of Action)
    Private Watek As Thread
    Public ReadOnly Komunikaty As New List(Of String)
    Public Plik_Do_Wskazania As String

    ''' <summary>
    ''' Starts the worker thread on first use. It queues the action, blocks the caller until it has
    ''' run, and rethrows its exception on the caller's thread with the original stack trace kept.
    ''' </summary>
    Public Sub Na_UI(ByVal a As Action)
        If Watek Is Nothing Then
            Watek = New Thread(Sub()
                                   ' A Windows Forms timer ticks only on this thread while it
                                   ' pumps messages. This is the case inside a modal box or dialog
                                   ' that a queued action opens, which is how Odpowiedz answers
                                   ' it.
                                   Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
                                   AddHandler t.Tick, AddressOf Odpowiedz
                                   t.Start()
                                   For Each z As Action In Zadania.GetConsumingEnumerable()
                                       z()
                                   Next
                               End Sub) With {.IsBackground = True}
            ' Windows Forms and the file dialogs need a single-threaded apartment.
            Watek.SetApartmentState(ApartmentState.STA)
            Watek.Start()
        End If
        Dim Blad As Exception = Nothing
        Dim Gotowe As New ManualResetEventSlim
        Zadania.Add(Sub()
                        Try
                            a()
                        Catch ex As Exception
                            Blad = ex
                        End Try
                        Gotowe.Set()
                    End Sub)
        Gotowe.Wait()
        If Blad IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Blad).Throw()
    End Sub

    Private Sub Odpowiedz(ByVal sender As Object, ByVal e As EventArgs)
        ' The list is copied first because closing a form changes OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType.Name = "MessageBoxForm" Then
                ' The message text is read from a non-public field and recorded as "caption: text"
                ' in Komunikaty.
                Komunikaty.Add(f.Text & ": " & f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                f.Close()
            ElseIf f.GetType.Name = "DialogForm" Then
                ' With no path set, the dialog is cancelled. Otherwise the path is typed into the
                ' editable plain ComboBox and the dialog is accepted.
                If Plik_Do_Wskazania Is Nothing Then
                    f.CancelButton.PerformClick()
                Else
                    f.Controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = Plik_Do_Wskazania
                    f.AcceptButton.PerformClick()
                End If
            End If
        Next
    End Sub

    Public Function Kontrolka(Of T As Control)(ByVal Forma As Form, ByVal Nazwa As String) As T
        ' The search covers nested controls. It throws if the name is not found or the control is
        ' not a T.
        Return Forma.Controls.Find(Nazwa, True)(0)
    End Function

    ''' <summary>A new main form, shown, as the program starts it.</summary>
    Public Function Nowy_Program() As JK_Import_KiP2.JK_Import_KiP2
        Dim f As New JK_Import_KiP2.JK_Import_KiP2
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Runs Akcja with the parameters stored as given (name, value, ...), then stores their defaults back.</summary>
    Public Sub Z_Parametrami(ByVal Akcja As Action, ByVal ParamArray Pary As String())
        ' Pary must hold name, value pairs; an odd count fails at Pary(i + 1).
        For i As Integer = 0 To Pary.Length - 1 Step 2
            JK_Bibliotekax_4.Rejestr_Zapisz(Pary(i), Pary(i + 1))
        Next
        Try
            Akcja()
        Finally
            ' The defaults are restored even when Akcja throws. Each name must exist in
            ' MyApp_Par_Dodatkowe, or Find returns Nothing.
            For i As Integer = 0 To Pary.Length - 1 Step 2
                Dim Nazwa As String = Pary(i)
                JK_Bibliotekax_4.Rejestr_Zapisz(Nazwa, JK_Bibliotekax_4.MyApp_Par_Dodatkowe.Find(Function(p) p.Nazwa = Nazwa).Wartosc_Domyslna)
            Next
        End Try
    End Sub

    ''' <summary>A new main form with the test workbook chosen through the file dialog, per sheet or as columns.</summary>
    Public Function Program_Z_Plikiem(ByVal Jako_Kolumny As Boolean) As JK_Import_KiP2.JK_Import_KiP2
        Dim f As JK_Import_KiP2.JK_Import_KiP2 = Nowy_Program()
        If Jako_Kolumny Then
            Kontrolka(Of RadioButton)(f, "RadioButton_JakoKolumny").Checked = True
        Else
            Kontrolka(Of ComboBox)(f, "ComboBox_Dodatek").SelectedItem = "Premia uznaniowa"
        End If
        ' This is set before the click so the timer answers the opened dialog with this workbook.
        ' It stays set for later dialogs.
        Plik_Do_Wskazania = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dane", "dodatki.xlsx")
        Kontrolka(Of Button)(f, "Button_Plik").PerformClick()
        If Jako_Kolumny Then Kontrolka(Of ComboBox)(f, "ComboBox_Arkusz").SelectedIndex = 1
        Return f
    End Function

    ''' <summary>Button_WczytajArkusz; the grid's rows.</summary>
    Public Function Wczytaj(ByVal f As Form) As DataTable
        ' Clearing first leaves in Komunikaty only the messages raised by this load.
        Komunikaty.Clear()
        Kontrolka(Of Button)(f, "Button_WczytajArkusz").PerformClick()
        Return Kontrolka(Of DataGridView)(f, "DataGridView1").DataSource
    End Function

    ''' <summary>The values of the payment elements of one pay type on one payment, in the order written.</summary>
    Public Function Wartosci(ByVal Wyplata As Integer, ByVal Typ As Integer) As List(Of Double)
        Dim dt As New DataTable
        ' Ordering by WPE_WpeId returns the rows in the order they were written.
        Using k As New SqlClient.SqlCommand("SELECT WPE_Wartosc FROM CDN.WypElementy WHERE WPE_WplId = @wyplata AND WPE_TwpId = @typ ORDER BY WPE_WpeId", JK_Bibliotekax_4.Connection_Baza)
            k.Parameters.AddWithValue("@wyplata", Wyplata)
            k.Parameters.AddWithValue("@typ", Typ)
            dt.Load(k.ExecuteReader())
        End Using
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(0))).ToList()
    End Function

    ''' <summary>Button_Zapisz behind the demo check (the test's own assignment); the status window's text.</summary>
    Public Function Importuj(ByVal f As Form) As String
        ' The flag is set back to True in Finally even if the import throws.
        JK_Bibliotekax_4._Czy_Wersja_Demo = False
        Try
            Kontrolka(Of Button)(f, "Button_Zapisz").PerformClick()
        Finally
            JK_Bibliotekax_4._Czy_Wersja_Demo = True
        End Try
        ' Single requires exactly one open Form_Status.
        Return Application.OpenForms.OfType(Of JK_Bibliotekax_4.Form_Status).Single.Opis.Text
    End Function
End Module
