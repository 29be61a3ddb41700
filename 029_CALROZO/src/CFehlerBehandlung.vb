' Keeps shared error-handling settings, a log switch and a maximum log length, which the shared
' constructor sets once before any shared member is first used. The handling routines take an
' exception or exception text, a module name and a CFehlerVariablen context.
Imports System.Windows.Forms
Imports Microsoft.Win32


Public Class CFehlerBehandlung
	Protected Shared m_Logging As Boolean
	Public Shared Property Logging() As Boolean
		Get
			Return True
		End Get
		Set(ByVal value As Boolean)
		End Set
	End Property
	
	Protected Shared m_MaxLogLen As Long
	Public Shared Property LogdateiGröße() As Long
		Get
			Return 0
		End Get
		Set(ByVal value As Long)
		End Set
	End Property
	
	Shared Sub New()
		Try
			' Case-sensitive test of the first 8 characters of the directory path; Substring
			' throws on a shorter path, and the Catch turns that into False.
			m_Logging = (My.Application.Info.DirectoryPath.Substring(0, 8) = "StoreFS\")
		Catch
			m_Logging = False
		End Try
		' 51200 bytes is 50 × 1024.
		m_MaxLogLen = 51200 '50kb
	End Sub
	
	Public Shared Sub FehlerBehandeln(ByVal Fehler As Exception, ByVal Modul As String, ByVal Variablen As CFehlerVariablen, ByVal MsgBox As Boolean, ByVal AnwendungSchließen As Boolean)
		
	End Sub
	
	Public Shared Sub FehlerBehandelnEx(ByVal strInnerEx As String, ByVal Modul As String, ByVal MsgBox As Boolean, ByVal AnwendungSchließen As Boolean)
		
	End Sub
	
	Protected Shared Sub LoggeFehler(ByVal strBaseEx As String, ByVal strInnerEx As String, ByVal Modul As String, ByVal Vars As CFehlerVariablen)
		
	End Sub
End Class
   
