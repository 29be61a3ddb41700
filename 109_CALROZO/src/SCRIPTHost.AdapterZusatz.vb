' Declares the adapter nested in SCRIPTHost through which scripts reach host services, with each
' interface member bound to both IVOK interfaces through fully qualified Implements names. The
' regions group them into list and line queries, a message system, DDE client calls, a file time
' stamp, and runtime helpers for speech, files, folders, date and time formats, sound and SNMP.
' Beside the interface members sit the DG_ list variants, the private GetReportDatabase and
' CopyFolder_, none of which scripts reach through either interface. The class declares no fields,
' so its members share no instance state through this class.
Imports System.Speech
Imports System.Speech.Synthesis
Imports System.IO
Imports System.Net.IPAddress
Imports FB_Interfaces

Partial Public Class SCRIPTHost

    Partial Public Class LannetecScriptAdapter : Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK


#Region "List & Lines"

        ''' <summary>
        ''' Every public member here implements the same-named member of both IVOK interfaces in one
        ''' Implements clause. A signature change must therefore be made in ScriptingInterfaces and
        ''' FB_Interfaces together, or the class no longer compiles.
        ''' </summary>
        Public Function LW_GetLineValueAtCursorReal(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineValueAtCursorReal, FB_Interfaces.Lannetec.IVOK.LW_GetLineValueAtCursorReal
        End Function

        ''' <summary>
        ''' The DG_ variants take the same parameters as their LW_ counterparts but belong to
        ''' neither interface. Their signatures can change without touching ScriptingInterfaces or
        ''' FB_Interfaces.
        ''' </summary>
        Public Function DG_LW_GetLineValueAtCursorReal(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single
        End Function

        ''' <summary>
        ''' Line getters take both fieldNo and lineNo, while the X axis, grid and filename getters
        ''' further down take only fieldNo, so they answer for a whole field rather than for one
        ''' line in it.
        ''' </summary>
        Public Function LW_GetLineString(ByVal fieldNo As Integer, ByVal lineNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineString, FB_Interfaces.Lannetec.IVOK.LW_GetLineString
        End Function
        ''' <summary>
        ''' Matches LW_GetLineString parameter for parameter and in return type, so a call can move
        ''' between the two by changing only the name.
        ''' </summary>
        Public Function DG_LW_GetLineString(ByVal fieldNo As Integer, ByVal lineNo As Integer) As String
        End Function

        ''' <summary>
        ''' Returns a String, unlike the Single and Integer line getters, so a caller reading it
        ''' gets no numeric conversion from this signature.
        ''' </summary>
        Public Function LW_GetLinePV(ByVal fieldNo As Integer, ByVal lineNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLinePV, FB_Interfaces.Lannetec.IVOK.LW_GetLinePV
        End Function
        Public Function DG_LW_GetLinePV(ByVal fieldNo As Integer, ByVal lineNo As Integer) As String
        End Function

        ''' <summary>
        ''' The X axis is queried through three members that take the same fieldNo and differ in
        ''' return type: Integer here, String in LW_GetXAxisString and LW_GetXAxisPV.
        ''' </summary>
        Public Function LW_GetXAxis(ByVal fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxis, FB_Interfaces.Lannetec.IVOK.LW_GetXAxis
        End Function
        ''' <summary>
        ''' Same signature as LW_GetXAxis, so its Integer result can stand in wherever that result
        ''' is used.
        ''' </summary>
        Public Function DG_LW_GetXAxis(ByVal fieldNo As Integer) As Integer
        End Function

        Public Function LW_GetXAxisString(ByVal fieldNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxisString, FB_Interfaces.Lannetec.IVOK.LW_GetXAxisString
        End Function
        Public Function DG_LW_GetXAxisString(ByVal fieldNo As Integer) As String
        End Function

        Public Function LW_GetXAxisPV(ByVal fieldNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxisPV, FB_Interfaces.Lannetec.IVOK.LW_GetXAxisPV
        End Function
        Public Function DG_LW_GetXAxisPV(ByVal fieldNo As Integer) As String
        End Function

        ''' <summary>
        ''' Factor and offset come back as Single, so fractional values survive the call, but Single
        ''' holds only about seven significant digits, so a value such as 1234567.89 reaches the
        ''' caller rounded.
        ''' </summary>
        Public Function LW_GetFactor(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetFactor, FB_Interfaces.Lannetec.IVOK.LW_GetFactor
        End Function
        Public Function DG_LW_GetFactor(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single
        End Function

        ''' <summary>
        ''' Takes the same fieldNo and lineNo pair as LW_GetFactor, so both values for one line are
        ''' fetched with identical arguments.
        ''' </summary>
        Public Function LW_GetOffset(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetOffset, FB_Interfaces.Lannetec.IVOK.LW_GetOffset
        End Function
        Public Function DG_LW_GetOffset(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single
        End Function

        ''' <summary>
        ''' Grid width and height are asked per field and return Integer, so they carry whole
        ''' numbers only.
        ''' </summary>
        Public Function LW_GetGridWidth(ByVal fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetGridWidth, FB_Interfaces.Lannetec.IVOK.LW_GetGridWidth
        End Function
        Public Function DG_LW_GetGridWidth(ByVal fieldNo As Integer) As Integer
        End Function

        Public Function LW_GetGridHeight(ByVal fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetGridHeight, FB_Interfaces.Lannetec.IVOK.LW_GetGridHeight
        End Function
        Public Function DG_LW_GetGridHeight(ByVal fieldNo As Integer) As Integer
        End Function

        ''' <summary>
        ''' The line scale is an Integer, while factor and offset for the same line are Single.
        ''' </summary>
        Public Function LW_GetLineScale(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineScale, FB_Interfaces.Lannetec.IVOK.LW_GetLineScale
        End Function
        ''' <summary>
        ''' The casing differs from LW_GetLineScale, but Visual Basic names are case-insensitive, so
        ''' callers resolve it either way.
        ''' </summary>
        Public Function DG_LW_Getlinescale(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
        End Function

        ''' <summary>
        ''' Axis scale and stepping take only fieldNo and return Integer, like the other X axis
        ''' getters.
        ''' </summary>
        Public Function LW_GetXAxisScale(ByVal fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxisScale, FB_Interfaces.Lannetec.IVOK.LW_GetXAxisScale
        End Function
        Public Function DG_LW_GetXaxisscale(ByVal fieldNo As Integer) As Integer
        End Function

        Public Function LW_GetXAxisStepping(ByVal fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxisStepping, FB_Interfaces.Lannetec.IVOK.LW_GetXAxisStepping
        End Function
        Public Function DG_LW_GetXaxisStepping(ByVal fieldNo As Integer) As Integer
        End Function

        ''' <summary>
        ''' The filename is asked per field and comes back as a String.
        ''' </summary>
        Public Function LW_GetFilename(ByVal fieldNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetFilename, FB_Interfaces.Lannetec.IVOK.LW_GetFilename
        End Function

        Public Function DG_LW_GetFilename(ByVal fieldNo As Integer) As String
        End Function

        ''' <summary>
        ''' Private, and named in no Implements clause, so it serves members of this class and is
        ''' not reachable through either interface; it maps an Integer reportIndex to a DBReportPro.
        ''' </summary>
        Private Function GetReportDatabase(ByVal reportIndex As Integer) As DBReportPro
        End Function
#End Region

#Region "Message System"
        ''' <summary>
        ''' The parameter names are German and Empfänger contains an umlaut, so a caller passing
        ''' named arguments must spell it that way, though the case of its letters does not matter.
        ''' </summary>
        Public Function MSGSend(ByVal MSGType As String, ByVal Absender As String, ByVal Empfänger As String, ByVal Nachricht As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MSGSend, FB_Interfaces.Lannetec.IVOK.MSGSend
        End Function
        ''' <summary>
        ''' Takes an Integer, the same type MSGSend returns; nothing in the signatures ties the two
        ''' beyond that.
        ''' </summary>
        Public Function MSGState(ByVal Number As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MSGState, FB_Interfaces.Lannetec.IVOK.MSGState
        End Function
        ''' <summary>
        ''' Takes no arguments and returns an Integer count.
        ''' </summary>
        Public Function MSG_Count() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MSG_Count, FB_Interfaces.Lannetec.IVOK.MSG_Count
        End Function
        ''' <summary>
        ''' A call with no argument passes Deleteflag as False, so deleting has to be asked for
        ''' explicitly with True.
        ''' </summary>
        Public Function MSG_Fetch(Optional ByVal Deleteflag As Boolean = False) As String Implements ScriptingInterfaces.Lannetec.IVOK.MSG_Fetch, FB_Interfaces.Lannetec.IVOK.MSG_Fetch
        End Function
        ''' <summary>
        ''' Takes an Integer DeleteNR and returns an Integer.
        ''' </summary>
        Public Function MSG_Delete(ByVal DeleteNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MSG_Delete, FB_Interfaces.Lannetec.IVOK.MSG_Delete
        End Function
        ''' <summary>
        ''' The credit comes in two forms: a Single here for arithmetic and a String from
        ''' MSG_GetCreditString.
        ''' </summary>
        Public Function MSG_GetCredit() As Single Implements ScriptingInterfaces.Lannetec.IVOK.MSG_GetCredit, FB_Interfaces.Lannetec.IVOK.MSG_GetCredit
        End Function
        Public Function MSG_GetCreditString() As String Implements ScriptingInterfaces.Lannetec.IVOK.MSG_GetCreditString, FB_Interfaces.Lannetec.IVOK.MSG_GetCreditString
        End Function
        ''' <summary>
        ''' Returns a Single, like MSG_GetCredit.
        ''' </summary>
        Public Function MSG_GetQuality() As Single Implements ScriptingInterfaces.Lannetec.IVOK.MSG_GetQuality, FB_Interfaces.Lannetec.IVOK.MSG_GetQuality
        End Function
        ''' <summary>
        ''' Takes one string and returns one string, and applies no parsing or conversion in its
        ''' signature.
        ''' </summary>
        Public Function MSG_Raw(ByVal raw As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.MSG_Raw, FB_Interfaces.Lannetec.IVOK.MSG_Raw
        End Function
#End Region

#Region "DDE_Clients"
        ''' <summary>
        ''' A Sub, so it hands back no value; DDE_Read below is the DDE member that returns a
        ''' String.
        ''' </summary>
        Public Sub DDE_Req(ByVal VaScrDDEServer As String, ByVal vaSCRDDETopic As String, ByVal vascrddeitem As String) Implements ScriptingInterfaces.Lannetec.IVOK.DDE_Req, FB_Interfaces.Lannetec.IVOK.DDE_Req
        End Sub
        ''' <summary>
        ''' The Implements clause names dde_read in lower case, which still binds to this member
        ''' because Visual Basic resolves names without regard to case.
        ''' </summary>
        Public Function DDE_Read() As String Implements ScriptingInterfaces.Lannetec.IVOK.dde_read, FB_Interfaces.Lannetec.IVOK.dde_read
        End Function
        ''' <summary>
        ''' Same server, topic and item strings as DDE_Req plus a fourth value string, all passed as
        ''' String with no conversion on this side.
        ''' </summary>
        Public Sub DDE_Pok(ByVal VaScrDDEServer As String, ByVal vaSCRDDETopic As String, ByVal vascrddeitem As String, ByVal vaSCRDDEWert As String) Implements ScriptingInterfaces.Lannetec.IVOK.DDE_Pok, FB_Interfaces.Lannetec.IVOK.DDE_Pok
        End Sub
        ''' <summary>
        ''' Takes the server and topic first like the other DDE members, with the third string in
        ''' place of an item.
        ''' </summary>
        Public Sub DDE_EXEC(ByVal VaScrDDEServer As String, ByVal vaSCRDDETopic As String, ByVal vascrDDEBEfehl As String) Implements ScriptingInterfaces.Lannetec.IVOK.DDE_EXEC, FB_Interfaces.Lannetec.IVOK.DDE_EXEC
        End Sub
#End Region

#Region "Time and date functions"
        ''' <summary>
        ''' Takes only a file name, and the Integer it returns is the only result a caller sees.
        ''' </summary>
        Public Function SetFileTimeNow(ByVal FileName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SetFileTimeNow, FB_Interfaces.Lannetec.IVOK.SetFileTimeNow
        End Function
#End Region

#Region "Additional Runtime System (RTS) Methods"
        ''' <summary>
        ''' Optional parameters on a method named in an Implements clause must keep the default
        ''' values declared by the interface, so Speed and Speaker cannot change their defaults here
        ''' alone.
        ''' </summary>
        Public Sub Speak(ByVal Text As String, Optional ByVal Speed As Integer = 10, Optional ByVal Speaker As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.Speak, FB_Interfaces.Lannetec.IVOK.Speak
        End Sub
        ''' <summary>
        ''' Handle defaults to -1 here and on every file method that takes it. Changing it on one
        ''' method means changing both interface declarations as well.
        ''' </summary>
        Public Function File_Close(Optional ByVal Handle As Integer = -1) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.File_Close, FB_Interfaces.Lannetec.IVOK.File_Close
        End Function
        ''' <summary>
        ''' Filemode and Handle are adjacent optional Integers, so a caller that sets only Handle
        ''' must either pass Filemode positionally as well or name Handle, as in File_Open(name,
        ''' Handle:=2).
        ''' </summary>
        Public Function File_Open(ByVal Filename As String, Optional ByVal Filemode As Integer = -1, Optional ByVal Handle As Integer = -1) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.File_Open, FB_Interfaces.Lannetec.IVOK.File_Open
        End Function
        ''' <summary>
        ''' Offset and Length are Integers and the read data comes back as a String.
        ''' </summary>
        Public Function File_ReadBin(ByVal Offset As Integer, ByVal Length As Integer, Optional ByVal Handle As Integer = -1) As String Implements ScriptingInterfaces.Lannetec.IVOK.File_ReadBin, FB_Interfaces.Lannetec.IVOK.File_ReadBin
        End Function
        ''' <summary>
        ''' Length is a separate argument and is not derived from Content in the signature, so a
        ''' caller supplies both; Handle comes last so it can be left out.
        ''' </summary>
        Public Function File_WriteBin(ByVal Offset As Integer, ByVal Length As Integer, ByVal Content As String, Optional ByVal Handle As Integer = -1) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.File_WriteBin, FB_Interfaces.Lannetec.IVOK.File_WriteBin
        End Function
        ''' <summary>
        ''' Content comes first and Handle is optional, so File_WriteLine(text) leaves Handle at -1.
        ''' </summary>
        Public Function File_WriteLine(ByVal Content As String, Optional ByVal Handle As Integer = -1) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.File_WriteLine, FB_Interfaces.Lannetec.IVOK.File_WriteLine
        End Function
        ''' <summary>
        ''' Every argument is optional here, so File_ReadLine() is a valid call with Handle at -1.
        ''' </summary>
        Public Function File_ReadLine(Optional ByVal Handle As Integer = -1) As String Implements ScriptingInterfaces.Lannetec.IVOK.File_ReadLine, FB_Interfaces.Lannetec.IVOK.File_ReadLine
        End Function
        ''' <summary>
        ''' Returns an Integer, whose largest value is 2,147,483,647, so that is the largest length
        ''' the return type can express.
        ''' </summary>
        Public Function FileLength(ByVal Filename As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.FileLength, FB_Interfaces.Lannetec.IVOK.FileLength
        End Function
        ''' <summary>
        ''' Returns an Integer, where DeleteFile below returns nothing.
        ''' </summary>
        Public Function MoveFile(ByVal SourceFile As String, ByVal DestFile As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MoveFile, FB_Interfaces.Lannetec.IVOK.MoveFile
        End Function
        Public Function CopyFile(ByVal SourceDir As String, ByVal DestDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.CopyFile, FB_Interfaces.Lannetec.IVOK.CopyFile
        End Function
        ''' <summary>
        ''' A Sub with no return value, unlike DeleteFolder and the other file and folder members,
        ''' which return an Integer.
        ''' </summary>
        Public Sub DeleteFile(ByVal vaDateiname As String) Implements ScriptingInterfaces.Lannetec.IVOK.DeleteFile, FB_Interfaces.Lannetec.IVOK.DeleteFile
        End Sub
        ''' <summary>
        ''' Takes a single path and returns an Integer, like DeleteFolder.
        ''' </summary>
        Public Function CreateFolder(ByVal SourceDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.CreateFolder, FB_Interfaces.Lannetec.IVOK.CreateFolder
        End Function
        ''' <summary>
        ''' Same two-path signature as CopyFolder, so both take the source first and the destination
        ''' second.
        ''' </summary>
        Public Function MoveFolder(ByVal SourceDir As String, ByVal DestDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MoveFolder, FB_Interfaces.Lannetec.IVOK.MoveFolder
        End Function
        Public Function CopyFolder(ByVal SourceDir As String, ByVal DestDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.CopyFolder, FB_Interfaces.Lannetec.IVOK.CopyFolder
        End Function
        Public Function DeleteFolder(ByVal SourceDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DeleteFolder, FB_Interfaces.Lannetec.IVOK.DeleteFolder
        End Function

        ''' <summary>
        ''' CopyFolder_ is outside both interfaces and keeps its own optional defaults, which,
        ''' unlike those on the interface members, are not tied to any interface declaration.
        ''' </summary>
        Public Function CopyFolder_(ByVal sSrcPath As String, _
                                    ByVal sDestPath As String, _
           Optional ByVal bSubFolder As Boolean = True, _
           Optional ByVal bOverWrite As Boolean = True) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Takes a format string and returns a String; GetTimeFormat has the same shape.
        ''' </summary>
        Public Function GetDateFormat(ByVal sFormat As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetDateFormat, FB_Interfaces.Lannetec.IVOK.GetDateFormat
        End Function
        Public Function GetTimeFormat(ByVal sFormat As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetTimeFormat, FB_Interfaces.Lannetec.IVOK.GetTimeFormat
        End Function
        ''' <summary>
        ''' Takes one file path and returns an Integer.
        ''' </summary>
        Public Function PlaySound(ByVal InFile As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.PlaySound, FB_Interfaces.Lannetec.IVOK.PlaySound
        End Function
        ''' <summary>
        ''' Returns an Integer count, while SNMP_Get_Trap_Messages returns the messages as a String
        ''' array.
        ''' </summary>
        Public Function SNMP_Get_Trap_Count() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_Get_Trap_Count, FB_Interfaces.Lannetec.IVOK.SNMP_Get_Trap_Count
        End Function
        ''' <summary>
        ''' This clause names FB_Interfaces before ScriptingInterfaces. The order inside an
        ''' Implements list has no effect; both members are bound to this one body.
        ''' </summary>
        Public Function SNMP_Get_Trap_Messages(Optional ByVal index As Integer = -1, Optional ByVal Mode As Integer = 0) As String() Implements FB_Interfaces.Lannetec.IVOK.SNMP_Get_Trap_Messages, ScriptingInterfaces.Lannetec.IVOK.SNMP_Get_Trap_Messages
        End Function
        ''' <summary>
        ''' Destination, command and content all travel as strings and a String comes back, so any
        ''' parsing of numbers or addresses happens inside the implementation.
        ''' </summary>
        Public Function SNMP(ByVal Destination As String, ByVal Command As String, ByVal Content As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.SNMP, FB_Interfaces.Lannetec.IVOK.SNMP
        End Function
        ''' <summary>
        ''' The port travels as a string, so any conversion to a number happens on this side. "162"
        ''' is the standard SNMP trap port and "public" the usual default community string. Callers
        ''' that omit the last four arguments get these defaults from the interface declaration as
        ''' well.
        ''' </summary>
        Public Function SNMP_SendTrap(ByVal DestinationIP As String, ByVal OID As String, ByVal Content As String, _
                                     Optional ByVal DestinationPort As String = "162", Optional ByVal sCommunity As String = "public", _
                                     Optional ByVal sID As String = "3", Optional ByVal sSubID As String = "0") As String Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_SendTrap, FB_Interfaces.Lannetec.IVOK.SNMP_SendTrap
        End Function
        ''' <summary>
        ''' Unlike SNMP_SendTrap, nothing here is optional, so every caller must pass the port and
        ''' sID explicitly.
        ''' </summary>
        Public Function SNMP_SendInformation(ByVal DestinationIP As String, ByVal DestinationPort As String, ByVal sID As String, ByVal OID As String, ByVal Content As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_SendInformation, FB_Interfaces.Lannetec.IVOK.SNMP_SendInformation
        End Function
#End Region

    End Class

End Class
