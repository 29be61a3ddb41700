' Runs a driver as the runtime does: the runtime's own initKanäle loads DRANETRA_<n>.dll from out/CALROZO
' for a project channel and hands it the runtime's CCallback; a job goes to the driver in Cvkm's word
' layout, and the driver's answer lands in the runtime's VDF through CCallBack.
Imports CALROZO
Imports CALROZO.ModGlobal

' The drivers share the runtime's channel tables and VDF, so the tests run one after another.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Public Module Laufzeit
    Public ReadOnly Ordner As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "out", "CALROZO")) & IO.Path.DirectorySeparatorChar
    Private Zaehler As Short

    ''' <summary>
    ''' Channel I of type Typ: iVKKInit 1 = COM number, 4 = retries, 5 = baud rate / 10; server and topic name as the project gives them.
    ''' </summary>
    Public Function Kanal(ByVal I As Integer, ByVal Typ As Short, Optional ByVal ServerName As String = "", Optional ByVal TopicName As String = "", Optional ByVal Com As Short = 3, Optional ByVal Baud As Short = 960) As Schnittstellen.iDRANETRA_Type
        SyncLock Ordner
            If Projekt.Kanal Is Nothing Then
                m_appPath = Ordner
                fr = New frmRuntime
                Projekt.Initialize()
                KanäleAnlegen()
            End If
        End SyncLock
        For v As Integer = 0 To 20
            Projekt.Kanal(I, v) = 0
        Next
        Projekt.Kanal(I, 0) = Typ
        Projekt.Kanal(I, 1) = Com
        Projekt.Kanal(I, 4) = 1
        Projekt.Kanal(I, 5) = Baud
        Projekt.RemoteName(I) = ServerName
        Projekt.RemotePort(I) = TopicName
        Kanal_Info(I).Aktiv = False
        initKanäle(I)
        Return RemoteKanal(I)
    End Function

    ''' <summary>
    ''' A read (Typ 2) or write (Typ 3) job for VDF GR/PV on channel I, as Cvkm hands it to the driver.
    ''' </summary>
    Public Sub Auftrag(ByVal I As Integer, ByVal Typ As Short, ByVal GR As Short, ByVal PV As Short, ByVal Datenbereich As Short, ByVal Offset As Short, ByVal Anzahl As Short, ByVal Name As String, ByVal Station As Short, ParamArray Werte() As Short)
        Dim s_arr(300) As Short
        s_arr(1) = Typ
        s_arr(13) = GR
        s_arr(14) = PV
        s_arr(15) = VDF(GR, PV).VariablenTyp
        s_arr(22) = Station
        s_arr(23) = Datenbereich
        s_arr(24) = Offset
        s_arr(25) = Anzahl
        For k As Integer = 0 To Werte.Length - 1
            s_arr(30 + k) = Werte(k)
        Next
        Zaehler += 1S
        RemoteKanal(I).DRANETRA_Auftrag(Zaehler, s_arr, Projekt.RemoteName(I), Projekt.RemotePort(I), Name)
    End Sub

    ''' <summary>
    ''' Waits until VDF GR/PV holds the value, or a few seconds; gives the value then.
    ''' </summary>
    Public Function Warte(ByVal GR As Integer, ByVal PV As Integer, ByVal Wert As Integer) As Integer
        Dim Ende As Date = Now.AddSeconds(5)
        Do While VDF(GR, PV).Wert <> Wert AndAlso Now < Ende
            Threading.Thread.Sleep(20)
        Loop
        Return VDF(GR, PV).Wert
    End Function

    Public Sub Beenden(ByVal I As Integer)
        Dim c(20) As Short
        RemoteKanal(I).DRANETRA_Beenden(c)
    End Sub
End Module
