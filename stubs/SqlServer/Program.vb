' Stand-in for SQL Server: a small TDS server on 127.0.0.1 for System.Data.SqlClient. Each database named by
' Initial Catalog is an SQLite file (data folder) attached as schema CDN, made from schema.sql and, for a
' sample company, <database>.sql when first opened. Batches and sp_executesql calls run in SQLite after the
' T-SQL forms of the program's SQL are rewritten (text "+", N'..', CONVERT(nvarchar(n), x, 120)).
' Usage: SqlServer [port, default 1433] [data folder]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>
''' Main accepts loopback connections and serves each on its own background thread, which keeps one
''' SQLite connection from login until the client disconnects. Obsluz reads whole TDS messages with
''' Czytaj and answers prelogin and login itself. It passes batches and sp_executesql calls to
''' Wykonaj, and Wyslij cuts the reply into packets.
''' </summary>
Module Program
    Private Katalog As String
    Private ReadOnly Blokada As New Object

    Sub Main(args As String())
        Dim Port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 1433)
        Katalog = Path.GetFullPath(If(args.Length > 1, args(1), Path.Combine(AppContext.BaseDirectory, "data")))
        Directory.CreateDirectory(Katalog)
        Dim Serwer As New TcpListener(IPAddress.Loopback, Port)
        Serwer.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & Port & ", databases in " & Katalog)
        Do
            Dim Klient As TcpClient = Serwer.AcceptTcpClient()
            Dim w As New Threading.Thread(Sub() Obsluz(Klient)) With {.IsBackground = True}
            w.Start()
        Loop
    End Sub

    Private Sub Obsluz(Klient As TcpClient)
        Dim Baza As SqliteConnection = Nothing
        Try
            Using s As NetworkStream = Klient.GetStream()
                Do
                    Dim Typ As Byte
                    Dim d As Byte() = Czytaj(s, Typ)
                    If d Is Nothing Then Exit Do
                    Select Case Typ
                        Case &H12 ' PRELOGIN: version 16.0, encryption not supported
                            Wyslij(s, New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                        Case &H10 ' LOGIN7
                            ' Only the database name is taken from LOGIN7; the user name and
                            ' password are never read, so any login succeeds, whereas SQL Server
                            ' checks the credentials and rejects a failed login.
                            Dim Nazwa As String = Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, 68), BitConverter.ToUInt16(d, 70) * 2)
                            Baza = Otworz(If(Nazwa = "", "master", Nazwa))
                            Dim o As New MemoryStream
                            EnvChange(o, 1, Tekst(Nazwa))
                            EnvChange(o, 7, New Byte() {5, 9, 4, &HD0, 0, &H34})
                            EnvChange(o, 4, Tekst("4096"))
                            Dim Ack As New MemoryStream
                            Ack.Write(New Byte() {1, &H74, 0, 0, 4})
                            Ack.Write(Tekst("SqlServer stand-in"))
                            Ack.Write(New Byte() {16, 0, 0, 0})
                            o.WriteByte(&HAD)
                            o.Write(BitConverter.GetBytes(CUShort(Ack.Length)))
                            o.Write(Ack.ToArray())
                            Done(o, 0, 0)
                            Wyslij(s, o.ToArray())
                        Case 1 ' SQLBatch
                            Dim p As Integer = BitConverter.ToInt32(d, 0)
                            Wyslij(s, Wykonaj(Baza, Encoding.Unicode.GetString(d, p, d.Length - p), New List(Of SqliteParameter)))
                        Case 3 ' RPC: sp_executesql
                            Wyslij(s, Rpc(Baza, d))
                        Case 6 ' attention
                            Dim o As New MemoryStream
                            Done(o, &H20, 0)
                            Wyslij(s, o.ToArray())
                        Case Else
                            Throw New InvalidDataException("packet type " & Typ)
                    End Select
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            Klient.Dispose()
            If Baza IsNot Nothing Then Baza.Dispose()
        End Try
    End Sub

    ''' <summary>One message: the data of its packets, up to the one marked end of message.</summary>
    Private Function Czytaj(s As Stream, ByRef Typ As Byte) As Byte()
        Dim Wynik As New MemoryStream
        Dim n(7) As Byte
        Do
            If s.ReadAtLeast(n, 8, False) < 8 Then Return Nothing
            Typ = n(0)
            Dim Dane((n(2) * 256 + n(3)) - 9) As Byte
            s.ReadExactly(Dane)
            Wynik.Write(Dane)
        Loop Until (n(1) And 1) = 1
        Return Wynik.ToArray()
    End Function

    Private Sub Wyslij(s As Stream, Dane As Byte())
        Dim i As Integer = 0, Nr As Byte = 1
        Do
            Dim Dl As Integer = Math.Min(4088, Dane.Length - i)
            Dim Koniec As Boolean = i + Dl = Dane.Length
            s.Write(New Byte() {4, If(Koniec, 1, 0), CByte((Dl + 8) \ 256), CByte((Dl + 8) Mod 256), 0, 0, Nr, 0})
            s.Write(Dane, i, Dl)
            i += Dl
            Nr = CByte((Nr + 1) Mod 256)
            If Koniec Then Exit Do
        Loop
    End Sub

    Private Function Tekst(t As String) As Byte()
        Return New Byte() {CByte(t.Length)}.Concat(Encoding.Unicode.GetBytes(t)).ToArray()
    End Function

    Private Sub EnvChange(o As Stream, Typ As Byte, Nowa As Byte())
        o.WriteByte(&HE3)
        o.Write(BitConverter.GetBytes(CUShort(Nowa.Length + 2)))
        o.WriteByte(Typ)
        o.Write(Nowa)
        o.WriteByte(0)
    End Sub

    Private Sub Done(o As Stream, Status As UShort, Wiersze As Long)
        o.WriteByte(&HFD)
        o.Write(BitConverter.GetBytes(Status))
        o.Write(New Byte() {0, 0})
        o.Write(BitConverter.GetBytes(Wiersze))
    End Sub

    Private Function Otworz(Nazwa As String) As SqliteConnection
        If Not Regex.IsMatch(Nazwa, "^[\w-]+$") Then Throw New InvalidDataException("database name " & Nazwa)
        Dim Plik As String = Path.Combine(Katalog, Nazwa & ".db")
        Dim c As New SqliteConnection("Data Source=:memory:")
        c.Open()
        SyncLock Blokada
            Dim Nowa As Boolean = Not File.Exists(Plik)
            Using k As SqliteCommand = c.CreateCommand()
                k.CommandText = "ATTACH DATABASE @plik AS CDN"
                k.Parameters.AddWithValue("@plik", Plik)
                k.ExecuteNonQuery()
                If Nowa Then
                    k.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "schema.sql"))
                    Dim Przyklad As String = Path.Combine(AppContext.BaseDirectory, Nazwa & ".sql")
                    If File.Exists(Przyklad) Then k.CommandText &= File.ReadAllText(Przyklad)
                    k.ExecuteNonQuery()
                End If
            End Using
        End SyncLock
        Return c
    End Function

    ''' <summary>The call's statement and its parameters (after @stmt and @params) from an RPC message.</summary>
    Private Function Rpc(Baza As SqliteConnection, d As Byte()) As Byte()
        Dim i As Integer = BitConverter.ToInt32(d, 0)
        ' Any RPC other than sp_executesql ends the connection, whereas SQL Server runs any stored
        ' procedure named in the call.
        If BitConverter.ToUInt16(d, i) <> &HFFFF OrElse BitConverter.ToUInt16(d, i + 2) <> 10 Then Throw New InvalidDataException("only sp_executesql")
        i += 6
        Dim Sql As String = Nothing
        Dim Parametry As New List(Of SqliteParameter)
        Dim Nr As Integer = 0
        Do While i < d.Length
            Dim Nazwa As String = Encoding.Unicode.GetString(d, i + 1, d(i) * 2)
            i += 1 + d(i) * 2 + 1
            Dim w As Object = Wartosc(d, i)
            ' The second parameter, holding the @params declarations, is dropped, so each value
            ' keeps the type it was sent with, unlike SQL Server, which compiles the statement
            ' with the declared types.
            If Nr = 0 Then Sql = w Else If Nr > 1 Then Parametry.Add(New SqliteParameter(Nazwa, If(w, DBNull.Value)))
            Nr += 1
        Loop
        Return Wykonaj(Baza, Sql, Parametry)
    End Function

    ''' <summary>Reads TYPE_INFO and the value of one RPC parameter; Nothing for NULL.</summary>
    Private Function Wartosc(d As Byte(), ByRef i As Integer) As Object
        Dim Typ As Byte = d(i)
        i += 1
        Select Case Typ
            Case &H26, &H6D, &H68 ' INTN, FLTN, BITN
                Dim Dl As Integer = d(i + 1)
                i += 2 + Dl
                If Dl = 0 Then Return Nothing
                If Typ = &H68 Then Return d(i - 1)
                If Typ = &H6D Then Return If(Dl = 8, BitConverter.ToDouble(d, i - 8), BitConverter.ToSingle(d, i - 4))
                Return If(Dl = 8, BitConverter.ToInt64(d, i - 8), If(Dl = 4, BitConverter.ToInt32(d, i - 4), If(Dl = 2, BitConverter.ToInt16(d, i - 2), d(i - 1))))
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                Dim Skala As Integer = d(i + 2), Dl As Integer = d(i + 3)
                i += 4 + Dl
                If Dl = 0 Then Return Nothing
                Dim m As New Numerics.BigInteger(d.Skip(i - Dl + 1).Take(Dl - 1).Concat(New Byte() {0}).ToArray())
                Return CDbl(If(d(i - Dl) = 1, m, -m)) / 10 ^ Skala
            Case &HE7, &HA7, &HEF, &HAF ' NVARCHAR, VARCHAR, NCHAR, CHAR
                Dim Max As Integer = BitConverter.ToUInt16(d, i)
                i += 7
                Dim Bajty As New MemoryStream
                If Max = &HFFFF Then ' PLP
                    If BitConverter.ToInt64(d, i) = -1 Then i += 8 : Return Nothing
                    i += 8
                    Do
                        Dim Kawalek As Integer = BitConverter.ToInt32(d, i)
                        Bajty.Write(d, i + 4, Kawalek)
                        i += 4 + Kawalek
                        If Kawalek = 0 Then Exit Do
                    Loop
                Else
                    Dim Dl As Integer = BitConverter.ToUInt16(d, i)
                    i += 2
                    If Dl = &HFFFF Then Return Nothing
                    Bajty.Write(d, i, Dl)
                    i += Dl
                End If
                Return If(Typ = &HE7 OrElse Typ = &HEF, Encoding.Unicode, Encoding.Latin1).GetString(Bajty.ToArray())
            Case Else
                Throw New InvalidDataException("parameter type " & Typ)
        End Select
    End Function

    ''' <summary>The T-SQL forms of the program's SQL, in SQLite's words.</summary>
    Private Function Przepisz(Sql As String) As String
        Sql = Regex.Replace(Sql, "CONVERT\s*\(\s*nvarchar\s*\(\s*(\d+)\s*\)\s*,\s*(.+?)\s*,\s*120\s*\)", "substr($2, 1, $1)", RegexOptions.IgnoreCase)
        Dim w As New StringBuilder, Literal As Boolean = False
        For i As Integer = 0 To Sql.Length - 1
            Dim c As Char = Sql(i)
            If c = "'"c Then Literal = Not Literal
            ' Every + outside quotes becomes SQLite's || text concatenation, so a + between two
            ' numbers joins them as text instead of adding them as SQL Server would.
            If Not Literal AndAlso c = "+"c Then
                w.Append("||")
            ElseIf Not (Not Literal AndAlso (c = "N"c OrElse c = "n"c) AndAlso i + 1 < Sql.Length AndAlso Sql(i + 1) = "'"c AndAlso (i = 0 OrElse Not (Char.IsLetterOrDigit(Sql(i - 1)) OrElse Sql(i - 1) = "_"c))) Then
                w.Append(c)
            End If
        Next
        Return w.ToString()
    End Function

    ''' <summary>Runs one statement; its rows (COLMETADATA, ROW) and DONE, or ERROR and DONE.</summary>
    Private Function Wykonaj(Baza As SqliteConnection, Sql As String, Parametry As List(Of SqliteParameter)) As Byte()
        Dim o As New MemoryStream
        Try
            Using k As SqliteCommand = Baza.CreateCommand()
                k.CommandText = Przepisz(Sql)
                k.Parameters.AddRange(Parametry)
                Using r As SqliteDataReader = k.ExecuteReader()
                    Dim Wiersze As New List(Of Object())
                    Do While r.Read()
                        Dim w(r.FieldCount - 1) As Object
                        r.GetValues(w)
                        Wiersze.Add(w)
                    Loop
                    If r.FieldCount > 0 Then
                        Dim Typy(r.FieldCount - 1) As Byte
                        o.WriteByte(&H81)
                        o.Write(BitConverter.GetBytes(CUShort(r.FieldCount)))
                        For c As Integer = 0 To r.FieldCount - 1
                            ' INTN(8), FLTN(8) or NVARCHAR(4000), by the widest value of the column
                            Dim Kolumna As IEnumerable(Of Object) = Wiersze.Select(Function(x) x(c)).Where(Function(x) Not IsDBNull(x))
                            ' Columns are typed only from their values, never from their declared
                            ' types, and blobs go out as Base64 text, whereas SQL Server reports
                            ' each column's own type, such as bit, datetime, decimal or varbinary.
                            Typy(c) = If(Kolumna.Any(Function(x) TypeOf x Is String OrElse TypeOf x Is Byte()) OrElse Not Kolumna.Any(), &HE7, If(Kolumna.Any(Function(x) TypeOf x Is Double), &H6D, &H26))
                            o.Write(New Byte() {0, 0, 0, 0, 9, 0, Typy(c)})
                            o.Write(If(Typy(c) = &HE7, New Byte() {&H40, &H1F, 9, 4, &HD0, 0, &H34}, New Byte() {8}))
                            o.Write(Tekst(r.GetName(c)))
                        Next
                        For Each w As Object() In Wiersze
                            o.WriteByte(&HD1)
                            For c As Integer = 0 To w.Length - 1
                                If IsDBNull(w(c)) Then
                                    o.Write(If(Typy(c) = &HE7, New Byte() {&HFF, &HFF}, New Byte() {0}))
                                ElseIf Typy(c) = &HE7 Then
                                    Dim b As Byte() = Encoding.Unicode.GetBytes(If(TypeOf w(c) Is Byte(), Convert.ToBase64String(CType(w(c), Byte())), Convert.ToString(w(c), Globalization.CultureInfo.InvariantCulture)))
                                    o.Write(BitConverter.GetBytes(CUShort(b.Length)))
                                    o.Write(b)
                                Else
                                    o.WriteByte(8)
                                    o.Write(If(Typy(c) = &H6D, BitConverter.GetBytes(Convert.ToDouble(w(c))), BitConverter.GetBytes(Convert.ToInt64(w(c)))))
                                End If
                            Next
                        Next
                        Done(o, &H10, Wiersze.Count)
                    Else
                        Done(o, &H10, r.RecordsAffected)
                    End If
                End Using
            End Using
        Catch ex As SqliteException
            o.SetLength(0)
            Dim m As New MemoryStream
            ' Every SQLite error goes out as number 50000, state 1, severity 16, whereas SQL
            ' Server gives each error its own number and severity.
            m.Write(BitConverter.GetBytes(50000))
            m.Write(New Byte() {1, 16})
            m.Write(BitConverter.GetBytes(CUShort(ex.Message.Length)))
            m.Write(Encoding.Unicode.GetBytes(ex.Message))
            m.Write(New Byte() {0, 0, 1, 0, 0, 0})
            o.WriteByte(&HAA)
            o.Write(BitConverter.GetBytes(CUShort(m.Length)))
            o.Write(m.ToArray())
            Done(o, 2, 0)
        End Try
        Return o.ToArray()
    End Function
End Module
