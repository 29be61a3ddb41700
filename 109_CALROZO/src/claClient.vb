''' <summary>
''' Holds one client's identity strings, an Active flag and seven server strings, one for each
''' service. Each server string has two properties: a plain one that gets or replaces the whole
''' string, and an overload that takes an Index and reads or overwrites a single character. The
''' indexed getter counts from zero, while its setter passes Index + 1 to Mid, which counts from
''' one, so the same Index names the same character in both directions. All fields start as Nothing
''' until a caller assigns them.
''' </summary>
Public Class claClient

    ''' <summary>
    ''' The identity strings are stored exactly as given, with no checks on format or emptiness.
    ''' </summary>
    Private m_AliasName As String
    Private m_AddressName As String
    Private m_AddressIP As String
    Private m_AddressMACID As String
    Public Property AliasName() As String
        Get
            Return m_AliasName
        End Get
        Set(ByVal value As String)
            m_AliasName = value
        End Set
    End Property
    Public Property AddressName() As String
        Get
            Return m_AddressName
        End Get
        Set(ByVal value As String)
            m_AddressName = value
        End Set
    End Property
    Public Property AddressIP() As String
        Get
            Return m_AddressIP
        End Get
        Set(ByVal value As String)
            m_AddressIP = value
        End Set
    End Property
    Public Property AddressMACID() As String
        Get
            Return m_AddressMACID
        End Get
        Set(ByVal value As String)
            m_AddressMACID = value
        End Set
    End Property

    ''' <summary>
    ''' Active is a plain flag, and nothing in this class ties it to the other fields.
    ''' </summary>
    Private m_Active As Boolean
    Public Property Active() As Boolean
        Get
            Return m_Active
        End Get
        Set(ByVal value As Boolean)
            m_Active = value
        End Set
    End Property

    Private m_WebServer As String
    Public Property WebServer() As String
        Get
            Return m_WebServer
        End Get
        Set(ByVal value As String)
            m_WebServer = value
        End Set
    End Property
    ''' <summary>
    ''' The indexed getter reads the string with a zero-based index, so for "ABC", Index 1 returns
    ''' "B". The string must already be set, and Index must lie between 0 and Length - 1, or the
    ''' read raises an exception.
    ''' </summary>
    Public Property WebServer(ByVal Index As Integer) As Char
        Get
            Return m_WebServer(Index)
        End Get
        Set(ByVal value As Char)
            ' The Mid statement takes a one-based start, hence Index + 1, so for "ABC" with Index
            ' 1 and value "X" the field becomes "AXC". Mid never changes the length, so the string
            ' cannot grow past its current end this way.
            Mid(m_WebServer, Index + 1, 1) = value
        End Set
    End Property

    Private m_CalrozoServer As String
    Public Property CalrozoServer() As String
        Get
            Return m_CalrozoServer
        End Get
        Set(ByVal value As String)
            m_CalrozoServer = value
        End Set
    End Property
    ''' <summary>
    ''' CalrozoServer(Index) follows the same zero-based read and one-based Mid write as
    ''' WebServer(Index).
    ''' </summary>
    Public Property CalrozoServer(ByVal Index As Integer) As Char
        Get
            Return m_CalrozoServer(Index)
        End Get
        Set(ByVal value As Char)
            Mid(m_CalrozoServer, Index + 1, 1) = value
        End Set
    End Property

    Private m_IsoServer As String
    Public Property IsoServer() As String
        Get
            Return m_IsoServer
        End Get
        Set(ByVal value As String)
            m_IsoServer = value
        End Set
    End Property
    ''' <summary>
    ''' IsoServer(Index) uses the same index rules, so the string must be set before any single
    ''' character is read.
    ''' </summary>
    Public Property IsoServer(ByVal Index As Integer) As Char
        Get
            Return m_IsoServer(Index)
        End Get
        Set(ByVal value As Char)
            Mid(m_IsoServer, Index + 1, 1) = value
        End Set
    End Property

    Private m_ModBusTcpServer As String
    Public Property ModBusTcpServer() As String
        Get
            Return m_ModBusTcpServer
        End Get
        Set(ByVal value As String)
            m_ModBusTcpServer = value
        End Set
    End Property
    ''' <summary>
    ''' ModBusTcpServer(Index) also follows these rules, including the need to set the string first.
    ''' </summary>
    Public Property ModBusTcpServer(ByVal Index As Integer) As Char
        Get
            Return m_ModBusTcpServer(Index)
        End Get
        Set(ByVal value As Char)
            Mid(m_ModBusTcpServer, Index + 1, 1) = value
        End Set
    End Property

    Private m_SnmpServer As String

    Public Property SnmpServer() As String
        Get
            Return m_SnmpServer
        End Get
        Set(ByVal value As String)
            m_SnmpServer = value
        End Set
    End Property
    ''' <summary>
    ''' SnmpServer(Index) maps Index 0 to the first character, both when reading and when writing.
    ''' </summary>
    Public Property SnmpServer(ByVal Index As Integer) As Char
        Get
            Return m_SnmpServer(Index)
        End Get
        Set(ByVal value As Char)
            Mid(m_SnmpServer, Index + 1, 1) = value
        End Set
    End Property

    Private m_BACNETServer As String
    Public Property BACNETServer() As String
        Get
            Return m_BACNETServer
        End Get
        Set(ByVal value As String)
            m_BACNETServer = value
        End Set
    End Property
    ''' <summary>
    ''' BACNETServer(Index) reads and writes by the same zero-based Index as the other overloads.
    ''' </summary>
    Public Property BACNETServer(ByVal Index As Integer) As Char
        Get
            Return m_BACNETServer(Index)
        End Get
        Set(ByVal value As Char)
            Mid(m_BACNETServer, Index + 1, 1) = value
        End Set
    End Property


    Private m_CALLAROServer As String
    Public Property CALLAROServer() As String
        Get
            Return m_CALLAROServer
        End Get
        Set(ByVal value As String)
            m_CALLAROServer = value
        End Set
    End Property
    ''' <summary>
    ''' CALLAROServer(Index) writes through Mid as the others do, so the string's length stays the
    ''' same.
    ''' </summary>
    Public Property CALLAROServer(ByVal Index As Integer) As Char
        Get
            Return m_CALLAROServer(Index)
        End Get
        Set(ByVal value As Char)
            Mid(m_CALLAROServer, Index + 1, 1) = value
        End Set
    End Property


End Class
