''' <summary>
''' IP-Hilfen der Whitelist (cWhiteList.IsValid).
''' </summary>
Public Module Net_IP_Info
    ''' <summary>
    ''' IPv4-Adresse als Zahl in Netzwerk-Bytefolge, wie SendARP sie erwartet.
    ''' </summary>
    Public Function ToInt(ByVal IP As System.Net.IPAddress) As UInteger
        Return BitConverter.ToUInt32(IP.GetAddressBytes, 0)
    End Function

    ''' <summary>
    ''' MAC-Adresse zu einer IP aus der ARP-Tabelle des Systems (/proc/net/arp), im Format
    ''' "AA-BB-CC-DD-EE-FF"; "" wenn unbekannt.
    ''' </summary>
    Public Function GetMAC(ByVal IP As String) As String
        Try
            If Not IO.File.Exists("/proc/net/arp") Then Return ""
            For Each Zeile As String In IO.File.ReadAllLines("/proc/net/arp")
                Dim Spalten() As String = Zeile.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If Spalten.Length > 3 AndAlso Spalten(0) = IP.Trim Then Return Spalten(3).Replace(":", "-").ToUpper
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function
End Module
