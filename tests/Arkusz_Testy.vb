''' <summary>
''' Drives the import form through a spreadsheet file: it lists the sheets, loads a sheet into a
''' DataTable as the program starts, and loads it again with options overridden through
''' Z_Parametrami. Each test then checks the table, the status label and the collected messages.
''' Membership in the xUnit collection Program keeps these tests from running in parallel with the
''' other classes in that collection.
''' </summary>
<Collection("Program")>
Public Class Arkusz_Testy
    <Fact>
    Public Sub Wskazanie_pliku_listuje_arkusze()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Program_Z_Plikiem(False)
                  Dim a As ComboBox = Kontrolka(Of ComboBox)(f, "ComboBox_Arkusz")
                  ' Assert.Equal on sequences compares in order, so the sheets must be listed in
                  ' this order, each name ending in $.
                  Assert.Equal({"Premia uznaniowa$", "Kolumny$"}, a.Items.Cast(Of Object).Select(Function(x) a.GetItemText(x)))
                  Assert.True(Kontrolka(Of Button)(f, "Button_WczytajArkusz").Enabled)
                  f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub Arkusz_dodatku_bez_pustych_kluczy_i_kwot_zero()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Program_Z_Plikiem(False)
                  Dim dt As DataTable = Wczytaj(f)
                  Assert.Equal("Pracownik", dt.Columns(0).ColumnName)
                  ' Three keys are expected here, and the next test gets four rows when zero
                  ' amounts are kept, so exactly one row of this sheet is dropped for its zero
                  ' amount.
                  Assert.Equal({"KOWALSKI", "NOWAK", "WISNIEWSKI"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("Pracownik").ToString))
                  Assert.Equal(500.5, dt.Rows(0)("Kwota"))
                  Assert.Contains("Informacja: " & vbNewLine & "Wczytano rekordów: 3 - Wersja DEMO", Komunikaty)
                  Assert.Equal("dane gotowe do importu", Kontrolka(Of Label)(f, "Label_Ostatnio").Text)
                  f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub Kwoty_zero_zostaja_gdy_parametr_Nie()
        ' Z_Parametrami takes the test body first and then name and value pairs; here the
        ' zero-amount option is set to Nie.
        Na_UI(Sub() Z_Parametrami(Sub()
                                      Dim f As JK_Import_KiP2.JK_Import_KiP2 = Program_Z_Plikiem(False)
                                      Assert.Equal(4, Wczytaj(f).Rows.Count)
                                      f.Close()
                                  End Sub, "Czy pomijać wiersze z kwotą 0 <Tak/Nie>", "Nie"))
    End Sub

    <Fact>
    Public Sub Brak_kolumny_konczy_wczytywanie_bledem()
        Na_UI(Sub() Z_Parametrami(Sub()
                                      Dim f As JK_Import_KiP2.JK_Import_KiP2 = Program_Z_Plikiem(False)
                                      Wczytaj(f)
                                      Assert.Equal("nie udało się wczytać danych!", Kontrolka(Of Label)(f, "Label_Ostatnio").Text)
                                      ' The error must name the missing column in quotes, matching
                                      ' the value BRAK given for the key-column option.
                                      Assert.Contains(Komunikaty, Function(k) k.StartsWith("Błąd (Importuj_Dane)") AndAlso k.Contains("'BRAK'"))
                                      f.Close()
                                  End Sub, "Nazwa kolumny zawierającej Akronim/Kod pracownika", "BRAK"))
    End Sub

    <Fact>
    Public Sub Dodatki_jako_kolumny_przez_mapowanie_naglowkow()
        ' The mapping value pairs a list item with a header, separated by ^, and this header spans
        ' two lines, PREMIA. and UZNANIOWA.
        Na_UI(Sub() Z_Parametrami(Sub()
                                      Dim f As JK_Import_KiP2.JK_Import_KiP2 = Program_Z_Plikiem(True)
                                      Dim dt As DataTable = Wczytaj(f)
                                      Assert.Equal({"Pracownik", "Premia uznaniowa", "Nagroda"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
                                      Assert.Equal(2, dt.Rows.Count)
                                      Assert.Equal("Kowalski Jan 1980-05-17", dt.Rows(0)("Pracownik"))
                                      ' CDbl is needed because cells may hold text: the second
                                      ' row's premium comes back as the string 0, not a number.
                                      Assert.Equal(150.25, CDbl(dt.Rows(0)("Premia uznaniowa")))
                                      Assert.Equal("0", dt.Rows(1)("Premia uznaniowa"))
                                      Assert.Equal(400, CDbl(dt.Rows(1)("Nagroda")))
                                      f.Close()
                                  End Sub, "Lista dodatków (kolumn) rozdzielona średnikiem przy imporcie wg kolumn", "Premia uznaniowa;Nagroda",
                                  "Mapowanie listy dodatków do kolumn arkusza", "Premia uznaniowa^PREMIA." & vbCrLf & "UZNANIOWA"))
    End Sub
End Class
