Option Strict On
Option Explicit On
Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class IT
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("EvleLix.IT", GetType(IT).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ottieni Ora.
        '''</summary>
        Friend Shared ReadOnly Property btnGetTime() As String
            Get
                Return ResourceManager.GetString("btnGetTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Azzera.
        '''</summary>
        Friend Shared ReadOnly Property btnReset() As String
            Get
                Return ResourceManager.GetString("btnReset", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Imposta Ora.
        '''</summary>
        Friend Shared ReadOnly Property btnSetTime() As String
            Get
                Return ResourceManager.GetString("btnSetTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Sincronizza.
        '''</summary>
        Friend Shared ReadOnly Property btnSync() As String
            Get
                Return ResourceManager.GetString("btnSync", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Data e Ora:.
        '''</summary>
        Friend Shared ReadOnly Property lblDataOra() As String
            Get
                Return ResourceManager.GetString("lblDataOra", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Data e Ora dalla Connessione:.
        '''</summary>
        Friend Shared ReadOnly Property lblDataRx() As String
            Get
                Return ResourceManager.GetString("lblDataRx", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Descrizione:.
        '''</summary>
        Friend Shared ReadOnly Property lblDescrizione() As String
            Get
                Return ResourceManager.GetString("lblDescrizione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Indirizzo IP:.
        '''</summary>
        Friend Shared ReadOnly Property lblIndirizzoIp() As String
            Get
                Return ResourceManager.GetString("lblIndirizzoIp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Info:.
        '''</summary>
        Friend Shared ReadOnly Property lblInfo() As String
            Get
                Return ResourceManager.GetString("lblInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Link:.
        '''</summary>
        Friend Shared ReadOnly Property lblLink() As String
            Get
                Return ResourceManager.GetString("lblLink", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a RTCC Presente:.
        '''</summary>
        Friend Shared ReadOnly Property lblRTCC() As String
            Get
                Return ResourceManager.GetString("lblRTCC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Temperatura su Modulo:.
        '''</summary>
        Friend Shared ReadOnly Property lblTemperatura() As String
            Get
                Return ResourceManager.GetString("lblTemperatura", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tensione su Modulo:.
        '''</summary>
        Friend Shared ReadOnly Property lblTensione() As String
            Get
                Return ResourceManager.GetString("lblTensione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Attendi....
        '''</summary>
        Friend Shared ReadOnly Property strAttendi() As String
            Get
                Return ResourceManager.GetString("strAttendi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a AVVISO:.
        '''</summary>
        Friend Shared ReadOnly Property strAttenzione() As String
            Get
                Return ResourceManager.GetString("strAttenzione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a !!!!! - ATTENZIONE: decoder è inattivo - !!!!!
        '''Data e Ora - Memorizzato sul Modulo:.
        '''</summary>
        Friend Shared ReadOnly Property strAvviso_DataOraDiversa1() As String
            Get
                Return ResourceManager.GetString("strAvviso_DataOraDiversa1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Data e Ora - Attuale dalla Connessione:.
        '''</summary>
        Friend Shared ReadOnly Property strAvviso_DataOraDiversa2() As String
            Get
                Return ResourceManager.GetString("strAvviso_DataOraDiversa2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Avvio Connessione - Decoder: impossibile connettersi ad indirizzo IP.
        '''</summary>
        Friend Shared ReadOnly Property strAvviso_ImpossibileConnettereDecoder() As String
            Get
                Return ResourceManager.GetString("strAvviso_ImpossibileConnettereDecoder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Avvio Connessione - Decoders: impossibile connettersi ad alcuno!.
        '''</summary>
        Friend Shared ReadOnly Property strAvviso_ImpossibileConnettereDecoders() As String
            Get
                Return ResourceManager.GetString("strAvviso_ImpossibileConnettereDecoders", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Avvio Connessione - Decoder non può assumere l&apos;indirizzo IP uguale al Programma Service.
        '''</summary>
        Friend Shared ReadOnly Property strAvviso_IndirizzoIpUguale() As String
            Get
                Return ResourceManager.GetString("strAvviso_IndirizzoIpUguale", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Invio Decoders - Attendere fine processo.
        '''</summary>
        Friend Shared ReadOnly Property strAvviso_InvioDecoders() As String
            Get
                Return ResourceManager.GetString("strAvviso_InvioDecoders", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Operazione non accettata: sessione chiusa.
        '''</summary>
        Friend Shared ReadOnly Property strAvviso_OpezioneSessioniChiuse() As String
            Get
                Return ResourceManager.GetString("strAvviso_OpezioneSessioniChiuse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Selezionare Decoder.
        '''</summary>
        Friend Shared ReadOnly Property strAvviso_SelezioneDecoders() As String
            Get
                Return ResourceManager.GetString("strAvviso_SelezioneDecoders", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Confermi di Aggiornare Orario del Decoder?.
        '''</summary>
        Friend Shared ReadOnly Property strDomanda_AggiornaOrario() As String
            Get
                Return ResourceManager.GetString("strDomanda_AggiornaOrario", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Vuoi chiudere il programma?.
        '''</summary>
        Friend Shared ReadOnly Property strDomanda_ChiusuraProgramma() As String
            Get
                Return ResourceManager.GetString("strDomanda_ChiusuraProgramma", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Vuoi continuare con questa operazione?.
        '''</summary>
        Friend Shared ReadOnly Property strDomanda_Continuare() As String
            Get
                Return ResourceManager.GetString("strDomanda_Continuare", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Vuoi continuare escludendo indirizzi IP che risultano in use?.
        '''</summary>
        Friend Shared ReadOnly Property strDomanda_ContinuareSoloDisponibili() As String
            Get
                Return ResourceManager.GetString("strDomanda_ContinuareSoloDisponibili", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Confermi di Sincronizzare Orario e Data col Computer?.
        '''</summary>
        Friend Shared ReadOnly Property strDomanda_Sincronizzare() As String
            Get
                Return ResourceManager.GetString("strDomanda_Sincronizzare", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Chi Siamo.
        '''</summary>
        Friend Shared ReadOnly Property tsbAbout() As String
            Get
                Return ResourceManager.GetString("tsbAbout", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Annulla Connessione.
        '''</summary>
        Friend Shared ReadOnly Property tsbCancel() As String
            Get
                Return ResourceManager.GetString("tsbCancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Avvia Connessione.
        '''</summary>
        Friend Shared ReadOnly Property tsbConnect() As String
            Get
                Return ResourceManager.GetString("tsbConnect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Termina Connessione.
        '''</summary>
        Friend Shared ReadOnly Property tsbDisconnect() As String
            Get
                Return ResourceManager.GetString("tsbDisconnect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Modifica.
        '''</summary>
        Friend Shared ReadOnly Property tsbEdit() As String
            Get
                Return ResourceManager.GetString("tsbEdit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Manuale Operativo.
        '''</summary>
        Friend Shared ReadOnly Property tsbInstruction() As String
            Get
                Return ResourceManager.GetString("tsbInstruction", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Salva.
        '''</summary>
        Friend Shared ReadOnly Property tsbSave() As String
            Get
                Return ResourceManager.GetString("tsbSave", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Seleziona tutto.
        '''</summary>
        Friend Shared ReadOnly Property tsbSelectAll() As String
            Get
                Return ResourceManager.GetString("tsbSelectAll", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Supporto.
        '''</summary>
        Friend Shared ReadOnly Property tsbSupport() As String
            Get
                Return ResourceManager.GetString("tsbSupport", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Deseleziona tutto.
        '''</summary>
        Friend Shared ReadOnly Property tsbUnselectAll() As String
            Get
                Return ResourceManager.GetString("tsbUnselectAll", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lingue.
        '''</summary>
        Friend Shared ReadOnly Property tsddbLingue() As String
            Get
                Return ResourceManager.GetString("tsddbLingue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Inglese.
        '''</summary>
        Friend Shared ReadOnly Property tsmiInglese() As String
            Get
                Return ResourceManager.GetString("tsmiInglese", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Italiano.
        '''</summary>
        Friend Shared ReadOnly Property tsmiItaliano() As String
            Get
                Return ResourceManager.GetString("tsmiItaliano", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
