''' <summary>
''' Checks what the window shows at start-up. With a configuration naming only decoder 2, and the
''' language set to Italian, a panel exists for every slot up to MaxDecoders, but only decoder 2 is
''' enabled and shows its title, description and address. Without a configuration file, every
''' decoder has an empty address and no panel is enabled.
''' </summary>
Public Class AvvioTests

    <Fact>
    Public Sub Avvio_MostraIDecodersDelFileDiConfigurazioneInItaliano()
        ScriviConfigurazione("{""2"":{""Descrizione"":""Arrivo"",""IndirizzoIp"":""127.0.0.2""}}")
        ImpostaLingua("IT")
        Dim f = ApriFormMain()
        Try
            Assert.Equal(MaxDecoders, f.Pannelli.Count)
            Assert.Equal("Decoder 2", f.Pannelli(2).TitoloDecoder)
            Assert.Equal("Arrivo", f.Pannelli(2).Descrizione)
            Assert.Equal("127.0.0.2", f.Pannelli(2).IndirizzoIp)
            Assert.True(f.Pannelli(2).DecoderAbilitato)
            Assert.False(f.Pannelli(3).DecoderAbilitato)
            Assert.Equal("Avvia Connessione", f.tsbConnect.Text)
            Assert.Equal("Indirizzo IP:", f.Pannelli(2).lblIndirizzoIp.Text)
            ' Opening FormMain this way must leave no FormStartup window among the open forms.
            Assert.False(Application.OpenForms.OfType(Of FormStartup).Any())
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub Avvio_SenzaFileDiConfigurazione_DecodersVuoti()
        ' Deleting the file first makes the result independent of whatever an earlier test wrote
        ' there.
        IO.File.Delete(FileConfigurazione)
        Dim f = ApriFormMain()
        Try
            Assert.Equal(MaxDecoders, Decoders.Count)
            Assert.All(Decoders.Values, Sub(d) Assert.Equal(String.Empty, d.IndirizzoIp))
            Assert.All(f.Pannelli.Values, Sub(p) Assert.False(p.DecoderAbilitato))
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

End Class
