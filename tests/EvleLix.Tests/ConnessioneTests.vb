''' <summary>
''' Edit and save, select, connect, disconnect and live status, with the stand-in.
''' </summary>
Public Class ConnessioneTests
    Implements IClassFixture(Of DecoderStandIn)

    <Fact>
    Public Sub ModificaESalva_IlProssimoAvvioMostraIDecoders()
        ' Starting with no file leaves decoder 4 empty, so after the save its values can only come
        ' from the edits below.
        IO.File.Delete(FileConfigurazione)
        Dim f = ApriFormMain()
        Try
            ' Edit mode makes the address box writable, and Save makes it read-only again. Once
            ' saved with an address, the panel counts as enabled.
            f.tsbEdit.PerformClick()
            Assert.False(f.Pannelli(4).IndirizzoIp_ReadOnly)
            f.Pannelli(4).Descrizione = "Intermedio"
            f.Pannelli(4).IndirizzoIp = "127.0.0.4"
            f.tsbSave.PerformClick()
            Assert.True(f.Pannelli(4).IndirizzoIp_ReadOnly)
            Assert.True(f.Pannelli(4).DecoderAbilitato)
            ' The saved JSON must hold only the configured fields and none of the connection
            ' object, so "DorveTra" must not appear in the file.
            Assert.DoesNotContain("DorveTra", IO.File.ReadAllText(FileConfigurazione))
        Finally
            ChiudiFormMain(f)
        End Try
        ' A second FormMain is opened only after the first is cleared, so it reads the file anew
        ' and proves the save lasted.
        f = ApriFormMain()
        Try
            Assert.Equal("Intermedio", f.Pannelli(4).Descrizione)
            Assert.Equal("127.0.0.4", f.Pannelli(4).IndirizzoIp)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub IndirizzoIp_UnaCifraSulTestoSelezionatoOInUnGruppoPrecedente_EAccettata()
        IO.File.Delete(FileConfigurazione)
        Dim f = ApriFormMain()
        Try
            f.tsbEdit.PerformClick()
            Dim tb = f.Pannelli(4).txtIndirizzoIp
            ' Each group of the address takes at most three digits, and the box judges a key by
            ' where the caret or selection sits.
            tb.Text = "10.0.0.200"
            tb.Select(tb.Text.Length, 0)
            ' With the caret at the end, a "1" would turn the last group from 200 into 2001, so
            ' the box rejects it.
            Assert.False(Digita(tb, "1"c))
            tb.SelectAll()
            ' With all the text selected, the key replaces everything, so it is accepted.
            Assert.True(Digita(tb, "1"c))
            tb.Select(2, 0)
            ' At offset 2 the caret ends the first group, "10", so a "5" makes it 105 and is
            ' accepted, even though the last group is already full.
            Assert.True(Digita(tb, "5"c))
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    ''' <summary>
    ''' Presses the key in the box as typing does; True where the box takes it.
    ''' </summary>
    Private Function Digita(tb As TextBox, tasto As Char) As Boolean
        Dim e As New KeyPressEventArgs(tasto)
        ' OnKeyPress is protected, so it is invoked by reflection. This raises KeyPress and runs
        ' the handlers the box has, just as a typed key would. A handler that rejects the key sets
        ' Handled.
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tb, {e})
        Return Not e.Handled
    End Function

    <Fact>
    Public Sub SelezionaTutto_SoloIDecodersAbilitati_ENessunoSelezionatoAvvisa()
        ScriviConfigurazione(ConfigurazioneDueDecoders())
        Dim f = ApriFormMain()
        Try
            ' Select All only ticks the panels that have an address: 2 and 3, but not 4.
            f.tsbSelectAll.PerformClick()
            Assert.True(f.Pannelli(2).DecoderSelezionato And f.Pannelli(3).DecoderSelezionato)
            Assert.False(f.Pannelli(4).DecoderSelezionato)
            f.tsbUnselectAll.PerformClick()
            Assert.False(f.Pannelli(2).DecoderSelezionato Or f.Pannelli(3).DecoderSelezionato)
            f.tsbConnect.PerformClick()
            ' With nothing selected, Connect shows only the selection warning and creates no
            ' connection object for any decoder.
            Assert.Equal({strAvviso_SelezioneDecoders}, Messaggi)
            Assert.All(Decoders.Values, Sub(d) Assert.Null(d.DorveTra))
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub Connetti_MostraLoStatoDeiDecoders_EDisconnetti()
        ScriviConfigurazione(ConfigurazioneDueDecoders())
        Dim f = ApriFormMain()
        Try
            f.tsbSelectAll.PerformClick()
            f.tsbConnect.PerformClick()
            ' The expected text is the Italian resource, so this check relies on the saved
            ' language being Italian. The label and the button states are read straight after the
            ' click, while the connection is still under way.
            Assert.Equal(EvleLix.My.Resources.IT.lblInfo & " " & strAttendi, f.lblInfo.Text)
            Assert.True(f.tsbCancel.Enabled And Not f.tsbConnect.Enabled)
            Assert.True(Attendi(Function() f.Pannelli(2).Link And f.Pannelli(3).Link))
            Assert.Equal(2, Decoders(2).DorveTra.IdLettore)
            Assert.Equal(3, Decoders(3).DorveTra.IdLettore)
            Assert.True(Attendi(Function() f.Pannelli(3).Temperatura <> String.Empty))
            Assert.Equal("25 °C", f.Pannelli(3).Temperatura)
            Assert.Equal("12.0 V", f.Pannelli(3).Tensione)
            Assert.True(f.Pannelli(3).RTCC)
            ' The shown clock was read before this line runs, so as the PC clock moves on the
            ' measured lead drops below Offset. The range allows three seconds below and one
            ' above.
            Assert.InRange(ScartoDalPc(f.Pannelli(3)), DecoderStandIn.Offset - 3, DecoderStandIn.Offset + 1)
            Assert.Empty(Messaggi)

            f.tsbDisconnect.PerformClick()
            ' Disconnect clears both the link and the data-received flags and drops the connection
            ' object, synchronously within the click.
            Assert.False(f.Pannelli(2).Link Or f.Pannelli(2).DataRx)
            Assert.Null(Decoders(2).DorveTra)
            Assert.True(f.tsbConnect.Enabled)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub Connetti_UnDecoderNonRisponde_ChiedeSeContinuareConGliAltri()
        ' The stand-in listens on IPv4 only, so nothing answers at ::1.
        ScriviConfigurazione("{""2"":{""Descrizione"":""Partenza"",""IndirizzoIp"":""127.0.0.2""},""6"":{""Descrizione"":""Assente"",""IndirizzoIp"":""::1""}}")
        Dim f = ApriFormMain()
        Try
            f.tsbSelectAll.PerformClick()
            ' "No" answers the question about going on with only the decoders that replied.
            ' Nothing is kept, so decoder 2 has no connection object even though it answered.
            Risposta = DialogResult.No
            f.tsbConnect.PerformClick()
            ' The wait is allowed 15 seconds because the failure at ::1 is only known after the
            ' connection attempt gives up.
            Assert.True(Attendi(Function() f.tsbConnect.Enabled, 15))
            ' The failure notice for the silent address comes first, then the question.
            Assert.Equal({strAvviso_ImpossibileConnettereDecoder & " ::1", strDomanda_ContinuareSoloDisponibili}, Messaggi)
            Assert.Null(Decoders(2).DorveTra)

            ' "Yes" keeps the decoders that answered: decoder 2 links, while panel 6 stays
            ' unlinked.
            Risposta = DialogResult.Yes
            f.tsbConnect.PerformClick()
            Assert.True(Attendi(Function() f.Pannelli(2).Link, 15))
            Assert.NotNull(Decoders(2).DorveTra)
            Assert.False(f.Pannelli(6).Link)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub Chiudi_DopoLaConferma_DisconnetteIDecoders()
        Dim f = ApriEConnetti()
        Try
            ' "No" to the closing question cancels the close. The form stays alive and the
            ' decoders stay connected.
            Risposta = DialogResult.No
            f.Close()
            Assert.False(f.IsDisposed)
            Assert.NotNull(Decoders(2).DorveTra)
            Risposta = DialogResult.Yes
            ' "Yes" lets the close go through, which disposes the form and clears every decoder's
            ' connection. That is why exactly two questions are recorded.
            f.Close()
            Assert.Equal({strDomanda_ChiusuraProgramma, strDomanda_ChiusuraProgramma}, Messaggi)
            Assert.True(f.IsDisposed)
            Assert.All(Decoders.Values, Sub(d) Assert.Null(d.DorveTra))
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub Connetti_IndirizzoDelPc_AvvisaENonConnette()
        ' The first address the host name resolves to is taken as the PC's own, and a decoder is
        ' configured with it.
        Dim proprio = Net.Dns.GetHostAddresses(Net.Dns.GetHostName()).First().ToString()
        ScriviConfigurazione("{""1"":{""Descrizione"":""PC"",""IndirizzoIp"":""" & proprio & """}}")
        Dim f = ApriFormMain()
        Try
            f.tsbSelectAll.PerformClick()
            f.tsbConnect.PerformClick()
            ' A decoder at the PC's own address gets only a warning. No connection is made, and
            ' Connect stays available.
            Assert.Equal({strAvviso_IndirizzoIpUguale}, Messaggi)
            Assert.Null(Decoders(1).DorveTra)
            Assert.True(f.tsbConnect.Enabled)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

End Class

''' <summary>
''' Connects where no stand-in runs: nothing answers, or a listener accepts and never answers.
''' </summary>
Public Class ConnessioneSenzaDecoderTests

    <Fact>
    Public Sub Connetti_NessunDecoderRisponde_AvvisaPerOgnunoEPerTutti()
        ' At 127.0.0.3 a listener accepts and never answers; at 127.0.0.2 nothing listens.
        Dim muto As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.3"), DecoderTcpPort)
        muto.Start()
        ScriviConfigurazione(ConfigurazioneDueDecoders())
        Dim f = ApriFormMain()
        Try
            f.tsbSelectAll.PerformClick()
            f.tsbConnect.PerformClick()
            ' The failures arrive asynchronously, so the test waits up to 15 seconds for all three
            ' messages. Those are one notice per decoder in configuration order, then one for all
            ' of them.
            Assert.True(Attendi(Function() Messaggi.Count = 3, 15))
            Assert.Equal({strAvviso_ImpossibileConnettereDecoder & " 127.0.0.2", strAvviso_ImpossibileConnettereDecoder & " 127.0.0.3", strAvviso_ImpossibileConnettereDecoders}, Messaggi)
            Assert.False(f.Pannelli(2).Link)
            Assert.True(f.tsbConnect.Enabled)
            ' The connection that got no id was closed.
            Dim client = muto.AcceptTcpClient()
            ' Receive returns 0 once the other side has closed. The two-second timeout makes a
            ' connection left open throw and fail the test instead of hanging it.
            client.Client.ReceiveTimeout = 2000
            Do While client.Client.Receive(New Byte(99) {}) > 0
            Loop
        Finally
            ChiudiFormMain(f)
            muto.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The decoder's passages come as events, also past noise before a brace or an empty frame.
    ''' </summary>
    <Theory>
    <InlineData("")>
    <InlineData("~{}")>
    <InlineData("{}")>
    Public Sub Transiti_ArrivanoComeEventi_AncheDopoUnDisturbo(disturbo As String)
        ' A passage frame, code &H50, for decoder 8. Its parameters 26, 12, 16 give Param1
        ' "261216", and the bytes 4 and 210 give Param3 4×256+210 = 1234.
        Dim transito = FintoDecoder.Frame(&H50, 8, 26, 12, 16, 10, 20, 30, 0, 0, 4, 210, 0, 0, 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0)
        ' Each round sends the status, then the noise, then the passage, every one as a write of
        ' its own. The empty case writes nothing and only waits.
        Using finto As New FintoDecoder("127.0.0.8", FintoDecoder.StatoLettore(8), disturbo, transito)
            Dim dt As New ClsDorveTra("8", "127.0.0.8", DecoderTcpPort)
            Dim transiti As New Concurrent.ConcurrentQueue(Of structTransito)
            AddHandler dt.Transito, Sub(sender, t) transiti.Enqueue(t)
            Try
                Assert.True(dt.OpenTcpClient())
                ' Two events show that reading goes on past a second round of noise, not just up
                ' to the first passage.
                Assert.True(Attendi(Function() transiti.Count >= 2))
                Assert.Equal("261216", transiti.First().Param1)
                Assert.Equal(1234, transiti.First().Param3)
            Finally
                ' The client is closed before the fake decoder is disposed, so its sending thread
                ' ends on a closed connection inside its own Catch.
                dt.CloseTcpClient()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Annulla_ConnessioneFermaInAttesaDellId_TornaInattivo()
        Dim ascolto As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.5"), DecoderTcpPort)
        ascolto.Start()
        ScriviConfigurazione("{""5"":{""Descrizione"":""Muto"",""IndirizzoIp"":""127.0.0.5""}}")
        Dim f = ApriFormMain()
        Try
            f.tsbSelectAll.PerformClick()
            f.tsbConnect.PerformClick()
            ' The listener accepts but never answers, so the connection stays waiting for the
            ' decoder's id.
            Dim client = ascolto.AcceptTcpClient()
            ' The wait is long enough for the send to be under way, yet the attempt is still
            ' pending, as the enabled Cancel shows.
            Threading.Thread.Sleep(1500)
            Assert.True(f.tsbCancel.Enabled)
            ' Closing during the send shows only the sending warning, with no closing question,
            ' and the form stays open.
            f.Close()
            Assert.Equal({strAvviso_InvioDecoders}, Messaggi)
            Assert.False(f.IsDisposed)
            ' Cancel drops the pending connection and brings the toolbar back to idle: Connect
            ' enabled, Cancel disabled.
            f.tsbCancel.PerformClick()
            Assert.Null(Decoders(5).DorveTra)
            Assert.True(f.tsbConnect.Enabled And Not f.tsbCancel.Enabled)
            Assert.False(f.Pannelli(5).Link)
            ' The decoder's side sees the connection closed once it has read what was sent.
            client.Client.ReceiveTimeout = 2000
            ' As above, a Receive that returns 0 proves the client side closed. A timeout would
            ' throw instead.
            Do While client.Client.Receive(New Byte(99) {}) > 0
            Loop
        Finally
            ChiudiFormMain(f)
            ascolto.Stop()
        End Try
    End Sub

End Class
