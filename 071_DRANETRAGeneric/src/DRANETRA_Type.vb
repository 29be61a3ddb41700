Option Strict Off
Option Explicit On

Imports Schnittstellen
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic


''' <summary>
''' Wraps one late-bound COM driver. tDRANETRA and oDRANETRA are set by DRANETRA_INIT, and every other member
''' returns early while oDRANETRA is Nothing.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
    Implements IDisposable

    Private tDRANETRA As System.Type = Nothing
    Private oDRANETRA As Object = Nothing

    ''' <summary>
    ''' Row 0 is the request passed to the driver and row 1 is the answer it writes back. Each row
    ''' holds 300 Shorts.
    ''' </summary>
    Dim m_iVKKDat(1, 299) As Short
    Dim m_iKanalNr As Integer = -1
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Private m_iDRANETRA_Kennung As Integer = 0
    ''' <summary>
    ''' Last value seen in the answer counter, column 9 of row 1. A different value means the driver
    ''' has delivered a new answer.
    ''' </summary>
    Dim m_iRemAuftrZähler As Integer = 0

    Dim bAuftragFertig As Boolean = True
    Dim m_letzterAuftrag(1, 299) As Short
    Private m_strDriverName As String = String.Empty
    Dim m_iTicks As Integer = System.Environment.TickCount
    Dim m_iLetzter As Integer = 0

    ' Aufruf des *.dranetra-Kerns
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGloVarName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        Dim bTimeOut As Boolean = False
        Try
            ' A call made while the previous job is still marked unfinished returns without
            ' sending anything.
            If Not bAuftragFertig Then
                Exit Sub
            End If
            ' Static, so it is kept per instance between calls. Every call fills it from
            ' iVKKDat. It has 301 elements, but only
            ' 300 are copied and sent.
            Static iVKK(300) As Short
            bAuftragFertig = False
            Dim iTicks As Integer
            Static bFirstTime As Boolean
            Dim lngRetVal As Short
            Dim ParaArray() As Object
            Dim ParaModis(0) As ParameterModifier

            Array.Copy(iVKKDat, iVKK, 300)
            If bFirstTime = False Then
                bFirstTime = True
                ' The host's first report sees element 25 as 0. The original value is put back so
                ' the request sent to the driver still carries it.
                lngRetVal = iVKK(25)
                iVKK(25) = 0
                If Not m_DRANETRA_Status Is Nothing Then
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(CShort(m_iKanalNr), AuftragNR, iVKK)
                End If
                iVKK(25) = lngRetVal
            End If
            Dim idx As Integer
            For idx = 0 To 299
                m_iVKKDat(0, idx) = iVKK(idx)
            Next
            ' Element 0 of every request carries the driver number from iVDF(0). This lets one
            ' component that serves several driver numbers tell them apart.
            m_iVKKDat(0, 0) = CShort(m_iDRANETRA_Kennung)
            If oDRANETRA Is Nothing Then
                bAuftragFertig = True
                Exit Sub
            End If
            ReDim ParaArray(3)
            ParaArray(0) = m_iVKKDat
            ParaArray(1) = sServerName
            ParaArray(2) = sTopicName
            ParaArray(3) = sGloVarName
            ' All four arguments are marked by-reference, so changes the COM driver makes to the
            ' array come back in ParaArray(0).
            ParaModis(0) = New ParameterModifier(4)
            ParaModis(0)(0) = True
            ParaModis(0)(1) = True
            ParaModis(0)(2) = True
            ParaModis(0)(3) = True


            tDRANETRA.InvokeMember("DRANETRA_Auftrag", Reflection.BindingFlags.InvokeMethod, Nothing, oDRANETRA, ParaArray, ParaModis, Nothing, Nothing)
            ' ParaArray(0) may hold a new array after the call, so it is read back every time.
            m_iVKKDat = ParaArray(0)
            iTicks = System.Environment.TickCount
            ' Busy-polls the driver with no pause until the answer counter changes or 3000 ms
            ' pass. bAuftragFertig stays False inside, so only these two exits end the loop. An
            ' answer that the first call already brought is taken without another call.
            While Not bAuftragFertig
                If m_iVKKDat(1, 9) = m_iRemAuftrZähler Then tDRANETRA.InvokeMember("DRANETRA_Auftrag", Reflection.BindingFlags.InvokeMethod, Nothing, oDRANETRA, ParaArray, ParaModis, Nothing, Nothing)
                m_iVKKDat = ParaArray(0)

                ' The caller's array is written only here, when a new answer arrives. On a timeout
                ' the caller gets back what it passed in.
                If m_iVKKDat(1, 9) <> m_iRemAuftrZähler Then
                    m_iRemAuftrZähler = m_iVKKDat(1, 9)
                    For idx = 0 To 299
                        iVKKDat(idx) = m_iVKKDat(1, idx)
                    Next
                    Array.Copy(iVKKDat, iVKK, 300)
                    Exit While
                End If
                If System.Environment.TickCount - iTicks > 3000 Then
                    bTimeOut = True
                    Exit While
                End If
            End While

            ' With no host callback set, the result and any timeout are dropped silently.
            If Not m_DRANETRA_Status Is Nothing Then
                If bTimeOut Then
                    ' 10001 is the error number the host receives for a timeout.
                    m_DRANETRA_Status.DRANETRA_Fehler(CShort(m_iKanalNr), "TimeOut", 10001, iVKKDat)
                Else
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(CShort(m_iKanalNr), AuftragNR, iVKKDat)
                End If
            End If
            bAuftragFertig = True
        Catch excMessage As System.Exception
            bAuftragFertig = True
            ' Exceptions never reach the caller; they are shown in a message box instead.
            MsgBox(excMessage.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Host interface that receives finished jobs and errors.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ' Beenden des *.dranetra-Kerns
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Dim ParaArray() As Object
        ReDim ParaArray(0)
        ParaArray(0) = iVKKInit

        If oDRANETRA Is Nothing Then
            Exit Sub
        End If
        tDRANETRA.InvokeMember("DRANETRA_Beenden", Reflection.BindingFlags.InvokeMethod, Nothing, oDRANETRA, ParaArray)
        Runtime.InteropServices.Marshal.ReleaseComObject(oDRANETRA)
        oDRANETRA = Nothing
    End Sub

    ' Initialisieren des *.dranetra-Kerns
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVDF() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT

        ' The hidden window is created first, so it already exists when the driver object is
        ' created.
        MakeCALROZODummy()
        Dim sProgID As String = String.Empty
        Dim oMapping As New Mappings
        Dim ParaArray() As Object
        ReDim ParaArray(0)
        ParaArray(0) = iVDF


        m_iKanalNr = KanalNR
        m_iDRANETRA_Kennung = iVDF(0)
        sProgID = oMapping.GetProgID(m_iDRANETRA_Kennung)
        ' Read after GetProgID, because GetProgID appends the driver name to this field. For
        ' example, 5 gives "DRANETRA Win32-x86 SIMATIC S5 AS511 (PG)".
        m_strDriverName = oMapping.strDRANETRABez
        ' An unknown or unassigned driver number leaves oDRANETRA Nothing, so later jobs return without
        ' doing anything.
        If sProgID = String.Empty Then
            Exit Sub
        End If
        ' An unregistered ProgID gives Nothing here, and CreateInstance then throws to the caller.
        tDRANETRA = TypVonProgID(sProgID)
        ' A second INIT reuses the existing object even if the driver number has changed.
        If oDRANETRA Is Nothing Then
            oDRANETRA = Activator.CreateInstance(tDRANETRA)
        End If

        tDRANETRA.InvokeMember("DRANETRA_Init", Reflection.BindingFlags.InvokeMethod, Nothing, oDRANETRA, ParaArray)
    End Sub

    ''' <summary>
    ''' There is no COM: the ProgID names the class of the program whose ProgId attribute or full name
    ''' fits, from the assemblies loaded or from the library "&lt;library&gt;.dll" beside this driver.
    ''' </summary>
    Private Function TypVonProgID(ByVal sProgID As String) As System.Type
        Dim sDatei As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(DRANETRA_Type).Assembly.Location), sProgID.Split("."c)(0) & ".dll")
        If IO.File.Exists(sDatei) Then Assembly.LoadFrom(sDatei)
        For Each a As Assembly In AppDomain.CurrentDomain.GetAssemblies().Where(Function(x) Not x.IsDynamic)
            For Each t As System.Type In a.GetExportedTypes()
                Dim p As ProgIdAttribute = t.GetCustomAttribute(Of ProgIdAttribute)()
                If t.FullName = sProgID OrElse (p IsNot Nothing AndAlso p.Value = sProgID) Then Return t
            Next
        Next
        Return Nothing
    End Function

    Private Sub MakeCALROZODummy()

        ModCALROZOWnd.MakeVBWindow()

    End Sub


    ''' <summary>
    ''' Returns the driver description built in DRANETRA_INIT. It is empty before INIT.
    ''' </summary>
    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = m_strDriverName
        End Get
    End Property

#Region " IDisposable Support "
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' The driver object is released if it exists, the window is always destroyed, and any
        ' failure here is ignored.
        If Not oDRANETRA Is Nothing Then
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oDRANETRA)
            Catch
            End Try
        End If
        Try
            ModCALROZOWnd.DestroyVBWindow()
        Catch
        End Try
    End Sub
#End Region

End Class
