' Declares the scripting interface that runtime code calls into: user logon and rights, timers,
' files and folders, named database connections, table and line-window fields, SNMP, TCP and UDP
' channels, message and remote-access servers, pictures and the mouse. Because it is Partial,
' other IVOK declarations in the same assembly merge with it. Most calls select their target by a
' key passed on every call, such as a field number, connection string, channel, timer number or
' file handle, so related calls must repeat that key. Many results come back as Integer codes or
' through ByRef parameters.
Public Partial Interface IVOK
#Region "Benutzerverwaltung"
    Sub LogOnUserName(ByRef Name As String, Optional AnmeldeZeit As Integer = 32567)
    Sub LogOnUserNR(ByRef NR As Integer, Optional AnmeldeZeit As Integer = 32567)
    Sub WriteLogRow(Text As String)
    Sub AppRunEnd(AufrufParameter As String)
    Sub SetRiName(vaRiNo As Integer, vaName As String)
    Sub SetUserName(vaUserNo As Integer, vaUserName As String)
    Sub SetUserRi(vaUserNo As Integer, vaRiNo As Integer, vaRiStatus As Integer)
    Sub SetUserPW(vaUserNo As Integer, vaUserPW As String)
    Sub DefUser(UserNR As Integer)
    Function SetFolder(VerzeichnisNR As Integer, Verzeichnis As String) As Integer
    Sub WriteTextFile(vaDateiname As String, vaText As String, Optional Encoder As Integer = 0, Optional Overwrite As Integer = 0)
    Function LoadTextFile(vaDateiname As String, Optional Encoder As Integer = 0) As String
    Sub WriteGlobBuffer(vaBufferNR As Integer, vaDaten As String)
    Function ReadGlobBuffer(vaBufferNR As Integer) As String
    Sub WriteSpMsg(SpMsgNr As Integer, SpMsgText As String, ByRef SpStatus As Integer)
    Function GetFolder(NR As Integer) As String
    Sub ReStart(Optional vaAufruf As String = "")
    Sub AppRun(vaAufruf As String)
    Sub StopTimer(TimerNr As Integer)
    Sub StartTimer(TimerNr As Integer, Zeit As Integer, GR As Integer, PV As Integer, Bit As Integer, Optional Inverted As Integer = 0)
    Sub PulseTimer(TimerNr As Integer, Zeit As Integer, GR As Integer, PV As Integer, Bit As Integer, Optional Inverted As Integer = 0)
    Function SetLocalTime(Jahr As Integer, Monat As Integer, Tag As Integer, Stunde As Integer, Minute As Integer, Sekunde As Integer) As Integer
    Sub GetLocalTime(ByRef Jahr As Integer, ByRef Monat As Integer, ByRef Tag As Integer, ByRef Stunde As Integer, ByRef Minute As Integer, ByRef Sekunde As Integer, ByRef WochenTag As Integer)
    Function SClipbGetText() As String
    Sub SClipbSetText(Text As String)
    Sub Mediaexecute(FeldNR As Integer, Befehl As String)
    Sub AktUserAdr(VDFGruppe As Integer, VDFPV As Integer)
    Sub WriteServerName(vaVKKNR As Integer, vaServerName As String)
    Sub GetAFL_Msg(ByRef vaktiv As Integer, ByRef vaFMsg As Integer, ByRef vaLMSG As Integer)
    Sub CallDBRep(SegNR As Integer, DBName As String, Reporttyp As Integer)
    Sub StartHtml(Gruppe As Integer, Optional PV As Integer = 0)
    Sub SetScrXWriteFlag()
    Sub SetFieldCurs(FeldNR As Integer)
    Sub ScrUpdate()
    Sub SetVkkStat(Kanalnr As Integer, Modus As Integer)
    Function GetVkkStat(Kanalnr As Integer) As Integer
    Sub GetMousePos(ByRef XPos As Integer, ByRef YPos As Integer, Optional ByRef Mousebutton As Integer = 0)
    Sub SetMousePos(XPos As Integer, YPos As Integer)
    Function ReadFText(vaTIndex As Integer) As String
    Sub WriteFText(vaTIndex As Integer, vaText As String)
    Sub SetProtDBName(Segmentnr As Integer, vaDBName As String)
    Function SaveUserLogin(status As Integer, Zeit As Integer) As Integer
    Sub Changepicture(BName As String, ByRef Vstatus As Integer)
    Sub HardCopy(Optional X As Integer = 0, Optional Y As Integer = 0, Optional Breite As Integer = -1, Optional Höhe As Integer = -1)
    Sub HardcopyToFile(Filename As String, Optional X As Integer = 0, Optional Y As Integer = 0, Optional Breite As Integer = -1, Optional Höhe As Integer = -1)
    Function GetDateFormat(Format As String) As String
    Function GetTimeFormat(Format As String) As String
    Function PlaySound(InFile As String) As Integer
