''' <summary>
''' Stand-in for the timing decoders (a device), for running and testing EvleLix without them.
''' It listens on DecoderTcpPort on every local address, one decoder per connection; its id is the
''' last number of the address that the PC dialled, so 127.0.0.2 and 127.0.0.3 are two decoders.
''' Frames both ways are one message in {Base64}. A command ends in a 4-byte checksum field whose
''' last byte holds the sum of the bytes before the field, halved; a reply's field holds the plain
''' sum as a big-endian Int32. CR LF ends each message. Each decoder keeps its own clock, started
''' off the PC's by the offset in seconds given as the first argument, and stores the passages of
''' TransitoManuale until ResetMemoria. It prints every command it gets.
''' </summary>
Module Decoder

    Friend Const Porta As Integer = 4140
    Friend Const MemoriaProcessore As Integer = 1048576
    Friend Const BytePerPassaggio As Integer = 32
    Friend Const Firmware As String = "EvleLix stand-in 1.0"

    Private OffsetIniziale As TimeSpan = TimeSpan.Zero

    Sub Main(args As String())
        If args.Length > 0 Then
            OffsetIniziale = TimeSpan.FromSeconds(Double.Parse(args(0), Globalization.CultureInfo.InvariantCulture))
        End If
        Dim ascolto As New Net.Sockets.TcpListener(Net.IPAddress.Any, Porta)
        ascolto.Start()
        Console.WriteLine("Decoder stand-in listening on port " & Porta & ", clock offset " & OffsetIniziale.TotalSeconds & " s")
        Do
            Dim client = ascolto.AcceptTcpClient()
            Dim d As New DecoderSimulato(client, OffsetIniziale)
            Dim t As New Threading.Thread(AddressOf d.Servi) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

End Module

