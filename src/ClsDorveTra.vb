''' <summary>
''' Drives a timing decoder over a serial port or a TCP connection, sending fixed-layout binary
''' commands and turning its binary replies into events. An open method creates the port or socket,
''' starts a background reader thread on StartThread, and waits until a reply has supplied
''' IdLettore. The reader thread feeds raw text to Gestione, which reads the message type from the
''' second byte and picks a fixed length from it. ControlloBuffer cuts that many characters off the
''' buffer, and AnalizzaBuffer passes them to a DataConversion function that splits the fields,
''' checks the checksum and raises an event. Commands are built as byte arrays ending in CR LF, with
''' ChecksumInput filling the checksum; where a method has a TCP branch, it sends the array as
''' Base64 between braces, and incoming TCP data is unwrapped the same way. The caller's thread and
''' the reader thread share sp, tc and IdLettore, and every event is raised on the reader thread.
''' </summary>
Public Class ClsDorveTra

    ''' <summary>
    ''' The reader thread, running StartThread. The open methods start a new one only when this is
    ''' Nothing or no longer alive, and the close methods abort it and set it to Nothing.
    ''' </summary>
    Private t As Threading.Thread = Nothing
    ''' <summary>
    ''' Serial link. Reading and writing test sp before tc, so while sp is set the serial port is
    ''' used and tc is ignored. It stays Nothing on a TCP instance, so the serial-only command
    ''' methods end in their Catch there and return False.
    ''' </summary>
    Private sp As IO.Ports.SerialPort = Nothing
    ''' <summary>
    ''' TCP link, used by the reader loop and the write methods only while sp is Nothing.
    ''' </summary>
    Private tc As Net.Sockets.TcpClient = Nothing
    ''' <summary>
    ''' How long, in milliseconds, the open methods wait for the decoder's id.
    ''' </summary>
    Const AttesaIdLettore As Integer = 5000

#Region " Proprietà "
    ''' <summary>
    ''' Instance name, set by every constructor. DataConversionRispostaConsultaDataOra converts it
    ''' with CInt to get its key into dictSyncDateTime, so that path needs numeric text.
    ''' </summary>
    Property Name As String = String.Empty
    ''' <summary>
    ''' Decoder id this instance talks to; 0 means none is known yet. The first StatoLettore or
    ''' RispostaConsultaDataOra frame carrying a non-zero id sets it, ImpostaIdLettore overwrites
    ''' it, and the Sync_ functions send it in place of an id argument.
    ''' </summary>
    Property IdLettore As Byte = 0

    ''' <summary>
    ''' Serial settings are kept as text and converted implicitly when OpenSerialPort calls the
    ''' SerialPort constructor; text that does not convert throws there, and the open returns False.
    ''' </summary>
    Property NomePorta As String = String.Empty
    Property BitPerSecondo As String = String.Empty
    Property BitDiDati As String = String.Empty
    Property BitDiStop As String = String.Empty
    Property Parita As String = String.Empty
    ''' <summary>
    ''' Host for OpenTcpClient. The address constructor passes it through FixIndirizzoIpForDummies;
    ''' setting the property directly does not.
    ''' </summary>
    Property IndirizzoIp As String = String.Empty
    ''' <summary>
    ''' TCP port for OpenTcpClient; it stays 0 until the address constructor or a caller sets it.
    ''' </summary>
    Property PortaTcp As Integer = 0

#End Region

#Region " Eventi "
    ''' <summary>
    ''' TCP framing: in both directions, each frame is the Base64 text of one message between these
    ''' braces.
    ''' </summary>
    Const GraffaAperta As String = "{"
    Const GraffaChiusa As String = "}"

    ''' <summary>
    ''' Message codes carried in the second byte of every frame. Each reply code listed is its
    ''' command code plus &amp;H80; for example, ConsultaDataOra is &amp;H05 and
    ''' RispostaConsultaDataOra is &amp;H85. Gestione switches on this byte to pick the length of an
    ''' incoming message.
    ''' </summary>
    Enum eProtocollo As Byte

        ''' <summary>
        ''' DA TCP/USB a TDC
        ''' </summary>
        VersioneFirmware = &H1

        MemoriaDisponibile = &H2

        ImpostaDataOra = &H3

        SetupBeep = &H4

        ConsultaDataOra = &H5

        ImpostaIdLettore = &H6

        AzzeraMillisecondi = &H7

        ResetMemoria = &H8

        NumeroTransitiMemorizzati = &H9

        RimandaPassaggi = &HA

        InvioAutomaticoPassaggi = &HB

        SospensioneInvioAutomaticoPassaggi = &HC

        NumeroRindondanzeMinime = &HD

        TempoMinimoRilascioTransito = &HE

        LarghezzaAntenna = &HF

        StartCronometraggio = &H10

        StopCronometraggio = &H11

        ParametriFotocellula = &H12

        ModalitaRappresentazioneTempo = &H13

        CommitmentCache = &H32

        Autostart = &H33

        TransitoManuale = &H34

        RegolazioneSensibilita = &H35

        ConsultaImpostazioneSensibilità = &H36

        ResetUnitaGPS = &H37


        ''' <summary>
        ''' DA TDC a TCP/USB
        ''' </summary>
        Transito = &H50

        StatoLettore = &H51

        CadutaTensione = &H52

        TrasponderFermoAntenna = &H53

        RichiamoTransito = &H5A

        TipoProtocollo = &H63


        ''' <summary>
        ''' Risposte (*)
        ''' </summary>
        RispostaVersioneFirmware = &H81

        RispostaMemoriaDisponibile = &H82

        RispostaImpostaDataOra = &H83

        RispostaSetupBeep = &H84

        RispostaConsultaDataOra = &H85

        RispostaImpostaIdLettore = &H86

        RispostaAzzeraMillisecondi = &H87

        RispostaResetMemoria = &H88

        RispostaNumeroTransitiMemorizzati = &H89

        RispostaRimandaPassaggi = &H8A

        RispostaInvioAutomaticoPassaggi = &H8B

        RispostaSospensioneInvioAutomaticoPassaggi = &H8C

        RispostaNumeroRindondanzeMinime = &H8D

        RispostaTempoMinimoRilascioTransito = &H8E

        RispostaStartCronometraggio = &H90

        RispostaStopCronometraggio = &H91

        RispostaParametriFotocellula = &H92

        RispostaModalitaRappresentazioneTempo = &H93

        RispostaCommitmentCache = &HB2

        RispostaAutostart = &HB3

        RispostaTransitoManuale = &HB4

        RispostaRegolazioneSensibilita = &HB5

        RispostaConsultaImpostazioneSensibilita = &HB6

        RispostaResetUnitaGPS = &HB7

        RispostaTipoProtocollo = &HE3


        ''' <summary>
        ''' Gestione reads 12 characters for this code, and DataConversionErrore splits bytes 3 to 5
        ''' into MessaggioOrigine, TipoErrore and Parametro before checking the checksum.
        ''' </summary>
        Errore = &HFF
    End Enum

    ''' <summary>
    ''' Raised at the end of every Gestione call, whether or not a message was parsed, and always on
    ''' the reader thread.
    ''' </summary>
    Event RxData(sender As Object)

    ''' <summary>
    ''' Raised only after a 27-character StatoLettore frame passes its checksum, carrying the parsed
    ''' fields.
    ''' </summary>
    Event StatoLettore(sender As Object, s As structStatoLettore)
    ''' <summary>
    ''' Raised only after a 32-character Transito frame passes its checksum.
    ''' </summary>
    Event Transito(sender As Object, s As structTransito)

    ''' <summary>
    ''' These four reply events fire only after the reply's checksum matches; before raising
    ''' RispostaConsultaDataOra, its parser also updates the sync entry when one exists.
    ''' </summary>
    Event RispostaAzzeraMillisecondi(sender As Object)
    Event RispostaResetMemoria(sender As Object)
    Event RispostaConsultaDataOra(sender As Object, s As structRispostaConsultaDataOra)
    Event RispostaImpostaDataOra(sender As Object)

#End Region

#Region " Costrutture Classe "

    ''' <summary>
    ''' Bare instance with no link settings, so the properties must be filled in before an open
    ''' method can succeed.
    ''' </summary>
    Public Sub New(NomeIstanza As String)
        _Name = NomeIstanza
    End Sub

    ''' <summary>
    ''' Serial instance. The settings are stored as text and are only converted when OpenSerialPort
    ''' runs.
    ''' </summary>
    Public Sub New(NomeIstanza As String, NomePorta As String, BitPerSecondo As String, BitDiDati As String, BitDiStop As String, Parita As String)
        _Name = NomeIstanza
        _NomePorta = NomePorta
        _BitPerSecondo = BitPerSecondo
        _BitDiDati = BitDiDati
        _BitDiStop = BitDiStop
        _Parita = Parita
    End Sub

    ''' <summary>
    ''' TCP instance. The address is normalised here before it is stored.
    ''' </summary>
    Public Sub New(NomeIstanza As String, IndirizzoIp As String, PortaTcp As Integer)
        _Name = NomeIstanza
        _IndirizzoIp = FixIndirizzoIpForDummies(IndirizzoIp)
        _PortaTcp = PortaTcp
    End Sub


    ''' <summary>
    ''' Rewrites a dotted address of exactly four numeric parts through CInt, which drops leading
    ''' zeros, so a part such as "010" becomes "10". Anything else is returned unchanged, including
    ''' a host name or a string with an empty part between dots (IsNumeric rejects the empty part).
    ''' </summary>
    Private Function FixIndirizzoIpForDummies(IndirizzoIp As String) As String
        Dim ar = IndirizzoIp.Split(".")
        If (Not ar Is Nothing) AndAlso ar.Length = 4 AndAlso ar.All(Function(x) IsNumeric(x)) Then
            Return CInt(ar(0)) & "." & CInt(ar(1)) & "." & CInt(ar(2)) & "." & CInt(ar(3))
        Else
            'non CONSENTO TCP SOFISTICATI!
            Return IndirizzoIp
        End If
    End Function

#End Region

#Region " Open/Close "

    ''' <summary>
    ''' Opens the serial link. It returns True only when the port opened, the reader thread started
    ''' and the decoder gave a non-zero id within AttesaIdLettore. Any exception, such as a setting
    ''' that does not convert or a port that cannot be opened, returns False.
    ''' </summary>
    Public Function OpenSerialPort() As Boolean
        Try
            ' The port reads and writes with code page 28591, which maps each byte 0 to 255 to the
            ' character with the same code. ReadExisting therefore gives one character per byte,
            ' and AscW in AnalizzaBuffer recovers each byte.
            sp = New IO.Ports.SerialPort(NomePorta, BitPerSecondo, Parita, BitDiDati, BitDiStop) With {
                .Handshake = IO.Ports.Handshake.None,
                .Encoding = System.Text.Encoding.GetEncoding(28591)
            }

            sp.Open()

            If sp.IsOpen Then
                ' When a thread from an earlier open is still alive, no new one starts and the
                ' method ends at the final Return False, with the new port still held in sp.
                If (t Is Nothing) OrElse (Not t.IsAlive) Then
                    t = New Threading.Thread(AddressOf StartThread)

                    t.IsBackground = True

                    t.Start()

                    ' As on TCP, reader 1 is asked for the clock, so a decoder that sends nothing
                    ' unprompted answers too.
                    If ConsultaDataOra(1) Then
                        'ok
                    End If

                    ' The call returns when IdLettore becomes non-zero, on the first StatoLettore
                    ' or RispostaConsultaDataOra read by the reader thread. Without an id within
                    ' AttesaIdLettore the port is closed and the open fails. The close methods
                    ' never reset IdLettore, so a later open does not wait.
                    Dim Limite As Date = Now.AddMilliseconds(AttesaIdLettore)
                    Do Until IdLettore <> 0 OrElse Now > Limite
                        ' The pause gives the reader thread time to parse; the loop ends at most
                        ' one 25 ms step after the deadline.
                        Threading.Thread.Sleep(25)
                    Loop

                    If IdLettore = 0 Then
                        CloseSerialPort()
                        Return False
                    End If

                    Return True
                End If
            End If

            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the TCP link. If the host does not answer a ping within 3000 ms, no connection is made
    ''' and the method returns False. After connecting, it drains the socket with FlushManuale,
    ''' starts the reader thread and waits up to AttesaIdLettore for a non-zero IdLettore.
    ''' </summary>
    Public Function OpenTcpClient() As Boolean
        Try
            If My.Computer.Network.Ping(IndirizzoIp, 3000) Then

                ' The TcpClient constructor connects synchronously; a refused or failed connection
                ' throws, and the Catch returns False.
                tc = New Net.Sockets.TcpClient(IndirizzoIp, PortaTcp)

                If tc.Connected Then
                    ' As on the serial side, a live earlier thread means no new one starts, and
                    ' the method returns False with tc left connected.
                    If (t Is Nothing) OrElse (Not t.IsAlive) Then
                        t = New Threading.Thread(AddressOf StartThread)

                        ' FlushManuale runs before the thread starts, so the bytes it reads and
                        ' discards never reach Gestione and cannot set IdLettore. Only data read
                        ' after the thread starts, such as the answer to FlushManuale's second
                        ' clock query, can set it.
                        FlushManuale()

                        t.IsBackground = True

                        t.Start()

                        ' As on the serial port, without an id within AttesaIdLettore the
                        ' connection is closed and the open fails.
                        Dim Limite As Date = Now.AddMilliseconds(AttesaIdLettore)
                        Do Until IdLettore <> 0 OrElse Now > Limite
                            Threading.Thread.Sleep(25)
                        Loop

                        If IdLettore = 0 Then
                            CloseTcpClient()
                            Return False
                        End If

                        Return True
                    End If
                End If

            End If

            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends a clock query to reader 1 and then makes ten passes with a 100 ms pause between them,
    ''' about one second, reading and discarding whatever has arrived. It then sends the clock query
    ''' again, so anything already on the socket is consumed before the reader thread exists and a
    ''' fresh reply is requested for that thread to parse.
    ''' </summary>
    Private Sub FlushManuale()
        If ConsultaDataOra(1) Then
            'ok
        End If


        For Idx As Integer = 0 To 9

            Dim NetStrm As Net.Sockets.NetworkStream = tc.GetStream

            If Not NetStrm Is Nothing AndAlso NetStrm.DataAvailable Then

                If NetStrm.CanRead Then

                    '38*2+1 = 77>75 ovvero il precedente buffer tcp connect non gestiva la lettura
                    Dim Buffer(tc.ReceiveBufferSize) As Byte

                    ' The array has ReceiveBufferSize + 1 elements because VB dimensions by upper
                    ' bound. Read fills what is available, and the bytes are simply dropped.
                    NetStrm.Read(Buffer, 0, Buffer.Length)

                End If
            End If

            ' The pause lets more bytes arrive before the next pass.
            Threading.Thread.Sleep(100)

        Next


        ' The reply to this second query arrives after the open method starts the reader thread,
        ' so the thread parses it and can take IdLettore from it.
        If ConsultaDataOra(1) Then
            'ok
        End If


    End Sub

    ''' <summary>
    ''' Reader loop run on the background thread. Each cycle stamps DataOraInizioCiclo, reads what
    ''' the active link holds and passes it to Gestione. Serial text is parsed one message per
    ''' cycle, with the rest kept in BufferPerEventi, while TCP text is first split into
    ''' brace-delimited Base64 frames. Nothing here sets exithread, so the loop runs until a close
    ''' method aborts the thread or the process ends.
    ''' </summary>
    Private Sub StartThread()
        Dim exithread As Boolean = False
        ' Holds text that has arrived but not yet been parsed, carried from one cycle to the next;
        ' Gestione trims messages off its front through ByRef.
        Dim BufferPerEventi As String = String.Empty

        Do Until exithread

            ' Stamped before reading, so a clock reply parsed in this cycle is paired with a PC
            ' time taken just before its bytes were read.
            DataOraInizioCiclo = Now

            ' A frame that is not Base64, or a stream or port that fails, ends this cycle and drops
            ' what is buffered; the next cycle reads again.
            Try

                '******** SERIAL PORT ********
                '*****************************
                If Not sp Is Nothing Then

                    ' ReadExisting returns at once with whatever the driver holds, which may be
                    ' empty or part of a message; appending keeps a partial message until the rest
                    ' arrives.
                    BufferPerEventi &= sp.ReadExisting

                    ' Gestione takes at most one message per call, so a backlog of several
                    ' messages drains at one message per cycle.
                    If Not BufferPerEventi Is Nothing AndAlso BufferPerEventi.Trim.Length > 0 Then
                        Gestione(BufferPerEventi)
                    End If

                    '******** TCP CLIENT ********
                    '****************************
                ElseIf Not tc Is Nothing Then

                    ' GetStream throws when the client is no longer connected; the Catch below
                    ' then clears the buffer, and the loop carries on.
                    Dim NetStrm As Net.Sockets.NetworkStream = tc.GetStream

                    ' Checking DataAvailable keeps the loop from blocking in Read when nothing has
                    ' arrived.
                    If Not NetStrm Is Nothing AndAlso NetStrm.DataAvailable Then

                        If NetStrm.CanRead Then

                            '38*2+1 = 77>75 ovvero il precedente buffer tcp connect non gestiva la lettura
                            Dim Buffer(tc.SendBufferSize) As Byte

                            ' The byte count from Read is not used; unfilled elements stay zero
                            ' and are stripped as NUL characters when the text is built.
                            NetStrm.Read(Buffer, 0, Buffer.Length)

                            Dim FoundGraffaChiusa As Boolean = False

                            ' ASCII is enough here because a frame holds only Base64 text and
                            ' braces. Removing NULs drops the zero padding that Read did not fill.
                            BufferPerEventi &= Text.Encoding.ASCII.GetString(Buffer).Replace(vbNullChar, "")

                            ' Peels complete frames off the front of the buffer. With "{A}{B" in
                            ' the buffer, the first pass decodes A and leaves "{B"; the second
                            ' pass finds no closing brace and stops, so "{B" waits for the next
                            ' read. Text with no opening brace is discarded whole.
                            Do Until (BufferPerEventi.Trim.Length = 0) Or FoundGraffaChiusa

                                If BufferPerEventi.Contains(GraffaAperta) Then

                                    If BufferPerEventi.Contains(GraffaChiusa) Then
                                        ' Takes everything up to and including the first closing
                                        ' brace and strips all braces. Any characters before the
                                        ' opening brace stay in the text and make the Base64
                                        ' decode throw.
                                        Dim BufferTcpIp As String = BufferPerEventi.Substring(0, BufferPerEventi.IndexOf(GraffaChiusa) + 1).Replace(GraffaAperta, "").Replace(GraffaChiusa, "")

                                        Dim SerialBuffer() As Byte = Convert.FromBase64String(BufferTcpIp)

                                        ' Decoding with code page 28591 turns each payload byte
                                        ' into one character, the same form the serial path
                                        ' delivers to Gestione.
                                        Dim FromBase64ToCharBuffer As String = Text.Encoding.GetEncoding(28591).GetString(SerialBuffer)

                                        If Not FromBase64ToCharBuffer Is Nothing AndAlso FromBase64ToCharBuffer.Trim.Length > 0 Then
                                            ' FromBase64ToCharBuffer is a local, so whatever
                                            ' Gestione leaves in it after taking one message is
                                            ' not carried over; each frame yields at most one
                                            ' parsed message.
                                            Gestione(FromBase64ToCharBuffer)
                                        End If

                                        ' An empty or blank frame is dropped too, so the loop moves on.
                                        BufferPerEventi = BufferPerEventi.Substring(BufferPerEventi.IndexOf(GraffaChiusa) + 1)
                                    Else
                                        FoundGraffaChiusa = True
                                    End If
                                Else
                                    BufferPerEventi = String.Empty
                                End If
                            Loop

                        End If
                    End If
                End If

            Catch ex As Exception
                BufferPerEventi = String.Empty
            End Try

            ' The 25 ms pause is skipped while dictSyncDateTime is set. The loop then repeats
            ' without a pause, keeping DataOraInizioCiclo close to the moment data is read.
            If dictSyncDateTime Is Nothing Then
                Threading.Thread.Sleep(25)
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Parses at most one message from the front of Buffer and removes it through ByRef. A message
    ''' starts with a NUL and carries its type in the second character, and the type fixes how many
    ''' characters are taken. The exception is RispostaVersioneFirmware, whose text part has no
    ''' fixed length and ends at CR LF.
    ''' </summary>
    Private Sub Gestione(ByRef Buffer As String)
        Dim TipoMessaggio As Int16 = 0

        If Buffer.Trim.Length > 0 Then

            ' A lone NUL is the start of a message whose type byte has not arrived yet, so it waits
            ' for the next call. Otherwise the second character would be read from a
            ' one-character string, Mid would give "", and AscW("") throws.
            If (Buffer.Trim.Length = 1) AndAlso (Buffer.Trim = vbNullChar) Then
                Exit Sub
            End If

            ' Text whose first character is not NUL gets type 999, which matches no case, so Case
            ' Else clears Buffer and parsing restarts with whatever arrives next.
            If AscW(Mid(Buffer, 1, 1)) = 0 Then
                TipoMessaggio = AscW(Mid(Buffer, 2, 1))
            Else
                TipoMessaggio = 999
            End If

            Dim StrMessaggio As String

            ' Each length is the parser's highest byte index plus one: 32 for Transito (indexes 0
            ' to 31) and 10 for the generic replies (0 to 9). While fewer characters are present,
            ' ControlloBuffer returns an empty string and leaves Buffer intact, so the message is
            ' parsed on a later call once it is complete.
            Select Case TipoMessaggio
                Case eProtocollo.Transito
                    AnalizzaBuffer(ControlloBuffer(Buffer, 32), TipoMessaggio)
                Case eProtocollo.StatoLettore
                    AnalizzaBuffer(ControlloBuffer(Buffer, 27), TipoMessaggio)
                Case eProtocollo.TrasponderFermoAntenna
                    AnalizzaBuffer(ControlloBuffer(Buffer, 13), TipoMessaggio)
                Case eProtocollo.RispostaVersioneFirmware
                    ' Takes the text up to and including the first CR LF. If no CR LF has arrived
                    ' yet, IndexOf gives -1, so the substring is one character long and cannot end
                    ' with CR LF; Buffer is then left alone until more data comes.
                    StrMessaggio = Buffer.Substring(0, Buffer.IndexOf(vbCrLf) + 2)


                    If StrMessaggio.EndsWith(vbCrLf) Then
                        ' StrMessaggio is a local passed ByRef, so the parser consuming it does
                        ' not touch Buffer; Buffer is trimmed separately below.
                        If DataConversionRispostaVersioneFirmware(StrMessaggio, 10) Then
                            'ok
                        End If

                        ' The reply is taken off the buffer whatever its checksum, so a bad one
                        ' cannot block the messages behind it.
                        Buffer = Buffer.Substring(Buffer.IndexOf(vbCrLf) + 2)

                    End If

                Case eProtocollo.RispostaMemoriaDisponibile
                    AnalizzaBuffer(ControlloBuffer(Buffer, 17), TipoMessaggio)
                Case eProtocollo.RispostaImpostaDataOra
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaSetupBeep
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaConsultaDataOra
                    AnalizzaBuffer(ControlloBuffer(Buffer, 20), TipoMessaggio)
                Case eProtocollo.RispostaImpostaIdLettore
                    AnalizzaBuffer(ControlloBuffer(Buffer, 9), TipoMessaggio)
                Case eProtocollo.RispostaAzzeraMillisecondi
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaResetMemoria
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaNumeroTransitiMemorizzati
                    AnalizzaBuffer(ControlloBuffer(Buffer, 19), TipoMessaggio)
                Case eProtocollo.RispostaRimandaPassaggi
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaInvioAutomaticoPassaggi
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaSospensioneInvioAutomaticoPassaggi
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaNumeroRindondanzeMinime
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaTempoMinimoRilascioTransito
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaStartCronometraggio
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaStopCronometraggio
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaParametriFotocellula
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaModalitaRappresentazioneTempo
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaCommitmentCache
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaAutostart
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaTransitoManuale
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaRegolazioneSensibilita
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.RispostaConsultaImpostazioneSensibilita
                    AnalizzaBuffer(ControlloBuffer(Buffer, 11), TipoMessaggio)
                Case eProtocollo.RispostaTipoProtocollo
                    AnalizzaBuffer(ControlloBuffer(Buffer, 10), TipoMessaggio)
                Case eProtocollo.Errore
                    AnalizzaBuffer(ControlloBuffer(Buffer, 12), TipoMessaggio)
                ' An unknown type, including the decoder codes that have no parser, clears the
                ' whole buffer, along with any messages queued behind it.
                Case Else
                    Buffer = String.Empty
            End Select

        End If

        RaiseEvent RxData(Me)

    End Sub

    ''' <summary>
    ''' This takes the first Lunghezza characters off Buffer, also when they do not end in CR LF, so
    ''' a corrupted message cannot block those behind it. A shorter Buffer returns "", which
    ''' AnalizzaBuffer treats as nothing to parse.
    ''' </summary>
    Private Function ControlloBuffer(ByRef Buffer As String, Lunghezza As Integer) As String
        Dim exstr As String = String.Empty

        If Buffer.Length >= Lunghezza Then
            ' Copies the slice one character at a time; the result equals the first Lunghezza
            ' characters of Buffer.
            For x As Integer = 0 To Lunghezza - 1
                exstr &= Buffer.Substring(x, 1)
            Next

            ' Both branches drop the slice from Buffer, and both end up returning it, so a slice
            ' without CR LF still reaches AnalizzaBuffer and only its checksum can reject it.
            If exstr.EndsWith(vbCrLf) Then
                Buffer = Buffer.Substring(Lunghezza)
                Return exstr
            Else
                Buffer = Buffer.Substring(Lunghezza)
            End If
        End If

        Return exstr
    End Function

    ''' <summary>
    ''' Turns the sliced text back into bytes and calls the DataConversion function for
    ''' TipoMessaggio. It returns True only when that function accepts the checksum. An empty
    ''' Messaggio, a type with no case here (RispostaVersioneFirmware is handled in Gestione) or any
    ''' exception gives False. Gestione ignores the result.
    ''' </summary>
    Private Function AnalizzaBuffer(Messaggio As String, TipoMessaggio As Byte) As Boolean
        Try

            If Messaggio.Length > 0 Then

                Dim BufferArray(Messaggio.Length - 1) As Byte

                For idx As Integer = 0 To Messaggio.Length - 1
                    ' Each character holds one byte because both links decode with code page
                    ' 28591. A character above 255 would not fit in a Byte, and the conversion
                    ' would end in the Catch.
                    BufferArray(idx) = AscW(Messaggio.Substring(idx, 1))
                Next

                Select Case TipoMessaggio
                    Case eProtocollo.Transito
                        If DataConversionTransito(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.StatoLettore
                        If DataConversionStatoLettore(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.TrasponderFermoAntenna
                        If DataConversionTrasponderFermoAntenna(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaMemoriaDisponibile
                        If DataConversionRispostaMemoriaDisponibile(BufferArray) Then
                            Return True
                        End If
                    ' Of the replies checked with DataConversionGeneric, only ImpostaDataOra,
                    ' AzzeraMillisecondi and ResetMemoria raise an event, each after its checksum
                    ' passes; the others only report True or False.
                    Case eProtocollo.RispostaImpostaDataOra
                        If DataConversionGeneric(BufferArray) Then

                            RaiseEvent RispostaImpostaDataOra(Me)

                            Return True
                        End If
                    Case eProtocollo.RispostaSetupBeep
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaConsultaDataOra
                        If DataConversionRispostaConsultaDataOra(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaImpostaIdLettore
                        If DataConversionRispostaImpostaIdLettore(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaAzzeraMillisecondi
                        If DataConversionGeneric(BufferArray) Then

                            RaiseEvent RispostaAzzeraMillisecondi(Me)

                            Return True
                        End If
                    Case eProtocollo.RispostaResetMemoria
                        If DataConversionGeneric(BufferArray) Then

                            RaiseEvent RispostaResetMemoria(Me)

                            Return True
                        End If
                    Case eProtocollo.RispostaNumeroTransitiMemorizzati
                        If DataConversionRispostaNumeroTransitiMemorizzati(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaRimandaPassaggi
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaInvioAutomaticoPassaggi
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaSospensioneInvioAutomaticoPassaggi
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaNumeroRindondanzeMinime
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaTempoMinimoRilascioTransito
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaStartCronometraggio
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaStopCronometraggio
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaParametriFotocellula
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaModalitaRappresentazioneTempo
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaCommitmentCache
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaAutostart
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaTransitoManuale
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaRegolazioneSensibilita
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaConsultaImpostazioneSensibilita
                        If DataConversionRispostaConsultaImpostazioneSensibilita(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.RispostaTipoProtocollo
                        If DataConversionGeneric(BufferArray) Then
                            Return True
                        End If
                    Case eProtocollo.Errore
                        If DataConversionErrore(BufferArray) Then
                            Return True
                        End If
                End Select

            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The reader thread writes this every cycle: the PC time used for clock sync.
    ''' </summary>
    Private DataOraInizioCiclo As Date = Now

    ''' <summary>
    ''' Parses the 10-byte reply shared by most commands: start byte, code and id, one parameter
    ''' byte at index 3, a big-endian checksum at 4 to 7, and the end marker at 8 and 9. The
    ''' checksum must equal the plain sum of bytes 0 to 3.
    ''' </summary>
    Private Function DataConversionGeneric(bytes() As Byte) As Boolean
        Try
            Dim ret As New structGeneric
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            ret.Param1 = bytes(3)

            ' The bytes are reversed because BitConverter reads in host order, which is
            ' little-endian on the usual .NET platforms. Reversing makes it read the field most
            ' significant byte first, so 00 00 01 02 gives 258.
            strByte = {bytes(7), bytes(6), bytes(5), bytes(4)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(9), bytes(8)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            ' The received checksum is compared with the sum itself, not halved as in outgoing
            ' commands. For example, a RispostaSetupBeep from reader 1 with parameter 0 must carry
            ' 0 + 132 + 1 + 0 = 133.
            If ChecksumOutput(bytes, 4, ret.CHKSUM) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses a 32-byte Transito. Two 3-byte fields become six-digit text, and bytes 9 to 12 and 13
    ''' to 16 are read as big-endian Int32 values. The checksum at 26 to 29 is the sum of bytes 0 to
    ''' 25, followed by the end marker at 30 and 31. On any failure the function returns False and
    ''' raises no event.
    ''' </summary>
    Private Function DataConversionTransito(bytes() As Byte) As Boolean
        Try
            Dim ret As New structTransito
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            ' Each byte becomes at least two decimal digits, padded with a leading zero, so bytes
            ' 7, 12 and 3 give "071203".
            ret.Param1 = bytes(3).ToString("00") & bytes(4).ToString("00") & bytes(5).ToString("00")
            ret.Param2 = bytes(6).ToString("00") & bytes(7).ToString("00") & bytes(8).ToString("00")

            strByte = {bytes(12), bytes(11), bytes(10), bytes(9)}
            ret.Param3 = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(16), bytes(15), bytes(14), bytes(13)}
            ret.Param4 = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(20), bytes(19), bytes(18), bytes(17)}
            ret.Param5 = BitConverter.ToInt16(strByte, 0)

            strByte = {bytes(22), bytes(21)}
            ret.Param6 = BitConverter.ToInt16(strByte, 0)

            ret.Param7 = bytes(23)

            strByte = {bytes(25), bytes(24)}
            ret.Param8 = BitConverter.ToInt16(strByte, 0)

            strByte = {bytes(29), bytes(28), bytes(27), bytes(26)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(31), bytes(30)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 26, ret.CHKSUM) Then
                RaiseEvent Transito(Me, ret)

                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses a 27-byte StatoLettore: two 3-byte fields turned into digit text as in
    ''' DataConversionTransito, a big-endian Int32 at 9 to 12 and eight single-byte fields at 13 to
    ''' 20. Then come the checksum at 21 to 24, summing bytes 0 to 20, and the end marker at 25 and
    ''' 26.
    ''' </summary>
    Private Function DataConversionStatoLettore(bytes() As Byte) As Boolean
        Try
            Dim ret As New structStatoLettore
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            ' IdLettore is set before the checksum is checked, so a frame that later fails the
            ' checksum can still supply the id the open methods wait for. Only the first non-zero
            ' id is kept. A decoder that reports id 0 lets that wait run out.
            If IdLettore = 0 Then
                IdLettore = ret.ID
            End If

            ret.Param1 = bytes(3).ToString("00") & bytes(4).ToString("00") & bytes(5).ToString("00")
            ret.Param2 = bytes(6).ToString("00") & bytes(7).ToString("00") & bytes(8).ToString("00")

            strByte = {bytes(12), bytes(11), bytes(10), bytes(9)}
            ret.Param3 = BitConverter.ToInt32(strByte, 0)

            ret.Param4 = bytes(13)
            ret.Param5 = bytes(14)
            ret.Param6 = bytes(15)
            ret.Param7 = bytes(16)
            ret.Param8 = bytes(17)
            ret.Param9 = bytes(18)
            ret.Param10 = bytes(19)
            ret.Param11 = bytes(20)

            strByte = {bytes(24), bytes(23), bytes(22), bytes(21)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(26), bytes(25)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 21, ret.CHKSUM) Then
                RaiseEvent StatoLettore(Me, ret)

                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses a 13-byte frame: a big-endian Int32 at 3 to 6, the checksum at 7 to 10 over bytes 0
    ''' to 6, and the end marker. No event is raised; the result only says whether the checksum
    ''' matched.
    ''' </summary>
    Private Function DataConversionTrasponderFermoAntenna(bytes() As Byte) As Boolean
        Try
            Dim ret As New structGeneric
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            strByte = {bytes(6), bytes(5), bytes(4), bytes(3)}
            ret.Param1 = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(10), bytes(9), bytes(8), bytes(7)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(12), bytes(11)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 7, ret.CHKSUM) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the firmware reply, whose text field has no fixed length. Bytes 0 to 2 are taken one
    ''' character each, and the text up to the next NUL becomes Param1, with that NUL skipped. Six
    ''' more characters then fill BufferArray 4 to 9 with the big-endian checksum and the end
    ''' marker. The checksum must equal the sum of bytes 0 to 2 plus the character codes of Param1.
    ''' </summary>
    Private Function DataConversionRispostaVersioneFirmware(ByRef Messaggio As String, LunghezzaMessaggio As Byte) As Boolean
        Try

            Dim BufferArray(LunghezzaMessaggio - 1) As Byte
            Dim Param1 As String = ""

            'preparato affinchè Messaggio conservi lo stesso tipo di dato del cast primitivo
            Dim ret As New structGeneric
            Dim strByte() As Byte = Nothing

            For x As Integer = 0 To LunghezzaMessaggio - 1
                Select Case x
                    Case 3

                        ' By this point the leading NUL has been consumed, so the first NUL left
                        ' is the one after the text. If there is none, IndexOf gives -1, Substring
                        ' throws and the result is False.
                        Param1 = Messaggio.Substring(0, Messaggio.IndexOf(vbNullChar))

                        Messaggio = Messaggio.Substring(Messaggio.IndexOf(vbNullChar) + 1)

                        Continue For

                    Case Else
                        ' Each other pass takes one character off the front; running out of
                        ' characters throws and gives False. BufferArray(3) stays 0 because the
                        ' text is kept in Param1.
                        BufferArray(x) = AscW(Messaggio.Substring(0, 1))

                        Messaggio = Messaggio.Substring(1)
                End Select
            Next

            'vedi memoria disponibile
            ret.SM = BufferArray(0)
            ret.Comando = BufferArray(1)
            ret.ID = BufferArray(2)

            ret.Param1 = Param1

            strByte = {BufferArray(7), BufferArray(6), BufferArray(5), BufferArray(4)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {BufferArray(9), BufferArray(8)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            Dim Checksum As Integer = 0

            Checksum += BufferArray(0)

            Checksum += BufferArray(1)

            Checksum += BufferArray(2)

            For idx As Integer = 0 To Param1.Length - 1
                Checksum += AscW(Param1.Substring(idx, 1))
            Next

            ' Example: reader 1 replying with the text "1.0" must carry 0 + 129 + 1 + 49 + 46 + 48
            ' = 273.
            If Checksum = ret.CHKSUM Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the 17-byte memory reply: two big-endian Int32 values at 3 to 6 and 7 to 10, the
    ''' checksum at 11 to 14 over bytes 0 to 10, and the end marker. No event is raised; only the
    ''' checksum result is returned.
    ''' </summary>
    Private Function DataConversionRispostaMemoriaDisponibile(bytes() As Byte) As Boolean
        Try
            Dim ret As New structRispostaMemoriaDisponibile
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            strByte = {bytes(6), bytes(5), bytes(4), bytes(3)}
            ret.MemoriaProcessore = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(10), bytes(9), bytes(8), bytes(7)}
            ret.MemoriaLibera = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(14), bytes(13), bytes(12), bytes(11)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(16), bytes(15)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 11, ret.CHKSUM) Then
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the 20-byte clock reply: year, month, day, day of week, hours, minutes and seconds at
    ''' 3 to 9, milliseconds as a big-endian Int32 at 10 to 13, the checksum at 14 to 17 over bytes
    ''' 0 to 13, and the end marker. On a match it fills this instance's dictSyncDateTime entry,
    ''' when there is one, and raises RispostaConsultaDataOra.
    ''' </summary>
    Private Function DataConversionRispostaConsultaDataOra(bytes() As Byte) As Boolean
        Try
            Dim ret As New structRispostaConsultaDataOra
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            ' As in DataConversionStatoLettore, the id is taken before the checksum check and only
            ' while IdLettore is still 0. This is the reply that OpenSerialPort and FlushManuale
            ' request.
            If IdLettore = 0 Then
                IdLettore = ret.ID
            End If


            ret.Anno = bytes(3)
            ret.Mese = bytes(4)
            ret.Giorno = bytes(5)
            ret.GiornoDellaSettimana = bytes(6)

            ret.Ore = bytes(7)
            ret.Minuti = bytes(8)
            ret.Secondi = bytes(9)

            strByte = {bytes(13), bytes(12), bytes(11), bytes(10)}
            ret.Millisecondi = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(17), bytes(16), bytes(15), bytes(14)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(19), bytes(18)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 14, ret.CHKSUM) Then
                ' CInt(Name) throws for a non-numeric Name, which ends in the Catch: the function
                ' returns False and raises no event, even though IdLettore may already be set.
                If Not dictSyncDateTime Is Nothing AndAlso dictSyncDateTime.ContainsKey(CInt(Name)) Then
                    ' DataOraPc is written before the decoder time is built. If the Date
                    ' constructor below throws, for instance on milliseconds outside 0 to 999 or a
                    ' month of 0, the entry keeps the new PC time, but IsReady is not set by this
                    ' reply.
                    dictSyncDateTime(CInt(Name)).DataOraPc = DataOraInizioCiclo

                    dictSyncDateTime(CInt(Name)).DataOraDecoder = New Date(2000 + ret.Anno, ret.Mese, ret.Giorno, ret.Ore, ret.Minuti, ret.Secondi, ret.Millisecondi)

                    dictSyncDateTime(CInt(Name)).IsReady = True

                End If

                RaiseEvent RispostaConsultaDataOra(Me, ret)

                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the 9-byte id reply: the checksum at 3 to 6 covers bytes 0 to 2, followed by the end
    ''' marker. From reader 1 the checksum must be 0 + 134 + 1 = 135.
    ''' </summary>
    Private Function DataConversionRispostaImpostaIdLettore(bytes() As Byte) As Boolean
        Try
            Dim ret As New structGeneric
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            strByte = {bytes(6), bytes(5), bytes(4), bytes(3)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(8), bytes(7)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 3, ret.CHKSUM) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the 19-byte count reply: a big-endian Int16 at 3 and 4, two big-endian Int32 values
    ''' at 5 to 8 and 9 to 12, the checksum at 13 to 16 over bytes 0 to 12, and the end marker.
    ''' </summary>
    Private Function DataConversionRispostaNumeroTransitiMemorizzati(bytes() As Byte) As Boolean
        Try
            Dim ret As New structRispostaNumeroTransitiMemorizzati
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            strByte = {bytes(4), bytes(3)}
            ret.TransitiPresenti = BitConverter.ToInt16(strByte, 0)

            strByte = {bytes(8), bytes(7), bytes(6), bytes(5)}
            ret.ProgressivoDa = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(12), bytes(11), bytes(10), bytes(9)}
            ret.ProgressivoA = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(16), bytes(15), bytes(14), bytes(13)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(18), bytes(17)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 13, ret.CHKSUM) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the 11-byte sensitivity reply: the switch byte at 3, the level byte at 4, the
    ''' checksum at 5 to 8 over bytes 0 to 4, and the end marker at 9 and 10.
    ''' </summary>
    Private Function DataConversionRispostaConsultaImpostazioneSensibilita(bytes() As Byte) As Boolean
        Try
            Dim ret As New structRispostaConsultaImpostazioneSensibilita
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            ret.SensibilitaSwitch = bytes(3)
            ret.LivelloSensibilita = bytes(4)

            strByte = {bytes(8), bytes(7), bytes(6), bytes(5)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(10), bytes(9)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 5, ret.CHKSUM) Then
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the 12-byte error frame: bytes 3, 4 and 5 go to MessaggioOrigine, TipoErrore and
    ''' Parametro, and the checksum at 6 to 9 covers bytes 0 to 5. No event is raised.
    ''' </summary>
    Private Function DataConversionErrore(bytes() As Byte) As Boolean
        Try
            Dim ret As New structErrore
            Dim strByte() As Byte = Nothing

            ret.SM = bytes(0)
            ret.Comando = bytes(1)
            ret.ID = bytes(2)

            ret.MessaggioOrigine = bytes(3)
            ret.TipoErrore = bytes(4)
            ret.Parametro = bytes(5)

            strByte = {bytes(9), bytes(8), bytes(7), bytes(6)}
            ret.CHKSUM = BitConverter.ToInt32(strByte, 0)

            strByte = {bytes(11), bytes(10)}
            ret.EM = BitConverter.ToInt16(strByte, 0)

            If ChecksumOutput(bytes, 6, ret.CHKSUM) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region


#Region " FUNZIONI PER WORKER PATTERN "

    ''' <summary>
    ''' Builds and sends the 9-byte command used by the parameterless request methods: NUL, code,
    ''' reader id, a 4-byte checksum field at 3 to 6, and CR LF. The serial link gets the raw bytes;
    ''' TCP gets them as Base64 between braces. It returns True once the write returns, not when the
    ''' decoder answers.
    ''' </summary>
    Private Function GenericWrite(Messaggio As eProtocollo, IdLettore As Byte) As Boolean
        Try

            Dim CmdWrite(8) As Byte

            CmdWrite(0) = 0
            CmdWrite(1) = Messaggio
            CmdWrite(2) = IdLettore

            CmdWrite(3) = &H0
            CmdWrite(4) = &H0
            CmdWrite(5) = &H0

            ' Sums bytes 0 to 2, halves the sum and stores it in byte 6, with any part above 255
            ' in byte 5. For ConsultaDataOra to reader 1 the field is 00 00 00 03.
            ChecksumInput(CmdWrite, 3, CmdWrite(6))

            CmdWrite(7) = &HD
            CmdWrite(8) = &HA

            ' The serial port wins when both links are set. A closed port, a disconnected client
            ' or an unwritable stream falls through to False.
            If sp IsNot Nothing Then
                If sp.IsOpen Then
                    sp.Write(CmdWrite, 0, CmdWrite.Length)
                    Return True
                End If
            ElseIf tc IsNot Nothing Then
                If tc.Connected Then

                    Dim nStrm As Net.Sockets.NetworkStream = tc.GetStream

                    If nStrm.CanWrite Then

                        Dim TcpStringToSend As String = Convert.ToBase64String(CmdWrite)

                        TcpStringToSend = GraffaAperta & TcpStringToSend & GraffaChiusa

                        Dim ByteArrayStringToSend() As Byte = Text.Encoding.GetEncoding(28591).GetBytes(TcpStringToSend)

                        nStrm.Write(ByteArrayStringToSend, 0, ByteArrayStringToSend.Length)

                        Return True

                    End If
                End If

            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends the firmware request. Gestione parses the reply on the reader thread, and no event
    ''' reports it.
    ''' </summary>
    Public Function VersioneFirmware(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.VersioneFirmware, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Requests the memory figures; the reply is only checksum-checked and raises no event.
    ''' </summary>
    Public Function MemoriaDisponibile(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.MemoriaDisponibile, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends the PC clock to the decoder in a 16-byte command: year, month, day, day of week,
    ''' hours, minutes and seconds at 3 to 9, the checksum field at 10 to 13, and CR LF.
    ''' Milliseconds are not sent. RispostaImpostaDataOra fires when the decoder's confirmation
    ''' passes its checksum.
    ''' </summary>
    Public Function ImpostaDataOra(IdLettore As Byte) As Boolean
        Try

            Dim PutDateTime(15) As Byte
            Dim n As Date = Now

            PutDateTime(0) = 0
            PutDateTime(1) = eProtocollo.ImpostaDataOra
            PutDateTime(2) = IdLettore

            ' Each two-digit text is converted implicitly to a Byte, so "09" becomes 9 and the
            ' year goes out as its last two digits.
            PutDateTime(3) = n.ToString("yy")
            PutDateTime(4) = n.ToString("MM")
            PutDateTime(5) = n.ToString("dd")
            ' DayOfWeek gives 0 for Sunday through 6 for Saturday.
            PutDateTime(6) = n.DayOfWeek
            PutDateTime(7) = n.ToString("HH")
            PutDateTime(8) = n.ToString("mm")
            PutDateTime(9) = n.ToString("ss")

            PutDateTime(10) = &H0
            PutDateTime(11) = &H0
            PutDateTime(12) = &H0

            ' Bytes 0 to 9 are summed and halved into byte 13, and bytes 10 to 13 form the
            ' checksum field. A halved sum above 255 carries into byte 12.
            ChecksumInput(PutDateTime, 10, PutDateTime(13))

            PutDateTime(14) = &HD
            PutDateTime(15) = &HA

            If sp IsNot Nothing Then
                If sp.IsOpen Then
                    sp.Write(PutDateTime, 0, PutDateTime.Length)

                    Return True
                End If
            ElseIf tc IsNot Nothing Then
                If tc.Connected Then

                    Dim nStrm As Net.Sockets.NetworkStream = tc.GetStream

                    If nStrm.CanWrite Then
                        Dim TcpStringToSend As String = Convert.ToBase64String(PutDateTime)

                        TcpStringToSend = GraffaAperta & TcpStringToSend & GraffaChiusa

                        Dim ByteArrayStringToSend() As Byte = Text.Encoding.GetEncoding(28591).GetBytes(TcpStringToSend)

                        nStrm.Write(ByteArrayStringToSend, 0, ByteArrayStringToSend.Length)

                        Return True

                    End If
                End If
            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends three big-endian Int16 values at 3 to 8, with the checksum field at 9 to 12. Only the
    ''' serial link is handled: on a TCP instance sp is Nothing, so sp.IsOpen throws and the Catch
    ''' returns False.
    ''' </summary>
    Public Function SetupBeep(IdLettore As Byte, Frequenza As Int16, Durata As Int16, Pausa As Int16) As Boolean
        Try
            If sp.IsOpen Then
                Dim BeepConfig(14) As Byte
                Dim Value() As Byte

                BeepConfig(0) = 0
                BeepConfig(1) = eProtocollo.SetupBeep
                BeepConfig(2) = IdLettore

                ' BitConverter gives host order, little-endian on the usual platforms, so taking
                ' Value(1) first sends the high byte first: 1000 (&H03E8) goes out as 03 E8.
                Value = BitConverter.GetBytes(Frequenza)
                BeepConfig(3) = Value(1)
                BeepConfig(4) = Value(0)

                Value = BitConverter.GetBytes(Durata)
                BeepConfig(5) = Value(1)
                BeepConfig(6) = Value(0)

                Value = BitConverter.GetBytes(Pausa)
                BeepConfig(7) = Value(1)
                BeepConfig(8) = Value(0)

                BeepConfig(9) = &H0
                BeepConfig(10) = &H0
                BeepConfig(11) = &H0

                ChecksumInput(BeepConfig, 9, BeepConfig(12))

                BeepConfig(13) = &HD
                BeepConfig(14) = &HA

                sp.Write(BeepConfig, 0, BeepConfig.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks the decoder for its clock. The reply sets IdLettore while it is still 0, fills the sync
    ''' entry and raises RispostaConsultaDataOra.
    ''' </summary>
    Public Function ConsultaDataOra(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.ConsultaDataOra, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends a 10-byte command addressed to IdLettoreOld, carrying IdLettoreNew at byte 3, then
    ''' sets IdLettore to IdLettoreNew at once without waiting for the reply. Both branches do the
    ''' same, so DisposeLettoreOld does not change the outcome. Serial only, as with SetupBeep.
    ''' </summary>
    Public Function ImpostaIdLettore(IdLettoreOld As Byte, IdLettoreNew As Byte, DisposeLettoreOld As Boolean) As Boolean
        Try
            If sp.IsOpen Then
                Dim CmdID(9) As Byte

                CmdID(0) = 0
                CmdID(1) = eProtocollo.ImpostaIdLettore
                CmdID(2) = IdLettoreOld

                CmdID(3) = IdLettoreNew

                CmdID(4) = &H0
                CmdID(5) = &H0
                CmdID(6) = &H0

                ChecksumInput(CmdID, 4, CmdID(7))

                CmdID(8) = &HD
                CmdID(9) = &HA

                sp.Write(CmdID, 0, CmdID.Length)

                If DisposeLettoreOld Then
                    IdLettore = IdLettoreNew
                    Return True
                Else
                    IdLettore = IdLettoreNew
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Requests the millisecond reset; RispostaAzzeraMillisecondi fires when the reply passes its
    ''' checksum.
    ''' </summary>
    Public Function AzzeraMillisecondi(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.AzzeraMillisecondi, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Requests a memory reset; RispostaResetMemoria fires when the reply passes its checksum.
    ''' </summary>
    Public Function ResetMemoria(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.ResetMemoria, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Requests the stored-transit count; the 19-byte reply is checked but raises no event.
    ''' </summary>
    Public Function NumeroTransitiMemorizzati(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.NumeroTransitiMemorizzati, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends a 16-byte resend request: Progressivo as a big-endian Int32 at 3 to 6, NrPassaggi as a
    ''' big-endian Int16 at 7 and 8, TipoMessaggio at 9, and the checksum field at 10 to 13.
    ''' Progressivo 258 goes out as 00 00 01 02. Serial only.
    ''' </summary>
    Public Function RimandaPassaggi(IdLettore As Byte, Progressivo As Integer, NrPassaggi As Int16, TipoMessaggio As Byte) As Boolean
        Try
            If sp.IsOpen Then
                Dim CmdResend(15) As Byte
                Dim Value() As Byte

                CmdResend(0) = 0
                CmdResend(1) = eProtocollo.RimandaPassaggi
                CmdResend(2) = IdLettore

                Value = BitConverter.GetBytes(Progressivo)
                CmdResend(3) = Value(3)
                CmdResend(4) = Value(2)
                CmdResend(5) = Value(1)
                CmdResend(6) = Value(0)

                Value = BitConverter.GetBytes(NrPassaggi)
                CmdResend(7) = Value(1)
                CmdResend(8) = Value(0)

                CmdResend(9) = TipoMessaggio                 'in teoria modificabile se è OK il CHKSUM

                CmdResend(10) = &H0
                CmdResend(11) = &H0
                CmdResend(12) = &H0

                ChecksumInput(CmdResend, 10, CmdResend(13))

                CmdResend(14) = &HD
                CmdResend(15) = &HA

                sp.Write(CmdResend, 0, CmdResend.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parameterless request built by GenericWrite, as is the suspend request below; each reply is
    ''' only checksum-checked and raises no event.
    ''' </summary>
    Public Function InvioAutomaticoPassaggi(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.InvioAutomaticoPassaggi, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SospensioneInvioAutomaticoPassaggi(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.SospensioneInvioAutomaticoPassaggi, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 10-byte command with the count at byte 3 and the checksum field at 4 to 7. Serial only, as
    ''' with SetupBeep.
    ''' </summary>
    Public Function NumeroRindondanzeMinime(IdLettore As Byte, Rindondanze As Byte) As Boolean
        Try
            If sp.IsOpen Then
                Dim CmdRindondanze(9) As Byte

                CmdRindondanze(0) = 0
                CmdRindondanze(1) = eProtocollo.NumeroRindondanzeMinime
                CmdRindondanze(2) = IdLettore

                CmdRindondanze(3) = Rindondanze

                CmdRindondanze(4) = &H0
                CmdRindondanze(5) = &H0
                CmdRindondanze(6) = &H0

                ChecksumInput(CmdRindondanze, 4, CmdRindondanze(7))

                CmdRindondanze(8) = &HD
                CmdRindondanze(9) = &HA

                sp.Write(CmdRindondanze, 0, CmdRindondanze.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 11-byte command with Rilascio as a big-endian Int16 at 3 and 4 and the checksum field at 5
    ''' to 8. Serial only.
    ''' </summary>
    Public Function TempoMinimoRilascioTransito(IdLettore As Byte, Rilascio As Int16) As Boolean
        Try
            If sp.IsOpen Then
                Dim CmdRilascio(10) As Byte
                Dim Value() As Byte

                CmdRilascio(0) = 0
                CmdRilascio(1) = eProtocollo.TempoMinimoRilascioTransito
                CmdRilascio(2) = IdLettore

                Value = BitConverter.GetBytes(Rilascio)
                CmdRilascio(3) = Value(1)
                CmdRilascio(4) = Value(0)

                CmdRilascio(5) = &H0
                CmdRilascio(6) = &H0
                CmdRilascio(7) = &H0

                ChecksumInput(CmdRilascio, 5, CmdRilascio(8))

                CmdRilascio(9) = &HD
                CmdRilascio(10) = &HA

                sp.Write(CmdRilascio, 0, CmdRilascio.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 10-byte command with Memoria at byte 3 and the checksum field at 4 to 7. Serial only.
    ''' </summary>
    Public Function StartCronometraggio(IdLettore As Byte, Memoria As Byte) As Boolean
        Try
            If sp.IsOpen Then
                Dim StartCrono(9) As Byte

                StartCrono(0) = 0
                StartCrono(1) = eProtocollo.StartCronometraggio
                StartCrono(2) = IdLettore
                StartCrono(3) = Memoria
                StartCrono(4) = &H0
                StartCrono(5) = &H0
                StartCrono(6) = &H0

                ChecksumInput(StartCrono, 4, StartCrono(7))

                StartCrono(8) = &HD
                StartCrono(9) = &HA

                sp.Write(StartCrono, 0, StartCrono.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function StopCronometraggio(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.StopCronometraggio, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 15-byte command: two big-endian Int16 values at 3 to 6, the contact type at 7, the photocell
    ''' id at 8 and the checksum field at 9 to 12. Serial only.
    ''' </summary>
    Public Function ParametriFotocellula(IdLettore As Byte, InterruzzioneMinima As Int16, AttesaNuovaLettura As Int16, TipoContattoFotocellula As Byte, IdFotocellula As Byte) As Boolean
        Try
            If sp.IsOpen Then

                Dim ImpostaFotocellula(14) As Byte
                Dim Value() As Byte

                ImpostaFotocellula(0) = 0
                ImpostaFotocellula(1) = eProtocollo.ParametriFotocellula
                ImpostaFotocellula(2) = IdLettore

                Value = BitConverter.GetBytes(InterruzzioneMinima)
                ImpostaFotocellula(3) = Value(1)
                ImpostaFotocellula(4) = Value(0)
                Value = BitConverter.GetBytes(AttesaNuovaLettura)
                ImpostaFotocellula(5) = Value(1)
                ImpostaFotocellula(6) = Value(0)

                ImpostaFotocellula(7) = TipoContattoFotocellula
                ImpostaFotocellula(8) = IdFotocellula

                ImpostaFotocellula(9) = &H0
                ImpostaFotocellula(10) = &H0
                ImpostaFotocellula(11) = &H0

                ChecksumInput(ImpostaFotocellula, 9, ImpostaFotocellula(12))

                ImpostaFotocellula(13) = &HD
                ImpostaFotocellula(14) = &HA

                sp.Write(ImpostaFotocellula, 0, ImpostaFotocellula.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 11-byte command whose value sits at byte 4, after a zero at byte 3. The checksum covers
    ''' bytes 0 to 4 and fills 5 to 8. Serial only.
    ''' </summary>
    Public Function ModalitaRappresentazioneTempo(IdLettore As Byte, Rilascio As Byte) As Boolean
        Try
            If sp.IsOpen Then
                Dim ImpostaModalitaTempo(10) As Byte

                ImpostaModalitaTempo(0) = 0
                ImpostaModalitaTempo(1) = eProtocollo.ModalitaRappresentazioneTempo
                ImpostaModalitaTempo(2) = IdLettore

                ImpostaModalitaTempo(3) = &H0
                ImpostaModalitaTempo(4) = Rilascio
                ImpostaModalitaTempo(5) = &H0
                ImpostaModalitaTempo(6) = &H0
                ImpostaModalitaTempo(7) = &H0

                ChecksumInput(ImpostaModalitaTempo, 5, ImpostaModalitaTempo(8))

                ImpostaModalitaTempo(9) = &HD
                ImpostaModalitaTempo(10) = &HA

                sp.Write(ImpostaModalitaTempo, 0, ImpostaModalitaTempo.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function CommitmentCache(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.CommitmentCache, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 10-byte command with the mode at byte 3 and the checksum field at 4 to 7. Serial only.
    ''' </summary>
    Public Function Autostart(IdLettore As Byte, ModalitaAutostart As Byte) As Boolean
        Try
            If sp.IsOpen Then
                Dim CmdAutostart(9) As Byte

                CmdAutostart(0) = 0
                CmdAutostart(1) = eProtocollo.Autostart
                CmdAutostart(2) = IdLettore

                CmdAutostart(3) = ModalitaAutostart

                CmdAutostart(4) = &H0
                CmdAutostart(5) = &H0
                CmdAutostart(6) = &H0

                ChecksumInput(CmdAutostart, 4, CmdAutostart(7))
                CmdAutostart(8) = &HD
                CmdAutostart(9) = &HA

                sp.Write(CmdAutostart, 0, CmdAutostart.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function TransitoManuale(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.TransitoManuale, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 11-byte command with the switch at byte 3, the level at 4 and the checksum field at 5 to 8.
    ''' Serial only.
    ''' </summary>
    Public Function RegolazioneSensibilita(IdLettore As Byte, SensibilitaSwitch As Byte, LivelloSensibilita As Byte) As Boolean
        Try
            If sp.IsOpen Then
                Dim CmdSensibilita(10) As Byte

                CmdSensibilita(0) = 0
                CmdSensibilita(1) = eProtocollo.RegolazioneSensibilita
                CmdSensibilita(2) = IdLettore

                CmdSensibilita(3) = SensibilitaSwitch
                CmdSensibilita(4) = LivelloSensibilita

                CmdSensibilita(5) = &H0
                CmdSensibilita(6) = &H0
                CmdSensibilita(7) = &H0

                ChecksumInput(CmdSensibilita, 5, CmdSensibilita(8))

                CmdSensibilita(9) = &HD
                CmdSensibilita(10) = &HA

                sp.Write(CmdSensibilita, 0, CmdSensibilita.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DataConversionRispostaConsultaImpostazioneSensibilita parses the reply, which raises no
    ''' event.
    ''' </summary>
    Public Function ConsultaImpostazioneSensibilità(IdLettore As Byte) As Boolean
        If GenericWrite(eProtocollo.ConsultaImpostazioneSensibilità, IdLettore) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 10-byte command with the protocol byte at 3 and the checksum field at 4 to 7. Serial only.
    ''' </summary>
    Public Function TipoProtocollo(IdLettore As Byte, Protocollo As Byte) As Boolean
        Try
            If sp.IsOpen Then
                Dim CmdProtocollo(9) As Byte

                CmdProtocollo(0) = 0
                CmdProtocollo(1) = eProtocollo.TipoProtocollo
                CmdProtocollo(2) = IdLettore

                CmdProtocollo(3) = Protocollo

                CmdProtocollo(4) = &H0
                CmdProtocollo(5) = &H0
                CmdProtocollo(6) = &H0

                ChecksumInput(CmdProtocollo, 4, CmdProtocollo(7))

                CmdProtocollo(8) = &HD
                CmdProtocollo(9) = &HA

                sp.Write(CmdProtocollo, 0, CmdProtocollo.Length)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region " FUNZIONI PER SYNC MODULE "

    ''' <summary>
    ''' Sends the same 16-byte clock command as ImpostaDataOra, but addressed to the IdLettore
    ''' property, and it first waits in 1 ms steps until SyncTcpWrite is True. The clock is read
    ''' only after that wait, so the time sent is the moment the wait ends, not the moment of the
    ''' call.
    ''' </summary>
    Public Function Sync_ImpostaDataOra() As Boolean
        Try

            Do While Not SyncTcpWrite
                'WAIT
                Threading.Thread.Sleep(1)
            Loop

            Dim PutDateTime(15) As Byte
            Dim n As Date = Now

            PutDateTime(0) = 0
            PutDateTime(1) = eProtocollo.ImpostaDataOra
            PutDateTime(2) = IdLettore

            PutDateTime(3) = n.ToString("yy")
            PutDateTime(4) = n.ToString("MM")
            PutDateTime(5) = n.ToString("dd")
            PutDateTime(6) = n.DayOfWeek
            PutDateTime(7) = n.ToString("HH")
            PutDateTime(8) = n.ToString("mm")
            PutDateTime(9) = n.ToString("ss")

            PutDateTime(10) = &H0
            PutDateTime(11) = &H0
            PutDateTime(12) = &H0

            ChecksumInput(PutDateTime, 10, PutDateTime(13))

            PutDateTime(14) = &HD
            PutDateTime(15) = &HA

            If sp IsNot Nothing Then
                If sp.IsOpen Then
                    sp.Write(PutDateTime, 0, PutDateTime.Length)

                    Return True
                End If
            ElseIf tc IsNot Nothing Then
                If tc.Connected Then

                    Dim nStrm As Net.Sockets.NetworkStream = tc.GetStream

                    If nStrm.CanWrite Then
                        Dim TcpStringToSend As String = Convert.ToBase64String(PutDateTime)

                        TcpStringToSend = GraffaAperta & TcpStringToSend & GraffaChiusa

                        Dim ByteArrayStringToSend() As Byte = Text.Encoding.GetEncoding(28591).GetBytes(TcpStringToSend)

                        nStrm.Write(ByteArrayStringToSend, 0, ByteArrayStringToSend.Length)

                        Return True

                    End If
                End If
            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sync counterpart of GenericWrite. The command code is vars(1), read late-bound from whatever
    ''' indexable object is passed, and the reader id is the IdLettore property. On TCP it waits in
    ''' 1 ms steps for SyncTcpWrite just before writing; on serial it writes without waiting.
    ''' </summary>
    Public Function Sync_GenericWrite(vars As Object) As Boolean
        Try

            Dim CmdWrite(8) As Byte

            CmdWrite(0) = 0
            ' An element above 255, or one that is not numeric, throws on conversion to Byte, and
            ' the method returns False.
            CmdWrite(1) = vars(1)
            CmdWrite(2) = IdLettore

            CmdWrite(3) = &H0
            CmdWrite(4) = &H0
            CmdWrite(5) = &H0

            ChecksumInput(CmdWrite, 3, CmdWrite(6))

            CmdWrite(7) = &HD
            CmdWrite(8) = &HA

            If sp IsNot Nothing Then
                If sp.IsOpen Then
                    sp.Write(CmdWrite, 0, CmdWrite.Length)
                    Return True
                End If
            ElseIf tc IsNot Nothing Then
                If tc.Connected Then

                    Dim nStrm As Net.Sockets.NetworkStream = tc.GetStream

                    If nStrm.CanWrite Then

                        Dim TcpStringToSend As String = Convert.ToBase64String(CmdWrite)

                        TcpStringToSend = GraffaAperta & TcpStringToSend & GraffaChiusa

                        Dim ByteArrayStringToSend() As Byte = Text.Encoding.GetEncoding(28591).GetBytes(TcpStringToSend)

                        Do While Not SyncTcpWrite
                            'WAIT
                            Threading.Thread.Sleep(1)
                        Loop

                        nStrm.Write(ByteArrayStringToSend, 0, ByteArrayStringToSend.Length)

                        Return True

                    End If
                End If

            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region " CheckSum & co "

    ''' <summary>
    ''' Command checksum: it adds the bytes before index to the value passed in, then halves and
    ''' truncates. Callers pass the last Byte of the 4-byte field at index ByRef, so the Double is
    ''' copied back into that Byte; a result above 255 is big-endian, its high part in the byte
    ''' before. Example for ConsultaDataOra to reader 1: 0 + 5 + 1 = 6, halved to 3.
    ''' </summary>
    Private Function ChecksumInput(bytes() As Byte, index As Integer, ByRef value As Double) As Boolean
        Try
            ' The sum starts from the value passed in, so that byte must be 0 before the call; the
            ' command builders pass freshly allocated arrays, where it is. The second case holds
            ' for every n the loop reaches, so bytes 0 to index - 1 are added, and the loop stops
            ' at index.
            For n As Integer = 0 To bytes.Length - 1
                Select Case n
                    Case Is >= index
                        Exit For
                    Case Is <= bytes.Length - 1
                        value += bytes(n)
                End Select
            Next

            ' The sum is halved and then truncated, so a sum of 7 gives 3.
            value = value / 2
            value = Math.Truncate(value)

            ' The high part goes two bytes past index, the third byte of the 4-byte field that
            ' starts at index; the low part returns through the ByRef argument. A sum of 600
            ' halves to 300, so that byte gets 1 and the low byte gets 44.
            bytes(index + 2) = value \ 256
            value = value Mod 256

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks a reply checksum: it sums bytes 0 to index - 1 and compares the total with the value
    ''' read from the frame, without halving. Any mismatch or exception gives False.
    ''' </summary>
    Private Function ChecksumOutput(bytes() As Byte, index As Integer, value As Double) As Boolean
        Try
            Dim total As Double = 0

            For n As Integer = 0 To bytes.Length - 1
                Select Case n
                    Case Is >= index
                        Exit For
                    Case Is <= bytes.Length - 1
                        total += bytes(n)
                End Select
            Next

            If total = value Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Aborts the reader thread, then closes the port. Any exception on the way, such as t already
    ''' being Nothing, is swallowed, and Finally still disposes sp and sets it to Nothing.
    ''' </summary>
    Public Sub CloseSerialPort()
        Try
            t.Abort()
            t = Nothing

            If Not sp Is Nothing AndAlso sp.IsOpen Then
                sp.Close()
            End If
        Catch ex As Exception
            'pacco dinuovo ok? no allora pacco uccidendo pacco!
        Finally
            If Not sp Is Nothing Then
                sp.Dispose()
                sp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence for the TCP client: abort the thread, close the client if it is connected,
    ''' then in Finally dispose tc and set it to Nothing. After that the reader loop and the write
    ''' methods see no TCP link.
    ''' </summary>
    Public Sub CloseTcpClient()
        Try
            t.Abort()
            t = Nothing

            If Not tc Is Nothing AndAlso tc.Connected Then
                tc.Close()
            End If
        Catch ex As Exception
            'pacco dinuovo ok? no allora pacco uccidendo pacco!
        Finally
            If Not tc Is Nothing Then
                tc.Dispose()
                tc = Nothing
            End If
        End Try
    End Sub

End Class
