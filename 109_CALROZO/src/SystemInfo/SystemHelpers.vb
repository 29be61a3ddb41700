' Holds module-wide state for the SystemInfo namespace: text, index and counter fields, a string
' list, a hashtable, two small record structures, and a kernel32 GetVolumeInformation declaration.
' The only logic run here is the field initializers, in declaration order.
Imports CALROZO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Global.SystemInfo
Module SystemHelpers


    Dim _textValue As Object = ""
    Dim _currentEntry As Object = ""

    Structure VolumeRecord
        Dim Caption As String
    End Structure

    Private Structure SizeRecord
        Dim Offset As Integer
        Dim Length As Integer
        Dim Name As String
    End Structure


    Dim _entries As List(Of String) = New List(Of String)
    Dim _lookup As Object = New Hashtable()

    Public _retryCount As Integer = 0
    Dim _counter As Integer = 0

    Dim _sourceName As Object = ""
    Dim _statusText As Object = ""
    Dim _value1 As Object
    Dim _value2 As Object
    Dim _value3 As Object
    Dim _value4 As Object
    Dim _value5 As Object
    Dim _value6 As Object
    Dim _count1 As Integer
    Dim _count2 As Integer
    Dim _sourceValue As Object = ConvertValue(_sourceName)
    Public _publicState As Object
    ''' <summary>
    ''' Starts at -1, which is outside any zero-based index range.
    ''' </summary>
    Public _selectedIndex As Integer = -1

    Public _activeIndex As Integer = -1
    Dim _lastText As Object = ""
    Dim _position As Integer = 0
    Dim _limit As Integer = 5

    ''' <summary>
    ''' Volume and file-system names return through the StringBuilder buffers, whose capacities must
    ''' cover the size arguments; serial number, maximum component length and flags return ByRef,
    ''' and True means the call succeeded.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetVolumeInformation")>
    Private Function GetVolumeInformation(ByVal rootPathName As String, ByVal volumeNameBuffer As StringBuilder, ByVal volumeNameSize As UInteger, ByRef volumeSerialNumber As UInteger, ByRef maximumComponentLength As UInteger, ByRef fileSystemFlags As UInteger, ByVal fileSystemNameBuffer As StringBuilder, ByVal fileSystemNameSize As UInteger) As Boolean
    End Function

End Module
End Namespace
