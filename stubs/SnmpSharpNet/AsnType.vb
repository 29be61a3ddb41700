' Stand-in for the SnmpSharpNet library (not served): the ASN.1/BER value types that 119_DRANETRA87 uses.
Imports System.Net
Imports System.Text

''' <summary>Type tags of SNMP values (RFC 1155/2578, RFC 3416).</summary>
Public Class SnmpConstants
    Public Const SMI_INTEGER As Byte = &H2
    Public Const SMI_STRING As Byte = &H4
    Public Const SMI_NULL As Byte = &H5
    Public Const SMI_OBJECTID As Byte = &H6
    Public Const SMI_IPADDRESS As Byte = &H40
    Public Const SMI_COUNTER32 As Byte = &H41
    Public Const SMI_GAUGE32 As Byte = &H42
    Public Const SMI_UNSIGNED32 As Byte = &H42
    Public Const SMI_TIMETICKS As Byte = &H43
    Public Const SMI_APPSTRING As Byte = &H44
    Public Const SMI_COUNTER64 As Byte = &H46

    Public Shared Function GetTypeName(ByVal type As Byte) As String
        Select Case type
            Case SMI_INTEGER : Return "Integer32"
            Case SMI_STRING : Return "OctetString"
            Case SMI_NULL : Return "Null"
            Case SMI_OBJECTID : Return "ObjectId"
            Case SMI_IPADDRESS : Return "IPAddress"
            Case SMI_COUNTER32 : Return "Counter32"
            Case SMI_GAUGE32 : Return "Gauge32"
            Case SMI_TIMETICKS : Return "TimeTicks"
            Case SMI_APPSTRING : Return "Opaque"
            Case SMI_COUNTER64 : Return "Counter64"
            Case &H80 : Return "noSuchObject"
            Case &H81 : Return "noSuchInstance"
            Case &H82 : Return "endOfMibView"
        End Select
        Return "Unknown"
    End Function
End Class

''' <summary>A growing byte buffer; encode writes a value's BER bytes into it.</summary>
Public Class MutableByte
    Friend Daten As New List(Of Byte)
    Public ReadOnly Property Length As Integer
        Get
            Return Daten.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Integer) As Byte
        Get
            Return Daten(index)
        End Get
    End Property
    Friend Sub Append(ByVal b() As Byte)
        Daten.AddRange(b)
    End Sub
End Class

''' <summary>An SNMP value: its type tag and content bytes.</summary>
Public MustInherit Class AsnType
    Protected _type As Byte
    Public ReadOnly Property Type As Byte
        Get
            Return _type
        End Get
    End Property
    Friend MustOverride Function Inhalt() As Byte()
    Public Sub encode(ByVal buffer As MutableByte)
        buffer.Append(Ber.TLV(_type, Inhalt()))
    End Sub

    ''' <summary>Makes the value of a decoded tag and content.</summary>
    Friend Shared Function Decode(ByVal tag As Byte, ByVal v() As Byte) As AsnType
        Select Case tag
            Case SnmpConstants.SMI_INTEGER : Return New Integer32(CInt(Ber.ToSigned(v)))
            ' Opaque (0x44) decodes as an OctetString that keeps the received tag, so a type test
            ' against an Opaque class cannot succeed with this stub; SnmpSharpNet decodes it into
            ' its own Opaque class.
            Case SnmpConstants.SMI_STRING, SnmpConstants.SMI_APPSTRING : Return New OctetString(v) With {._type = tag}
            Case SnmpConstants.SMI_OBJECTID : Return Oid.FromBer(v)
            Case SnmpConstants.SMI_IPADDRESS : Return New IpAddress(New Net.IPAddress(v))
            ' Counter32, Gauge32 and TimeTicks all come back as plain UInteger32 objects that
            ' carry the received tag. A test such as TypeOf v Is TimeTicks or TypeOf v Is Gauge32
            ' is therefore False in this stub, while SnmpSharpNet returns instances of its
            ' Counter32, Gauge32 and TimeTicks classes.
            Case SnmpConstants.SMI_COUNTER32, SnmpConstants.SMI_GAUGE32, SnmpConstants.SMI_TIMETICKS
                Return New UInteger32(CUInt(Ber.ToUnsigned(v))) With {._type = tag}
            Case SnmpConstants.SMI_COUNTER64 : Return New Counter64(Ber.ToUnsigned(v))
        End Select
        Return New Null With {._type = tag}
    End Function
End Class

Friend Class Null
    Inherits AsnType
    Public Sub New()
        _type = SnmpConstants.SMI_NULL
    End Sub
    Friend Overrides Function Inhalt() As Byte()
        Return New Byte() {}
    End Function
    Public Overrides Function ToString() As String
        Return SnmpConstants.GetTypeName(_type)
    End Function
End Class

