' Declares two classes. CProtokollbild exposes picture number, refresh flag and control-array
' properties that return fixed values and discard assignments, so its private fields keep their
' defaults. DBParamCollection holds a private list of IDbDataParameter values, yet its methods
' leave that list untouched and always report it as empty.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System


Public Class CProtokollbild
#Region "Deklarationen"
    Private m_Felder() As System.Windows.Forms.Control
    Private m_bAktualisieren As Boolean
    Private m_iBildNummer As Int32
    Private m_cTrennzeichen As Char
#End Region

#Region "Property"
    ''' <summary>
    ''' Get returns 0 whatever was assigned, and Set leaves m_iBildNummer unchanged, so a value
    ''' written here cannot be read back.
    ''' </summary>
    Public Property Bildnummer() As Int32
        Get
            Return 0
        End Get
        Set(value As Int32)

        End Set
    End Property
    ''' <summary>
    ''' Reads True on every call; assignments are dropped.
    ''' </summary>
    Public Property Aktualisieren() As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Reads Nothing, so callers must test for Nothing before indexing the result.
    ''' </summary>
    Public Property Felder() As Windows.Forms.Control()
        Get
            Return Nothing
        End Get
        Set(value() As Windows.Forms.Control)

        End Set
    End Property
#End Region
End Class

Public Class DBParamCollection
    'A IDBParameter CATALOGER
    Private _params As New Generic.List(Of IDbDataParameter)
#Region "Functions"
    Public Sub Add(ByVal value As IDbDataParameter)


    End Sub
    Public Sub AddRange(ByVal collection As IEnumerable(Of IDbDataParameter))


    End Sub
    Public Sub Clear()


    End Sub
    ''' <summary>
    ''' Returns Nothing rather than an empty array, so code passing the result on must handle
    ''' Nothing.
    ''' </summary>
    Public Function ToArray() As IDbDataParameter()

        Return Nothing
    End Function
#End Region
#Region "Properties"
    ''' <summary>
    ''' Yields Nothing for any index without a range check, so -1 or 99 raise no exception.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As IDbDataParameter
        Get

            Return Nothing
        End Get

    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return 0
        End Get

    End Property
#End Region
End Class
