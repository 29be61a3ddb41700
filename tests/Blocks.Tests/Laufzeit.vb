' Runs a function block as the runtime does: an FB.XML in a project folder names the block's file
' (TYP), the runtime's own ModFB reads it and loads the block from out/CALROZO/FB, hands it the
' runtime's CVDF and runs FB_Execute; the tests set inputs and read outputs through that CVDF.
Imports System.Text
Imports CALROZO.ModGlobal

' The blocks share the runtime's VDF and FB lists, so the tests run one after another.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Public Module Laufzeit
    Public ReadOnly Ordner As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "out", "CALROZO")) & IO.Path.DirectorySeparatorChar
    ' ModFB is a Friend module of the runtime.
    Private ReadOnly ModFB As Type = GetType(ModGlobal).Assembly.GetType("CALROZO.ModFB")

    ''' <summary>
    ''' IN/OUT parameter NR (0-based, as the editor writes it) on VDF GR/PV, bit offset OFF and width ANZ
    ''' (1 bit, 16 INT, 32 DINT/REAL); PRE is a constant instead of a PV.
    ''' </summary>
    Public Function P(ByVal NR As Integer, ByVal GR As Integer, ByVal PV As Integer, Optional ByVal OFF As Integer = 0, Optional ByVal ANZ As Integer = 16, Optional ByVal PRE As String = Nothing) As String
        Dim s As String = "<P><NR>" & NR & "</NR><GR>" & GR & "</GR><PV>" & PV & "</PV><OFF>" & OFF & "</OFF><ANZ>" & ANZ & "</ANZ>"
        If PRE IsNot Nothing Then s &= "<PRE>" & PRE & "</PRE>"
        Return s & "</P>"
    End Function

    ''' <summary>
    ''' Writes FB.XML with block NR 1 of file TYP into a new project folder and lets ModFB load it.
    ''' VDF groups 1 to 3, which the tests use, are cleared first. Gives the loaded block.
    ''' </summary>
    Public Function Lade(ByVal TYP As String, ByVal Ein As String(), ByVal Aus As String()) As FB_Interfaces.Lannetec.IFB
        visampfad = Ordner
        ' As a project with blocks has it (bit 2 of byte 762 of its project file).
        ModGlobal.Projekt.FB = 2
        ' The channels as Main2 sets them up; none is active, so the start-up counts as done.
        If Kanal_Info Is Nothing Then KanäleAnlegen()
        For gr As Integer = 1 To 3
            For pv As Integer = 0 To 40
                VDF(gr, pv).Wert = 0
                VDF(gr, pv).Kopplung = 0
                VDF(gr, pv).VariablenTyp = 0
                ht_ARRAY.Remove(Format(gr, "000") & Format(pv, "000"))
            Next
        Next
        Dim xml As New StringBuilder("<?xml version=""1.0""?><FBLIST><FB><NR>1</NR><TRIGGER>0</TRIGGER><TYP>" & TYP & "</TYP><IN>")
        xml.Append(String.Concat(Ein)).Append("</IN><OUT>").Append(String.Concat(Aus)).Append("</OUT></FB></FBLIST>")
        Dim projekt As String = IO.Path.Combine(IO.Path.GetTempPath(), "fb_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(projekt)
        IO.File.WriteAllText(IO.Path.Combine(projekt, "FB.XML"), xml.ToString)
        m_ProjectFolder = projekt & IO.Path.DirectorySeparatorChar
        ModFB.GetMethod("Load_FB_from_Project").Invoke(Nothing, {-1})
        ModFB.GetMethod("LoadFBFromDisk", {GetType(Integer)}).Invoke(Nothing, {-1})
        IO.Directory.Delete(projekt, True)
        Return Baustein()
    End Function

    ''' <summary>The block with NR 1 as ModFB holds it.</summary>
    Public Function Baustein() As FB_Interfaces.Lannetec.IFB
        Dim fb As Object = ModFB.GetMethod("GetFB").Invoke(Nothing, {1})
        Return CType(fb.GetType.GetField("iFB").GetValue(fb), FB_Interfaces.Lannetec.IFB)
    End Function

    ''' <summary>One run of block NR 1 through ModFB.FB_Execute.</summary>
    Public Sub Lauf(Optional ByVal Mal As Integer = 1)
        For i As Integer = 1 To Mal
            ModFB.GetMethod("FB_Execute").Invoke(Nothing, {1})
        Next
    End Sub

    ''' <summary>
    ''' Runs block NR 1 until Bis holds, at most Mal runs Pause ms apart (for blocks that work in their own thread
    ''' or by time).
    ''' </summary>
    Public Sub LaufBis(ByVal Bis As Func(Of Boolean), Optional ByVal Mal As Integer = 25, Optional ByVal Pause As Integer = 200)
        For i As Integer = 1 To Mal
            Lauf()
            If Bis() Then Exit For
            Threading.Thread.Sleep(Pause)
        Next
        Assert.True(Bis())
    End Sub

    ''' <summary>
    ''' The first run of a block that the runtime's version (VDF 999/991..996) lets wait for the start-up
    ''' only reads the start-up flag (999/988) and returns.
    ''' </summary>
    Public Sub Hochlauf()
        Lauf()
        Assert.NotEqual(0, cScriptVdf.ReadInt(999, 988) And 1)
    End Sub

    ''' <summary>
    ''' Makes VDF GR/PV an INT array of Anzahl elements, as LoadVDF_Setup does for a project's array PV.
    ''' </summary>
    Public Sub Feld(ByVal GR As Integer, ByVal PV As Integer, ByVal Anzahl As Integer)
        VDF(GR, PV).VariablenTyp = 8
        VDF(GR, PV).Anzahl = Anzahl - 1
        Dim inhalt As New ht_ARRAY_Content_Structure
        inhalt.GR = GR
        inhalt.PV = PV
        inhalt.Anzahl = Anzahl
        ReDim inhalt.INT_ARRAY(Anzahl - 1)
        ht_ARRAY(Format(GR, "000") & Format(PV, "000")) = inhalt
    End Sub

    Public Sub Bit(ByVal GR As Integer, ByVal PV As Integer, ByVal OFF As Integer, ByVal Wert As Integer)
        cScriptVdf.WriteBitB(GR, PV, OFF, 1, Wert)
    End Sub

    Public Function Bit(ByVal GR As Integer, ByVal PV As Integer, ByVal OFF As Integer) As Integer
        Return cScriptVdf.ReadBitB(GR, PV, OFF, 1)
    End Function

    ''' <summary>
    ''' The runtime's main window fr with its own message loop, as Main2 makes it: the blocks' message
    ''' window opens through it. Gives the result of f, run in that window's thread.
    ''' </summary>
    Public Function ImFenster(Of T)(ByVal f As Func(Of T)) As T
        If fr Is Nothing Then
            Dim bereit As New Threading.ManualResetEvent(False)
            Dim ui As New Threading.Thread(Sub()
                                               fr = New frmRuntime
                                               Dim h As IntPtr = fr.Handle
                                               bereit.Set()
                                               System.Windows.Forms.Application.Run()
                                           End Sub)
            ui.SetApartmentState(Threading.ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
            bereit.WaitOne()
        End If
        Return CType(fr.Invoke(f), T)
    End Function

    ''' <summary>Waits up to 10 s for the message window to be shown (or hidden) and gives its title.</summary>
    Public Function Meldefenster(ByVal Sichtbar As Boolean) As String
        For i As Integer = 1 To 100
            If ImFenster(Function() ScriptMeldeBox.Visible) = Sichtbar Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(Sichtbar, ImFenster(Function() ScriptMeldeBox.Visible))
        Return ImFenster(Function() ScriptMeldeBox.Text)
    End Function

    ''' <summary>A control of the message window by name (its fields are Friend).</summary>
    Public Function Teil(ByVal Name As String) As System.Windows.Forms.Control
        Return ScriptMeldeBox.Controls.Find(Name, True)(0)
    End Function
End Module
