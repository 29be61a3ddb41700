' Manages named shared-memory areas through MemoryMap records, with one module-level record per
' area plus status and life-counter fields. The public routines cover setting up, copying,
' clearing and closing these areas. In the code shown, each routine returns at once. The Boolean
' helpers report True, Calculate_ArraySize and PutArray_To_Memory yield 0, and no region is
' opened, read or written. Callers therefore see success while no data moves between process and
' memory.
Imports System.IO.MemoryMappedFiles

Module ModSharedMemory
#Region "Deklarationen"
    ''' <summary>
    ''' Verwaltet Zugriffe auf SharedMemory. Definiert das Hauptstatusfeld (Namen und Ereigniss)
    ''' </summary>
    Private MemoryMap_VDF As MemoryMap
    Private MemoryMap_Sonstiges As MemoryMap
    Private MemoryMap_Ereigniss As MemoryMap
    Private MemoryMap_Project As MemoryMap
    Private MemoryMap_VDF_ARRAY As MemoryMap
    Private MemoryMap_VDF_CHANGES As MemoryMap

    Private IsInited As Boolean = False 'Wird auf True gesetzt, wenn StartSharedMemory aufgerufen wurde und auf false beim Aufruf von Endsharedmemory
    Private ErrorSharedMemory As Boolean = False
    ''' <summary>
    ''' Declared with upper bound 0, so it holds exactly one Int16 until resized.
    ''' </summary>
    Private iArray(0) As Int16 'VDF kopieren
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Private m_Lebenscounter_EXE As Integer
    Private m_Lebenscounter_CALROZO As Integer
    Private m_strDriverName As String = ""
    Private sAr As New Collections.SortedList
    Private Structure struct_Array
        Public Hash As String
        Public GR As Integer
        Public PV As Integer
        Public Anzahl As Integer
        Public Lastupdate As DateTime
    End Structure

#End Region

#Region "Allgemeine Funktionen"
    Public Function Calculate_ArraySize() As Integer
        Return 0
    End Function
    ''' <summary>
    ''' Exits before assigning a result, so the Integer default 0 is returned.
    ''' </summary>
    Public Function PutArray_To_Memory() As Integer
        Exit Function
    End Function
    Public Sub StartSharedMemory()
        Exit Sub
    End Sub
    Public Sub EndSharedMemory()
        Exit Sub
    End Sub
    Public Sub PutVDF_To_Memory()
        Exit Sub
    End Sub
    Public Sub Check_Status()
        Exit Sub
    End Sub
    Public Sub SetDebug()
        Exit Sub
    End Sub
    Public Sub SetEnding()
        Exit Sub
    End Sub
    Public Sub SetWorking()
        Exit Sub
    End Sub


    Public Sub Projektname_to_memory()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True and leaves the ByRef record as the caller filled it, with no handle or view
    ''' pointer assigned.
    ''' </summary>
    Public Function OpenMemory(ByRef pMemoryMap As MemoryMap) As Boolean
        Return True
    End Function
#End Region
#Region "MemoryMap"
    ''' <summary>
    ''' Describes one region by name and byte length together with its map handle and view pointer.
    ''' The helpers below take it ByRef.
    ''' </summary>
    Public Structure MemoryMap
        Public strName As String
        Public MemoryLength As Integer
        Public intMapHandle As Integer
        Public objMapViewPointer As IntPtr
    End Structure

    Public Function CloseMemory(ByRef pMemoryMap As MemoryMap) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports True without filling iArray; Offset and Length are not checked against the array or
    ''' MemoryLength.
    ''' </summary>
    Public Function CopyFromMemory(ByRef pMemoryMap As MemoryMap, ByRef iArray() As Int16, ByVal Offset As Integer, ByVal Length As Integer) As Boolean
        Return True
    End Function
    Public Function CopyToMemory(ByRef pMemoryMap As MemoryMap, ByRef iArray() As Int16, ByVal Offset As Integer, ByVal Length As Integer) As Boolean
        Return True
    End Function
    Public Function ClearSharedMemory(ByRef pMemoryMap As MemoryMap) As Boolean
        Return True
    End Function
#End Region
#Region "Spektrum"
    ''' <summary>
    ''' Explicit values 1 to 9 fix each member's number regardless of declaration order.
    ''' </summary>
    Private Enum SM_DRANETRA_Status
        Starting = 1
        Working = 2
        CallBack = 3
        Ending = 4
        StringInfo = 5
        Lebenscounter_EXE = 6
        Lebenscounter_CALROZO = 7
        DebugMode = 8
        Fehlercode = 9
    End Enum
#End Region

End Module
