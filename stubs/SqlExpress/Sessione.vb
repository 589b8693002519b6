' One TDS connection of the SqlExpress stand-in: PRELOGIN, LOGIN7 (logging in to MariaDB with the
' same user, password and database), SQL batches and RPC (sp_executesql and stored procedures).
Imports System.Data
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports MySqlConnector

Public Class Sessione
    Private Shared ReadOnly Collazione As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' Latin1_General_CI_AS
    Private Shared ReadOnly Base1900 As New DateTime(1900, 1, 1)
    Private ReadOnly cliente As TcpClient
    Private ReadOnly flusso As NetworkStream
    Private db As MySqlConnection
    Private dimensionePacchetto As Integer = 4096

    Public Sub New(cliente As TcpClient)
        Me.cliente = cliente
        flusso = cliente.GetStream()
    End Sub

    Public Sub Servi()
        Try
            Do
                Dim tipo As Byte
                Dim messaggio = LeggiMessaggio(tipo)
                If messaggio Is Nothing Then Exit Do
                Select Case tipo
                    Case &H12 : RispondiPrelogin()
                    Case &H10 : If Not Accedi(messaggio) Then Exit Do
                    Case &H1 : Esegui(messaggio, False)
                    Case &H3 : Esegui(messaggio, True)
                    Case &H6 : Invia(Token(Sub(w) Done(w, &HFD, &H20, 0)))
                End Select
            Loop
        Catch ex As IOException
        Finally
            If db IsNot Nothing Then db.Dispose()
            cliente.Close()
        End Try
    End Sub

    Private Function LeggiMessaggio(ByRef tipo As Byte) As Byte()
        Dim dati As New MemoryStream()
        Do
            Dim intestazione = LeggiEsatti(8)
            If intestazione Is Nothing Then Return Nothing
            tipo = intestazione(0)
            dati.Write(LeggiEsatti(intestazione(2) * 256 + intestazione(3) - 8))
            If (intestazione(1) And 1) = 1 Then Return dati.ToArray()
        Loop
    End Function

    Private Function LeggiEsatti(n As Integer) As Byte()
        Dim buffer(n - 1) As Byte
        Dim letti = 0
        While letti < n
            Dim r = flusso.Read(buffer, letti, n - letti)
            If r = 0 Then Return Nothing
            letti += r
        End While
        Return buffer
    End Function

    ' Sends a tabular result (0x04) split into packets of the negotiated size.
    Private Sub Invia(dati As Byte())
        Dim pos = 0
        Dim numero As Byte = 1
        Do
            Dim n = Math.Min(dimensionePacchetto - 8, dati.Length - pos)
            Dim ultimo = pos + n >= dati.Length
            Dim lunghezza = n + 8
            flusso.Write({4, CByte(If(ultimo, 1, 0)), CByte(lunghezza >> 8), CByte(lunghezza And 255), 0, 0, numero, 0})
            flusso.Write(dati, pos, n)
            pos += n
            numero = CByte((numero + 1) And 255)
            If ultimo Then Exit Do
        Loop
        flusso.Flush()
    End Sub

    Private Shared Function Token(scrivi As Action(Of BinaryWriter)) As Byte()
        Using ms As New MemoryStream(), w As New BinaryWriter(ms, Encoding.Unicode)
            scrivi(w)
            w.Flush()
            Return ms.ToArray()
        End Using
    End Function

    Private Sub RispondiPrelogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, MARS, terminator
        Invia(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                          15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Private Function Accedi(m As Byte()) As Boolean
        Dim campo = Function(i As Integer) Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, i), BitConverter.ToUInt16(m, i + 2) * 2)
        Dim versione = New Byte() {m(7), m(6), m(5), m(4)}
        dimensionePacchetto = BitConverter.ToInt32(m, 8)
        Dim utente = campo(40)
        Dim password = New Byte(BitConverter.ToUInt16(m, 46) * 2 - 1) {}
        Array.Copy(m, BitConverter.ToUInt16(m, 44), password, 0, password.Length)
        For i = 0 To password.Length - 1 ' LOGIN7 scrambles the password: nibbles swapped, then XOR 0xA5
            Dim b = password(i) Xor &HA5
            password(i) = CByte(((b << 4) Or (b >> 4)) And 255)
        Next
        Dim database = campo(68)
        Dim stringa As New MySqlConnectionStringBuilder With {
            .Server = Program.SocketMariaDb, .UserID = utente, .Password = Encoding.Unicode.GetString(password),
            .Database = database, .AllowUserVariables = True, .Pooling = False}
        Try
            db = New MySqlConnection(stringa.ConnectionString)
            db.Open()
            Using cmd As New MySqlCommand("SET SESSION sql_mode = CONCAT(@@sql_mode, ',NO_BACKSLASH_ESCAPES')", db)
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As MySqlException
            ' Every login failure is reported as error 18456 carrying MariaDB's own message, not
            ' SQL Server's login-failure text.
            Invia(Token(Sub(w)
                            Errore(w, 18456, ex.Message)
                            Done(w, &HFD, 2, 0)
                        End Sub))
            Return False
        End Try
        Invia(Token(Sub(w)
                        CambioAmbiente(w, 1, Sub() BVarChar(w, database), Sub() BVarChar(w, "master"))
                        CambioAmbiente(w, 7, Sub()
                                                 w.Write(CByte(5))
                                                 w.Write(Collazione)
                                             End Sub, Sub() w.Write(CByte(0)))
                        CambioAmbiente(w, 4, Sub() BVarChar(w, dimensionePacchetto.ToString()), Sub() BVarChar(w, "4096"))
                        Dim nome = "Microsoft SQL Server"
                        w.Write(CByte(&HAD))
                        w.Write(CUShort(1 + 4 + 1 + nome.Length * 2 + 4))
                        w.Write(CByte(1))
                        w.Write(versione)
                        BVarChar(w, nome)
                        w.Write(New Byte() {15, 0, 7, &HD0})
                        Done(w, &HFD, 0, 0)
                    End Sub))
        Return True
    End Function

    Private Shared Sub CambioAmbiente(w As BinaryWriter, tipo As Byte, nuovo As Action, vecchio As Action)
        Dim inizio = w.BaseStream.Position
        w.Write(CByte(&HE3))
        w.Write(CUShort(0))
        w.Write(tipo)
        nuovo()
        vecchio()
        Dim fine = w.BaseStream.Position
        w.Seek(CInt(inizio + 1), SeekOrigin.Begin)
        w.Write(CUShort(fine - inizio - 3))
        w.Seek(CInt(fine), SeekOrigin.Begin)
    End Sub

    Private Shared Sub BVarChar(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Shared Sub Done(w As BinaryWriter, tipo As Byte, stato As UShort, righe As Long)
        w.Write(tipo)
        w.Write(stato)
        w.Write(CUShort(0))
        w.Write(righe)
    End Sub

    Private Shared Sub Errore(w As BinaryWriter, numero As Integer, testo As String)
        Dim server = "SQLEXPRESS"
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + testo.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        w.Write(numero)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CUShort(testo.Length))
        w.Write(Encoding.Unicode.GetBytes(testo))
        BVarChar(w, server)
        w.Write(CByte(0))
        w.Write(0)
    End Sub

    ' A SQL batch, or an RPC: sp_executesql (ProcID 10) or a stored procedure by name.
    Private Sub Esegui(m As Byte(), rpc As Boolean)
        Dim pos = BitConverter.ToInt32(m, 0) ' ALL_HEADERS
        Dim cmd As New MySqlCommand() With {.Connection = db}
        Try
            If Not rpc Then
                cmd.CommandText = Traduci(Encoding.Unicode.GetString(m, pos, m.Length - pos))
            Else
                Dim lunghezzaNome = BitConverter.ToUInt16(m, pos)
                pos += 2
                Dim procedura As String = Nothing
                If lunghezzaNome = &HFFFF Then
                    If BitConverter.ToUInt16(m, pos) <> 10 Then Throw New NotSupportedException("Only sp_executesql is supported by ProcID")
                    pos += 2
                Else
                    procedura = Encoding.Unicode.GetString(m, pos, lunghezzaNome * 2)
                    pos += lunghezzaNome * 2
                End If
                pos += 2 ' OptionFlags
                Dim parametri As New List(Of MySqlParameter)
                Dim r As New BinaryReader(New MemoryStream(m, pos, m.Length - pos), Encoding.Unicode)
                While r.BaseStream.Position < r.BaseStream.Length
                    Dim nome = New String(r.ReadChars(r.ReadByte()))
                    r.ReadByte() ' StatusFlags
                    parametri.Add(New MySqlParameter(nome, If(LeggiValore(r), DBNull.Value)))
                End While
                If procedura Is Nothing Then
                    cmd.CommandText = Traduci(CStr(parametri(0).Value))
                    parametri.RemoveRange(0, Math.Min(2, parametri.Count))
                Else
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = Traduci(procedura)
                End If
                cmd.Parameters.AddRange(parametri.ToArray())
            End If
        Catch ex As Exception
            ' Statement errors here all carry number 50000 and class 16, rather than the engine's
            ' own error number.
            Invia(Token(Sub(w)
                            Errore(w, 50000, ex.Message)
                            Done(w, If(rpc, &HFE, &HFD), 2, 0)
                        End Sub))
            Return
        End Try
        Invia(Token(Sub(w) Risultati(w, cmd, rpc)))
    End Sub

    ''' <summary>
    ''' Only INTN, BITN, DATETIMN, NVARCHAR and NCHAR parameters are read, and any other type, such
    ''' as decimal or varbinary, rejects the whole request, whereas SQL Server accepts all its
    ''' types.
    ''' </summary>
    Private Shared Function LeggiValore(r As BinaryReader) As Object
        Dim tipo = r.ReadByte()
        Select Case tipo
            Case &H26, &H68 ' INTN, BITN
                r.ReadByte()
                Dim n = r.ReadByte()
                Select Case n
                    Case 0 : Return Nothing
                    Case 1 : Return If(tipo = &H68, CObj(r.ReadByte() <> 0), CObj(r.ReadByte()))
                    Case 2 : Return r.ReadInt16()
                    Case 4 : Return r.ReadInt32()
                    Case Else : Return r.ReadInt64()
                End Select
            Case &H6F ' DATETIMN
                r.ReadByte()
                If r.ReadByte() = 0 Then Return Nothing
                Return Base1900.AddDays(r.ReadInt32()).AddMilliseconds(r.ReadUInt32() / 0.3)
            Case &HE7, &HEF ' NVARCHAR, NCHAR
                Dim massimo = r.ReadUInt16()
                r.ReadBytes(5) ' collation
                If massimo <> &HFFFF Then
                    Dim n = r.ReadUInt16()
                    Return If(n = &HFFFF, Nothing, Encoding.Unicode.GetString(r.ReadBytes(n)))
                End If
                If r.ReadUInt64() = ULong.MaxValue Then Return Nothing ' PLP: chunks up to a zero length
                Dim testo As New MemoryStream()
                Do
                    Dim n = r.ReadInt32()
                    If n = 0 Then Exit Do
                    testo.Write(r.ReadBytes(n))
                Loop
                Return Encoding.Unicode.GetString(testo.ToArray())
            Case Else
                Throw New NotSupportedException("Parameter type 0x" & tipo.ToString("X2") & " is not supported")
        End Select
    End Function

    ' Each result set as COLMETADATA and ROWs, then the DONE tokens; a MariaDB error as an ERROR token.
    Private Shared Sub Risultati(w As BinaryWriter, cmd As MySqlCommand, rpc As Boolean)
        Dim stato As UShort = 0
        Dim righe As Long = 0
        Try
            Using reader = cmd.ExecuteReader()
                Do
                    If reader.FieldCount > 0 Then
                        Dim tipi = Colonne(w, reader)
                        Dim contate = 0L
                        While reader.Read()
                            w.Write(CByte(&HD1))
                            For i = 0 To tipi.Length - 1
                                Valore(w, tipi(i), If(reader.IsDBNull(i), Nothing, reader.GetValue(i)))
                            Next
                            contate += 1
                        End While
                        Done(w, If(rpc, &HFF, &HFD), &H11, contate)
                    End If
                Loop While reader.NextResult()
                If reader.RecordsAffected >= 0 Then
                    stato = &H10
                    righe = reader.RecordsAffected
                End If
            End Using
        Catch ex As Exception
            Errore(w, 50000, ex.Message)
            stato = 2
        End Try
        If rpc Then
            If stato <> 2 Then
                ' The return status is always 0, whereas SQL Server sends the procedure's own
                ' RETURN value.
                w.Write(CByte(&H79))
                w.Write(0)
            End If
            Done(w, &HFE, stato, righe)
        Else
            Done(w, &HFD, stato, righe)
        End If
    End Sub

    ' Integers as INTN, booleans as BITN, DATETIME as DATETIMN, anything else as nvarchar(max).
    Private Shared Function Colonne(w As BinaryWriter, reader As MySqlDataReader) As Byte()
        Dim tipi(reader.FieldCount - 1) As Byte
        w.Write(CByte(&H81))
        w.Write(CUShort(reader.FieldCount))
        For i = 0 To reader.FieldCount - 1
            w.Write(0) ' UserType
            w.Write(CUShort(1)) ' nullable
            Dim t = reader.GetFieldType(i)
            If t Is GetType(Boolean) Then
                tipi(i) = &H68
                w.Write(New Byte() {&H68, 1})
            ElseIf t Is GetType(Long) OrElse t Is GetType(ULong) OrElse t Is GetType(UInteger) Then
                tipi(i) = 8
                w.Write(New Byte() {&H26, 8})
            ElseIf t Is GetType(Integer) OrElse t Is GetType(Short) OrElse t Is GetType(UShort) OrElse t Is GetType(Byte) OrElse t Is GetType(SByte) Then
                tipi(i) = 4
                w.Write(New Byte() {&H26, 4})
            ElseIf t Is GetType(DateTime) Then
                tipi(i) = &H6F
                w.Write(New Byte() {&H6F, 8})
            Else
                ' Unlike SQL Server, which describes each column with its own type, these columns
                ' are sent as nvarchar(max), so decimal or time columns reach the client as
                ' strings.
                tipi(i) = &HE7
                w.Write(CByte(&HE7))
                w.Write(UShort.MaxValue)
                w.Write(Collazione)
            End If
            BVarChar(w, reader.GetName(i))
        Next
        Return tipi
    End Function

    Private Shared Sub Valore(w As BinaryWriter, tipo As Byte, v As Object)
        If v Is Nothing Then
            If tipo = &HE7 Then w.Write(ULong.MaxValue) Else w.Write(CByte(0))
            Return
        End If
        Select Case tipo
            Case &H68
                w.Write(CByte(1))
                w.Write(CByte(If(CBool(v), 1, 0)))
            Case 8
                w.Write(CByte(8))
                w.Write(Convert.ToInt64(v))
            Case 4
                w.Write(CByte(4))
                w.Write(Convert.ToInt32(v))
            Case &H6F
                Dim d = CDate(v)
                w.Write(CByte(8))
                w.Write((d.Date - Base1900).Days)
                w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
            Case Else
                Dim testo = Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                w.Write(CULng(testo.Length))
                If testo.Length > 0 Then
                    w.Write(testo.Length)
                    w.Write(testo)
                End If
                w.Write(0)
        End Select
    End Sub

    ' T-SQL's [name] quoting (with ]] inside) becomes `name`, and getdate() becomes now(); string literals are left as they are.
    Public Shared Function Traduci(sql As String) As String
        Dim esito As New StringBuilder()
        Dim parola = Function(c As Char) Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c
        Dim i = 0
        While i < sql.Length
            Dim c = sql(i)
            If c = "'"c Then
                Dim j = i + 1
                While j < sql.Length AndAlso Not (sql(j) = "'"c AndAlso (j + 1 >= sql.Length OrElse sql(j + 1) <> "'"c))
                    j += If(sql(j) = "'"c, 2, 1)
                End While
                esito.Append(sql, i, Math.Min(j + 1, sql.Length) - i)
                i = j + 1
            ElseIf c = "["c Then
                Dim nome As New StringBuilder()
                Dim j = i + 1
                While j < sql.Length AndAlso Not (sql(j) = "]"c AndAlso (j + 1 >= sql.Length OrElse sql(j + 1) <> "]"c))
                    nome.Append(sql(j))
                    j += If(sql(j) = "]"c, 2, 1)
                End While
                esito.Append("`"c).Append(nome.Replace("`", "``")).Append("`"c)
                i = j + 1
            ElseIf String.Compare(sql, i, "getdate", 0, 7, StringComparison.OrdinalIgnoreCase) = 0 AndAlso
                   (i = 0 OrElse Not parola(sql(i - 1))) AndAlso (i + 7 >= sql.Length OrElse Not parola(sql(i + 7))) Then
                esito.Append("now")
                i += 7
            Else
                esito.Append(c)
                i += 1
            End If
        End While
        Return esito.ToString()
    End Function
End Class
