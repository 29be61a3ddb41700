' Provides a nested adapter class inside SCRIPTHost that meets two separate IVOK interfaces with
' one set of members, so a single instance can be handed to either the scripting side or the FB
' side. Each interface-bound member names both interface methods in one Implements clause, so a
' call through either interface runs the same body. The bodies keep no state: the subs return at
' once, the read functions return Nothing and the write functions return True. Because nothing is
' stored between calls, no call order is needed.
Imports System.Windows.Forms


Partial Public Class SCRIPTHost


    ''' <summary>
    ''' Declares no fields, so every instance behaves alike, and calls through
    ''' ScriptingInterfaces.Lannetec.IVOK and FB_Interfaces.Lannetec.IVOK give identical results.
    ''' </summary>
    Public Class LannetecScriptAdapter
        Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK


        ''' <summary>
        ''' The three string offsets default to the text "-999", while the integer offsets default
        ''' to 0.
        ''' </summary>
        Public Sub Goto_Picture(PictureNumber As Integer, Optional Offset_GR As Integer = 0, Optional Offset_pv As Integer = 0, Optional Offset_Array As Integer = 0, Optional Offset_Remote1 As String = "-999", Optional Offset_Remote2 As String = "-999", Optional Offset_Remote3 As String = "-999") Implements ScriptingInterfaces.Lannetec.IVOK.Goto_Picture, FB_Interfaces.Lannetec.IVOK.Goto_Picture


        End Sub
        ''' <summary>
        ''' Takes the same parameters as Goto_Picture but has no Implements clause, so it can be
        ''' reached only through a LannetecScriptAdapter reference and not through either interface.
        ''' </summary>
        Public Sub DG1_Goto_Picture(PictureNumber As Integer, Optional Offset_GR As Integer = 0, Optional Offset_pv As Integer = 0, Optional Offset_Array As Integer = 0, Optional Offset_Remote1 As String = "-999", Optional Offset_Remote2 As String = "-999", Optional Offset_Remote3 As String = "-999")


        End Sub

        ''' <summary>
        ''' X and Y default to -1 when omitted, unlike the integer offsets, which default to 0.
        ''' </summary>
        Public Sub Call_Picture(PictureNumber As Integer, Optional X As Integer = -1, Optional Y As Integer = -1, Optional Offset_GR As Integer = 0, Optional Offset_pv As Integer = 0, Optional Offset_Array As Integer = 0, Optional Offset_Remote1 As String = "-999", Optional Offset_Remote2 As String = "-999", Optional Offset_Remote3 As String = "-999") Implements ScriptingInterfaces.Lannetec.IVOK.Call_Picture, FB_Interfaces.Lannetec.IVOK.Call_Picture


        End Sub

        ''' <summary>
        ''' Like DG1_Goto_Picture, it is bound to no interface member and is reachable only on the
        ''' class itself.
        ''' </summary>
        Public Sub DG1_Call_Picture(PictureNumber As Integer, Optional X As Integer = -1, Optional Y As Integer = -1, Optional Offset_GR As Integer = 0, Optional Offset_pv As Integer = 0, Optional Offset_Array As Integer = 0, Optional Offset_Remote1 As String = "-999", Optional Offset_Remote2 As String = "-999", Optional Offset_Remote3 As String = "-999")


        End Sub

        ''' <summary>
        ''' Nothing is recorded per FBNr, so FB_Init, FB_Execute, FB_Pause, FB_Resume and FB_Close
        ''' can be called in any order without affecting one another.
        ''' </summary>
        Public Sub FB_Init(FBNr As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.FB_Init, FB_Interfaces.Lannetec.IVOK.FB_Init

        End Sub
        Public Sub FB_Close(FBNr As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.FB_Close, FB_Interfaces.Lannetec.IVOK.FB_Close

        End Sub
        Public Sub FB_Execute(FBNr As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.FB_Execute, FB_Interfaces.Lannetec.IVOK.FB_Execute


        End Sub

        Public Sub FB_Pause(FBNr As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.FB_Pause, FB_Interfaces.Lannetec.IVOK.FB_Pause


        End Sub

        Public Sub FB_Resume(FBNr As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.FB_Resume, FB_Interfaces.Lannetec.IVOK.FB_Resume

        End Sub
        ''' <summary>
        ''' FBNr defaults to -1 when omitted, as it does in FB_UpdateParameter, and the body does
        ''' not read it.
        ''' </summary>
        Public Sub FB_ReLoad(Optional FBNr As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVOK.FB_ReLoad, FB_Interfaces.Lannetec.IVOK.FB_ReLoad


        End Sub

        Public Sub FB_UpdateParameter(Optional ByVal FBNr As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVOK.FB_UpdateParameter, FB_Interfaces.Lannetec.IVOK.FB_UpdateParameter

        End Sub

        ''' <summary>
        ''' Returns Nothing rather than an empty array, so a caller must test for Nothing before
        ''' reading the bounds of the String(,) result.
        ''' </summary>
        Public Function Read_CSV(Filename As String, Optional sTrenner As String = ";", Optional Encoder As Integer = 0) As String(,) Implements ScriptingInterfaces.Lannetec.IVOK.Read_CSV, FB_Interfaces.Lannetec.IVOK.Read_CSV

            Return Nothing

        End Function


        ''' <summary>
        ''' Reports True for any arguments, including a Nothing Stringfield, and does not open
        ''' Filename.
        ''' </summary>
        Public Function Write_CSV(Filename As String, Stringfield As String(,), Optional sTrenner As String = ";", Optional Encoder As Integer = 0, Optional Overwrite As Integer = 0) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.Write_CSV, FB_Interfaces.Lannetec.IVOK.Write_CSV

            Return True

        End Function

        ''' <summary>
        ''' As with Read_CSV, the result is Nothing, whatever Filename and SheetName are.
        ''' </summary>
        Public Function Read_XLSX(Filename As String, Optional SheetName As String = "") As String(,) Implements ScriptingInterfaces.Lannetec.IVOK.Read_XLSX, FB_Interfaces.Lannetec.IVOK.Read_XLSX

            Return Nothing

        End Function

        ''' <summary>
        ''' Returns True without writing, for every combination of SheetName and Overwerite.
        ''' </summary>
        Public Function Write_XLSX(Filename As String, Stringfield As String(,), Optional SheetName As String = "", Optional Overwerite As Integer = 0) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.Write_XLSX, FB_Interfaces.Lannetec.IVOK.Write_XLSX


            Return True

        End Function

        ''' <summary>
        ''' The ByRef outputs keep the values the caller passed in, since none is assigned, and this
        ''' sub is bound to no interface member.
        ''' </summary>
        Public Sub GetPVAdress(Index As Integer, ByRef Gr As Integer, ByRef PV As Integer, ByRef Offset As Integer, ByRef Anzahl As Integer, Optional ByRef String1 As String = "", Optional ByRef String2 As String = "")


        End Sub

        ''' <summary>
        ''' Its own name is SetPVAdress, but callers going through either IVOK interface reach it by
        ''' the interface name SetPVAdr.
        ''' </summary>
        Public Sub SetPVAdress(Index As Integer, Gr As Integer, PV As Integer, Offset As Integer, Anzahl As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetPVAdr, FB_Interfaces.Lannetec.IVOK.SetPVAdr


        End Sub

        ''' <summary>
        ''' All six ByRef arguments are left unassigned, so extended stays Nothing if the caller
        ''' passed Nothing.
        ''' </summary>
        Public Sub GetVkkInfo(vkkNR As Integer, ByRef vkkName As String, ByRef Name1 As String, ByRef Name2 As String, ByRef name3 As String, ByRef DllName As String, ByRef extended As Integer())

        End Sub


    End Class

End Class
