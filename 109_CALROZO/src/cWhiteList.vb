' Keeps an in-memory table of clients keyed by their IPv4 string, filled from an XML file by
' ReadClients, and answers access questions against it. IsValid accepts a known, enabled client
' and, where that client has MAC entries, compares the ARP-resolved MAC and the value from
' Net_IP_Info.GetMAC against them. The GetRights_* wrappers each read one fixed character position
' of the client's AccessLevel through GetRightsFor. Unknown addresses get a newly constructed
' claClient from GetClient, and the callers' checks on its IsValid and Enabled decide the result.
Imports SnmpSharpNet
Imports CALROZO.cla3desVerschlüsselung
Imports System.IO
Imports System.Security.Cryptography

Public Class cWhiteList
    Private dctClientIP As New Dictionary(Of String, CALROZO.claClient)
    Private ReadOnly key As Byte() = {0, 0, 0, 0, 0, 0, 0, 0}
    Private ReadOnly iv As Byte() = {0, 0, 0, 0, 0, 0, 0, 0}
    Private tdes As CALROZO.cla3desVerschlüsselung
    ''' <summary>
    ''' Match flags written by IsValid: ok records that some MAC comparison succeeded, and ok2
    ''' records that the GetMAC value already matched so later entries are not compared against it
    ''' again.
    ''' </summary>
    Private ok, ok2 As Boolean
    ''' <summary>
    ''' Windows IP Helper call that resolves DestIP to a hardware address. It fills pMacAddr and
    ''' sets PhyAddrLen to the number of bytes written.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("iphlpapi.dll", _
        CharSet:=System.Runtime.InteropServices.CharSet.Ansi, _
        ExactSpelling:=True, SetLastError:=True)> _
    Public Shared Function SendARP(ByVal DestIP As UInteger, _
              ByVal SrcIP As UInteger, ByVal pMacAddr() As Byte, _
              ByRef PhyAddrLen As Integer) As Integer

    End Function

    ''' <summary>
    ''' Returns False for a client that is not valid or not enabled. Returns True when the client
    ''' has no MAC entries, or when one of the MAC comparisons below succeeds.
    ''' </summary>
    Public Function IsValid(ByVal AdressIP As String) As Boolean
        AdressIP = Trim(AdressIP)
        Dim c As claClient
        c = GetClient(AdressIP)
        If c.IsValid Then
            'ok
        Else
            Return False
        End If

        Dim RemoteMACAddr() As Byte
        ' IPAddress.Parse throws on a malformed string, so an address that matched a dictionary
        ' key but is not a parseable IP raises an exception here.
        Dim DestIP As UInteger = ToInt(IPAddress.Parse(AdressIP))

        Dim mac As String

        ok = False
        ok2 = False
        If c.IsValid = False Then Return True ' Defaultmäßig ist alles erlaubt (whitelist!)
        If c.Enabled = False Then Return False


        Dim MACADDRESS As String

        Dim Chars As Char()
        Dim cI As Integer
        Dim PSearch As String

        ' nur, wenn auch eine MAC angegeben ist!
        If Trim(c.MAC_Adress.Count) > 0 Then
            ' Six bytes is an Ethernet MAC. PhyAddrLen passes this buffer size into SendARP and
            ' comes back as the length actually filled.
            RemoteMACAddr = New Byte(5) {}
            Dim PhyAddrLen As Integer = RemoteMACAddr.Length

            ' BitConverter.ToString renders the ARP bytes as uppercase hex pairs joined by
            ' hyphens, so bytes 0A 1B give "0A-1B".
            ShadowerOK:
            ' Get the mac-Adress  
            SendARP(DestIP, 0, RemoteMACAddr, PhyAddrLen)
10:         mac = BitConverter.ToString(RemoteMACAddr, 0, PhyAddrLen)

20:
            ' überprüfen, ob MAC in der Liste vorkommt
            ' entweder Direkt: MACADDRESS
            ' Oder nach W-LAN eingebucht, dann MACADDRESS (die der SNMP-Shadower liefert)

            MACADDRESS = Net_IP_Info.GetMAC(c.IP4)
