' Declares the record types that ModGlobal shares across the program: timer flags with second
' counters and backup fields, a script watchdog record, numeric input limits and result, SPS array
' read requests with typed result buffers, request records, and a container list entry. These
' structures carry no logic of their own. The file also defines FileNameComparer, a non-generic
' IComparer that orders two strings.
Option Explicit On

Imports System
Imports System.Threading
Imports System.Threading.Thread
Imports System.IO
Imports System.IO.Stream
Imports System.Reflection
Imports CALROZO.ModTIS
Imports CALROZO.ModAlarm

Partial Public Module ModGlobal

#Region " Timerticks Erweiterung"

    ''' <summary>
    ''' Each interval flag T_n is paired with a T_n_S second counter, from T_5 up to T_3600, but T_1
    ''' has no counter.
    ''' </summary>
    Public Structure CALROZO_Timerticks_Struct
        Dim Enabled As Boolean
        Dim PVAdresse As PVADR
        Dim Sekunden As Integer
        Dim OldSekunden As Integer
        Dim Ticks As Long
        Dim T_1 As Boolean
        Dim T_5 As Boolean
        Dim T_5_S As Integer ' Sekunden
        Dim T_10 As Boolean
        Dim T_10_S As Integer ' Sekunden
        Dim T_30 As Boolean
        Dim T_30_S As Integer ' Sekunden
        Dim T_60 As Boolean
        Dim T_60_S As Integer ' Sekunden
        Dim T_300 As Boolean
        Dim T_300_S As Integer ' Sekunden
        Dim T_600 As Boolean
        Dim T_600_S As Integer ' Sekunden
        Dim T_900 As Boolean
        Dim T_900_S As Integer 'Sekunden
        Dim T_1800 As Boolean
        Dim T_1800_S As Integer 'Sekunden
        Dim T_3600 As Boolean
        Dim T_3600_S As Integer 'Sekunden
        '-------------------------------

        Dim Wechsel_Tag As Boolean
        Dim Wechsel_Tag_S As Integer ' Sekunde berechnet in Minuten
        Dim Wechsel_Woche As Boolean
        Dim Wechsel_Woche_S As Integer
        Dim Wechsel_Monat As Boolean
        Dim Wechsel_Monat_S As Integer
        Dim Wechsel_Jahr As Boolean
        Dim Wechsel_Jahr_S As Integer
        '-------------------------------
        Dim BackupDay As Integer
        Dim BackupWeek As Integer
        Dim BackupMonth As Integer
        Dim BackupYear As Integer
    End Structure


#End Region


#Region " Skript Watchdog "

    ''' <summary>
    ''' Because WatchDog is a structure, copying it into a local variable gives an independent copy,
    ''' so changes to Enabled, Fired or Schritt must be assigned back to be kept.
    ''' </summary>
    Public Structure WatchDog
        Dim Zeit As Integer
        Dim ActZeit As Integer
        Dim BackupSekunden As Integer
        Dim Name As String
        Dim Enabled As Boolean
        Dim Schritt As Integer
        Dim Fired As Boolean
    End Structure

#End Region

#Region " Numerische Eingabe "
    Public Structure frmNumerisch_Struct
        Dim Fertig As Boolean
        Dim value As Double
        Dim sValue As String
        Dim MaxWert As Double
        Dim MinWert As Double
        Dim sMaxWert As String
        Dim sMinWert As String
        Dim Typ As Integer
        Dim Komma As Integer
    End Structure

#End Region

#Region " SPS Zeug "

    Public Structure ht_ARRAY_Content_Structure
        '-------Struktur Richtung hole_ARRAY
        Dim GR As Integer              ' in
        Dim PV As Integer              ' in
        Dim Anzahl As Integer          ' in
        Dim Offset As Integer          ' in
        Dim Gelesen As Integer         ' out
        Dim InBearbeitung As Boolean
        Dim Timestamp As Date
        '-------Struktur Richtung lese_ARRAY BEREICH und Auftrag für ReadVariable-Thread
        Dim Vartyp As Integer
        ''' <summary>
        ''' These arrays are Nothing until allocated, and copying the structure copies only the
        ''' array references, so two copies share and modify the same buffers.
        ''' </summary>
        Dim INT_ARRAY() As Integer
        Dim DOUBLE_ARRAY() As Double
        Dim INT64_ARRAY() As Long
        Dim STRING_Array() As String
        '-------------------------------
    End Structure

    ''' <summary>
    ''' GR and PV are Short here, but Integer in ht_ARRAY_Content_Structure, so values moved between
    ''' the two must fit the Short range.
    ''' </summary>
    Public Structure kAuftraege_Struct
        Dim GR As Short
        Dim PV As Short
        Dim Timestamp As Long
        Dim Wurdeaufgerufen As Boolean
        Dim Erstesmal_zurück As Boolean
        Dim EreignisFlag As Boolean
        Dim NichtImBild As Boolean
        Dim BildInBild As Boolean

    End Structure

#End Region ' Sps Zeug

    '-------------------------------
    '------------Datenvorrat für die Bunkersteuerung
    '-------------------------------
    Public Structure structBildWechsel
        Dim ScriptAktiv As Boolean
        Dim StehtAn As Boolean
        Dim Zeitstempel As Long
    End Structure

#Region " Container Datenstruktur Eintrag "
    Public Structure struct_ContainerListe_Entry
        Dim NR As Integer
        Dim FeldName As String
        Dim Infotext As Integer
        Dim FeldNummer As Integer
        Dim Passwort As Integer
        Dim Transparent As Integer
        Dim ContainerNummer As Integer
        Dim lfdContainerNR As Integer
    End Structure
#End Region

End Module

#Region " File Name Compare "
Public Class FileNameComparer
    Implements IComparer
    ''' <summary>
    ''' Returns 1, -1 or 0 depending on how the two names compare as strings, so it can be passed to
    ''' non-generic sorts such as Array.Sort.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        ' Declaring these As Object makes the comparisons below late-bound string comparisons that
        ' follow the project's Option Compare setting, so case handling depends on that setting.
        Dim Dateiname1 As Object
        Dim Dateiname2 As Object

        ' DirectCast throws InvalidCastException if either argument is not a String.
        Dateiname1 = DirectCast(x, String)
        Dateiname2 = DirectCast(y, String)

        ' Example: "a.txt" against "b.txt" takes the second branch and returns -1.
        If Dateiname1 > Dateiname2 Then
            Return 1
        ElseIf Dateiname1 < Dateiname2 Then
            Return -1
        Else
            Return 0
        End If
    End Function 'Compare
End Class
#End Region
