' Stand-in for the Excel OLE DB driver (Microsoft.ACE.OLEDB.12.0), which Mono lacks ("OleDb is not implemented").
' Only the members the form calls; compiled into the program, where this source type wins over System.Data's.
' It reads the workbook named by Data Source with ExcelDataReader and does the driver's work (HDR=YES, IMEX=1)
' for the SELECT forms the form sends: *, (<[column]>) as <alias>, * and WHERE conditions <> '' / <> 0 joined by and.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb
    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b522d1-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Implements IDisposable
        Private ReadOnly Plik As String
        Private ReadOnly Arkusze As New DataSet

        Public Sub New(ByVal ConnectionString As String)
            ' Only Data Source is read from the connection string; Provider and Extended
            ' Properties are ignored, unlike the real OleDbConnection, which passes them to the
            ' provider.
            Plik = New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}("Data Source")
        End Sub

        ''' <summary>Reads every sheet's cells: a row per sheet row from row 1, a column per sheet column from A.</summary>
        Public Sub Open()
            ' A missing workbook throws the IOException of File.Open, where the real Open throws
            ' an OleDbException.
            Using s As IO.Stream = IO.File.Open(Plik, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite), r As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(s)
                Do
                    Dim t As DataTable = Arkusze.Tables.Add(r.Name)
                    Do While r.Read()
                        Do While t.Columns.Count < r.FieldCount
                            t.Columns.Add(Nothing, GetType(Object))
                        Loop
                        Dim w As DataRow = t.NewRow
                        For i As Integer = 0 To r.FieldCount - 1
                            w(i) = If(r.GetValue(i), DBNull.Value)
                        Next
                        t.Rows.Add(w)
                    Loop
                Loop While r.NextResult()
            End Using
        End Sub

        ''' <summary>The Tables schema: a row per worksheet, TABLE_NAME = sheet name + "$".</summary>
        Public Function GetOleDbSchemaTable(ByVal Schemat As Guid, ByVal Ograniczenia As Object()) As DataTable
            ' Schemat and Ograniczenia are ignored and only TABLE_NAME is returned; the real
            ' method returns the schema for the given Guid, with TABLE_TYPE and other columns,
            ' filtered by the restrictions.
            Dim t As New DataTable
            t.Columns.Add("TABLE_NAME")
            For Each a As DataTable In Arkusze.Tables
                t.Rows.Add(a.TableName & "$")
            Next
            Return t
        End Function

        ''' <summary>A sheet's range as the driver returns it: the first row names the columns, the rest are the rows.</summary>
        Friend Function Zakres(ByVal Tabela As String) As DataTable
            Dim Arkusz As String = Tabela.Substring(0, Tabela.LastIndexOf("$"c))
            If Not Arkusze.Tables.Contains(Arkusz) Then Throw New InvalidOperationException("Aparat bazy danych nie może odnaleźć obiektu '" & Tabela & "'.")
            Dim Komorki As DataTable = Arkusze.Tables(Arkusz)
            Dim m As Match = Regex.Match(Tabela.Substring(Arkusz.Length + 1).ToUpper, "^([A-Z]+)(\d+):([A-Z]+)(\d+)$")
            Dim k1 As Integer = 0, w1 As Integer = 0, k2 As Integer = Komorki.Columns.Count - 1, w2 As Integer = Komorki.Rows.Count - 1
            If m.Success Then
                k1 = Kolumna(m.Groups(1).Value) : w1 = CInt(m.Groups(2).Value) - 1
                k2 = Kolumna(m.Groups(3).Value) : w2 = CInt(m.Groups(4).Value) - 1
            End If
            Dim Wartosc = Function(w As Integer, k As Integer) If(w < Komorki.Rows.Count AndAlso k < Komorki.Columns.Count, Komorki.Rows(w)(k), DBNull.Value)
            Dim t As New DataTable
            For k As Integer = k1 To k2
                Dim Naglowek As String = Convert.ToString(Wartosc(w1, k), CultureInfo.InvariantCulture)
                Naglowek = Naglowek.Replace(".", "#").Replace(vbCrLf, "_").Replace(vbCr, "_").Replace(vbLf, "_").Replace("[", "(").Replace("]", ")")
                Dim Dane As List(Of Object) = Enumerable.Range(w1 + 1, Math.Max(0, Math.Min(w2, Komorki.Rows.Count - 1) - w1)).Select(Function(w) Wartosc(w, k)).ToList()
                ' IMEX=1: a column of one type keeps it, a column mixing types is read as text.
                Dim Typy As List(Of Type) = Dane.Where(Function(x) Not IsDBNull(x)).Select(Function(x) x.GetType).Distinct.ToList()
                Dim c As DataColumn = t.Columns.Add(If(Naglowek = "", "F" & (k - k1 + 1), Naglowek), If(Typy.Count = 1, Typy(0), GetType(String)))
                For i As Integer = 0 To Dane.Count - 1
                    If k = k1 Then t.Rows.Add(t.NewRow)
                    t.Rows(i)(c) = If(Typy.Count > 1 AndAlso Not IsDBNull(Dane(i)), Convert.ToString(Dane(i), CultureInfo.InvariantCulture), Dane(i))
                Next
            Next
            Return t
        End Function

        Private Shared Function Kolumna(ByVal Litery As String) As Integer
            Dim n As Integer = 0
            For Each z As Char In Litery
                n = n * 26 + (AscW(z) - AscW("A"c) + 1)
            Next
            Return n - 1
        End Function

        ''' <summary>Drops the sheets that Open read.</summary>
        Public Sub Close()
            Arkusze.Tables.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Arkusze.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Private ReadOnly Polecenie, Polaczenie As String

        Public Sub New(ByVal Polecenie As String, ByVal Polaczenie As String)
            Me.Polecenie = Polecenie
            Me.Polaczenie = Polaczenie
        End Sub

        Public Function Fill(ByVal Tabela As DataTable) As Integer
            Dim m As Match = Regex.Match(Polecenie, "^\s*SELECT\s+(?<kolumny>.+?)\s+FROM\s+\[(?<tabela>[^\]]+)\]\s*(WHERE\s+(?<warunek>.+?))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Throw New InvalidOperationException("Nieobsługiwane zapytanie: " & Polecenie)
            Dim Zrodlo As DataTable
            Using c As New OleDbConnection(Polaczenie)
                c.Open()
                Zrodlo = c.Zakres(m.Groups("tabela").Value)
            End Using
            Dim Kolumny As String = m.Groups("kolumny").Value.Trim
            Dim Alias_ As Match = Regex.Match(Kolumny, "^\(\s*\[(?<kolumna>[^\]]+)\]\s*\)\s+as\s+(?<alias>\w+)\s*,\s*\*$", RegexOptions.IgnoreCase)
            If Alias_.Success Then
                Dim Zrodlowa As DataColumn = Kolumna(Zrodlo, Alias_.Groups("kolumna").Value)
                Zrodlo.Columns.Add(Alias_.Groups("alias").Value, Zrodlowa.DataType).SetOrdinal(0)
                For Each w As DataRow In Zrodlo.Rows
                    w(0) = w(Zrodlowa)
                Next
            ElseIf Kolumny <> "*" Then
                Throw New InvalidOperationException("Nieobsługiwana lista kolumn: " & Kolumny)
            End If
            Dim Warunki As New List(Of Func(Of DataRow, Boolean))
            If m.Groups("warunek").Success Then
                For Each w As String In Regex.Split(m.Groups("warunek").Value.Trim, "\s+and\s+", RegexOptions.IgnoreCase)
                    Dim n As Match = Regex.Match(w.Trim, "^\(?\s*\[?(?<kolumna>[^\[\]\(\)]+?)\]?\s*\)?\s*<>\s*(?<wartosc>''|0)$")
                    If Not n.Success Then Throw New InvalidOperationException("Nieobsługiwany warunek: " & w)
                    Dim k As DataColumn = Kolumna(Zrodlo, n.Groups("kolumna").Value)
                    If n.Groups("wartosc").Value = "''" Then
                        Warunki.Add(Function(r) Not IsDBNull(r(k)) AndAlso r(k).ToString <> "")
                    Else
                        Warunki.Add(Function(r) Not IsDBNull(r(k)) AndAlso Liczba(r(k)) <> 0)
                    End If
                Next
            End If
            For Each k As DataColumn In Zrodlo.Columns
                ' Columns are always added, so filling a table that already has them throws
                ' DuplicateNameException, where the real Fill reuses existing columns by name.
                Tabela.Columns.Add(k.ColumnName, k.DataType)
            Next
            For Each w As DataRow In Zrodlo.Rows
                If Warunki.All(Function(x) x(w)) Then Tabela.Rows.Add(w.ItemArray)
            Next
            ' Returns the table's whole row count, rows present before the call included; the real
            ' Fill returns only the rows it added.
            Return Tabela.Rows.Count
        End Function

        Private Shared Function Kolumna(ByVal t As DataTable, ByVal Nazwa As String) As DataColumn
            If Not t.Columns.Contains(Nazwa) Then Throw New InvalidOperationException("Nie można odnaleźć kolumny '" & Nazwa & "' w arkuszu.")
            Return t.Columns(Nazwa)
        End Function

        Private Shared Function Liczba(ByVal Wartosc As Object) As Double
            Dim d As Double
            If TypeOf Wartosc Is Double Then Return Wartosc
            If Double.TryParse(Wartosc.ToString, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            Throw New InvalidOperationException("Niezgodność typu danych w wyrażeniu kryteriów.")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
