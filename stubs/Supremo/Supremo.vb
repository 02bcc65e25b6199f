''' <summary>
''' Stand-in for the remote-assistance tool that EvleLix starts as Utility\Supremo.exe: it only
''' tells that it started.
''' </summary>
Module Supremo

    Sub Main()
        System.Console.WriteLine("Remote-assistance stand-in started")
    End Sub

End Module
