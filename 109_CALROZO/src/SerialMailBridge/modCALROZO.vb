' Declares shared state for connecting a serial port to a mail sender: a record for reply data, a
' record for mail settings, and module-level fields for flags, buffers and modem details. Each
' field exists once and is shared by all code in the module. The WithEvents fields let methods
' with Handles clauses receive the events of the mail sender and the serial port.
Imports CALROZO
#Region "Imports"
#Region "Imports "


Imports SerialMailBridge.MailPortModule
Imports CALROZO.ModGlobal.GlobalVariables
Imports System.Globalization.CultureInfo

#End Region
#End Region
Namespace Global.SerialMailBridge
	Module MailPortModule
#Region "Variablen "

#Region "Klassen + Strukturen"
#Region "Treiberdaten"
    ''' <summary>
    ''' Fields declared with Dim in a structure are public, so callers set and read each reply field
    ''' directly.
    ''' </summary>
    Public Structure ReplyBlock

        Dim ReplyCode As Integer
        Dim SenderName As String
        Dim RecipientName As String
        Dim ReplyText As String
        Dim StatusText As String
        Dim ErrorText As String
        Dim RawLine As String
    End Structure

#End Region

#Region "Struktur Treiberdatei"
''' <summary>
''' As a value type, assigning one MailSettings variable to another copies every field, so a later
''' edit to one copy does not change the other.
''' </summary>
Public Structure MailSettings
        Dim ServerHost As String
        Dim ServerPort As Int32
        Dim ConnectTimeout As Integer
        Dim UserName As String
        Dim Password As String
        Dim SenderAddress As String
        Dim RetryLimit As Integer
        Dim SenderName As String
        Dim BufferSize As Integer
        Dim ReplyTo As String
        Dim ToAddress As String
        Dim CcAddress As String
        Dim BccAddress As String
        Dim Subject As String
        Dim MessageBody As String
        Dim BodyFormat As Integer
        Dim Priority As Integer
        Dim Attachment1 As String
        Dim Attachment2 As String
        Dim FooterText As String
        Dim HeaderText As String
        Dim MaxAttachments As Int32
        Dim SignatureText As String
        Dim TotalSize As Integer
        Dim CharSet As String
        Dim UseSsl As Boolean
        Dim RequireAuth As Boolean
        Dim SendHtml As Boolean
        Dim ContentType As String
        Dim MimeVersion As String
        Dim TemplateName As String
        Dim Locale As String
        Dim ProxyHost As String
        Dim ProxyUser As String
        Dim ProxyPassword As String
        Dim CertificatePath As String
        Dim LogFilePath As String
        Dim ErrorMessage As String
        Dim IsDeliveryReceipt As Boolean
        Dim DeliveryRetries As Integer
    End Structure

#End Region
#End Region

    ''' <summary>
    ''' The New clause creates the sender along with the module, so it exists before any handler
    ''' runs.
    ''' </summary>
    Dim WithEvents MyMailServer As New MailSender
    Dim Telefone As Object
    Dim OldObject As Object
    Dim KeyKnown As Boolean = False
    Dim MailBusy As Boolean
    Dim StatusMail As Boolean
    Dim ErrorCodeMail As Integer = 0
    Dim Receipt As MailSettings
    Dim ReceiptTemp As MailSettings
    Dim ReceiptString As Object
    Dim ReceiptOK As Boolean = False
    ''' <summary>
    ''' The port starts closed, so its settings must be set before Open is called.
    ''' </summary>
    Dim WithEvents SerialPort As New System.IO.Ports.SerialPort
    Dim ByteBufferEmp As Object
    Dim TelegrStringRes As Object
    ''' <summary>
    ''' The upper bound 20480 gives 20481 zero-filled bytes; because the field is typed Object, code
    ''' reaches the buffer through late binding or a cast.
    ''' </summary>
    Dim SndRcvBuffer As Object = New Byte(20480) {}
    Dim WaitForAnswer As Integer
    Dim ByteCommand As Object
    Dim TelegrTime As Date
    Dim TimeOut As Boolean = False
    Dim SendString As Object
    Dim InitOK As Boolean = False
    Dim ModemVersion As Object = ""
    Dim CSQ As Single = -1
    Dim ModemQuality As Object = ""
    Dim SimNumbers As Object = New System.Collections.ArrayList
    Dim ModemFound As Boolean
    Dim ModemLastTry As Boolean


#End Region

End Module
End Namespace
