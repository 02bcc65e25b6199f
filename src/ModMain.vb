''' <summary>
''' Holds process-wide constants, file paths and shared decoder state, plus two small data classes
''' for decoders and clock comparisons.
''' </summary>
Public Module ModMain
    Public Const ExtJSON As String = ".json"
    Public Const ExtEXE As String = ".exe"
    ''' <summary>
    ''' For company C and product P this gives Documents\C\P\P.json.
    ''' </summary>
    Public ReadOnly FileConfigurazione As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & Application.CompanyName & "\" & Application.ProductName & "\" & Application.ProductName & ExtJSON
    Public Const MaxDecoders As Integer = 10
    Public Const DecoderTcpPort As Integer = 4140
    ''' <summary>
    ''' Starts as Nothing, so it has to be created before any lookup.
    ''' </summary>
    Public Decoders As Dictionary(Of Integer, Decoder) = Nothing
    Public ReadOnly DirectoryUtility As String = Application.StartupPath & "\Utility\"
    Public ReadOnly ProgramAssistance As String = DirectoryUtility & "Supremo.exe"
    Public SyncTcpWrite As Boolean = False
    Public dictSyncDateTime As Dictionary(Of Integer, SyncDateTime) = Nothing

End Module

Public Class Decoder
    Public DorveTra As ClsDorveTra = Nothing
    Public Descrizione As String = String.Empty
    Public IndirizzoIp As String = String.Empty
End Class

Public Class SyncDateTime

    Public IsReady As Boolean = False
    ''' <summary>
    ''' Now is read per instance, so both dates start at creation time.
    ''' </summary>
    Public DataOraDecoder As Date = Now
    Public DataOraPc As Date = Now

End Class