Class DecoderSimulato

    Private ReadOnly Client As Net.Sockets.TcpClient
    Private ReadOnly Flusso As Net.Sockets.NetworkStream
    Private ReadOnly Id As Byte
    Private Offset As TimeSpan
    Private Passaggi As Integer = 0
    Private SensibilitaSwitch As Byte = 1
    Private LivelloSensibilita As Byte = 5
    Private Temperatura As Byte = 25
    Private TensioneDecimi As Byte = 120

    Public Sub New(client As Net.Sockets.TcpClient, offset As TimeSpan)
        Me.Client = client
        Flusso = client.GetStream()
        Me.Offset = offset
        Id = DirectCast(client.Client.LocalEndPoint, Net.IPEndPoint).Address.GetAddressBytes().Last()
        Console.WriteLine("Decoder " & Id & ": connected")
    End Sub

    Private Function Orologio() As Date
        Return Now + Offset
    End Function

    Public Sub Servi()
        Dim stato As New Threading.Timer(Sub() InviaStatoLettore(), Nothing, 1000, 1000)
        Dim testo As String = String.Empty
        Dim buffer(4095) As Byte
        Try
            Do
                Dim letti = Flusso.Read(buffer, 0, buffer.Length)
                If letti = 0 Then Exit Do
                testo &= Text.Encoding.ASCII.GetString(buffer, 0, letti)
                Do While testo.Contains("}")
                    Dim frame = testo.Substring(0, testo.IndexOf("}"))
                    testo = testo.Substring(testo.IndexOf("}") + 1)
                    If frame.Contains("{") Then
                        Esegui(Convert.FromBase64String(frame.Substring(frame.IndexOf("{") + 1)))
                    End If
                Loop
            Loop
        Catch ex As Exception
            Console.WriteLine("Decoder " & Id & ": " & ex.Message)
        Finally
            stato.Dispose()
            Client.Close()
            Console.WriteLine("Decoder " & Id & ": disconnected")
        End Try
    End Sub

    ''' <summary>
    ''' Runs one command frame: header 0, code, id; parameters; checksum field; CR LF.
    ''' </summary>
    Private Sub Esegui(cmd As Byte())
        Dim campo = cmd.Length - 6
        Dim somma = cmd.Take(campo).Sum(Function(b) CInt(b))
        Console.WriteLine("Decoder " & Id & ": command 0x" & cmd(1).ToString("X2") & " (" & BitConverter.ToString(cmd) & ")")
        If cmd.Length < 9 OrElse cmd(campo + 3) <> somma \ 2 OrElse cmd(campo) <> 0 OrElse cmd(campo + 1) <> 0 OrElse cmd(campo + 2) <> 0 Then
            Console.WriteLine("Decoder " & Id & ": bad checksum")
            Rispondi(&HFF, {cmd(1), 1, 0})
            Return
        End If
        Dim risposta = CByte(cmd(1) Or &H80)
        Select Case cmd(1)
            Case &H1        'VersioneFirmware: the text ends in NUL, which the checksum leaves out
                Rispondi(risposta, Text.Encoding.ASCII.GetBytes(Firmware & vbNullChar), Firmware.Length)
            Case &H2        'MemoriaDisponibile
                Rispondi(risposta, Int32BE(MemoriaProcessore).Concat(Int32BE(MemoriaProcessore - Passaggi * BytePerPassaggio)).ToArray())
            Case &H3        'ImpostaDataOra: yy MM dd giorno HH mm ss
                Offset = New Date(2000 + cmd(3), cmd(4), cmd(5), cmd(7), cmd(8), cmd(9)) - Now
                Console.WriteLine("Decoder " & Id & ": clock set to " & Orologio().ToString("dd/MM/yyyy HH:mm:ss.fff"))
                Rispondi(risposta, {0})
            Case &H5        'ConsultaDataOra
                Dim n = Orologio()
                Rispondi(risposta, {CByte(n.Year - 2000), CByte(n.Month), CByte(n.Day), CByte(n.DayOfWeek), CByte(n.Hour), CByte(n.Minute), CByte(n.Second)}.Concat(Int32BE(n.Millisecond)).ToArray())
            Case &H6        'ImpostaIdLettore: the reply has no parameter
                Rispondi(risposta, {})
            Case &H7        'AzzeraMillisecondi
                Offset -= TimeSpan.FromMilliseconds(Orologio().Millisecond)
                Console.WriteLine("Decoder " & Id & ": clock set to " & Orologio().ToString("dd/MM/yyyy HH:mm:ss.fff"))
                Rispondi(risposta, {0})
            Case &H8        'ResetMemoria
                Passaggi = 0
                Rispondi(risposta, {0})
            Case &H9        'NumeroTransitiMemorizzati: count, first and last progressive
                Rispondi(risposta, Int16BE(Passaggi).Concat(Int32BE(Math.Min(1, Passaggi))).Concat(Int32BE(Passaggi)).ToArray())
            Case &H34       'TransitoManuale
                Passaggi += 1
                Rispondi(risposta, {0})
            Case &H35       'RegolazioneSensibilita
                SensibilitaSwitch = cmd(3)
                LivelloSensibilita = cmd(4)
                Rispondi(risposta, {0})
            Case &H36       'ConsultaImpostazioneSensibilita
                Rispondi(risposta, {SensibilitaSwitch, LivelloSensibilita})
            Case Else
                Rispondi(risposta, {0})
        End Select
    End Sub

    ''' <summary>
    ''' Every second: clock, RTCC present, temperature and voltage in tenths.
    ''' </summary>
    Private Sub InviaStatoLettore()
        Dim n = Orologio()
        Try
            Rispondi(&H51, {CByte(n.Year - 2000), CByte(n.Month), CByte(n.Day), CByte(n.Hour), CByte(n.Minute), CByte(n.Second)}.Concat(Int32BE(n.Millisecond)).Concat({1, Temperatura, TensioneDecimi, 0, 0, 0, 0, 0}).ToArray())
        Catch ex As Exception
            Client.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sends 0, code, id, the parameters, the checksum of the header and the first lunghezzaSomma
    ''' parameter bytes (all of them by default), CR LF.
    ''' </summary>
    Private Sub Rispondi(codice As Byte, parametri As Byte(), Optional lunghezzaSomma As Integer = -1)
        If lunghezzaSomma < 0 Then lunghezzaSomma = parametri.Length
        Dim intestazione As Byte() = {0, codice, Id}
        Dim somma = intestazione.Concat(parametri.Take(lunghezzaSomma)).Sum(Function(b) CInt(b))
        Dim messaggio = intestazione.Concat(parametri).Concat(Int32BE(somma)).Concat({13, 10}).ToArray()
        Dim frame = Text.Encoding.ASCII.GetBytes("{" & Convert.ToBase64String(messaggio) & "}")
        SyncLock Flusso
            Flusso.Write(frame, 0, frame.Length)
        End SyncLock
    End Sub

    Private Shared Function Int32BE(v As Integer) As Byte()
        Return BitConverter.GetBytes(v).Reverse().ToArray()
    End Function

    Private Shared Function Int16BE(v As Integer) As Byte()
        Return BitConverter.GetBytes(CShort(v)).Reverse().ToArray()
    End Function

End Class
