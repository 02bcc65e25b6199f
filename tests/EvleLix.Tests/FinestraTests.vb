''' <summary>
''' Language, remote assistance, manual, about and closing.
''' </summary>
Public Class FinestraTests

    <Fact>
    Public Sub Lingua_IngleseEPoiItaliano_CambiaOgniTesto_ERestaAlRiavvio()
        ImpostaLingua("IT")
        Dim f = ApriFormMain()
        Try
            ' English switches every text at once: toolbar, buttons, panel labels and the shared
            ' message strings.
            f.tsmiInglese.PerformClick()
            Assert.Equal("Start Connection", f.tsbConnect.Text)
            Assert.Equal("Reset", f.btnReset.Text)
            Assert.Equal("Module Voltage:", f.Pannelli(10).lblTensione.Text)
            Assert.Equal("Select Decoder", strAvviso_SelezioneDecoders)
        Finally
            ChiudiFormMain(f)
        End Try
        ' Reload rereads the stored settings, so the assertion proves the choice was saved and not
        ' only held in memory.
        EvleLix.My.MySettings.Default.Reload()
        Assert.Equal("EN", EvleLix.My.MySettings.Default.Lingua)
        f = ApriFormMain()
        Try
            Assert.Equal("Languages", f.tsddbLingue.Text)
            f.tsmiItaliano.PerformClick()
            Assert.Equal("Lingue", f.tsddbLingue.Text)
            Assert.Equal("Tensione su Modulo:", f.Pannelli(10).lblTensione.Text)
            Assert.Equal("Selezionare Decoder", strAvviso_SelezioneDecoders)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub SupportoEManuale_AvvianoIFileDiUtility_OMostranoIlPercorsoMancante()
        ' DirectoryUtility is written with backslashes, so it is turned into a path the file
        ' system here understands before the folder is checked or deleted.
        Dim utility = DirectoryUtility.Replace("\", "/")
        If IO.Directory.Exists(utility) Then IO.Directory.Delete(utility, True)
        Dim f = ApriFormMain()
        Try
            f.tsbSupport.PerformClick()
            f.tsbInstruction.PerformClick()
            ' Without the folder, each button reports the missing path: ProgramAssistance for
            ' support, then the manual's full path.
            Assert.Equal({ProgramAssistance, DirectoryUtility & "Manuale.pdf"}, Messaggi)
            Messaggi.Clear()
            IO.Directory.CreateDirectory(utility)
            IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(FinestraTests).Assembly.Location), "Supremo.exe"), utility & "Supremo.exe")
            IO.File.WriteAllText(utility & "Manuale.pdf", "%PDF-1.4")
            f.tsbSupport.PerformClick()
            f.tsbInstruction.PerformClick()
            ' No messages means both files were started, with no path reported.
            Assert.Empty(Messaggi)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub Informazioni_MostraProdottoVersioneEAzienda()
        Dim f = ApriFormMain()
        Try
            f.tsbAbout.PerformClick()
            Dim info = EvleLix.My.MyProject.Application.Info
            ' The about box is a single message holding the product name, version and company on
            ' separate lines.
            Assert.Equal({info.ProductName & vbCrLf & info.Version.ToString() & vbCrLf & info.CompanyName}, Messaggi)
        Finally
            ChiudiFormMain(f)
        End Try
    End Sub

End Class
