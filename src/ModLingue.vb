''' <summary>
''' Holds shared message strings, each starting empty. It also saves the chosen language to user
''' settings by its name, reporting success as a Boolean.
''' </summary>
Public Module ModLingue

    Public strAttenzione As String = String.Empty
    Public strAttendi As String = String.Empty
    Public strDomanda_ContinuareSoloDisponibili As String = String.Empty
    Public strDomanda_Continuare As String = String.Empty
    Public strDomanda_Sincronizzare As String = String.Empty
    Public strDomanda_AggiornaOrario As String = String.Empty
    Public strDomanda_ChiusuraProgramma As String = String.Empty
    Public strAvviso_ImpossibileConnettereDecoder As String = String.Empty
    Public strAvviso_ImpossibileConnettereDecoders As String = String.Empty
    Public strAvviso_SelezioneDecoders As String = String.Empty
    Public strAvviso_InvioDecoders As String = String.Empty
    Public strAvviso_OpezioneSessioniChiuse As String = String.Empty
    Public strAvviso_DataOraDiversa1 As String = String.Empty
    Public strAvviso_DataOraDiversa2 As String = String.Empty
    Public strAvviso_IndirizzoIpUguale As String = String.Empty

    ''' <summary>
    ''' Numbering starts at 1, so an unset eLingue variable (0) matches no member.
    ''' </summary>
    Public Enum eLingue
        IT = 1
        EN = 2
    End Enum
    Public Function SetLingua(e As eLingue) As Boolean
        Try
            ' GetName saves the member name, so EN (2) is stored as the text "EN" rather than 2.
            My.Settings.Lingua = [Enum].GetName(GetType(eLingue), e)
            My.Settings.Save()
            Return True
        Catch ex As Exception
            ' Any failure in the assignment or in Save is swallowed and shows only as False.
            Return False
        End Try
    End Function

End Module