30:         ok = False : ok2 = False
            ' Mal prüfen, ob gerade dieser PC damit arbeitet und dann auch einchecken
40:         If UCase(MACADDRESS) = UCase(mac) Then
                ' If the address from GetMAC equals the ARP result, ignoring case, this machine is
                ' taken as the one in use. Its MAC is stored, check-in rights are granted, and
                ' both flags are set.
                c.AktMac = MACADDRESS
50:             c.GiveRights("Einchecken")
60:             ok = True : ok2 = True
            Else
70:             Chars = c.MAC_Adress.Values.ToArray
80:
                ' Keys are two characters and values one character, as built by ReadClients. For
                ' each key, its first character is looked up among all values. Its second
                ' character is what mac and MACADDRESS are compared with. If no comparison sets
                ' ok, the method returns False.
                For Each PHX As String In c.MAC_Adress.Keys
90:                 PSearch = PHX.Substring(0, 1).ToUpper
100:                For cI = 0 To Chars.Length - 1
110:                    If Chars(cI).ToString = PSearch Then
120:                        If Trim(mac).Length = 0 Then
130:                            'Nix machen, keine Prüfung auf MAC-Adresse erforderlich
140:                        ElseIf UCase(mac) = PHX.Substring(1, 1).ToUpper Then
150:                            ok = True
160:                        End If
170:                        Exit For
180:                    End If
190:                Next
200:                If ok2 = False Then
210:                    If MACADDRESS = PHX.Substring(1, 1).ToUpper Then
220:                        ok = True
230:                        ok2 = True
240:                    End If
250:                End If
260:            Next
270:            If Not ok Then
280:                Return False
290:            End If

            End If
        End If

        ' Reached when the client has no MAC entries or one of them matched.
        Return True
    End Function

    ''' <summary>
    ''' After clearing, the next ReadClients counts as a first read and logs every client again.
    ''' </summary>
    Public Function ClearClients()
        dctClientIP.Clear()
    End Function
    ''' <summary>
    ''' ReadClients uses a count of zero to decide whether to log what it loads.
    ''' </summary>
    Public Function ClientCount() As Integer
        Return dctClientIP.Values.Count
    End Function
    ''' <summary>
    ''' GR is ignored. Each wrapper passes its own fixed index, here 7, which selects the eighth
    ''' AccessLevel character.
    ''' </summary>
    Public Function GetRights_WEB(ByVal AdressIP As String, ByVal GR As Integer) As String
        Return GetRightsFor(AdressIP, 7)
    End Function
    Public Function GetRights_ISO(ByVal AdressIP As String, ByVal GR As Integer) As String
        Return GetRightsFor(AdressIP, 0)
    End Function
    Public Function GetRights_MOD(ByVal AdressIP As String, ByVal GR As Integer) As String
        Return GetRightsFor(AdressIP, 1)
    End Function
    Public Function GetRights_CALROZO(ByVal AdressIP As String, ByVal GR As Integer) As String
        Return GetRightsFor(AdressIP, 2)
    End Function
    Public Function GetRights_SNMP(ByVal AdressIP As String, ByVal GR As Integer) As String
        Return GetRightsFor(AdressIP, 3)
    End Function
    Public Function GetRights_BACNET(ByVal AdressIP As String, ByVal GR As Integer) As String
        Return GetRightsFor(AdressIP, 4)
    End Function
    Public Function GetRights_CALLARO(ByVal AdressIP As String, ByVal GR As Integer) As String
        Return GetRightsFor(AdressIP, 9)
    End Function

    ''' <summary>
    ''' Returns "Deny" for an invalid or disabled client. Otherwise it returns the uppercased
    ''' character at position GR+1. For example, AccessLevel "RWR" with GR 1 gives "W". With GR 7 it
    ''' gives "", because Mid past the end yields an empty string.
    ''' </summary>
    Private Function GetRightsFor(ByVal AdressIP As String, ByVal GR As Integer) As String
        Dim c As claClient
        AdressIP = Trim(AdressIP)
        c = GetClient(AdressIP)

        If c.IsValid = False Then Return "Deny"
        If c.Enabled = False Then Return "Deny"

        ' AccessLevel hat je Dienst ein Zeichen: R (lesen), W (schreiben), sonst keine Rechte
        Return Mid(c.AccessLevel, GR + 1, 1).ToUpper
    End Function

    ''' <summary>
    ''' The lookup uses the exact string key, so callers trim first. An unknown address gets a new
    ''' instance that is not added to the table.
    ''' </summary>
    Private Function GetClient(ByVal AdressIP As String) As CALROZO.claClient
        If dctClientIP.ContainsKey(AdressIP) = False Then
            Return New CALROZO.claClient
        End If
        Return dctClientIP(AdressIP)
    End Function

    ''' <summary>
    ''' Returns 1 if the file does not exist and 0 after loading. Malformed XML makes Load throw.
    ''' </summary>
    Public Function ReadClients(ByVal Filename As String) As Integer
        Dim fi As New IO.FileInfo(Filename)
        If fi.Exists = False Then
            Return 1
        End If

        Dim c As claClient
        Dim objClient As Xml.XmlElement
        Dim sLiTmp, sLiTmp2 As String
        Dim l As Long
        Dim sTmp As String
        Dim objDoc As Xml.XmlDocument = New Xml.XmlDocument
        ' With no resolver, external DTDs and entities referenced by the file are not fetched.
        objDoc.XmlResolver = Nothing
        objDoc.Load(fi.FullName)

        Dim Nodes As Xml.XmlNodeList

        Dim bFirstRead As Boolean = Me.ClientCount.Equals(0)
        If bFirstRead Then
            claMELCOconfig.WriteLog("Folgende Nutzer konnten eingelesen werden:")
        End If
        ' Finds Client elements at any depth in the document.
        Nodes = objDoc.GetElementsByTagName("Client")
        For Each objClient In Nodes
            c = New CALROZO.claClient
            c.AccessLevel = objClient.GetAttribute("AccessLevel")
            c.Enabled = objClient.GetAttribute("Enabled")
            c.IP4 = objClient.GetAttribute("IP4").ToString
            c.Kennwort = objClient.GetAttribute("Passwort").ToString
            c.MAC_Adress.Clear()
            sLiTmp = objClient.GetAttribute("MAC_Adresse").ToString
            l = Len(sLiTmp)
            ' MAC_Adresse is split into three-character chunks. The first two characters become
            ' the key and the last one the value, so "AB1CD2" gives AB→1 and CD→2. If the length
            ' is not a multiple of three, Right receives a negative length and throws.
            Do While l > 0
                sLiTmp2 = Left(sLiTmp, 3)
                sLiTmp = Right(sLiTmp, Len(sLiTmp) - 3)
                c.MAC_Adress.Add(Left(sLiTmp2, 2), Right(sLiTmp2, 1))
                l = Len(sLiTmp)
            Loop

            c.Name = objClient.GetAttribute("Name").ToString
            c.Username = objClient.GetAttribute("Username").ToString

            ' A later entry with the same IP4 replaces an earlier one. The table is not cleared
            ' first, so clients absent from the file stay loaded.
            dctClientIP(c.IP4) = c
            If bFirstRead Then
                sTmp = "Name: " & c.Name & vbNewLine
                sTmp &= vbTab & "Username: " & c.Username & vbNewLine
                sTmp &= vbTab & "IP: " & c.IP4 & vbNewLine
                sTmp &= vbTab & "MAC: "
                For Each lSl As String In c.MAC_Adress.Keys
                    sTmp &= lSl & "-" & c.MAC_Adress.Item(lSl) & " "
                Next

                sTmp &= vbNewLine
                claMELCOconfig.WriteLog(sTmp)
            End If
        Next

        Return 0
    End Function

    Private Function IsIPAllowed(ByVal sIP As String) As Boolean

        Return True
    End Function
    Private Function IsIPKnown(ByVal sIP As String) As Boolean

        Return True
    End Function

    Private Function IsIPFormatValid(ByVal sIP As String) As Boolean

        Return True
    End Function

    Private Function NormalizeIP(ByVal sIP As String) As String
        Return sIP
    End Function

    ''' <summary>
    ''' Concatenating with "" turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function ToText(ByVal other As Object) As String
        Return other & ""
    End Function
End Class
