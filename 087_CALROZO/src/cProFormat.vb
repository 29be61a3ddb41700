' Turns one stored token string into output text: ZeichenketteAusgeben checks, in order, a "^"
' character-code prefix, markers that yield nothing, repeat markers for dashes or spaces, then
' whole-string keywords for date, time, counter and line or page breaks, and otherwise returns the
' text. Date and time keywords read MyDate, and the counter lives in the instance, so repeated
' calls on one object keep counting. Zeichenkette must be set before output is requested, and
' GetProtokollHeader supplies a column label from the field name or number.
Imports System.Text
Imports System.Windows.Forms.Control

Public Class CProFormat
    Inherits Windows.Forms.Control

#Region "eigene Properties"
    ''' <summary>
    ''' Holds the token; if it stays Nothing, ZeichenketteAusgeben fails at its first ToUpper call.
    ''' </summary>
    Private m_strZeichenkette As String
    Private m_Fieldnumber As Integer
    Private m_MyDate As Date
    Public Property MyDate() As Date
        Get
            Return m_MyDate
        End Get
        Set(value As Date)
            m_MyDate = value
        End Set
    End Property
    Public Property Feldnummer() As Integer
        Get
            Return m_Fieldnumber
        End Get
        Set(value As Integer)
            m_Fieldnumber = value
        End Set
    End Property
    Private m_Feldname As String
    Public Property Feldname() As String
        Get
            Return m_Feldname
        End Get
        Set(value As String)
            m_Feldname = value
        End Set
    End Property
    Public Property Zeichenkette() As String
        Get
            Return m_strZeichenkette
        End Get
        Set(value As String)
            m_strZeichenkette = value
        End Set
    End Property

    Private m_NurAlsProtokollFeld As Boolean
    Public Property NurAlsProtokollFeld() As Boolean
        Get
            Return m_NurAlsProtokollFeld
        End Get
        Set(ByVal value As Boolean)
            m_NurAlsProtokollFeld = value
        End Set
    End Property
#End Region

    Public Sub New()
        ' Date and time keywords report the moment the object was built unless MyDate is assigned
        ' later; it is not refreshed on each call.
        MyDate = Now
    End Sub

    Public Function ZeichenketteAusgeben() As String
        Dim ArtCode As Integer

        ' The text after the caret is converted to an integer character code, so "^9" returns the
        ' character with code 9; a non-numeric tail makes the conversion throw.
        If Strings.Left(m_strZeichenkette, 1) = "^" Then
            ArtCode = Strings.Right(m_strZeichenkette, Len(m_strZeichenkette) - 1)
            Return Chr(ArtCode)
        End If

        ' Each marker matches anywhere in the string and regardless of case, because the string is
        ' upper-cased before the binary comparison, and any match produces empty output.
        If InStr(1, m_strZeichenkette.ToUpper, "@DRUCKER=", CompareMethod.Binary) > 0 Then Return ""
        If InStr(1, m_strZeichenkette.ToUpper, "@PHOEHE=", CompareMethod.Binary) > 0 Then Return ""
        If InStr(1, m_strZeichenkette.ToUpper, "@PBREITE=", CompareMethod.Binary) > 0 Then Return ""
        If InStr(1, m_strZeichenkette.ToUpper, "@PSIZE=", CompareMethod.Binary) > 0 Then Return ""
        If InStr(1, m_strZeichenkette.ToUpper, "@FN=", CompareMethod.Binary) > 0 Then Return ""
        If InStr(1, m_strZeichenkette.ToUpper, "@FONT=", CompareMethod.Binary) > 0 Then Return ""
        If InStr(1, m_strZeichenkette.ToUpper, "@FSIZE=", CompareMethod.Binary) > 0 Then Return ""

        If InStr(1, m_strZeichenkette.ToUpper, "@LINIE=", CompareMethod.Binary) > 0 _
           Or InStr(1, m_strZeichenkette.ToUpper, "@_LINE=", CompareMethod.Binary) > 0 Then
            ' Drops the first seven characters, the length of both markers, and Val reads the
            ' leading number, so "@LINIE=12" yields twelve dashes and a missing number yields an
            ' empty string.
            Dim inLaenge As Integer = CInt(Val(Strings.Right(m_strZeichenkette, Len(m_strZeichenkette) - 7)))
            Dim sbUL As StringBuilder = New StringBuilder(inLaenge)
            For inIndex = 1 To inLaenge
                sbUL.Append("-")
            Next inIndex
            Return sbUL.ToString
        ElseIf InStr(1, m_strZeichenkette.ToUpper, "@LEER=", CompareMethod.Binary) > 0 _
          Or InStr(1, m_strZeichenkette.ToUpper, "@SPAC=", CompareMethod.Binary) > 0 _
          Or InStr(1, m_strZeichenkette, "@SPACE=", CompareMethod.Binary) > 0 _
          Then
            ' Skips the six- or seven-character prefix, so "@LEER=5" gives five spaces.
            Dim inPrefix As Integer = If(InStr(1, m_strZeichenkette, "@SPACE=", CompareMethod.Binary) > 0, 7, 6)
            Dim inLaenge As Integer = CInt(Val(Strings.Right(m_strZeichenkette.ToUpper, Len(m_strZeichenkette) - inPrefix)))
            Dim sbUL As StringBuilder = New StringBuilder(inLaenge)
            For inIndex = 1 To inLaenge
                sbUL.Append(" ")
            Next inIndex
            Return sbUL.ToString
        End If


        ' Only an exact whole-string match selects a case, compared in upper case, so "@datum"
        ' works but "@DATUM x" falls through to the final branch.
        Select Case m_strZeichenkette.ToUpper
            Case "@FETT", "@NFETT", "@UNTER", "@NUNTER", "@KURSIV", "@NKURSIV"
                'ausgabe wird durch die IDS realisiert
                Return ""
            ' Builds day:month:year with each part cut to two digits, so day 5 of month 3 gives
            ' "05:03" followed by the last two digits of the year.
            Case "@DATUM"
                Dim astrDate(4) As String
                astrDate(0) = Strings.Right("00" & MyDate.Day.ToString, 2)
                astrDate(1) = ":"
                astrDate(2) = Strings.Right("00" & MyDate.Month.ToString, 2)
                astrDate(3) = ":"
                astrDate(4) = Strings.Right("00" & MyDate.Year.ToString, 2)
                Return String.Concat(astrDate)
            Case "@ZEIT"
                Dim astrZeit(4) As String
                astrZeit(0) = Strings.Right("00" & MyDate.Hour.ToString, 2)
                astrZeit(1) = ":"
                astrZeit(2) = Strings.Right("00" & MyDate.Minute.ToString, 2)
                astrZeit(3) = ":"
                astrZeit(4) = Strings.Right("00" & MyDate.Second.ToString, 2)
                Return String.Concat(astrZeit)
            ' These single-value keywords return numbers without zero padding, so day 5 gives "5".
            Case "@TAG"
                Return MyDate.Day.ToString
            Case "@MONAT"
                Return MyDate.Month.ToString
            Case "@STUNDE"
                Return MyDate.Hour.ToString
            Case "@MINUTE"
                Return MyDate.Minute.ToString
            Case "@SEKUNDE"
                Return MyDate.Second.ToString
            Case "@DB_DATE"
                ' Short date and full date-time text follow the current culture's format.
                Return MyDate.ToShortDateString
            Case "@DB_TIME"
                Dim astrDBTime(4) As String
                astrDBTime(0) = Strings.Right("00" & MyDate.Hour.ToString, 2)
                astrDBTime(1) = ":"
                astrDBTime(2) = Strings.Right("00" & MyDate.Minute.ToString, 2)
                astrDBTime(3) = ":"
                astrDBTime(4) = Strings.Right("00" & MyDate.Second.ToString, 2)
                Return String.Concat(astrDBTime)
            Case "@DBDATE_TIME"
                Return MyDate.ToString
            Case "@DBAUTO_INCREMENT"
                ' The counter belongs to the instance and is incremented before it is returned, so
                ' the first call gives "1"; once it passes Integer.MaxValue - 2 it restarts at 0
                ' and that call returns "0".
                m_DBAutoIncrement = m_DBAutoIncrement + 1
                If m_DBAutoIncrement > Integer.MaxValue - 2 Then
                    m_DBAutoIncrement = 0
                End If

                Return m_DBAutoIncrement.ToString
            Case "@ZEILE"
                Return vbLf
            Case "@SEITE"
                Return vbFormFeed
            Case Else
                ' Unrecognised keywords and ordinary text come back unchanged.
                Return m_strZeichenkette
        End Select

    End Function

    Private m_DBAutoIncrement As Int64
    'beim Auslösen wird us Protokoll-Feldern auch der Headertext geliefert
    'Dieser besteht aus dem ProtokollfeldName oder wenn dieser nicht vorhanden
    'aus dem Kürzel ViNR_ViNr
    Public Function GetProtokollHeader() As String
        ' A Nothing or empty field name falls back to the number, so Feldnummer 3 gives "ViNr_3".
        If m_Feldname IsNot Nothing AndAlso m_Feldname <> String.Empty Then Return m_Feldname
        Return "ViNr_" & m_Fieldnumber.ToString
    End Function
End Class
