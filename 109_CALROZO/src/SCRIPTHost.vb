' Declares VdfAccessor, nested in the partial SCRIPTHost, which serves both
' ScriptingInterfaces.Lannetec.IVDF and FB_Interfaces.Lannetec.IVDF through one set of methods, so
' a caller holding either interface reaches the same body. Values are addressed in two ways: by a
' global name string, or by a group number plus a PV number, and most typed reads and writes come
' as a pair of overloads for these. Every Sub body here is empty and every Function returns the
' default of its type: 0 or 0L for numbers, and Nothing for strings and arrays. So writes leave no
' state, reads never reflect earlier writes, and no call order is required. Every member carries
' NoInlining, so the JIT keeps each one as a real call instead of folding it into the caller.
Partial Public Class SCRIPTHost

    Partial Public Class VdfAccessor
        Implements ScriptingInterfaces.Lannetec.IVDF, FB_Interfaces.Lannetec.IVDF

#Region "Schreiben"
        ''' <summary>
        ''' VB picks among the five Write overloads by the static type of Wert, so Write("x", 5)
        ''' lands here and Write("x", 5L) goes to the Long overload; Writemode is 0 when omitted.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub Write(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.IVDF.Write
        End Sub
        ''' <summary>
        ''' A String argument such as Write("x", "5") binds here, because an exact type match beats
        ''' any numeric conversion.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub Write(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.IVDF.Write
        End Sub
        ''' <summary>
        ''' Reached only for Single-typed values such as 1.5F; a bare literal 1.5 is Double in VB
        ''' and goes to the next overload.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub Write(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.IVDF.Write
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub Write(ByVal GlobalName As String, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.IVDF.Write
        End Sub
        ''' <summary>
        ''' Chosen for Long-typed values such as 5L; the Integer literal 5 prefers the Integer
        ''' overload because it is an exact match.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub Write(ByVal GlobalName As String, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.IVDF.Write
        End Sub
        ''' <summary>
        ''' Takes a source pair (VonGruppe, VonPV), a target pair (NaGR, NaPV) and a count Anzahl,
        ''' but reads none of them, so a zero or negative Anzahl returns just like any other input.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub PVCopy(ByVal VonGruppe As Integer, ByVal VonPV As Integer, ByVal NaGR As Integer, ByVal NaPV As Integer, ByVal Anzahl As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.PVCopy, FB_Interfaces.Lannetec.IVDF.PVCopy
        End Sub


        ''' <summary>
        ''' Has the same parameter list as Write(String, Integer) but is a separate member bound to
        ''' the interfaces' WriteInt, so scripts calling either name end in an empty body.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteInt(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteInt, FB_Interfaces.Lannetec.IVDF.WriteInt
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteInt, FB_Interfaces.Lannetec.IVDF.WriteInt
        End Sub
        ''' <summary>
        ''' Has no Implements clause, so it is reachable only through a VdfAccessor reference, not
        ''' through either IVDF interface, and it takes no Writemode.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub TH_Vdf_WriteInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer)
        End Sub
        ''' <summary>
        ''' Same shape as TH_Vdf_WriteInt: three Integers, no Writemode and no interface binding.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub DG_Vdf_WriteInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer)
        End Sub
        ''' <summary>
        ''' Returns 0 for any name, including Nothing or an unknown name, so a caller cannot tell a
        ''' stored zero from an absent value.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadInt(ByVal GlobalName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadInt, FB_Interfaces.Lannetec.IVDF.ReadInt
            Return 0
        End Function
        ''' <summary>
        ''' Private and parameterless, so only code inside VdfAccessor can call it; calling it
        ''' changes no state.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Private Sub ResetState()
        End Sub

        ''' <summary>
        ''' Returns 0 for any Gruppe and PVNR, including negative numbers, because neither argument
        ''' is read.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadInt(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadInt, FB_Interfaces.Lannetec.IVDF.ReadInt
            Return 0
        End Function
        ''' <summary>
        ''' Private status read; every call yields 0, so callers inside the class never see a
        ''' nonzero status from it.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Private Function ReadStatus() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Takes a Single, unlike WriteDouble below; passing a Double here narrows it, which
        ''' compiles only with Option Strict Off, and otherwise needs CSng.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteReal(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteReal, FB_Interfaces.Lannetec.IVDF.WriteReal
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteReal(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteReal, FB_Interfaces.Lannetec.IVDF.WriteReal
        End Sub
        ''' <summary>
        ''' The Integer literal 0 widens to Single, so the result is 0.0 for every name.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ReadReal(ByVal GlobalName As String) As Single Implements ScriptingInterfaces.Lannetec.IVDF.ReadReal, FB_Interfaces.Lannetec.IVDF.ReadReal
            Return 0
        End Function
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ReadReal(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.ReadReal, FB_Interfaces.Lannetec.IVDF.ReadReal
            Return 0
        End Function

        ''' <summary>
        ''' The method is spelled WriteDInt and the interface member WriteDint; VB matches names
        ''' case-insensitively, so the Implements clause still binds.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteDInt(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDint, FB_Interfaces.Lannetec.IVDF.WriteDint
        End Sub
        ''' <summary>
        ''' Wert is an Integer with the same 32-bit range as in WriteInt, so the two overloads
        ''' differ here only in the interface member they answer.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteDInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDint, FB_Interfaces.Lannetec.IVDF.WriteDint
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ReadDint(ByVal GlobalName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadDint, FB_Interfaces.Lannetec.IVDF.ReadDint
            Return 0
        End Function
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ReadDint(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadDint, FB_Interfaces.Lannetec.IVDF.ReadDint
            Return 0
        End Function

        ''' <summary>
        ''' Overloads are chosen by argument count: WriteBitB("x", 0, 4, 7) needs all four
        ''' positional values and resolves here with Writemode 0.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteBitB(ByVal GlobalName As String, ByVal Offset As Integer, ByVal BitCount As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBitB, FB_Interfaces.Lannetec.IVDF.WriteBitB
        End Sub
        ''' <summary>
        ''' A three-argument call such as WriteBitB("x", 3, 1) resolves here, with 1 taken as
        ''' Writemode, because the longer overload needs four positional arguments.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteBitB(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBitB, FB_Interfaces.Lannetec.IVDF.WriteBitB
        End Sub
        ''' <summary>
        ''' Offset, BitCount and Wert are not range-checked, so a BitCount of 0 or above 32 is
        ''' accepted and ignored.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteBitB(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Offset As Integer, ByVal BitCount As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBitB, FB_Interfaces.Lannetec.IVDF.WriteBitB
        End Sub
        ''' <summary>
        ''' The width parameter is named BitAnzahl here, while the writes call it BitCount; either
        ''' way, the result is 0 for every offset and width.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadBitB(ByVal GlobalName As String, ByVal Offset As Integer, ByVal BitAnzahl As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadBitB, FB_Interfaces.Lannetec.IVDF.ReadBitB
            Return 0
        End Function
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadBitB(ByVal GlobalName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadBitB, FB_Interfaces.Lannetec.IVDF.ReadBitB
            Return 0
        End Function

        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadBitB(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Offset As Integer, ByVal BitCount As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadBitB, FB_Interfaces.Lannetec.IVDF.ReadBitB
            Return 0
        End Function

        ''' <summary>
        ''' Writemode defaults to 0 and Writelength to -1; neither the string nor its length is
        ''' read, so a Nothing Wert raises no error.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteASCII(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0, Optional ByVal Writelength As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVDF.WriteASCII, FB_Interfaces.Lannetec.IVDF.WriteASCII
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteASCII(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As String, Optional ByVal Writemode As Integer = 0, Optional ByVal Writelength As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVDF.WriteASCII, FB_Interfaces.Lannetec.IVDF.WriteASCII
        End Sub
        ''' <summary>
        ''' Returns Nothing rather than "" for any name and any Count (default -1); VB's = treats
        ''' Nothing as equal to "", but calling .Length on the result throws NullReferenceException.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ReadASCII(ByVal GlobalName As String, Optional ByVal Count As Integer = -1) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadASCII, FB_Interfaces.Lannetec.IVDF.ReadASCII
            Return Nothing
        End Function
        ''' <summary>
        ''' Unlike the name overload, Count has no default and must be passed.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ReadASCII(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Count As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadASCII, FB_Interfaces.Lannetec.IVDF.ReadASCII
            Return Nothing
        End Function
        ''' <summary>
        ''' Binds to the interface member ReadASCIIRAW through case-insensitive matching, and has
        ''' the same parameters as the group/PV ReadASCII.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadASCIIRaw(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Count As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadASCIIRAW, FB_Interfaces.Lannetec.IVDF.ReadASCIIRAW
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing instead of an empty array, so a For Each over the result, or reading
        ''' .Length, throws NullReferenceException in the caller.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadIntB(ByVal Gruppe As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) As Integer() Implements ScriptingInterfaces.Lannetec.IVDF.ReadIntB, FB_Interfaces.Lannetec.IVDF.ReadIntB
            Return Nothing
        End Function
        ''' <summary>
        ''' Anzahl and MyArray arrive separately and nothing compares Anzahl with MyArray.Length, so
        ''' a mismatched pair or a Nothing array returns without error.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub WriteIntB(ByVal Gruppe As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer, ByVal MyArray() As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteIntB, FB_Interfaces.Lannetec.IVDF.WriteIntB
        End Sub
        ''' <summary>
        ''' Persists nothing, so it can be called any number of times, before or after writes, with
        ''' the same empty result.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub SaveVDF() Implements ScriptingInterfaces.Lannetec.IVDF.SaveVDF, FB_Interfaces.Lannetec.IVDF.SaveVDF
        End Sub

        ''' <summary>
        ''' Value type is Single, as in WriteReal; Writemode defaults to 0.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub WriteSiT(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteSiT, FB_Interfaces.Lannetec.IVDF.WriteSiT
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub WriteSiT(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteSiT, FB_Interfaces.Lannetec.IVDF.WriteSiT
        End Sub
        ''' <summary>
        ''' Returns 0.0 whatever the name.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadSiT(ByVal GlobalName As String) As Single Implements ScriptingInterfaces.Lannetec.IVDF.ReadSiT, FB_Interfaces.Lannetec.IVDF.ReadSiT
            Return 0
        End Function
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadSiT(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.ReadSiT, FB_Interfaces.Lannetec.IVDF.ReadSiT
            Return 0
        End Function
        ''' <summary>
        ''' Has the same parameters as Write(String, Double) but is a distinct member bound to the
        ''' interfaces' WriteDouble.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteDouble(ByVal GlobalName As String, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDouble, FB_Interfaces.Lannetec.IVDF.WriteDouble
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub WriteDouble(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDouble, FB_Interfaces.Lannetec.IVDF.WriteDouble
        End Sub
        ''' <summary>
        ''' The Integer literal 0 widens to Double, so the result is 0.0.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadDouble(ByVal GlobalName As String) As Double Implements ScriptingInterfaces.Lannetec.IVDF.ReadDouble, FB_Interfaces.Lannetec.IVDF.ReadDouble
            Return 0
        End Function
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadDouble(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Double Implements ScriptingInterfaces.Lannetec.IVDF.ReadDouble, FB_Interfaces.Lannetec.IVDF.ReadDouble
            Return 0
        End Function

        ''' <summary>
        ''' Wert is a Long, so values above 2147483647 pass without overflow; nothing is stored.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub WriteQuad(ByVal GlobalName As String, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuad, FB_Interfaces.Lannetec.IVDF.WriteQuad
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub WriteQuad(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuad, FB_Interfaces.Lannetec.IVDF.WriteQuad
        End Sub

        ''' <summary>
        ''' 0L is the Long zero, so no conversion happens on return.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadQuad(ByVal GlobalName As String) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuad, FB_Interfaces.Lannetec.IVDF.ReadQuad
            Return 0L
        End Function
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadQuad(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuad, FB_Interfaces.Lannetec.IVDF.ReadQuad
            Return 0L
        End Function

        ''' <summary>
        ''' Takes a full Integer with no range limit, so a value such as 70000 is accepted and
        ''' dropped like any other.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteWord(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteWord, FB_Interfaces.Lannetec.IVDF.WriteWord
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub WriteWord(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteWord, FB_Interfaces.Lannetec.IVDF.WriteWord
        End Sub

        ''' <summary>
        ''' Returns the Integer 0 for every name.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadWord(ByVal GlobalName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadWord, FB_Interfaces.Lannetec.IVDF.ReadWord
            Return 0
        End Function
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadWord(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadWord, FB_Interfaces.Lannetec.IVDF.ReadWord
            Return 0
        End Function

        ''' <summary>
        ''' Offset defaults to 0 and Anzahl to -1; the result is Nothing, so the caller must test
        ''' for Nothing before indexing.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer() Implements ScriptingInterfaces.Lannetec.IVDF.ReadArray, FB_Interfaces.Lannetec.IVDF.ReadArray
            Return Nothing
        End Function
        ''' <summary>
        ''' Its String first parameter separates it from the group/PV overload; it has the same
        ''' defaults and the same Nothing result.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer() Implements ScriptingInterfaces.Lannetec.IVDF.ReadArray, FB_Interfaces.Lannetec.IVDF.ReadArray
            Return Nothing
        End Function
        ''' <summary>
        ''' No bounds are checked, so any Offset, negative ones included, yields 0.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadArrayItem, FB_Interfaces.Lannetec.IVDF.ReadArrayItem
            Return 0
        End Function

        ''' <summary>
        ''' Binds to the interface member ReadArrayItemDint through case-insensitive matching and
        ''' returns 0, just as ReadArrayItem does.
        ''' </summary>
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function ReadArrayItemDINT(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadArrayItemDint, FB_Interfaces.Lannetec.IVDF.ReadArrayItemDint
            Return 0
        End Function

#End Region

    End Class

End Class
