''' <summary>
''' Opens the options grid from the toolbar and checks two things: that an edited value is saved and
''' read back by a new program instance, and that a restricted option offers only its allowed
''' values.
''' </summary>
<Collection("Program")>
Public Class Opcje_Testy
    Private Shared Function Wiersz(ByVal f As JK_Import_KiP2.JK_Import_KiP2, ByVal Nazwa As String) As DataGridViewRow
        ' Column 1 holds the option name and column 2 its value; Single throws unless exactly one
        ' row has that name.
        Return f._Form_Opcje.Siatka.Rows.Cast(Of DataGridViewRow).Single(Function(w) w.Cells(1).Value = Nazwa)
    End Function

    <Fact>
    Public Sub Wartosc_zmieniona_w_opcjach_czyta_program()
        Na_UI(Sub() Z_Parametrami(Sub()
                                      Dim f As JK_Import_KiP2.JK_Import_KiP2 = Nowy_Program()
                                      f.TSB_Opcje.PerformClick()
                                      Assert.Equal(10, f._Form_Opcje.Siatka.Rows.Count)
                                      ' The cell value is set directly; the assert after Close
                                      ' expects it to be stored by then, and a new instance must
                                      ' list the two items in ComboBox_Dodatek.
                                      Wiersz(f, "Lista dodatków rozdzielona średnikiem").Cells(2).Value = "Premia uznaniowa;Nagroda"
                                      f.Close()
                                      Assert.Equal("Premia uznaniowa;Nagroda", JK_Bibliotekax_4.Rejestr_Odczytaj("Lista dodatków rozdzielona średnikiem", False))
                                      f = Nowy_Program()
                                      Assert.Equal({"Premia uznaniowa", "Nagroda"}, Kontrolka(Of ComboBox)(f, "ComboBox_Dodatek").Items.Cast(Of String))
                                      f.Close()
                                  End Sub, "Lista dodatków rozdzielona średnikiem", "Premia uznaniowa;Delegacja;Dyżur;Premia_za_dyspozycyjność"))
    End Sub

    <Fact>
    Public Sub Parametr_Tablicax_oferuje_tylko_dozwolone_wartosci()
        Na_UI(Sub()
                  Dim f As JK_Import_KiP2.JK_Import_KiP2 = Nowy_Program()
                  f.TSB_Opcje.PerformClick()
                  Dim c As DataGridViewComboBoxCell = Wiersz(f, "Rodzaj kolumny łączonej (Akronim/Kod pracownika)").Cells(2)
                  Assert.Equal({"pojedyncza kolumna", "Imię + Nazwisko", "Nazwisko + Imię", "Nazwisko + Imię + DataUrodzenia"}, c.Items.Cast(Of String))
                  Assert.Equal("pojedyncza kolumna", c.Value)
                  f.Close()
              End Sub)
    End Sub
End Class
