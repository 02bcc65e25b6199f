''' <summary>
''' Read, set and synchronise the decoders' clocks, reset their memory. The
''' stand-in's clocks start DecoderStandIn.Offset seconds ahead of the PC's.
''' </summary>
Public Class OrologiTests
    Implements IClassFixture(Of DecoderStandIn)

    Private ReadOnly StandIn As DecoderStandIn

    Public Sub New(standIn As DecoderStandIn)
        Me.StandIn = standIn
    End Sub

    <Fact>
    Public Sub OttieniOra_MostraLOraDeiDecoders_EAvvisaDelloScarto()
        Dim f = ApriEConnetti()
        Try
            f.btnGetTime.PerformClick()
            ' One message per connected decoder, each starting with the first discrepancy text.
            ' Only the first also carries the second text, on a line of its own.
            Assert.Equal(2, Messaggi.Count)
            Assert.All(Messaggi, Sub(m) Assert.StartsWith(strAvviso_DataOraDiversa1 & " ", m))
            Assert.Contains(vbCrLf & strAvviso_DataOraDiversa2 & " ", Messaggi(0))
            Assert.InRange(ScartoDalPc(f.Pannelli(2)), DecoderStandIn.Offset - 2, DecoderStandIn.Offset + 1)
            ' Simply reading the time leaves no pending synchronisation data behind.
            Assert.Null(dictSyncDateTime)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub OttieniOra_SenzaSelezione_OSenzaConnessione_Avvisa()
        ScriviConfigurazione(ConfigurazioneDueDecoders())
        Dim f = ApriFormMain()
        Try
            f.btnGetTime.PerformClick()
            f.tsbSelectAll.PerformClick()
            f.btnGetTime.PerformClick()
            f.btnReset.PerformClick()
            ' Get Time with nothing selected warns to select. Once the decoders are selected but
            ' not connected, both Get Time and Reset warn that the sessions are closed.
            Assert.Equal({strAvviso_SelezioneDecoders, strAvviso_OpezioneSessioniChiuse, strAvviso_OpezioneSessioniChiuse}, Messaggi)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub ImpostaOra_SoloDopoLaConferma_RileggeLOra()
        Dim f = ApriEConnetti()
        Try
            ' The mark makes HaStampato look only at lines printed from here on, not at those left
            ' by connecting or by earlier tests.
            StandIn.Segna()
            Risposta = DialogResult.No
            f.btnSetTime.PerformClick()
            Assert.Equal({strDomanda_AggiornaOrario}, Messaggi)
            ' After "No", no decoder gets command 0x03. HaStampato returns False only after its
            ' five-second wait.
            Assert.False(StandIn.HaStampato("command 0x03"))

            Risposta = DialogResult.Yes
            f.btnSetTime.PerformClick()
            ' After "Yes", both decoders get 0x03 and then 0x05, and the time read back brings
            ' panel 3 to within 1.5 seconds of the PC.
            Assert.True(StandIn.HaStampato("Decoder 2: command 0x03", "Decoder 3: command 0x03", "Decoder 2: command 0x05", "Decoder 3: command 0x05"))
            Assert.True(Attendi(Function() Math.Abs(ScartoDalPc(f.Pannelli(3))) < 1.5))
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub Sincronizza_PortaIDecodersAllOraDelPc_SenzaAvvisi()
        Dim f = ApriEConnetti()
        Try
            StandIn.Segna()
            f.btnSync.PerformClick()
            Assert.Equal({strDomanda_Sincronizzare}, Messaggi)
            ' Synchronising sends 0x03 and 0x07 to each decoder and asks only the one question.
            ' Afterwards SyncTcpWrite is off and the clocks match the PC.
            Assert.True(StandIn.HaStampato("Decoder 2: command 0x03", "Decoder 2: command 0x07", "Decoder 3: command 0x03", "Decoder 3: command 0x07"))
            Assert.False(SyncTcpWrite)
            Assert.InRange(ScartoDalPc(f.Pannelli(2)), -1, 1)
            Messaggi.Clear()
            ' With the clocks now in line, Get Time finds no discrepancy to warn about.
            f.btnGetTime.PerformClick()
            Assert.Empty(Messaggi)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub Azzera_AzzeraLaMemoria_ELaRispostaVaInInfo()
        Dim f = ApriEConnetti()
        Try
            ' Unselecting decoder 3 leaves decoder 2 as the only target of Reset.
            f.Pannelli(3).DecoderSelezionato = False
            StandIn.Segna()
            f.btnReset.PerformClick()
            Assert.Equal({strDomanda_Continuare}, Messaggi)
            Assert.True(StandIn.HaStampato("Decoder 2: command 0x08"))
            ' The decoder's reply is shown in the info label, tagged with its decoder and the
            ' button's text.
            Assert.True(Attendi(Function() f.lblInfo.Text.Contains("Decoder 2 - " & f.btnReset.Text)))
            ' Decoder 3 must print no 0x08, and HaStampato waits its full five seconds before
            ' returning False.
            Assert.False(StandIn.HaStampato("Decoder 3: command 0x08"))
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

End Class
