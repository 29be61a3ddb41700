' Namen, die der Text-Report (FrmTxtReport) aus seiner Programmversion mitbringt. Dieses Programm
' führt keine fremden Geräte und keine Geräte-Benutzer; der Report zeigt alle Zeilen.
Partial Public Module ModGlobal
    ' Ordner des Programms, ohne Trennzeichen am Ende
    Public ReadOnly Property PfadExe() As String
        Get
            Return If(m_appPath, "").TrimEnd("\"c, "/"c)
        End Get
    End Property

    ' Dateinamen der Protokolle, die der Text-Report nach Segment öffnet
    Public FilenameSysLog As String = "SysLog.txt"
    Public FilenameFehlerLog As String = "ErrLog.txt"
    Public FilenameMeldung As String = "Meldungen.txt"
    Public FilenameMeldungXML As String = "Meldungen.xml"
    Public FilenameGeraeteLog As String = "Geraete.txt"
    Public FilenameError As String = "ErrLog.txt"

    ' Fenstertitel und Meldungen des Text-Reports
    Public RESO_OBJ As String = "Meldeprotokoll"
    Public RESO_OBJ2 As String = "Meldeprotokoll (Archiv)"
    Public RESO_OBJ3 As String = "Meldestatistik"
    Public RESO_OBJ4 As String = "Meldestatistik (Archiv)"
    Public RESO_OBJ5 As String = "Datei kann nicht gelesen werden"
    Public RESO_OBJ6 As String = "Text-Report"
    Public RESO_OBJ52 As String = "Protokoll"
    Public RESO_OBJ53 As String = "Protokoll (Archiv)"
    Public OWOW_OBJ As String = "Datei nicht gefunden"

    ' Segment einer Entwickler-Nachricht
    Public Const ELO_DEVELOPER As Integer = 99
    ' leere Zeile für ausgefilterte Einträge
    Public gNix As String = ""
    Public ActiveUserInternalPos As Integer
    Public SystemuserId As Integer

    ''' <summary>
    ''' Schreibt einen Fehler mit Zeit in die Datei im Programmordner.
    ''' </summary>
    Public Sub EventlogSchreiben(ByVal Text As String, ByVal Datei As String)
        Try
            IO.File.AppendAllText(IO.Path.Combine(PfadExe, Datei), Now.ToString & " " & Text & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub
End Module

' Geräte, deren Zeilen der Text-Report ausfiltert: keine (die Kennung kommt in keiner Zeile vor).
Public Module CalrozoMeasureDevice
    Public DeviceId As Integer
    Public UserDevice() As String = {ChrW(1)}
    Public UserId() As String = {ChrW(1)}
End Module

' Anmeldestufe für den Text-Report: 0 zeigt alle Zeilen.
Public Module CalrozoUsers
    Public UserLogInLevel As Integer
    Public UserName() As String = {""}
End Module