Public Class Integer32
    Inherits AsnType
    Private _wert As Integer
    Public Sub New(ByVal value As Integer)
        _type = SnmpConstants.SMI_INTEGER : _wert = value
    End Sub
    Friend Overrides Function Inhalt() As Byte()
        Return Ber.FromSigned(_wert)
    End Function
    Public Overrides Function ToString() As String
        Return _wert.ToString
    End Function
End Class

Public Class UInteger32
    Inherits AsnType
    Private _wert As UInteger
    Public Sub New(ByVal value As UInteger)
        _type = SnmpConstants.SMI_UNSIGNED32 : _wert = value
    End Sub
    Friend Overrides Function Inhalt() As Byte()
        Return Ber.FromUnsigned(_wert)
    End Function
    Public Overrides Function ToString() As String
        Return _wert.ToString
    End Function
End Class

Public Class Gauge32
    Inherits UInteger32
    Public Sub New(ByVal value As UInteger)
        MyBase.New(value)
        _type = SnmpConstants.SMI_GAUGE32
    End Sub
End Class

Public Class TimeTicks
    Inherits UInteger32
    ''' <summary>
    ''' ToString is inherited from UInteger32 and prints the raw count of hundredths of a second,
    ''' for example 360000 for one hour; SnmpSharpNet's TimeTicks formats the value as days, hours,
    ''' minutes and seconds.
    ''' </summary>
    Public Sub New(ByVal value As UInteger)
        MyBase.New(value)
        _type = SnmpConstants.SMI_TIMETICKS
    End Sub
End Class

Public Class Counter64
    Inherits AsnType
    Private _wert As ULong
    Public Sub New(ByVal value As ULong)
        _type = SnmpConstants.SMI_COUNTER64 : _wert = value
    End Sub
    Public Sub New(ByVal value As String)
        Me.New(ULong.Parse(value))
    End Sub
    Friend Overrides Function Inhalt() As Byte()
        Return Ber.FromUnsigned(_wert)
    End Function
    Public Overrides Function ToString() As String
        Return _wert.ToString
    End Function
End Class

Public Class OctetString
    Inherits AsnType
    Friend _daten() As Byte
    Public Sub New(ByVal value As String)
        Me.New(Encoding.Default.GetBytes(value))
    End Sub
    Friend Sub New(ByVal value() As Byte)
        _type = SnmpConstants.SMI_STRING : _daten = value
    End Sub
    Friend Overrides Function Inhalt() As Byte()
        Return _daten
    End Function
    Public Overrides Function ToString() As String
        Return Encoding.Default.GetString(_daten)
    End Function
End Class

Public Class IpAddress
    Inherits AsnType
    Friend _adresse As Net.IPAddress
    ''' <summary>A dotted address or a host name (the first IPv4 address it resolves to).</summary>
    Public Sub New(ByVal value As String)
        _type = SnmpConstants.SMI_IPADDRESS
        If Not Net.IPAddress.TryParse(value, _adresse) Then
            _adresse = Array.Find(Dns.GetHostAddresses(value), Function(a) a.AddressFamily = Sockets.AddressFamily.InterNetwork)
        End If
    End Sub
    Friend Sub New(ByVal value As Net.IPAddress)
        _type = SnmpConstants.SMI_IPADDRESS : _adresse = value
    End Sub
    Friend Overrides Function Inhalt() As Byte()
        Return _adresse.GetAddressBytes()
    End Function
    Public Overrides Function ToString() As String
        Return _adresse.ToString
    End Function
End Class

