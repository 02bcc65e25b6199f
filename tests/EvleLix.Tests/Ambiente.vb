''' <summary>
''' What the tests share: the configuration file, the window as My.Application opens it, the
''' message boxes it shows, and the decoder stand-in.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Module Ambiente

    ''' <summary>
    ''' The texts of the message boxes shown since ApriFormMain; each is answered with Risposta.
    ''' </summary>
    Public ReadOnly Messaggi As New List(Of String)
    Public Risposta As DialogResult = DialogResult.Yes

    Sub ScriviConfigurazione(json As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(FileConfigurazione.Replace("\", "/"))))
        IO.File.WriteAllText(FileConfigurazione, json)
    End Sub

    Sub ImpostaLingua(lingua As String)
        EvleLix.My.MySettings.Default.Lingua = lingua
        EvleLix.My.MySettings.Default.Save()
    End Sub

    Function ApriFormMain() As FormMain
        Messaggi.Clear()
        Risposta = DialogResult.Yes
        FormMain.Messaggio = Function(testo, pulsanti)
                                 Messaggi.Add(testo)
                                 Return Risposta
                             End Function
        Dim f = EvleLix.My.MyProject.Forms.FormMain
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Cancels a connect in progress and closes every decoder before the window goes.
    ''' </summary>
    Sub ChiudiFormMain(f As FormMain)
        If Not f.IsDisposed Then f.tsbCancel_Click(Nothing, EventArgs.Empty)
        EvleLix.My.MyProject.Forms.FormMain = Nothing
    End Sub

    Function ConfigurazioneDueDecoders() As String
        Return "{""2"":{""Descrizione"":""Partenza"",""IndirizzoIp"":""127.0.0.2""},""3"":{""Descrizione"":""Arrivo"",""IndirizzoIp"":""127.0.0.3""}}"
    End Function

    ''' <summary>
    ''' Opens the window on decoders 2 and 3 of the stand-in and connects both.
    ''' </summary>
    Function ApriEConnetti() As FormMain
        ScriviConfigurazione(ConfigurazioneDueDecoders())
        Dim f = ApriFormMain()
        f.tsbSelectAll.PerformClick()
        f.tsbConnect.PerformClick()
        Assert.True(Attendi(Function() f.Pannelli(2).Link And f.Pannelli(3).Link))
        Return f
    End Function

    ''' <summary>
    ''' Seconds by which the clock shown in the panel is ahead of the PC's.
    ''' </summary>
    Function ScartoDalPc(p As DorveTraControlPanel) As Double
        Return (Date.ParseExact(p.DataOra, "dd/MM/yyyy HH:mm:ss.fff", Nothing) - Now).TotalSeconds
    End Function

    ''' <summary>
    ''' Pumps the window's messages until condizione holds; False after secondi.
    ''' </summary>
    Function Attendi(condizione As Func(Of Boolean), Optional secondi As Double = 10) As Boolean
        Dim limite = Now.AddSeconds(secondi)
        Do Until condizione()
            If Now > limite Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

End Module

''' <summary>
''' The decoder stand-in, built beside the tests, running while a test class uses it; its clock is
''' Offset seconds ahead of the PC's. Righe holds what it prints.
''' </summary>
Public Class DecoderStandIn
    Implements IDisposable

    Public Const Offset As Integer = 30
    Public ReadOnly Righe As New Concurrent.ConcurrentQueue(Of String)
    ''' <summary>
    ''' How many lines the stand-in printed before Segna was last called.
    ''' </summary>
    Private Segno As Integer = 0
    Private ReadOnly Processo As Process

    Public Sub New()
        Processo = Process.Start(New ProcessStartInfo("mono", "Decoder.exe " & Offset) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True,
            .WorkingDirectory = IO.Path.GetDirectoryName(GetType(DecoderStandIn).Assembly.Location)})
        AddHandler Processo.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Righe.Enqueue(e.Data)
        AddHandler Processo.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Righe.Enqueue(e.Data)
        Processo.BeginOutputReadLine()
        Processo.BeginErrorReadLine()
        Assert.True(Attendi(Function() Righe.Any(Function(r) r.Contains("listening"))), "exited " & Processo.HasExited & ": " & String.Join("|", Righe))
    End Sub

    Public Sub Segna()
        Segno = Righe.Count
    End Sub

    ''' <summary>
    ''' Waits until the stand-in has printed, since Segna, a line with each of the texts.
    ''' </summary>
    Public Function HaStampato(ParamArray testi As String()) As Boolean
        Return Attendi(Function() testi.All(Function(t) Righe.Skip(Segno).Any(Function(r) r.Contains(t))), 5)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Processo.Kill()
        Processo.WaitForExit()
    End Sub

End Class

''' <summary>
''' A decoder at one address that accepts one connection and sends Invii over and over, each in a
''' write of its own, until disposed.
''' </summary>
Public Class FintoDecoder
    Implements IDisposable

    Private ReadOnly Ascolto As Net.Sockets.TcpListener
    Private Chiuso As Boolean = False

    Public Sub New(indirizzo As String, ParamArray invii As String())
        Ascolto = New Net.Sockets.TcpListener(Net.IPAddress.Parse(indirizzo), DecoderTcpPort)
        Ascolto.Start()
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              Using client = Ascolto.AcceptTcpClient()
                                                  Do Until Chiuso
                                                      For Each invio In invii
                                                          Dim b = Text.Encoding.ASCII.GetBytes(invio)
                                                          client.GetStream().Write(b, 0, b.Length)
                                                          Threading.Thread.Sleep(150)
                                                      Next
                                                  Loop
                                              End Using
                                          Catch ex As Exception
                                          End Try
                                      End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>
    ''' A decoder message as ClsDorveTra reads it: 0, code, id, the parameters, the plain sum as a
    ''' big-endian Int32, CR LF, in {Base64}.
    ''' </summary>
    Public Shared Function Frame(codice As Byte, id As Byte, ParamArray parametri As Byte()) As String
        Dim messaggio = New Byte() {0, codice, id}.Concat(parametri).ToList()
        messaggio.AddRange(BitConverter.GetBytes(messaggio.Sum(Function(b) CInt(b))).Reverse())
        messaggio.AddRange({13, 10})
        Return "{" & Convert.ToBase64String(messaggio.ToArray()) & "}"
    End Function

    ''' <summary>
    ''' StatoLettore of decoder id: 16/12/2026 10:20:30.000, RTCC, 25 °C, 12.0 V.
    ''' </summary>
    Public Shared Function StatoLettore(id As Byte) As String
        Return Frame(&H51, id, 26, 12, 16, 10, 20, 30, 0, 0, 0, 0, 1, 25, 120, 0, 0, 0, 0, 0)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Chiuso = True
        Ascolto.Stop()
    End Sub

End Class
