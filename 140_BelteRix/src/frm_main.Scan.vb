' Builds the TreeList1 hierarchy from a REST API reached through the passed HttpClient. It fetches
' rest/v1/zones and then, for each zone and depending on ScanServices and ScanDevices, the zone's
' services, its devices and each device's services. Zones are taken from a queue and placed under
' the parent zone node, found by the id held in column 2; a zone whose parent is missing is
' re-queued until a pass makes no progress. Tree changes go through the synchronous Invoke when
' the call runs off the UI thread, so each new node exists before the next request hangs children
' on it. Each request gets one retry after WaitTime ms on status 429, and failures are logged
' through writeDebug and confined to the nearest enclosing Try, while PBChange and PBAdd report
' progress per placed zone.
Imports System.Net.Http
Imports System.Text.Json
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class frm_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole scan as an Async Sub, so the caller cannot await it or see when it ends; the
    ''' end shows only through the control re-enable and the scanIsImported reset. After each Await
    ''' the code may continue on another thread, which is why tree and control changes check
    ''' InvokeRequired rather than assuming the UI thread. Requests are strictly sequential: one
    ''' zone at a time, and within a zone its services before its devices, so the number of HTTP
    ''' calls grows with the number of zones plus devices.
    ''' </summary>
    Private Async Sub ScanLitecom(client As HttpClient)
        ' Both locals are reused by every request in the scan: the zones list, each zone's
        ' services and devices, and each device's services. A value read from them is valid only
        ' until the next GetAsync. All request URIs are relative, so the client must already carry
        ' a BaseAddress; without one GetAsync throws and the outer handler logs it.
        Dim response_ As HttpResponseMessage
        ' Holds the raw JSON text of the latest response body, which is passed straight to
        ' JsonSerializer without any other processing.
        Dim responseString_ As String
        ' the queue to handle the tree
        Dim zoneQueue As Queue(Of Zone)

        ' This outer handler also covers the debug lines written outside the inner handlers.
        ' When it catches, the reset of scanIsImported below is skipped.
        Try
            ' When this runs off the UI thread, Invoke executes the delegate on the form's thread
            ' and blocks until it returns, so the scan controls are disabled before the first
            ' request leaves.
            If InvokeRequired Then
                Invoke(Sub() Me.DisableScanControls())
            End If
            '  scan zones
            response_ = Await client.GetAsync("rest/v1/zones")
            ' Only one retry is made. If the second response is again 429, or any other failure,
            ' IsSuccessStatusCode is false and the whole zone scan is skipped with no status line
            ' logged. The method then goes straight to re-enabling the controls, leaving the tree
            ' untouched.
            If response_.StatusCode = 429 Then
                ' IF ERROR 429 (too many requests) WAIT AND RETRY
                writeDebug("returned Status Code 429 (too many requests) - wait (" & WaitTime & " ms) then retry")
                ' Task.Delay waits WaitTime milliseconds without holding the thread, and the
                ' method resumes afterwards to repeat the same GET.
                Await System.Threading.Tasks.Task.Delay(WaitTime)
                ' The retried response replaces the first one in response_, so everything below
                ' sees only the second attempt.
                response_ = Await client.GetAsync("rest/v1/zones")
            End If

            ' The status line for the zones request is written only when the response succeeded; a
            ' failed zones request produces no debug output here.
            If response_.IsSuccessStatusCode = True Then
                writeDebug("rest/v1/zones = " & response_.StatusCode & "-" & response_.ReasonPhrase & ": " & response_.Content.Headers.ContentType.ToString & " " & response_.Content.Headers.ContentLength)
                Try
                    ' Reading the body inside this inner Try means a read or JSON failure lands in
                    ' the "error HTTPClientHandler 1" handler. The scan still finishes normally
                    ' afterwards, with the controls re-enabled.
                    responseString_ = Await response_.Content.ReadAsStringAsync

                    ' The non-generic Deserialize returns Object, so this assignment depends
                    ' on an implicit conversion to Queue(Of Zone). Without options, JSON names
                    ' must match the Zone members exactly, case included. The queue keeps the
                    ' array order. A body of null leaves zoneQueue as Nothing, and zoneQueue.Count then throws
                    ' into the handler at 524.
                    zoneQueue = JsonSerializer.Deserialize(responseString_, GetType(Queue(Of Zone)))
                    ' zoneQueue.Count is read before the loop, while the queue holds each zone exactly
                    ' once. Later re-queues do not change this total.
                    PBChange(0, 0, zoneQueue.Count)

                    Dim tree_node As DevExpress.XtraTreeList.Nodes.TreeListNode = New TreeListNode

                    ' An empty JSON array gives a queue of zero entries. The progress range has
                    ' then been set with a total of 0 and no zone is processed.
                    If zoneQueue.Count > 0 Then
                        ' A zone whose parent is not yet in the tree goes back to the tail of
                        ' the queue, so zones may arrive in any order. The loop ends when every
                        ' zone has been placed, or dropped after a full pass placed none.
                        Dim requeued_ As Integer = 0
                        ' Each iteration removes exactly one zone and either places it, sends it
                        ' back to the tail or drops it. The loop ends because requeued_ grows by
                        ' one per iteration while nothing is placed, and the queue never grows, so
                        ' the counter soon exceeds the queue length and the remaining zones are
                        ' dropped.
                        Do While zoneQueue.Count > 0
                            ' This per-zone Try means an exception anywhere in one zone's
                            ' processing is logged and the zone is neither re-queued nor counted
                            ' by PBAdd; the loop moves on. An example is a zone whose links list
                            ' is Nothing, which makes FindIndex throw. Such a failure does not
                            ' reset requeued_.
                            Try

                                Dim zona As Zone = zoneQueue.Dequeue
                                ' check if the zone has a parent zone
                                Dim index_ As Integer = zona.links.FindIndex(Function(coll_ As Link) coll_.rel = "parent")
                                ' A result of -1 means the zone names no parent, so it is a
                                ' top-level zone and goes directly into TreeList1's root
                                ' collection.
                                If index_ = -1 Then
                                    ' Placing a zone counts as progress, and a new node may let
                                    ' previously re-queued children find their parent, so the
                                    ' counter starts again from zero.
                                    requeued_ = 0
                                    ' add zone in tree
                                    Dim ziTree_node As DevExpress.XtraTreeList.Nodes.TreeListNode
                                    ' Invoke is synchronous, so ziTree_node is assigned before the
                                    ' service and device scans below attach children to it.
                                    If InvokeRequired Then
                                        Invoke(Sub()
                                                   ' Nodes.Add takes the column values in order. Column
                                                   ' 0 is the path text, here just the name because a
                                                   ' root has no prefix; column 1 is the level; column
                                                   ' 2 is the zone id that later FindNode calls compare
                                                   ' parent ids against.
                                                   ziTree_node = Me.TreeList1.Nodes.Add(zona.name, zona.level, zona.id)
                                                   ' Tag 1 marks a zone node. This method uses 2 for
                                                   ' devices, 3 for zone services, 4 for device
                                                   ' services, and 5 and 6 for the single child added
                                                   ' under zone services and device services.
                                                   ziTree_node.Tag = 1
                                               End Sub)
                                    Else
                                        ' This branch builds the same node directly because the
                                        ' call is already on the UI thread. Any change to one
                                        ' branch must be mirrored in the other, or the tree will
                                        ' differ depending on the calling thread.
                                        ziTree_node = Me.TreeList1.Nodes.Add(zona.name, zona.level, zona.id)
                                        ziTree_node.Tag = 1
                                    End If

                                    '  scan services
                                    If ScanServices = True Then
                                        ' first check if services are present
                                        Dim index_service As Integer = zona.links.FindIndex(Function(coll_ As Link) coll_.rel = "services")
                                        ' The services request is made only when the zone
                                        ' advertises a link with rel "services"; a zone without
                                        ' one gets no service nodes and costs no request.
                                        If index_service > -1 Then
                                            ' if services are present read services
                                            response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/services")
                                            ' Same single-retry rule as for the zones list. A
                                            ' second 429 falls through to IsSuccessStatusCode
                                            ' being false, so this zone gets no service nodes
                                            ' while its devices are still scanned.
                                            If response_.StatusCode = 429 Then
                                                ' IF ERROR 429 (too many requests) WAIT AND RETRY
                                                writeDebug("returned Status Code 429 (too many requests) - wait (" & WaitTime & " ms) then retry")
                                                System.Threading.Thread.Sleep(WaitTime)
                                                response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/services")
                                            End If

                                            ' The ?. on ContentType lets a response without a
                                            ' content type still be logged. This line runs before
                                            ' the success check, so failed statuses are visible in
                                            ' the debug output here.
                                            writeDebug("rest/v1/zones/" & zona.id & "/services = " & response_.StatusCode & "-" & response_.ReasonPhrase & ": " & response_.Content.Headers.ContentType?.ToString & " " & response_.Content.Headers.ContentLength)
                                            If response_.IsSuccessStatusCode = True Then
                                                Try
                                                    responseString_ = Await response_.Content.ReadAsStringAsync
                                                    ' A JSON body of null yields Nothing, and l.Count
                                                    ' then throws into this Try's handler. The zone
                                                    ' still continues with its device scan and its
                                                    ' PBAdd.
                                                    Dim l As List(Of Service) = JsonSerializer.Deserialize(responseString_, GetType(List(Of Service)))
                                                    ' fill tree
                                                    If l.Count > 0 Then
                                                        ' Each service becomes one node. Column 0 is the
                                                        ' zone path plus "/" and the service type, column 1
                                                        ' is "SERVICE of " plus the zone's level, columns 2
                                                        ' to 8 are empty, column 9 is the service name and
                                                        ' column 10 its type. Example: zone "Site" at level
                                                        ' 2 with a LIGHTING service gives "Site/LIGHTING"
                                                        ' and "SERVICE of 2".
                                                        For Each coll_ As Service In l
                                                            If InvokeRequired Then
                                                                ' Invoke waits for the lambda to finish, so its
                                                                ' closure over the loop variable coll_ always sees
                                                                ' the service of the current iteration.
                                                                Invoke(Sub()
                                                                           Dim node As TreeListNode = ziTree_node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, coll_.type)
                                                                           node.Tag = 3

                                                                           ' if exists add children of service
                                                                           Select Case True
                                                                               ' Select Case True runs the first Case whose
                                                                               ' condition is True. SCENE gets one child whose
                                                                               ' column 10 is "STORE". LIGHTING, TUNABLE_WHITE or
                                                                               ' TUNABLEWHITE, BLIND, SLAT, SCREEN, WINDOW and
                                                                               ' SEQUENCE get one whose column 10 is "DIMMABLE".
                                                                               ' Any other type gets no child.
                                                                               Case coll_.type = "SCENE"
                                                                                   ' The child repeats the parent service's column 0, 1
                                                                                   ' and 9 values, so for "Site/LIGHTING" the service
                                                                                   ' and its child show the same path and name and
                                                                                   ' differ only in column 10 and the tag.
                                                                                   node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "STORE").Tag = 5
                                                                               Case coll_.type = "LIGHTING"
                                                                                   node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                               Case coll_.type = "TUNABLE_WHITE", coll_.type = "TUNABLEWHITE"
                                                                                   node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                               Case coll_.type = "BLIND"
                                                                                   node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                               Case coll_.type = "SLAT"
                                                                                   node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                               Case coll_.type = "SCREEN"
                                                                                   node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                               Case coll_.type = "WINDOW"
                                                                                   node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                               Case coll_.type = "SEQUENCE"
                                                                                   node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                           End Select
                                                                       End Sub)
                                                            Else
                                                                ' Same layout as the Invoke branch, built directly
                                                                ' on the UI thread; the two branches must stay
                                                                ' identical.
                                                                Dim node As TreeListNode = ziTree_node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, coll_.type)
                                                                node.Tag = 3

                                                                ' if exists add children of service
                                                                Select Case True
                                                                    Case coll_.type = "SCENE"
                                                                        node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "STORE").Tag = 5
                                                                    Case coll_.type = "LIGHTING"
                                                                        node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                    Case coll_.type = "TUNABLE_WHITE", coll_.type = "TUNABLEWHITE"
                                                                        node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                    Case coll_.type = "BLIND"
                                                                        node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                    Case coll_.type = "SLAT"
                                                                        node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                    Case coll_.type = "SCREEN"
                                                                        node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                    Case coll_.type = "WINDOW"
                                                                        node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                    Case coll_.type = "SEQUENCE"
                                                                        node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                End Select
                                                            End If
                                                        Next

                                                        ' Invoke is called here without an InvokeRequired
                                                        ' check. Control.Invoke on the owning thread just
                                                        ' runs the delegate, so this works from either
                                                        ' thread. The zone is expanded only when it received
                                                        ' at least one service.
                                                        Invoke(Sub() ziTree_node.Expanded = True)
                                                    End If
                                                    ' end fill tree
                                                Catch ex As Exception
                                                    ' This handler covers reading, deserializing and
                                                    ' adding service nodes. Nodes added before the
                                                    ' failure stay in the tree, and the services after
                                                    ' the failing one are skipped.
                                                    writeDebug("Error fillTree Services Zone: " & ex.ToString)
                                                End Try
                                            End If
                                        End If
                                    End If
                                    ' end scan services


                                    If ScanDevices = True Then
                                        ' first check if devices are present
                                        Dim index_device As Integer = zona.links.FindIndex(Function(coll_ As Link) coll_.rel = "devices")
                                        ' Devices are requested only when the zone has a link with
                                        ' rel "devices"; otherwise the zone keeps only its service
                                        ' nodes.
                                        If index_device > -1 Then

                                            ' if devices are present read devices
                                            response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/devices")
                                            ' A second 429 leaves the zone without device nodes,
                                            ' but the zone is still counted by PBAdd below.
                                            If response_.StatusCode = 429 Then
                                                ' IF ERROR 429 (too many requests) WAIT AND RETRY
                                                writeDebug("returned Status Code 429 (too many requests) - wait (" & WaitTime & " ms) then retry")
                                                System.Threading.Thread.Sleep(WaitTime)
                                                response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/devices")
                                            End If

                                            writeDebug("rest/v1/zones/" & zona.id & "/devices = " & response_.StatusCode & "-" & response_.ReasonPhrase & ": " & response_.Content.Headers.ContentType?.ToString & " " & response_.Content.Headers.ContentLength)
                                            ' Only a successful response is parsed; for any other
                                            ' status the zone has no devices in the tree and the
                                            ' debug line above is the only trace.
                                            If response_.IsSuccessStatusCode = True Then
                                                Try
                                                    responseString_ = Await response_.Content.ReadAsStringAsync
                                                    ' As with services, a null body leaves l as Nothing,
                                                    ' and the For Each then throws into the handler
                                                    ' below, which skips every device of this zone.
                                                    Dim l As List(Of Device) = JsonSerializer.Deserialize(responseString_, GetType(List(Of Device)))

                                                    'fill
                                                    For Each coll_ As Device In l
                                                        ' node is declared inside the loop and assigned
                                                        ' within the synchronous Invoke, so the
                                                        ' device-services code below can hang children on
                                                        ' this device's node.
                                                        Dim node As TreeListNode
                                                        If InvokeRequired Then
                                                            Invoke(Sub()
                                                                       ' Device node columns: 0 the zone path plus "/" and
                                                                       ' the device name, 1 the literal "DEVICE", 2 empty,
                                                                       ' then name, type, subtype, address, id and state in
                                                                       ' columns 3 to 8. Example: zone "Site/Hall" with
                                                                       ' device "Lamp 1" gives column 0 "Site/Hall/Lamp 1".
                                                                       node = ziTree_node.Nodes.Add(ziTree_node(0) & "/" & coll_.name, "DEVICE", "", coll_.name, coll_.type, coll_.subtype, coll_.address, coll_.id, coll_.state)
                                                                       node.Tag = 2
                                                                   End Sub)
                                                        Else
                                                            ' Mirrors the Invoke branch for the UI-thread case;
                                                            ' both must fill the same nine columns in the same
                                                            ' order.
                                                            node = ziTree_node.Nodes.Add(ziTree_node(0) & "/" & coll_.name, "DEVICE", "", coll_.name, coll_.type, coll_.subtype, coll_.address, coll_.id, coll_.state)
                                                            node.Tag = 2
                                                        End If

                                                        ' scan services
                                                        If ScanServices = True Then
                                                            Dim index_service As Integer = coll_.links.FindIndex(Function(coll__ As Link) coll__.rel = "services")
                                                            ' The device services request is sent for every
                                                            ' device while ScanServices is on, with both the
                                                            ' zone id and the device id in the path. Unlike the
                                                            ' zone services, it does not depend on a "services"
                                                            ' link.
                                                            response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/devices/" & coll_.id & "/services")
                                                            ' One retry on 429. If it fails again the device
                                                            ' simply has no service nodes and the loop continues
                                                            ' with the next device.
                                                            If response_.StatusCode = 429 Then
                                                                ' IF ERROR 429 (too many requests) WAIT AND RETRY
                                                                writeDebug("returned Status Code 429 (too many requests) - wait (" & WaitTime & " ms) then retry")
                                                                System.Threading.Thread.Sleep(WaitTime)
                                                                response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/devices/" & coll_.id & "/services")
                                                            End If

                                                            ' Logged before the success check, so each device's
                                                            ' services status appears in the debug output even
                                                            ' when it failed.
                                                            writeDebug("rest/v1/zones/" & zona.id & "/devices/" & coll_.id & "/services = " & response_.StatusCode & "-" & response_.ReasonPhrase & ": " & response_.Content.Headers.ContentType?.ToString & " " & response_.Content.Headers.ContentLength)
                                                            If response_.IsSuccessStatusCode = True Then

                                                                ' This Try belongs to one device, so a bad services
                                                                ' response for it is logged and the next device is
                                                                ' still processed.
                                                                Try
                                                                    responseString_ = Await response_.Content.ReadAsStringAsync
                                                                    ' A null body makes l_.Count throw, which the
                                                                    ' handler below logs for this device only.
                                                                    Dim l_ As List(Of Service) = JsonSerializer.Deserialize(responseString_, GetType(List(Of Service)))
                                                                    ' fill tree
                                                                    If l_.Count > 0 Then
                                                                        ' Device service node columns: 0 joins the zone
                                                                        ' path, device name and service type with "/", 1 is
                                                                        ' the literal "SERVICE of DEVICE", 9 the service
                                                                        ' name and 10 its type. Example: "Site/Hall/Lamp
                                                                        ' 1/LIGHTING".
                                                                        For Each coll__ As Service In l_
                                                                            ' add service
                                                                            If InvokeRequired Then
                                                                                Invoke(Sub()
                                                                                           ' node here is the device node captured from the
                                                                                           ' outer loop; Invoke is synchronous, so it still
                                                                                           ' refers to the current device.
                                                                                           Dim node__ As TreeListNode = node.Nodes.Add(ziTree_node(0) & "/" & coll_.name & "/" & coll__.type, "SERVICE of DEVICE", "", "", "", "", "", "", "", coll__.name, coll__.type)
                                                                                           node__.Tag = 4
                                                                                           ' if exists add children of service
                                                                                           Select Case True
                                                                                               ' The children use node(0) and node(1), the device's
                                                                                               ' own columns. Column 0 becomes the device path plus
                                                                                               ' the type, and column 1 becomes "SERVICE of DEVICE"
                                                                                               ' because the device's column 1 is "DEVICE". SCENE
                                                                                               ' gets "STORE" and the other listed types
                                                                                               ' "DIMMABLE", tagged 6.
                                                                                               Case coll__.type = "SCENE"
                                                                                                   node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "STORE").Tag = 6
                                                                                               Case coll__.type = "LIGHTING"
                                                                                                   node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                               Case coll__.type = "TUNABLE_WHITE", coll__.type = "TUNABLEWHITE"
                                                                                                   node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                               Case coll__.type = "BLIND"
                                                                                                   node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                               Case coll__.type = "SLAT"
                                                                                                   node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                               Case coll__.type = "SCREEN"
                                                                                                   node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                               Case coll__.type = "WINDOW"
                                                                                                   node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                               Case coll__.type = "SEQUENCE"
                                                                                                   node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                           End Select
                                                                                       End Sub)
                                                                            Else
                                                                                ' UI-thread copy of the Invoke branch above; the
                                                                                ' paths, columns and tags must match it exactly.
                                                                                Dim node__ As TreeListNode = node.Nodes.Add(ziTree_node(0) & "/" & coll_.name & "/" & coll__.type, "SERVICE of DEVICE", "", "", "", "", "", "", "", coll__.name, coll__.type)
                                                                                node__.Tag = 4
                                                                                ' if exists add children of service
                                                                                Select Case True
                                                                                    Case coll__.type = "SCENE"
                                                                                        node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "STORE").Tag = 6
                                                                                    Case coll__.type = "LIGHTING"
                                                                                        node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                    Case coll__.type = "TUNABLE_WHITE", coll__.type = "TUNABLEWHITE"
                                                                                        node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                    Case coll__.type = "BLIND"
                                                                                        node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                    Case coll__.type = "SLAT"
                                                                                        node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                    Case coll__.type = "SCREEN"
                                                                                        node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                    Case coll__.type = "WINDOW"
                                                                                        node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                    Case coll__.type = "SEQUENCE"
                                                                                        node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                End Select
                                                                            End If
                                                                        Next

                                                                        ' Expands the device node only when it received at
                                                                        ' least one service; devices without services stay
                                                                        ' collapsed.
                                                                        Invoke(Sub() node.Expanded = True)
                                                                    End If
                                                                    ' end fill tree
                                                                Catch ex As Exception
                                                                    ' Logs the failure for this device's services and
                                                                    ' lets the device loop continue.
                                                                    writeDebug("Error fillTree Services Device: " & ex.ToString)
                                                                End Try
                                                            End If
                                                        End If
                                                        ' end scan services

                                                    Next
                                                    ' end fill
                                                Catch ex As Exception
                                                    ' A failure caught here, for example the loop over a
                                                    ' Nothing list or adding a device node, ends the
                                                    ' device scan for this zone. Devices already added
                                                    ' remain in the tree.
                                                    writeDebug("Error fillTree Device: " & ex.ToString)
                                                End Try
                                            End If
                                        End If

                                    End If

                                    ' PBAdd runs once per placed top-level zone, after its
                                    ' services and devices, even when those requests failed,
                                    ' because their failures are caught further in. A dropped
                                    ' zone, or one whose processing threw, never reaches it, so
                                    ' the progress may stop short of the total given to PBChange.
                                    PBAdd()
                                Else
                                    ' find the parent zone
                                    Dim parent_id As String = zona.links(index_).href.Substring(zona.links(index_).href.LastIndexOf("/") + 1)
                                    Dim node_zona As TreeListNode
                                    If InvokeRequired Then
                                        ' FindNode searches the tree and returns the first node
                                        ' whose column 2, converted with CStr, equals parent_id.
                                        ' Only zone nodes are given an id in that column, and with
                                        ' duplicate ids the first match wins. It runs inside
                                        ' Invoke because it reads the control.
                                        Invoke(Sub() node_zona = Me.TreeList1.FindNode(Function(find_node As TreeListNode) CStr(find_node(2)) = parent_id))
                                    Else
                                        node_zona = Me.TreeList1.FindNode(Function(find_node As TreeListNode) CStr(find_node(2)) = parent_id)
                                    End If
                                    ' if the parent zone doesn't exist yet scan the zone later
                                    If node_zona Is Nothing Then
                                        ' Trace for queue [A, B], where A's parent is B and B is
                                        ' top-level. A is dequeued and not found, requeued_ = 1
                                        ' and Count = 1, so A goes back and the queue is [B, A]. B
                                        ' is placed and resets the counter, then A finds B. If B's
                                        ' parent X never exists, A is re-queued (1 ≤ 1), B gives 2
                                        ' > 1 and is dropped, and A gives 3 > 0 and is dropped.
                                        requeued_ += 1
                                        ' Count is read after Dequeue, so it excludes this zone.
                                        ' The test allows as many consecutive re-queues as there
                                        ' are other zones still waiting.
                                        If requeued_ <= zoneQueue.Count Then
                                            zoneQueue.Enqueue(zona)
                                        Else
                                            ' A dropped zone is logged and discarded. It gets no
                                            ' node, no services or devices and no PBAdd, and every
                                            ' zone that lists it as parent can never be placed and
                                            ' is dropped the same way.
                                            writeDebug("parent zone " & parent_id & " not found for zone " & zona.id)
                                        End If
                                    Else
                                        ' Finding a parent counts as progress, so the counter
                                        ' restarts from zero, as for top-level zones.
                                        requeued_ = 0
                                        ' if the parent zone exists add the zone under it
                                        Dim ziTree_node As TreeListNode
                                        If InvokeRequired Then
                                            Invoke(Sub()
                                                       ' A child zone's column 0 is the parent's column 0
                                                       ' plus "/" and the zone name, so paths build up down
                                                       ' the hierarchy. Parent "Site" and child "Hall" give
                                                       ' "Site/Hall", and a zone "Desk" under it gives
                                                       ' "Site/Hall/Desk". Columns 1 and 2 again hold level
                                                       ' and id, so this zone can in turn serve as a
                                                       ' parent.
                                                       ziTree_node = node_zona.Nodes.Add(node_zona(0) & "/" & zona.name, zona.level, zona.id)
                                                       ziTree_node.Tag = 1
                                                   End Sub)
                                        Else
                                            ' UI-thread copy of the Invoke branch; it must build
                                            ' the same path and columns.
                                            ziTree_node = node_zona.Nodes.Add(node_zona(0) & "/" & zona.name, zona.level, zona.id)
                                            ziTree_node.Tag = 1
                                        End If

                                        '  scan services
                                        If ScanServices = True Then
                                            ' first check if services are present
                                            Dim index_service As Integer = zona.links.FindIndex(Function(coll_ As Link) coll_.rel = "services")
                                            ' As for top-level zones, services are requested only
                                            ' when the zone has a link with rel "services".
                                            If index_service > -1 Then
                                                ' if services are present read services
                                                response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/services")
                                                ' One retry on 429; a second failure leaves this
                                                ' child zone without service nodes while its devices
                                                ' are still scanned.
                                                If response_.StatusCode = 429 Then
                                                    ' IF ERROR 429 (too many requests) WAIT AND RETRY
                                                    writeDebug("returned Status Code 429 (too many requests) - wait (" & WaitTime & " ms) then retry")
                                                    System.Threading.Thread.Sleep(WaitTime)
                                                    response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/services")
                                                End If

                                                writeDebug("rest/v1/zones/" & zona.id & "/services = " & response_.StatusCode & "-" & response_.ReasonPhrase & ": " & response_.Content.Headers.ContentType?.ToString & " " & response_.Content.Headers.ContentLength)
                                                If response_.IsSuccessStatusCode = True Then
                                                    Try
                                                        responseString_ = Await response_.Content.ReadAsStringAsync
                                                        ' A null body makes l.Count throw into the handler
                                                        ' below, and the zone continues with its devices and
                                                        ' PBAdd.
                                                        Dim l As List(Of Service) = JsonSerializer.Deserialize(responseString_, GetType(List(Of Service)))
                                                        ' fill tree
                                                        If l.Count > 0 Then
                                                            For Each coll_ As Service In l
                                                                If InvokeRequired Then
                                                                    Invoke(Sub()
                                                                               Dim node As TreeListNode = ziTree_node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, coll_.type)
                                                                               ' For a child zone, the extra STORE or DIMMABLE
                                                                               ' child is added only when the service carries more
                                                                               ' than one link; the top-level zone path adds it
                                                                               ' regardless of links. If links is Nothing, Count
                                                                               ' throws and the handler below ends the service list
                                                                               ' for this zone.
                                                                               If coll_.links.Count > 1 Then
                                                                                   ' if exists add children of service
                                                                                   Select Case True
                                                                                       Case coll_.type = "SCENE"
                                                                                           node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "STORE").Tag = 5
                                                                                       Case coll_.type = "LIGHTING"
                                                                                           node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                                       Case coll_.type = "TUNABLE_WHITE", coll_.type = "TUNABLEWHITE"
                                                                                           node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                                       Case coll_.type = "BLIND"
                                                                                           node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                                       Case coll_.type = "SLAT"
                                                                                           node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                                       Case coll_.type = "SCREEN"
                                                                                           node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                                       Case coll_.type = "WINDOW"
                                                                                           node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                                       Case coll_.type = "SEQUENCE"
                                                                                           node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                                   End Select
                                                                                   ' end of service children
                                                                               End If

                                                                               ' The tag is set after the optional child; both
                                                                               ' steps run within one Invoke call.
                                                                               node.Tag = 3
                                                                           End Sub)
                                                                Else
                                                                    ' UI-thread copy of the Invoke branch, including the
                                                                    ' links count test; both must stay identical.
                                                                    Dim node As TreeListNode = ziTree_node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, coll_.type)
                                                                    If coll_.links.Count > 1 Then
                                                                        ' if exists add children of service
                                                                        Select Case True
                                                                            Case coll_.type = "SCENE"
                                                                                node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "STORE").Tag = 5
                                                                            Case coll_.type = "LIGHTING"
                                                                                node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                            Case coll_.type = "TUNABLE_WHITE", coll_.type = "TUNABLEWHITE"
                                                                                node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                            Case coll_.type = "BLIND"
                                                                                node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                            Case coll_.type = "SLAT"
                                                                                node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                            Case coll_.type = "SCREEN"
                                                                                node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                            Case coll_.type = "WINDOW"
                                                                                node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                            Case coll_.type = "SEQUENCE"
                                                                                node.Nodes.Add(ziTree_node(0) & "/" & coll_.type, "SERVICE of " & ziTree_node(1), "", "", "", "", "", "", "", coll_.name, "DIMMABLE").Tag = 5
                                                                        End Select
                                                                        ' end of service children
                                                                    End If

                                                                    node.Tag = 3
                                                                End If
                                                            Next

                                                            ' Expands the child zone only when it received at
                                                            ' least one service.
                                                            Invoke(Sub() ziTree_node.Expanded = True)
                                                        End If
                                                        ' end fill tree
                                                    Catch ex As Exception
                                                        ' Logs the failure and continues with the device
                                                        ' scan of the same zone.
                                                        writeDebug("Error fillTree Services Zone: " & ex.ToString)
                                                    End Try
                                                End If
                                            End If
                                        End If
                                        ' end scan services


                                        If ScanDevices = True Then
                                            ' first check if devices are present
                                            Dim index_device As Integer = zona.links.FindIndex(Function(coll_ As Link) coll_.rel = "devices")
                                            ' Devices are requested only when the child zone has a
                                            ' link with rel "devices".
                                            If index_device > -1 Then

                                                ' if devices are present read devices
                                                response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/devices")
                                                ' One retry on 429; a second failure leaves the zone
                                                ' without devices but still counted by PBAdd.
                                                If response_.StatusCode = 429 Then
                                                    ' IF ERROR 429 (too many requests) WAIT AND RETRY
                                                    writeDebug("returned Status Code 429 (too many requests) - wait (" & WaitTime & " ms) then retry")
                                                    System.Threading.Thread.Sleep(WaitTime)
                                                    response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/devices")
                                                End If

                                                ' Logged before the success check, so failed device
                                                ' requests for child zones also appear in the debug
                                                ' output.
                                                writeDebug("rest/v1/zones/" & zona.id & "/devices = " & response_.StatusCode & "-" & response_.ReasonPhrase & ": " & response_.Content.Headers.ContentType?.ToString & " " & response_.Content.Headers.ContentLength)
                                                If response_.IsSuccessStatusCode = True Then
                                                    Try
                                                        responseString_ = Await response_.Content.ReadAsStringAsync
                                                        ' A null body makes the For Each below throw into
                                                        ' this Try's handler, skipping all devices of the
                                                        ' zone.
                                                        Dim l As List(Of Device) = JsonSerializer.Deserialize(responseString_, GetType(List(Of Device)))

                                                        'fill
                                                        For Each coll_ As Device In l
                                                            Dim node As TreeListNode
                                                            If InvokeRequired Then
                                                                Invoke(Sub()
                                                                           ' Same device layout as for top-level zones: zone
                                                                           ' path plus device name in column 0, "DEVICE" in
                                                                           ' column 1, then name, type, subtype, address, id
                                                                           ' and state.
                                                                           node = ziTree_node.Nodes.Add(ziTree_node(0) & "/" & coll_.name, "DEVICE", "", coll_.name, coll_.type, coll_.subtype, coll_.address, coll_.id, coll_.state)
                                                                           node.Tag = 2
                                                                       End Sub)
                                                            Else
                                                                node = ziTree_node.Nodes.Add(ziTree_node(0) & "/" & coll_.name, "DEVICE", "", coll_.name, coll_.type, coll_.subtype, coll_.address, coll_.id, coll_.state)
                                                                node.Tag = 2
                                                            End If

                                                            ' scan services
                                                            If ScanServices = True Then
                                                                Dim index_service As Integer = coll_.links.FindIndex(Function(coll__ As Link) coll__.rel = "services")
                                                                ' As in the top-level path, this request goes out
                                                                ' for every device while ScanServices is on, whether
                                                                ' or not the device has a "services" link.
                                                                response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/devices/" & coll_.id & "/services")
                                                                ' One retry on 429; a second failure only costs this
                                                                ' device its service nodes.
                                                                If response_.StatusCode = 429 Then
                                                                    ' IF ERROR 429 (too many requests) WAIT AND RETRY
                                                                    writeDebug("returned Status Code 429 (too many requests) - wait (" & WaitTime & " ms) then retry")
                                                                    System.Threading.Thread.Sleep(WaitTime)
                                                                    response_ = Await client.GetAsync("rest/v1/zones/" & zona.id & "/devices/" & coll_.id & "/services")
                                                                End If

                                                                writeDebug("rest/v1/zones/" & zona.id & "/devices/" & coll_.id & "/services = " & response_.StatusCode & "-" & response_.ReasonPhrase & ": " & response_.Content.Headers.ContentType?.ToString & " " & response_.Content.Headers.ContentLength)
                                                                If response_.IsSuccessStatusCode = True Then

                                                                    ' This Try belongs to one device, so a failure is
                                                                    ' logged and the next device is still processed.
                                                                    Try
                                                                        responseString_ = Await response_.Content.ReadAsStringAsync
                                                                        ' A null body makes l_.Count throw into the handler
                                                                        ' below for this device only.
                                                                        Dim l_ As List(Of Service) = JsonSerializer.Deserialize(responseString_, GetType(List(Of Service)))
                                                                        ' fill tree
                                                                        If l_.Count > 0 Then
                                                                            For Each coll__ As Service In l_
                                                                                ' add service
                                                                                If InvokeRequired Then
                                                                                    Invoke(Sub()
                                                                                               ' Column 0 joins the zone path, device name and
                                                                                               ' service type, for example "Site/Hall/Lamp
                                                                                               ' 1/LIGHTING", and column 1 is "SERVICE of DEVICE".
                                                                                               Dim node__ As TreeListNode = node.Nodes.Add(ziTree_node(0) & "/" & coll_.name & "/" & coll__.type, "SERVICE of DEVICE", "", "", "", "", "", "", "", coll__.name, coll__.type)

                                                                                               ' if exists add children of service
                                                                                               Select Case True
                                                                                                   Case coll__.type = "SCENE"
                                                                                                       ' The child takes node(0) and node(1) from the
                                                                                                       ' device node, giving the device path plus the type
                                                                                                       ' and "SERVICE of DEVICE". SCENE gets "STORE" and
                                                                                                       ' the other listed types "DIMMABLE", tagged 6.
                                                                                                       node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "STORE").Tag = 6
                                                                                                   Case coll__.type = "LIGHTING"
                                                                                                       node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                                   Case coll__.type = "TUNABLE_WHITE", coll__.type = "TUNABLEWHITE"
                                                                                                       node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                                   Case coll__.type = "BLIND"
                                                                                                       node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                                   Case coll__.type = "SLAT"
                                                                                                       node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                                   Case coll__.type = "SCREEN"
                                                                                                       node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                                   Case coll__.type = "WINDOW"
                                                                                                       node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                                   Case coll__.type = "SEQUENCE"
                                                                                                       node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                               End Select

                                                                                               ' Here Tag 4 is set after the children, while the
                                                                                               ' top-level path sets it first; within one Invoke
                                                                                               ' the resulting tree is the same.
                                                                                               node__.Tag = 4
                                                                                           End Sub)
                                                                                Else
                                                                                    ' UI-thread copy of the Invoke branch; paths,
                                                                                    ' columns and tags must match it.
                                                                                    Dim node__ As TreeListNode = node.Nodes.Add(ziTree_node(0) & "/" & coll_.name & "/" & coll__.type, "SERVICE of DEVICE", "", "", "", "", "", "", "", coll__.name, coll__.type)

                                                                                    ' if exists add children of service
                                                                                    Select Case True
                                                                                        Case coll__.type = "SCENE"
                                                                                            node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "STORE").Tag = 6
                                                                                        Case coll__.type = "LIGHTING"
                                                                                            node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                        Case coll__.type = "TUNABLE_WHITE", coll__.type = "TUNABLEWHITE"
                                                                                            node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                        Case coll__.type = "BLIND"
                                                                                            node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                        Case coll__.type = "SLAT"
                                                                                            node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                        Case coll__.type = "SCREEN"
                                                                                            node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                        Case coll__.type = "WINDOW"
                                                                                            node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                        Case coll__.type = "SEQUENCE"
                                                                                            node__.Nodes.Add(node(0) & "/" & coll__.type, "SERVICE of " & node(1), "", "", "", "", "", "", "", coll__.name, "DIMMABLE").Tag = 6
                                                                                    End Select

                                                                                    node__.Tag = 4
                                                                                End If
                                                                            Next

                                                                            ' Expands the device node once its services are
                                                                            ' added; called through Invoke on either thread.
                                                                            Invoke(Sub() node.Expanded = True)
                                                                        End If
                                                                        ' end fill tree
                                                                    Catch ex As Exception
                                                                        ' Logs this device's services failure and moves on
                                                                        ' to the next device.
                                                                        writeDebug("Error fillTree Services Device: " & ex.ToString)
                                                                    End Try
                                                                End If
                                                            End If
                                                            ' end scan services

                                                        Next
                                                        ' end fill
                                                    Catch ex As Exception
                                                        ' A failure here ends the device scan for this child
                                                        ' zone; devices already added stay in the tree.
                                                        writeDebug("Error fillTree Device: " & ex.ToString)
                                                    End Try
                                                End If
                                            End If

                                        End If

                                        ' Child zones are counted like top-level ones: once per
                                        ' placed zone, after its services and devices, even if
                                        ' those requests failed.
                                        PBAdd()
                                    End If
                                End If
                            Catch ex As Exception
                                ' A zone that throws is logged and neither re-queued nor counted
                                ' by PBAdd, and the loop continues with the next queued zone.
                                writeDebug("Error fillTree Zone: " & ex.ToString)
                            End Try
                        Loop
                    End If

                Catch ex As Exception
                    ' A failure reading or deserializing the zones body, or reading Count on a
                    ' Nothing queue, lands here. Execution then continues below, so the controls
                    ' are re-enabled and scanIsImported is reset as on success.
                    writeDebug("error HTTPClientHandler 1: " & ex.ToString)
                End Try
            End If

            ' Reached after a completed scan, a failed zones request or a caught zones-body
            ' failure; re-enables the controls when running off the UI thread.
            If InvokeRequired Then
                Invoke(Sub() Me.EnableScanControls())
            End If
            ' Assigning Nothing resets scanIsImported to the default value of its type, on every
            ' path that did not end in the outer handler.
            scanIsImported = Nothing
        Catch ex As Exception
            ' Reaching this handler skips the reset above; the controls are re-enabled here.
            writeDebug("error HTTPClientHandler 2: " & ex.ToString)
            ' Re-enables the controls after an exception outside the inner handlers, such as
            ' GetAsync throwing for the zones request.
            If InvokeRequired Then
                Invoke(Sub() Me.EnableScanControls())
            End If
        End Try

    End Sub

End Class
