''' <summary>
''' Keeps the registry of additional parameters: AddNew registers a name with its default, group,
''' kind and allowed values, Rejestr_Odczytaj takes defaults from it and Form_Opcje lists it by
''' group.
''' </summary>
Public Module JK_Struktury
    ''' <summary>The program's additional parameters: registered with a default, stored in the user's registry.</summary>
    Public Class MyApp_Par_Dodatkowe_Class
        Inherits List(Of Par_Dodatkowy)

        Public Class Par_Dodatkowy
            Public Enum MyApp_Par_Dodatkowe_Enum_Typ_Elementow
                Tekst
                Tablicax
            End Enum

            Public Nazwa As String
            Public Wartosc_Domyslna As String
            Public Grupa As String
            Public Typ As MyApp_Par_Dodatkowe_Enum_Typ_Elementow
            Public Wartosci_Dozwolone As String()
        End Class

        Public Sub AddNew(ByVal Nazwa As String, ByVal Wartosc_Domyslna As String, ByVal Grupa As String, Optional ByVal Typ As Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow = Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Tekst, Optional ByVal Wartosci_Dozwolone As String() = Nothing)
            ' Removing first keeps names unique, so a repeated AddNew replaces the earlier entry
            ' and moves it to the end.
            RemoveAll(Function(p) p.Nazwa = Nazwa)
            Add(New Par_Dodatkowy With {.Nazwa = Nazwa, .Wartosc_Domyslna = Wartosc_Domyslna, .Grupa = Grupa, .Typ = Typ, .Wartosci_Dozwolone = Wartosci_Dozwolone})
        End Sub
    End Class
End Module
