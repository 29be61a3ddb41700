' Registers this program as an RFC server at an SAP gateway and hands incoming calls to the shared
' handlers in RFCFunctionImplementation. Function metadata comes from a separate logon
' destination, so SetDestinationParams, SetDBConnectionParams and TIDPathTXT must be set before
' OpenServer reads them. OpenServer builds the gateway parameters, fetches the repository, creates
' the server, subscribes to its events, attaches a TIDStore as the transaction ID handler and
' starts it. CloseServer stops the server and unsubscribes the same three handlers. State changes
' go into shared fields, and startup failures go into ErrorFlagServer and resString rather than
' being thrown.
Partial Public Class NETConnectorServer

    Public BeendenFlag As Boolean = False
    ''' <summary>
    ''' OpenServer sets this to True when startup throws; OpenServer does not clear it on a later
    ''' successful start.
    ''' </summary>
    Public ErrorFlagServer As Boolean = False

    Private server As SAP.Middleware.Connector.RfcServer
    Private DBConnectionParameters As DBConnectionParams
    ''' <summary>
    ''' OpenServer passes this to the TIDStore constructor as its path argument, so it has to be
    ''' assigned before OpenServer runs.
    ''' </summary>
    Public TIDPathTXT As String
    ''' <summary>
    ''' Filled only by SetDestinationParams; if that was not called, every field is Nothing when
    ''' OpenServer reads it to fetch the repository.
    ''' </summary>
    Private DestinationForRepository As Destination

    ''' <summary>
    ''' Application server logon data, used here only to look up function metadata for the server.
    ''' </summary>
    Public Structure Destination
        Public Name As String
        Public SYSNR As String
        Public ASHOST As String
        Public ASSERV As String
        Public Client As String
        Public User As String
        Public PW As String
    End Structure
    ''' <summary>
    ''' Database settings that OpenServer passes unchanged to the TIDStore constructor.
    ''' </summary>
    Private Structure DBConnectionParams
        Dim DB_Server As String
        Dim DB_Database As String
        Dim DB_User As String
        Dim DB_PW As String
        Public Sub New(Server As String, Database As String, User As String, PW As String)
            Me.DB_Server = Server
            Me.DB_Database = Database
            Me.DB_User = User
            Me.DB_PW = PW
        End Sub
    End Structure

    Public Structure IDOCSegment
        Dim Segnam As String
        Dim Segnum As String
        Dim Values As Dictionary(Of String, String)
    End Structure

    Public Structure ReceivedIDOC

        Dim MESTYP As String
        Dim IDOCTYP As String
        Dim implementedIDOCNo As Integer
        Dim Segments As List(Of IDOCSegment)

    End Structure

    ''' <summary>
    ''' Must run before OpenServer, which reads these values to get the repository.
    ''' </summary>
    Public Sub SetDestinationParams(Name As String, SYSNR As String, ASHOST As String, ASSERV As String, Client As String, User As String, PW As String)
        DestinationForRepository.Name = Name
        DestinationForRepository.SYSNR = SYSNR
        DestinationForRepository.ASHOST = ASHOST
        DestinationForRepository.ASSERV = ASSERV
        DestinationForRepository.Client = Client
        DestinationForRepository.User = User
        DestinationForRepository.PW = PW
    End Sub

    ''' <summary>
    ''' Holds only the gateway host, gateway service and program ID, because the server registers at
    ''' the gateway under that program ID instead of logging on with a user.
    ''' </summary>
    Private Function SetConnectionParamsServer(name As String, GWHost As String, GWServ As String, ProgrammID As String) As SAP.Middleware.Connector.RfcConfigParameters
        Dim parameters As New SAP.Middleware.Connector.RfcConfigParameters

        parameters.Add(SAP.Middleware.Connector.RfcConfigParameters.Name, name)
        parameters.Add(SAP.Middleware.Connector.RfcConfigParameters.GatewayHost, GWHost)
        parameters.Add(SAP.Middleware.Connector.RfcConfigParameters.GatewayService, GWServ)
        parameters.Add(SAP.Middleware.Connector.RfcConfigParameters.ProgramID, ProgrammID)

        Return parameters
    End Function

    Public Sub SetDBConnectionParams(Server As String, DB As String, User As String, PW As String)
        DBConnectionParameters = New DBConnectionParams(Server, DB, User, PW)
    End Sub

    ''' <summary>
    ''' Uses the same logon keys as an ordinary client; the destination returned by
    ''' RfcDestinationManager supplies the repository whose metadata the server uses to parse
    ''' incoming calls.
    ''' </summary>
    Private Function getRepository(Name As String, SYSNR As String, ASHOST As String, ASSERV As String, Client As String, User As String, PW As String, Optional Language As String = "DE") As SAP.Middleware.Connector.RfcRepository

        Dim parameters As New SAP.Middleware.Connector.RfcConfigParameters() From {
                {SAP.Middleware.Connector.RfcConfigParameters.Name, Name},
                {SAP.Middleware.Connector.RfcConfigParameters.Client, Client},
                {SAP.Middleware.Connector.RfcConfigParameters.User, User},
                {SAP.Middleware.Connector.RfcConfigParameters.Password, PW},
                {SAP.Middleware.Connector.RfcConfigParameters.Language, Language},
                {SAP.Middleware.Connector.RfcConfigParameters.AppServerHost, ASHOST},
                {SAP.Middleware.Connector.RfcConfigParameters.AppServerService, ASSERV},
                {SAP.Middleware.Connector.RfcConfigParameters.SystemNumber, SYSNR}
            }
        Dim dest As SAP.Middleware.Connector.RfcDestination = SAP.Middleware.Connector.RfcDestinationManager.GetDestination(parameters)
        Dim rep As SAP.Middleware.Connector.RfcRepository = dest.Repository
        Return rep
    End Function

    ''' <summary>
    ''' OpenServer() opens and starts listening for incoming IDoc packets from an SAP System.
    ''' </summary>
    ''' <param name="name">Name of the server configuration</param>
    ''' <param name="GWHost">The gateway host for the connection</param>
    ''' <param name="GWServ">The gateway service for the connection</param>
    ''' <param name="ProgrammID">The Program ID sent when registering the RFC server at the gateway</param>
    ''' <param name="TIDStoreUnderlyingImplemnetation">Storage implementation used by the TID store</param>
    Public Sub OpenServer(name As String, GWHost As String, GWServ As String, ProgrammID As String _
                , Optional TIDStoreUnderlyingImplemnetation As TIDStore.TIDUnderlyingImplementation = TIDStore.TIDUnderlyingImplementation.internal)

        Try
            Dim pars = SetConnectionParamsServer(name, GWHost, GWServ, ProgrammID)
            Dim rep = getRepository(DestinationForRepository.Name, DestinationForRepository.SYSNR, DestinationForRepository.ASHOST, DestinationForRepository.ASSERV, DestinationForRepository.Client, DestinationForRepository.User, DestinationForRepository.PW)
            ' Passing RFCFunctionImplementation makes its methods marked with
            ' RfcServerFunctionAttribute the handlers for incoming calls.
            server = SAP.Middleware.Connector.RfcServerManager.GetServer(pars, New Type() {GetType(RFCFunctionImplementation)}, rep)
            AddHandler server.RfcServerError, AddressOf OnRfcServerError
            AddHandler server.RfcServerApplicationError, AddressOf OnRfcServerApplicationError
            AddHandler server.RfcServerStateChanged, AddressOf OnServerStateChanged

            ' in order to be able to work with Transaction IDs (TIDs), we must specify a TIDHandler
            ' a TID handler knows wether a certain TID is known, to prevent double processing of a certain IDoc
            If server.TransactionIDHandler Is Nothing Then
                ' The TIDStore gets the chosen storage implementation, TIDPathTXT and the database
                ' settings; a handler that is already set is kept.
                server.TransactionIDHandler = New TIDStore(TIDStoreUnderlyingImplemnetation, TIDPathTXT, DBConnectionParameters.DB_Server, DBConnectionParameters.DB_Database, DBConnectionParameters.DB_User, DBConnectionParameters.DB_PW)
            End If

            ' Starting comes last, so the event handlers and the TID handler are in place before
            ' any call can arrive.
            server.Start()
        Catch ex As Exception
            ErrorFlagServer = True
            ' New messages are put in front, so resString holds the newest error first.
            resString = "EX4.2: " & ex.ToString & vbCrLf & resString
        End Try
    End Sub

    Public Sub CloseServer()
        Try
            ' The Finally block removes the handlers even when Shutdown throws; the outer Catch
            ' then discards that exception, including the one raised when OpenServer never created
            ' a server.
            Try
                ' shutdown the server
                server.Shutdown(True)
            Finally
                RemoveHandler server.RfcServerError, AddressOf OnRfcServerError
                RemoveHandler server.RfcServerApplicationError, AddressOf OnRfcServerApplicationError
                RemoveHandler server.RfcServerStateChanged, AddressOf OnServerStateChanged
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so it writes the shared ServerState fields no matter which instance opened the
    ''' server.
    ''' </summary>
    Private Shared Sub OnServerStateChanged(server As Object, stateEventData As SAP.Middleware.Connector.RfcServerStateChangedEventArgs)
        ' für CALROZO ("serverstate") merken
        ServerState = stateEventData.NewState.ToString
        ' Stores the numeric value of the new state next to its name.
        ServerStateInt = CShort(stateEventData.NewState)
    End Sub

    Private Shared Sub OnRfcServerError(server As Object, errorEventData As SAP.Middleware.Connector.RfcServerErrorEventArgs)
        ' tell that an error has occured, write it to a log file or to the event viewer, etc.
    End Sub

    Private Shared Sub OnRfcServerApplicationError(server As Object, errorEventData As SAP.Middleware.Connector.RfcServerErrorEventArgs)
        ' tell that an application level error has occured, write it to a log file or to the event viewer, etc.
    End Sub

End Class
