Imports System.IO.BACnet

''' <summary>
''' Start form of the BACnet browser: Who-Is on the network, one BACnetDeviceContainer for each
''' device that answers with its objects of the types and the properties chosen in frm_Settings,
''' and a list of the devices found.
''' </summary>
Public Class Browser
    Inherits Form

    Public Geraete As New Dictionary(Of UInteger, BACnetDeviceContainer)
    Public Einstellungen As New frm_Settings
    Private Client As BacnetClient
    Private WithEvents B_Suchen As New Button With {.Text = "Suchen", .Dock = DockStyle.Top}
    Private WithEvents B_Einstellungen As New Button With {.Text = "Einstellungen", .Dock = DockStyle.Top}
    Private LV_Geraete As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New()
        Text = "CALLARO BACnet Browser"
        For Each Spalte In {"Device-ID", "Name", "Hersteller", "Adresse", "Objekte"}
            LV_Geraete.Columns.Add(Spalte, 120)
        Next
        Controls.AddRange({LV_Geraete, B_Einstellungen, B_Suchen})
    End Sub

    Private Sub B_Einstellungen_Click(sender As Object, e As EventArgs) Handles B_Einstellungen.Click
        Einstellungen.ShowDialog(Me)
    End Sub

    Private Sub B_Suchen_Click(sender As Object, e As EventArgs) Handles B_Suchen.Click
        Suchen("")
    End Sub

    ''' <summary>Sends Who-Is from the local address (empty: all addresses) on port 47808; the devices answer in OnIam.</summary>
    Public Sub Suchen(lokaleAdresse As String)
        If Client Is Nothing Then
            Client = New BacnetClient(New BacnetIpUdpProtocolTransport(&HBAC0, False, False, 1472, lokaleAdresse))
            AddHandler Client.OnIam, AddressOf OnIam
            Client.Start()
        End If
        SyncLock Geraete
            For Each Geraet In Geraete.Values
                Geraet.alreadyInCurrentScan = False
            Next
        End SyncLock
        Client.WhoIs()
    End Sub

    Private Sub OnIam(sender As BacnetClient, adr As BacnetAddress, device_id As UInteger, max_apdu As UInteger, segmentation As BacnetSegmentations, vendor_id As UShort)
        Dim Geraet As New BACnetDeviceContainer With {.DeviceID = device_id, .VendorID = vendor_id, .max_apdu = max_apdu, .segmentation = segmentation,
            .Adresse = adr, .alreadyInCurrentScan = True, .Timestamp = Now.ToString, .ObjectCount = New Dictionary(Of Short, Integer),
            .ObjectDict = New Dictionary(Of BacnetObjectTypes, List(Of BACObject))}
        ' The answers to the reads come in on the thread that raised OnIam, so they are read on another.
        Task.Run(Sub()
                     Einlesen(Geraet)
                     SyncLock Geraete
                         Geraete(device_id) = Geraet
                     End SyncLock
                     If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Anzeigen))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Reads the device's name and object list, and for each object of a chosen type (all types
    ''' while none is chosen) the chosen properties (object name and present value while none is
    ''' chosen) into ObjectDict, ObjectCount and the rows of DeviceDT.
    ''' </summary>
    Private Sub Einlesen(Geraet As BACnetDeviceContainer)
        Dim Werte As IList(Of BacnetValue) = Nothing
        Dim DeviceObj As New BacnetObjectId(BacnetObjectTypes.OBJECT_DEVICE, Geraet.DeviceID)
        If Client.ReadPropertyRequest(Geraet.Adresse, DeviceObj, BacnetPropertyIds.PROP_OBJECT_NAME, Werte) Then Geraet.DeviceName = Werte(0).ToString
        If Not Client.ReadPropertyRequest(Geraet.Adresse, DeviceObj, BacnetPropertyIds.PROP_OBJECT_LIST, Werte) Then Return
        Dim Props As List(Of BacnetPropertyReference) = Einstellungen.Prop_Result
        If Props.Count = 0 Then Props = New List(Of BacnetPropertyReference) From {New BacnetPropertyReference(BacnetPropertyIds.PROP_OBJECT_NAME, UInteger.MaxValue), New BacnetPropertyReference(BacnetPropertyIds.PROP_PRESENT_VALUE, UInteger.MaxValue)}
        Geraet.DeviceDT.Columns.Add("Objekt")
        Geraet.DeviceDT.Columns.Add("Eigenschaft")
        Geraet.DeviceDT.Columns.Add("Wert")
        For Each Wert In Werte
            Dim Obj As New BACObject With {.ObjectID = CType(Wert.Value, BacnetObjectId)}
            If Einstellungen.Obj_Result.Count > 0 AndAlso Not Einstellungen.Obj_Result.Contains(Obj.ObjectID.type) Then Continue For
            For Each Prop In Props
                Dim PropWerte As IList(Of BacnetValue) = Nothing
                If Not Client.ReadPropertyRequest(Geraet.Adresse, Obj.ObjectID, CType(Prop.propertyIdentifier, BacnetPropertyIds), PropWerte) Then Continue For
                Dim Text As String = String.Join(",", PropWerte.Select(Function(v) v.ToString))
                Obj.Werte(CType(Prop.propertyIdentifier, BacnetPropertyIds)) = Text
                If Prop.propertyIdentifier = BacnetPropertyIds.PROP_OBJECT_NAME Then Obj.Name = Text
                Geraet.DeviceDT.Rows.Add(Obj.ObjectID.ToString, CType(Prop.propertyIdentifier, BacnetPropertyIds).ToString, Text)
            Next
            If Not Geraet.ObjectDict.ContainsKey(Obj.ObjectID.type) Then Geraet.ObjectDict(Obj.ObjectID.type) = New List(Of BACObject)
            Geraet.ObjectDict(Obj.ObjectID.type).Add(Obj)
            Geraet.ObjectCount(CShort(Obj.ObjectID.type)) = Geraet.ObjectDict(Obj.ObjectID.type).Count
        Next
    End Sub

    Private Sub Anzeigen()
        LV_Geraete.Items.Clear()
        SyncLock Geraete
            For Each Geraet In Geraete.Values
                LV_Geraete.Items.Add(New ListViewItem({Geraet.DeviceID.ToString, Geraet.DeviceName, Geraet.getVendorName(), Geraet.Adresse.ToString, Geraet.ObjectCount.Values.Sum().ToString}))
            Next
        End SyncLock
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        If Client IsNot Nothing Then Client.Stop()
        MyBase.OnFormClosed(e)
    End Sub
End Class
