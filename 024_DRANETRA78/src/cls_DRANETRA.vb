' A hardware driver object that serves host read and write orders against digital I/O pins and a
' temperature sensor through two native libraries. The host calls DRANETRA_INIT first, then
' DRANETRA_Auftrag once per order, and finally DRANETRA_Beenden. DRANETRA_Auftrag copies fixed
' positions of the host's short array into gAuftrag and MyArray, then calls GoForGold on the same
' thread. GoForGold performs the pin or sensor access and hands MyArray back through the
' HostCallBack object. The BinNochDran and IsRunning flags reject a call that arrives while
' another is still running, and no report is made for the rejected call.
Option Strict On
Imports System.Threading
Imports System.Runtime.InteropServices
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
   
    ''' <summary>
    ''' Every success, debug and error report goes through this object without a check for Nothing,
    ''' so the host must assign HostCallBack before it calls INIT or sends any order.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds 301 shorts that go back to the host. Elements 0 to 29 mirror the order header, and a
    ''' read result is placed at 30 and 31.
    ''' </summary>
    Private MyArray(300) As Short
    Private m_AuftragNR As Short
    Const Version As String = "V1.0.3 VTP-IC IO"
    Private m_KanalNR As Short

    Private z1 As Integer

    Private Ergebnis As String
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    ''' <summary>
    ''' Each field is filled from a fixed index of the host array in DRANETRA_Auftrag. Auftragstyp
    ''' selects the branch in GoForGold, and Datenbereich selects the pin or sensor.
    ''' </summary>
    Structure Auftrag_Structure
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim VarTyp As Short
        Dim AuffrischModus As Short
        Dim Datenbereich As Short
        Dim Station As Short
        Dim VarZeit As Short
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Auftragstyp As Short    'read=2 write=3 
        Dim Daten() As Short
    End Structure
    Private gAuftrag As Auftrag_Structure

    Private HT As New Hashtable()
    Structure struct_Data_ID
        Dim ID As Integer
        Dim Neu_eingetroffen As Boolean
        Dim GR As Integer
        Dim PV As Integer
        Dim Anzahl As Integer
        Dim Typ As Integer
        Dim Name As String
        Dim Datenbereich As Integer
        Dim Offset As Integer
        Dim Data() As Byte
    End Structure
    Private RefNR As Short
    Private GlbAnzahl As Short
    Private DebugMode As Boolean
    Private IsRunning As Boolean
    Private BinNochDran As Boolean   'Blockierung, da 2 atomare Schnittstellen 
    Private EVENT_THREAD As Thread
    Private EVENT_THREAD_beenden As Boolean = False
    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try
            m_KanalNR = KanalNR
            ' Bit 0 of element 19 switches debug reports on. Nothing here switches them off, but
            ' each order resets the setting from its own flag.
            If (iVKKInit(19) And 1) <> 0 Then DebugMode = True
            ' The init array is passed ByRef, so the host sees element 9 cleared after the call
            ' returns.
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False
            ' Sizes the buffer to 257 elements. A write order fills indices 0 to 255, and
            ' GoForGold reads only Daten(0).
            ReDim gAuftrag.Daten(256)
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
            ' Opens the module-wide handle that DRANETRA_Beenden later closes. The Boolean result
            ' is ignored, and any exception in this method is swallowed, so a failed start is
            ' never reported to the host.
            GFDigitalIO.Init_GF()
        Catch ex As Exception
            Dim Test As String = ex.ToString
            Test = Test
        End Try
    End Sub


    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        Dim i As Short
        Try
            ' Guards against reentry. A second order that arrives before the first finishes is
            ' dropped silently, and no AuftragFertig or Fehler call is made for it.
            If BinNochDran Then Exit Sub
            BinNochDran = True
            If Ergebnis = "" Then
                m_AuftragNR = AuftragNR
                gAuftrag.Station = iVKKDat(22)
                gAuftrag.GR = iVKKDat(13)
                gAuftrag.PV = iVKKDat(14)
                gAuftrag.VarTyp = iVKKDat(15)
                gAuftrag.Datenbereich = iVKKDat(23)
                gAuftrag.Offset = iVKKDat(24)
                gAuftrag.Anzahl = iVKKDat(25)
                gAuftrag.ServerName = Trim(sServerName)
                gAuftrag.TopicName = sTopicName
                gAuftrag.GlobalName = sGlobalName
                gAuftrag.Auftragstyp = iVKKDat(1)
                ' The per-order flag in iVKKDat(29) overrides the debug setting made in DRANETRA_INIT.
                If iVKKDat(29) = 0 Then
                    DebugMode = False
                Else
                    DebugMode = True
                End If
                Select Case gAuftrag.Auftragstyp
                    Case 2
                        ' A read order carries no payload, so only the 30 header values are
                        ' copied. MyArray(30) and MyArray(31) keep whatever an earlier order left
                        ' there until GoForGold overwrites them.
                        For i = 0 To 29
                            MyArray(i) = iVKKDat(i)
                        Next
                    Case 3
                        ' A write order copies the whole host array, so iVKKDat needs at least 286
                        ' elements (30 plus 256 data values) and at most 301 to fit MyArray.
                        ' Otherwise the order fails with code &H2760 and the driver takes the next one.
                        For i = 0 To CShort(UBound(iVKKDat))
                            MyArray(i) = iVKKDat(i)
                        Next
                        Array.Copy(iVKKDat, 30, gAuftrag.Daten, 0, 256)

                End Select

                ' Runs the order synchronously. The completion callback has already fired by the
                ' time this call returns.
                GoForGold()
            End If
            ' GoForGold also clears this flag on success. Clearing it here covers the path where
            ' GoForGold exits early because IsRunning is set.
            BinNochDran = False
        Catch ex As Exception
            BinNochDran = False
            ' Error code &H2760 is also used by GoForGold, so the host cannot tell from the code
            ' alone which stage failed.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " Error:" & ex.ToString, &H2760, MyArray)
        End Try
    End Sub


    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            ' Closes the handle opened by Init_GF, and any exception is ignored. Per-call pin
            ' access in GetInput and SetOutPut opens its own handle, so this does not block later
            ' pin calls.
            GFDigitalIO.Close_GF()
            EVENT_THREAD_beenden = True
            DebugMode = False
        Catch ex As Exception

        End Try
    End Sub

    Private AufrufZaehler As Integer
    Private HilfsWert As Short
    ''' <summary>
    ''' Executes the stored order and reports the result via DRANETRA_AuftragFertig with MyArray.
    ''' </summary>
    Public Sub GoForGold()
        Try
            AufrufZaehler += 1
            ' The counter wraps back to 0 once it exceeds 10000. For example, the 10001st call
            ' stores 0 and the next call stores 1.
            If AufrufZaehler > 10000 Then AufrufZaehler = 0

            ' A call made while an order is still executing returns without a callback.
            If IsRunning Then Exit Sub
            IsRunning = True
            Select Case gAuftrag.Auftragstyp
                Case 2
                    'read
                    Select Case gAuftrag.Datenbereich
                        ' Data areas 0 and 1 are used directly as the input pin number. If the
                        ' device cannot be opened, GetInput returns 0, so a closed pin and an
                        ' unreachable device look the same.
                        Case 0 To 1
                            Dim iWert As Integer = -1
                            Dim iPin As Integer = CInt(gAuftrag.Datenbereich)
                            iWert = GFDigitalIO.GetInput(iPin)
                            MyArray(30) = CShort(iWert)
                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Pin" & iPin.ToString & " = " & iWert.ToString, 0, MyArray)


                        ' Data area 32000 returns the temperature as the raw bytes of a Single,
                        ' split into two shorts in machine byte order. On a little-endian system,
                        ' 25.5 is stored as &H41CC0000, which gives MyArray(30) = 0 and
                        ' MyArray(31) = &H41CC (16844).
                        Case 32000
                            Dim fTemp As Single = GFTempAPI.GetTemperature
                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Temp=" & fTemp.ToString, 0, MyArray)
                            Dim buffer() As Byte
                            buffer = System.BitConverter.GetBytes(CSng(fTemp))
                            MyArray(30) = System.BitConverter.ToInt16(buffer, 0)
                            MyArray(31) = System.BitConverter.ToInt16(buffer, 2)
                    End Select
                Case 3
                    'write
                    If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Off=" & gAuftrag.Datenbereich.ToString & " Value=" & gAuftrag.Daten(0).ToString, 0, MyArray)
                    ' Any read data area other than 0, 1 or 32000, and any write area other than 4
                    ' or 5, still ends in a normal AuftragFertig report with no data changed.
                    Select Case gAuftrag.Datenbereich
                        Case 4, 5
                            Dim SetAttribut As Integer = 0
                            ' Any nonzero first data word switches the output on. For example,
                            ' Daten(0) = 7 becomes pin state 1.
                            If gAuftrag.Daten(0) = 0 Then
                            Else
                                SetAttribut = 1
                            End If
                            ' Data areas 4 and 5 are used directly as the output pin number.
                            GFDigitalIO.SetOutPut(gAuftrag.Datenbereich, SetAttribut)
                    End Select
            End Select
            ' The address and count are echoed back so the host can match the result to its order.
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            MyArray(25) = gAuftrag.Anzahl
            ' Both flags are cleared only after the callback returns. An exception thrown inside
            ' the callback therefore lands in the Catch, which clears only IsRunning.
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            BinNochDran = False
            IsRunning = False
        Catch ex As Exception
            Dim Test As String = ex.ToString
            Test = Test
            IsRunning = False
            ' This also reports failures from a write order or from the callback, even though the
            ' text says "Error reading".
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " Error reading:" & ex.ToString, &H2760, MyArray)
        End Try

    End Sub


