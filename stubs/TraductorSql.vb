' Part of the SQL Server stand-in (see ServidorSql.vb): rewrites the T-SQL that the monitor and
' the service send into SQLite.

''' <summary>
''' Rewrites one T-SQL text for SQLite. String literals are set aside while the rewrites run, so
''' a text inside quotes is never changed.
''' </summary>
Public Module TraductorSql

    Private Const Opc As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Public Function Traducir(ByVal sql As String) As String
        Dim literales As New List(Of String)
        Dim s As String = Regex.Replace(sql, "'(?:[^']|'')*'", Function(m)
                                                                    literales.Add(m.Value)
                                                                    Return ChrW(1) & (literales.Count - 1) & ChrW(2)
                                                                End Function)
        s = Regex.Replace(s, "\[dbo\]\.|\bdbo\.", "", Opc)
        s = Regex.Replace(s, "\bTRUNCATE\s+TABLE\b", "DELETE FROM", Opc)
        s = Regex.Replace(s, "^\s*DELETE\s+(?!FROM\b)", "DELETE FROM ", Opc)
        s = Regex.Replace(s, "^\s*ALTER\s+TABLE\s+(\S+)\s+ADD\s+(?!COLUMN\b)", "ALTER TABLE $1 ADD COLUMN ", Opc)
        s = Regex.Replace(s, "\bIsNull\s*\(", "IFNULL(", Opc)
        s = Regex.Replace(s, "\bGETDATE\s*\(\s*\)", "datetime('now','localtime')", Opc)
        s = Llamadas(s, "CONVERT", Function(a)
                                       If a.Count > 2 AndAlso a(2).Trim() = "20" Then Return "strftime('%Y-%m-%d %H:%M:%S'," & a(1) & ")"
                                       If a.Count > 2 AndAlso a(2).Trim() = "23" Then Return "strftime('%Y-%m-%d'," & a(1) & ")"
                                       Return "CAST(" & a(1) & " AS " & a(0) & ")"
                                   End Function)
        s = Llamadas(s, "Format", Function(a) "strftime('%Y-%m-%d'," & a(0) & ")")

        Dim top As Match = Regex.Match(s, "^\s*SELECT\s+TOP\s+(\d+)\s+", Opc)
        If top.Success Then s = "SELECT " & s.Substring(top.Length).TrimEnd().TrimEnd(";"c) & " LIMIT " & top.Groups(1).Value

        ' CREATE TABLE: SQL Server's storage options go; an IDENTITY column becomes the rowid and
        ' its own PRIMARY KEY constraint is dropped.
        s = Regex.Replace(s, "\b(?:NON)?CLUSTERED\b", "", Opc)
        s = Regex.Replace(s, "\bWITH\s*\([^)]*\)", "", Opc)
        s = Regex.Replace(s, "\bON\s+\[PRIMARY\]", "", Opc)
        Dim identidad As Match = Regex.Match(s, "\[?(\w+)\]?\s+\[?\w+\]?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?", Opc)
        If identidad.Success Then
            Dim col As String = identidad.Groups(1).Value
            s = s.Remove(identidad.Index, identidad.Length).Insert(identidad.Index, "[" & col & "] INTEGER PRIMARY KEY AUTOINCREMENT")
            s = Regex.Replace(s, ",\s*CONSTRAINT\s+\[?\w+\]?\s+PRIMARY\s+KEY\s*\(\s*\[?" & col & "\]?(\s+ASC)?\s*\)", "", Opc)
        End If

        Return Regex.Replace(s, ChrW(1) & "(\d+)" & ChrW(2), Function(m) literales(CInt(m.Groups(1).Value)))
    End Function

    ''' <summary>
    ''' Replaces each call nombre(...) with what cambio makes of its arguments, split at the
    ''' commas outside parentheses.
    ''' </summary>
    Private Function Llamadas(ByVal s As String, ByVal nombre As String, ByVal cambio As Func(Of List(Of String), String)) As String
        Dim m As Match = Regex.Match(s, "\b" & nombre & "\s*\(", Opc)
        Do While m.Success
            Dim args As New List(Of String)
            Dim nivel As Integer = 0, inicio As Integer = m.Index + m.Length, fin As Integer = inicio
            Do
                Select Case s(fin)
                    Case "("c : nivel += 1
                    Case ")"c
                        If nivel = 0 Then Exit Do
                        nivel -= 1
                    Case ","c
                        If nivel = 0 Then
                            args.Add(s.Substring(inicio, fin - inicio))
                            inicio = fin + 1
                        End If
                End Select
                fin += 1
            Loop
            args.Add(s.Substring(inicio, fin - inicio))
            Dim nuevo As String = cambio(args)
            s = s.Substring(0, m.Index) & nuevo & s.Substring(fin + 1)
            m = Regex.Match(s, "\b" & nombre & "\s*\(", Opc)
        Loop
        Return s
    End Function

    ''' <summary>
    ''' A queue trigger of the splash (INSERT INTO q (...) SELECT ...,'I'|'U'|'D' FROM
    ''' inserted|deleted) as SQLite triggers, one per event. Other statements in its body are not
    ''' carried. Returns the trigger's name, its table and the SQLite statements.
    ''' </summary>
    Public Function TraducirTrigger(ByVal sql As String, ByRef nombre As String, ByRef tabla As String) As List(Of String)
        Dim cab As Match = Regex.Match(sql, "^\s*CREATE\s+TRIGGER\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?\s+ON\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?", Opc)
        If Not cab.Success Then Return Nothing
        nombre = cab.Groups(1).Value
        tabla = cab.Groups(2).Value
        Dim sentencias As New List(Of String)
        For Each ins As Match In Regex.Matches(sql, "INSERT\s+INTO\s+(\w+)\s*\(([^)]*)\)\s*SELECT\s+(.*?)\s+FROM\s+(inserted|deleted)\b", Opc)
            Dim fila As String = If(ins.Groups(4).Value.ToLower() = "deleted", "OLD.", "NEW.")
            Dim valores As New List(Of String)
            For Each v As String In ins.Groups(3).Value.Split(","c)
                valores.Add(If(v.Trim().StartsWith("'"), v.Trim(), fila & v.Trim()))
            Next
            Dim evento As String = If(fila = "OLD.", "DELETE", If(valores.Last() = "'I'", "INSERT", "UPDATE"))
            sentencias.Add("CREATE TRIGGER [" & nombre & "_" & evento & "] AFTER " & evento & " ON [" & tabla & "] BEGIN INSERT INTO " & ins.Groups(1).Value & " (" & ins.Groups(2).Value & ") VALUES (" & String.Join(",", valores) & "); END")
        Next
        Return sentencias
    End Function

End Module
