' Defines the data and shared state for sending messages over several channels: e-mail through an
' SMTP client object, dial-up and fax settings, and SMS through a GSM modem reached over either a
' serial port or TCP. One structure, structNachricht, carries both the channel settings and the
' contents of a message, and the module keeps two instances of it, glbNachricht and glbConfig.
' Further fields are named for a list, a thread, a modem stream, a byte buffer with its count, and
' a cached credit value. Because a Module's fields are shared, the whole program has one copy of
' each.
Imports CALROZO.SELRETO.CALROZOMailHandler
Imports System.IO.Ports
Imports CALROZO.SELRETO.Sprachen


Namespace SELRETO
Module LORBEVEXHandling
    ''' <summary>
    ''' Mixes settings for every channel with the recipient, subject, body, status and retry count
    ''' of a message. The same type therefore serves both as a configuration record and as a single
    ''' queued message.
    ''' </summary>
    Public Structure structNachricht
        Dim Typ As String

        Dim NR As Integer
        Dim Result As Integer

        'für EMAIL

        Dim AbsenderName As String
        Dim AbsenderEmail As String
        Dim ServerIpAdresse As String
        Dim ServerPort As Integer    'smtp


        Dim Pop3Server As String
        Dim Pop3Port As Integer

        Dim UserName As String 'smtp
        Dim Password As String 'smtp


        Dim EmpaengerName As String
        Dim Empaenger As String ' Emailadresse
        Dim Subjekt As String ' Betreff
        Dim Inhalt As String 'Textinhalt

        Dim Status As Integer ' in Bearbeitung | abgeschlossen | Fehler | Aufzuzeichnen


        'DFÜ
        Dim ESMTPServer As Integer
        Dim D2Server As String
        Dim Init_AT As String
        Dim Dial_AT As String
        Dim HangUP_AT As String
        Dim Nebenstelle As Integer
        Dim NebenstelleT As String
        Dim Comport As Integer

        'FAX

        Dim Anhang As String
        Dim UseSSL As Boolean

        'GSM / Handy
        Dim GSM_TCP As Boolean 'seltene Geräte lassen sich via TCP ansprechen
        Dim GSM_SER As Boolean '95% sind Serielle GSM Modems

        Dim GSM_Adresse As String 'Z.b Teltonika 192.168.10.90     [z.b. WavecomMulti]
        ''' <summary>
        ''' Held as text, unlike the Integer ServerPort and Pop3Port, so it must be parsed before it
        ''' can be used as a numeric TCP port.
        ''' </summary>
        Dim GSM_PORT As String 'Z.B Teltonika 10000,              [z.b. WavecomMulti]

        Dim GSM_Init1 As String  '&F X4         | ATE0Q0&D0        ['Echo deaktivieren & *wieder zurückgesetzt]
        Dim GSM_Init2 As String  '+CMGF=1       | AT+CMEE=1        [Textmodus aktivieren & +CMEE Enhanced Error Report
        Dim GSM_GetCredit As String  '+CUSD=1,*100#'+CUSD=1,"100"   [Prüfe auf Restcredit]
        Dim GSM_GetQuality As String 'nicht notwendig               [Signalqualität wäre auch interesant]
        Dim GSM_Dial As String 'nicht notwendig Connect bzw ggf Secondary Chart       [Verbindungsaufbau]
        Dim GSM_Close As String 'nicht notwendig Set Blue         [Trennen]

        Dim GSM_ReadBuffer As String  '"+CMGR=0"    |  +CMGL="ALL"  [Autom. neue UNREAD Messages holen (GSM Fetch immer sehr stark)]
        Dim GSM_BackMessage As String '"OK"         |  "OK"         [Erfolgsmeldung ab dem ein RDY gemeldet wird]

        Dim Check_For_Credit As Boolean
        Dim Versuche As Integer

    End Structure

    ''' <summary>
    ''' Declared As Object, so member access on these fields is late-bound and type mismatches only
    ''' show up at run time.
    ''' </summary>
    Dim LORBEVEXListe As Object
    Dim LORBEVEXResult As Object

    ''' <summary>
    ''' Created when the module is first used, as a New instance; the MyMailServer_On* subs below
    ''' take this class's SMTPErrors and SMTPStatus types as parameters.
    ''' </summary>
    Private WithEvents MyMailServer As New SMTP()
    Dim eMailStart As Boolean = False
    Dim IsRunning As Boolean

    Dim Abort As Boolean

    Dim GlbNR As Integer = 0
    Dim glbNachricht As structNachricht

    Dim glbConfig As structNachricht

    Dim CheckLORBEVEXListe_Thread As Object
    Dim CheckLORBEVEXListe_Thread_IsAlive As Boolean = False


    Private WithEvents SerialPort As New System.IO.Ports.SerialPort


    Public Sub StartLORBEVEXServer()


    End Sub

    Function LoadLORBEVEXEinstellungen(ByVal Filename As Object) As Boolean
        LoadLORBEVEXEinstellungen = True
    End Function

    Function State(ByVal number As Integer) As Integer
        State = 0
    End Function

    Public Sub CheckLORBEVEXListe()
    End Sub

    Public Sub CheckLORBEVEXListe_Thread_Function()

    End Sub

    Dim SK As Object

    Dim GSM_Stream As Object

    ''' <summary>
    ''' In VB the array bound is the upper index, so Byte(20480) allocates 20481 bytes, indices 0
    ''' through 20480.
    ''' </summary>
    Dim bBuffer As Object = New Byte(20480) {}


    Dim bAnzahl As Integer


    Dim GSM_MessageBuffer As Object


    ''' <summary>
    ''' Until assigned, this holds DateTime.MinValue, so an age computed from it before the first
    ''' access comes out very large.
    ''' </summary>
    Dim Messagebuffer_lastAcess As DateTime
    Dim GSM_Beenden As Boolean = False
    Dim GSM_TH As Object
    Dim pGSM_BinDranFlag As Boolean = False


    Dim GSM_BinDran_LastName As Object = ""

    Private Property GSM_BinDranFlag(ByVal THName As Object) As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Describes one SMS entry. The parameter names of GSM_Aktion (PhoneNR, MText, Zeitstempel,
    ''' Comment) mirror PhoneNr, Messagetext, Timestamp and Comment here.
    ''' </summary>
    Public Structure GSM_Entry_Struct
        Dim Nr As Integer
        Dim PhoneNr As String
        Dim Messagetext As String
        Dim Action As String ' Delete | Send(was wird gesendet)
        Dim BackMessage As String
        Dim Timestamp As String
        Dim Comment As String
    End Structure

    Dim GSM_GetCredit_Value As Single = -1 ' -1 abrufen|0 Abruf starten #ABC abruf Fehler | #C5 abruf erfolgt

    ''' <summary>
    ''' Text companion to GSM_GetCredit_Value; GSM_GetCredit likewise returns a Single and can pass
    ''' text back through its ByRef CreditText parameter.
    ''' </summary>
    Dim GSM_GetCredit_ValueText As Object = "" ' -1 abrufen|0 Abruf starten #ABC abruf Fehler | #C5 abruf erfolgt

    ''' <summary>
    ''' Typed as Object while holding an ArrayList, so its items are untyped and any structure added
    ''' to it is boxed.
    ''' </summary>
    Dim ht_GSM As Object = New ArrayList

    Dim GSM_Bearbeite_NachrichtenBuffer As Boolean

    Dim GSM_SendeNachricht As Boolean
    Private Sub GenerateGSMSMSAndSend()

    End Sub

    ''' <summary>
    ''' DeleteFlag is optional and defaults to False, so callers that omit it use the non-deleting
    ''' form; GSM_Fetch has the same signature.
    ''' </summary>
    Function GSM_FetchScript(Optional ByVal DeleteFlag As Boolean = False) As String

    End Function


    Function GSM_Fetch(Optional ByVal DeleteFlag As Boolean = False) As String

    End Function

    Function GSM_Delete(ByVal DeleteNR As Integer) As Integer

    End Function

    Function GSM_rawF(ByVal raw) As String

    End Function

    Function GSM_raw(ByVal raw) As String

    End Function

    Function GSM_GetQuality() As Single
    End Function

    Private Sub GSM_GetCreditThread()

    End Sub

    Function GSM_GetCredit(Optional ByRef CreditText As String = "") As Single

    End Function
    Private Function pr_GSM_count() As Integer

    End Function

    Function GSM_count() As Integer

    End Function

    Private Function GSM_ClosePort() As Boolean
        GSM_ClosePort = True

    End Function

    Private Function GSM_IsPORTOpen() As Boolean
        GSM_IsPORTOpen = True
    End Function

    Private Function GSM_OPENPORT() As Boolean
        GSM_OPENPORT = True
    End Function


    Private Function Buffer_RAW_String(ByVal searchstring As String, ByRef errorstring As String) As String

    End Function


    Private Function Buffer_RAW(ByVal searchstring As String, ByRef errorstring As String) As Boolean
        Buffer_RAW = True
    End Function

    Private Function Buffer_OK_Data(ByRef errorstring As String) As String

    End Function


    Private Function Buffer_OK(ByRef errorstring As String) As Boolean
        Buffer_OK = True
    End Function
    Private Sub GSM_Send(ByVal ss)

    End Sub


    Private Sub GetBuffer()
    End Sub

    Private Sub GetBuffer_Seriell()

    End Sub

    Private Sub GetBuffer_TCP()

    End Sub

    Public Sub GSM_INIT()

    End Sub

    Private Sub GSM_Bearbeite()

    End Sub


    ''' <summary>
    ''' The first three parameters are ByRef, so the sub can overwrite the caller's variables.
    ''' Zeitstempel and Comment default to empty strings when omitted.
    ''' </summary>
    Sub GSM_Aktion(ByRef PhoneNR As String, ByRef MText As String, ByRef Eintrag As String, Optional ByVal Zeitstempel As String = "", Optional ByVal Comment As String = "")

    End Sub

    Public Sub GSM_Unload()


    End Sub

    Public Sub LeereBuffer()

    End Sub


    Private Sub GenerateSMSAndSend()

    End Sub

    Private Sub GenerateMailAndSend()

    End Sub

    ''' <summary>
    ''' Parameters without an As clause are typed Object, so any value type passed to SendSMS,
    ''' SendGSMSMS or SendEmail is boxed and bound late.
    ''' </summary>
    Function SendSMS(ByVal Absender, ByVal EmpaengerNR, ByVal Nachricht) As Integer

    End Function

    Function SendGSMSMS(ByVal Absender, ByVal EmpaengerNR, ByVal Nachricht) As Integer

    End Function

    Function SendEmail(ByVal Absender, ByVal EmpaengerEmail, ByVal Nachricht) As Integer

    End Function

    Public Sub MyMailServer_OnResponse(ByVal strResponse)

    End Sub
    ''' <summary>
    ''' Takes the error text and an SMTP.SMTPErrors value, matching the error event signature of the
    ''' SMTP class held in MyMailServer.
    ''' </summary>
    Public Sub MyMailServer_OnError(ByVal strErrorMsg As String, ByVal enumError As CALROZO.SELRETO.SMTP.SMTPErrors)

    End Sub

    Public Sub MyMailServer_OnStatusChange(ByVal s As CALROZO.SELRETO.SMTP.SMTPStatus)

    End Sub

    Private Sub SendDebug(ByVal Debugtext)

    End Sub
End Module
End Namespace
