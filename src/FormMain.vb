Public Class FormMain

    Private Const FormatoDataOra As String = "dd/MM/yyyy HH:mm:ss.fff"
    ''' <summary>
    ''' One panel per key of Decoders, made at start.
    ''' </summary>
    Friend ReadOnly Pannelli As New Dictionary(Of Integer, DorveTraControlPanel)
    ''' <summary>
    ''' The status shown in lblInfo after its "Info:" text.
    ''' </summary>
    Private StatoInfo As String = String.Empty
    ''' <summary>
    ''' The thread that connects the ticked decoders; Nothing while no connect is in progress.
    ''' </summary>
    Private thConnessione As Threading.Thread = Nothing

    ''' <summary>
    ''' Every message box of the window goes through here, with strAttenzione as its title.
    ''' </summary>
    Friend Shared Messaggio As Func(Of String, MessageBoxButtons, DialogResult) = Function(testo, pulsanti) MessageBox.Show(testo, strAttenzione, pulsanti)

    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fs As New FormStartup
        fs.Start()
        For n As Integer = 1 To MaxDecoders
            Dim p As New DorveTraControlPanel With {.TitoloDecoder = "Decoder " & n}
            Pannelli.Add(n, p)
            flpDecoders.Controls.Add(p)
        Next
        ApplicaLingua()
        fs.Info = strAttendi
        LeggiConfigurazione()
        MostraDecoders()
        fs.Close()
    End Sub

    ''' <summary>
    ''' A missing file gives an empty entry for every decoder.
    ''' </summary>
    Private Sub LeggiConfigurazione()
        Decoders = Nothing
        If IO.File.Exists(FileConfigurazione) Then
            Decoders = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of Integer, Decoder))(IO.File.ReadAllText(FileConfigurazione))
        End If
        If Decoders Is Nothing Then
            Decoders = New Dictionary(Of Integer, Decoder)
        End If
        For n As Integer = 1 To MaxDecoders
            If Not Decoders.ContainsKey(n) Then
                Decoders.Add(n, New Decoder)
            End If
        Next
    End Sub

    Private Sub MostraDecoders()
        For Each kv In Pannelli
            kv.Value.Descrizione = Decoders(kv.Key).Descrizione
            kv.Value.IndirizzoIp = Decoders(kv.Key).IndirizzoIp
            kv.Value.DecoderAbilitato = Decoders(kv.Key).IndirizzoIp.Trim.Length > 0
        Next
    End Sub

    Private Sub MostraInfo(stato As String)
        StatoInfo = stato
        lblInfo.Text = My.Resources.IT.lblInfo & " " & stato
    End Sub

    ''' <summary>
    ''' Sets the IT strings to the language of My.Settings.Lingua, then every text of the window.
    ''' </summary>
    Private Sub ApplicaLingua()
        My.Resources.IT.Culture = New Globalization.CultureInfo(If(My.Settings.Lingua = "EN", "en", "it"))

        strAttenzione = My.Resources.IT.strAttenzione
        strAttendi = My.Resources.IT.strAttendi
        strDomanda_ContinuareSoloDisponibili = My.Resources.IT.strDomanda_ContinuareSoloDisponibili
        strDomanda_Continuare = My.Resources.IT.strDomanda_Continuare
        strDomanda_Sincronizzare = My.Resources.IT.strDomanda_Sincronizzare
        strDomanda_AggiornaOrario = My.Resources.IT.strDomanda_AggiornaOrario
        strDomanda_ChiusuraProgramma = My.Resources.IT.strDomanda_ChiusuraProgramma
        strAvviso_ImpossibileConnettereDecoder = My.Resources.IT.strAvviso_ImpossibileConnettereDecoder
        strAvviso_ImpossibileConnettereDecoders = My.Resources.IT.strAvviso_ImpossibileConnettereDecoders
        strAvviso_SelezioneDecoders = My.Resources.IT.strAvviso_SelezioneDecoders
        strAvviso_InvioDecoders = My.Resources.IT.strAvviso_InvioDecoders
        strAvviso_OpezioneSessioniChiuse = My.Resources.IT.strAvviso_OpezioneSessioniChiuse
        strAvviso_DataOraDiversa1 = My.Resources.IT.strAvviso_DataOraDiversa1
        strAvviso_DataOraDiversa2 = My.Resources.IT.strAvviso_DataOraDiversa2
        strAvviso_IndirizzoIpUguale = My.Resources.IT.strAvviso_IndirizzoIpUguale

        tsbConnect.Text = My.Resources.IT.tsbConnect
        tsbCancel.Text = My.Resources.IT.tsbCancel
        tsbDisconnect.Text = My.Resources.IT.tsbDisconnect
        tsbEdit.Text = My.Resources.IT.tsbEdit
        tsbSave.Text = My.Resources.IT.tsbSave
        tsbSelectAll.Text = My.Resources.IT.tsbSelectAll
        tsbUnselectAll.Text = My.Resources.IT.tsbUnselectAll
        tsddbLingue.Text = My.Resources.IT.tsddbLingue
        tsmiItaliano.Text = My.Resources.IT.tsmiItaliano
        tsmiInglese.Text = My.Resources.IT.tsmiInglese
        tsbSupport.Text = My.Resources.IT.tsbSupport
        tsbInstruction.Text = My.Resources.IT.tsbInstruction
        tsbAbout.Text = My.Resources.IT.tsbAbout
        btnGetTime.Text = My.Resources.IT.btnGetTime
        btnSetTime.Text = My.Resources.IT.btnSetTime
        btnSync.Text = My.Resources.IT.btnSync
        btnReset.Text = My.Resources.IT.btnReset
        MostraInfo(StatoInfo)

        For Each p In Pannelli.Values
            p.lblLink.Text = My.Resources.IT.lblLink
            p.lblDataRx.Text = My.Resources.IT.lblDataRx
            p.lblRTCC.Text = My.Resources.IT.lblRTCC
            p.lblDescrizione.Text = My.Resources.IT.lblDescrizione
            p.lblIndirizzoIp.Text = My.Resources.IT.lblIndirizzoIp
            p.lblDataOra.Text = My.Resources.IT.lblDataOra
            p.lblTemperatura.Text = My.Resources.IT.lblTemperatura
            p.lblTensione.Text = My.Resources.IT.lblTensione
        Next
    End Sub

    Private Sub tsbEdit_Click(sender As Object, e As EventArgs) Handles tsbEdit.Click
        For Each p In Pannelli.Values
            p.Descrizione_ReadOnly = False
            p.IndirizzoIp_ReadOnly = False
        Next
        tsbSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Copies the panels into Decoders and writes FileConfigurazione, without the connections.
    ''' </summary>
    Private Sub tsbSave_Click(sender As Object, e As EventArgs) Handles tsbSave.Click
        For Each kv In Pannelli
            Decoders(kv.Key).Descrizione = kv.Value.Descrizione
            Decoders(kv.Key).IndirizzoIp = kv.Value.IndirizzoIp
            kv.Value.Descrizione_ReadOnly = True
            kv.Value.IndirizzoIp_ReadOnly = True
        Next
        ' FileConfigurazione is built with backslashes; its folder is the part before the last one.
        IO.Directory.CreateDirectory(FileConfigurazione.Substring(0, FileConfigurazione.LastIndexOf("\")))
        IO.File.WriteAllText(FileConfigurazione, Newtonsoft.Json.JsonConvert.SerializeObject(Decoders.ToDictionary(Function(kv) kv.Key, Function(kv) New With {kv.Value.Descrizione, kv.Value.IndirizzoIp}), Newtonsoft.Json.Formatting.Indented))
        tsbSave.Enabled = False
        MostraDecoders()
    End Sub

    Private Sub tsbSelectAll_Click(sender As Object, e As EventArgs) Handles tsbSelectAll.Click, tsbUnselectAll.Click
        For Each p In Pannelli.Values.Where(Function(x) x.DecoderAbilitato)
            p.DecoderSelezionato = sender Is tsbSelectAll
        Next
    End Sub

    ''' <summary>
    ''' The ticked decoders; with none, strAvviso_SelezioneDecoders shows and the list is empty.
    ''' </summary>
    Private Function Selezionati() As List(Of Integer)
        Dim lista = Pannelli.Where(Function(kv) kv.Value.DecoderAbilitato AndAlso kv.Value.DecoderSelezionato).Select(Function(kv) kv.Key).ToList()
        If lista.Count = 0 Then
            Messaggio(strAvviso_SelezioneDecoders, MessageBoxButtons.OK)
        End If
        Return lista
    End Function

    Private Sub tsbConnect_Click(sender As Object, e As EventArgs) Handles tsbConnect.Click
        Dim lista = Selezionati()
        If lista.Count = 0 Then Return
        Dim propri = Net.Dns.GetHostAddresses(Net.Dns.GetHostName()).Select(Function(a) a.ToString())
        If lista.Any(Function(n) propri.Contains(Decoders(n).IndirizzoIp.Trim)) Then
            Messaggio(strAvviso_IndirizzoIpUguale, MessageBoxButtons.OK)
            Return
        End If
        MostraInfo(strAttendi)
        thConnessione = New Threading.Thread(Sub() Connetti(lista)) With {.IsBackground = True}
        AggiornaComandi()
        thConnessione.Start()
    End Sub

    ''' <summary>
    ''' Runs off the UI thread, since OpenTcpClient waits seconds for the decoder's id.
    ''' </summary>
    Private Sub Connetti(lista As List(Of Integer))
        Dim falliti As New List(Of Integer)
        For Each n In lista
            Dim dt As New ClsDorveTra(CStr(n), Decoders(n).IndirizzoIp, DecoderTcpPort)
            AddHandler dt.RxData, AddressOf DorveTra_RxData
            AddHandler dt.StatoLettore, AddressOf DorveTra_StatoLettore
            AddHandler dt.RispostaConsultaDataOra, AddressOf DorveTra_RispostaConsultaDataOra
            AddHandler dt.RispostaImpostaDataOra, AddressOf DorveTra_RileggiOra
            AddHandler dt.RispostaAzzeraMillisecondi, AddressOf DorveTra_RileggiOra
            AddHandler dt.RispostaResetMemoria, AddressOf DorveTra_RispostaResetMemoria
            Decoders(n).DorveTra = dt
            If Not dt.OpenTcpClient() Then
                Decoders(n).DorveTra = Nothing
                falliti.Add(n)
            End If
        Next
        BeginInvoke(Sub() FineConnessione(lista, falliti))
    End Sub

    Private Sub FineConnessione(lista As List(Of Integer), falliti As List(Of Integer))
        ' Nothing here means the connect was cancelled after it ended.
        If thConnessione Is Nothing Then Return
        thConnessione = Nothing
        For Each n In falliti
            Messaggio(strAvviso_ImpossibileConnettereDecoder & " " & Decoders(n).IndirizzoIp, MessageBoxButtons.OK)
        Next
        If falliti.Count = lista.Count Then
            Messaggio(strAvviso_ImpossibileConnettereDecoders, MessageBoxButtons.OK)
            tsbDisconnect_Click(Nothing, EventArgs.Empty)
        ElseIf falliti.Count > 0 AndAlso Messaggio(strDomanda_ContinuareSoloDisponibili, MessageBoxButtons.YesNo) = DialogResult.No Then
            tsbDisconnect_Click(Nothing, EventArgs.Empty)
        Else
            For Each n In lista.Except(falliti)
                Pannelli(n).Link = True
            Next
            MostraInfo(String.Empty)
            AggiornaComandi()
        End If
    End Sub

    ''' <summary>
    ''' Ends a connect in progress, also one waiting inside OpenTcpClient, and closes what opened.
    ''' </summary>
    Friend Sub tsbCancel_Click(sender As Object, e As EventArgs) Handles tsbCancel.Click
        If thConnessione IsNot Nothing Then
            thConnessione.Abort()
            thConnessione.Join()
            thConnessione = Nothing
        End If
        tsbDisconnect_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub tsbDisconnect_Click(sender As Object, e As EventArgs) Handles tsbDisconnect.Click
        For Each kv In Decoders
            If kv.Value.DorveTra IsNot Nothing Then
                kv.Value.DorveTra.CloseTcpClient()
                kv.Value.DorveTra = Nothing
            End If
            Pannelli(kv.Key).Link = False
            Pannelli(kv.Key).DataRx = False
        Next
        MostraInfo(String.Empty)
        AggiornaComandi()
    End Sub

    Private Function Connesso() As Boolean
        Return Decoders.Values.Any(Function(d) d.DorveTra IsNot Nothing)
    End Function

    ''' <summary>
    ''' While connecting only tsbCancel works; while connected the decoders cannot be edited.
    ''' </summary>
    Private Sub AggiornaComandi()
        Dim inCorso = thConnessione IsNot Nothing
        For Each c As ToolStripItem In ts.Items
            c.Enabled = Not inCorso
        Next
        pnlComandi.Enabled = Not inCorso
        tsbCancel.Enabled = inCorso
        tsbConnect.Enabled = Not inCorso AndAlso Not Connesso()
        tsbDisconnect.Enabled = Not inCorso AndAlso Connesso()
        tsbEdit.Enabled = tsbConnect.Enabled
        tsbSave.Enabled = tsbEdit.Enabled AndAlso Not Pannelli.Values.All(Function(p) p.IndirizzoIp_ReadOnly)
    End Sub

    ''' <summary>
    ''' Events of ClsDorveTra come on its reader thread: azione runs on the UI thread, on the panel
    ''' of the decoder, while sender is still its connection.
    ''' </summary>
    Private Sub SuPannello(sender As Object, azione As Action(Of DorveTraControlPanel))
        If IsDisposed OrElse Not IsHandleCreated Then Return
        BeginInvoke(Sub()
                        Dim n = CInt(DirectCast(sender, ClsDorveTra).Name)
                        If Decoders(n).DorveTra Is sender Then azione(Pannelli(n))
                    End Sub)
    End Sub

    Private Sub DorveTra_RxData(sender As Object)
        SuPannello(sender, Sub(p) p.DataRx = Not p.DataRx)
    End Sub

    Private Sub DorveTra_StatoLettore(sender As Object, s As structStatoLettore)
        SuPannello(sender, Sub(p)
                               p.DataOra = Date.ParseExact(s.Param1 & s.Param2, "yyMMddHHmmss", Globalization.CultureInfo.InvariantCulture).AddMilliseconds(s.Param3).ToString(FormatoDataOra)
                               p.RTCC = s.Param4 <> 0
                               p.Temperatura = s.Param5 & " °C"
                               p.Tensione = (s.Param6 / 10).ToString("0.0") & " V"
                           End Sub)
    End Sub

    ''' <summary>
    ''' The ticked decoders that are connected. With none ticked strAvviso_SelezioneDecoders shows,
    ''' with none of them connected strAvviso_OpezioneSessioniChiuse, and the list is empty.
    ''' </summary>
    Private Function Connessi() As List(Of Integer)
        Dim lista = Selezionati()
        If lista.Count = 0 Then Return lista
        lista = lista.Where(Function(n) Decoders(n).DorveTra IsNot Nothing).ToList()
        If lista.Count = 0 Then
            Messaggio(strAvviso_OpezioneSessioniChiuse, MessageBoxButtons.OK)
        End If
        Return lista
    End Function

    Private Sub btnGetTime_Click(sender As Object, e As EventArgs) Handles btnGetTime.Click
        LeggiOra(Connessi())
    End Sub

    ''' <summary>
    ''' Asks each decoder for its clock, waits a few seconds at most for the replies, shows them
    ''' and warns where decoder and PC differ by more than a second.
    ''' </summary>
    Friend Sub LeggiOra(lista As List(Of Integer))
        dictSyncDateTime = lista.ToDictionary(Function(n) n, Function(n) New SyncDateTime)
        For Each n In lista
            Decoders(n).DorveTra.ConsultaDataOra(Decoders(n).DorveTra.IdLettore)
        Next
        Dim limite = Now.AddSeconds(3)
        Do Until dictSyncDateTime.Values.All(Function(s) s.IsReady) OrElse Now > limite
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Dim letture = dictSyncDateTime
        dictSyncDateTime = Nothing
        For Each kv In letture.Where(Function(x) x.Value.IsReady)
            Pannelli(kv.Key).DataOra = kv.Value.DataOraDecoder.ToString(FormatoDataOra)
            If Math.Abs((kv.Value.DataOraDecoder - kv.Value.DataOraPc).TotalSeconds) > 1 Then
                Messaggio(strAvviso_DataOraDiversa1 & " " & kv.Value.DataOraDecoder.ToString(FormatoDataOra) & vbCrLf & strAvviso_DataOraDiversa2 & " " & kv.Value.DataOraPc.ToString(FormatoDataOra), MessageBoxButtons.OK)
            End If
        Next
    End Sub

    ''' <summary>
    ''' After the question, lavoro runs on the ticked decoders that are connected.
    ''' </summary>
    Private Sub DopoConferma(domanda As String, lavoro As Action(Of List(Of Integer)))
        Dim lista = Connessi()
        If lista.Count > 0 AndAlso Messaggio(domanda, MessageBoxButtons.YesNo) = DialogResult.Yes Then
            lavoro(lista)
        End If
    End Sub

    Private Sub btnSetTime_Click(sender As Object, e As EventArgs) Handles btnSetTime.Click
        DopoConferma(strDomanda_AggiornaOrario, AddressOf ImpostaOra)
    End Sub

    Friend Sub ImpostaOra(lista As List(Of Integer))
        For Each n In lista
            Decoders(n).DorveTra.ImpostaDataOra(Decoders(n).DorveTra.IdLettore)
        Next
    End Sub

    Private Sub btnSync_Click(sender As Object, e As EventArgs) Handles btnSync.Click
        DopoConferma(strDomanda_Sincronizzare, AddressOf Sincronizza)
    End Sub

    ''' <summary>
    ''' A thread per decoder writes the PC's time, then zeroes the milliseconds. Both writes wait on
    ''' SyncTcpWrite, set as the PC clock turns a second, so every decoder starts the same second.
    ''' </summary>
    Friend Sub Sincronizza(lista As List(Of Integer))
        Dim threads = lista.Select(Function(n) New Threading.Thread(Sub()
                                                                      Decoders(n).DorveTra.Sync_ImpostaDataOra()
                                                                      Decoders(n).DorveTra.Sync_GenericWrite({n, ClsDorveTra.eProtocollo.AzzeraMillisecondi})
                                                                  End Sub)).ToList()
        threads.ForEach(Sub(t) t.Start())
        Dim secondo = Now.Second
        Do While Now.Second = secondo
            Threading.Thread.Sleep(1)
        Loop
        SyncTcpWrite = True
        threads.ForEach(Sub(t) t.Join())
        SyncTcpWrite = False
        LeggiOra(lista)
    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        DopoConferma(strDomanda_Continuare, AddressOf AzzeraMemoria)
    End Sub

    Friend Sub AzzeraMemoria(lista As List(Of Integer))
        For Each n In lista
            Decoders(n).DorveTra.ResetMemoria(Decoders(n).DorveTra.IdLettore)
        Next
    End Sub

    ''' <summary>
    ''' After a new time or zeroed milliseconds, the decoder's clock is read again into its panel.
    ''' </summary>
    Private Sub DorveTra_RileggiOra(sender As Object)
        DirectCast(sender, ClsDorveTra).ConsultaDataOra(DirectCast(sender, ClsDorveTra).IdLettore)
    End Sub

    Private Sub DorveTra_RispostaConsultaDataOra(sender As Object, s As structRispostaConsultaDataOra)
        SuPannello(sender, Sub(p) p.DataOra = New Date(2000 + s.Anno, s.Mese, s.Giorno, s.Ore, s.Minuti, s.Secondi, s.Millisecondi).ToString(FormatoDataOra))
    End Sub

    Private Sub DorveTra_RispostaResetMemoria(sender As Object)
        SuPannello(sender, Sub(p) MostraInfo(p.TitoloDecoder & " - " & btnReset.Text))
    End Sub

    Private Sub tsmiItaliano_Click(sender As Object, e As EventArgs) Handles tsmiItaliano.Click, tsmiInglese.Click
        SetLingua(If(sender Is tsmiInglese, eLingue.EN, eLingue.IT))
        ApplicaLingua()
    End Sub

    Private Sub tsbSupport_Click(sender As Object, e As EventArgs) Handles tsbSupport.Click
        Avvia(ProgramAssistance)
    End Sub

    Private Sub tsbInstruction_Click(sender As Object, e As EventArgs) Handles tsbInstruction.Click
        Avvia(DirectoryUtility & "Manuale.pdf")
    End Sub

    ''' <summary>
    ''' Starts the program, or opens the document with the program the system gives it; a missing
    ''' file shows its path.
    ''' </summary>
    Private Sub Avvia(percorso As String)
        If Not IO.File.Exists(percorso) Then
            Messaggio(percorso, MessageBoxButtons.OK)
        ElseIf percorso.EndsWith(ExtEXE) OrElse Environment.OSVersion.Platform <> PlatformID.Unix Then
            Process.Start(percorso)
        Else
            ' Mono tries to run a document instead of handing it to the system, so xdg-open gets
            ' it, with this system's path separator.
            Process.Start("xdg-open", """" & percorso.Replace("\"c, "/"c) & """")
        End If
    End Sub

    Private Sub tsbAbout_Click(sender As Object, e As EventArgs) Handles tsbAbout.Click
        Messaggio(My.Application.Info.ProductName & vbCrLf & My.Application.Info.Version.ToString() & vbCrLf & My.Application.Info.CompanyName, MessageBoxButtons.OK)
    End Sub

    ''' <summary>
    ''' Not while a connect is in progress; after the question, every decoder is closed.
    ''' </summary>
    Private Sub FormMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If thConnessione IsNot Nothing Then
            Messaggio(strAvviso_InvioDecoders, MessageBoxButtons.OK)
            e.Cancel = True
        ElseIf Messaggio(strDomanda_ChiusuraProgramma, MessageBoxButtons.YesNo) = DialogResult.Yes Then
            tsbDisconnect_Click(Nothing, EventArgs.Empty)
        Else
            e.Cancel = True
        End If
    End Sub

End Class
