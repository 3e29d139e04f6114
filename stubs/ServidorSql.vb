' Stand-in for SQL Server, which cannot run here. It speaks TDS 7.x on 127.0.0.1 to the
' System.Data.SqlClient of the monitor and the service, and runs each statement in SQLite, one
' file per database name, after TraductorSql has rewritten it.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Mono.Data.Sqlite

Public Class ServidorSql

    Private ReadOnly Puerto As Integer
    Private ReadOnly Carpeta As String
    Private ReadOnly Usuario As String
    Private ReadOnly Clave As String
    Private Escucha As TcpListener
    Private ReadOnly Bases As New Dictionary(Of String, SqliteConnection)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' With a user given, a login must bring that user and password.
    ''' </summary>
    Public Sub New(ByVal puerto As Integer, ByVal carpeta As String, ByVal usuario As String, ByVal clave As String)
        Me.Puerto = puerto
        Me.Carpeta = carpeta
        Me.Usuario = usuario
        Me.Clave = clave
        Directory.CreateDirectory(carpeta)
    End Sub

    Public Sub Iniciar()
        Escucha = New TcpListener(IPAddress.Loopback, Puerto)
        Escucha.Start()
        Dim hilo As New Thread(AddressOf Aceptar) With {.IsBackground = True}
        hilo.Start()
    End Sub

    Private Sub Aceptar()
        Do
            Dim cliente As TcpClient = Escucha.AcceptTcpClient()
            Dim hilo As New Thread(Sub() Atender(cliente)) With {.IsBackground = True}
            hilo.Start()
        Loop
    End Sub

#Region " Base de datos "

    Private Function Base(ByVal nombre As String) As SqliteConnection
        SyncLock Bases
            If Not Bases.ContainsKey(nombre) Then
                Dim cn As New SqliteConnection("Data Source=" & Path.Combine(Carpeta, nombre & ".db"))
                cn.Open()
                Using cmd As New SqliteCommand("PRAGMA synchronous=OFF", cn)
                    cmd.ExecuteNonQuery()
                End Using
                Bases(nombre) = cn
            End If
            Return Bases(nombre)
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs a T-SQL script (batches split by GO lines) into a database, as at start. A database
    ''' already on disk from an earlier run keeps its data and gets no script.
    ''' </summary>
    Public Sub CargarScript(ByVal nombreBase As String, ByVal archivo As String)
        SyncLock Bases
            If Not Bases.ContainsKey(nombreBase) AndAlso File.Exists(Path.Combine(Carpeta, nombreBase & ".db")) Then Return
        End SyncLock
        For Each lote As String In Regex.Split(File.ReadAllText(archivo), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            If lote.Trim() = "" Then Continue For
            Try
                Ejecutar(Base(nombreBase), lote, Nothing, New MemoryStream())
            Catch ex As Exception
                Console.Error.WriteLine(nombreBase & ": " & ex.Message)
            End Try
        Next
    End Sub

    Private Shared Function Existe(ByVal cn As SqliteConnection, ByVal tipo As String, ByVal nombre As String) As Boolean
        Using cmd As New SqliteCommand("SELECT count(*) FROM sqlite_master WHERE type=@t AND name=@n COLLATE NOCASE", cn)
            cmd.Parameters.AddWithValue("@t", tipo)
            cmd.Parameters.AddWithValue("@n", nombre)
            Return CLng(cmd.ExecuteScalar()) > 0
        End Using
    End Function

    ''' <summary>
    ''' Runs one batch and writes its result tokens; a failure throws before anything is kept. One
    ''' batch runs at a time on each file.
    ''' </summary>
    Private Sub Ejecutar(ByVal cn As SqliteConnection, ByVal sql As String, ByVal parametros As Dictionary(Of String, Object), ByVal salida As Stream)
        SyncLock cn
            Dim sentencias As New List(Of String)
            Dim nombre As String = "", tabla As String = ""
            Dim trigger As List(Of String) = TraducirTrigger(sql, nombre, tabla)
            Dim drop As Match = Regex.Match(sql, "^\s*IF\s+OBJECT_ID\s*\(\s*'(?:dbo\.)?(\w+)'\s*\)\s+IS\s+NOT\s+NULL\s+DROP\s+TABLE\s+(\S+)\s+(CREATE\s+TABLE.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If drop.Success Then
                ' The splash drops "#dbo.X", a table that is never there, so an existing table
                ' makes the batch fail and stays as it is.
                If Existe(cn, "table", drop.Groups(1).Value) Then
                    Throw New ApplicationException("Cannot drop the table '" & drop.Groups(2).Value & "', because it does not exist or you do not have permission.")
                End If
                sentencias.Add(Traducir(drop.Groups(3).Value))
            ElseIf trigger IsNot Nothing Then
                If Existe(cn, "trigger", nombre & "_INSERT") Then Throw New ApplicationException("There is already an object named '" & nombre & "' in the database.")
                sentencias.AddRange(trigger)
            Else
                sentencias.Add(Traducir(sql))
            End If

            Dim resultado As New MemoryStream
            Using tr As SqliteTransaction = cn.BeginTransaction()
                For Each s As String In sentencias
                    Using cmd As New SqliteCommand(s, cn, tr)
                        If parametros IsNot Nothing Then
                            For Each p In parametros
                                cmd.Parameters.AddWithValue(p.Key, p.Value)
                            Next
                        End If
                        Using lector As SqliteDataReader = cmd.ExecuteReader()
                            Dim conjuntos As Integer = 0
                            Do
                                If lector.FieldCount > 0 Then
                                    conjuntos += 1
                                    EscribirFilas(lector, resultado)
                                End If
                            Loop While lector.NextResult()
                            If conjuntos = 0 Then Done(resultado, &H10, Math.Max(lector.RecordsAffected, 0))
                        End Using
                    End Using
                Next
                tr.Commit()
            End Using
            resultado.WriteTo(salida)
        End SyncLock
    End Sub

#End Region

#Region " TDS "

    Private Sub Atender(ByVal cliente As TcpClient)
        Using cliente
            Dim red As NetworkStream = cliente.GetStream()
            Dim cn As SqliteConnection = Nothing
            Try
                Do
                    Dim tipo As Byte
                    Dim datos As Byte() = LeerMensaje(red, tipo)
                    If datos Is Nothing Then Return
                    Dim salida As New MemoryStream
                    Select Case tipo
                        Case &H12
                            Prelogin(salida)
                        Case &H10
                            cn = Login(datos, salida)
                            Enviar(red, salida.ToArray())
                            If cn Is Nothing Then Return
                            Continue Do
                        Case &H1, &H3
                            Try
                                If tipo = &H1 Then
                                    Ejecutar(cn, Encoding.Unicode.GetString(datos, Cabeceras(datos), datos.Length - Cabeceras(datos)), Nothing, salida)
                                Else
                                    Dim parametros As New Dictionary(Of String, Object)
                                    Dim texto As String = LeerRpc(datos, parametros)
                                    Ejecutar(cn, texto, parametros, salida)
                                End If
                            Catch ex As Exception
                                salida.SetLength(0)
                                ' Every failure reaches the client as error number 50000 with the
                                ' exception text. Code that branches on SqlException.Number
                                ' therefore sees 50000 here, unlike SQL Server, which sends the
                                ' real number, such as 2627 for a duplicate primary key.
                                ErrorSql(salida, 50000, Regex.Replace(ex.Message, "^SQLite error\s*", ""))
                            End Try
                        Case &H6
                            Done(salida, &H20, 0)
                        Case Else
                            Return
                    End Select
                    Enviar(red, salida.ToArray())
                Loop
            Catch ex As IOException
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A whole message, however many packets it spans; Nothing when the client has gone.
    ''' </summary>
    Private Shared Function LeerMensaje(ByVal red As Stream, ByRef tipo As Byte) As Byte()
        Dim mensaje As New MemoryStream
        Do
            Dim cab As Byte() = Leer(red, 8)
            If cab Is Nothing Then Return Nothing
            tipo = cab(0)
            Dim cuerpo As Byte() = Leer(red, (CInt(cab(2)) << 8 Or cab(3)) - 8)
            If cuerpo Is Nothing Then Return Nothing
            mensaje.Write(cuerpo, 0, cuerpo.Length)
            If (cab(1) And 1) = 1 Then Return mensaje.ToArray()
        Loop
    End Function

    Private Shared Function Leer(ByVal red As Stream, ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim leidos As Integer = 0
        Do While leidos < n
            Dim r As Integer = red.Read(b, leidos, n - leidos)
            If r = 0 Then Return Nothing
            leidos += r
        Loop
        Return b
    End Function

    Private Shared Sub Enviar(ByVal red As Stream, ByVal datos As Byte())
        Dim pos As Integer = 0, id As Byte = 1
        Do
            Dim n As Integer = Math.Min(4096 - 8, datos.Length - pos)
            Dim ultimo As Boolean = pos + n >= datos.Length
            Dim cab As Byte() = {4, If(ultimo, CByte(1), CByte(0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, id, 0}
            red.Write(cab, 0, 8)
            red.Write(datos, pos, n)
            pos += n
            id = CByte((id + 1) And 255)
            If ultimo Then Exit Do
        Loop
        red.Flush()
    End Sub

    Private Shared Function Cabeceras(ByVal datos As Byte()) As Integer
        Return BitConverter.ToInt32(datos, 0)
    End Function

    ''' <summary>
    ''' The client's PRELOGIN options are never read, so the same fixed reply goes out on every
    ''' connection, whereas SQL Server shapes its reply on what the client asked for.
    ''' </summary>
    Private Shared Sub Prelogin(ByVal s As Stream)
        Dim d As Byte() = {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 3, 0, 28, 0, 0, 4, 0, 28, 0, 1, &HFF,
                           15, 0, 7, &HD0, 0, 0, 2, 0}
        s.Write(d, 0, d.Length)
    End Sub

    Private Shared Function Texto(ByVal datos As Byte(), ByVal pos As Integer) As String
        Return Encoding.Unicode.GetString(datos, BitConverter.ToUInt16(datos, pos), BitConverter.ToUInt16(datos, pos + 2) * 2)
    End Function

    ''' <summary>
    ''' LOGIN7: the user, the password (stored XOR A5 with its nibbles swapped) and the database.
    ''' </summary>
    Private Function Login(ByVal datos As Byte(), ByVal s As Stream) As SqliteConnection
        Dim usu As String = Texto(datos, 40)
        Dim cifrada As Byte() = Encoding.Unicode.GetBytes(Texto(datos, 44))
        For i As Integer = 0 To cifrada.Length - 1
            Dim b As Integer = cifrada(i) Xor &HA5
            cifrada(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim db As String = Texto(datos, 68)
        ' An empty database name in LOGIN7 selects master here; SQL Server uses the login's
        ' default database instead.
        If db = "" Then db = "master"
        ' When no user was given at start, any user name and password are accepted; SQL Server
        ' always checks them.
        If Usuario <> "" AndAlso (usu <> Usuario OrElse Encoding.Unicode.GetString(cifrada) <> Clave) Then
            ErrorSql(s, 18456, "Login failed for user '" & usu & "'.")
            Return Nothing
        End If
        Dim w As New BinaryWriter(s, Encoding.Unicode)
        Dim env As New MemoryStream
        Dim we As New BinaryWriter(env, Encoding.Unicode)
        we.Write(CByte(1)) : BVarchar(we, db) : BVarchar(we, "master")
        w.Write(CByte(&HE3)) : w.Write(CUShort(env.Length)) : w.Write(env.ToArray())
        Dim ack As New MemoryStream
        Dim wa As New BinaryWriter(ack, Encoding.Unicode)
        wa.Write(CByte(1)) : wa.Write(New Byte() {&H74, 0, 0, 4}) : BVarchar(wa, "Stand-in") : wa.Write(New Byte() {15, 0, 7, &HD0})
        w.Write(CByte(&HAD)) : w.Write(CUShort(ack.Length)) : w.Write(ack.ToArray())
        env.SetLength(0)
        we.Write(New Byte() {7, 5, 9, 4, &HD0, 0, &H34, 0})
        w.Write(CByte(&HE3)) : w.Write(CUShort(env.Length)) : w.Write(env.ToArray())
        env.SetLength(0)
        we.Write(CByte(4)) : BVarchar(we, "4096") : BVarchar(we, "4096")
        w.Write(CByte(&HE3)) : w.Write(CUShort(env.Length)) : w.Write(env.ToArray())
        Done(s, 0, 0)
        Return Base(db)
    End Function

    Private Shared Sub BVarchar(ByVal w As BinaryWriter, ByVal t As String)
        w.Write(CByte(t.Length))
        w.Write(Encoding.Unicode.GetBytes(t))
    End Sub

    Private Shared Sub Done(ByVal s As Stream, ByVal estado As Integer, ByVal filas As Long)
        Dim w As New BinaryWriter(s)
        w.Write(CByte(&HFD)) : w.Write(CUShort(estado)) : w.Write(CUShort(0)) : w.Write(filas)
    End Sub

    Private Shared Sub ErrorSql(ByVal s As Stream, ByVal numero As Integer, ByVal mensaje As String)
        Dim cuerpo As New MemoryStream
        Dim w As New BinaryWriter(cuerpo)
        ' Severity is always 16 and state always 1 in this stub, whatever went wrong; SQL Server
        ' sets both per error.
        w.Write(numero) : w.Write(CByte(1)) : w.Write(CByte(16))
        w.Write(CUShort(mensaje.Length)) : w.Write(Encoding.Unicode.GetBytes(mensaje))
        BVarchar(w, "Stand-in") : BVarchar(w, "") : w.Write(1)
        Dim ws As New BinaryWriter(s)
        ws.Write(CByte(&HAA)) : ws.Write(CUShort(cuerpo.Length)) : ws.Write(cuerpo.ToArray())
        Done(s, 2, 0)
    End Sub

    ''' <summary>
    ''' RPC sp_executesql: its statement and its named parameters.
    ''' </summary>
    Private Shared Function LeerRpc(ByVal d As Byte(), ByVal parametros As Dictionary(Of String, Object)) As String
        Dim r As New BinaryReader(New MemoryStream(d), Encoding.Unicode)
        r.BaseStream.Position = Cabeceras(d)
        Dim largo As Integer = r.ReadUInt16()
        ' The procedure name or ID is skipped unread, so every RPC is run as if it were
        ' sp_executesql; SQL Server runs the procedure the call names.
        If largo = &HFFFF Then r.ReadUInt16() Else r.ReadBytes(largo * 2)
        r.ReadUInt16()
        Dim sentencia As String = Nothing
        Dim orden As Integer = 0
        Do While r.BaseStream.Position < d.Length
            Dim nombre As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()
            Dim valor As Object = LeerValor(r)
            If orden = 0 Then sentencia = valor
            ' The second parameter, sp_executesql's declaration list, is dropped, so the declared
            ' parameter types are never applied and each value keeps the type read off the wire;
            ' SQL Server converts values to the declared types.
            If orden > 1 Then parametros(nombre) = valor
            orden += 1
        Loop
        Return sentencia
    End Function

    ''' <summary>
    ''' One parameter value after its type info, for the types SqlClient sends.
    ''' </summary>
    Private Shared Function LeerValor(ByVal r As BinaryReader) As Object
        Dim tipo As Byte = r.ReadByte()
        Select Case tipo
            Case &H26, &H68, &H6D, &H6F, &H6E ' INTN, BITN, FLTN, DATETIMEN, MONEYN
                r.ReadByte()
                Dim n As Integer = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b As Byte() = r.ReadBytes(n)
                Select Case tipo
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6F
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2)).ToString("yyyy-MM-dd HH:mm:ss")
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToUInt32(b, 4) * 10 / 3).ToString("yyyy-MM-dd HH:mm:ss")
                    Case &H6E : Return If(n = 4, BitConverter.ToInt32(b, 0), (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
                    Case Else
                        Dim v As Long = 0
                        For i As Integer = n - 1 To 0 Step -1
                            v = (v << 8) Or b(i)
                        Next
                        If n < 8 AndAlso (b(n - 1) And &H80) <> 0 AndAlso tipo = &H26 Then v -= 1L << (8 * n)
                        Return v
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                r.ReadByte() : r.ReadByte()
                Dim escala As Integer = r.ReadByte()
                Dim n As Integer = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim signo As Byte = r.ReadByte()
                Dim b As Byte() = r.ReadBytes(n - 1)
                Dim v As Decimal = 0
                For i As Integer = b.Length - 1 To 0 Step -1
                    v = v * 256 + b(i)
                Next
                v /= CDec(Math.Pow(10, escala))
                Return If(signo = 1, v, -v)
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' (N)VARCHAR, (N)CHAR, VARBINARY, BINARY
                Dim max As Integer = r.ReadUInt16()
                If tipo <> &HA5 AndAlso tipo <> &HAD Then r.ReadBytes(5)
                Dim b As Byte()
                If max = &HFFFF Then
                    If r.ReadUInt64() = UInt64.MaxValue Then Return DBNull.Value
                    Dim m As New MemoryStream
                    Do
                        Dim trozo As Integer = r.ReadInt32()
                        If trozo = 0 Then Exit Do
                        m.Write(r.ReadBytes(trozo), 0, trozo)
                    Loop
                    b = m.ToArray()
                Else
                    Dim n As Integer = r.ReadUInt16()
                    If n = &HFFFF Then Return DBNull.Value
                    b = r.ReadBytes(n)
                End If
                Return Cadena(tipo, b)
            Case &H63, &H23, &H22 ' NTEXT, TEXT, IMAGE
                r.ReadInt32()
                If tipo <> &H22 Then r.ReadBytes(5)
                Dim n As Integer = r.ReadInt32()
                If n = -1 Then Return DBNull.Value
                Return Cadena(If(tipo = &H63, &HE7, If(tipo = &H23, &HA7, &HA5)), r.ReadBytes(n))
            Case Else
                ' Any other parameter type, such as uniqueidentifier or datetime2, throws here and
                ' reaches the client as error 50000, while SQL Server accepts them.
                Throw New NotSupportedException("Tipo TDS " & tipo)
        End Select
    End Function

    Private Shared Function Cadena(ByVal tipo As Byte, ByVal b As Byte()) As Object
        Select Case tipo
            Case &HE7, &HEF : Return Encoding.Unicode.GetString(b)
            Case &HA7, &HAF : Return Encoding.Default.GetString(b)
            Case Else : Return b
        End Select
    End Function

    ''' <summary>
    ''' COLMETADATA, ROWs and DONE for one result set. Each column's wire type comes from its
    ''' declared type (int, decimal, datetime, varchar ...) or, for an expression, from its values.
    ''' </summary>
    Private Shared Sub EscribirFilas(ByVal lector As SqliteDataReader, ByVal s As Stream)
        Dim n As Integer = lector.FieldCount
        Dim filas As New List(Of Object())
        Do While lector.Read()
            Dim fila(n - 1) As Object
            For i As Integer = 0 To n - 1
                Try
                    fila(i) = lector.GetValue(i)
                Catch ex As Exception
                    fila(i) = lector.GetString(i)
                End Try
            Next
            filas.Add(fila)
        Loop
        Dim tipos(n - 1) As Char
        For i As Integer = 0 To n - 1
            Dim dec As String = lector.GetDataTypeName(i).ToLowerInvariant()
            ' Each column reaches the client only as bigint, float, datetime or nvarchar(8000),
            ' not as its declared type as in SQL Server. So an int column reads back as Int64 and
            ' a decimal as Double, and SqlDataReader.GetInt32 or GetDecimal on them throws.
            Dim t As Char = If(Regex.IsMatch(dec, "int|bit"), "I"c, If(Regex.IsMatch(dec, "dec|num|money|float|real|double"), "F"c, If(Regex.IsMatch(dec, "date|time"), "D"c, If(Regex.IsMatch(dec, "char|text|clob"), "S"c, "?"c))))
            For Each f As Object() In filas
                Dim v As Object = f(i)
                If IsDBNull(v) OrElse v Is Nothing Then Continue For
                Select Case t
                    Case "?"c : t = If(TypeOf v Is Long OrElse TypeOf v Is Integer, "I"c, If(TypeOf v Is Double OrElse TypeOf v Is Decimal, "F"c, "S"c))
                    Case "I"c
                        Dim l As Long
                        If Not Long.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), l) Then t = If(IsNumeric(v), "F"c, "S"c)
                    Case "F"c
                        If Not IsNumeric(v) Then t = "S"c
                    Case "D"c
                        If Not TypeOf v Is DateTime AndAlso Not DateTime.TryParse(v.ToString(), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Nothing) Then t = "S"c
                End Select
            Next
            If t = "?"c Then t = "S"c
            tipos(i) = t
        Next

        Dim w As New BinaryWriter(s)
        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For i As Integer = 0 To n - 1
            w.Write(0) : w.Write(CUShort(9))
            Select Case tipos(i)
                Case "I"c : w.Write(New Byte() {&H26, 8})
                Case "F"c : w.Write(New Byte() {&H6D, 8})
                Case "D"c : w.Write(New Byte() {&H6F, 8})
                Case Else : w.Write(CByte(&HE7)) : w.Write(CUShort(8000)) : w.Write(New Byte() {9, 4, &HD0, 0, &H34})
            End Select
            BVarchar(w, lector.GetName(i))
        Next
        For Each f As Object() In filas
            w.Write(CByte(&HD1))
            For i As Integer = 0 To n - 1
                Dim v As Object = f(i)
                Dim nulo As Boolean = IsDBNull(v) OrElse v Is Nothing
                Select Case tipos(i)
                    Case "I"c
                        If nulo Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(Convert.ToInt64(v, Globalization.CultureInfo.InvariantCulture))
                    Case "F"c
                        If nulo Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture))
                    Case "D"c
                        If nulo Then
                            w.Write(CByte(0))
                        Else
                            Dim fecha As DateTime = If(TypeOf v Is DateTime, v, DateTime.Parse(v.ToString(), Globalization.CultureInfo.InvariantCulture))
                            w.Write(CByte(8)) : w.Write(CInt((fecha.Date - New DateTime(1900, 1, 1)).TotalDays)) : w.Write(CUInt(Math.Round(fecha.TimeOfDay.TotalMilliseconds * 3 / 10)))
                        End If
                    Case Else
                        If nulo Then
                            w.Write(CUShort(&HFFFF))
                        Else
                            Dim b As Byte() = Encoding.Unicode.GetBytes(If(TypeOf v Is Byte(), Encoding.UTF8.GetString(v), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                            ' Text is cut at 8000 bytes, which is 4000 UTF-16 characters: a
                            ' 5000-character value arrives as its first 4000. SQL Server returns
                            ' nvarchar(max) values in full.
                            w.Write(CUShort(Math.Min(b.Length, 8000))) : w.Write(b, 0, Math.Min(b.Length, 8000))
                        End If
                End Select
            Next
        Next
        Done(s, &H10, filas.Count)
    End Sub

#End Region

End Class
