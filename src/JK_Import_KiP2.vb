' Reads payroll additions from an Excel workbook through the ACE OLE DB provider, shows them in
' DataGridView1 and writes them as payroll elements into an open payroll list through CDN session
' objects. There are two modes. In separate-sheets mode, Importuj_Dane reads one sheet named after
' the addition chosen in ComboBox_Dodatek, and the parameterless Button_Zapisz_Click saves it. In
' columns mode, Importuj_Dane_Kolumny reads one sheet holding several addition columns, and
' Button_Zapisz_Kolumny_Click saves it. The dt field carries the loaded rows from loading to
' saving. Most selection changes clear the grid and disable Button_Zapisz, so the expected order
' is: pick a file, load, then save. Configuration defaults are registered in the constructor under
' the same label strings that the load and save code passes to Rejestr_Odczytaj.
Imports System.Data.OleDb

Imports JK_Bibliotekax_4
Imports CDNWypb
Imports CDNPrac
Imports CDNPlcfg

Public Class JK_Import_KiP2
    ''' <summary>
    ''' Rows loaded by either import method and walked by both save methods. Its key column is
    ''' always named "Pracownik": Importuj_Dane aliases it in SQL and Importuj_Dane_Kolumny creates
    ''' it explicitly.
    ''' </summary>
    Public dt As New DataTable
    Public JK_Progres As New JK_Bibliotekax_4.JK_Progress

    ''' <summary>
    ''' Set True only after a successful load and reset to False when the addition changes in
    ''' separate-sheets mode. It is combined with the list and addition selections to enable
    ''' Button_Zapisz.
    ''' </summary>
    Dim dane_wczytane As Boolean = False

    'Optima objects
    Private _Application As New CDNBase.Application


    ''' <summary>
    ''' Built from the chosen file and used only to list sheets in Button_Plik_Click. Both load
    ''' methods build their own connection string from OpenFileDialog1.FileName.
    ''' </summary>
    Public connectionString As String
    Public excelConnection As OleDbConnection

    ''' <summary>
    ''' Read once in the Load handler. When True, both save methods run the PPK calculation, the
    ''' recalculation and the session save a second time for every element written.
    ''' </summary>
    Public Czy_Przelicz_x_2 As Boolean = False

    ''' <summary>
    ''' Clears the grid and disables saving first, so rows loaded from a previously chosen file
    ''' cannot be saved after a new file is picked. HDR=YES makes the first row of a range supply
    ''' column names; IMEX=1 makes the provider read mixed-type columns as text.
    ''' </summary>
    Private Sub Button_Plik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Plik.Click
        DataGridView1.DataSource = Nothing
        Button_Zapisz.Enabled = False

        If (OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;IMEX=1;HDR=YES';"
            ' This connection is only used to list sheets and is closed once they are listed.
            ' Loading the data opens its own connection through the adapter connection string.
            excelConnection = New OleDbConnection(connectionString)
            excelConnection.Open()
            Button_WczytajArkusz.Enabled = True
            TextBox1.Text = OpenFileDialog1.FileName
        Else
            Button_WczytajArkusz.Enabled = False
            TextBox1.Text = ""
        End If


        ' The Enabled flag set just above doubles as the "file was chosen and opened" signal.
        If Button_WczytajArkusz.Enabled Then
            Dim schemaTable As New DataTable
            ' The restriction array keeps only schema rows of type TABLE, which are the workbook's
            ' sheets and named ranges. TABLE_NAME is what the provider expects inside brackets in
            ' a query, such as a sheet name followed by "$". The connection is closed right after
            ' listing.
            schemaTable = excelConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            excelConnection.Close()
            ' ComboBox_Arkusz.Text is later joined directly with the configured range in
            ' Importuj_Dane_Kolumny, so it must stay the provider's table name.
            ComboBox_Arkusz.DataSource = schemaTable
            ComboBox_Arkusz.DisplayMember = "TABLE_NAME"
            ComboBox_Arkusz.SelectedIndex = 0
            ComboBox_Arkusz.Enabled = True
        Else
            ComboBox_Arkusz.Enabled = False
            ComboBox_Arkusz.DataSource = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The mode radio decides which loader fills dt. The matching save method is chosen by the same
    ''' mode in the Button_Zapisz click handler.
    ''' </summary>
    Private Sub Button_WczytajArkusz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WczytajArkusz.Click
        If RadioButton_OsobneArkusze.Checked Then
            Importuj_Dane()
        Else
            Importuj_Dane_Kolumny()
        End If
    End Sub

    ''' <summary>
    ''' Registers every configuration parameter with a default value and a group name before
    ''' connecting. Parameters given the Tablicax kind also carry their list of allowed choices.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' The separate-sheets loader splits this list on ";". Each item then serves as the sheet
        ' name, with "$" appended, and as the TWP_Nazwa looked up when saving.
        MyApp_Par_Dodatkowe.AddNew("Lista dodatków rozdzielona średnikiem", "Premia uznaniowa;Delegacja;Dyżur;Premia_za_dyspozycyjność", "Osobne pliki dodatków")
        ' With HDR=YES, the first row of this range (row 6 here) supplies the column names.
        ' Importuj_Dane expects columns named "Kwota" and "Nazwisko i imię" there, plus the key
        ' column.
        MyApp_Par_Dodatkowe.AddNew("Zakres danych z nagłówkami", "A6:C1000", "Osobne pliki dodatków")

        MyApp_Par_Dodatkowe.AddNew("Zakres danych z nagłówkami przy imporcie wg kolumn", "A6:Z1000", "Dodatki w kolumnach")
        MyApp_Par_Dodatkowe.AddNew("Lista dodatków (kolumn) rozdzielona średnikiem przy imporcie wg kolumn", "Premia uznaniowa", "Dodatki w kolumnach")
        ' Format parsed in Importuj_Dane_Kolumny: pairs are separated by "~", and each pair is
        ' "addition name^sheet column header". The default maps one addition to a single header.
        MyApp_Par_Dodatkowe.AddNew("Mapowanie listy dodatków do kolumn arkusza", "Premia uznaniowa^PREMIA INFLACYJNA/PREMIA UZNANIOWA BRUTTO", "Dodatki w kolumnach")

        ' Both Tak/Nie settings are compared after Trim and ToUpper against "TAK", so "tak" or "
        ' Tak " also count as yes.
        MyApp_Par_Dodatkowe.AddNew("Czy pomijać wiersze z kwotą 0 <Tak/Nie>", "Tak", "Wspólne", JK_Bibliotekax_4.JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Tablicax, {"Tak", "Nie"})

        MyApp_Par_Dodatkowe.AddNew("Czy przyliczać podwójnie <Tak/Nie>", "Tak", "Wspólne", JK_Bibliotekax_4.JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Tablicax, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Nazwa kolumny zawierającej Akronim/Kod pracownika", "AKRONIM", "Kolumny akronimu")
        MyApp_Par_Dodatkowe.AddNew("Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", "Nazwisko + Imię + data urodzenia", "Kolumny akronimu")
        ' This value must match one of the exact strings tested in Importuj_Dane_Kolumny and in
        ' the RB_Laczona branch of the column save. Any other text falls into the empty Case Else.
        MyApp_Par_Dodatkowe.AddNew("Rodzaj kolumny łączonej (Akronim/Kod pracownika)", "pojedyncza kolumna", "Kolumny akronimu", JK_Bibliotekax_4.JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Tablicax, {"pojedyncza kolumna", "Imię + Nazwisko", "Nazwisko + Imię", "Nazwisko + Imię + DataUrodzenia"})

        _Bledy_Do_Logu = True

        ' Wired with AddHandler rather than Handles, so the company-switch handler is attached
        ' only from this constructor.
        AddHandler Me.TSCB_Wielofirmowosc.SelectedIndexChanged, AddressOf TSCB_Wielofirmowosc_SelectedIndexChanged

        ' If Tag is False after Ustal_Connection, the End statement terminates the whole
        ' application at once, and no form is shown.
        Ustal_Connection(Me, True, "KB;KP", True)
        If Tag = False Then
            End
        End If

    End Sub

    Private Sub JK_Import_KiP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SS_Dolny.Visible = True
        SS_Gorny.Visible = True

        _Czy_Wersja_Demo = _Czy_Wersja_Demo

        Label_Ostatnio.Text = "wczytaj dane"

        JK_OPT_Wielofirmowosc(Me, True)

        ' Read only at load, so changing this setting takes effect the next time the form is
        ' opened.
        Czy_Przelicz_x_2 = Rejestr_Odczytaj("Czy przyliczać podwójnie <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

        ' Fills ComboBox_Listy from the current database before the grid is cleared and the panel
        ' is disabled until data is loaded.
        wczytaj_listy_plac()
        DataGridView1.Rows.Clear()
        TableLayoutPanel1.Enabled = False
        Button_Zapisz.Enabled = False


        Try
            ComboBox_Dodatek.Items.Clear()
            ' With the default value, Split(";") yields four items. An empty trailing segment
            ' after a final ";" would add an empty item to the combo.
            Dim dod As String() = Rejestr_Odczytaj("Lista dodatków rozdzielona średnikiem", False).ToString.Split(";")
            For Each zn As String In dod
                ComboBox_Dodatek.Items.Add(zn)
            Next
        Catch ex As Exception
            ' Any exception while reading or splitting the list ends here. The combo keeps
            ' whatever items were added before the failure.
            JK_Komunikat(_Tlo.Czerwony, _Ikona.Czerwona_Klatka, "", "||Błąd konfiguracji dodatków!||Dalsza praca nie jest możliwa.",)
        End Try

        ComboBox_Listy.Focus()
        ComboBox_Listy.Select()
    End Sub

    ''' <summary>
    ''' Builds dt with a "Pracownik" key column plus one string column per configured addition,
    ''' copying each value from the mapped sheet column. Rows with an empty key are dropped.
    ''' </summary>
    Private Sub Importuj_Dane_Kolumny()

        DataGridView1.AutoGenerateColumns = True

        ' Treats an empty name, or one of the bare filter patterns, as "no file chosen". The file
        ' name is used in the connection string without being opened in advance.
        If OpenFileDialog1.FileName <> "" And OpenFileDialog1.FileName <> "*.xls" And OpenFileDialog1.FileName <> "*.xlsx" Then

            JK_Progres_Pokaz_Center_Form(Me, JK_Progres)


            Try
                Dim ConStr As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;IMEX=1;HDR=YES';"

                Dim ListaDodatkow As String = CType(Rejestr_Odczytaj("Lista dodatków (kolumn) rozdzielona średnikiem przy imporcie wg kolumn", False), String)
                Dim lista_nazw() As String = ListaDodatkow.Split(";")

                'Na podstawie tych danych tworzyć rekordset 
                Dim SelectStr As String = "SELECT * FROM  [" & ComboBox_Arkusz.Text.Trim & Rejestr_Odczytaj("Zakres danych z nagłówkami przy imporcie wg kolumn", False).ToString.Trim & "]  "

                Dim oleDbDataAdapter1 As New OleDbDataAdapter(SelectStr, ConStr)
                Dim Dane_Arkusza As New DataTable()

                'fill the table with the query
                oleDbDataAdapter1.Fill(Dane_Arkusza)
                oleDbDataAdapter1.Dispose()

                Dim Kolumna_Akronim As String = Rejestr_Odczytaj("Nazwa kolumny zawierającej Akronim/Kod pracownika", False).ToString.Trim
                Dim Kolumna_Laczona As String = Rejestr_Odczytaj("Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", False).ToString.Trim
                Dim Rodzaj_Kolumny_Laczonej As String = Rejestr_Odczytaj("Rodzaj kolumny łączonej (Akronim/Kod pracownika)", False).ToString.Trim

                Dim Mapowanie As String = Rejestr_Odczytaj("Mapowanie listy dodatków do kolumn arkusza", False).ToString.Trim

                ' Normalises the mapping before splitting: CRLF and CR become "_", LF is removed,
                ' and square brackets become parentheses. For example, a header typed as "PREMIA"
                ' + CRLF + "BRUTTO" becomes "PREMIA_BRUTTO".
                Mapowanie = Mapowanie.Replace(vbCrLf, "_").Replace(vbCr, "_").Replace(vbLf, "").Replace("[", "(").Replace("]", ")")
                ' Keys and values are upper-cased, and the first pair for a key wins. A pair
                ' without "^" leaves n(1) out of range, and the exception is reported by the outer
                ' catch.
                Dim dict_Nazwy() As String = Mapowanie.Split("~")

                Dim dict_Nazwy_Pary As New Dictionary(Of String, String)
                For Each nazwa As String In dict_Nazwy
                    Dim n() As String = nazwa.Split("^")
                    If Not dict_Nazwy_Pary.ContainsKey(n(0).ToUpper) Then
                        dict_Nazwy_Pary.Add(n(0).ToUpper, n(1).ToUpper)
                    End If
                Next

                dt = New DataTable

                ' For combined keys, the key column's caption becomes "Pracownik". The key value
                ' itself is always assembled from Kolumna_Laczona below.
                If Rodzaj_Kolumny_Laczonej <> "pojedyncza kolumna" Then
                    Kolumna_Akronim = "Pracownik"
                End If


                ' Column 0 is always the key. Every column is typed String, so amounts stay text
                ' until the save converts them.
                dt.Columns.Add(New DataColumn() With {.ColumnName = "Pracownik", .Caption = Kolumna_Akronim, .DataType = Type.GetType("System.String")})
                For Each nazwa As String In lista_nazw
                    If nazwa.Trim <> "" Then
                        ' For a mapped addition, ColumnName keeps the configured addition name
                        ' (later looked up as TWP_Nazwa) and Caption holds the upper-cased sheet
                        ' header it is read from. DataTable column lookup by name is
                        ' case-insensitive, so the upper-cased caption still finds the header.
                        ' Dots become "#" in both, and the save turns "#" back into ".".
                        If dict_Nazwy_Pary.ContainsKey(nazwa.ToUpper) Then
                            Dim nazwaMapowana As String
                            dict_Nazwy_Pary.TryGetValue(nazwa.ToUpper, nazwaMapowana)
                            Kolumna_Akronim = Kolumna_Akronim & ", [" & nazwaMapowana.Trim.Replace(".", "#") & "] as [" & nazwa.Trim.Replace(".", "#") & "]"
                            dt.Columns.Add(New DataColumn() With {.ColumnName = nazwa.Trim.Replace(".", "#"), .Caption = nazwaMapowana.Trim.Replace(".", "#"), .DataType = Type.GetType("System.String")})
                        Else
                            Kolumna_Akronim = Kolumna_Akronim & ", [" & nazwa.Trim.Replace(".", "#") & "]"
                            dt.Columns.Add(New DataColumn() With {.ColumnName = nazwa.Trim.Replace(".", "#"), .Caption = nazwa.Trim.Replace(".", "#"), .DataType = Type.GetType("System.String")})
                        End If
                    End If
                Next
                dt.AcceptChanges()

                dt.BeginLoadData()
                Dim row_nowy As DataRow
                For loop_rows As Integer = 0 To Dane_Arkusza.Rows.Count - 1
                    row_nowy = dt.NewRow
                    For loop_kol As Integer = 0 To dt.Columns.Count - 1
                        If loop_kol = 0 Then
                            ' Kolumna_Laczona is split on "+", each trimmed part names a sheet
                            ' column, and the values are joined with spaces and then trimmed. For
                            ' example, columns holding "A", "B" and "C" give the key "A B C". In
                            ' single-column mode this setting must therefore name that one column.
                            For lp As Integer = 0 To Kolumna_Laczona.Split("+").Length - 1
                                row_nowy(loop_kol) = row_nowy(loop_kol) & Dane_Arkusza.Rows(loop_rows).Item(Kolumna_Laczona.Split("+")(lp).Trim) & " "
                            Next

                            row_nowy(loop_kol) = row_nowy(loop_kol).ToString.Trim
                        Else
                            row_nowy(loop_kol) = Dane_Arkusza.Rows(loop_rows).Item(dt.Columns(loop_kol).Caption)
                            ' A blank addition cell is stored as "0". When skipping zero amounts
                            ' is on, the save then ignores that cell.
                            If row_nowy(loop_kol).ToString.Trim = "" Then row_nowy(loop_kol) = "0"
                        End If
                    Next

                    ' Rows whose key ends up empty, such as blank lines inside the A6:Z1000 range,
                    ' are not added.
                    If row_nowy(0).ToString.Trim <> "" Then dt.Rows.Add(row_nowy)
                Next
                dt.EndLoadData()

                JK_Komunikat(_Tlo.Niebieski, _Ikona.Niebieska_Informacja, "Informacja", "||Wczytano rekordów: " & dt.Rows.Count & IIf(_Czy_Wersja_Demo, " - Wersja DEMO", ""))
                dane_wczytane = True
                ' Columns mode enables saving without checking ComboBox_Dodatek, because the
                ' addition names come from the columns themselves.
                Button_Zapisz.Enabled = dane_wczytane

                DataGridView1.DataSource = dt

                Label_Ostatnio.Text = "dane gotowe do importu"
            Catch ex As Exception
                JK_Progres_Ukryj(JK_Progres)
                JK_Komunikat(_Tlo.Czerwony, _Ikona.Czerwona_Klatka, "Błąd", ex.Message)
                Label_Ostatnio.Text = "nie udało się wczytać danych!"
            End Try

            ' The progress form is hidden here and again after the If, so it is hidden on success,
            ' on failure and when no file was chosen.
            JK_Progres_Ukryj(JK_Progres)

            ' The panel is enabled after any load attempt, whether or not it succeeded.
            TableLayoutPanel1.Enabled = True
        Else
            Label_Ostatnio.Text = "nie wybrałeś pliku do zaimportowania!"
        End If

        JK_Progres_Ukryj(JK_Progres)

    End Sub

    ''' <summary>
    ''' Loads one addition from a sheet named after the selected ComboBox_Dodatek item. The sheet
    ''' picked in ComboBox_Arkusz is not used in this mode.
    ''' </summary>
    Private Sub Importuj_Dane()

        DataGridView1.AutoGenerateColumns = True

        If OpenFileDialog1.FileName <> "" And OpenFileDialog1.FileName <> "*.xls" And OpenFileDialog1.FileName <> "*.xlsx" Then

            JK_Progres_Pokaz_Center_Form(Me, JK_Progres)


            Try
                Dim ConStr As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;IMEX=1;HDR=YES';"
                ' Square brackets let the configured key column name contain spaces in the SQL
                ' text.
                Dim Kolumna_Akronim As String = "[" & Rejestr_Odczytaj("Nazwa kolumny zawierającej Akronim/Kod pracownika", False).ToString.Trim & "]"
                Dim Kolumna_Laczona As String = Rejestr_Odczytaj("Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", False).ToString.Trim
                Dim Rodzaj_Kolumny_Laczonej As String = Rejestr_Odczytaj("Rodzaj kolumny łączonej (Akronim/Kod pracownika)", False).ToString.Trim

                Select Case Rodzaj_Kolumny_Laczonej
                    Case "pojedyncza kolumna"
                    Case "Imię + Nazwisko"
                    Case "Nazwisko + Imię"
                    Case "Nazwisko + Imię + DataUrodzenia"
                End Select

                ' With addition "Delegacja", range "A6:C1000", key "AKRONIM" and skipping on, the
                ' query becomes SELECT ([AKRONIM]) as Pracownik , * FROM [Delegacja$A6:C1000]
                ' WHERE ([AKRONIM]) <> '' and Kwota <> 0. With skipping on, the sheet therefore
                ' needs a "Kwota" column.
                Dim SqlStr As String = "SELECT (" & Kolumna_Akronim & ") as Pracownik  , * FROM  [" & ComboBox_Dodatek.SelectedItem & "$" & Rejestr_Odczytaj("Zakres danych z nagłówkami", False) & "]  WHERE (" & Kolumna_Akronim & ") <> '' " & IIf(Rejestr_Odczytaj("Czy pomijać wiersze z kwotą 0 <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK", " and Kwota <> 0", "")
                Form_Status_Dodaj_Opis_Debug("Zapytanie do XLS: " & SqlStr, False, "")
                Dim oleDbDataAdapter1 As New OleDbDataAdapter(SqlStr, ConStr)

                dt = New DataTable
                oleDbDataAdapter1.Fill(dt)

                JK_Komunikat(_Tlo.Niebieski, _Ikona.Niebieska_Informacja, "Informacja", "||Wczytano rekordów: " & dt.Rows.Count & IIf(_Czy_Wersja_Demo, " - Wersja DEMO", ""))
                oleDbDataAdapter1.Dispose()

                dane_wczytane = True
                ' Unlike columns mode, saving here also needs a payroll list and an addition to be
                ' selected.
                Button_Zapisz.Enabled = (ComboBox_Listy.SelectedIndex > -1 And ComboBox_Dodatek.SelectedIndex > -1) And dane_wczytane

                DataGridView1.DataSource = dt
                Label_Ostatnio.Text = "dane gotowe do importu"
            Catch ex As Exception
                JK_Progres_Ukryj(JK_Progres)
                _Bledy_Obsluga_Komunikatow_Catch("Błąd (Importuj_Dane)", ex, _Tlo.Czerwony, _Ikona.Czerwona_Klatka)

                Label_Ostatnio.Text = "nie udało się wczytać danych!"
            End Try

            JK_Progres_Ukryj(JK_Progres)


            TableLayoutPanel1.Enabled = True
        Else
            Label_Ostatnio.Text = "nie wybrałeś pliku do zaimportowania!"
        End If
    End Sub
    ''' <summary>
    ''' Columns-mode save. For each row it resolves the employee, and for each addition column with
    ''' a value it finds the payment type by name, locates the employee's payout on the selected
    ''' list, adds or updates the element, recalculates and saves.
    ''' </summary>
    Private Sub Button_Zapisz_Kolumny_Click()

        ' In demo mode nothing is written, and even the closing status message is skipped.
        If Not JK_Bibliotekax_4.JK_Czy_Demo() Then

            ' If login fails, the whole block is skipped and the session is not logged out.
            If JK_CDN_Logowanie_OPT("KB;PK", TSCB_Wielofirmowosc, New CDNBase.Application, JK_OPT_Login, False, Nothing, False) Then

                Try
                    Dim AdoSession As New CDNBase.AdoSession

                    Dim Wyplata As Wyplata
                    Dim WypElement As New WypElement
                    Dim WypSkladnik As New WypSkladnik

                    Dim Czy_Pomijac_Zero As Boolean = Rejestr_Odczytaj("Czy pomijać wiersze z kwotą 0 <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

                    Dim Rodzaj_Kolumny_Laczonej As String = Rejestr_Odczytaj("Rodzaj kolumny łączonej (Akronim/Kod pracownika)", False).ToString.Trim
                    Dim Pracownik As CDNPrac.Pracownik

                    ' Each row gets a fresh session, and every CDN object used for that row is
                    ' created from it. A row that fails therefore leaves no unsaved objects behind
                    ' for the next row's Save.
                    For Each r As DataRow In dt.Rows
                        JK_Redukuj_Pamiec()
                        Application.DoEvents()
                        AdoSession = JK_OPT_Login.CreateSession
                        Try
                            Dim Pracownicy As CDNPrac.Pracownicy = AdoSession.CreateObject("CDN.Pracownicy")
                            Form_Status_Dodaj_Opis_Debug("Pracownik do odszukania: " & r("Pracownik").ToString.Trim, False, "")
                            ' RB_Laczona resolves the key by the configured combined kind. The
                            ' other radios match surname-first, first-name-first or PESEL in
                            ' CDN.Pracidx; otherwise the key is used directly as PRA_Kod. Quotes
                            ' are doubled so a key containing an apostrophe still forms valid SQL
                            ' text.
                            If RB_Laczona.Checked Then

                                'pojedyncza kolumna
                                'Imię + Nazwisko
                                'Nazwisko + Imię
                                'Nazwisko + Imię + DataUrodzenia
                                Select Case Rodzaj_Kolumny_Laczonej
                                    Case "pojedyncza kolumna"
                                        ' A single column holds the acronym itself, used as PRA_Kod.
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'")
                                    Case "Imię + Nazwisko"

                                        ' If no CDN.Pracidx row matches, Rows(0) throws, and the
                                        ' row-level catch logs the employee and moves on to the
                                        ' next row.
                                        Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Imie1) + N' ' + rtrim(PRI_Nazwisko) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")
                                    Case "Nazwisko + Imię"
                                        Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Nazwisko) + N' ' + rtrim(PRI_Imie1) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")

                                    Case "Nazwisko + Imię + DataUrodzenia"
                                        ' Style 120 formats the birth date as yyyy-mm-dd, so a
                                        ' sheet key must look like "A B 1980-01-31". Because of
                                        ' the join with PracEtaty, several matching rows are
                                        ' possible, and Rows(0) takes the first.
                                        Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx INNER JOIN CDN.PracEtaty ON CDN.Pracidx.PRI_PraId = CDN.PracEtaty.PRE_PraId", "rtrim(PRI_Nazwisko) + N' ' + rtrim(PRI_Imie1) + N' ' + (CONVERT(nvarchar(10), CDN.PracEtaty.PRE_DataUr, 120)) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")

                                    Case Else

                                End Select
                                oo()
                            ElseIf RB_Nazwisko.Checked Then
                                Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Nazwisko) + N' ' + rtrim(PRI_Imie1) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")
                            ElseIf RB_Imie.Checked Then
                                Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Imie1) + N' ' + rtrim(PRI_Nazwisko) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")
                            ElseIf RB_PESEL.Checked Then
                                Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_PESEL) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")
                            Else
                                Pracownik = Pracownicy.Item("PRA_Kod = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'")
                            End If

                            Dim Wyplaty As Wyplaty = AdoSession.CreateObject("CDNWyplaty.Wyplaty")
                            Dim PoliczPodatki As PoliczPodatki = AdoSession.CreateObject("CDNWyplaty.PoliczPodatki")

                            ' The list is fetched by an LPL_LplID filter built from
                            ' ComboBox_Listy.SelectedValue, which wczytaj_listy_plac binds to
                            ' LPL_LplId.
                            Dim Lista_Placowa As ListaPlac = AdoSession.CreateObject("CDNWyplaty.ListyPlac").Item(" LPL_LplID = " & ComboBox_Listy.SelectedValue.ToString & " ")

                            For Each c As System.Data.DataColumn In dt.Columns
                                ' Every column except the key is treated as an addition.
                                If c.ColumnName.Trim.ToUpper <> "Pracownik".Trim.ToUpper Then
                                    ' And binds tighter than Or, so this reads (skip And value <>
                                    ' 0) Or (not skip). With skipping on, a value of "0" or a null
                                    ' becomes 0 through JK_Null and is ignored; with skipping off,
                                    ' every column is written.
                                    If Czy_Pomijac_Zero And JK_Null(r.Item(c.ColumnName), 0) <> 0 Or Not Czy_Pomijac_Zero = True Then

                                        Form_Status_Dodaj_Opis("Importuje dodatek " & c.ColumnName & " dla : " & r("Pracownik"))
                                        ' "#" is turned back into "." here, so the column name
                                        ' must equal TWP_Nazwa exactly. If nothing is found, "Brak
                                        ' dodatku" is logged and the loop continues with the next
                                        ' column.
                                        Dim dtTypwyplata As DataTable = Tabela_Select("TWP_TwpId", "CDN.TypWyplata", "TWP_Nazwa = '" & c.ColumnName.Trim.Replace("#", ".") & "'", "")

                                        If dtTypwyplata.Rows.Count > 0 Then
                                            Application.DoEvents()
                                            Try

                                                ' Throws when the employee has no payout on this
                                                ' list. That failure, like any later tax or save
                                                ' error, is reported by this block's catch.
                                                Wyplata = Wyplaty.Item("WPL_LplId = " & ComboBox_Listy.SelectedValue.ToString & " and WPL_PraId = " & CStr(Pracownik.ID))

                                                Dim TypSkladnika As TypSkladnika = AdoSession.CreateObject("CDNPlCfg.TypySkladnikow").Item("TWP_TwpId = " & dtTypwyplata.Rows(0).Item("TWP_TwpId"))
                                                Dim dodaj_Element As Boolean = True
                                                ' In update mode, the first existing element of the
                                                ' same payment type is reused. Otherwise a new
                                                ' element gets the payout's period and the type.
                                                If CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.Checked Then
                                                    Try
                                                        For Each el As WypElement In Wyplata.Elementy()
                                                            If el.Typ.ID = TypSkladnika.ID Then
                                                                WypElement = el
                                                                dodaj_Element = False
                                                                Exit For
                                                            End If
                                                        Next
                                                    Catch ex As Exception
                                                        oo()
                                                        Form_Status_Dodaj_Opis("#CBłąd odszukania elementu wypłaty => " & ex.Message)
                                                    End Try
                                                End If
                                                If dodaj_Element Then
                                                    WypElement = Wyplata.Elementy.AddNew()
                                                    WypElement.Wyplata = Wyplata
                                                    WypSkladnik = WypElement.Podstawowy
                                                    WypSkladnik.Okres.Period = Wyplata.Okres.Period
                                                    WypSkladnik.Typ = TypSkladnika
                                                End If
                                                ' Dots are turned into commas before CDbl, which
                                                ' parses with the current culture. For example,
                                                ' "125.50" becomes "125,50", which is 125.5 only
                                                ' where the comma is the decimal separator.
                                                WypElement.Wartosc = CDec(CDbl(JK_Null(r.Item(c.ColumnName), 0).ToString.Replace(".", ",")))
                                                ' The order is: set the value, recalculate the
                                                ' payout, run the PPK calculation and the list
                                                ' recalculation for this employee, then save the
                                                ' session.
                                                Wyplata.PrzeliczWartosc()


                                                PoliczPodatki.Pracownik = Pracownik
                                                PoliczPodatki.MiesiacDeklaracji = Lista_Placowa.MiesiacDeklaracji.MonthYear
                                                PoliczPodatki.ListaPlac = Lista_Placowa
                                                PoliczPodatki.PoliczPodatekPPK()

                                                PoliczPodatki.Przelicz()
                                                AdoSession.Save()

                                                If Czy_Przelicz_x_2 Then
                                                    PoliczPodatki.PoliczPodatekPPK()
                                                    PoliczPodatki.Przelicz()
                                                    AdoSession.Save()
                                                End If


                                                ' DoEvents lets the status log repaint during the
                                                ' long loop, and it also lets other form events run
                                                ' mid-import.
                                                JK_Redukuj_Pamiec()
                                                Application.DoEvents()

                                            Catch ex As Exception
                                                Form_Status_Dodaj_Opis("#CPracownika " & r("Pracownik") & " nie ma w liście płac!" & vbNewLine & vbNewLine & "Blad! => " & ex.Message)
                                            End Try
                                        Else
                                            Form_Status_Dodaj_Opis("#CBrak dodatku: " & c.ColumnName)
                                        End If
                                    End If
                                End If
                            Next

                        Catch ex As Exception
                            ' Reached when the employee lookup or the creation of session objects
                            ' fails. The row is logged and the loop continues with the next row.
                            Form_Status_Dodaj_Opis("#CPracownik " & r("Pracownik") & " nie ma naliczonej wypłaty lub wypłata jest zamknięta!" & vbNewLine & vbNewLine & "Blad! => " & ex.Message)
                        End Try
                    Next
                Catch ex As Exception
                    Form_Status_Dodaj_Opis("#CBlad! => " & ex.Message)
                End Try

                ' Logs out after all rows are done, or after the outer catch.
                Wylogowanie(Nothing, False)
            End If

            Form_Status_Dodaj_Opis("Zakonczono import dodatkow.")
        End If

    End Sub
    ''' <summary>
    ''' Brackets the chosen save between JK_Powiedz(True) and JK_Powiedz(False).
    ''' </summary>
    Private Sub Button_Zapisz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zapisz.Click

        JK_Powiedz(True)
        If RadioButton_JakoKolumny.Checked Then
            Button_Zapisz_Kolumny_Click()
        Else
            ' Overload resolution picks the parameterless Private Button_Zapisz_Click, not this
            ' handler.
            Button_Zapisz_Click()
        End If
        JK_Powiedz(False)
    End Sub


    ''' <summary>
    ''' Separate-sheets save. It writes the single addition chosen in ComboBox_Dodatek, taking each
    ''' row's amount from its "Kwota" column.
    ''' </summary>
    Private Sub Button_Zapisz_Click()

        If Not JK_Bibliotekax_4.JK_Czy_Demo() Then
            If JK_CDN_Logowanie_OPT("KB;PK", TSCB_Wielofirmowosc, New CDNBase.Application, JK_OPT_Login, False, Nothing, False) Then
                Try

                    ' The payment type is looked up once before the loop. If it is missing, no row
                    ' is processed and one "Brak dodatku" message is logged.
                    Dim DT_Twypuj As DataTable = Tabela_Select("TWP_TwpId", "CDN.TypWyplata", "TWP_Nazwa = '" & ComboBox_Dodatek.SelectedItem & "'", "")

                    If DT_Twypuj.Rows.Count > 0 Then
                        For Each r As DataRow In dt.Rows
                            JK_Redukuj_Pamiec()

                            Application.DoEvents()
                            Dim AdoSession As New CDNBase.AdoSession
                            ' Get object reference
                            AdoSession = JK_OPT_Login.CreateSession

                            ' The payment type, list and collections are fetched again from each
                            ' row's new session.
                            Dim TypSkladnika As TypSkladnika = AdoSession.CreateObject("CDNPlCfg.TypySkladnikow").Item("TWP_TwpId = " & DT_Twypuj.Rows(0).Item("TWP_TwpId"))

                            ' Here Item receives the bare list id, whereas the columns-mode save
                            ' passes an "LPL_LplID = id" filter. Both values come from
                            ' ComboBox_Listy.SelectedValue.
                            Dim Lista_Placowa As ListaPlac = AdoSession.CreateObject("CDNWyplaty.ListyPlac").Item(ComboBox_Listy.SelectedValue.ToString)
                            Dim Wyplaty As Wyplaty = AdoSession.CreateObject("CDNWyplaty.Wyplaty")
                            Dim Pracownicy As CDNPrac.Pracownicy = AdoSession.CreateObject("CDN.Pracownicy")


                            Dim PoliczPodatki As New PoliczPodatki
                            PoliczPodatki = AdoSession.CreateObject("CDNWyplaty.PoliczPodatki")

                            Dim WypElement As New WypElement
                            Dim WypSkladnik As New WypSkladnik
                            Dim Wyplata As Wyplata
                            Dim Pracownik As Pracownik

                            Application.DoEvents()
                            Try
                                ' Reads the sheet column "Nazwisko i imię". If the sheet lacks
                                ' that column, this throws, and the outer catch logs the row as
                                ' missing from the list.
                                Form_Status_Dodaj_Opis("Importuje dodatek dla : [" & r("Pracownik") & "] " & r("Nazwisko i imię"))
                                ' There is no RB_Laczona branch here, so with that radio checked
                                ' the key goes straight to the PRA_Kod lookup.
                                If RB_Nazwisko.Checked Then
                                    Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Nazwisko) + N' ' + rtrim(PRI_Imie1) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                    Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")
                                ElseIf RB_Imie.Checked Then
                                    Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Imie1) + N' ' + rtrim(PRI_Nazwisko) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                    Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")
                                ElseIf RB_PESEL.Checked Then
                                    Dim dt_pracownik As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_PESEL) = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'", "")
                                    Pracownik = Pracownicy.Item("PRA_Kod = '" & dt_pracownik.Rows(0).Item("Pracownik") & "'")
                                Else
                                    Pracownik = Pracownicy.Item("PRA_Kod = '" & r("Pracownik").ToString.Trim.Replace("'", "''") & "'")
                                End If
                                Try
                                    Wyplata = Wyplaty.Item("WPL_LplId = " & ComboBox_Listy.SelectedValue.ToString & " and WPL_PraId = " & CStr(Pracownik.ID))

                                    Dim dodaj_Element As Boolean = True
                                    If CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.Checked Then
                                        Try
                                            For Each el As WypElement In Wyplata.Elementy()
                                                If el.Typ.ID = TypSkladnika.ID Then
                                                    WypElement = el
                                                    dodaj_Element = False
                                                    Exit For
                                                End If
                                            Next
                                        Catch ex As Exception
                                            oo()
                                            Form_Status_Dodaj_Opis("#CBłąd odszukania elementu wypłaty => " & ex.Message)
                                        End Try
                                    End If
                                    If dodaj_Element Then
                                        WypElement = Wyplata.Elementy.AddNew()
                                        WypElement.Wyplata = Wyplata
                                        WypSkladnik = WypElement.Podstawowy
                                        WypSkladnik.Okres.Period = Wyplata.Okres.Period
                                        WypSkladnik.Typ = TypSkladnika
                                    End If
                                    ' The amount is converted as read by the provider, without the
                                    ' dot-to-comma step of columns mode. A blank Kwota (DBNull)
                                    ' makes CDec throw, and the catch below reports it.
                                    WypElement.Wartosc = CDec(r("Kwota"))
                                    Wyplata.PrzeliczWartosc()

                                    PoliczPodatki.Pracownik = Pracownik
                                    PoliczPodatki.MiesiacDeklaracji = Lista_Placowa.MiesiacDeklaracji.MonthYear
                                    PoliczPodatki.ListaPlac = Lista_Placowa
                                    PoliczPodatki.PoliczPodatekPPK()

                                    'Przelicza listę płac
                                    PoliczPodatki.Przelicz()
                                    'Zapisuje zmiany
                                    AdoSession.Save()

                                    If Czy_Przelicz_x_2 Then
                                        PoliczPodatki.PoliczPodatekPPK()
                                        'Przelicza listę płac
                                        PoliczPodatki.Przelicz()
                                        'Zapisuje zmiany
                                        AdoSession.Save()
                                    End If


                                    JK_Redukuj_Pamiec()
                                    Application.DoEvents()
                                Catch ex As Exception
                                    Form_Status_Dodaj_Opis("#CPracownik " & r("Pracownik") & " nie ma naliczonej wypłaty lub wypłata jest zamknięta!" & vbNewLine & vbNewLine & "Blad! => " & ex.Message)
                                End Try


                                oo()
                            Catch ex As Exception
                                Form_Status_Dodaj_Opis("#CPracownika " & r("Pracownik") & " nie ma w liście płac!" & vbNewLine & vbNewLine & "Blad! => " & ex.Message)
                            End Try

                        Next

                    Else

                        Form_Status_Dodaj_Opis("#CBrak dodatku: " & ComboBox_Dodatek.SelectedItem)
                    End If

                Catch ex As Exception
                    Form_Status_Dodaj_Opis("#CBlad! => " & ex.Message)
                End Try


                Wylogowanie(Nothing, False)
            End If

            Form_Status_Dodaj_Opis("Zakonczono import dodatkow.")

        End If
    End Sub

    ''' <summary>
    ''' Applies only in separate-sheets mode, where the sheet name depends on the addition. A change
    ''' therefore invalidates loaded data and enables file choice only while an addition is
    ''' selected.
    ''' </summary>
    Private Sub ComboBox_Dodatek_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Dodatek.SelectedIndexChanged
        If RadioButton_OsobneArkusze.Checked Then
            If ComboBox_Dodatek.SelectedIndex > -1 Then
                Button_Plik.Enabled = True
            Else
                Button_Plik.Enabled = False
            End If
            dane_wczytane = False
            Button_Zapisz.Enabled = (ComboBox_Listy.SelectedIndex > -1 And ComboBox_Dodatek.SelectedIndex > -1) And dane_wczytane
            Label_Ostatnio.Text = "wczytaj dane"
        End If
    End Sub

    ''' <summary>
    ''' Lists only open payroll lists, where LPL_Zamknieta is null or 0. The bound LPL_LplId value
    ''' feeds both save methods' filters.
    ''' </summary>
    Sub wczytaj_listy_plac()
        ComboBox_Listy.DataSource = Tabela_Select("LPL_LplId, LPL_NumerPelny", "CDN.ListyPlac", "LPL_Zamknieta is null or LPL_Zamknieta = 0 ", "")
        ComboBox_Listy.DisplayMember = "LPL_NumerPelny"
        ComboBox_Listy.ValueMember = "LPL_LplId"
    End Sub

    Private Sub Button_OdswiezLP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OdswiezLP.Click
        wczytaj_listy_plac()
    End Sub

    ''' <summary>
    ''' Clears loaded data on every mode switch. Columns mode always allows picking a file, while
    ''' separate-sheets mode needs an addition selected first.
    ''' </summary>
    Private Sub RadioButton_JakoKolumny_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_JakoKolumny.CheckedChanged
        DataGridView1.DataSource = Nothing
        Button_Zapisz.Enabled = False
        GroupBox1.Enabled = Not RadioButton_JakoKolumny.Checked

        If RadioButton_JakoKolumny.Checked Then
            Button_Plik.Enabled = True
        Else
            Button_Plik.Enabled = ComboBox_Dodatek.SelectedIndex > -1
        End If


    End Sub

    Private Sub RadioButton_OsobneArkusze_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_OsobneArkusze.CheckedChanged
    End Sub

    ''' <summary>
    ''' Switches the target company. With _Licencja_WersjaNr above 1, it rebuilds the SQL connection
    ''' to the database named by the selected item's value and resets the shared command with a
    ''' 15-second timeout. The payroll lists are reloaded in every case.
    ''' </summary>
    Private Sub TSCB_Wielofirmowosc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _Licencja_WersjaNr > 1 Then
            Dim t_conn As String = "Data Source=" & _Serwer & ";Initial Catalog=" & TSCB_Wielofirmowosc.SelectedItem.value & ";" & IIf(_Serwer_Integrated_Security, "Integrated Security=True", "user id=" & _Serwer_User & ";password=" & _Serwer_Haslo).ToString
            Try
                ' Any exception from closing the previous connection is ignored, so the switch
                ' continues.
                Connection_Baza.Close()
            Catch ex As Exception
            End Try
            Connection_Baza = New SqlClient.SqlConnection(t_conn)
            Connection_Baza.Open()
            Tabela_WykonajPolecenie_Baza_Command = New SqlClient.SqlCommand()
            Tabela_WykonajPolecenie_Baza_Command.Connection = Connection_Baza
            Tabela_WykonajPolecenie_Baza_Command.CommandTimeout = 15
            Tabela_WykonajPolecenie_Baza_Command.CommandType = CommandType.Text
            Tabeal_STAT()
            Tabeal_Komunikaty("")
        End If
        wczytaj_listy_plac()
    End Sub

    ''' <summary>
    ''' A different sheet or payroll list clears the grid and disables saving, so saving needs
    ''' another load.
    ''' </summary>
    Private Sub ComboBox_Arkusz_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Arkusz.SelectedIndexChanged
        DataGridView1.DataSource = Nothing
        Button_Zapisz.Enabled = False
    End Sub

    Private Sub ComboBox_Listy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Listy.SelectedIndexChanged
        DataGridView1.DataSource = Nothing
        Button_Zapisz.Enabled = False
    End Sub
End Class
