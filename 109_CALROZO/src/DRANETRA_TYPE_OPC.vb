' Implements the shared iDRANETRA_Type channel interface together with IDisposable, and keeps OPC
' connection state in fields: the server, one group, server handles, error codes and an array of
' OPCItem records. Of the members shown, only the item-state callbacks and the read-complete
' handler act. DatenFehlermelden and Datenzuordnen set and clear one shared transfer-error flag,
' and theGrp_ReadComplete hands control to theGrp_DataChange. The interface getters return Nothing
' or 0, and their setters keep no value.
Imports Schnittstellen

''' <summary>
''' Channel driver behind the shared iDRANETRA_Type interface; the host drives it through DRANETRA_INIT,
''' Connect, DRANETRA_Auftrag, DRANETRA_Beenden and Disconnect, and receives status through HostCallBack.
''' </summary>
Public Class DRANETRA_TYPE_OPC
    Implements IDisposable
    Implements Schnittstellen.iDRANETRA_Type

    Private th00 As Threading.Thread

    Private OPCServerName As String
    Private OPC_Timer As Long

    Private bConnect As Boolean

    Private opcServer As OPC.Data.OpcServer

    Private theGrp As OPC.Data.OpcGroup

    Private ServerHandles As Integer()
    Private OPC_Errors As Integer()
    Private ItemArray_ItemCnt As Integer

    ''' <summary>
    ''' Each OPCItem entry bundles an item's name, its server handle, its variant type, its last
    ''' value and its access rights, so one array element carries what is needed to address that
    ''' item and read its result.
    ''' </summary>
    Structure OPCItem
        Dim Name As String
        Dim GR As Integer
        Dim PV As Integer
        Dim Intervall As Integer
        Dim Modus As Integer
        Dim ServerHandle As Integer 'Handle für Verbindung zum Server
        Dim OPC_VarTyp As Integer
        Dim OPCValue As Object
        Dim AccessRights As OPC.Data.Interface.OPCACCESSRIGHTS
    End Structure

    Dim DbKomm As Boolean 'Datenbank gefunden...

    Private OPCItem_Array() As OPCItem

    Dim OPC_Auftrag() As Short

    Private pHostCallback As Schnittstellen.iDRANETRA_Status
    Private ByteErrVektor() As Short

    Private Function GetOPCItem_Array(a As Integer, b As Integer) As OPCItem
        Return Nothing
    End Function


    Public Property ZyklischZeit() As Long Implements Schnittstellen.iDRANETRA_Type.ZyklischZeit
        Get
            ZyklischZeit = 0
        End Get
        Set(ByVal value As Long)
        End Set
    End Property

    Public Property OPC_ServerName() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Sub Connect() Implements Schnittstellen.iDRANETRA_Type.Connect


    End Sub

    Public Sub Disconnect() Implements Schnittstellen.iDRANETRA_Type.Disconnect


    End Sub


    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGloVarName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag


    End Sub

    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return Nothing
        End Get
        Set(ByVal value As Schnittstellen.iDRANETRA_Status)
        End Set
    End Property


    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden

    End Sub

    Private Sub WriteOPC(ByVal TagName As String)

    End Sub

    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVDF() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT


    End Sub

    Public Sub ReadAll()

    End Sub

    ''' <summary>
    ''' Shared by DatenFehlermelden and Datenzuordnen, so it always reflects whichever of the two
    ''' ran last, with no count of how many items failed.
    ''' </summary>
    Dim bErrorOnTransfer As Boolean
    ''' <summary>
    ''' Sets the flag without looking at s, so any reported item state counts as a transfer error
    ''' until Datenzuordnen runs again.
    ''' </summary>
    Public Sub DatenFehlermelden(ByVal s As OPC.Data.OPCItemState)
        bErrorOnTransfer = True

    End Sub
    ''' <summary>
    ''' Clears the flag without inspecting s; one successful assignment after several failures
    ''' resets it to False.
    ''' </summary>
    Public Sub Datenzuordnen(ByVal s As OPC.Data.OPCItemState)

        bErrorOnTransfer = False
    End Sub

    Public Sub theGrp_DataChange(ByVal source As Object, ByVal e As OPC.Data.DataChangeEventArgs)

    End Sub
    Public Sub theGrp_ReadComplete(ByVal source As Object, ByVal e As OPC.Data.ReadCompleteEventArgs)
        ' Passes Nothing instead of the read-complete arguments, so theGrp_DataChange must not
        ' rely on its event argument when it is reached this way.
        theGrp_DataChange(source, Nothing)
    End Sub


    Public Sub theGrp_WriteComplete(ByVal source As Object, ByVal e As OPC.Data.WriteCompleteEventArgs)
    End Sub

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Nothing
        End Get
    End Property

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose


    End Sub


    Public Sub TimerReadall()

    End Sub



End Class
