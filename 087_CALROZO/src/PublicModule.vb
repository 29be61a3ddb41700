' PublicModule: what DRANETRA_Type_EXE (149_CALROZO/src/DRANETRA_Type_EXE.vb) calls for its EXE driver:
' starting the process and copying Int16 words to and from a shared memory map (ModSharedMemory, 113's API.vb).
Imports System.Runtime.InteropServices

Module PublicModule

    Public CALROZO_Priority As ProcessPriorityClass = ProcessPriorityClass.Normal

    '-------------------------------------------------------------------------------------
    Function Start_DRANETRA_EXE(ByVal strDatei As String, ByVal strArgumente As String) As Process
        '-------------------------------------------------------------------------------------
        Dim Info As New ProcessStartInfo(strDatei, strArgumente)
        Info.UseShellExecute = False
        Info.WorkingDirectory = IO.Path.GetDirectoryName(strDatei)
        Return Process.Start(Info)
    End Function

    ''' <summary>
    ''' Copies iElementAnz words of iArray from iElement on into the map, starting at word iStartElement.
    ''' </summary>
    Sub Kopiere_Array_in_SharedMemory(ByVal MemoryMap As ModSharedMemory.MemoryMap, ByVal iStartElement As Integer, ByVal iArray() As Short, ByVal iElement As Integer, ByVal iElementAnz As Integer)
        Marshal.Copy(iArray, iElement, MemoryMap.objMapViewPointer + iStartElement * 2, iElementAnz)
    End Sub

    ''' <summary>
    ''' Gives iElementAnz words of the map from word iStartElement on.
    ''' </summary>
    Function Kopiere_SharedMemory(ByVal MemoryMap As ModSharedMemory.MemoryMap, ByVal iStartElement As Integer, ByVal iElementAnz As Integer) As Short()
        Dim iArray(iElementAnz - 1) As Short
        Marshal.Copy(MemoryMap.objMapViewPointer + iStartElement * 2, iArray, 0, iElementAnz)
        Return iArray
    End Function

End Module
