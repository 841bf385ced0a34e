' Stand-in for the payroll ERP's COM objects (namespaces CDNBase, CDNWypb, CDNPrac, CDNPlcfg), not the ERP
' itself: only the members that the form and JK_Bibliotekax_4 call. The collections read the company
' database through System.Data.SqlClient and Save writes the payment elements; the ERP's own calculations
' (payment value, taxes) are not rebuilt and do nothing here.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Namespace CDNBase
    Public Class Application
        ''' <summary>Logs the operator in to the company database that the connection string names.</summary>
        Public Function Login(ByVal Operator_ As String, ByVal Haslo As String, ByVal Polaczenie As String) As Login
            ' The password argument Haslo is never used here. This stub refuses only an empty
            ' operator name and then just opens the connection, whereas the ERP's own login also
            ' checks the operator's password.
            If String.IsNullOrEmpty(Operator_) Then Throw New COMException("Nie podano operatora.")
            Using c As New SqlConnection(Polaczenie)
                c.Open()
            End Using
            Return New Login With {.Polaczenie = Polaczenie}
        End Function
    End Class

    Public Class Login
        Friend Polaczenie As String
        Public Function CreateSession() As AdoSession
            Return New AdoSession With {.Polaczenie = Polaczenie}
        End Function
    End Class

    Public Class AdoSession
        Friend Polaczenie As String
        Friend Elementy As New List(Of CDNWypb.WypElement)

        ''' <summary>Makes the class whose ProgId fits, bound to this session.</summary>
        Public Function CreateObject(ByVal ProgId As String) As Object
            For Each t As Type In GetType(AdoSession).Assembly.GetTypes()
                Dim a As ProgIdAttribute = Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute))
                If a IsNot Nothing AndAlso a.Value = ProgId Then
                    Dim o As Obiekt = Activator.CreateInstance(t)
                    o.Sesja = Me
                    Return o
                End If
            Next
            Throw New COMException("Nieznany ProgId: " & ProgId)
        End Function

        Friend Function Wykonaj(ByVal Polecenie As String, ByVal ParamArray Parametry() As Object) As DataTable
            Dim dt As New DataTable
            Using c As New SqlConnection(Polaczenie), k As New SqlCommand(Polecenie, c)
                For i As Integer = 0 To Parametry.Length - 1
                    k.Parameters.AddWithValue("@p" & i, Parametry(i))
                Next
                Dim a As New SqlDataAdapter(k)
                a.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>Writes the new elements and the changed values of the loaded ones.</summary>
        Public Sub Save()
            For Each e As CDNWypb.WypElement In Elementy
                If e.ID = 0 Then
                    Wykonaj("INSERT INTO CDN.WypElementy (WPE_WplId, WPE_TwpId, WPE_Wartosc, WPE_Okres) VALUES (@p0, @p1, @p2, @p3)", e.Wyplata.ID, e.Typ.ID, CDbl(e.Wartosc), e.Podstawowy.Okres.Period.ToString("yyyy-MM-dd"))
                    e.ID = Wykonaj("SELECT max(WPE_WpeId) FROM CDN.WypElementy WHERE WPE_WplId = @p0", e.Wyplata.ID).Rows(0)(0)
                ElseIf e.Zmieniony Then
                    Wykonaj("UPDATE CDN.WypElementy SET WPE_Wartosc = @p0 WHERE WPE_WpeId = @p1", CDbl(e.Wartosc), e.ID)
                End If
                e.Zmieniony = False
            Next
        End Sub
    End Class

    Public MustInherit Class Obiekt
        Friend Sesja As AdoSession
        Public Property ID As Integer
    End Class

    Public MustInherit Class Kolekcja(Of T As Obiekt)
        Inherits Obiekt
        Private ReadOnly Tabela, KolumnaID As String

        Protected Sub New(ByVal Tabela As String, ByVal KolumnaID As String)
            Me.Tabela = Tabela
            Me.KolumnaID = KolumnaID
        End Sub

        Protected MustOverride Function Utworz(ByVal r As DataRow) As T

        ''' <summary>The first row that the WHERE condition (or the ID, when a bare number) selects; throws when none.</summary>
        Public Function Item(ByVal Warunek As Object) As T
            Dim w As String = Warunek.ToString.Trim
            Dim dt As DataTable
            If IsNumeric(w) Then
                dt = Sesja.Wykonaj("SELECT * FROM " & Tabela & " WHERE " & KolumnaID & " = @p0", CInt(w))
            Else
                dt = Sesja.Wykonaj("SELECT * FROM " & Tabela & " WHERE " & w)
            End If
            If dt.Rows.Count = 0 Then Throw New COMException("Nie znaleziono rekordu w " & Tabela & ": " & w)
            Dim o As T = Utworz(dt.Rows(0))
            o.ID = dt.Rows(0)(KolumnaID)
            o.Sesja = Sesja
            Return o
        End Function
    End Class
End Namespace

Namespace CDNPrac
    <ProgId("CDN.Pracownicy")>
    Public Class Pracownicy
        Inherits CDNBase.Kolekcja(Of Pracownik)
        Public Sub New()
            MyBase.New("CDN.Pracownicy", "PRA_PraId")
        End Sub
        Protected Overrides Function Utworz(ByVal r As DataRow) As Pracownik
            Return New Pracownik
        End Function
    End Class

    Public Class Pracownik
        Inherits CDNBase.Obiekt
    End Class
End Namespace

Namespace CDNPlcfg
    <ProgId("CDNPlCfg.TypySkladnikow")>
    Public Class TypySkladnikow
        Inherits CDNBase.Kolekcja(Of TypSkladnika)
        Public Sub New()
            MyBase.New("CDN.TypWyplata", "TWP_TwpId")
        End Sub
        Protected Overrides Function Utworz(ByVal r As DataRow) As TypSkladnika
            Return New TypSkladnika
        End Function
    End Class

    Public Class TypSkladnika
        Inherits CDNBase.Obiekt
    End Class
End Namespace

Namespace CDNWypb
    Public Class Okres
        Public Property Period As Date
    End Class

    Public Class Miesiac
        Public Property MonthYear As Date
    End Class

    <ProgId("CDNWyplaty.ListyPlac")>
    Public Class ListyPlac
        Inherits CDNBase.Kolekcja(Of ListaPlac)
        Public Sub New()
            MyBase.New("CDN.ListyPlac", "LPL_LplId")
        End Sub
        Protected Overrides Function Utworz(ByVal r As DataRow) As ListaPlac
            Return New ListaPlac With {.MiesiacDeklaracji = New Miesiac With {.MonthYear = CDate(r("LPL_MiesiacDeklaracji"))}}
        End Function
    End Class

    Public Class ListaPlac
        Inherits CDNBase.Obiekt
        Public Property MiesiacDeklaracji As Miesiac
    End Class

    <ProgId("CDNWyplaty.Wyplaty")>
    Public Class Wyplaty
        Inherits CDNBase.Kolekcja(Of Wyplata)
        Public Sub New()
            MyBase.New("CDN.Wyplaty", "WPL_WplId")
        End Sub
        Protected Overrides Function Utworz(ByVal r As DataRow) As Wyplata
            Return New Wyplata With {.Okres = New Okres With {.Period = CDate(r("WPL_Okres"))}}
        End Function
    End Class

    Public Class Wyplata
        Inherits CDNBase.Obiekt
        Private _Elementy As WypElementy
        Public Property Okres As Okres

        Public ReadOnly Property Elementy As WypElementy
            Get
                If _Elementy Is Nothing Then
                    _Elementy = New WypElementy With {.Wyplata = Me}
                    For Each r As DataRow In Sesja.Wykonaj("SELECT * FROM CDN.WypElementy WHERE WPE_WplId = @p0", ID).Rows
                        Dim e As WypElement = _Elementy.Dodaj()
                        e.ID = r("WPE_WpeId")
                        e.Podstawowy.Typ = New CDNPlcfg.TypSkladnika With {.ID = r("WPE_TwpId")}
                        e.Podstawowy.Okres.Period = CDate(r("WPE_Okres"))
                        e.Wartosc = CDec(r("WPE_Wartosc"))
                        e.Zmieniony = False
                    Next
                End If
                Return _Elementy
            End Get
        End Property

        ''' <summary>The payment's value is the ERP's own calculation; the stand-in does not rebuild it.</summary>
        Public Sub PrzeliczWartosc()
        End Sub
    End Class

    Public Class WypElementy
        Implements IEnumerable
        Friend Wyplata As Wyplata
        Private ReadOnly Lista As New List(Of WypElement)

        Friend Function Dodaj() As WypElement
            Dim e As New WypElement With {.Wyplata = Wyplata}
            Lista.Add(e)
            Wyplata.Sesja.Elementy.Add(e)
            Return e
        End Function

        Public Function AddNew() As WypElement
            Return Dodaj()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator()
        End Function
    End Class

    Public Class WypElement
        Private _Wartosc As Decimal
        Friend ID As Integer
        Friend Zmieniony As Boolean
        Public Property Wyplata As Wyplata
        Public ReadOnly Property Podstawowy As New WypSkladnik

        Public ReadOnly Property Typ As CDNPlcfg.TypSkladnika
            Get
                Return Podstawowy.Typ
            End Get
        End Property

        Public Property Wartosc As Decimal
            Get
                Return _Wartosc
            End Get
            Set(ByVal value As Decimal)
                _Wartosc = value
                Zmieniony = True
            End Set
        End Property
    End Class

    Public Class WypSkladnik
        Public ReadOnly Property Okres As New Okres
        Public Property Typ As CDNPlcfg.TypSkladnika
    End Class

    ''' <summary>The tax calculation is the ERP's own; the stand-in takes its inputs and does nothing.</summary>
    <ProgId("CDNWyplaty.PoliczPodatki")>
    Public Class PoliczPodatki
        Inherits CDNBase.Obiekt
        Public Property Pracownik As CDNPrac.Pracownik
        Public Property MiesiacDeklaracji As Date
        Public Property ListaPlac As ListaPlac

        Public Sub PoliczPodatekPPK()
        End Sub

        Public Sub Przelicz()
        End Sub
    End Class
End Namespace