#End Region
#Region "Database"
    Function DB_Load(dbConnection As String) As Integer
    Function DB_Next(dbConnection As String) As Integer
    Function DB_Previous(dbConnection As String) As Integer
    Function DB_First(dbConnection As String) As Integer
    Function DB_Last(dbConnection As String) As Integer
    Function DB_New(dbConnection As String) As Integer
    Function DB_Delete(dbConnection As String) As Integer
    Function DB_Save(dbConnection As String) As Integer
    Function DB_Discard(dbConnection As String) As Integer
    Function DB_GetValue(dbConnection As String, recordIndex As Integer, fieldIndex As Integer) As Object
    Function DB_GetValue(dbConnection As String, recordIndex As Integer, fieldName As String) As Object
    Function DB_SetValue(dbConnection As String, recordIndex As Integer, fieldIndex As Integer, value As Object) As Integer
    Function DB_SetValue(dbConnection As String, recordIndex As Integer, fieldName As String, value As Object) As Integer
    Function DB_SetSelectString(dbConnection As String, selectString As String) As Integer
    Function DB_SetTable(dbConnection As String, tableName As String) As Integer
    Function DB_SetCurrentRecordIndex(dbConnection As String, NewIndex As Integer) As Integer
    Function DB_GetCurrentRecordIndex(dbConnection As String) As Integer
    Function DB_GetRecordCount(dbConnection As String) As Integer
    Function DB_GetFieldCount(dbConnection As String) As Integer
    Function DB_GetFieldNames(dbConnection As String) As String()
    Function DB_IsActive(dbConnection As String) As Integer
    Function DB_ShowTable(dbConnection As String, fieldNr As Integer, Optional rowHeight As Integer = 20, Optional rowHeaderWidth As Integer = 30, Optional columnWidth As Integer = 50, Optional fontName As String = "", Optional fontSize As Integer = 0, Optional alignment As Integer = 0, Optional fontStyle As Integer = 0) As Integer
    Function DB_Execute(dbConnection As String, command As String) As Integer
    Function DB_ClearTable(dbConnection As String) As Integer
    Function DB_GetStatus(dbConnection As String, ByRef statusNr As Integer, ByRef statusText As String) As Integer
    Function DB_SetStatus(dbConnection As String, statusNr As Integer, statusText As String) As Integer
#End Region
#Region "Ldap"
    Function GetLDAPUsers(domain As String) As String()
    Function GetLDAPGroups(domain As String, user As String, pwd As String) As String()
    Function VerifyLDAPUser(domain As String, user As String, pwd As String) As Boolean
    Function GetLDAP_UserAttr(domain As String, user As String, pwd As String, attr As String) As String
#End Region
#Region "File"
    Function File_Open(Filename As String, Optional Filemode As Integer = -1, Optional Handle As Integer = -1) As Integer
    Function File_Close(Optional Handle As Integer = -1) As Integer
    Function File_WriteLine(Content As String, Optional Handle As Integer = -1) As Integer
    Function File_ReadLine(Optional Handle As Integer = -1) As String
    Function File_WriteBin(Offset As Integer, Length As Integer, Content As String, Optional Handle As Integer = -1) As Integer
    Function File_ReadBin(Offset As Integer, Length As Integer, Optional Handle As Integer = -1) As String
