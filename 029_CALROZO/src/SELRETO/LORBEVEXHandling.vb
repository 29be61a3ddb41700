' Holds module-wide state for an SMTP mail client and for a GSM link over a serial port or a TCP
' socket, along with the record types that carry message and modem settings. StartLORBEVEXServer
' replaces the SMTP object. Because that field is declared WithEvents, the three MyMailServer
' handlers follow the new instance. The polling routine calls CheckLORBEVEXListe about once a
' second until CheckLORBEVEXListe_Thread_IsAlive is cleared. The settings loader reports success,
' and State reports 0 for every argument.
Imports FirebirdSql.Data.FirebirdClient

Imports system.net.sockets
Imports System.io.ports

Imports Dart.Snmp.CF20
Imports SnmpSharpNet

Namespace SELRETO
Module LORBEVEXHandling
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on the three MyMailServer handlers attach to
    ''' whatever instance this field holds; assigning a new object detaches them from the old one
    ''' and attaches them to the new one.
    ''' </summary>
    Private WithEvents MyMailServer As New SMTP
    Private LORBEVEXListe As Queue
    Private LORBEVEXResult As ArrayList
    Private eMailStart, IsRunning, Abort As Boolean
    Private GlbNR As Integer
    ''' <summary>
    ''' Two instances of the same record type are kept side by side, one named as the current
    ''' message and one as the configuration.
    ''' </summary>
    Private glbNachricht, glbConfig As structNachricht
    Private CheckLORBEVEXListe_Thread As System.Threading.Thread
    ''' <summary>
    ''' Read by the polling routine only after each pass; once it is set to False the loop stops
    ''' within about one sleep interval plus the time of the current pass.
    ''' </summary>
    Private CheckLORBEVEXListe_Thread_IsAlive As Boolean
    

    Public Sub StartLORBEVEXServer()
        ' Replaces the instance created by the field initializer; through WithEvents, OnResponse,
        ' OnError and OnStatusChange are rewired to this new object.
        MyMailServer = New SMTP
    End Sub
    Public Function LoadLORBEVEXEinstellungen(ByVal Filename As String) As Boolean
        ' Returns True whatever Filename names, so callers see every load as successful.
        Return (True)
    End Function

    ''' <summary>
    ''' Returns 0 for every number passed in.
    ''' </summary>
    Public Function State(ByVal number As Integer) As Integer
        Return (0)
    End Function
    Public Structure GSM_Entry_Struct
        Public Nr As Integer
        Public PhoneNr As String
        Public Messagetext As String
        Public Action As String
        Public BackMessage As String
        Public Timestamp As String
        Public Comment As String
    End Structure
    ''' <summary>
    ''' One record type carries both message content (sender, recipient, subject, body, attachment)
    ''' and transport settings for SMTP, POP3, AT-command dialing and the GSM link.
    ''' </summary>
    Public Structure structNachricht
        Public Typ As String
        Public NR As Integer
        Public Result As Integer
        Public AbsenderName As String
        Public AbsenderEmail As String
        Public ServerIpAdresse As String
        Public ServerPort As Integer
        Public Pop3Server As String
        Public Pop3Port As Integer
        Public UserName As String
        Public Password As String
        Public EmpaengerName As String
        Public Empaenger As String
        Public Subjekt As String
        Public Inhalt As String
        Public Status As Integer
        Public ESMTPServer As Integer
        Public D2Server As String
        Public Init_AT As String
        Public Dial_AT As String
        Public HangUP_AT As String
        Public Nebenstelle As Integer
        Public NebenstelleT As String
        Public Comport As Integer
        Public Anhang As String
        Public UseSSL As Boolean
        Public GSM_TCP As Boolean
        Public GSM_SER As Boolean
        Public GSM_Adresse As String
        Public GSM_PORT As String
        Public GSM_Init1 As String
        Public GSM_Init2 As String
        Public GSM_GetCredit As String
        Public GSM_GetQuality As String
        Public GSM_Dial As String
        Public GSM_Close As String
        Public GSM_ReadBuffer As String
        Public GSM_BackMessage As String

        Public Check_For_Credit As Boolean
        Public Versuche As Integer

    End Structure


    ''' <summary>
    ''' Löst den Abgleich der ausstehenden Meldungen aus
    ''' </summary>
    Public Sub CheckLORBEVEXListe()


    End Sub
    ''' <summary>
    ''' This is the body of the polling thread. It ends when CheckLORBEVEXListe_Thread_IsAlive is false,
    ''' or on any exception, which the empty Catch drops without a trace.
    ''' </summary>
    Public Sub CheckLORBEVEXListe_Thread_Function()

        'have to use a try catch as our thread will be closed with an exception when we are closing our program
        Try

            ' The only ways out are the flag check below or an exception, which the outer Try ends
            ' quietly.
            While (True)

                'This thread will do nothing unless CheckLORBEVEXListe_Thread_IsAlive will be set from the visible part of our code
                'as false. CheckLORBEVEXListe_Thread_IsAlive will be set to false only when we are going to close our program
                CheckLORBEVEXListe()
                ' The flag is read only after a pass, so CheckLORBEVEXListe runs at least once even if
                ' the flag is already false when the thread starts.
                If (CheckLORBEVEXListe_Thread_IsAlive = False) Then
                    Exit While
                End If
                ' The one-second pause sets the polling cadence, so CheckLORBEVEXListe runs at
                ' most about once per second and the exit flag is rechecked at that rate.
                System.Threading.Thread.Sleep(1000)
            End While

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Serial and TCP transports are both declared here, matching the GSM_SER and GSM_TCP flags in
    ''' structNachricht.
    ''' </summary>
    Private WithEvents SerialPort As New SerialPort
    Private SK As System.Net.Sockets.TcpClient
    Private GSM_Stream As System.Net.Sockets.NetworkStream
    ''' <summary>
    ''' VB array bounds are inclusive, so this buffer holds 20481 bytes, indices 0 through 20480.
    ''' </summary>
    Private bBuffer(20480) As Byte
    Private bAnzahl As Integer
    Private GSM_MessageBuffer() As String


    Private Messagebuffer_lastAcess As DateTime
    Private GSM_Beenden As Boolean
    Private GSM_TH As Threading.Thread
    Private pGSM_BinDranFlag As Boolean
    Private GSM_BinDran_LastName As String = ""
    Private GSM_GetCredit_Value As Single = -1
    Private GSM_GetCredit_ValueText As String = ""
    Private ht_GSM As New ArrayList
    Private GSM_Bearbeite_NachrichtenBuffer As Boolean
    Private GSM_SendeNachricht As Boolean
    Private Property GSM_BinDranFlag(THName As String) As Boolean
        Get

        End Get
        Set(value As Boolean)

        End Set
    End Property
    Private Sub GenerateGSMSMSAndSend()

    End Sub

    Public Function GSM_FetchScript(Optional DeleteFlag As Boolean = False) As String

    End Function

    Public Function GSM_Fetch(Optional DeleteFlag As Boolean = False) As String
        Return ""
    End Function
    Public Function GSM_Delete(ByVal DeleteNR As Integer) As Integer


    End Function
    Public Function GSM_rawF(raw As String) As String


    End Function
    Public Function GSM_raw(raw As String) As String


    End Function
    Public Function GSM_GetQuality() As Single


    End Function
    Private Sub GSM_GetCreditThread()


    End Sub

    Public Function GSM_GetCredit(Optional ByRef CreditText As String = "") As Single


    End Function

    Private Function pr_GSM_count() As Integer


    End Function

    Public Function GSM_count() As Integer


    End Function
    Private Function GSM_ClosePort() As Boolean


    End Function
    Private Function GSM_IsPORTOpen() As Boolean


    End Function
    Private Function GSM_OPENPORT() As Boolean


    End Function

    Private Function Buffer_RAW_String(ByVal searchstring As String, ByRef errorstring As String) As String


    End Function
    Private Function Buffer_RAW(ByVal searchstring As String, ByRef errorstring As String) As Boolean


    End Function
    Private Function Buffer_OK_Data(ByRef errorstring As String) As String


    End Function
    Private Function Buffer_OK(ByRef errorstring As String) As Boolean


    End Function

    Private Sub GSM_Send(ss As String)


    End Sub
