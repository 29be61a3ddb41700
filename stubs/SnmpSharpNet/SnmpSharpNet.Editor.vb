' Stand-in for the SnmpSharpNet library (not served): the members the editor's SNMP browser (032_ValvoTra)
' calls besides those of 119_DRANETRA87 - GetNext for the MIB walk and Oid.IsRootOf.

Partial Public Class SimpleSnmp
    ''' <summary>GETNEXT: the bindings that follow the given OIDs; Nothing on timeout or an error status.</summary>
    Public Function GetNext(ByVal version As SnmpVersion, ByVal oids() As String) As Dictionary(Of Oid, AsnType)
        Dim p As New Pdu With {.Type = CType(&HA1, PduType)}
        For Each o As String In oids
            p.VbList.Add(o)
        Next
        Return Anfrage(version, p)
    End Function
End Class

Partial Public Class Oid
    ''' <summary>True when this OID is a prefix of (or equal to) the other one.</summary>
    Public Function IsRootOf(ByVal other As Oid) As Boolean
        If other Is Nothing OrElse other._teile.Length < _teile.Length Then Return False
        For i As Integer = 0 To _teile.Length - 1
            If other._teile(i) <> _teile(i) Then Return False
        Next
        Return True
    End Function
End Class