#End Region
#Region "API - JSON"

#End Region
#Region "API - XML"


#End Region
#Region "SNMP"
    Function SNMP(Destination As String, Command As String, Content As String) As String
    Function SNMP_SendTrap(DestinationIP As String, OID As String, Content As String, Optional DestinationPort As String = "162", Optional Community As String = "public", Optional ID As String = "3", Optional SubID As String = "0") As String
    Function SNMP_SendInformation(DestinationIP As String, DestinationPort As String, ID As String, OID As String, Content As String) As String
    Function SNMP_SendNotification(DestinationIP As String, DestinationPort As String, ID As String, OID As String, Content As String) As String
    Function SNMP_Get_Trap_Count() As Integer
    Function SNMP_Get_Trap_Messages(Optional index As Integer = -1, Optional Mode As Integer = 0) As String()
#End Region
#Region "System"
    Sub UserLogoff(Optional Username As String = "")
    Function StartDircheck() As Integer
    Sub Vkk32B_HL(vaVKKNR As Integer, va32B_Typ As Integer)
    Sub FCursor(ByRef vaFCurs As Integer)
#End Region
#Region "Benutzerdialoge"
    Sub Meldefenster(MelBoTitel As String, MelBoMeld As String, MelBoTxtB1 As String, MelBoTxtB2 As String, MelBoTxtB3 As String, MelBoFu As Integer, MelBoPVGR As Integer, MelBoPVNR As Integer, MelBoSymb As Integer)
    Sub MeldefensterClose()
#End Region
    Function ReadUserName(UserNo As Integer) As String
    Function ReadMsg(Msgnr As Integer) As String
    Sub WriteMsg(Msgnr As Integer, Msgtext As String)
    Sub WriteFattr(FeldNR As Integer, AttribNR As Integer, Wert As Integer)
    Sub WriteFattr(FeldNR As Integer, AttribNR As Integer, Wert As Single)
    Function ReadFattr(FeldNR As Integer, AttribNR As Integer) As Integer
    Function RPrint(MText As String, LPTNR As Integer) As Integer
    Function PrinterStatus(LPTNR As Integer) As Integer
    Function PrintText(Datei As String, Optional TextHand As String = "", Optional Drucker As String = "system", Optional Fontname As String = "Courier New", Optional Fontsize As Integer = 12) As Integer
    Sub Speak(Text As String, Optional Speed As Integer = 10, Optional Speaker As Integer = 0)
#Region "Table Funktionen"
    Function TabGetCursPos(vaFeldNr As Integer) As Integer
    Sub TabGetSelection(FeldNR As Integer, ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer)
    Sub TabSetCursPos(vaFeldNr As Integer, vaPosition As Integer, Optional TopRowModus As Integer = 0)
    Sub TabCelColor(vaFeldNr As Integer, vaZeile As Integer, vaspalte As Integer, vordergrund As Integer, Hintegrund As Integer)
    Sub TabReadInfo(vaFeldNr As Integer, ByRef vaAnzSpalten As Integer, ByRef vaAnzZeilen As Integer)
    Sub TabDelRow(vaFeldNr As Integer, vaZeile As Integer)
    Sub TabInsRow(vaFeldNr As Integer, vaZeile As Integer, vaText As String)
    Sub TabWriteRow(vaFeldNr As Integer, vaZeile As Integer, vaText As String)
    Function TabReadCel(vaFeldNr As Integer, vaspalte As Integer, vaZeile As Integer) As String
    Sub TabWriteCel(vaFeldNr As Integer, vaspalte As Integer, vaZeile As Integer, vaText As String, Optional vaAusrichtung As Integer = 0, Optional vaFontSize As Integer = 0, Optional vaFontAttribut As Integer = 0)
    Sub TabCol(vaFeldNr As Integer, vaspalte As Integer, vaBreite As Integer)
    Sub TabRow(vaFeldNr As Integer, vaZeile As Integer, vaHoehe As Integer)
    Sub TabInit(vaFeldNr As Integer, vaSpalten As Integer, vaSpFix As Integer, vaZeilen As Integer, vaZeiFix As Integer, Optional vaGrFontName As String = "", Optional vaFontSize As Integer = 0, Optional vaModus As Integer = 0, Optional wordWrap As Integer = 0)
