''' <summary>
''' Lists Windows CE processes through a Toolhelp snapshot. Each shared method opens a snapshot and
''' passes a byte buffer to Process32First and Process32Next, which refill it for every entry, then
''' reads each entry through PROCESSENTRY32 and closes the snapshot. GetProcesses returns all
''' process names and throws if the snapshot cannot be opened or read. GetPIDFromName returns the ID
''' of the first entry whose executable name starts with the given text, or 0.
''' </summary>
Public Class CProcess

	Private Sub New(ByVal ID As IntPtr, ByVal ProzName As String, ByVal ThreadAnzahl As Integer, ByVal BasisAdr As Integer)

		m_pHandle = ID
		m_strProcessName = ProzName
		m_iThreadCount = ThreadAnzahl
		m_iBaseAddress = BasisAdr

	End Sub

	Sub New()

	End Sub

#Region "Member Variablen"
	Private m_strProcessName As String
	Private m_pHandle As IntPtr
	Private m_iBaseAddress As Integer
	Private m_iThreadCount As Integer
#End Region

	''' <summary>
	''' Liefert alle Prozesse des CE aus
	''' <para>Die View wird geöffnet, die Prozesse werden übertragen und die View wird geschlossen.</para>
	''' </summary>
	Public Shared Function GetProcesses() As String()
		Dim arlProc As New ArrayList
		Dim snapshot As IntPtr


		snapshot = CreateToolhelp32Snapshot(System.Convert.ToUInt32(2), System.Convert.ToUInt32(0))
		' A handle value of zero or below is treated as a failed snapshot.
		If snapshot.ToInt32 > 0 Then
			Try
				Dim PE32 As New PROCESSENTRY32
				Dim pe32_raw() As Byte = PE32.ToByteArray
				Dim fOK As Integer = Process32First(snapshot, pe32_raw)
				' The loop continues only while the call returns exactly 1. The same raw buffer is
				' parsed again after each Process32Next.
				While fOK = 1
					Dim curProc As New PROCESSENTRY32(pe32_raw)
					arlProc.Add(curProc.Name)
					fOK = Process32Next(snapshot, pe32_raw)
				End While
				PE32 = Nothing
			Catch exc As Exception
				Throw New Exception(ModGlobal.sLocale(13) + " Prozessinformation: " + exc.Message)
			Finally
				CloseToolhelp32Snapshot(snapshot)
			End Try
			Return CType(arlProc.ToArray(GetType(String)), String())

		End If
		' Reached only when the snapshot could not be created.
		Throw New Exception(ModGlobal.sLocale(13) + "Snapshot .")

	End Function

	''' <summary>
	''' Prozess-ID (PID) über den Namen ermitteln
	''' </summary>
	''' <param name="Name">Name der Anwendung</param>
	Public Shared Function GetPIDFromName(ByVal Name As String) As Integer
		Dim pid As Integer

		Dim snapshot As IntPtr
		snapshot = CreateToolhelp32Snapshot(System.Convert.ToUInt32(2), System.Convert.ToUInt32(0))
		If snapshot.ToInt32 > 0 Then
			Try
				Dim PE32 As New PROCESSENTRY32
				Dim pe32_raw() As Byte = PE32.ToByteArray
				Dim fOK As Integer = Process32First(snapshot, pe32_raw)

				While fOK = 1
					Dim curProc As New PROCESSENTRY32(pe32_raw)
					' This is a case-insensitive prefix match, so "app" matches both "app.exe" and
					' "apple.exe", and the first in snapshot order wins.
					If curProc.szExeFile.ToLower.StartsWith(Name.ToLower) Then
						pid = CInt(curProc.th32ProcessID)
						Exit While
					End If
					fOK = Process32Next(snapshot, pe32_raw)
				End While

			Catch exc As Exception
			End Try
			CloseToolhelp32Snapshot(snapshot)
		End If


		' Stays 0 when nothing matches or when the snapshot or the walk fails.
		Return pid

	End Function

End Class
