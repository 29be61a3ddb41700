''' <summary>
''' Ein Eintrag der Whitelist (cWhiteList.ReadClients liest ihn aus Whitelist.CFG).
''' Ein neuer, nicht eingelesener Client ist nicht gültig: dann prüft die Whitelist nichts.
''' </summary>
Public Class claClient
    Public AccessLevel As String = ""
    Public Enabled As Boolean
    Public IP4 As String = ""
    Public Kennwort As String = ""
    Public Name As String = ""
    Public Username As String = ""
    ' MAC-Adressen: Schlüssel je 2 Zeichen, Wert 1 Zeichen (Whitelist.CFG "MAC_Adresse" in 3er-Gruppen)
    Public MAC_Adress As New Dictionary(Of String, Char)
    ' MAC, mit der der Client zuletzt eingecheckt hat
    Public AktMac As String = ""
    ' zuletzt vergebenes Recht (z.B. "Einchecken")
    Public Rechte As String = ""

    Public ReadOnly Property IsValid() As Boolean
        Get
            Return IP4.Trim.Length > 0
        End Get
    End Property

    Public Sub GiveRights(ByVal Recht As String)
        Rechte = Recht
    End Sub
End Class
