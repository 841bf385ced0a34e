''' <summary>
''' Imports loaded spreadsheet rows into payroll elements of the sample company and checks the
''' stored values through Wartosci. Counts are taken before each import, so the assertions test
''' growth by exactly one element whatever earlier tests left in the shared database.
''' Arkusz_Wczytany opens the program with the file, checks the preselected payroll list, picks an
''' employee identification mode and loads the sheet, which every import here needs first.
''' </summary>
<Collection("Program")>
Public Class Import_Testy
    ' Sample company: payroll list EPP/12/2026 holds payment 1 (KOWALSKI) and 2 (NOWAK), none for WISNIEWSKI;
    ' pay type 1 = Premia uznaniowa, 5 = Nagroda.

    Private Shared Function Arkusz_Wczytany(ByVal Identyfikacja As String) As JK_Import_KiP2.JK_Import_KiP2
        Dim f As JK_Import_KiP2.JK_Import_KiP2 = Program_Z_Plikiem(False)
        Assert.Equal("EPP/12/2026", Kontrolka(Of ComboBox)(f, "ComboBox_Listy").Text)
        Kontrolka(Of RadioButton)(f, Identyfikacja).Checked = True
        Wczytaj(f)
        Return f
    End Function

    <Fact>
    Public Sub Import_arkusza_dodaje_elementy_i_zglasza_brak_wyplaty()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Arkusz_Wczytany("RB_Akronim")
                  ' Read against the class comment, the arguments are payment and then pay type:
                  ' 1,1 is KOWALSKI's Premia uznaniowa and 2,1 is NOWAK's.
                  Dim Kowalski As Integer = Wartosci(1, 1).Count, Nowak As Integer = Wartosci(2, 1).Count
                  Dim Status As String = Importuj(f)
                  Assert.Equal(500.5, Wartosci(1, 1).Last)
                  Assert.Equal(Kowalski + 1, Wartosci(1, 1).Count)
                  Assert.Equal(300, Wartosci(2, 1).Last)
                  Assert.Equal(Nowak + 1, Wartosci(2, 1).Count)
                  ' WISNIEWSKI has no payment on the list, so his row is reported in the status
                  ' and adds nothing.
                  Assert.Contains("Pracownik WISNIEWSKI nie ma naliczonej wypłaty lub wypłata jest zamknięta!", Status)
                  Assert.Contains("Zakonczono import dodatkow.", Status)
                  f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub Aktualizacja_nadpisuje_element_zamiast_dodawac()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Arkusz_Wczytany("RB_Akronim")
                  Importuj(f)
                  ' Every pay type 1 element is set to 1, so the import with updating switched on
                  ' must write 500.5 and 300 back over them; First is checked because no element
                  ' is added.
                  Using k As New SqlClient.SqlCommand("UPDATE CDN.WypElementy SET WPE_Wartosc = @wartosc WHERE WPE_TwpId = @typ", JK_Bibliotekax_4.Connection_Baza)
                      k.Parameters.AddWithValue("@wartosc", 1)
                      k.Parameters.AddWithValue("@typ", 1)
                      k.ExecuteNonQuery()
                  End Using
                  Dim Kowalski As Integer = Wartosci(1, 1).Count
                  Kontrolka(Of CheckBox)(f, "CheckBox_Czy_Aktualizuj_Elementy_Wyplaty").Checked = True
                  Importuj(f)
                  Assert.Equal(Kowalski, Wartosci(1, 1).Count)
                  Assert.Equal(500.5, Wartosci(1, 1).First)
                  Assert.Equal(300, Wartosci(2, 1).First)
                  f.Close()
              End Sub)
    End Sub

    <Theory>
    <InlineData("RB_Nazwisko", "Nazwisko i imię")>
    <InlineData("RB_Imie", "Imię i nazwisko")>
    <InlineData("RB_PESEL", "PESEL")>
    Public Sub Pracownik_odszukany_wg_wybranej_identyfikacji(ByVal Identyfikacja As String, ByVal Kolumna As String)
        ' Each identification mode gets its own key column name and the data range A6:E1000, and
        ' each must still add one premium element for KOWALSKI.
        Na_UI(Sub() Z_Parametrami(Sub()
                                      Dim f As JK_Import_KiP2.JK_Import_KiP2 = Arkusz_Wczytany(Identyfikacja)
                                      Dim Kowalski As Integer = Wartosci(1, 1).Count
                                      Importuj(f)
                                      Assert.Equal(Kowalski + 1, Wartosci(1, 1).Count)
                                      f.Close()
                                  End Sub, "Nazwa kolumny zawierającej Akronim/Kod pracownika", Kolumna, "Zakres danych z nagłówkami", "A6:E1000"))
    End Sub

    <Fact>
    Public Sub Nieznany_pracownik_zgloszony()
        Na_UI(Sub()
                  ' Surname mode with the default key column still reads KOWALSKI, which matches
                  ' no employee, so nothing is added and the miss is reported.
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Arkusz_Wczytany("RB_Nazwisko")
                  Dim Kowalski As Integer = Wartosci(1, 1).Count
                  Assert.Contains("Pracownika KOWALSKI nie ma w liście płac!", Importuj(f))
                  Assert.Equal(Kowalski, Wartosci(1, 1).Count)
                  f.Close()
              End Sub)
    End Sub

    <Theory>
    <InlineData("Nazwisko + Imię + DataUrodzenia", "Nazwisko + Imię + data urodzenia")>
    <InlineData("pojedyncza kolumna", "AKRONIM")>
    Public Sub Import_kolumn_z_kluczem_laczonym(ByVal Rodzaj As String, ByVal Kolumny As String)
        ' Worked mapping: ~ separates pairs and ^ separates a list item from its header, so Premia
        ' uznaniowa reads the two-line header and Premia roczna reads the Nagroda column. Premia
        ' roczna is still reported as missing, and Nagroda's 400 goes only to NOWAK, payment 2.
        Na_UI(Sub() Z_Parametrami(Sub()
                                      Dim f As JK_Import_KiP2.JK_Import_KiP2 = Program_Z_Plikiem(True)
                                      Kontrolka(Of RadioButton)(f, "RB_Laczona").Checked = True
                                      Wczytaj(f)
                                      Dim Nagroda_Kowalski As Integer = Wartosci(1, 5).Count, Premia_Kowalski As Integer = Wartosci(1, 1).Count
                                      Dim Status As String = Importuj(f)
                                      Assert.Equal(150.25, Wartosci(1, 1).Last)
                                      Assert.Equal(Premia_Kowalski + 1, Wartosci(1, 1).Count)
                                      Assert.Equal(400, Wartosci(2, 5).Last)
                                      Assert.Equal(Nagroda_Kowalski, Wartosci(1, 5).Count)
                                      Assert.Contains("Brak dodatku: Premia roczna", Status)
                                      f.Close()
                                  End Sub, "Lista dodatków (kolumn) rozdzielona średnikiem przy imporcie wg kolumn", "Premia uznaniowa;Nagroda;Premia roczna",
                                  "Mapowanie listy dodatków do kolumn arkusza", "Premia uznaniowa^PREMIA." & vbCrLf & "UZNANIOWA~Premia roczna^Nagroda",
                                  "Rodzaj kolumny łączonej (Akronim/Kod pracownika)", Rodzaj, "Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", Kolumny))
    End Sub

    <Fact>
    Public Sub W_wersji_demo_import_odmowiony()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Arkusz_Wczytany("RB_Akronim")
                  Dim Kowalski As Integer = Wartosci(1, 1).Count
                  ' Saving in the DEMO version must show a DEMO message and leave the element
                  ' count unchanged.
                  Kontrolka(Of Button)(f, "Button_Zapisz").PerformClick()
                  Assert.Contains(Komunikaty, Function(k) k.StartsWith("Wersja DEMO"))
                  Assert.Equal(Kowalski, Wartosci(1, 1).Count)
                  f.Close()
              End Sub)
    End Sub
End Class
