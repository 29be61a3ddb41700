Option Strict Off
Option Explicit On

Imports ScriptingInterfaces
Imports System.Windows.Forms
Imports FB_Interfaces

''' <summary>
''' Host Klasse für das globale Skript und die einzelnen Skripte über dieses Interface
''' Kommunikation mit diesem Framework.
''' </summary>
Partial Public Class SCRIPTHost

    Partial Public Class VdfAccessor
        Implements ScriptingInterfaces.Lannetec.IVDF, FB_Interfaces.Lannetec.IVDF

        ' Implementierung des IVDF Interfaces für die Verwendung des VDF
#Region "IVDF Interface Implementierung"

        ''' <summary>
        ''' Liest die Versionsnummer der Daten in der Globalen Datenbank aus
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datenbankeintrages
        ''' </param>
        ''' <param name="vaPVNR">
        '''  Die PVNR des Datenbankeintrages
        ''' </param>
        ''' <returns>
        ''' Die Versionsnummer 
        ''' </returns>
        Public Function ReadVkkNr(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadVkkNR, FB_Interfaces.Lannetec.IVDF.ReadVkkNR

        End Function

        ''' <summary>
        ''' Liest die Statusnummer des Datensatzes aus der Globalen Datenbank aus
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datenbankeintrages 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datenbankeintrages 
        ''' </param>
        ''' <returns>
        ''' Die Status Datensatz Nummer 
        ''' </returns>
        Function ReadStatNr(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadStatNr, FB_Interfaces.Lannetec.IVDF.ReadStatNr

        End Function

        ''' <summary>
        ''' Liest das Datum des letzten Ladevorganges aus der Globalen Datenbank aus
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datenbankeintrages 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datenbankeintrages 
        ''' </param>
        ''' <returns>
        ''' Das Datum des letzten Ladevorgangs als UNIX Zeitstempel 
        ''' </returns>
        Function ReadDatBer(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadDatBer, FB_Interfaces.Lannetec.IVDF.ReadDatBer

        End Function

        ''' <summary>
        ''' Liest das Offset auf eine Wochentabelle aus der Globalen arbeitsdatenbank aus
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datenbankeintrages 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datenbankeintrages 
        ''' </param>
        ''' <returns>
        ''' Das Offset auf eine Wochentabelle in der Globalen Arbeitsdatenbank 
        ''' </returns>
        Function ReadWOOffs(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadWoOffs, FB_Interfaces.Lannetec.IVDF.ReadWoOffs

        End Function

        ''' <summary>
        ''' Liest die Anzahl der Wochentabellen aus der Globalen Arbeitsdatenbank aus
        ''' </summary>
        ''' <param name="vaGruppe">
        '''  Die Gruppennummer des Datenbankeintrages 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datenbankeintrages 
        ''' </param>
        ''' <returns>
        ''' Die Anzahl der Wochentabellen in der Arbeitsdatenbank 
        ''' </returns>
        Function ReadWOAnz(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadWoAnz, FB_Interfaces.Lannetec.IVDF.ReadWoAnz

        End Function

        ''' <summary>
        ''' Liest den Modus des Datenbankeintrages aus
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <returns>
        ''' Den Modus der Exportfunktion 
        ''' </returns>
        Function ReadModus(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadModus, FB_Interfaces.Lannetec.IVDF.ReadModus

        End Function

        ''' <summary>
        ''' Liest das Messintervall in Minuten aus
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <returns>
        ''' Das Messintervall in Minuten 
        ''' </returns>
        Function ReadInterv(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadInterv, FB_Interfaces.Lannetec.IVDF.ReadInterv

        End Function

        ''' <summary>
        ''' Schreibt den Modus auf einen Datensatz in der Globalen Arbeitsdatenbank 
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaModus">
        ''' Der Modus für die Exportfunktion 
        ''' </param>
        Sub WriteModus(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaModus As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteModus, FB_Interfaces.Lannetec.IVDF.WriteModus

        End Sub

        ''' <summary>
        ''' Schreibt die VKK Nummer auf einen Datensatz in der Globalen Datenbank 
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppe des Datensatzes 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datensatzes 
        ''' </param>
        ''' <param name="vaVKKNR">
        ''' Die VKKNR 
        ''' </param>
        Sub WriteVKKNR(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaVKKNR As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteVkkNR, FB_Interfaces.Lannetec.IVDF.WriteVkkNR

        End Sub

        ''' <summary>
        ''' Schreibt den Exportintervall für die Exportroutine 
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppe des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaInterv">
        ''' Der Export Intervall 
        ''' </param>
        Sub WriteInterv(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaInterv As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteInterv, FB_Interfaces.Lannetec.IVDF.WriteInterv

        End Sub

        ''' <summary>
        ''' Schreibt den Globalen Namen auf einen Datensatz in der Globalen Arbeitsdatenbank 
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaGlName">
        ''' Der zu schreibende Globale Name 
        ''' </param>
        Sub WriteGlobName(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaGlName As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteGlobName, FB_Interfaces.Lannetec.IVDF.WriteGlobName

        End Sub

        ''' <summary>
        ''' Liest den Globalen Namen eines Datensatzes aus der Globalen Datenbank 
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR des Datensatzes in der Globalen Arbeitsdatenbank 
        ''' </param>
        ''' <returns>
        ''' Der Globale Name als String 
        ''' </returns>
        Function ReadGlobName(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadGlobName, FB_Interfaces.Lannetec.IVDF.ReadGlobName

        End Function


        ''' <summary>
        ''' Funktion zum Neuladen des VDFServices
        ''' </summary>
        ''' <param name="vaGruppe">
        ''' Die Gruppennummer der neu zu ladenden Datensätze 
        ''' </param>
        ''' <param name="vaPVNR">
        ''' Die PVNR der neu zu ladenden Datensätze 
        ''' </param>
        Public Sub ReLoad(Optional ByVal vaGruppe As Integer = -1, Optional ByVal vaPVNR As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVDF.ReLoad, FB_Interfaces.Lannetec.IVDF.ReLoad

        End Sub

        ''' <summary>
        ''' Schreibt einen Bit Namen auf einen Datensatz in VDF
        ''' </summary>
        ''' <param name="GR">Gruppe des Datensatzes</param>
        ''' <param name="PV">PVNR des Datensatzes</param>
        ''' <param name="offset">Offsert des zu schreibenden Bit Wertes. Liegt im Bereich 0-31</param>
        ''' <param name="Value">Wert, der Geschrieben werden soll</param>
        Public Sub WriteBitName(ByVal GR As Integer, ByVal PV As Integer, ByVal offset As Integer, ByVal Value As String) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBitName, FB_Interfaces.Lannetec.IVDF.WriteBitName

        End Sub

        ''' <summary>
        ''' Liest den Bit Namen eines Datensatzes
        ''' </summary>
        ''' <param name="gr">Gruppe des Datensatzes</param>
        ''' <param name="pv">PVNR des Datensatzes</param>
        ''' <param name="offset">Offset des Wertes im Bereich 0-31</param>
        Public Function ReadBitName(ByVal gr As Integer, ByVal pv As Integer, ByVal offset As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadBitName, FB_Interfaces.Lannetec.IVDF.ReadBitName

        End Function
        ''' <summary>
        ''' Converts the Integer Value to REAL
        ''' </summary>
        Public Function SiTtoReal(ByVal iZahl As Integer) As Single

        End Function
        ''' <summary>
        ''' Converts from REAL to SINT
        ''' </summary>
        Public Function RealToSiT(ByVal iZahl As Single) As Integer

        End Function

        ''' <summary>
        ''' Liest den OPC Qualitäts Status eies Datensatzes aus 
        ''' </summary>
        Public Function Get_OPC_QUALITY(ByVal GR As Integer, ByVal PV As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Get_OPC_QUALITY, FB_Interfaces.Lannetec.IVDF.Get_OPC_QUALITY

        End Function

        ''' <summary>
        ''' Liest den OPC Timestamp Wert
        ''' </summary>
        Public Function Get_OPC_TimeStamp(ByVal GR As Integer, ByVal PV As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.Get_OPC_TimeStamp, FB_Interfaces.Lannetec.IVDF.Get_OPC_TimeStamp

        End Function
        ''' <summary>
        ''' Liest das Letzte Datum eines Datensatzes    
        ''' </summary>
        Public Function GetLastChangeDate(ByVal GR As Integer, ByVal PV As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.GetLastChangeDate, FB_Interfaces.Lannetec.IVDF.GetLastChangeDate

        End Function
        ''' <summary>
        ''' Ändert den Letzen Ladezeitpunkt des Datensatzes
        ''' </summary>
        Public Sub SetLastChangeDate(ByVal GR As Integer, ByVal PV As Integer, ByVal Value As Long) Implements ScriptingInterfaces.Lannetec.IVDF.SetLastChangeDate, FB_Interfaces.Lannetec.IVDF.SetLastChangeDate

        End Sub

        ''' <summary>
        ''' Liest das Letzte Datum eines Datensatzes als STRING 
        ''' 31.12.1988 00:00:00
        ''' </summary>
        Public Function GetLastChangeDateString(ByVal GR As Integer, ByVal PV As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.GetLastChangeDateString, FB_Interfaces.Lannetec.IVDF.GetLastChangeDateString

        End Function
        ''' <summary>
        ''' Schreibt die Zeit als STRING im Format
        ''' 31.12.1988 00:00:00
        ''' als LastChangedate
        ''' </summary>
        Public Sub SetLastChangeDateString(ByVal GR As Integer, ByVal PV As Integer, ByVal Value As String) Implements ScriptingInterfaces.Lannetec.IVDF.SetLastChangeDateString, FB_Interfaces.Lannetec.IVDF.SetLastChangeDateString

        End Sub
        ''' <summary>
        ''' Wandelt zwei INT Werte in einen DINT Wert um. 
        ''' </summary>
        Public Function Int2Dint(ByVal iZahl1 As Integer, ByVal iZahl2 As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Int2Dint, FB_Interfaces.Lannetec.IVDF.Int2Dint

        End Function
        ''' <summary>
        ''' Wandelt einen DINT Wert in zwei ganzzahlige Integer-Werte um.
        ''' </summary>
        Public Sub Dint2Int(ByRef iZahl0 As Integer, ByRef iZahl1 As Integer, ByRef iZahl2 As Integer)

        End Sub

        ''' <summary>
        ''' Beschreibung:  Liest nur den Low Wert aus einer DINT
        ''' </summary>
        ''' <param name="iZahl1">Die ZAHL</param>
        ''' <returns>Gibt den Wert low aus einer DINT zurück</returns>
        Function GetDintLow(ByVal iZahl1 As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.GetDintLow, FB_Interfaces.Lannetec.IVDF.GetDintLow

        End Function

        ''' <summary>
        ''' Beschreibung:  Liest nur den High Wert aus einer DINT
        ''' </summary>
        ''' <param name="iZahl1">Die ZAHL</param>
        ''' <returns>Gibt den Wert high aus einer DINT zurück</returns>
        Function GetDintHigh(ByVal iZahl1 As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.GetDintHigh, FB_Interfaces.Lannetec.IVDF.GetDintHigh

        End Function

        ''' <summary>
        ''' Wandelt zwei INT Werte in einen REAL Wert um. 
        ''' </summary>
        Public Function Int2Real(ByVal iZahl1 As Integer, ByVal iZahl2 As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.Int2Real, FB_Interfaces.Lannetec.IVDF.Int2Real

        End Function

        ''' <summary>
        ''' Wandelt einen REAL Wert in zwei ganzzahlige Integer-Werte um
        ''' </summary>
        Public Sub Real2Int(ByRef iZahl0 As Single, ByRef iZahl1 As Integer, ByRef iZahl2 As Integer)

        End Sub

        ''' <summary>
        ''' Beschreibung:  Liest nur den Low Wert aus einer REAL
        ''' </summary>
        ''' <param name="iZahl1">Die ZAHL</param>
        ''' <returns>Gibt den Wert low aus einer REAL Zahl zurück</returns>
        Function GetRealLow(ByVal iZahl1 As Single) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.GetRealLow, FB_Interfaces.Lannetec.IVDF.GetRealLow

        End Function

        ''' <summary>
        ''' Beschreibung:  Liest nur den High Wert aus einer REAL
        ''' </summary>
        ''' <param name="iZahl1">Die ZAHL</param>
        ''' <returns>Gibt den Wert high aus einer REAL Zahl zurück</returns>
        Function GetRealHigh(ByVal iZahl1 As Single) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.GetRealHigh, FB_Interfaces.Lannetec.IVDF.GetRealHigh

        End Function

        ''' <summary>
        ''' Wandelt einen Hex-String in einen Integer-Wert um
        ''' </summary>
        ''' <returns>Integerzahl</returns>
        Public Function Hex2Int(ByVal sZahl As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Hex2Int, FB_Interfaces.Lannetec.IVDF.Hex2Int

        End Function

        ''' <summary>
        ''' Bound to BCD2INT on both ScriptingInterfaces.Lannetec.IVDF and
        ''' FB_Interfaces.Lannetec.IVDF through one Implements clause. Any change to the name,
        ''' parameter type or return type has to match both interface declarations, or the class no
        ''' longer compiles against either one. Scripts holding either interface reach this same
        ''' body.
        ''' </summary>
        Public Function BCD2INT(ByVal iZahl As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.BCD2INT, FB_Interfaces.Lannetec.IVDF.BCD2INT

        End Function

        ''' <summary>
        ''' Bound to Int2BCD on both IVDF interfaces at once, so its signature is tied to two
        ''' contracts. Renaming or retyping it means changing both interface declarations together.
        ''' Callers using either interface end up in this one method.
        ''' </summary>
        Public Function Int2BCD(ByVal iZahl As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Int2BCD, FB_Interfaces.Lannetec.IVDF.Int2BCD

        End Function

        ''' <summary>
        ''' No Implements clause, so this method belongs to neither IVDF interface. It is only
        ''' reachable through a reference typed as VdfAccessor, or through late binding, which is
        ''' allowed here because Option Strict is Off. Its signature can change without touching the
        ''' interface contracts. It returns a String, unlike the Integer-returning conversions
        ''' around it.
        ''' </summary>
        Public Function BCDDezToBin(ByVal iZahl As Integer) As String

        End Function

        ''' <summary>
        ''' Not part of either IVDF interface. Callers holding only an interface reference cannot
        ''' see it unless they bind late. The String result sets it apart from Int2BCD and BCD2INT,
        ''' which return Integer.
        ''' </summary>
        Public Function IntToBin(ByVal iZahl As Integer) As String

        End Function

        ''' <summary>
        ''' Not declared on either IVDF interface, so interface-typed callers do not see it. It
        ''' takes a String and returns an Integer. Under Option Strict Off, a caller passing a
        ''' non-String argument gets an implicit conversion at the call site before this method
        ''' runs.
        ''' </summary>
        Public Function BintoInt(ByVal sInstring As String) As Integer

        End Function

        ''' <summary>
        ''' Aktualisiert die Daten in der VDF Liste für das Skript
        ''' </summary>
        Public Function Refresh(ByVal Gr As Integer, Optional ByVal PV As Integer = -1) As Boolean Implements ScriptingInterfaces.Lannetec.IVDF.Refresh, FB_Interfaces.Lannetec.IVDF.Refresh
            ' Returns True for every Gr and PV, including the default PV of -1. A caller cannot
            ' use the result to tell one record from another, or a whole group from a single
            ' entry. Both IVDF interfaces map Refresh here, so the same constant result is seen
            ' whichever interface a script uses.
            Return True
        End Function

#End Region
    End Class

End Class
