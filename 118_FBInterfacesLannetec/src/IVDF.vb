''' <summary>
''' Declares the reads and writes a function block performs on variables held by the implementing
''' object, which blocks receive through IFB.VDF. Many operations are declared twice. One form
''' addresses a variable by two Integers, a group and a PV number, and the other by a String name.
''' Read and write pairs exist for Integer, Single, DINT, ASCII text, bits, binary strings, Double,
''' Quad and Word values. Array variants, structural fields of a variable, file save and load, and
''' conversion helpers follow. File operations report status through ByRef Integer arguments, not
''' return values.
''' </summary>
Public Interface IVDF

#Region "PvCopy"
    ''' <summary>
    ''' Optional defaults declared on an interface are compiled into each caller's call site. If a
    ''' default of 0 here is changed, only recompiled callers pick up the new value.
    ''' </summary>
    Sub PVCopy(ByVal VonGruppe As Integer, ByVal VonPV As Integer, ByVal NaGR As Integer, ByVal NaPV As Integer, ByVal Anzahl As Integer, Optional ByVal Writemode As Integer = 0)
#End Region

#Region "WriteVdf - Variablentyp-Unabhängiges Scheiben in den VDF"
    ''' <summary>
    ''' These overloads differ only in the value type, so VB picks one at compile time from the
    ''' argument's static type. Write(n, 5) binds to Integer, 5L to Long, 5.0 to Double and 5.0F to
    ''' Single, and a Short or Byte widens to the Integer overload. Changing a variable's declared
    ''' type changes which overload runs.
    ''' </summary>
    Sub Write(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Sub Write(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0)
    Sub Write(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0)
    Sub Write(ByVal GlobalName As String, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0)
    Sub Write(ByVal GlobalName As String, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0)
#End Region

#Region "WriteVDF, Variablentyp Integer"
    ''' <summary>
    ''' The first argument's type separates the overloads: WriteInt(3, 7, 100) targets group 3, PV 7
    ''' with 100, while WriteInt("name", 7) targets a name with 7. A numeric String in the first
    ''' position still selects the name overload.
    ''' </summary>
    Sub WriteInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Sub WriteInt(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Function ReadInt(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer
    Function ReadInt(ByVal GlobalName As String) As Integer
#End Region

#Region "WriteVDF, Variablentyp Single"
    Sub WriteReal(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0)
    Sub WriteReal(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0)
    Function ReadReal(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Single
    Function ReadReal(ByVal GlobalName As String) As Single
#End Region

#Region "WriteVDF, WriteDint, Variablentyp Dint"
    ''' <summary>
    ''' Uses the same Integer value type as WriteInt, so only the member name separates DINT access
    ''' from Integer access.
    ''' </summary>
    Sub WriteDint(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Sub WriteDint(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Function ReadDint(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer
    Function ReadDint(ByVal GlobalName As String) As Integer
#End Region

#Region "WriteASCII"
    ''' <summary>
    ''' WriteLength defaults to -1, so -1 is what an implementation receives when the caller gives
    ''' no length.
    ''' </summary>
    Sub WriteASCII(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0, Optional ByVal WriteLength As Integer = -1)
    Sub WriteASCII(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As String, Optional ByVal Writemode As Integer = 0, Optional ByVal WriteLength As Integer = -1)
    ''' <summary>
    ''' Count is required here but optional, defaulting to -1, in the name overload below.
    ''' </summary>
    Function ReadASCII(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Count As Integer) As String
    ''' <summary>
    ''' Declared only in the group/PV form, with no name overload.
    ''' </summary>
    Function ReadASCIIRAW(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Count As Integer) As String
    Function ReadASCII(ByVal GlobalName As String, Optional ByVal Count As Integer = -1) As String
#End Region

#Region "variablentypen - byte & bit"
    ''' <summary>
    ''' Integer arguments give the name overloads no type to tell them apart, only the argument
    ''' count. WriteBitB("n", 2, 3) binds here with Wert 2 and Writemode 3, while WriteBitB("n", 2,
    ''' 3, 5) binds to the next overload with Offset 2, BitCount 3 and Wert 5.
    ''' </summary>
    Sub WriteBitB(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Sub WriteBitB(ByVal GlobalName As String, ByVal Offset As Integer, ByVal BitCount As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Sub WriteBitB(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Offset As Integer, ByVal BitCount As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Function ReadBitB(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Offset As Integer, ByVal BitCount As Integer) As Integer
    Function ReadBitB(ByVal GlobalName As String, ByVal Offset As Integer, ByVal BitCount As Integer) As Integer
    Function ReadBitB(ByVal GlobalName As String) As Integer
    ''' <summary>
    ''' ReadIntB and WriteIntB take a group and an Offset but no PV number, unlike the other
    ''' group-addressed members.
    ''' </summary>
    Function ReadIntB(ByVal Gruppe As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) As Integer()
    Sub WriteIntB(ByVal Gruppe As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer, ByVal MyArray() As Integer, Optional ByVal Writemode As Integer = 0)
#End Region

#Region "Binärvariablen"
    ''' <summary>
    ''' Binary values travel as Strings in both directions, in both addressing forms.
    ''' </summary>
    Sub WriteBin(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0)
    Function ReadBin(ByVal GlobalName As String) As String

    Sub WriteBin(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As String, Optional ByVal Writemode As Integer = 0)
    Function ReadBin(ByVal Gruppe As Integer, ByVal PVNR As Integer) As String

    ''' <summary>
    ''' WriteSiT and ReadSiT carry Single values, the same type as WriteReal and ReadReal, so only
    ''' the member name separates them.
    ''' </summary>
    Sub WriteSiT(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0)
    Sub WriteSiT(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0)
    Function ReadSiT(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Single
    Function ReadSiT(ByVal GlobalName As String) As Single

#End Region

#Region "Double"
    Sub WriteDouble(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0)
    Sub WriteDouble(ByVal GlobalName As String, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0)
    Function ReadDouble(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Double
    Function ReadDouble(ByVal GlobalName As String) As Double
#End Region

#Region "Quad"
    Sub WriteQuad(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0)
    Sub WriteQuad(ByVal GlobalName As String, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0)
    Function ReadQuad(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Long
    Function ReadQuad(ByVal GlobalName As String) As Long
#End Region

#Region "WriteWord"
    Sub WriteWord(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Sub WriteWord(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0)
    Function ReadWord(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer
    Function ReadWord(ByVal GlobalName As String) As Integer
#End Region

#Region "Struktur des PV's verändern"
    ''' <summary>
    ''' Only group/PV addressing is declared here, and the String is the value written or read.
    ''' </summary>
    Sub WriteGlobName(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaGlName As String, Optional ByVal Writemode As Integer = 0)
    Function ReadGlobName(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As String
#End Region

#Region "VDF-Daten"
    Sub SaveVDF()
    ''' <summary>
    ''' Status is a ByRef Integer, so the caller must pass a variable to see it. A literal or
    ''' expression goes into a temporary that is thrown away. A property argument is copied back
    ''' only after the call returns.
    ''' </summary>
    Sub SaveExBuf(ByVal Bufnr As Integer, ByVal Pfad As String, ByRef status As Integer)
    Sub LoadExBuf(ByVal Bufnr As Integer, ByVal Pfad As String, ByRef status As Integer)
    Sub SaveBuf(ByVal Pfad As String, ByRef status As Integer)
    Sub LoadBuf(ByVal Pfad As String, ByRef status As Integer)
#End Region

#Region "VDF-Struktur"
    ''' <summary>
    ''' The structural writers take no Writemode, unlike the value writers above, and every value is
    ''' passed as an Integer.
    ''' </summary>
    Sub WriteStatNr(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaStatNr As Integer)
    Sub WriteDatBer(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaDatBer As Integer)
    Sub WriteWoOffs(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaWoOffs As Integer)
    Sub WriteWoAnz(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaWoAnz As Integer)
    Sub WriteModus(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaModus As Integer)
    Sub WriteInterv(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaInterv As Integer)
    Sub WriteVkkNR(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaVkkNR As Integer)
    Sub WriteVartyp(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaVkkNR As Integer)
    Function ReadStatNr(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer
    Function ReadDatBer(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer
    Function ReadWoOffs(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer
    Function ReadWoAnz(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer
    Function ReadModus(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer
    Function ReadInterv(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer
    Function ReadVkkNR(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer
    Function ReadVartyp(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer
#End Region

#Region "DosRez"
    ''' <summary>
    ''' Reports its outcome through ByRef RStatus, under the same variable rule as SaveExBuf.
    ''' </summary>
    Sub LoadDosRez(ByVal DosRezPfad As String, ByVal DosRezName As String, ByVal ZielVdfGruppe As Integer, ByRef RStatus As Integer)
#End Region

#Region "Darstellung von Arrays auf dem VDF"

#Region "ByGroupPV"
    ''' <summary>
    ''' Offset defaults to 0 and Anzahl to -1, so ReadArray(g, p) passes Offset 0 and Anzahl -1.
    ''' Every typed ReadXArray member below uses the same two defaults.
    ''' </summary>
    Function ReadArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer()
    Function ReadArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer
    ''' <summary>
    ''' The plain Integer array writers, in both forms, take no Writemode. The DINT, Real, Double,
    ''' Quad and String array writers do.
    ''' </summary>
    Sub WriteArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Integer, Optional ByVal Offset As Integer = 0)
    Sub WriteArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Integer)
    ''' <summary>
    ''' FifoArray(1, 2, 3) binds here with Gr 1, PV 2 and Value 3. FifoArray("a", 2, 3) binds to the
    ''' name overload with Value 2 and direction 3, so the same trailing numbers mean different
    ''' things.
    ''' </summary>
    Sub FifoArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Value As Integer, Optional ByVal direction As Integer = 0)
    ''' <summary>
    ''' The average of an Integer array comes back as an Integer, while the Real and Double variants
    ''' return Single and Double. No Average member is declared for Quad or String arrays.
    ''' </summary>
    Function AverageArray(ByVal Gr As Integer, ByVal PV As Integer) As Integer
#End Region

#Region "by name"
    Function ReadArray(ByVal ArrayName As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer()
    Function ReadArrayItem(ByVal ArrayName As String, ByVal Offset As Integer) As Integer
    Sub WriteArray(ByVal ArrayName As String, ByVal Values() As Integer, Optional ByVal Offset As Integer = 0)
    Sub WriteArrayItem(ByVal ArrayName As String, ByVal Offset As Integer, ByVal Value As Integer)
    Sub FifoArray(ByVal ArrayName As String, ByVal Value As Integer, Optional ByVal direction As Integer = 0)
    Function AverageArray(ByVal ArrayName As String) As Integer
#End Region

#Region "Dint ByGroupPV"
    ''' <summary>
    ''' DINT arrays use Integer elements just like the plain arrays. Only the member names and the
    ''' optional Writemode differ.
    ''' </summary>
    Function ReadDINTArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer()
    Function ReadDINTArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer
    Sub WriteDINTArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteDINTArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Integer, Optional ByVal Writemode As Integer = 0)
    Sub FifoDINTArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Value As Integer, Optional ByVal direction As Integer = 0)
    Function AverageDINTArray(ByVal Gr As Integer, ByVal PV As Integer) As Integer
#End Region

#Region "Dint by Name"
    Function ReadDINTArray(ByVal ArrayName As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer()
    Function ReadDINTArrayItem(ByVal ArrayName As String, ByVal Offset As Integer) As Integer
    Sub WriteDINTArray(ByVal ArrayName As String, ByVal Values() As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteDINTArrayItem(ByVal ArrayName As String, ByVal Offset As Integer, ByVal Value As Integer, Optional ByVal Writemode As Integer = 0)
    Sub FifoDINTArray(ByVal ArrayName As String, ByVal Value As Integer, Optional ByVal direction As Integer = 0)
    Function AverageDINTArray(ByVal ArrayName As String) As Integer
#End Region

#Region "Real by gr pv"
    ''' <summary>
    ''' Real arrays use Single throughout: elements, single items, the FIFO value and the average.
    ''' </summary>
    Function ReadRealArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Single()
    Function ReadRealArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Single
    Sub WriteRealArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Single, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteRealArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Single, Optional ByVal Writemode As Integer = 0)
    Sub FifoRealArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Value As Single, Optional ByVal direction As Integer = 0)
    Function AverageRealArray(ByVal Gr As Integer, ByVal PV As Integer) As Single
#End Region

#Region "Real by Name"
    Function ReadRealArray(ByVal ArrayName As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Single()
    Function ReadRealArrayItem(ByVal ArrayName As String, ByVal Offset As Integer) As Single
    Sub WriteRealArray(ByVal ArrayName As String, ByVal Values() As Single, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteRealArrayItem(ByVal ArrayName As String, ByVal Offset As Integer, ByVal Value As Single, Optional ByVal Writemode As Integer = 0)
    Sub FifoRealArray(ByVal ArrayName As String, ByVal Value As Single, Optional ByVal direction As Integer = 0)
    Function AverageRealArray(ByVal ArrayName As String) As Single
#End Region

#Region "double by gr pv"
    Function ReadDoubleArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Double()
    Function ReadDoubleArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Double
    Sub WriteDoubleArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Double, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteDoubleArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Double, Optional ByVal Writemode As Integer = 0)
    Sub FifoDoubleArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Value As Double, Optional ByVal direction As Integer = 0)
    Function AverageDoubleArray(ByVal Gr As Integer, ByVal PV As Integer) As Double
#End Region

#Region "double by name"
    Function ReadDoubleArray(ByVal ArrayName As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Double()
    Function ReadDoubleArrayItem(ByVal ArrayName As String, ByVal Offset As Integer) As Double
    Sub WriteDoubleArray(ByVal ArrayName As String, ByVal Values() As Double, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteDoubleArrayItem(ByVal ArrayName As String, ByVal Offset As Integer, ByVal Value As Double, Optional ByVal Writemode As Integer = 0)
    Sub FifoDoubleArray(ByVal ArrayName As String, ByVal Value As Double, Optional ByVal direction As Integer = 0)
    Function AverageDoubleArray(ByVal ArrayName As String) As Double
#End Region

#Region "Quad by gr pv"
    Function ReadQuadArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Long()
    Function ReadQuadArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Long
    Sub WriteQuadArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Long, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteQuadArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Long, Optional ByVal Writemode As Integer = 0)
    Sub FifoQuadArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Value As Long, Optional ByVal direction As Integer = 0)
#End Region

#Region "quad by name"
    Function ReadQuadArray(ByVal ArrayName As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Long()
    Function ReadQuadArrayItem(ByVal ArrayName As String, ByVal Offset As Integer) As Long
    Sub WriteQuadArray(ByVal ArrayName As String, ByVal Values() As Long, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteQuadArrayItem(ByVal ArrayName As String, ByVal Offset As Integer, ByVal Value As Long, Optional ByVal Writemode As Integer = 0)
    Sub FifoQuadArray(ByVal ArrayName As String, ByVal Value As Long, Optional ByVal direction As Integer = 0)
#End Region

    ''' <summary>
    ''' The String array members follow the same pattern, with group/PV forms first and name forms
    ''' after.
    ''' </summary>
    Function ReadStringArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As String()
    Function ReadStringArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As String
    Sub WriteStringArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As String, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteStringArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As String, Optional ByVal Writemode As Integer = 0)
    Sub FifoStringArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Value As String, Optional ByVal direction As Integer = 0)

    Function ReadStringArray(ByVal ArrayName As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As String()
    Function ReadStringArrayItem(ByVal ArrayName As String, ByVal Offset As Integer) As String
    Sub WriteStringArray(ByVal ArrayName As String, ByVal Values() As String, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0)
    Sub WriteStringArrayItem(ByVal ArrayName As String, ByVal Offset As Integer, ByVal Value As String, Optional ByVal Writemode As Integer = 0)
    Sub FifoStringArray(ByVal ArrayName As String, ByVal Value As String, Optional ByVal direction As Integer = 0)

#End Region

#Region "Conversion Tools"
    ''' <summary>
    ''' Swap32 returns an Integer but Swap16 returns a Short, so assigning a Swap16 result to a
    ''' Short needs no conversion.
    ''' </summary>
    Function Swap32(ByVal Value As Integer) As Integer
    Function Swap16(ByVal Value As Integer) As Short
    ''' <summary>
    ''' In standard packed BCD each 4-bit nibble holds one decimal digit, so decimal 1234 has the
    ''' bit pattern &amp;H1234, which is 4660 as a plain Integer.
    ''' </summary>
    Function BCD2INT(ByVal iZahl As Integer) As Integer
    Function Int2BCD(ByVal iZahl As Integer) As Integer
    Function Hex2Int(ByVal sZahl As String) As Integer
#End Region

#Region "Other PV Properties"
    ''' <summary>
    ''' OPC quality and timestamp have getters only. The last-change date has getters and setters in
    ''' both Long and String form.
    ''' </summary>
    Function Get_OPC_QUALITY(ByVal GR As Integer, ByVal PV As Integer) As Integer
    Function Get_OPC_TimeStamp(ByVal GR As Integer, ByVal PV As Integer) As Long
    Function GetLastChangeDate(ByVal GR As Integer, ByVal PV As Integer) As Long
    Sub SetLastChangeDate(ByVal GR As Integer, ByVal PV As Integer, ByVal Value As Long)
    Function GetLastChangeDateString(ByVal GR As Integer, ByVal PV As Integer) As String
    Sub SetLastChangeDateString(ByVal GR As Integer, ByVal PV As Integer, ByVal Value As String)
#End Region

#Region "Functions to ReadSurrounding Data"
    ''' <summary>
    ''' Array_Save and Array_Load return an Integer result, and Overwrite defaults to 0.
    ''' </summary>
    Function Array_Save(ByVal GR As Integer, ByVal PV As Integer, ByVal Filename As String, Optional ByVal Overwrite As Integer = 0) As Integer
    Function Array_Load(ByVal GR As Integer, ByVal PV As Integer, ByVal Filename As String) As Integer
    Function Array_Length(ByVal GR As Integer, ByVal PV As Integer) As Integer
    ''' <summary>
    ''' Both offsets and Anzahl default to 0 here, unlike the -1 Anzahl default of the ReadArray
    ''' family. The same omission therefore passes a different value.
    ''' </summary>
    Sub Array_Copy(ByVal GR_Source As Integer, ByVal PV_Source As Integer, ByVal GR_Destination As Integer, ByVal PV_Destination As Integer, Optional ByVal Offset_Source As Integer = 0, Optional ByVal Offset_Destination As Integer = 0, Optional ByVal Anzahl As Integer = 0)
#End Region

#Region "Kompatibilitätsfunktionen"
    ''' <summary>
    ''' Int2Dint takes two Integers and returns one. Dint2Int takes all three arguments ByRef, so
    ''' the implementation can write back into any of them, iZahl0 included.
    ''' </summary>
    Function Int2Dint(ByVal iZahl1 As Integer, ByVal iZahl2 As Integer) As Integer
    Sub Dint2Int(ByRef iZahl0 As Integer, ByRef iZahl1 As Integer, ByRef iZahl2 As Integer)
    Function GetDintLow(ByVal iZahl1 As Integer) As Integer
    Function GetDintHigh(ByVal iZahl1 As Integer) As Integer
    Function Int2Real(ByVal iZahl1 As Integer, ByVal iZahl2 As Integer) As Single
    ''' <summary>
    ''' Real2Int has the same all-ByRef shape with a Single first argument. GetRealLow and
    ''' GetRealHigh return an Integer from a Single.
    ''' </summary>
    Sub Real2Int(ByRef iZahl0 As Single, ByRef iZahl1 As Integer, ByRef iZahl2 As Integer)
    Function GetRealLow(ByVal iZahl1 As Single) As Integer
    Function GetRealHigh(ByVal iZahl1 As Single) As Integer

#End Region

#Region "Backward Compatibility"
    ''' <summary>
    ''' These read and write members have the same shape as the typed ArrayItem members above. They
    ''' exist only in group/PV form, and the writers take no Writemode.
    ''' </summary>
    Function ReadArrayItemDint(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer
    Function ReadArrayItemReal(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Single
    ''' <summary>
    ''' AsciiLength is required for reading. WriteArrayItemASCII makes it optional with a default of
    ''' 0.
    ''' </summary>
    Function ReadArrayItemASCII(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal AsciiLength As Integer) As String
    Function ReadArrayItemQuad(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Long
    Function ReadArrayItemDouble(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Double

    Sub WriteArrayItemDint(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Integer)
    Sub WriteArrayItemReal(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Single)
    Sub WriteArrayItemASCII(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As String, Optional ByVal AsciiLength As Integer = 0)
    Sub WriteArrayItemQuad(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Long)
    Sub WriteArrayItemDouble(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Double)
#End Region

#Region "neues Array schreiben"
    ''' <summary>
    ''' NewArray comes in both addressing forms for Integer, Dint, Real, Quad and Double elements,
    ''' and there is no String version.
    ''' </summary>
    Sub NewArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Count As Integer)
    Sub NewArray(ByVal ArrayName As String, ByVal Count As Integer)

    Sub NewArrayDint(ByVal Gr As Integer, ByVal PV As Integer, ByVal Count As Integer)
    Sub NewArrayDint(ByVal ArrayName As String, ByVal Count As Integer)

    Sub NewArrayReal(ByVal Gr As Integer, ByVal PV As Integer, ByVal Count As Integer)
    Sub NewArrayReal(ByVal ArrayName As String, ByVal Count As Integer)

    Sub NewArrayQuad(ByVal Gr As Integer, ByVal PV As Integer, ByVal Count As Integer)
    Sub NewArrayQuad(ByVal ArrayName As String, ByVal Count As Integer)

    Sub NewArrayDouble(ByVal Gr As Integer, ByVal PV As Integer, ByVal Count As Integer)
    Sub NewArrayDouble(ByVal ArrayName As String, ByVal Count As Integer)
#End Region

#Region "Refresh"
    ''' <summary>
    ''' PV defaults to -1, so Refresh(g) passes -1 for PV. The Boolean is the only outcome reported.
    ''' </summary>
    Function Refresh(ByVal Gr As Integer, Optional ByVal PV As Integer = -1) As Boolean
#End Region

#Region "VBImports eingepflegt "
    ''' <summary>
    ''' Bit names are addressed by group, PV and BitOffset, with no name overload and no Writemode
    ''' on the writer.
    ''' </summary>
    Function ReadBitName(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal BitOffset As Integer) As String
    Sub WriteBitName(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal BitOffset As Integer, ByVal Value As String)

#End Region

#Region "Aus ART_Framework Werte auf VDF übernehmen"
    'Umbenannt -- War ReadAllData
    Sub ReLoad(Optional ByVal vaGruppe As Integer = -1, Optional ByVal vaPVNR As Integer = -1)
#End Region
End Interface
