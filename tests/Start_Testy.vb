Imports JK_Bibliotekax_4

''' <summary>
''' Checks the program's start-up connection to the sample company, the refreshing of payroll lists,
''' company switching under the license number, and the reaction to an unreachable server. The tests
''' reach the database directly through Connection_Baza. What they change, the license number and
''' the server, is reset in Finally blocks so later tests in the collection start from the same
''' state.
''' </summary>
<Collection("Program")>
Public Class Start_Testy
    ''' <summary>
    ''' Item texts are read through GetItemText afresh on each call, so a refresh shows up.
    ''' </summary>
    Private Shared Function Listy(ByVal f As Form) As List(Of String)
        Dim c As ComboBox = Kontrolka(Of ComboBox)(f, "ComboBox_Listy")
        Return c.Items.Cast(Of Object).Select(Function(x) c.GetItemText(x)).ToList()
    End Function

    <Fact>
    Public Sub Start_laczy_z_firma_i_pokazuje_otwarte_listy_plac_i_dodatki()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Nowy_Program()
                  Assert.Equal("Firma Demo", f.TSCB_Wielofirmowosc.Text)
                  Assert.Contains("CDN_Firma_Demo", f.TSSL_Polaczenie.Text)
                  Assert.Contains("EPP/12/2026", Listy(f))
                  Assert.Contains("UCP/12/2026", Listy(f))
                  Assert.DoesNotContain("EPP/11/2026", Listy(f))
                  Assert.Equal({"Premia uznaniowa", "Delegacja", "Dyżur", "Premia_za_dyspozycyjność"}, Kontrolka(Of ComboBox)(f, "ComboBox_Dodatek").Items.Cast(Of String))
                  f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub Odswiez_pokazuje_liste_dodana_w_bazie()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Nowy_Program()
                  ' The list is inserted straight into the database, so the form shows it only
                  ' after the refresh button is clicked.
                  Using k As New SqlClient.SqlCommand("INSERT INTO CDN.ListyPlac (LPL_NumerPelny, LPL_Zamknieta, LPL_MiesiacDeklaracji) VALUES (@numer, 0, '2026-12-01')", Connection_Baza)
                      k.Parameters.AddWithValue("@numer", "DOD/12/2026")
                      k.ExecuteNonQuery()
                  End Using
                  Assert.DoesNotContain("DOD/12/2026", Listy(f))
                  Kontrolka(Of Button)(f, "Button_OdswiezLP").PerformClick()
                  Assert.Contains("DOD/12/2026", Listy(f))
                  f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub Zmiana_firmy_laczy_z_jej_baza_tylko_przy_licencji_powyzej_1()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Nowy_Program()
                  Try
                      ' With the license number left at 0, choosing the second company keeps the
                      ' demo database.
                      f.TSCB_Wielofirmowosc.SelectedIndex = 1
                      Assert.Equal("CDN_Firma_Demo", Connection_Baza.Database)
                      Assert.DoesNotContain("EPP/12/2026/F2", Listy(f))

                      _Licencja_WersjaNr = 2
                      ' Index 0 is selected before 1 so that the selection really changes again
                      ' after the license number is raised.
                      f.TSCB_Wielofirmowosc.SelectedIndex = 0
                      f.TSCB_Wielofirmowosc.SelectedIndex = 1
                      Assert.Equal("CDN_Firma_Druga", Connection_Baza.Database)
                      Assert.Equal({"EPP/12/2026/F2"}, Listy(f))
                      Assert.Contains("CDN_Firma_Druga", f.TSSL_Polaczenie.Text)
                  Finally
                      _Licencja_WersjaNr = 0
                      f.Close()
                  End Try
              End Sub)
    End Sub

    <Fact>
    Public Sub Nieosiagalny_serwer_ustawia_Tag_formy_na_False()
        Na_UI(Sub()
                  Dim f As New Form_Pusta
                  ' The server is stopped so that Ustal_Connection fails and sets Tag to False;
                  ' Finally starts it again even if an assertion fails.
                  Serwer_SQL.Zatrzymaj()
                  Try
                      Komunikaty.Clear()
                      Ustal_Connection(f, True, "KB;KP", True)
                      Assert.Equal(False, f.Tag)
                      Assert.Contains(Komunikaty, Function(k) k.StartsWith("Błąd połączenia"))
                  Finally
                      Serwer_SQL.Uruchom()
                  End Try
                  ' With the server back, the same call with the other flags must succeed and set
                  ' Tag to True.
                  Ustal_Connection(f, False, "KB;KP", False)
                  Assert.Equal(True, f.Tag)
              End Sub)
    End Sub
End Class