#Region "GSM_Empfang"
    Private Sub GetBuffer()


    End Sub

    Private Sub GetBuffer_Seriell()

    End Sub

    Private Sub GetBuffer_TCP()

    End Sub
#End Region

    Public Sub GSM_INIT()

    End Sub

    Private Sub GSM_Bearbeite()


    End Sub

    Public Sub GSM_Aktion(ByRef PhoneNR As String, ByRef MText As String, ByRef Eintrag As String, Optional ByVal Zeitstempel As String = "", Optional Comment As String = "")


    End Sub
    Public Sub GSM_Unload()


    End Sub

    Public Sub LeereBuffer()

    End Sub

    Private Sub GenerateSMSAndSend()

    End Sub

    Private Sub GenerateMailAndSend()

    End Sub
    

    Public Function SendSMS(ByVal Absender As String, ByVal EmpaengerNR As String, ByVal Nachricht As String) As Integer


    End Function
    Public Function SendGSMSMS(ByVal Absender As String, ByVal EmpaengerNR As String, ByVal Nachricht As String) As Integer


    End Function
    Public Function SendEmail(ByVal Absender As String, ByVal EmpaengerEmail As String, ByVal Nachricht As String) As Integer


    End Function

    Public Sub MyMailServer_OnResponse(ByVal strResponse As String) Handles MyMailServer.OnResponse
        ' The first three characters are taken as the SMTP reply code; a response shorter than
        ' three characters makes Substring throw ArgumentOutOfRangeException, and Nothing throws
        ' NullReferenceException.
        Select Case strResponse.Substring(0, 3)
            ' For example, "220 service ready" matches here, while "250 OK" falls to Case Else and
            ' is logged as "Unbekannt250", since the code is appended with no separator.
            Case "220"
                SendDebug("Sehr Geehrter NutzName, wir freuen uns Sie als CLient zu begrüssen.")
            Case Else
                SendDebug("Unbekannt" & strResponse.Substring(0, 3))

        End Select
    End Sub
    Public Sub MyMailServer_OnError(ByVal enumError As SMTP.SMTPErrors, ByVal strErrorMsg As String) Handles MyMailServer.OnError


    End Sub

    Public Sub MyMailServer_OnStatusChange(ByVal s As SMTP.SMTPStatus, ByVal strResponse As String) Handles MyMailServer.OnStatusChange


    End Sub

    ''' <summary>
    ''' Both branches of the response handler send their text through this routine.
    ''' </summary>
    Private Sub SendDebug(ByVal Debugtext As String)

    End Sub

End Module
End Namespace
