''' <summary>
''' The messages that ClsDorveTra parses, one field per value it reads from a frame.
''' </summary>
Public Structure structGeneric
    Public SM As Byte
    Public Comando As Byte
    Public ID As Byte
    ''' <summary>
    ''' A Byte, an Integer or the firmware text, depending on the message.
    ''' </summary>
    Public Param1 As Object
    Public CHKSUM As Integer
    Public EM As Short
End Structure

Public Structure structTransito
    Public SM As Byte
    Public Comando As Byte
    Public ID As Byte
    Public Param1 As String
    Public Param2 As String
    Public Param3 As Integer
    Public Param4 As Integer
    Public Param5 As Short
    Public Param6 As Short
    Public Param7 As Byte
    Public Param8 As Short
    Public CHKSUM As Integer
    Public EM As Short
End Structure

''' <summary>
''' FormMain joins Param1 to Param2 and parses the result as yyMMddHHmmss, so together they must be
''' twelve digits in exactly that pattern, or ParseExact throws.
''' </summary>
Public Structure structStatoLettore
    Public SM As Byte
    Public Comando As Byte
    Public ID As Byte
    Public Param1 As String
    Public Param2 As String
    ''' <summary>
    ''' Milliseconds added to the time parsed from Param1 and Param2.
    ''' </summary>
    Public Param3 As Integer
    ''' <summary>
    ''' Any non-zero value sets the panel's RTCC flag to True.
    ''' </summary>
    Public Param4 As Byte
    ''' <summary>
    ''' Shown as degrees Celsius, with no conversion.
    ''' </summary>
    Public Param5 As Byte
    ''' <summary>
    ''' Voltage in tenths, divided by 10 for the panel: 120 shows as "12.0 V".
    ''' </summary>
    Public Param6 As Byte
    Public Param7 As Byte
    Public Param8 As Byte
    Public Param9 As Byte
    Public Param10 As Byte
    Public Param11 As Byte
    Public CHKSUM As Integer
    Public EM As Short
End Structure

Public Structure structRispostaMemoriaDisponibile
    Public SM As Byte
    Public Comando As Byte
    Public ID As Byte
    Public MemoriaProcessore As Integer
    Public MemoriaLibera As Integer
    Public CHKSUM As Integer
    Public EM As Short
End Structure

''' <summary>
''' FormMain builds a Date from these fields, so an out-of-range value, such as Mese 0 or
''' Millisecondi 1000, makes that constructor throw.
''' </summary>
Public Structure structRispostaConsultaDataOra
    Public SM As Byte
    Public Comando As Byte
    Public ID As Byte
    ''' <summary>
    ''' Counted from 2000: Anno 7 gives the year 2007.
    ''' </summary>
    Public Anno As Byte
    Public Mese As Byte
    Public Giorno As Byte
    ''' <summary>
    ''' Not passed to the Date that FormMain builds; the weekday comes from the other fields.
    ''' </summary>
    Public GiornoDellaSettimana As Byte
    Public Ore As Byte
    Public Minuti As Byte
    Public Secondi As Byte
    Public Millisecondi As Integer
    Public CHKSUM As Integer
    Public EM As Short
End Structure

Public Structure structRispostaNumeroTransitiMemorizzati
    Public SM As Byte
    Public Comando As Byte
    Public ID As Byte
    Public TransitiPresenti As Short
    Public ProgressivoDa As Integer
    Public ProgressivoA As Integer
    Public CHKSUM As Integer
    Public EM As Short
End Structure

Public Structure structRispostaConsultaImpostazioneSensibilita
    Public SM As Byte
    Public Comando As Byte
    Public ID As Byte
    Public SensibilitaSwitch As Byte
    Public LivelloSensibilita As Byte
    Public CHKSUM As Integer
    Public EM As Short
End Structure

Public Structure structErrore
    Public SM As Byte
    Public Comando As Byte
    Public ID As Byte
    Public MessaggioOrigine As Byte
    Public TipoErrore As Byte
    Public Parametro As Byte
    Public CHKSUM As Integer
    Public EM As Short
End Structure
