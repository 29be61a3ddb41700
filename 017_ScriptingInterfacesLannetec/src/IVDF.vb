''' <summary>
''' Declares a data-access contract in which values are reached either by an Int32 group and PV
''' number pair or by a string name, and many accessors come in both forms. Typed scalar readers and
''' writers come first, then per-entry attribute accessors, then array accessors with Fifo and
''' Average helpers. Conversion helpers, OPC quality and timestamp getters, array file save, load
''' and copy, bit names and refresh calls follow. Many write members take an Optional Writemode
''' defaulting to 0. Any class implementing IVDF must supply every member listed here, so adding or
''' changing a signature breaks each implementer until it is updated.
''' </summary>
Public Interface IVDF

#Region "WRITE"

    'Writemode
    ' 0= SET => schreibt IMMER
    ' 1= SETDEFAULT => schreib nur, wenn wert = 0
    ' 2= SETONLYNONPERSISTENTDEFAULT => schreibt nur wenn 0 und nur wenn PV nicht persistent
    ' 3= NONPERSISTENT => schreibt nur wenn vdf_vz # NULL (wenn ein nichtflüchtiger Wert im VDF vorhanden, dann NICHT schreiben

    Overloads Sub PVCopy(ByVal VonGruppe As Int32, ByVal VonPV As Int32, ByVal NaGR As Int32, ByVal NaPV As Int32, ByVal Anzahl As Int32, Optional ByVal Writemode As Int32 = 0)

    ''' <summary>
    ''' The Write overloads differ only in Wert's type, so the compiler picks one from the
    ''' argument's static type: Write("A", 5) binds Int32, 5L binds Int64, 5.0F Single, 5.0 Double,
    ''' "5" String, and a Short variable widens to the Int32 form.
    ''' </summary>
    Overloads Sub Write(ByVal GlobalName As String, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub Write(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub Write(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub Write(ByVal GlobalName As String, ByVal Wert As Double, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub Write(ByVal GlobalName As String, ByVal Wert As Int64, Optional ByVal Writemode As Int32 = 0)


    'INT
    Overloads Sub WriteInt(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)
    ''' <summary>
    ''' Name-addressed twin of the Gruppe/PVNR WriteInt; Writemode's default of 0 comes from this
    ''' declaration and is compiled into each call that omits it, so a changed default takes effect
    ''' only when callers are recompiled.
    ''' </summary>
    Overloads Sub WriteInt(ByVal GlobalName As String, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)

    ''' <summary>
    ''' Integer is the same 32-bit type as Int32, so ReadInt and ReadDint have identical signatures;
    ''' any difference between them lies in the implementing class.
    ''' </summary>
    Overloads Function ReadInt(ByVal Gruppe As Int32, ByVal PVNR As Int32) As Integer
    Overloads Function ReadInt(ByVal GlobalName As String) As Integer

    'REAL
    Overloads Sub WriteReal(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As Single, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteReal(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Int32 = 0)

    ''' <summary>
    ''' Single result; WriteReal takes Single too, so passing a Double to it needs CSng under Option
    ''' Strict On and loses precision beyond Single.
    ''' </summary>
    Overloads Function ReadReal(ByVal Gruppe As Int32, ByVal PVNR As Int32) As Single
    Overloads Function ReadReal(ByVal GlobalName As String) As Single


    'DINT 
    Sub WriteDint(ByVal GlobalName As String, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)
    ''' <summary>
    ''' WriteDint is declared without Overloads while ReadDint uses it; VB requires the overloads of
    ''' one name to agree, so a new WriteDint must omit the keyword and a new ReadDint must include
    ''' it.
    ''' </summary>
    Sub WriteDint(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)

    Overloads Function ReadDint(ByVal Gruppe As Int32, ByVal PVNR As Int32) As Int32
    Overloads Function ReadDint(ByVal GlobalName As String) As Int32

    'ASCII
    Overloads Sub WriteASCII(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Int32 = 0, Optional ByVal WriteLength As Int32 = -1)
    ''' <summary>
    ''' Writemode precedes WriteLength, so setting only the length needs a named argument, e.g.
    ''' WriteASCII(1, 2, s, WriteLength:=8), which keeps Writemode at 0.
    ''' </summary>
    Overloads Sub WriteASCII(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As String, Optional ByVal Writemode As Int32 = 0, Optional ByVal WriteLength As Int32 = -1)

    ''' <summary>
    ''' Count is required here but Optional on the name form, so ReadASCII(1, 2) cannot bind to this
    ''' overload; under Option Strict Off it can bind to ReadASCII(String, Count) with 1 converted
    ''' to text.
    ''' </summary>
    Overloads Function ReadASCII(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Count As Int32) As String
    ''' <summary>
    ''' Same parameter list as the Gruppe/PVNR ReadASCII and no name-addressed form; the two reads
    ''' differ only inside the implementation.
    ''' </summary>
    Overloads Function ReadASCIIRAW(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Count As Int32) As String
    Overloads Function ReadASCII(ByVal GlobalName As String, Optional ByVal Count As Int32 = -1) As String

    'BIT
    Overloads Sub WriteBitB(ByVal GlobalName As String, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)
    ''' <summary>
    ''' With a name, the argument count picks the form: WriteBitB("A", 3, 1) binds the name-only
    ''' overload with Wert 3 and Writemode 1, because this form needs Offset, BitCount and Wert
    ''' before Writemode.
    ''' </summary>
    Overloads Sub WriteBitB(ByVal GlobalName As String, ByVal Offset As Int32, ByVal BitCount As Int32, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)
    ''' <summary>
    ''' The Gruppe/PVNR form takes Offset and BitCount; there is no group overload that writes the
    ''' whole value the way WriteBitB(name, Wert) does.
    ''' </summary>
    Overloads Sub WriteBitB(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Offset As Int32, ByVal BitCount As Int32, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)

    Overloads Function ReadBitB(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Offset As Int32, ByVal BitCount As Int32) As Int32
    Overloads Function ReadBitB(ByVal GlobalName As String, ByVal Offset As Int32, ByVal BitCount As Int32) As Int32
    ''' <summary>
    ''' Counterpart of WriteBitB(name, Wert): no Offset or BitCount, and no Gruppe/PVNR overload
    ''' without them exists.
    ''' </summary>
    Overloads Function ReadBitB(ByVal GlobalName As String) As Int32

    ''' <summary>
    ''' ReadIntB and WriteIntB take Gruppe and Offset with no PVNR; WriteIntB receives Anzahl apart
    ''' from MyArray, so the caller keeps the count and the array length consistent.
    ''' </summary>
    Function ReadIntB(ByVal Gruppe As Int32, ByVal Offset As Int32, ByVal Anzahl As Int32) As Int32()
    Sub WriteIntB(ByVal Gruppe As Int32, ByVal Offset As Int32, ByVal Anzahl As Int32, ByVal MyArray() As Int32, Optional ByVal Writemode As Int32 = 0)

    'BIN
    Sub WriteBin(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Int32 = 0)
    Function ReadBin(ByVal GlobalName As String) As String
    Sub WriteBin(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As String, Optional ByVal Writemode As Int32 = 0)
    Function ReadBin(ByVal Gruppe As Int32, ByVal PVNR As Int32) As String

    'SIE_REAL 
    'SiReal
    Sub WriteSiT(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As Single, Optional ByVal Writemode As Int32 = 0)
    Sub WriteSiT(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Int32 = 0)

    ''' <summary>
    ''' ReadSiT and WriteSiT use Single just like ReadReal and WriteReal; the signatures match, so
    ''' any difference lies in the implementing class.
    ''' </summary>
    Overloads Function ReadSiT(ByVal Gruppe As Int32, ByVal PVNR As Int32) As Single
    Overloads Function ReadSiT(ByVal GlobalName As String) As Single

    'DOUBLE
    Sub WriteDouble(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As Double, Optional ByVal Writemode As Int32 = 0)
    Sub WriteDouble(ByVal GlobalName As String, ByVal Wert As Double, Optional ByVal Writemode As Int32 = 0)

    Overloads Function ReadDouble(ByVal Gruppe As Int32, ByVal PVNR As Int32) As Double
    Overloads Function ReadDouble(ByVal GlobalName As String) As Double

    'QUAD   64-Bit-Zahlen
    Sub WriteQuad(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As Int64, Optional ByVal Writemode As Int32 = 0)
    ''' <summary>
    ''' WriteQuad takes Int64, so an Int32 argument widens with its sign kept, e.g. -1 stays -1.
    ''' </summary>
    Sub WriteQuad(ByVal GlobalName As String, ByVal Wert As Int64, Optional ByVal Writemode As Int32 = 0)

    Overloads Function ReadQuad(ByVal Gruppe As Int32, ByVal PVNR As Int32) As Int64
    Overloads Function ReadQuad(ByVal GlobalName As String) As Int64

    'WORD
    Sub WriteWord(ByVal Gruppe As Int32, ByVal PVNR As Int32, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)
    ''' <summary>
    ''' WriteWord and ReadWord use Int32 on both sides, so the interface places no 16-bit range on
    ''' Wert; any limit is up to the implementation.
    ''' </summary>
    Sub WriteWord(ByVal GlobalName As String, ByVal Wert As Int32, Optional ByVal Writemode As Int32 = 0)

    Function ReadWord(ByVal Gruppe As Int32, ByVal PVNR As Int32) As Int32
    Function ReadWord(ByVal GlobalName As String) As Int32

    'Load, Save, Backup
    Sub WriteGlobName(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaGlName As String, Optional ByVal Writemode As Int32 = 0)
    Function ReadGlobName(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As String
    ''' <summary>
    ''' SaveVDF has neither parameters nor a status result, unlike the buffer save and load calls
    ''' below that report through ByRef status.
    ''' </summary>
    Sub SaveVDF()
    ''' <summary>
    ''' status is ByRef: pass an Int32 variable to see it, because VB copies a literal or expression
    ''' argument into a temporary whose assigned value is discarded.
    ''' </summary>
    Sub SaveExBuf(ByVal Bufnr As Int32, ByVal Pfad As String, ByRef status As Int32)
    Sub LoadExBuf(ByVal Bufnr As Int32, ByVal Pfad As String, ByRef status As Int32)
    Sub SaveBuf(ByVal Pfad As String, ByRef status As Int32)
    Sub LoadBuf(ByVal Pfad As String, ByRef status As Int32)

#End Region

#Region "ATTRIBUTE"
    ''' <summary>
    ''' Attribute setters take no Writemode, unlike the value writers, and each Write here has a
    ''' same-named Read below with the same vaGruppe/vaPVNR addressing.
    ''' </summary>
    Sub WriteStatNr(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaStatNr As Int32)
    Sub WriteDatBer(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaDatBer As Int32)
    Sub WriteWoOffs(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaWoOffs As Int32)
    Sub WriteWoAnz(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaWoAnz As Int32)
    Sub WriteModus(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaModus As Int32)
    Sub WriteInterv(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaInterv As Int32)
    Sub WriteVkkNR(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaVkkNR As Int32)
    Sub WriteVartyp(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal vaVkkNR As Int32)
    ''' <summary>
    ''' Attribute readers exist only for vaGruppe/vaPVNR addressing; a caller holding a name has no
    ''' overload here.
    ''' </summary>
    Function ReadStatNr(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As Int32
    Function ReadDatBer(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As Int32
    Function ReadWoOffs(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As Int32
    Function ReadWoAnz(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As Int32
    Function ReadModus(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As Int32
    Function ReadInterv(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As Int32
    Function ReadVkkNR(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As Int32
    Function ReadVartyp(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32) As Int32
#End Region

    ''' <summary>
    ''' DosRezPfad and DosRezName arrive separately and the target is a group only, with no PV
    ''' number; RStatus is ByRef like status above.
    ''' </summary>
    Sub LoadDosRez(ByVal DosRezPfad As String, ByVal DosRezName As String, ByVal ZielVdfGruppe As Int32, ByRef RStatus As Int32)

#Region "ARRAY"

    ''' <summary>
    ''' Offset defaults to 0 and Anzahl to -1, both compiled in at the call site: ReadArray(2, 5, 3)
    ''' passes Offset 3 and Anzahl -1, while ReadArray(2, 5) passes 0 and -1.
    ''' </summary>
    Overloads Function ReadArray(ByVal Gr As Int32, ByVal PV As Int32, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Int32()
    ''' <summary>
    ''' ReadArray("A", 3) binds here with Offset 3, not the Gr/PV form, because a String first
    ''' argument matches this overload exactly.
    ''' </summary>
    Overloads Function ReadArray(ByVal ArrayName As String, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Int32()

    Overloads Function ReadArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Int32
    Overloads Function ReadArrayItem(ByVal ArrayName As String, ByVal Offset As Int32) As Int32

    ''' <summary>
    ''' WriteArray and WriteArrayItem take no Writemode, while the DINT, Real, Double, Quad and
    ''' String array writers do.
    ''' </summary>
    Overloads Sub WriteArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Values() As Int32, Optional ByVal Offset As Int32 = 0)
    Overloads Sub WriteArray(ByVal ArrayName As String, ByVal Values() As Int32, Optional ByVal Offset As Int32 = 0)

    Overloads Sub WriteArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Int32)
    Overloads Sub WriteArrayItem(ByVal ArrayName As String, ByVal Offset As Int32, ByVal Value As Int32)

    ''' <summary>
    ''' Fifo members take a direction defaulting to 0 and no Writemode; FifoArray(1, 2, v) therefore
    ''' passes direction 0.
    ''' </summary>
    Overloads Sub FifoArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Value As Int32, Optional ByVal direction As Int32 = 0)
    Overloads Sub FifoArray(ByVal ArrayName As String, ByVal Value As Int32, Optional ByVal direction As Int32 = 0)

    ''' <summary>
    ''' AverageArray returns Int32, so the result is integral; AverageRealArray and
    ''' AverageDoubleArray return Single and Double, and Quad and String arrays have no Average
    ''' member.
    ''' </summary>
    Overloads Function AverageArray(ByVal Gr As Int32, ByVal PV As Int32) As Int32
    Overloads Function AverageArray(ByVal ArrayName As String) As Int32

    'DINT Arrays

    Overloads Function ReadDINTArray(ByVal Gr As Int32, ByVal PV As Int32, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Int32()
    ''' <summary>
    ''' Same shape and Int32() result as ReadArray; the two names differ only in what the
    ''' implementation does.
    ''' </summary>
    Overloads Function ReadDINTArray(ByVal ArrayName As String, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Int32()

    Overloads Function ReadDINTArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Int32
    Overloads Function ReadDINTArrayItem(ByVal ArrayName As String, ByVal Offset As Int32) As Int32

    ''' <summary>
    ''' Writemode follows Offset, so a positional Writemode needs Offset too: WriteDINTArray(1, 2,
    ''' vals, 0, 1) passes Offset 0 and Writemode 1.
    ''' </summary>
    Overloads Sub WriteDINTArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Values() As Int32, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteDINTArray(ByVal ArrayName As String, ByVal Values() As Int32, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)

    ''' <summary>
    ''' These item writers take Writemode, unlike WriteArrayItem and the WriteArrayItemDint group in
    ''' the CONVERT region.
    ''' </summary>
    Overloads Sub WriteDINTArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Int32, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteDINTArrayItem(ByVal ArrayName As String, ByVal Offset As Int32, ByVal Value As Int32, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub FifoDINTArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Value As Int32, Optional ByVal direction As Int32 = 0)
    Overloads Sub FifoDINTArray(ByVal ArrayName As String, ByVal Value As Int32, Optional ByVal direction As Int32 = 0)

    Overloads Function AverageDINTArray(ByVal Gr As Int32, ByVal PV As Int32) As Int32
    Overloads Function AverageDINTArray(ByVal ArrayName As String) As Int32

    'REAL Arrays

    Overloads Function ReadRealArray(ByVal Gr As Int32, ByVal PV As Int32, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Single()
    Overloads Function ReadRealArray(ByVal ArrayName As String, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Single()

    Overloads Function ReadRealArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Single
    Overloads Function ReadRealArrayItem(ByVal ArrayName As String, ByVal Offset As Int32) As Single

    ''' <summary>
    ''' Values must be a Single(); a Double() or Int32() array does not convert to Single(), since
    ''' VB has no conversion between arrays of different value types, so copy element by element
    ''' first.
    ''' </summary>
    Overloads Sub WriteRealArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Values() As Single, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteRealArray(ByVal ArrayName As String, ByVal Values() As Single, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub WriteRealArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Single, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteRealArrayItem(ByVal ArrayName As String, ByVal Offset As Int32, ByVal Value As Single, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub FifoRealArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Value As Single, Optional ByVal direction As Int32 = 0)
    Overloads Sub FifoRealArray(ByVal ArrayName As String, ByVal Value As Single, Optional ByVal direction As Int32 = 0)

    Overloads Function AverageRealArray(ByVal Gr As Int32, ByVal PV As Int32) As Single
    Overloads Function AverageRealArray(ByVal ArrayName As String) As Single


    'Double Arrays
    Overloads Function ReadDoubleArray(ByVal Gr As Int32, ByVal PV As Int32, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Double()
    Overloads Function ReadDoubleArray(ByVal ArrayName As String, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Double()

    Overloads Function ReadDoubleArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Double
    Overloads Function ReadDoubleArrayItem(ByVal ArrayName As String, ByVal Offset As Int32) As Double

    Overloads Sub WriteDoubleArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Values() As Double, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteDoubleArray(ByVal ArrayName As String, ByVal Values() As Double, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub WriteDoubleArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Double, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteDoubleArrayItem(ByVal ArrayName As String, ByVal Offset As Int32, ByVal Value As Double, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub FifoDoubleArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Value As Double, Optional ByVal direction As Int32 = 0)
    Overloads Sub FifoDoubleArray(ByVal ArrayName As String, ByVal Value As Double, Optional ByVal direction As Int32 = 0)

    Overloads Function AverageDoubleArray(ByVal Gr As Int32, ByVal PV As Int32) As Double
    Overloads Function AverageDoubleArray(ByVal ArrayName As String) As Double

    'Quad Arrays
    Overloads Function ReadQuadArray(ByVal Gr As Int32, ByVal PV As Int32, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Int64()
    Overloads Function ReadQuadArray(ByVal ArrayName As String, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As Int64()

    Overloads Function ReadQuadArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Int64
    Overloads Function ReadQuadArrayItem(ByVal ArrayName As String, ByVal Offset As Int32) As Int64

    ''' <summary>
    ''' Int64() is required; an Int32() array cannot be passed directly, even though single Int32
    ''' values widen to Int64.
    ''' </summary>
    Overloads Sub WriteQuadArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Values() As Int64, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteQuadArray(ByVal ArrayName As String, ByVal Values() As Int64, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub WriteQuadArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Int64, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteQuadArrayItem(ByVal ArrayName As String, ByVal Offset As Int32, ByVal Value As Int64, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub FifoQuadArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Value As Int64, Optional ByVal direction As Int32 = 0)
    Overloads Sub FifoQuadArray(ByVal ArrayName As String, ByVal Value As Int64, Optional ByVal direction As Int32 = 0)

    'String Arrays
    Overloads Function ReadStringArray(ByVal Gr As Int32, ByVal PV As Int32, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As String()
    ''' <summary>
    ''' String arrays have read, write, item and Fifo members but no NewArray variant, unlike Dint,
    ''' Real, Quad and Double.
    ''' </summary>
    Overloads Function ReadStringArray(ByVal ArrayName As String, Optional ByVal Offset As Int32 = 0, Optional ByVal Anzahl As Int32 = -1) As String()

    Overloads Function ReadStringArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As String
    Overloads Function ReadStringArrayItem(ByVal ArrayName As String, ByVal Offset As Int32) As String

    Overloads Sub WriteStringArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Values() As String, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteStringArray(ByVal ArrayName As String, ByVal Values() As String, Optional ByVal Offset As Int32 = 0, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub WriteStringArrayItem(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As String, Optional ByVal Writemode As Int32 = 0)
    Overloads Sub WriteStringArrayItem(ByVal ArrayName As String, ByVal Offset As Int32, ByVal Value As String, Optional ByVal Writemode As Int32 = 0)

    Overloads Sub FifoStringArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Value As String, Optional ByVal direction As Int32 = 0)
    Overloads Sub FifoStringArray(ByVal ArrayName As String, ByVal Value As String, Optional ByVal direction As Int32 = 0)

#End Region

#Region "CONVERT"
    Function Swap32(ByVal Value As Int32) As Int32
    ''' <summary>
    ''' Swap16 takes Int32 but returns Short, so results lie in -32768..32767, and a negative Short
    ''' keeps its sign when assigned back to an Int32.
    ''' </summary>
    Function Swap16(ByVal Value As Int32) As Short
    Function BCD2INT(ByVal iZahl As Int32) As Int32
    Function Int2BCD(ByVal iZahl As Int32) As Int32
    ''' <summary>
    ''' Hex2Int has no status or error parameter, so an unparsable sZahl can surface only through
    ''' the returned Int32 or an exception.
    ''' </summary>
    Function Hex2Int(ByVal sZahl As String) As Int32

    'DINT
    Function Int2Dint(ByVal iZahl1 As Int32, ByVal iZahl2 As Int32) As Int32
    ''' <summary>
    ''' Every parameter is ByRef, iZahl0 included, so all three must be variables; the signature
    ''' does not mark which are read and which are assigned.
    ''' </summary>
    Sub Dint2Int(ByRef iZahl0 As Int32, ByRef iZahl1 As Int32, ByRef iZahl2 As Int32)
    Function GetDintLow(ByVal iZahl1 As Int32) As Int32
    Function GetDintHigh(ByVal iZahl1 As Int32) As Int32

    'REAL
    Function Int2Real(ByVal iZahl1 As Int32, ByVal iZahl2 As Int32) As Single
    ''' <summary>
    ''' Like Dint2Int, all three are ByRef, here with iZahl0 a Single; Int2Real takes two Int32
    ''' values and returns Single.
    ''' </summary>
    Sub Real2Int(ByRef iZahl0 As Single, ByRef iZahl1 As Int32, ByRef iZahl2 As Int32)
    Function GetRealLow(ByVal iZahl1 As Single) As Int32
    Function GetRealHigh(ByVal iZahl1 As Single) As Int32

    'ONLY ARRAY
    Function ReadArrayItemDint(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Int32
    Function ReadArrayItemReal(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Single
    ''' <summary>
    ''' AsciiLength is required for reading but Optional, with default 0, in WriteArrayItemASCII.
    ''' </summary>
    Function ReadArrayItemASCII(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal AsciiLength As Int32) As String
    Function ReadArrayItemQuad(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Int64
    Function ReadArrayItemDouble(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32) As Double

    Sub WriteArrayItemDint(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Int32)
    Sub WriteArrayItemReal(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Single)
    Sub WriteArrayItemASCII(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As String, Optional ByVal AsciiLength As Int32 = 0)
    Sub WriteArrayItemQuad(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Int64)
    Sub WriteArrayItemDouble(ByVal Gr As Int32, ByVal PV As Int32, ByVal Offset As Int32, ByVal Value As Double)

    ''' <summary>
    ''' NewArray takes Gr/PV or a name plus Count, with no element-type parameter; the typed
    ''' NewArray variants below follow the same shape.
    ''' </summary>
    Overloads Sub NewArray(ByVal Gr As Int32, ByVal PV As Int32, ByVal Count As Int32)
    Overloads Sub NewArray(ByVal ArrayName As String, ByVal Count As Int32)
    'DINT
    Overloads Sub NewArrayDint(ByVal Gr As Int32, ByVal PV As Int32, ByVal Count As Int32)
    Overloads Sub NewArrayDint(ByVal ArrayName As String, ByVal Count As Int32)
    'Real
    Overloads Sub NewArrayReal(ByVal Gr As Int32, ByVal PV As Int32, ByVal Count As Int32)
    Overloads Sub NewArrayReal(ByVal ArrayName As String, ByVal Count As Int32)
    'Quad
    Overloads Sub NewArrayQuad(ByVal Gr As Int32, ByVal PV As Int32, ByVal Count As Int32)
    Overloads Sub NewArrayQuad(ByVal ArrayName As String, ByVal Count As Int32)
    'Double
    Overloads Sub NewArrayDouble(ByVal Gr As Int32, ByVal PV As Int32, ByVal Count As Int32)
    Overloads Sub NewArrayDouble(ByVal ArrayName As String, ByVal Count As Int32)

#End Region


#Region "OPC"

    Function Get_OPC_QUALITY(ByVal GR As Int32, ByVal PV As Int32) As Int32
    ''' <summary>
    ''' Get_OPC_TimeStamp returns Int64 and Get_OPC_QUALITY returns Int32; neither has a setter
    ''' here.
    ''' </summary>
    Function Get_OPC_TimeStamp(ByVal GR As Int32, ByVal PV As Int32) As Int64

    ''' <summary>
    ''' The last-change date comes in two representations, Int64 and String, each with a Get and a
    ''' Set; nothing in the interface ties one to the other.
    ''' </summary>
    Function GetLastChangeDate(ByVal GR As Int32, ByVal PV As Int32) As Int64
    Sub SetLastChangeDate(ByVal GR As Int32, ByVal PV As Int32, ByVal Value As Int64)

    Function GetLastChangeDateString(ByVal GR As Int32, ByVal PV As Int32) As String
    Sub SetLastChangeDateString(ByVal GR As Int32, ByVal PV As Int32, ByVal Value As String)

#End Region

#Region "OPC BINARY"

    ''' <summary>
    ''' Overwrite is an Int32 defaulting to 0, not a Boolean, and the outcome comes back as the
    ''' Int32 result rather than through a ByRef status.
    ''' </summary>
    Function Array_Save(ByVal GR As Int32, ByVal PV As Int32, ByVal Filename As String, Optional ByVal Overwrite As Int32 = 0) As Int32
    Function Array_Load(ByVal GR As Int32, ByVal PV As Int32, ByVal Filename As String) As Int32
    Function Array_Length(ByVal GR As Int32, ByVal PV As Int32) As Int32
    ''' <summary>
    ''' All three trailing parameters default to 0; to set only Anzahl, use a named argument, e.g.
    ''' Array_Copy(1, 2, 3, 4, Anzahl:=10).
    ''' </summary>
    Sub Array_Copy(ByVal GR_Source As Int32, ByVal PV_Source As Int32, ByVal GR_Destination As Int32, ByVal PV_Destination As Int32, Optional ByVal Offset_Source As Int32 = 0, Optional ByVal Offset_Destination As Int32 = 0, Optional ByVal Anzahl As Int32 = 0)

#End Region

#Region "Manuelle Adressierung"

    ''' <summary>
    ''' ReadBitName and WriteBitName add a BitOffset to vaGruppe/vaPVNR, carry the value as String
    ''' and take no Writemode.
    ''' </summary>
    Function ReadBitName(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal BitOffset As Int32) As String
    Sub WriteBitName(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32, ByVal BitOffset As Int32, ByVal Value As String)

#End Region

#Region "Refresh"
    ''' <summary>
    ''' PV defaults to -1, so Refresh(3) passes group 3 with PV -1; Refresh returns a Boolean while
    ''' ReLoad returns nothing, and ReLoad() passes -1 for both.
    ''' </summary>
    Function Refresh(ByVal Gr As Int32, Optional ByVal PV As Int32 = -1) As Boolean
    Sub ReLoad(Optional ByVal vaGruppe As Int32 = -1, Optional ByVal vaPVNR As Int32 = -1)
#End Region

End Interface
