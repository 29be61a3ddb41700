Namespace Global.CallaRo_server.callaro_structures_1_0_0_3

    ''' <summary>
    ''' Node kinds of the scan tree, the values its nodes carry in Tag: 1 zone, 2 device, 3 service
    ''' of a zone, 4 service of a device.
    ''' </summary>
    Public Enum Auftrags_Typ As Integer
        Scan_Device_Statistic
        Scan_Zone
        Scan_Zone_ID
        Scan_Zone_Status
        Scan_Device_Status
    End Enum

    ''' <summary>
    ''' One entry of rest/v1/zones. links names the parent zone ("parent", its id after the last
    ''' "/"), "services" and "devices" where the zone has them.
    ''' </summary>
    Public Class Zone
        Public Property id As String
        Public Property name As String
        Public Property level As String
        Public Property links As New List(Of Global.BelteRix.Link)
    End Class

    ''' <summary>
    ''' One entry of rest/v1/zones/{zone}/services or .../devices/{device}/services.
    ''' </summary>
    Public Class Service
        Public Property name As String
        Public Property type As String
        Public Property links As New List(Of Global.BelteRix.Link)
    End Class

End Namespace
