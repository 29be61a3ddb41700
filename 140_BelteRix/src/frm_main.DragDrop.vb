' Turns a tree-list node into a drag-and-drop transfer string. It builds a "/zones/..." path from
' the room, device and service-type columns of the node and its ancestors, then passes that path
' to DragDropData with a variable type, the VDF_Kanal channel, four numbers, a mode and an
' interval. Nodes that carry a numeric Tag are classified by that number. Nodes without a Tag are
' classified by the text in column 1, but only when scanIsImported is set. Service nodes give
' event entries, their children give write-only "/store" or "/dimmable" entries, and state nodes
' give cyclic entries; any failure yields an empty string.
Imports System.Net.Http
Imports System.Text.Json
Partial Public Class frm_main
    Inherits System.Windows.Forms.Form

#Region "Methods"


    ''' <summary>
    ''' Generates the drag-drop string for a given tree node. The actions to be performed 
    ''' are determined by the node type and any additional contextual info.
    ''' </summary>
    ''' <param name="node">The <see cref="DevExpress.XtraTreeList.Nodes.TreeListNode"/> 
    ''' for which the drag-drop string is generated.</param>
    ''' <returns>Returns a string representing the transfer protocol of the node. 
    ''' The format of the string varies depending on the node type.</returns>
    ''' <remarks>
    ''' The function operates by analyzing the type of the input node, which is represented 
    ''' by the node's Tag property. Each node type corresponds to a specific "case" in a 
    ''' Select Case statement, with corresponding actions and values for the transfer string. 
    ''' For nodes whose type is not defined in the Select Case statement, the function 
    ''' does not return a transfer string.
    ''' </remarks>
    Private Function getDragDropStringForNode(node As DevExpress.XtraTreeList.Nodes.TreeListNode) As String
        ' Starts as an empty string, so every path that matches no case returns "" rather than
        ' Nothing. Callers can therefore test the result for emptiness.
        Dim transferString As String = ""

        ' The empty Catch swallows every failure, such as a non-numeric Tag, a missing ancestor or
        ' an empty type column. Control then falls through to the Return, and because all lookups
        ' run before the single DragDropData call, the result in that case is still "".
        Try
            ' A missing node skips all classification and returns "".
            If node Is Nothing Then GoTo Ende
            ' A Tag takes precedence: when one is present, the scan-list branch below is never
            ' evaluated, even if scanIsImported is set.
            If node.Tag IsNot Nothing Then
                ' CInt throws for a Tag that cannot be converted, which ends in "" through the
                ' Catch. The cases are matched by value, so their order in the source (5 before 4)
                ' does not matter.
                Select Case CInt(node.Tag)

                    'ebene 1
                    Case 0 ' Unknown
                        ' Tags 0 and 1 produce identical output from the node's own column 2. For
                        ' example, a room value "12" gives the path "/zones/12" as an Array with
                        ' the numbers 0, 12, 0, 100.
                        Dim room As String = node.Item(2)
                        ' Every path in this method calls DragDropData at most once, so &= behaves
                        ' like plain assignment onto the initial "".
                        transferString &= DragDropData("/zones/" & room, VDF.VAR_Typ.Array, VDF_Kanal, 0, 12, 0, 100, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                    Case 1 ' Room
                        Dim room As String = node.Item(2)
                        transferString &= DragDropData("/zones/" & room, VDF.VAR_Typ.Array, VDF_Kanal, 0, 12, 0, 100, VDF.Modus.Ereignis, VDF.Intervall.sek1)

                    'ebene 2
                    Case 2 ' Functional
                        ' The room comes from the parent node and the device from this node's
                        ' column 7. For example, room "12" and device "7" give
                        ' "/zones/12/devices/7".
                        Dim room As String = node.ParentNode.Item(2)
                        Dim group As String = node.Item(7)
                        transferString &= DragDropData("/zones/" & room & "/devices/" & group, VDF.VAR_Typ.Array, VDF_Kanal, 0, 12, 0, 100, VDF.Modus.Ereignis, VDF.Intervall.sek1)

                    'ebene 3
                    Case 3 ' Room Function
                        ' The room comes from the parent; the service type is this node's column
                        ' 10.
                        Dim room As String = node.ParentNode.Item(2)
                        Dim type As String = node.Item(10)
                        ' Select Case True runs only the first case whose comparison is true.
                        ' Upper-casing makes the match case-insensitive, so "Lighting" and
                        ' "LIGHTING" behave alike. A type not listed appends nothing and the
                        ' method returns "".
                        Select Case True
                            ' The fifth argument follows the service type: SCENE 0, LIGHTING 1,
                            ' TUNABLE_WHITE 3, RGB 5, BLIND/SLAT/SCREEN/WINDOW 6, GENERAL_CONTACT
                            ' 10, ENERGY 11, SEQUENCE 21. The same numbers recur in every
                            ' event-mode block below.
                            Case type.ToUpper = "SCENE" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "LIGHTING" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 1, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            ' The path segment is the literal "tunableWhite", not type.ToLower,
                            ' which would produce "tunable_white". So "TUNABLE_WHITE" under room
                            ' "12" yields "/zones/12/services/tunableWhite".
                            Case type.ToUpper = "TUNABLE_WHITE" : transferString &= DragDropData("/zones/" & room & "/services/" & "tunableWhite", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 3, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "RGB" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 5, 0, 3, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "BLIND" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SLAT" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SCREEN" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "WINDOW" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "GENERAL_CONTACT" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 10, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            ' At room level ENERGY is passed as Real with a last number of 2.
                            ' Every other room-level service here uses VDFAbsolut.
                            Case type.ToUpper = "ENERGY" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.Real, VDF_Kanal, 0, 11, 0, 2, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SEQUENCE" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 21, 0, 3, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                        End Select


                    'ebene 4
                    Case 5 ' Function of Room Function
                        ' This node sits two levels below the room, so the room is read from the
                        ' grandparent and the service type from the parent's column 10.
                        Dim room As String = node.ParentNode.ParentNode.Item(2)
                        Dim type As String = node.ParentNode.Item(10)
                        ' Write-only (NurSchreiben) variants of the parent service. SCENE gets
                        ' "/store", the others get "/dimmable". The fifth number is one higher
                        ' than in the event block for LIGHTING (1→2), TUNABLE_WHITE (3→4) and the
                        ' blind family (6→7); SCENE keeps 0. RGB, GENERAL_CONTACT, ENERGY and
                        ' SEQUENCE have no entry here and return "".
                        Select Case True
                            Case type.ToUpper = "SCENE" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower & "/store", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "LIGHTING" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 2, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            ' The "/" moves into the literal here, so room "12" gives
                            ' "/zones/12/services/tunableWhite/dimmable".
                            Case type.ToUpper = "TUNABLE_WHITE" : transferString &= DragDropData("/zones/" & room & "/services" & "/tunableWhite/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 4, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "BLIND" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "SLAT" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "SCREEN" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "WINDOW" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                        End Select

                    ' Group-level counterpart of Tag 3. The room comes from the grandparent, the
                    ' device from the parent's column 7 and the type from this node's column 10.
                    Case 4 ' Group Function
                        Dim room As String = node.ParentNode.ParentNode.Item(2)
                        Dim group As String = node.ParentNode.Item(7)
                        Dim type As String = node.Item(10)
                        Select Case True
                            ' Paths gain a "/devices/<device>" segment. For example, room "12",
                            ' device "7" and type "Lighting" give
                            ' "/zones/12/devices/7/services/lighting" with the numbers 0, 1, 0, 1.
                            Case type.ToUpper = "SCENE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "LIGHTING" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 1, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "TUNABLE_WHITE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services" & "/tunableWhite", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 3, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "RGB" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 5, 0, 3, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "BLIND" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SLAT" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SCREEN" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "WINDOW" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "GENERAL_CONTACT" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 10, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            ' Unlike the room-level ENERGY entry (Real, last number 2), the
                            ' device-level ENERGY entry is passed as VDFAbsolut with last number
                            ' 1. Both forms exist in the scan-list branch too, so changing one
                            ' form should be checked against the other.
                            Case type.ToUpper = "ENERGY" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 11, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SEQUENCE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 21, 0, 3, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                        End Select

                    'ebene 5 
                    Case 6
                        ' Three levels up to the room, two to the device, one to the service type;
                        ' a missing ancestor throws and yields "".
                        Dim room As String = node.ParentNode.ParentNode.ParentNode.Item(2)
                        Dim group As String = node.ParentNode.ParentNode.Item(7)
                        Dim type As String = node.ParentNode.Item(10)
                        ' Mirrors the Tag 5 block under the device path, with the same suffixes
                        ' and the same numbers.
                        Select Case True
                            Case type.ToUpper = "SCENE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/store", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "LIGHTING" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 2, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "TUNABLE_WHITE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services" & "/tunableWhite/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 4, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "BLIND" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "SLAT" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "SCREEN" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "WINDOW" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)

                        End Select

                    'ebene Z 'zyklisch
                    Case 7 ' Room Function State (zyklisch)
                        ' A state node targets the room path itself, with no "/services" segment.
                        ' It uses the number 8 in Zyklisch mode with the min10 interval instead of
                        ' Ereignis with sek1.
                        Dim room As String = node.ParentNode.Item(2)
                        transferString &= DragDropData("/zones/" & room, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 8, 0, 1, VDF.Modus.Zyklisch, VDF.Intervall.min10)

                    Case 8 ' Function of Room Function State (zyklisch)
                        ' Device-level state node: "/zones/<room>/devices/<device>" with the same
                        ' cyclic settings as Tag 7.
                        Dim room As String = node.ParentNode.ParentNode.Item(2)
                        Dim group As String = node.ParentNode.Item(7)
                        transferString &= DragDropData("/zones/" & room & "/devices/" & group, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 8, 0, 1, VDF.Modus.Zyklisch, VDF.Intervall.min10)

                End Select
                ' Leaves after any tagged node, matched or not. A Tag such as 9 therefore returns
                ' "" instead of falling into the scan-list branch.
                GoTo Ende
            End If

            '
            ' Scan-Knotenliste?
            '   - kein item(2) , d.h. keine daten für D&D gefunden.
            '
            If scanIsImported Then

                ' Reached only for nodes without a Tag while scanIsImported is set. Column 1's
                ' text, lower-cased, selects the layout. A Nothing in column 1 throws in ToString
                ' and the method returns "".
                Select Case node.Item(1).ToString.ToLower
                    Case "room" ' Room
                        ' A "room" node is treated like Tag 1: its own column 2 becomes
                        ' "/zones/<room>" as an Array.
                        Dim room As String = node.Item(2)
                        transferString &= DragDropData("/zones/" & room, VDF.VAR_Typ.Array, VDF_Kanal, 0, 12, 0, 100, VDF.Modus.Ereignis, VDF.Intervall.sek1)

                    Case "group" ' Group
                        ' A "group" node reads its own column 2 as a room and produces the same
                        ' Array entry as a "room" node.
                        Dim room As String = node.Item(2)
                        transferString &= DragDropData("/zones/" & room, VDF.VAR_Typ.Array, VDF_Kanal, 0, 12, 0, 100, VDF.Modus.Ereignis, VDF.Intervall.sek1)

                    Case "device"
                        ' A "device" node matches Tag 2: the room comes from the parent and the
                        ' device from column 7.
                        Dim room As String = node.ParentNode.Item(2)
                        Dim group As String = node.Item(7)
                        transferString &= DragDropData("/zones/" & room & "/devices/" & group, VDF.VAR_Typ.Array, VDF_Kanal, 0, 12, 0, 100, VDF.Modus.Ereignis, VDF.Intervall.sek1)

                    ' All three labels share one handler. Besides service nodes, it also covers
                    ' their children whose column 10 reads DIMMABLE, STORE or STATE; those
                    ' children carry the same column-1 label.
                    Case "service of room", "service of group", "service of zone" ' Room Function
                        ' For a child node, this reads the service node's column 2. The DIMMABLE
                        ' and STORE branches therefore overwrite room from one level higher before
                        ' using it.
                        Dim room As String = node.ParentNode.Item(2)
                        Dim type As String = node.Item(10)
                        Select Case True
                            Case type.ToUpper = "SCENE" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "LIGHTING" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 1, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "TUNABLE_WHITE" : transferString &= DragDropData("/zones/" & room & "/services/" & "tunableWhite", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 3, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "RGB" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 5, 0, 3, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "BLIND" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SLAT" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SCREEN" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "WINDOW" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            ' STATE yields the room's cyclic entry, the same as Tag 7, with the
                            ' room taken from the parent. This is the first case in the list to
                            ' match STATE.
                            Case type.ToUpper = "STATE" : transferString &= DragDropData("/zones/" & room, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 8, 0, 1, VDF.Modus.Zyklisch, VDF.Intervall.min10)

                            Case type.ToUpper = "GENERAL_CONTACT" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 10, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                                ' - "ENERGY" : diese Func hat ein 'string'. invers. Q/V5
                            Case type.ToUpper = "ENERGY" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.Real, VDF_Kanal, 0, 11, 0, 2, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            ' SEQUENCE is the last event-mode service; the cases after it treat
                            ' this node as a child of a service node.
                            Case type.ToUpper = "SEQUENCE" : transferString &= DragDropData("/zones/" & room & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 21, 0, 3, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            'Ebene 4
                            Case type.ToUpper = "DIMMABLE"
                                ' The parent's column 10 names the service this DIMMABLE node
                                ' belongs to, and the room moves up to the grandparent. The inner
                                ' Select then produces the same write-only entries as Tag 5.
                                Dim serviceType As String = node.ParentNode.Item(10)
                                room = node.ParentNode.ParentNode.Item(2)
                                Select Case True
                                    Case serviceType.ToUpper = "SCENE" : transferString &= DragDropData("/zones/" & room & "/services/" & serviceType.ToLower & "/store", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case serviceType.ToUpper = "LIGHTING" : transferString &= DragDropData("/zones/" & room & "/services/" & serviceType.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 2, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case serviceType.ToUpper = "TUNABLE_WHITE" : transferString &= DragDropData("/zones/" & room & "/services" & "/tunableWhite/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 4, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case serviceType.ToUpper = "BLIND" : transferString &= DragDropData("/zones/" & room & "/services/" & serviceType.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case serviceType.ToUpper = "SLAT" : transferString &= DragDropData("/zones/" & room & "/services/" & serviceType.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case serviceType.ToUpper = "SCREEN" : transferString &= DragDropData("/zones/" & room & "/services/" & serviceType.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case serviceType.ToUpper = "WINDOW" : transferString &= DragDropData("/zones/" & room & "/services/" & serviceType.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)

                                End Select
                            ' STORE does not check the parent's service type. It always appends
                            ' "/store" with the numbers 0, 0, 0, 1, so a parent of type "Scene"
                            ' under room "12" gives "/zones/12/services/scene/store".
                            Case type.ToUpper = "STORE"
                                room = node.ParentNode.ParentNode.Item(2)
                                Dim serviceType As String = node.ParentNode.Item(10)
                                transferString &= DragDropData("/zones/" & room & "/services/" & serviceType.ToLower & "/store", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                            Case type.ToUpper = "STATE"
                                transferString &= DragDropData("/zones/" & room, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 8, 0, 1, VDF.Modus.Zyklisch, VDF.Intervall.min10)
                        End Select

                    ' Equivalent of Tag 4 for scan nodes: the room comes from the grandparent, the
                    ' device from the parent's column 7 and the type from this node's own column
                    ' 10.
                    Case "service of device" ' Function of Room Function
                        Dim room As String = node.ParentNode.ParentNode.Item(2)
                        Dim group As String = node.ParentNode.Item(7)
                        Dim type As String = node.Item(10)
                        Select Case True
                            Case type.ToUpper = "SCENE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "LIGHTING" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 1, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "TUNABLE_WHITE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services" & "/tunableWhite", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 3, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "RGB" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 5, 0, 3, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "BLIND" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SLAT" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SCREEN" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "WINDOW" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 6, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            ' Device-level STATE gives the cyclic entry of Tag 8. Because it
                            ' precedes the later STATE case, this is the one that runs.
                            Case type.ToUpper = "STATE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 8, 0, 1, VDF.Modus.Zyklisch, VDF.Intervall.min10)

                            Case type.ToUpper = "GENERAL_CONTACT" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 10, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            ' As in Tag 4, device-level ENERGY is VDFAbsolut with last number 1.
                            Case type.ToUpper = "ENERGY" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 11, 0, 1, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            Case type.ToUpper = "SEQUENCE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 21, 0, 3, VDF.Modus.Ereignis, VDF.Intervall.sek1)
                            'Ebene 5
                            Case type.ToUpper = "DIMMABLE"
                                ' A DIMMABLE child sits one level deeper, so room, device and type
                                ' are all re-read one level higher. Reassigning type here does not
                                ' trigger another outer case, because Select Case has already
                                ' chosen this one; only the inner Select sees the parent's service
                                ' type.
                                room = node.ParentNode.ParentNode.ParentNode.Item(2)
                                group = node.ParentNode.ParentNode.Item(7)
                                type = node.ParentNode.Item(10)
                                Select Case True
                                    Case type.ToUpper = "SCENE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/store", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case type.ToUpper = "LIGHTING" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 2, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case type.ToUpper = "TUNABLE_WHITE" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services" & "/tunableWhite/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 4, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case type.ToUpper = "BLIND" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case type.ToUpper = "SLAT" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case type.ToUpper = "SCREEN" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                    Case type.ToUpper = "WINDOW" : transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/dimmable", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 7, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)
                                End Select

                            Case type.ToUpper = "STORE"
                                ' Same upward re-read as DIMMABLE. The parent's type, whatever it
                                ' is, gets a "/store" write-only entry with the numbers 0, 0, 0,
                                ' 1.
                                room = node.ParentNode.ParentNode.ParentNode.Item(2)
                                group = node.ParentNode.ParentNode.Item(7)
                                type = node.ParentNode.Item(10)
                                transferString &= DragDropData("/zones/" & room & "/devices/" & group & "/services/" & type.ToLower & "/store", VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 0, 0, 1, VDF.Modus.NurSchreiben, VDF.Intervall.sek1)

                            Case type.ToUpper = "STATE"
                                transferString &= DragDropData("/zones/" & room & "/devices/" & group, VDF.VAR_Typ.VDFAbsolut, VDF_Kanal, 0, 8, 0, 1, VDF.Modus.Zyklisch, VDF.Intervall.min10)

                        End Select
                End Select

            End If
' Common exit for both GoTo statements and for normal completion of either branch.
Ende:

        Catch ex As Exception
        End Try
        ' Returns either "" or the single DragDropData result. No path appends twice, because each
        ' Select Case True stops at its first match.
        Return transferString
    End Function

#End Region 'Methods

End Class
