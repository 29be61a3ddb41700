' Declares nested helper types for the runtime form: per-image data, a hotkey binding and its
' modifier flags, and the kinds of call the form can make.
Imports System.Drawing.Printing
Imports System.Drawing.drawing2d
Imports Schnittstellen.DBOperations
Imports Schnittstellen.FBOperations
Imports VB = Microsoft.VisualBasic
Imports CALROZO.ModCALROZODatabase
Imports CALROZO.ModEingabe
Partial Public Class frmRuntime
	Inherits System.Windows.Forms.Form

	Private Structure stcBildInfo
		Dim Hintergrundbild As Bitmap
		Dim Felddatei() As Byte
		Dim Index As Integer
		Dim Steuerelemente As Hashtable
	End Structure

	Public Structure Hotkey
		Dim FeldNr As Integer
		Dim FeldTyp As Integer
		Dim Modifier As Integer
		Dim Key As Integer
	End Structure

	''' <summary>
	''' Each value is a single bit, so modifiers combine with Or, e.g. Control Or Shift gives
	''' &amp;H6.
	''' </summary>
	Private Enum KeyModifiers As Integer
		None = 0
		Alt = &H1
		Control = &H2
		Shift = &H4
		Windows = &H8
		Modkeyup = &H1000
	End Enum

	''' <summary>
	''' Members without values count up from zero, so TextReport is 1, DBReport 2 and Meldestatistik
	''' 3.
	''' </summary>
	Private Enum AufrufFunktion As Integer
		ProgrammAufruf = 0
		TextReport
		DBReport
		Meldestatistik
	End Enum

End Class
