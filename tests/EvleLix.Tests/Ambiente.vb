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

    Sub ChiudiFormMain(f As FormMain)
        EvleLix.My.MyProject.Forms.FormMain = Nothing
    End Sub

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
