''' <summary>
''' Sends SNMP traps and supports disposal. SendTrap returns Nothing for any arguments, and
''' GenerateConnectionSign returns zero.
''' </summary>
Public Class c_SNMP_Trap_Sender
    Implements IDisposable

    Private _OK As Boolean = False
#Region " IDisposable Support "
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Passes True to the overridable overload, so a subclass can add cleanup there.
        Dispose(True)
    End Sub
#End Region

    ''' <summary>
    ''' Sendet einen SNMP-Trap
    ''' </summary>
    Public Function SendTrap(ByVal sIP As String, ByVal iPort As Integer, ByVal soid As String, ByVal content As String, Optional ByVal sCommunity As String = "public", Optional ByVal igenericTRAP As Integer = 3, Optional ByVal ispecificTrap As Integer = 0) As String

        ' Returns Nothing even with the defaults, community "public" and generic trap 3.
        Return Nothing
    End Function

    Private Function GenerateConnectionSign() As UInt32
        ' 0UI is an unsigned 32-bit zero, so it matches UInt32 without conversion.
        Return 0UI
    End Function

End Class