End Class
Module GFDigitalIO
    ''' <summary>
    ''' Filled only by Init_GF and reset by Close_GF. GetInput and SetOutPut do not use it.
    ''' </summary>
    Private IO_handle As IntPtr = IntPtr.Zero
    <DllImport("GFDigitalIO.dll", EntryPoint:="DIOOpen")> _
    Private Function DIOOpen(ByRef handle As IntPtr) As Integer
    End Function

    <DllImport("GFDigitalIO.dll", EntryPoint:="DIOClose")> _
    Private Function DIOClose(ByRef handle As IntPtr) As Integer
    End Function
    <DllImport("GFDigitalIO.dll", EntryPoint:="DIOGetPin")> _
    Private Function DIOGetPin(ByRef handle As IntPtr, ByVal pinNum As Integer, ByRef state As Integer) As Integer
    End Function
    <DllImport("GFDigitalIO.dll", EntryPoint:="DIOSetPin")> _
    Private Function DIOSetPin(ByRef handle As IntPtr, ByVal pinNum As Integer, ByVal state As Integer) As Integer
    End Function

    ''' <summary>
    ''' Returns True only when DIOOpen leaves a nonzero handle. If an exception occurs, the function
    ''' ends without a Return and yields the default value False.
    ''' </summary>
    Public Function Init_GF() As Boolean
        Try
            Call GFDigitalIO.DIOOpen(GFDigitalIO.IO_handle)
            If GFDigitalIO.IO_handle <> IntPtr.Zero Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Sub Close_GF()
        Try
            Call GFDigitalIO.DIOClose(GFDigitalIO.IO_handle)
            IO_handle = IntPtr.Zero
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Opens, reads and closes a separate handle on every call. lWert starts at 0, so 0 is returned
    ''' when the open fails.
    ''' </summary>
    Public Function GetInput(ByVal Offset As Integer) As Integer
        Dim lWert As Integer
        Dim loc_handle As IntPtr = IntPtr.Zero
        Try

            Call GFDigitalIO.DIOOpen(loc_handle)
            If loc_handle <> IntPtr.Zero Then
                Call GFDigitalIO.DIOGetPin(loc_handle, Offset, lWert)
                Call GFDigitalIO.DIOClose(loc_handle)
                loc_handle = Nothing
            End If
        Catch ex As Exception
            ' Shows a modal message box, which blocks the calling thread until the user closes it.
            ' The function then returns whatever lWert held at that point.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        Finally
        End Try
        Return lWert
    End Function

    ''' <summary>
    ''' Returns the native DIOSetPin result. It returns 0 when the device cannot be opened, and also
    ''' 0 when an exception ends the function without a Return.
    ''' </summary>
    Public Function SetOutPut(ByVal Offset As Integer, ByVal Wert As Integer) As Integer
        Dim loc_handle As IntPtr = IntPtr.Zero
        Dim lRetWert As Integer = 0
        Try

            Call GFDigitalIO.DIOOpen(loc_handle)
            If loc_handle <> IntPtr.Zero Then
                lRetWert = GFDigitalIO.DIOSetPin(loc_handle, Offset, Wert)
                Call GFDigitalIO.DIOClose(loc_handle)
                loc_handle = Nothing
            End If
            Return lRetWert
        Catch ex As Exception
        Finally

        End Try
    End Function


End Module
Module GFTempAPI
    '*************************************************************************************************
    'Factory Values, etc...
    '*************************************************************************************************
    Public INVALID_HANDLE_VALUE As IntPtr

    '*************************************************************************************************
    'Floating Point format macros
    '*************************************************************************************************
    Private Const FP_TYPE_SHIFT As Integer = 24
    ''' <summary>
    ''' These masks split a format word into four parts. Applied to FP_FIXED_Q8P7 (&amp;H1080700),
    ''' they give type &amp;H1000000 (fixed Q), 8 integer bits, 7 fraction bits, and representation
    ''' 0 (two's complement).
    ''' </summary>
    Private Const FP_TYPE_MASK As Integer = &H7F000000

    Private Const FP_TYPE_FLOAT As Integer = 0
    Private Const FP_TYPE_FIXED_Q As Integer = &H1000000

    Private Const FP_INTPREC_SHIFT As Integer = 16
    Private Const FP_INTPREC_MASK As Integer = &HFF0000

    Private Const FP_FRACPREC_SHIFT As Integer = 8
    Private Const FP_FRACPREC_MASK As Integer = &HFF00

    Private Const FP_REP_SHIFT As Integer = 0
    Private Const FP_REP_MASK As Integer = &HFF

    Private Const FP_REP_2sCOMPLEMENT As Integer = 0
    Private Const FP_REP_1sCOMPLEMENT As Integer = 1
    Private Const FP_REP_BIASED As Integer = 2

    '*************************************************************************************************
    'Functions
    '*************************************************************************************************
    'Returns the number of sensors.
    <DllImport("GFTempApi.dll")> _
    Public Function TempGetNumSensors(ByRef numSensors As Integer) As Integer
    End Function

    'Obtains a handle to a sensor.
    <DllImport("GFTempApi.dll")> _
    Public Function TempOpenSensor(ByVal numSensor As Integer) As IntPtr
    End Function

    'Closes a handle to a sensor.
    <DllImport("GFTempApi.dll")> _
    Public Function TempCloseSensor(ByVal handle As IntPtr) As Integer
    End Function

    'Retrieves the temperature.
    <DllImport("GFTempApi.dll")> _
    Public Function TempGetCurrentTemperature(ByVal handle As IntPtr, ByRef pgftTemp As GF_TEMPERATURE) As Integer
    End Function

