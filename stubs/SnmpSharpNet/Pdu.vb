' Stand-in for the SnmpSharpNet library (not served): PDU, variable bindings and errors as 119_DRANETRA87 uses them.

Public Enum SnmpVersion
    Ver1 = 0
End Enum

Public Enum PduType As Byte
    [Get] = &HA0
    Response = &HA2
    [Set] = &HA3
    Report = &HA8
End Enum

''' <summary>One variable binding: an OID and its value.</summary>
Public Class Vb
    Public Property Oid As Oid
    Public Property Value As AsnType
    Public Sub New(ByVal oid As Oid, ByVal value As AsnType)
        Me.Oid = oid : Me.Value = value
    End Sub
    ''' <summary>The BER tag of a binding (a SEQUENCE).</summary>
    Public ReadOnly Property Type As Byte
        Get
            Return &H30
        End Get
    End Property
    Friend Function Kodiert() As Byte()
        Dim m As New MutableByte
        Oid.encode(m) : Value.encode(m)
        Return Ber.TLV(&H30, m.Daten.ToArray)
    End Function
End Class

Public Class VbCollection
    Inherits List(Of Vb)
    ''' <summary>Adds an OID with a Null value, as a Get asks for it.</summary>
    Public Overloads Sub Add(ByVal oid As String)
        Add(New Oid(oid), New Null)
    End Sub
    Public Overloads Sub Add(ByVal oid As Oid, ByVal value As AsnType)
        Add(New Vb(oid, value))
    End Sub
End Class

Public Class Pdu
    Public Property Type As PduType = PduType.Get
    Public Property RequestId As Integer
    Public Property ErrorStatus As Integer
    Public Property ErrorIndex As Integer
    Public ReadOnly Property VbList As New VbCollection

    Friend Function Kodiert() As Byte()
        Return Ber.Seq(CByte(Type), Ber.Int(RequestId), Ber.Int(ErrorStatus), Ber.Int(ErrorIndex),
                       Ber.TLV(&H30, VbList.SelectMany(Function(v) v.Kodiert).ToArray))
    End Function
    Friend Shared Function Lies(ByVal daten() As Byte) As Pdu
        Dim l As New Ber.Leser(daten)
        Dim inhalt() As Byte = Nothing
        Dim p As New Pdu With {.Type = CType(l.Kopf, PduType)}
        p.RequestId = CInt(l.LiesInt) : p.ErrorStatus = CInt(l.LiesInt) : p.ErrorIndex = CInt(l.LiesInt)
        l.Kopf()
        While l.Pos < l.Laenge
            l.Kopf()
            Dim o As Oid = CType(AsnType.Decode(l.Lies(inhalt), inhalt), Oid)
            Dim tag As Byte = l.Lies(inhalt)
            p.VbList.Add(o, AsnType.Decode(tag, inhalt))
        End While
        Return p
    End Function
End Class

''' <summary>Texts of the PDU error-status values (RFC 3416).</summary>
Public Class SnmpError
    Private Shared ReadOnly Texte() As String = {"noError", "tooBig", "noSuchName", "badValue", "readOnly", "genErr",
        "noAccess", "wrongType", "wrongLength", "wrongEncoding", "wrongValue", "noCreation", "inconsistentValue",
        "resourceUnavailable", "commitFailed", "undoFailed", "authorizationError", "notWritable", "inconsistentName"}
    Public Shared Function ErrorMessage(ByVal errorStatus As Integer) As String
        If errorStatus >= 0 AndAlso errorStatus < Texte.Length Then Return Texte(errorStatus)
        Return "unknown error " & errorStatus
    End Function
End Class

''' <summary>An SNMPv3 answer whose authentication does not check out.</summary>
Public Class SnmpAuthenticationException
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
