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
    ''' Every message box of the window goes through here, with strAttenzione as its title.
    ''' </summary>
    Friend Shared Messaggio As Func(Of String, MessageBoxButtons, DialogResult) = Function(testo, pulsanti) MessageBox.Show(testo, strAttenzione, pulsanti)

    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fs As New FormStartup
        fs.Start()
        ApplicaLingua()
        fs.Info = strAttendi
        LeggiConfigurazione()
        For n As Integer = 1 To MaxDecoders
            Dim p As New DorveTraControlPanel With {.TitoloDecoder = "Decoder " & n}
            Pannelli.Add(n, p)
            flpDecoders.Controls.Add(p)
        Next
        ApplicaLingua()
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

End Class