#Region "Union and Structures"
    ''' <summary>
    ''' All three fields start at offset 0 and overlay the same 8 bytes. The format field of
    ''' GF_TEMPERATURE decides which view is valid.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> _
    Structure Union
        <FieldOffset(0)> _
        Dim f32 As Single

        <FieldOffset(0)> _
        Dim f64 As Double

        <FieldOffset(0)> _
        Dim s16 As Short

    End Structure

#End Region


#Region "Enumerations and Constants"
    Enum TEMP_UNIT As Integer
        UNSPECIFIED = 0
        CELSIUS = 1
        FAHRENHEIT = 2
        KELVIN = 3
        RANKINE = 4
    End Enum

    Enum FP_FORMAT As Integer
        FP_FLOAT32 = 5889
        FP_FLOAT64 = 13313
        FP_FIXED_Q8P7 = 17303296
    End Enum
#End Region

#Region "Data Structures"
    Structure GF_TEMPERATURE
        Dim unit As TEMP_UNIT
        Dim format As FP_FORMAT
        Dim data As Union
    End Structure

    ''' <summary>
    ''' Returns the first sensor's temperature. Failure codes are returned in its place: -1101 for
    ''' an unknown format, -1103 when the read call fails, and -1100 on an exception.
    ''' </summary>
    Function GetTemperature() As Single
        Dim ret As Single = 0
        ' Static, so the value survives between calls. When the sensor cannot be opened, the
        ' previous result is returned again (0 on the first call), and this includes an earlier
        ' error code.
        Static LastSave As Single = 0


        Dim handle As IntPtr
        Dim myTemp As GF_TEMPERATURE
        Dim myRet As Integer, myINT As Integer, myFRACT As Integer, mySign As Integer
        Try

            handle = GFTempAPI.TempOpenSensor(1)

            If handle <> IntPtr.Zero AndAlso handle <> GFTempAPI.INVALID_HANDLE_VALUE Then
                myRet = GFTempAPI.TempGetCurrentTemperature(handle, myTemp)

                If myRet = 0 Then
                    Select Case myTemp.format
                        Case FP_FORMAT.FP_FLOAT32
                            ret = myTemp.data.f32

                        Case FP_FORMAT.FP_FLOAT64
                            ret = CSng(myTemp.data.f64)

                        Case FP_FORMAT.FP_FIXED_Q8P7
                            Dim mySigned As Short = myTemp.data.s16
                            ' Bit 15 is the sign, bits 7 to 14 are the integer part, and bits 0 to
                            ' 6 are the fraction. Shifting a Short right keeps the sign, but the
                            ' masks isolate just the wanted bits.
                            mySign = ((mySigned >> 15) And 1)
                            myINT = ((mySigned >> 7) And 255)
                            myFRACT = ((mySigned) And 127)


                            ' Convert.ToSingle parses with the current culture. Where the comma is
                            ' the decimal separator, the period in "1.2" is read as a group
                            ' separator, giving 12. The check then picks the comma form so the
                            ' composed string parses correctly.
                            If Convert.ToSingle("1.2") > 1.2F Then
                                ' The fraction counts 128ths, written as seven decimal digits
                                ' (1/128 = 0.0078125), so integer 25 with fraction 64 gives 25.5.
                                ret = Convert.ToSingle(myINT.ToString & "," & (myFRACT * 78125).ToString("0000000"))
                            Else
                                ret = Convert.ToSingle(myINT.ToString & "." & (myFRACT * 78125).ToString("0000000"))
                            End If
                            ' The raw word is two's complement: a set sign bit stands for -256,
                            ' so raw -64 (integer 255, fraction 64) gives -0.5.
                            If mySign = 1 Then ret -= 256

                        Case Else
                            ret = -1101

                    End Select
                Else
                    ret = -1103
                End If

            Else
                ret = LastSave
            End If

            ' The close call is made even when the open returned an unusable handle.
            GFTempAPI.TempCloseSensor(handle)
            handle = Nothing
        Catch ex As Exception
            ret = -1100
        End Try
        ' Every outcome, including the error codes, becomes the value returned the next time the
        ' sensor cannot be opened.
        LastSave = ret
        Return ret
    End Function
#End Region
End Module
