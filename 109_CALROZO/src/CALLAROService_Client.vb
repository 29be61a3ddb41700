' Wraps one accepted TCP connection as a client session and registers it in a list shared by all
' sessions until CloseConnection removes it. Callers queue value-change records with
' Add_Eventliste, then call CheckForEvent, which starts one worker thread running EventBearbeiten.
' The worker holds the Eventliste lock while it sends each queued record through
' VDF_Parser.SendValues, so Add_Eventliste blocks until the batch is done. Received lines surface
' as the TextErhalten event, and Send and SendString pass straight through to the connection.
Imports System.Net.Sockets
Imports System.Threading

Public Class CALLAROService_Client

    Public Structure VDFCopy
        Public GR As Integer
        Public PV As Integer
        Public Offset As Integer
        Public Anzahl As Integer
        Public LastChangeDate As Date
        Public Values() As Short
        Public From_GR As Integer
        Public From_PV As Integer
    End Structure

    ''' <summary>
    ''' Shared by every instance: each constructor adds its new object and CloseConnection removes
    ''' it.
    ''' </summary>
    Private Shared clientList As New ArrayList
    Private CALROZO_Connection As TcpComClientCl
    Public Event Disconnected(ByVal sender As CALLAROService_Client)
    Public Event TextErhalten(ByVal sender As CALLAROService_Client, ByVal e As System.EventArgs)
    Private m_LZ As Integer
    Private m_Buffer() As Byte
    Public LeseBuffer() As Byte
    Public AnzahlBuffer As Integer
    Public LastTimestamp As Date
    Private m_TcpClient As System.Net.Sockets.TcpClient
    Private m_Counter As Long
    Private m_Connected As Boolean
    Private m_Benutzername As String
    Private m_Token As String
    Public Eventliste As List(Of VDFCopy)
    Private m_ParentServer As c_CALROZO_Service
    Private m_EventThread As Thread
    Private m_SuspendState As Integer
    Private m_EventRunning As Boolean

    Public Sub New(ByVal client As TcpClient)
        MyBase.New()

        Me.Eventliste = New List(Of VDFCopy)

        CALLAROService_Client.clientList.Add(Me)

        'Start Connection
        Me.CALROZO_Connection = New TcpComClientCl(client)
        ' Incoming lines are routed to OnLineReceived, which re-raises them as TextErhalten.
        AddHandler Me.CALROZO_Connection.LineReceived, AddressOf OnLineReceived


        Me.m_Connected = True
    End Sub

    Public Property Benutzername As String
        Get
            Return Me.m_Benutzername
        End Get
        Set
            Me.m_Benutzername = Value
        End Set
    End Property

    Public Property Token As String
        Get
            Return Me.m_Token
        End Get
        Set
            Me.m_Token = Value
        End Set
    End Property

    Public Property ParentServer As c_CALROZO_Service
        Get
            Return Me.m_ParentServer
        End Get
        Set
            Me.m_ParentServer = Value
        End Set
    End Property

    Sub CheckForEvent()
        If Me.Eventliste.Count > 0 Then
            Me.m_SuspendState = 0
            ' Only one worker is started while m_EventRunning is set; the flag is set here before
            ' the start and reset by the worker.
            If Me.m_EventRunning = False Then
                Me.m_EventRunning = True
                Me.m_EventThread = New Thread(New System.Threading.ThreadStart(AddressOf Me.EventBearbeiten))
                Me.m_EventThread.Name = Me.Benutzername & "_eventhandling"
                Me.m_EventThread.Priority = System.Threading.ThreadPriority.Highest
                Me.m_EventThread.Start()
            End If
        End If
    End Sub

    Sub EventListe_Bearbeiten_Suspend()
        Me.m_SuspendState = 1
        ' Does nothing until CheckForEvent has started a worker or after it has finished. The
        ' thread keeps running, only at lower priority.
        Dim t As Thread = Me.m_EventThread
        If t IsNot Nothing Then
            Try
                ' The priority is set again until it reads back as Lowest. A thread that ends
                ' between the IsAlive check and the assignment throws ThreadStateException, which
                ' is ignored.
                While (t.IsAlive AndAlso t.Priority <> ThreadPriority.Lowest)
                    t.Priority = ThreadPriority.Lowest
                End While
            Catch ex As ThreadStateException
            End Try
        End If

    End Sub

    Sub EventListe_Bearbeiten_Resume()
        Me.m_SuspendState = 0
    End Sub

    Public Sub Add_Eventliste(ByVal pva As ModGlobal.PVADR32)
        'synchronized here for preventing from add new items meanwhile it get checked by teh check engin
        System.Threading.Monitor.Enter(Eventliste)

        ' Records are unique by the GR and PV pair, so a second add for the same target is dropped
        ' and the first Offset and Anzahl are kept until the list is cleared.
        If Not (Me.Eventliste.Exists(Function(VDFCopy) VDFCopy.GR = pva.GR And VDFCopy.PV = pva.PV)) Then
            Dim TMWVDFCopy As VDFCopy

            TMWVDFCopy = New VDFCopy
            TMWVDFCopy.GR = pva.GR
            TMWVDFCopy.PV = pva.PV
            TMWVDFCopy.Offset = pva.Offset
            TMWVDFCopy.Anzahl = pva.Anzahl

            ' Anzahl 3 gives Values indexes 0 to 2, and Anzahl 0 gives an empty array.
            ' EventBearbeiten sends the source VDF's values, not this array.
            ReDim TMWVDFCopy.Values(pva.Anzahl - 1)
            TMWVDFCopy.From_GR = pva.From_GR
            TMWVDFCopy.From_PV = pva.From_PV

            Me.Eventliste.Add(TMWVDFCopy)
        End If

        System.Threading.Monitor.Exit(Eventliste)

    End Sub

    Sub EventBearbeiten()
        ' The flag is already set by CheckForEvent. Setting it again here also covers a direct
        ' call.
        Me.m_EventRunning = True
        System.Threading.Monitor.Enter(Eventliste)
        Try

        'just handle the event if device is connected else ignore the event
        If (Me.CALROZO_Connection.Benutzername Is Nothing = False AndAlso Me.CALROZO_Connection.ConnectionState = TcpComTools.ConStates.Connected) Then

            Dim LEinint3 As Integer = 0
            ' The count cannot change during the loop, because adds wait on the same lock.
            While LEinint3 <= Me.Eventliste.Count - 1

                Dim VDFCopy As VDFCopy = Me.Eventliste.Item(LEinint3)
                ' The values are read from the source entry at From_GR and From_PV, then sent to
                ' the target at GR and PV with the record's Offset and Anzahl.
                Dim TMWVDF As VDF = DatenspeicherVerwaltung_CallaRo.StringTabelle.VDFliste(VDFCopy.From_GR)(VDFCopy.From_PV)
                'handle the event
                VDF_Parser.SendValues(Me, VDFCopy.GR, VDFCopy.PV, VDFCopy.Offset, VDFCopy.Anzahl, TMWVDF.Values)

                LEinint3 += 1

            End While

            ' The list is cleared only after a connected run. When there is no user name or no
            ' connection, the records stay queued for the next CheckForEvent.
            Me.Eventliste.Clear()
        End If

        Finally
            System.Threading.Monitor.Exit(Eventliste)
            ' The flag is reset after the lock is released, so a later CheckForEvent can start a
            ' fresh worker.
            Me.m_EventRunning = False
        End Try
    End Sub


    Public Sub CloseConnection()
        ' The connection is closed first, and then this instance leaves the shared list.
        Me.CALROZO_Connection.CloseConnection()
        Me.m_Connected = False
        CALLAROService_Client.clientList.Remove(Me)
    End Sub

    Public Property LZ As Integer
        Get
            Return Me.m_LZ
        End Get
        Set
            Me.m_LZ = Value
        End Set
    End Property

    Public Property ID As String
        Get
            Return Me.CALROZO_Connection.ID
        End Get
        Set
            Me.CALROZO_Connection.ID = Value
        End Set
    End Property

    Public ReadOnly Property IPAdresseOnly() As String
        Get
            Return Me.CALROZO_Connection.IPAdresseOnly
        End Get
    End Property

    Private Sub OnLineReceived(ByVal a As IAsyncResult)
        ' The async result is ignored, and Nothing is passed as EventArgs, so handlers receive
        ' only the sender.
        RaiseEvent TextErhalten(Me, Nothing)
    End Sub

    Public Sub Send(ByRef Text() As Byte)
        ' The array is passed on as given. ByRef lets the connection replace the caller's
        ' reference.
        Me.CALROZO_Connection.Send(Text)
    End Sub

    Public Sub SendString(ByVal Text As String)
        Me.CALROZO_Connection.SendString(Text)
    End Sub

End Class
