' Keeps a running count, for each value of a status input, of how many seconds that status has
' been active, and stores each count as a pair of 16-bit words in an output array reached through
' the VDF interface. FB_Init copies the host's parameter descriptors into m_IN and m_Out and
' records the current second. Each FB_Execute call reads the status, adds the seconds passed since
' the previous call to that status's pair, and leaves the current second in Seku_Speicher for the
' next call. A reset bit clears every pair. The remaining properties describe the block's
' parameters, category and run conditions to the host.
Imports FB_Interfaces
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Private m_Timeout As Integer = 1000  '1 Sekunden Wartezeit bis Fehler
    Private m_Modus As Integer = 0
    Private m_Error As Integer    '0 als Fehlerfrei Signalisieren
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Parameter descriptors copied in FB_Init; indexes 0 to 255 exist, and FB_Execute reads
    ''' m_IN(1) as the status, m_IN(2) as the reset bit and m_Out(1) as the counter array.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB ByteChronoAy"
    Private m_IN_Parameter_Length As Integer = 2
    Private m_Out_Parameter_Length As Integer = 1
    ''' <summary>
    ''' Second of the minute (0 to 59) seen on the previous call, used to work out the seconds
    ''' elapsed since then.
    ''' </summary>
    Private Seku_Speicher As Integer
    ''' <summary>
    ''' Working copy of the 32-bit count for the current status, rebuilt from its word pair on each
    ''' call.
    ''' </summary>
    Private Seku_Zaehler_AktStatus As Integer
    Private Neustart As Boolean = False
    Private strMessageboxtext As String = ""

    Private Enum CategorieType As Integer
        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        controlling = 8
        handling_input_ass = 9
    End Enum
    ''' <summary>
    ''' Ordered to match CategorieType, so an enum value can index this array directly.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    Public Property FB_ErrorText As String Implements Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
    Private p_ErrorString As String = ""


    Property FB_Paused() As Integer Implements Lannetec.IFB.FB_Paused
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    ReadOnly Property FB_Threaded() As Integer Implements Lannetec.IFB.FB_Threaded
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Values count up from 0, so FB_Sekuendlich is 3, the value FB_ConditionMust returns;
    ''' FB_Bildwechsel restarts the numbering at 30.
    ''' </summary>
    Private Enum Conditions As Integer
        FB_No_condition = 0
        FB_Zyklisch
        FB_VDF_BEDINGUNG
        FB_Sekuendlich
        FB_Sekuendlich_10
        FB_Minütlich
        FB_Minütlich_5
        FB_Minütlich_10
        FB_Minütlich_15
        FB_Stündlich
        FB_Tageswechsel
        FB_TagesAbschluss
        FB_Wochenwechsel
        FB_Monatswechsel
        FB_Jahreswechsel
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum


    Private StartTime As DateTime
    Private AktSeku As Int16
    Private AktStatus As Integer
    Private DifSek As Int16
    Private hWort, lWort As Int16
    Private RestMin As Integer = 0
    Private RestSek As Integer = 0
    ''' <summary>
    ''' Number of status values that get a counter slot, limited both by the status width and by the
    ''' output array's length.
    ''' </summary>
    Private MaxStatusWert As Integer


    ''' <summary>
    ''' Copies the descriptors element by element into the fixed arrays, then sets Seku_Speicher to
    ''' the current second so the first FB_Execute counts only time after init.
    ''' </summary>
    Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Lannetec.IFB.FB_Init

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        Seku_Speicher = Second(Now)
        Neustart = False


    End Sub

    Sub FB_Close() Implements Lannetec.IFB.FB_Close

    End Sub

    Function FB_Reset() As Integer Implements Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Must run at least once a minute, because elapsed time is measured only from the seconds
    ''' field of the clock and any gap is taken modulo 60.
    ''' </summary>
    Function FB_Execute() As Integer Implements Lannetec.IFB.FB_Execute
        Dim i As Integer
        Try
            ' A status read from Anzahl bits can take 2^Anzahl values, e.g. 3 bits give 8
            ' statuses.
            If m_IN(1).Anzahl > 0 Then
                MaxStatusWert = CInt(2 ^ m_IN(1).Anzahl)
            Else
                MaxStatusWert = 0
            End If
            ' Caps the slot count at 255, so a status 9 bits wide (512) gives 255 slots.
            If MaxStatusWert > 255 Then
                MaxStatusWert = 255
            End If
            If FB_Paused = -1 Then
                Exit Function
            End If

            ' Each status needs two array items, so the slot count is reduced to half the array
            ' length, e.g. 8 statuses with a 10-item array give 5 slots.
            If VDF.Array_Length(m_Out(1).GR, m_Out(1).PV) > 1 Then
                If MaxStatusWert * 2 > VDF.Array_Length(m_Out(1).GR, m_Out(1).PV) Then
                    MaxStatusWert = VDF.Array_Length(m_Out(1).GR, m_Out(1).PV) / 2
                End If
            Else
                MaxStatusWert = 0
            End If

            ' With no usable status bits or an array too short for one pair, the call does nothing
            ' and Seku_Speicher keeps its old value.
            If MaxStatusWert < 1 Then
                Exit Function
            End If
            ' FB Initialisieren
            If m_IN(2).Anzahl > 0 Then
                ' While the reset bit reads 1, every call zeroes all pairs, so counting resumes
                ' only once the bit drops back to 0.
                If VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1) = 1 Then
                    Seku_Zaehler_AktStatus = 0
                    For i = 0 To MaxStatusWert - 1 Step 1
                        VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0 + i * 2, 0)
                        VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0 + i * 2 + 1, 0)
                    Next
                End If
            End If
            ' The status is read as an unsigned value from Anzahl bits at the parameter's offset,
            ' and its pair lives at items AktStatus*2 and AktStatus*2+1, e.g. status 3 uses items
            ' 6 and 7.
            If m_IN(1).Anzahl > 0 Then
                AktStatus = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, m_IN(1).Anzahl)
                AktSeku = Second(Now)
                hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, AktStatus * 2)
                lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, AktStatus * 2 + 1)
                ' Int16ToInt32 also writes its result through the ByRef argument, so the counter
                ' is overwritten with the stored value for the current status before any seconds
                ' are added.
                Seku_Zaehler_AktStatus = Int16ToInt32(Seku_Zaehler_AktStatus, hWort, lWort)
                If AktSeku <> Seku_Speicher Then
                    ' Handles the minute wrap, e.g. previous second 58 and current second 3 give
                    ' 60 - 58 + 3 = 5.
                    If Seku_Speicher > AktSeku Then
                        DifSek = 60 - Seku_Speicher + AktSeku
                    Else
                        DifSek = AktSeku - Seku_Speicher
                    End If

                    ' DifSek is between 1 and 59, so a counter at or below the 2147483000 limit
                    ' cannot overflow Int32 when it is added.
                    Seku_Zaehler_AktStatus += DifSek
                    ' A word pair read from the array can decode to a negative number, which is
                    ' clamped to zero here.
                    If Seku_Zaehler_AktStatus < 0 Then
                        Seku_Zaehler_AktStatus = 0
                    End If
                    ' Near the Int32 limit, every status's counter starts again from zero, not
                    ' just the current one.
                    If Seku_Zaehler_AktStatus > 2147483000 Then
                        Seku_Zaehler_AktStatus = 0
                        For i = 0 To MaxStatusWert - 1 Step 1
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0 + i * 2, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0 + i * 2 + 1, 0)
                        Next
                    End If
                    ' The pair for AktStatus has already been read above; only the write is
                    ' skipped for a status of MaxStatusWert or more.
                    If AktStatus < MaxStatusWert Then
                        Int32ToInt16(Seku_Zaehler_AktStatus, hWort, lWort)
                        VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0 + AktStatus * 2, hWort)
                        VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0 + AktStatus * 2 + 1, lWort)
                    End If
                End If
                ' Updated even when no time was added, so the next call measures from this second.
                Seku_Speicher = AktSeku
            End If
        Catch ex As Exception
            ' Any exception ends the call and is kept as text for FB_ErrorText; the counters and
            ' Seku_Speicher keep whatever state they reached.
            p_ErrorString = ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' Splits the integer's bytes in machine order: on a little-endian machine, 70000 (bytes 70 11
    ''' 01 00 hex) gives w1 = 4464 and w2 = 1, and w1 goes to the even array item.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Int16, ByRef w2 As Int16)
        Try
            Dim vBytes(3) As Byte
            vBytes = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(vBytes, 0)
            w2 = BitConverter.ToInt16(vBytes, 2)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Reverses Int32ToInt16, putting w1's bytes first and w2's after them, so w1 = 4464 and w2 = 1
    ''' rebuild 70000; the result is returned and also written into s.
    ''' </summary>
    Private Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Int16, ByVal w2 As Int16) As Integer
        Dim vBytes1(), vBytes2() As Byte
        Dim vBytes(3) As Byte
        vBytes1 = BitConverter.GetBytes(w1)
        vBytes2 = BitConverter.GetBytes(w2)
        vBytes1.CopyTo(vBytes, 0)
        vBytes2.CopyTo(vBytes, 2)
        s = BitConverter.ToInt32(vBytes, 0)
        Int16ToInt32 = s
    End Function

    Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct,
 ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Lannetec.IFB.FB_Execute


    End Function

    Public ReadOnly Property FB_Vendor() As String Implements Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    ReadOnly Property FB_Copyright() As String Implements Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 LANNETEC GmbH, www.lannetec.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes of the text and returns the square root as a whole number, e.g.
    ''' "AB" gives 65 + 66 = 131, whose root 11.45 becomes 11; empty text returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim lcrc As Integer = 0
        For ii = 0 To t.Length - 1
            lcrc += Asc(t.Substring(ii, 1))

        Next
        lcrc = System.Math.Sqrt(lcrc)
        FB_CRC = lcrc.ToString

    End Function

    ReadOnly Property FB_RunningTime() As Long Implements Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0, the status, is a byte, and every other index is reported as a single bit.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case True
                Case Index = 0
                    Return "BYTE"
                Case Else
                    Return "BIT"
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Index 1 returns False, which becomes 0 when converted to Integer, the same value as for
    ''' unknown indexes.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return False
            End Select
            Return 0
        End Get
    End Property
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 asks for the category rather than a parameter and returns "timer".
                Case -1
                    Return Categories(CategorieType.timer)  ' Kategorie
                Case 0
                    Return "Status"
                Case 1
                    Return "Reset"
            End Select
            Return ""
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length() As Integer Implements Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case True
                Case Index = 0
                    Return "Array of INT"
                Case Else
                    Return "BIT"
            End Select
            Return ""
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Description
        Get

            Select Case Index
                Case 0
                    Return "Counter"
            End Select
            ' Indexes other than 0 get a single space, not an empty string.
            Return " "
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Lannetec.IFB.OUT_Parameter_Optional
        Get

            Select Case Index
                Case 0
                    Return 2
            End Select
            Return 0
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition() As Integer Implements Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 3, which is FB_Sekuendlich in the Conditions enum.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements Lannetec.IFB.FB_ConditionMust
        Get

            Return 3
        End Get
    End Property

    Property FB_LanguageID() As Integer Implements Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ReadOnly Property FB_Description() As String Implements Lannetec.IFB.FB_Description
        Get
            ' Language 0 gets the German text; 1 and any other ID get the English one.
            Select Case m_LanguageID
                Case 0
                    Return "Bytestatus-Zeitmesser Array"
                Case 1
                    Return "byte state chronometer array"
            End Select
            Return "byte state chronometer array"
        End Get
    End Property
    Property FB_Name() As String Implements Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property
    Property FB_Timeout() As Integer Implements Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ReadOnly Property FB_Available_in_CE() As Boolean Implements Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32() As Boolean Implements Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded() As Boolean Implements Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI() As Boolean Implements Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
    Private m_MainForm As Object
    Property FB_MainForm(ByVal Form As Object) As Object Implements Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    Property VDF() As Lannetec.IVDF Implements Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property
    Property CALROZO() As Lannetec.IVOK Implements Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Property DEBUG() As Lannetec.IDEBUG Implements Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Property VISAMVB() As Lannetec.IVISAMVB Implements Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property


End Class
