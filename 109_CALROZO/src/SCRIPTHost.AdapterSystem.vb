#Region " Case I/III - Class to implement subset of CALROZO API, (will be distributed due to Compiler-coupling)"
'Only needed in the case of runtime Microcompiler Version of development studio
#If INTERPRETED = 0 Then

Partial Public Class SCRIPTHost

    ''' <summary>
    ''' Each member below satisfies both interfaces through a single Implements clause. Changing
    ''' a signature therefore has to match ScriptingInterfaces.Lannetec.IVOK and
    ''' FB_Interfaces.Lannetec.IVOK alike, or the class stops compiling. The class is compiled
    ''' only when INTERPRETED is 0.
    ''' </summary>
    Public Class LannetecScriptAdapter
        Implements ScriptingInterfaces.Lannetec.IVOK
        Implements FB_Interfaces.Lannetec.IVOK


#Disable Warning BC42023, BC42105, BC42106
#Disable Warning BC42101, BC42099, BC42104 , BC42504, BC42353, BC42018

        ''' <summary>
        ''' Neither Filename nor Inhalt is read, so this call writes nothing. When a script omits
        ''' Encoder and Overwrite, the defaults of 0 apply, but every value of either gives the same
        ''' outcome.
        ''' </summary>
        Public Sub WriteTextFile(ByVal Filename As String, ByVal Inhalt As String, Optional ByVal Encoder As Integer = 0, Optional ByVal Overwrite As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.WriteTextFile, FB_Interfaces.Lannetec.IVOK.WriteTextFile

        End Sub


        ''' <summary>
        ''' The String result is Nothing for any file name. VB's Len() and the = comparison treat
        ''' that like an empty string, but calling a String member such as Length on it throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Function LoadTextFile(ByVal vaDateiname1 As String, Optional ByVal Encoder As Integer = 0) As String Implements ScriptingInterfaces.Lannetec.IVOK.LoadTextFile, FB_Interfaces.Lannetec.IVOK.LoadTextFile

            Return Nothing
        End Function

        ''' <summary>
        ''' The data is not kept anywhere, so a later ReadGlobBuffer with the same buffer number
        ''' does not see it.
        ''' </summary>
        Public Sub WriteGlobBuffer(ByVal vaBufferNR As Integer, ByVal vaDaten As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteGlobBuffer, FB_Interfaces.Lannetec.IVOK.WriteGlobBuffer

        End Sub

        ''' <summary>
        ''' Returns Nothing for every buffer number, including one just passed to WriteGlobBuffer.
        ''' </summary>
        Public Function ReadGlobBuffer(ByVal vaBufferNR As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.ReadGlobBuffer, FB_Interfaces.Lannetec.IVOK.ReadGlobBuffer

            Return Nothing
        End Function

        ''' <summary>
        ''' This method has no Implements clause, so a script can reach it only through a
        ''' LannetecScriptAdapter reference, not through either IVOK interface. The same holds
        ''' for GetAFL_Msg, GetLocalTime, FCursor, the DG_ members, GetMousePos,
        ''' GetMousePosAbsolute, GetPicturePos, GetPictureDimension, Changepicture and the
        ''' LogOnUser methods. SpStatus is never assigned, so the caller's variable keeps its
        ''' prior value.
        ''' </summary>
        Public Sub WriteSpMsg(ByVal SpMsgNr As Integer, ByVal SpMsgText As String, ByRef SpStatus As Integer)

        End Sub


        ''' <summary>
        ''' Returns Nothing for every message number, whether or not WriteMsg was called with that
        ''' number first.
        ''' </summary>
        Public Function ReadMsg(ByVal Msgnr As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.ReadMsg, FB_Interfaces.Lannetec.IVOK.ReadMsg

            Return Nothing
        End Function

        ''' <summary>
        ''' Msgnr and Msgtext are discarded, so ReadMsg cannot return this text afterwards.
        ''' </summary>
        Public Sub WriteMsg(ByVal Msgnr As Integer, ByVal Msgtext As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteMsg, FB_Interfaces.Lannetec.IVOK.WriteMsg

        End Sub

        ''' <summary>
        ''' None of the three ByRef arguments is assigned, so a script has to initialise them
        ''' itself; after the call they hold the values they had before.
        ''' </summary>
        Public Sub GetAFL_Msg(ByRef vaktiv As Integer, ByRef vaFMsg As Integer, ByRef vaLMSG As Integer)

        End Sub

        ''' <summary>
        ''' Two MsgProto overloads each name the interface member with the same parameter list.
        ''' Callers passing three arguments land here, and those passing MeldeZeit as a fourth land
        ''' on the next overload.
        ''' </summary>
        Public Sub MsgProto(ByVal MeldeNr As Short, ByVal Text As String, ByVal Status As String) Implements ScriptingInterfaces.Lannetec.IVOK.MsgProto, FB_Interfaces.Lannetec.IVOK.MsgProto

        End Sub

        ''' <summary>
        ''' Text, Status and MeldeZeit are ignored, so nothing is logged whichever overload a script
        ''' picks.
        ''' </summary>
        Public Sub MsgProto(ByVal MeldeNr As Short, ByVal Text As String, ByVal Status As String, ByVal MeldeZeit As String) Implements ScriptingInterfaces.Lannetec.IVOK.MsgProto, FB_Interfaces.Lannetec.IVOK.MsgProto

        End Sub


        ''' <summary>
        ''' None of the seven ByRef parts is written. For example, a Jahr variable set to 0 before
        ''' the call is still 0 afterwards.
        ''' </summary>
        Public Sub GetLocalTime(ByRef Jahr As Integer, ByRef Monat As Integer, ByRef Tag As Integer, ByRef Stunde As Integer, ByRef Minute As Integer, ByRef Sekunde As Integer, ByRef WochenTag As Integer)

        End Sub

        ''' <summary>
        ''' The result is 0 for any arguments, including out-of-range ones such as Monat = 13 or
        ''' Stunde = 25, because no parameter is read.
        ''' </summary>
        Public Function SetLocalTime(ByVal Jahr As Integer, ByVal Monat As Integer, ByVal Tag As Integer, ByVal Stunde As Integer, ByVal Minute As Integer, ByVal Sekunde As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SetLocalTime, FB_Interfaces.Lannetec.IVOK.SetLocalTime

            Return 0
        End Function

        ''' <summary>
        ''' Returns 0 for every NR and path, and the path is not stored for GetFolder to return.
        ''' </summary>
        Public Function SetFolder(ByVal NR As Integer, ByVal NeuVerzeichnis As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SetFolder, FB_Interfaces.Lannetec.IVOK.SetFolder

            Return 0
        End Function

        ''' <summary>
        ''' Returns Nothing for every NR, even one just given a folder through SetFolder.
        ''' </summary>
        Public Function GetFolder(ByVal NR As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetFolder, FB_Interfaces.Lannetec.IVOK.GetFolder

            Return Nothing
        End Function

        ''' <summary>
        ''' When vaAufruf is omitted, the empty-string default applies; either way control returns
        ''' straight to the caller.
        ''' </summary>
        Public Sub ReStart(Optional ByVal vaAufruf As String = "") Implements ScriptingInterfaces.Lannetec.IVOK.ReStart, FB_Interfaces.Lannetec.IVOK.ReStart
        End Sub


        Public Sub ScrUpdate() Implements ScriptingInterfaces.Lannetec.IVOK.ScrUpdate, FB_Interfaces.Lannetec.IVOK.ScrUpdate

        End Sub

        ''' <summary>
        ''' The channel number and server name are not stored.
        ''' </summary>
        Public Sub WriteServerName(ByVal vaVKKNR As Integer, ByVal vaServerName As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteServerName, FB_Interfaces.Lannetec.IVOK.WriteServerName

        End Sub


        Public Sub SetScrXWriteFlag() Implements ScriptingInterfaces.Lannetec.IVOK.SetScrXWriteFlag, FB_Interfaces.Lannetec.IVOK.SetScrXWriteFlag

        End Sub


        ''' <summary>
        ''' Returns 0 for every channel, including one that SetVkkStat has just set to a nonzero
        ''' Modus.
        ''' </summary>
        Public Function GetVkkStat(ByVal Kanalnr As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetVkkStat, FB_Interfaces.Lannetec.IVOK.GetVkkStat

            Return 0
        End Function

        ''' <summary>
        ''' Modus is not recorded, so GetVkkStat does not reflect it.
        ''' </summary>
        Public Sub SetVkkStat(ByVal Kanalnr As Integer, ByVal Modus As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetVkkStat, FB_Interfaces.Lannetec.IVOK.SetVkkStat

        End Sub

        Public Sub SetProtDBName(ByVal Segmentnr As Integer, ByVal vaDBName As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetProtDBName, FB_Interfaces.Lannetec.IVOK.SetProtDBName

        End Sub


        Public Sub Vkk32B_HL(ByVal vaVKKNR As Integer, ByVal va32B_Typ As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.Vkk32B_HL, FB_Interfaces.Lannetec.IVOK.Vkk32B_HL

        End Sub


        Public Sub ProtocollToDatabase(ByVal BildNR As Integer, ByVal Connection As String) Implements ScriptingInterfaces.Lannetec.IVOK.ProtocollToDatabase, FB_Interfaces.Lannetec.IVOK.ProtocollToDatabase

        End Sub

        ''' <summary>
        ''' vaFCurs is left as the caller passed it in.
        ''' </summary>
        Public Sub FCursor(ByRef vaFCurs As Integer)

        End Sub

        ''' <summary>
        ''' Color is a structure, so Return Nothing yields its default value rather than a null
        ''' reference, and callers need no null check on the result.
        ''' </summary>
        Private Function GetColor(ByVal index As Integer) As Color

            Return Nothing
        End Function


        ''' <summary>
        ''' Returns 0 for every field and attribute, whatever either WriteFattr overload was given
        ''' before.
        ''' </summary>
        Public Function ReadFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.ReadFattr, FB_Interfaces.Lannetec.IVOK.ReadFattr

            Return 0
        End Function


        ''' <summary>
        ''' Returns 0 for every field and attribute, like ReadFattr.
        ''' </summary>
        Public Function DG_ReadFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer) As Integer

            Return 0
        End Function

        ''' <summary>
        ''' Integer overload of WriteFattr. A script passing an Integer value binds here by exact
        ''' match, while a Single value binds to the overload below.
        ''' </summary>
        Public Sub WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.WriteFattr, FB_Interfaces.Lannetec.IVOK.WriteFattr

        End Sub


        ''' <summary>
        ''' Carries the Integer signature of WriteFattr under its own name and has no Implements
        ''' clause, so only an adapter reference reaches it.
        ''' </summary>
        Public Sub DG1_WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Integer)

        End Sub

        ''' <summary>
        ''' Single overload of WriteFattr; it implements the interface member whose Wert is Single.
        ''' Like the Integer overload, it stores nothing.
        ''' </summary>
        Public Sub WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Single) Implements ScriptingInterfaces.Lannetec.IVOK.WriteFattr, FB_Interfaces.Lannetec.IVOK.WriteFattr

        End Sub


        ''' <summary>
        ''' Carries the Single signature under its own name, with no Implements clause, mirroring
        ''' DG1_WriteFattr.
        ''' </summary>
        Public Sub DG2_WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Single)

        End Sub


        Public Sub SetFieldCurs(ByVal FeldNR As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetFieldCurs, FB_Interfaces.Lannetec.IVOK.SetFieldCurs

        End Sub


        ''' <summary>
        ''' The casing differs from the interface's SetMousePos, but VB names are case-insensitive,
        ''' so the Implements clause still binds.
        ''' </summary>
        Public Sub SetMousepos(ByVal XPos As Integer, ByVal YPos As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetMousePos, FB_Interfaces.Lannetec.IVOK.SetMousePos

        End Sub


        ''' <summary>
        ''' bm is an Optional ByRef. When a script omits it, VB passes a temporary that holds the
        ''' default of 0. XPos, YPos and bm all keep their incoming values.
        ''' </summary>
        Public Sub GetMousePos(ByRef XPos As Integer, ByRef YPos As Integer, Optional ByRef bm As Integer = 0)

        End Sub


        ''' <summary>
        ''' None of the five ByRef outputs is assigned, so the coordinates and button states stay as
        ''' the caller set them.
        ''' </summary>
        Public Sub GetMousePosAbsolute(ByRef XPos As Integer, ByRef YPos As Integer, ByRef MouseButtonLeft As Integer, ByRef MouseButtonMiddle As Integer, ByRef MouseButtonRight As Integer)

        End Sub


        Public Sub SetMousePosAbsolute(ByVal XPos As Integer, ByVal yPos As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetMousePosAbsolute, FB_Interfaces.Lannetec.IVOK.SetMousePosAbsolute

        End Sub


        ''' <summary>
        ''' All five arguments are ignored, so no mouse input is produced for any flag combination.
        ''' </summary>
        Public Sub SetMouseEvent(ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetMouseEvent, FB_Interfaces.Lannetec.IVOK.SetMouseEvent

        End Sub


        ''' <summary>
        ''' XPos and YPos stay as passed.
        ''' </summary>
        Public Sub GetPicturePos(ByRef XPos As Integer, ByRef YPos As Integer)

        End Sub

        ''' <summary>
        ''' w and h stay as passed. A caller that sizes something from them gets whatever it put in,
        ''' such as 0 and 0.
        ''' </summary>
        Public Sub GetPictureDimension(ByRef w As Integer, ByRef h As Integer)

        End Sub


        ''' <summary>
        ''' Returns 0 on every call, with no dependency on earlier calls.
        ''' </summary>
        Public Function GetPictureMode() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetPictureMode, FB_Interfaces.Lannetec.IVOK.GetPictureMode

            Return 0
        End Function


        Public Function GetAlarmStatus() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetAlarmStatus, FB_Interfaces.Lannetec.IVOK.GetAlarmStatus

            Return 0
        End Function

        Public Function GetUserLoginTime() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetUserLoginTime, FB_Interfaces.Lannetec.IVOK.GetUserLoginTime

            Return 0
        End Function

        ''' <summary>
        ''' Returns 0 for every Slot number.
        ''' </summary>
        Public Function Prot_GetLastSQLErrorNr(ByVal Slot As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.Prot_GetLastSQLErrorNr, FB_Interfaces.Lannetec.IVOK.Prot_GetLastSQLErrorNr

            Return 0
        End Function

        ''' <summary>
        ''' Returns Nothing for every Slot, so the same null-reference caution as LoadTextFile
        ''' applies.
        ''' </summary>
        Public Function Prot_GetLastSQLErrorString(ByVal Slot As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.Prot_GetLastSQLErrorString, FB_Interfaces.Lannetec.IVOK.Prot_GetLastSQLErrorString

            Return Nothing
        End Function

        ''' <summary>
        ''' All eight arguments, including the three String offsets, are ignored.
        ''' </summary>
        Public Sub DG_MovePicture(ByVal PictureNR As Integer, ByVal BName As String, ByVal Bild_Offset_GR As Integer, ByVal Bild_Offset_pv As Integer, ByVal Bild_Offset_array As Integer, ByVal Bild_Offset_station As String, ByVal Bild_Offset_datenbereich As String, ByVal Bild_Offset_Offset As String)

        End Sub

        ''' <summary>
        ''' Vstatus is not assigned, so a script checking it afterwards sees its own prior value.
        ''' </summary>
        Public Sub Changepicture(ByVal BName As String, ByRef Vstatus As Integer)

        End Sub

        Public Sub DG_Changepicture(ByVal BName As String, ByRef Vstatus As Integer)

        End Sub

        ''' <summary>
        ''' No timer is kept by StartTimer or PulseTimer, so stopping any TimerNr changes nothing.
        ''' </summary>
        Public Sub StopTimer(ByVal TimerNr As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.StopTimer, FB_Interfaces.Lannetec.IVOK.StopTimer

        End Sub


        ''' <summary>
        ''' Zeit, GR, PV, Bit and Inverted are not read. No bit is set or cleared here whether
        ''' Inverted is 0 or omitted.
        ''' </summary>
        Public Sub StartTimer(ByVal TimerNr As Integer, ByVal Zeit As Integer, ByVal GR As Integer, ByVal PV As Integer, ByVal Bit As Integer, Optional ByVal Inverted As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.StartTimer, FB_Interfaces.Lannetec.IVOK.StartTimer

        End Sub


        Public Sub PulseTimer(ByVal TimerNr As Integer, ByVal Zeit As Integer, ByVal GR As Integer, ByVal PV As Integer, ByVal Bit As Integer, Optional ByVal Inverted As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.PulseTimer, FB_Interfaces.Lannetec.IVOK.PulseTimer

        End Sub


        ''' <summary>
        ''' Returns Nothing even after SClipbSetText, because that method stores no text.
        ''' </summary>
        Public Function SClipbGetText() As String Implements ScriptingInterfaces.Lannetec.IVOK.SClipbGetText, FB_Interfaces.Lannetec.IVOK.SClipbGetText

            Return Nothing
        End Function

        Public Function DG_SClipbGetText() As String

            Return Nothing
        End Function


        ''' <summary>
        ''' Text is discarded, so neither SClipbGetText nor DG_SClipbGetText can read it back.
        ''' </summary>
        Public Sub SClipbSetText(ByVal Text As String) Implements ScriptingInterfaces.Lannetec.IVOK.SClipbSetText, FB_Interfaces.Lannetec.IVOK.SClipbSetText

        End Sub


        Public Sub DG_SClipbSetText(ByVal Text As String)

        End Sub

        ''' <summary>
        ''' Name is ByRef but is not assigned. Anmeldezeit falls back to its default when a script
        ''' omits it, and it is never read.
        ''' </summary>
        Public Sub LogOnUserName(ByRef Name As String, Optional ByVal Anmeldezeit As Integer = 32567)

        End Sub

        ''' <summary>
        ''' vaUserNo keeps the caller's value, and Anmeldezeit is not read.
        ''' </summary>
        Public Sub LogOnUserNr(ByRef vaUserNo As Integer, Optional ByVal Anmeldezeit As Integer = 32567)

        End Sub


        Public Sub SetRiName(ByVal vaRiNo As Integer, ByVal vaName As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetRiName, FB_Interfaces.Lannetec.IVOK.SetRiName

        End Sub


        Public Sub SetUserName(ByVal vaUserNo As Integer, ByVal vaUserName As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetUserName, FB_Interfaces.Lannetec.IVOK.SetUserName

        End Sub


        ''' <summary>
        ''' Returns 0 for every user and right, even one just set through SetUserRi.
        ''' </summary>
        Public Function GetUserRi(ByVal vaUserNo As Integer, ByVal vaRiNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetUserRi, FB_Interfaces.Lannetec.IVOK.GetUserRi

            Return 0
        End Function

        ''' <summary>
        ''' vaRiStatus is not stored, so GetUserRi does not reflect it.
        ''' </summary>
        Public Sub SetUserRi(ByVal vaUserNo As Integer, ByVal vaRiNo As Integer, ByVal vaRiStatus As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetUserRi, FB_Interfaces.Lannetec.IVOK.SetUserRi

        End Sub


        ''' <summary>
        ''' The password argument is discarded, not kept.
        ''' </summary>
        Public Sub SetUserPW(ByVal vaUserNo As Integer, ByVal vaUserPW As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetUserPW, FB_Interfaces.Lannetec.IVOK.SetUserPW

        End Sub


        Public Sub DefUser(ByVal UserNR As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.DefUser, FB_Interfaces.Lannetec.IVOK.DefUser

        End Sub

        Public Sub AktUserAdr(ByVal VDFGruppe As Integer, ByVal VDFPV As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.AktUserAdr, FB_Interfaces.Lannetec.IVOK.AktUserAdr

        End Sub


        ''' <summary>
        ''' Returns 0 for every status and time.
        ''' </summary>
        Public Function SaveUserLogin(ByVal status As Integer, ByVal Zeit As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SaveUserLogin, FB_Interfaces.Lannetec.IVOK.SaveUserLogin

            Return 0
        End Function

        ''' <summary>
        ''' Returns Nothing for every user number, including one just named through SetUserName.
        ''' </summary>
        Public Function ReadUserName(ByVal UserNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.ReadUserName, FB_Interfaces.Lannetec.IVOK.ReadUserName

            Return Nothing
        End Function


        ''' <summary>
        ''' The casing differs from the interface's WriteLogRow, but VB matches member names
        ''' case-insensitively, so the Implements clause still binds.
        ''' </summary>
        Public Sub WriteLOGRow(ByVal Text As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteLogRow, FB_Interfaces.Lannetec.IVOK.WriteLogRow

        End Sub

        Public Sub AppRunEnd(ByVal vaAufruf As String) Implements ScriptingInterfaces.Lannetec.IVOK.AppRunEnd, FB_Interfaces.Lannetec.IVOK.AppRunEnd

        End Sub

        ''' <summary>
        ''' vaAufruf is not read, so nothing is started by this call or ended by AppRunEnd.
        ''' </summary>
        Public Sub AppRun(ByVal vaAufruf As String) Implements ScriptingInterfaces.Lannetec.IVOK.AppRun, FB_Interfaces.Lannetec.IVOK.AppRun

        End Sub

#Enable Warning BC42099, BC42101, BC42104, BC42105, BC42106, BC42504, BC42018
    End Class

End Class


#End If
#End Region