Public Class Oid
    Inherits AsnType
    Private _teile() As UInteger
    ''' <summary>Dotted form, e.g. "1.3.6.1.2.1.1.5.0".</summary>
    Public Sub New(ByVal value As String)
        _type = SnmpConstants.SMI_OBJECTID
        _teile = Array.ConvertAll(value.Trim.Trim("."c).Split("."c), Function(s) UInteger.Parse(s))
    End Sub
    Friend Shared Function FromBer(ByVal v() As Byte) As Oid
        Dim teile As New List(Of UInteger)
        Dim wert As UInteger = 0
        For Each b As Byte In v
            wert = (wert << 7) Or CUInt(b And &H7F)
            If (b And &H80) = 0 Then
                If teile.Count = 0 Then
                    teile.Add(Math.Min(wert \ 40UI, 2UI)) : teile.Add(wert - teile(0) * 40UI)
                Else
                    teile.Add(wert)
                End If
                wert = 0
            End If
        Next
        Return New Oid(String.Join(".", teile))
    End Function
    Friend Overrides Function Inhalt() As Byte()
        Dim r As New List(Of Byte)
        For i As Integer = 1 To _teile.Length - 1
            Dim wert As UInteger = If(i = 1, _teile(0) * 40UI + _teile(1), _teile(i))
            Dim bytes As New List(Of Byte) From {CByte(wert And &H7F)}
            wert >>= 7
            While wert > 0
                bytes.Insert(0, CByte((wert And &H7F) Or &H80)) : wert >>= 7
            End While
            r.AddRange(bytes)
        Next
        Return r.ToArray
    End Function
    Public Overrides Function ToString() As String
        Return String.Join(".", _teile)
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Return TypeOf obj Is Oid AndAlso obj.ToString = ToString()
    End Function
    Public Overrides Function GetHashCode() As Integer
        Return ToString.GetHashCode
    End Function
End Class

''' <summary>BER lengths, integers and a reader over received bytes.</summary>
Friend Class Ber
    Public Shared Function TLV(ByVal tag As Byte, ByVal v() As Byte) As Byte()
        Dim r As New List(Of Byte) From {tag}
        If v.Length < 128 Then
            r.Add(CByte(v.Length))
        Else
            Dim l() As Byte = FromUnsigned(CULng(v.Length))
            If l(0) = 0 Then l = l.Skip(1).ToArray
            r.Add(CByte(&H80 Or l.Length)) : r.AddRange(l)
        End If
        r.AddRange(v)
        Return r.ToArray
    End Function
    Public Shared Function Seq(ByVal tag As Byte, ParamArray teile()() As Byte) As Byte()
        Return TLV(tag, teile.SelectMany(Function(t) t).ToArray)
    End Function
    Public Shared Function Int(ByVal wert As Long) As Byte()
        Return TLV(SnmpConstants.SMI_INTEGER, FromSigned(wert))
    End Function
    Public Shared Function Str(ByVal v() As Byte) As Byte()
        Return TLV(SnmpConstants.SMI_STRING, v)
    End Function
    Public Shared Function FromSigned(ByVal wert As Long) As Byte()
        Dim b As New List(Of Byte)(BitConverter.GetBytes(wert).Reverse)
        While b.Count > 1 AndAlso ((b(0) = 0 AndAlso b(1) < &H80) OrElse (b(0) = &HFF AndAlso b(1) >= &H80))
            b.RemoveAt(0)
        End While
        Return b.ToArray
    End Function
    Public Shared Function FromUnsigned(ByVal wert As ULong) As Byte()
        Dim b As New List(Of Byte)(BitConverter.GetBytes(wert).Reverse)
        b.Insert(0, 0)
        While b.Count > 1 AndAlso b(0) = 0 AndAlso b(1) < &H80
            b.RemoveAt(0)
        End While
        Return b.ToArray
    End Function
    Public Shared Function ToSigned(ByVal v() As Byte) As Long
        Dim wert As Long = If(v.Length > 0 AndAlso v(0) >= &H80, -1L, 0L)
        For Each b As Byte In v
            wert = (wert << 8) Or b
        Next
        Return wert
    End Function
    Public Shared Function ToUnsigned(ByVal v() As Byte) As ULong
        Dim wert As ULong = 0
        For Each b As Byte In v
            wert = (wert << 8) Or b
        Next
        Return wert
    End Function

    ''' <summary>Reads tag-length-value elements one after another; Pos is the place in the whole buffer.</summary>
    Friend Class Leser
        Private _daten() As Byte
        Public Pos As Integer
        Public Sub New(ByVal daten() As Byte)
            _daten = daten
        End Sub
        Public ReadOnly Property Laenge As Integer
            Get
                Return _daten.Length
            End Get
        End Property
        ''' <summary>Reads an element's tag and length and stays at the start of its content.</summary>
        Public Function Kopf(Optional ByRef laenge As Integer = 0) As Byte
            Dim tag As Byte = _daten(Pos)
            laenge = _daten(Pos + 1)
            Pos += 2
            If laenge >= &H80 Then
                Dim n As Integer = laenge And &H7F
                laenge = 0
                For i As Integer = 1 To n
                    laenge = (laenge << 8) Or _daten(Pos) : Pos += 1
                Next
            End If
            Return tag
        End Function
        ''' <summary>Reads one element; returns its tag and its content.</summary>
        Public Function Lies(ByRef inhalt() As Byte) As Byte
            Dim laenge As Integer
            Dim tag As Byte = Kopf(laenge)
            inhalt = _daten.Skip(Pos).Take(laenge).ToArray
            Pos += laenge
            Return tag
        End Function
        ''' <summary>Reads one element and returns it whole, tag and length included.</summary>
        Public Function LiesGanz() As Byte()
            Dim anfang As Integer = Pos
            Lies(Nothing)
            Return _daten.Skip(anfang).Take(Pos - anfang).ToArray
        End Function
        Public Function LiesInt() As Long
            Return ToSigned(LiesBytes)
        End Function
        Public Function LiesBytes() As Byte()
            Dim v() As Byte = Nothing
            Lies(v)
            Return v
        End Function
    End Class
End Class