#End Region
#Region "Line-Window Funktionen"
    Sub LW_SetLineColor(fieldNo As Integer, lineNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
    Sub LW_SetBGColor(fieldNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
    Sub LW_SetGridColor(fieldNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
    Sub LW_SetLineStyle(fieldNo As Integer, lineNo As Integer, filled As Boolean)
    Sub LW_SetLineMode(fieldNo As Integer, lineNo As Integer, binary As Boolean)
    Sub LW_SetValueCount(fieldNo As Integer, valueCount As Integer)
    Sub LW_SetLine(fieldNo As Integer, lineNo As Integer, columnNo As Integer)
    Sub LW_SetLine(fieldNo As Integer, lineNo As Integer, column As String)
    Sub LW_SetLine(fieldNo As Integer, lineNo As Integer, gr As Byte, pv As Byte)
    Sub LW_SetXAxis(fieldNo As Integer, columnNo As Integer)
    Sub LW_SetXAxis(fieldNo As Integer, column As String)
    Sub LW_SetXAxis(fieldNo As Integer, gr As Byte, pv As Byte)
    Sub LW_SetFactor(fieldNo As Integer, lineNo As Integer, factor As Single)
    Sub LW_SetOffset(fieldNo As Integer, lineNo As Integer, offset As Single)
    Sub LW_SetGridSize(fieldNo As Integer, gridWidth As Integer, gridHeight As Integer)
    Sub LW_SetLineScale(fieldNo As Integer, lineNo As Integer, scaleNo As Integer)
    Sub LW_SetXAxisScale(fieldNo As Integer, scaleNo As Integer)
    Sub LW_SetXAxisStepping(fieldNo As Integer, stepping As Integer)
    Sub LW_Print(fieldNo As Integer)
    Sub LW_SetFilter(fieldNo As Integer, dateTimeField As String, startDate As String, endDate As String)
    Sub LW_LoadFile(fieldNo As Integer, filename As String, Optional startRecord As Integer = -1, Optional endRecord As Integer = -1, Optional Trenner As String = ";", Optional Encoder As Integer = 0)
    Sub LW_KeyPress(fieldNo As Integer, KeyCode As String, Optional Modifiers As String = "")
    Sub LW_ExportFile(fieldNo As Integer, filename As String, Optional Trenner As String = ";", Optional Encoder As Integer = 0)
    Function LW_ReadyToPrint(fieldNo As Integer) As Boolean
    Sub LW_SetDBConnection(fieldNo As Integer, DBConnection As String)
    Sub LW_SetSelectString(fieldNo As Integer, SelectString As String)
    Sub LW_Refresh(fieldNo As Integer)
#End Region
    Function ChangeRGBColor(Color1 As Integer) As Integer
    Function LW_GetLineColor(fieldNo As Integer, lineNo As Integer) As Integer
    Function LW_GetBGColor(fieldNo As Integer) As Integer
    Function LW_GetGridColor(fieldNo As Integer) As Integer
    Function LW_GetLineStyle(fieldNo As Integer, lineNo As Integer) As Integer
    Function LW_GetLineMode(fieldNo As Integer, lineNo As Integer) As Integer
    Function LW_GetValueCount(fieldNo As Integer) As Integer
    Function LW_GetLine(fieldNo As Integer, lineNo As Integer) As Integer
    Function LW_GetLineString(fieldNo As Integer, lineNo As Integer) As String
    Function LW_GetLinePV(fieldNo As Integer, lineNo As Integer) As String
    Function LW_GetXAxis(fieldNo As Integer) As Integer
    Function LW_GetXAxisString(fieldNo As Integer) As String
    Function LW_GetXAxisPV(fieldNo As Integer) As String
    Function LW_GetFactor(fieldNo As Integer, lineNo As Integer) As Single
    Function LW_GetOffset(fieldNo As Integer, lineNo As Integer) As Single
    Function LW_GetGridWidth(fieldNo As Integer) As Integer
    Function LW_GetGridHeight(fieldNo As Integer) As Integer
    Function LW_GetLineScale(fieldNo As Integer, lineNo As Integer) As Integer
    Function LW_GetXAxisScale(fieldNo As Integer) As Integer
    Function LW_GetXAxisStepping(fieldNo As Integer) As Integer
    Function LW_GetFilename(fieldNo As Integer) As String
    Function LW_GetLineValueAtCursorInt(fieldNo As Integer, lineNo As Integer) As Integer
    Function LW_GetLineValueAtCursorReal(fieldNo As Integer, lineNo As Integer) As Single
#Region "File"
    Function SetFileTimeNow(FileName As String) As Integer
#End Region
#Region "ISDN"
    Function MSGSend(MSGType As String, Absender As String, Empfänger As String, Nachricht As String) As Integer
    Function MSGState(Number As Integer) As Integer
#End Region
#Region "DDE"
    Sub DDE_Req(VaScrDDEServer As String, vaSCRDDETopic As String, vascrddeitem As String)
    Function dde_read() As String
    Sub DDE_Pok(VaScrDDEServer As String, vaSCRDDETopic As String, vascrddeitem As String, vaSCRDDEWert As String)
    Sub DDE_EXEC(VaScrDDEServer As String, vaSCRDDETopic As String, vascrDDEBEfehl As String)
#End Region
    Function GetUserRi(vaUserNo As Integer, vaRiNo As Integer) As Integer
    Sub PrintDocument(BildNummer As Integer, Optional Drucker As String = "", Optional Druckerparameter As String = "")
    Sub ProtocollToDatabase(BildNummer As Integer, Connection As String)
#Region "Protokoll"
    Sub MsgProto(MeldeNr As Short, Text As String, Status As String)
    Sub MsgProto(MeldeNr As Short, Text As String, Status As String, MeldeZeit As String)
#End Region
#Region "Files & Folder"
    Function FileLength(Filename As String) As Integer
    Function CopyFile(SourceFile As String, DestFile As String) As Integer
    Function MoveFile(SourceFile As String, DestFile As String) As Integer
    Sub DeleteFile(vaDateiname As String)
    Function CopyFolder(SourceDir As String, DestDir As String) As Integer
    Function MoveFolder(SourceDir As String, DestDir As String) As Integer
    Function DeleteFolder(SourceDir As String) As Integer
    Function CreateFolder(SourceDir As String) As Integer
    Function IOPortRead(IOPort As Integer) As Integer
    Sub IOPortWrite(IOPort As Integer, Data As Integer)
#End Region
#Region "Grafik Funktionen"
    Function GetLastGestureInformation(ByRef id As Integer, ByRef startX As Integer, ByRef startY As Integer, ByRef endX As Integer, ByRef endY As Integer) As Boolean
    Sub Write_Offset_GR_PV_Array(Value_GR As Integer, Value_PV As Integer, Value_Array As Integer)
    Sub Write_Offset_Remote1(Value As String)
    Sub Write_Offset_Remote2(Value As String)
    Sub Write_Offset_Remote3(Value As String)
    Function Read_Offset_GR() As Integer
    Function Read_Offset_PV() As Integer
    Function Read_Offset_Array() As Integer
    Function Read_Offset_Remote1() As String
    Function Read_Offset_Remote2() As String
    Function Read_Offset_Remote3() As String
#End Region
    Sub Goto_Picture(PictureNumber As Integer, Optional Offset_GR As Integer = 0, Optional Offset_pv As Integer = 0, Optional Offset_Array As Integer = 0, Optional Offset_Remote1 As String = "-999", Optional Offset_Remote2 As String = "-999", Optional Offset_Remote3 As String = "-999")
    Sub Call_Picture(PictureNumber As Integer, Optional X As Integer = -1, Optional Y As Integer = -1, Optional Offset_GR As Integer = 0, Optional Offset_pv As Integer = 0, Optional Offset_Array As Integer = 0, Optional Offset_Remote1 As String = "-999", Optional Offset_Remote2 As String = "-999", Optional Offset_Remote3 As String = "-999")
#Region "Funktionsbausteine"
    Sub FB_Init(FBNr As Integer)
    Sub FB_Close(FBNr As Integer)
    Sub FB_Execute(FBNr As Integer)
    Sub FB_Pause(FBNr As Integer)
    Sub FB_Resume(FBNr As Integer)

#End Region
#Region "Stringverarbeitende Funktionen"
#Region "CSV"
    Function Read_CSV(Filename As String, Optional Trenner As String = ";", Optional Encoder As Integer = 0) As String(,)
    Function Write_CSV(Filename As String, Stringfield As String(,), Optional Trenner As String = ";", Optional Encoder As Integer = 0, Optional Overwrite As Integer = 0) As Boolean
#End Region
#Region "EXCEL"
    Function Read_XLSX(Filename As String, Optional SheetName As String = "") As String(,)
    Function Write_XLSX(Filename As String, Stringfield As String(,), Optional SheetName As String = "", Optional Overwerite As Integer = 0) As Boolean
#End Region
#Region "Kalender"
    Function KW() As Integer
#End Region
#End Region
#Region "Datenbank<=>File"
#Region "CSV"
#Region "Tab"
    Function DB_Export_StringArray(dbConnection As String, Optional SQL As String = "") As String(,)
    Function DB_Export_CSV(dbConnection As String, Filename As String, Optional SQL As String = "") As Integer
    Function DB_Export_XLSX(dbConnection As String, Filename As String, Optional SQL As String = "", Optional TableName As String = "") As Integer
#End Region
#Region "Tab"
    Function TABImport_StringArray(fieldNr As Integer, ByRef s As String(,), Optional rowHeight As Integer = 20, Optional rowHeaderWidth As Integer = 30, Optional columnWidth As Integer = 50, Optional fontName As String = "", Optional fontSize As Integer = 0, Optional alignment As Integer = 0, Optional fontStyle As Integer = 0, Optional UseHeaders As Boolean = True) As Integer
    Function TABExport_StringArray(fieldNr As Integer) As String(,)
    Function TABImport_CSV(fieldNr As Integer, Filename As String, Optional rowHeight As Integer = 20, Optional rowHeaderWidth As Integer = 30, Optional columnWidth As Integer = 50, Optional fontName As String = "", Optional fontSize As Integer = 0, Optional alignment As Integer = 0, Optional fontStyle As Integer = 0, Optional UseHeaders As Boolean = True, Optional Trenner As String = ";", Optional Encoder As Integer = 0) As Integer
    Function TABImport_XLSX(fieldNr As Integer, Filename As String, Optional TableName As String = "", Optional rowHeight As Integer = 20, Optional rowHeaderWidth As Integer = 30, Optional columnWidth As Integer = 50, Optional fontName As String = "", Optional fontSize As Integer = 0, Optional alignment As Integer = 0, Optional fontStyle As Integer = 0, Optional UseHeaders As Boolean = True) As Integer
    Function TABExport_CSV(vaFeldNr As Integer, Filename As String, Optional Trenner As String = ";", Optional Encoder As Integer = 0, Optional Overwrite As Integer = 0) As Integer
    Function TABExport_XLSX(vaFeldNr As Integer, Filename As String, Optional TableName As String = "") As Integer
#End Region
#End Region
#End Region
    Function GetFieldNRByFieldName(FieldName As String, Optional ConainerName As String = "") As Integer
    Function GetFieldNameByFieldNR(FieldNumber As Integer) As String
    Sub SetFieldNameByFieldNR(FieldNumber As Integer, FieldName As String)
#Region "Aktualisieren"
    Sub RefreshPicture()
#End Region
#Region "Fensteranwahl und anzeigen..."
    Sub ShowWindowAlarms()
    Sub CloseWindowAlarms()
    Sub ShowWindowUserAdministration()
    Sub ShowWindowOnline()
    Sub ShowWindowInfo()
#End Region
#Region "Remote-Access"
#Region "Server"
    Sub ServerStart(ServerNR As Integer)
    Sub ServerStop(ServerNR As Integer)
#End Region
#Region "Session"
    Function GetSessionCount() As Integer
    Function GetSessionInfo() As String(,)
    Sub SetSessionStartPicture(user As String, PictureNumber As Integer, Optional ip As String = "")
    Sub SetSessionPicture(user As String, PictureNumber As Integer, Optional ip As String = "")
#End Region
#End Region
#Region "MSG-Server"
#Region "SMS"
    Function MSG_Count() As Integer
    Function MSG_Fetch(Optional DeleteFlag As Boolean = False) As String
    Function MSG_Delete(DeleteNR As Integer) As Integer
    Function MSG_Raw(Content As String) As String
    Function MSG_GetCredit() As Single
    Function MSG_GetCreditString() As String
    Function MSG_GetQuality() As Single
#End Region
#End Region
#Region "Sockets"
    Function TCP_INIT(Channelnumber As Integer, Adress As String, Port As Integer) As Integer
    Function TCP_Receive(Channelnumber As Integer) As String
    Sub TCP_Send(Channelnumber As Integer, Sendstring As String)
    Sub TCP_Close(Channelnumber As Integer)
    Sub UDP_Send(Adress As String, Port As Integer, Sendstring As String)
#End Region
    Function GetTimer(TimerNR As Integer) As Integer
#Region "VkkStatus"
    Function GetVkkBadJobs(ChannelNumber As Integer) As Integer
    Function GetVkkWriteJobs(ChannelNumber As Integer) As Integer
    Function GetVkkGoodJobs(ChannelNumber As Integer) As Integer
    Sub ClearVkkWritejobs(ChannelNumber As Integer)
    Sub ClearVkkGoodjobs(ChannelNumber As Integer)
    Sub ClearVkkBadjobs(ChannelNumber As Integer)
#End Region
#Region "RunTime System Variables"
    Function GetColorAtMousePosition() As Integer
#End Region
    Function GetSystemEvents() As Integer
    Sub SetSystemEvents(NewValue As Integer)
    Function GetSystemTimer() As Integer
    Sub SetSystemTimer(NewValue As Integer)
    Function GetPictureNumber() As Integer
    Function GetFieldNumber() As Integer
    Sub SetFieldnumber(NewValue As Integer)
#Region "Remote-Access"
    Function GetServerStatus(ServerNr As Integer) As Integer
    Function GetServerConnections(ServerNr As Integer) As Integer
    Function GetServerJobCounter(ServerNr As Integer) As Integer
    Function GetServerJobWriteCounter(ServerNr As Integer) As Integer
    Sub SetServerWhiteList(ServerNr As Integer, Whitelist As String)
    Function GetServerWhiteList(ServerNr As Integer) As String
#End Region
#Region "Table"
    Sub TabAutoFormat(fieldNr As Integer, Optional colummn As Integer = -1)
    Sub TabSetStyle(fieldNr As Integer, Optional style As Integer = 0, Optional Color1 As Integer = -1, Optional Color2 As Integer = -1, Optional Color3 As Integer = -1, Optional Color4 As Integer = -1, Optional Color5 As Integer = -1, Optional Color6 As Integer = -1, Optional ShowLeftCollummn As Integer = 1)
    Sub TabInsertCol(fieldNr As Integer, vaspalte As Integer, Optional SpaltenText As String = "", Optional SpalteInhalt As String = "")
    Sub TabRemoveCol(fieldNr As Integer, vaspalte As Integer)
    Sub TabRemoveRow(fieldNr As Integer, vaRow As Integer)
    Sub TabAlign(fieldNr As Integer, Optional vaspalte As Integer = -1, Optional vaRow As Integer = -1, Optional Alignment As Integer = 0)
    Sub TabFont(vaFeldNr As Integer, Optional vaspalte As Integer = -1, Optional vaZeile As Integer = -1, Optional vaFontText As String = "Times New Roman", Optional vaFontSize As Integer = 10, Optional vaFontAttribut As Integer = 0)
    Sub TabShowCel(fieldNr As Integer, Optional vaspalte As Integer = -1, Optional vaZeile As Integer = -1, Optional OffOn As Integer = 1)
#End Region
#Region "Picture"
    Function GetPictureName(Optional Picturenumber As Integer = -1) As String
    Sub GetPVAdr(Index As Integer, ByRef Gr As Integer, ByRef PV As Integer, ByRef Offset As Integer, ByRef Anzahl As Integer, Optional ByRef String1 As String = "", Optional ByRef String2 As String = "")
    Sub SetPVAdr(Index As Integer, Gr As Integer, PV As Integer, Offset As Integer, Anzahl As Integer)
    Function TabGetRowSelected(fieldNr As Integer) As Integer
    Sub TabSetRowSelected(fieldNr As Integer, NewRow As Integer)
#End Region
#Region "GetVkkinfo"
    Sub GetVkkInfo(vkkNR As Integer, ByRef vkkName As String, ByRef Name1 As String, ByRef Name2 As String, ByRef Name3 As String, ByRef DllName As String, ByRef extended As Integer())
#End Region
#Region "Anwenderroutinen"
    Function ReadIText(vaTIndex As Integer) As String
    Sub WriteIText(vaTIndex As Integer, vaText As String)
#End Region
#Region "Tabellen"
    Sub TabPrint(fieldNr As Integer, Optional sPrinter As String = "", Optional Ausrichtung As Integer = 0, Optional Header As String = "", Optional Mode As Integer = 0, Optional UseDialog As Boolean = False)
    Sub TabSort(fieldNr As Integer, vaSpalte As Integer, modus As Integer)
#End Region
#Region "Maus"
    Sub GetMousePosAbsolute(ByRef XPos As Integer, ByRef YPos As Integer, ByRef MousebuttonLeft As Integer, ByRef MousebuttonMiddle As Integer, ByRef MousebuttonRight As Integer)
    Sub SetMousePosAbsolute(XPos As Integer, yPos As Integer)
    Sub SetMouseEvent(dwFlags As Integer, dx As Integer, dy As Integer, cButtons As Integer, dwExtraInfo As Integer)
#End Region
#Region "Bildverwaltung"
    Sub GetPicturePos(ByRef XPos As Integer, ByRef YPos As Integer)
    Sub GetPictureDimension(ByRef Width As Integer, ByRef Height As Integer)
    Function GetPictureMode() As Integer
    Function GetAlarmStatus() As Integer
#End Region
    Function GetUserLoginTime() As Integer
#Region "Protokollfunktionen"
    Function Prot_GetLastSQLErrorNr(Slot As Integer) As Integer
    Function Prot_GetLastSQLErrorString(Slot As Integer) As String
#End Region
#Region "Fensteranwahl und anzeigen..."

#End Region
#Region "Strings"
    Function GetStringWithoutUmlauts(Instring As String) As String
#End Region
#Region "API => HTML-Zeigt einen Bericht als einen HTML-Html Router"
    Function WriteHTMLTableFromStringArray(Filename As String, Stringfield As String(,), Optional Header As String = "", Optional Fontsize As Integer = 10, Optional AutoIntervall As Integer = 5) As Boolean
    Function WriteHTMLTableFromString(Filename As String, Stringfield As String, Optional Header As String = "", Optional Fontsize As Integer = 10, Optional AutoIntervall As Integer = 5) As Boolean
    Function WriteHTMLTableFromCSV(Filename As String, FilnameCSV As String, Optional Header As String = "", Optional Fontsize As Integer = 10, Optional AutoIntervall As Integer = 5) As Boolean
#End Region
    Function DB_GetTable(dbConnection As String) As String
    Function DB_GetDatabase(dbConnection As String) As String
    Function DB_GetSelectString(dbConnection As String) As String
    Function DB_GetFieldTypes(dbConnection As String) As String()
    Function DB_GetDBConnections() As String()
#Region "Funktionsbausteine"
    Sub FB_ReLoad(Optional FBNr As Integer = -1)
    Sub FB_UpdateParameter(Optional FBNr As Integer = -1)

#End Region
End Interface
