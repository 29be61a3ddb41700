' Stand-in for SAP .NET Connector (sapnco, not served): the members 113_TALLAVEL calls, written from its callers.
' No SAP system is behind it: functions keep their parameters and tables in memory, STFC_CONNECTION echoes,
' RFC_PING and commits succeed, a server reports its state changes but receives no calls.
Namespace SAP.Middleware.Connector

    Public Class RfcConfigParameters
        Inherits Dictionary(Of String, String)
        Public Const Name As String = "NAME"
        Public Const Client As String = "CLIENT"
        Public Const User As String = "USER"
        Public Const Password As String = "PASSWD"
        Public Const Language As String = "LANG"
        Public Const AppServerHost As String = "ASHOST"
        Public Const AppServerService As String = "ASSERV"
        Public Const SystemNumber As String = "SYSNR"
        Public Const GatewayHost As String = "GWHOST"
        Public Const GatewayService As String = "GWSERV"
        Public Const ProgramID As String = "PROGRAM_ID"
    End Class

    Public Class RfcDestinationManager
        Public Shared Function GetDestination(ByVal parameters As RfcConfigParameters) As RfcDestination
            Return New RfcDestination(parameters)
        End Function
    End Class

    Public Class RfcDestination
        Public ReadOnly Parameters As RfcConfigParameters
        Public ReadOnly Repository As New RfcRepository
        Public Sub New(ByVal parameters As RfcConfigParameters)
            Me.Parameters = parameters
        End Sub
    End Class

    Public Class RfcRepository
        ''' <summary>
        ''' Any name gives a function with empty metadata (ParameterCount 0), and nothing is looked
        ''' up, so an unknown function name never fails here; SAP NCo reads the metadata from the
        ''' system and throws for a name it does not know.
        ''' </summary>
        Public Function CreateFunction(ByVal name As String) As IRfcFunction
            Return New RfcFunction(name)
        End Function
    End Class

    Public Enum RfcDataType
        [CHAR]
        [STRUCTURE]
        TABLE
    End Enum

    Public Enum RfcDirection
        IMPORT = 1
        EXPORT = 2
    End Enum

    Public Class RfcElementMetadata
        Public Name As String
        Public DataType As RfcDataType
    End Class

    Public Class RfcParameterMetadata
        Inherits RfcElementMetadata
        Public Direction As RfcDirection
    End Class

    Public Class RfcFunctionMetadata
        Public ReadOnly Name As String
        Public ReadOnly Parameters As New List(Of RfcParameterMetadata)
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property ParameterCount As Integer
            Get
                Return Parameters.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As RfcParameterMetadata
            Get
                Return Parameters(index)
            End Get
        End Property
    End Class

    Public Interface IRfcStructure
        Sub SetValue(ByVal name As String, ByVal value As Object)
        Function GetValue(ByVal name As String) As Object
        Function GetString(ByVal name As String) As String
    End Interface

    Public Interface IRfcTable
        Inherits IEnumerable(Of IRfcStructure)
        Sub Append()
        Sub SetValue(ByVal name As String, ByVal value As Object)
        ReadOnly Property RowCount As Integer
    End Interface

    Public Interface IRfcFunction
        Inherits IRfcStructure
        ReadOnly Property Metadata As RfcFunctionMetadata
        Function GetTable(ByVal name As String) As IRfcTable
        Sub Invoke(ByVal destination As RfcDestination)
    End Interface

    Friend Class RfcStructure
        Implements IRfcStructure
        Protected Werte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub SetValue(ByVal name As String, ByVal value As Object) Implements IRfcStructure.SetValue
            Werte(name) = value
        End Sub
        Public Function GetValue(ByVal name As String) As Object Implements IRfcStructure.GetValue
            ' A field that was never set reads as an empty string, and SetValue stores any name;
            ' SAP NCo throws for a name that is not in the container's metadata.
            Return If(Werte.ContainsKey(name), Werte(name), "")
        End Function
        Public Function GetString(ByVal name As String) As String Implements IRfcStructure.GetString
            Return CStr(GetValue(name))
        End Function
    End Class

    Friend Class RfcTable
        Implements IRfcTable
        Private Zeilen As New List(Of IRfcStructure)
        Public Sub Append() Implements IRfcTable.Append
            Zeilen.Add(New RfcStructure)
        End Sub
        ' sets the field of the current (last appended) row
        Public Sub SetValue(ByVal name As String, ByVal value As Object) Implements IRfcTable.SetValue
            Zeilen(Zeilen.Count - 1).SetValue(name, value)
        End Sub
        Public ReadOnly Property RowCount As Integer Implements IRfcTable.RowCount
            Get
                Return Zeilen.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of IRfcStructure) Implements IEnumerable(Of IRfcStructure).GetEnumerator
            Return Zeilen.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Zeilen.GetEnumerator()
        End Function
    End Class

    Friend Class RfcFunction
        Inherits RfcStructure
        Implements IRfcFunction
        Private ReadOnly m_Metadata As RfcFunctionMetadata
        Private Tabellen As New Dictionary(Of String, IRfcTable)(StringComparer.OrdinalIgnoreCase)
        Public Sub New(ByVal name As String)
            m_Metadata = New RfcFunctionMetadata(name)
        End Sub
        Public ReadOnly Property Metadata As RfcFunctionMetadata Implements IRfcFunction.Metadata
            Get
                Return m_Metadata
            End Get
        End Property
        Public Function GetTable(ByVal name As String) As IRfcTable Implements IRfcFunction.GetTable
            If Not Tabellen.ContainsKey(name) Then Tabellen(name) = New RfcTable
            Return Tabellen(name)
        End Function
        Public Sub Invoke(ByVal destination As RfcDestination) Implements IRfcFunction.Invoke
            ' Nothing is sent anywhere. Only STFC_CONNECTION does anything, by copying REQUTEXT to
            ' ECHOTEXT, and every other function returns with its values unchanged; SAP NCo runs
            ' the function in the system behind the destination.
            If m_Metadata.Name = "STFC_CONNECTION" Then SetValue("ECHOTEXT", GetValue("REQUTEXT"))
        End Sub
    End Class

    Public Class RfcTID
        Public ReadOnly TID As String
        Public Sub New(ByVal tid As String)
            Me.TID = tid
        End Sub
    End Class

    Public Class RfcTransaction
        Public ReadOnly Tid As New RfcTID(Guid.NewGuid().ToString("N").ToUpper().Substring(0, 24))
        Public ReadOnly Functions As New List(Of IRfcFunction)
        Public Sub AddFunction(ByVal rfcFunction As IRfcFunction)
            Functions.Add(rfcFunction)
        End Sub
        Public Sub Commit(ByVal destination As RfcDestination)
            For Each f As IRfcFunction In Functions
                f.Invoke(destination)
            Next
        End Sub
    End Class

    Public Class RfcServerContext
    End Class

    Public Class RfcServerContextInfo
    End Class

    Public Interface ITransactionIDHandler
        Function CheckTransactionID(ByVal ctx As RfcServerContextInfo, ByVal tid As RfcTID) As Boolean
        Sub Commit(ByVal ctx As RfcServerContextInfo, ByVal tid As RfcTID)
        Sub Rollback(ByVal ctx As RfcServerContextInfo, ByVal tid As RfcTID)
        Sub ConfirmTransactionID(ByVal ctx As RfcServerContextInfo, ByVal tid As RfcTID)
    End Interface

    <AttributeUsage(AttributeTargets.Method)>
    Public Class RfcServerFunctionAttribute
        Inherits Attribute
        Public Name As String
        Public [Default] As Boolean
    End Class

    Public Enum RfcServerState
        Starting
        Running
        Stopping
        Stopped
    End Enum

    Public Class RfcServerErrorEventArgs
        Inherits EventArgs
        Public ReadOnly Error_ As Exception
        Public Sub New(ByVal e As Exception)
            Error_ = e
        End Sub
    End Class

    Public Class RfcServerStateChangedEventArgs
        Inherits EventArgs
        Public ReadOnly OldState As RfcServerState
        Public ReadOnly NewState As RfcServerState
        Public Sub New(ByVal oldState As RfcServerState, ByVal newState As RfcServerState)
            Me.OldState = oldState
            Me.NewState = newState
        End Sub
    End Class

    Public Class RfcServerManager
        Public Shared Function GetServer(ByVal parameters As RfcConfigParameters, ByVal handlers As Type(), ByVal repository As RfcRepository) As RfcServer
            Return New RfcServer(parameters, handlers, repository)
        End Function
    End Class

    ' Registers nowhere: no gateway is reachable, so the handlers are never called.
    Public Class RfcServer
        Public ReadOnly Parameters As RfcConfigParameters
        Public ReadOnly Handlers As Type()
        Public ReadOnly Repository As RfcRepository
        Public TransactionIDHandler As ITransactionIDHandler
        Public Event RfcServerError As EventHandler(Of RfcServerErrorEventArgs)
        Public Event RfcServerApplicationError As EventHandler(Of RfcServerErrorEventArgs)
        Public Event RfcServerStateChanged As EventHandler(Of RfcServerStateChangedEventArgs)
        Private State As RfcServerState = RfcServerState.Stopped

        Public Sub New(ByVal parameters As RfcConfigParameters, ByVal handlers As Type(), ByVal repository As RfcRepository)
            Me.Parameters = parameters
            Me.Handlers = handlers
            Me.Repository = repository
        End Sub

        Private Sub Wechsel(ByVal neu As RfcServerState)
            Dim alt As RfcServerState = State
            State = neu
            RaiseEvent RfcServerStateChanged(Me, New RfcServerStateChangedEventArgs(alt, neu))
        End Sub

        Public Sub Start()
            ' No gateway connection is made. Start only raises the Starting and Running state
            ' events, one after the other, and cannot fail.
            Wechsel(RfcServerState.Starting)
            Wechsel(RfcServerState.Running)
        End Sub

        Public Sub Shutdown(ByVal abortRunningCalls As Boolean)
            ' The abortRunningCalls argument is ignored here, and the Stopping and Stopped events
            ' are raised one after the other with no wait.
            Wechsel(RfcServerState.Stopping)
            Wechsel(RfcServerState.Stopped)
        End Sub
    End Class

End Namespace
