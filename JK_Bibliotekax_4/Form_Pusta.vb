''' <summary>The base form: the company strip on top, the connection strip at the bottom, the options.</summary>
Public Class Form_Pusta
    Inherits Form

    ''' <summary>
    ''' Starts hidden: JK_OPT_Wielofirmowosc only sets the combo's Visible, so the strip itself must
    ''' be shown by the code that uses the form.
    ''' </summary>
    Public SS_Gorny As New ToolStrip With {.Dock = DockStyle.Top, .Visible = False, .GripStyle = ToolStripGripStyle.Hidden}
    Public TSCB_Wielofirmowosc As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 220}
    Public TSB_Opcje As New ToolStripButton("Opcje")
    Public SS_Dolny As New StatusStrip With {.Visible = False}
    Public TSSL_Polaczenie As New ToolStripStatusLabel
    Public TSSL_Komunikat As New ToolStripStatusLabel
    ''' <summary>
    ''' A UserControl placed on this form itself, hidden until TSB_Opcje calls Pokaz, which also
    ''' brings it in front of the strips.
    ''' </summary>
    Public _Form_Opcje As New Form_Opcje

    Public Sub New()
        SS_Gorny.Items.AddRange(New ToolStripItem() {New ToolStripLabel("Firma:"), TSCB_Wielofirmowosc, TSB_Opcje})
        SS_Dolny.Items.AddRange(New ToolStripItem() {TSSL_Polaczenie, TSSL_Komunikat})
        Controls.AddRange(New Control() {_Form_Opcje, SS_Gorny, SS_Dolny})
        AddHandler TSB_Opcje.Click, Sub() _Form_Opcje.Pokaz()
    End Sub
End Class

''' <summary>The options: the registered parameters by group with their current values; a changed value is stored at once.</summary>
Public Class Form_Opcje
    Inherits UserControl

    Public WithEvents Siatka As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    ''' <summary>
    ''' True while Pokaz fills the grid, so Siatka_CellValueChanged does not write the loaded values
    ''' back to the registry.
    ''' </summary>
    Private Wczytywanie As Boolean

    Public Sub New()
        Size = New Size(450, 300)
        Visible = False
        BorderStyle = BorderStyle.FixedSingle
        Siatka.Columns.Add("Grupa", "Grupa")
        Siatka.Columns.Add("Nazwa", "Parametr")
        Siatka.Columns.Add("Wartosc", "Wartość")
        ' Only the value column stays editable; group and name come from the registered
        ' parameters.
        Siatka.Columns(0).ReadOnly = True
        Siatka.Columns(1).ReadOnly = True
        Dim Zamknij As New Button With {.Text = "Zamknij", .Dock = DockStyle.Bottom}
        AddHandler Zamknij.Click, Sub() Hide()
        Controls.Add(Siatka)
        Controls.Add(Zamknij)
    End Sub

    Public Sub Pokaz()
        Wczytywanie = True
        Siatka.Rows.Clear()
        ' OrderBy is a stable sort, so parameters of one group keep their registration order.
        For Each p As JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy In MyApp_Par_Dodatkowe.OrderBy(Function(x) x.Grupa)
            ' False here: a parameter never stored shows its default without the default being
            ' saved.
            Dim w As DataGridViewRow = Siatka.Rows(Siatka.Rows.Add(p.Grupa, p.Nazwa, Rejestr_Odczytaj(p.Nazwa, False).ToString))
            ' For a Tablicax parameter the text cell is replaced by a drop-down of the allowed
            ' values, keeping the value already read.
            If p.Typ = JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Tablicax Then
                Dim c As New DataGridViewComboBoxCell
                c.Items.AddRange(p.Wartosci_Dozwolone)
                c.Value = w.Cells(2).Value
                w.Cells(2) = c
            End If
        Next
        Wczytywanie = False
        Show()
        BringToFront()
    End Sub

    Private Sub Siatka_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Siatka.CellValueChanged
        ' Stores only edits of the value column in real rows, never while loading; an emptied cell
        ' is stored as an empty string.
        If Not Wczytywanie AndAlso e.RowIndex > -1 AndAlso e.ColumnIndex = 2 Then
            Rejestr_Zapisz(Siatka.Rows(e.RowIndex).Cells(1).Value, JK_Null(Siatka.Rows(e.RowIndex).Cells(2).Value, "").ToString)
        End If
    End Sub
End Class
