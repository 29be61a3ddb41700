' Holds per-slot state in parallel arrays indexed by slot number, from 0 to
' VoreinstellKonstanten.MaxBilder. The constructor gives each slot its own lock object, its own
' header, column-size, parameter and data-type lists, and a table-initialized flag. The many
' members that take a slot argument use the same index range. The DBDataTypes enum and the
' Dao_FeldTyp structure describe columns for the database members. PR raises BeginPrint, PrintPage
' and EndPrint, which the PR_ subs handle through their Handles clauses.
Option Strict Off
Option Explicit On

Imports System.Xml.XPath
Imports System
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Drawing.Printing
Imports System.IO
Imports MySql.Data.MySqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports Schnittstellen

Public Class CProtokollierung

	''' <summary>
	''' Not allocated by the constructor, so it is Nothing after New.
	''' </summary>
	Private m_Bilder() As CProtokollbild
	Private m_steuerWort As PVADR
	Private m_pfad As String
	Private m_fsProto As FileStream
	Private m_chrCSVTrennzeichen As String

	Private m_Standarddrucker As String
	Private m_StandardPort As String

	''' <summary>
	''' These four flag arrays are not sized in New, unlike the threading arrays below, so they stay
	''' Nothing after construction.
	''' </summary>
	Private m_MDBFlag() As Boolean
	Private m_SQLFlag() As Boolean
	Private m_SQLActive() As Boolean
	Private m_PufferAktiv() As Boolean
	Private m_PROT_Hintergrundbild As Bitmap

	Private m_MyDate As Date

	''' <summary>
	''' Sized to one entry per slot in New, but the entries themselves are left Nothing.
	''' </summary>
	Private m_DBProtokollsegmente() As DBConnection
	''' <summary>
	''' One flag per slot, and every entry is False after New.
	''' </summary>
	Private m_DBTableInitialized() As Boolean

	'Threading_implementation:
	Private m_threadRunning() As Boolean
	''' <summary>
	''' Holds a separate Object per slot. Used as a lock target, it lets work on one slot be
	''' serialized without blocking the other slots.
	''' </summary>
	Private m_lock() As Object
	''' <summary>
	''' Entry i of m_headers, m_columnSizes, m_params and m_dataTypes all belong to slot i. Each
	''' list starts empty after New.
	''' </summary>
	Private m_headers() As List(Of String)
	Private m_columnSizes() As List(Of Integer)
	Private m_params() As List(Of DBParamCollection)
	Private m_dataTypes() As List(Of DBDataTypes)
	''' <summary>
	''' Sized in New but not filled, so every entry starts at 0.
	''' </summary>
	Private m_maxPBlockSizes() As Integer

	''' <summary>
	''' A public field with no initializer, so it is False until a caller sets it.
	''' </summary>
	Public RefreshSQLHeader As Boolean

	''' <summary>
	''' Members are numbered from 0 in declaration order, so DB_Double is 0 and
	''' DB_AutoIncrement_Primary is 11. GetTypeString takes one of them together with a DBMS and a
	''' column size.
	''' </summary>
	Public Enum DBDataTypes
		DB_Double
		DB_Single
		DB_Long
		DB_Byte
		DB_Text
		DB_Date
		DB_Time
		DB_DateTime
		DB_AutoIncrement
		DB_Int16
		DB_Int32
		DB_AutoIncrement_Primary
	End Enum

	Dim FontName As String
	Dim Fontsize As Single
	Dim Fett As Boolean
	Dim Kursiv As Boolean
	Dim Unterstrichen As Boolean

	Private p_GetLastError() As String
	Private p_GetLastErrorNR() As Integer
	Dim dbDatBankName As DAO.Database
	Dim tdfDBTabelle As DAO.TableDef, wspArbBereich As DAO.Workspace, rsDatensZeiger As DAO.Recordset, priDBEng As DAO.PrivDBEngine
	Dim fldLoop As DAO.Field

	Dim sTabelName As String
	Dim iMGDB As Integer

	''' <summary>
	''' Describes one column, and is the argument type of Create_Field_MDB.
	''' </summary>
	Public Structure Dao_FeldTyp
		Dim Name As String
		Dim Type As Integer
		Dim Autoincrement As Boolean
		Dim PRIMARY As Boolean
		Dim Length As Integer
		Dim FeldNR As Integer
	End Structure

	''' <summary>
	''' Pairs an integer with a PVADR value.
	''' </summary>
	Public Structure Position
		Dim Nr As Integer
		Dim pv As PVADR
	End Structure

    ''' <summary>
    ''' Because PR is declared WithEvents, the Handles clauses on PR_BeginPrint, PR_PrintPage and
    ''' PR_EndPrint attach automatically to whatever PrintDocument is assigned to PR. They detach
    ''' from the previous one when PR is reassigned.
    ''' </summary>
    Private WithEvents PR As Printing.PrintDocument

    Private inSeitenNr As Integer
	Private inStartZeile As Integer
    Private inZeilenNr As Integer
    Private inGesamtZeilenAnzahl As Integer
    Private inMaxSeiten As Integer

	Dim Fn As Font
	Dim FnBold As Font

	Dim AktFeld As Integer
	Dim pSlot As Integer

	Dim X As Single
	Dim y As Single
    Dim Ausgeben As Boolean
    Dim PrintBild As CProtokollbild
    Dim BezeichnungList As List(Of CBezeichnungDruck)
    Dim DruckInhalt As String

    Public Property Trennzeichen() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

	Public Property Bilder() As CProtokollbild()
        Get
            Return Nothing
        End Get
        Set(ByVal value As CProtokollbild())
        End Set
    End Property

	Public Property Steuerwort() As PVADR
        Get
            Return Nothing
        End Get
        Set(ByVal value As PVADR)
        End Set
    End Property

    ''' <summary>
    ''' Marked Default with an index parameter, so an instance can be indexed directly: obj(i) means
    ''' obj.MDBFlag(i).
    ''' </summary>
    Default Public Property MDBFlag(ByVal index As Integer) As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property SQLFlag(ByVal index As Integer) As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property PufferAktiv(ByVal index As Integer) As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Sub SteuerwortPrüfen()

    End Sub

    Private Function ProtokollierenSQL(ByVal slot As Integer) As Boolean
        Return True
    End Function

    Private Sub DB_Threaded(ByVal obj As Object)

    End Sub

    Private Function InsertIntoTable(ByVal slot As Integer) As Boolean
        Return True
    End Function

    Private Function CreateOrAlterTable(ByVal slot As Integer) As Boolean
        Return True
    End Function

    Private Sub CreateAutoIncrementGenerator_FB(ByVal conn As FbConnection, ByVal table As String, ByVal column As String, ByVal slot As Integer)

    End Sub

    Private Function GetTypeString(ByVal dbms As DBMS, ByVal datatype As DBDataTypes, _
    ByVal columnSize As Int32) As String
        Return Nothing
    End Function

    Public Sub LoadDBProtokollsegments()

    End Sub

    Public Property GetLastSQLError(ByVal index As Integer) As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property GetLastSQLErrorNR(ByVal index As Integer) As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Private Function Create_Field_MDB(ByVal Feld As Dao_FeldTyp) As Boolean
        Return True
    End Function

    Private Sub Close_MDB()

    End Sub

    Public Sub MGD_PROTOCOLL_SHUTDOWN()

    End Sub

    Private Sub Create_and_open_MDB(ByVal Slot As Integer)

    End Sub

    Private Sub MsgBoxTop(ByVal instring As String)

    End Sub

    Private Function ProtokollierenMDB(ByVal Slot As Integer) As Boolean
        Return True
    End Function

    Private Function MDB_SetField(ByRef F As DAO.Field, ByVal Value As String) As Boolean
        Return True
    End Function

	Private Function FeldDateiZuordnen(ByVal ms As MemoryStream, ByVal aFieldFontEx() As StructFieldFontEx, ByRef tExtData As ExtData, Optional ByVal Protokollfeld As Boolean = False) As CControl
        Return Nothing
    End Function

	Private Function Int16Lesen(ByVal ms As MemoryStream) As Int32
        Return 0
	End Function

	''' <summary>
	''' This overload differs from the one above only by the extra offset argument.
	''' </summary>
	Private Function Int16Lesen(ByVal ms As MemoryStream, ByVal offset As Integer) As Int32
        Return 0
	End Function

	Private Function Int32Lesen(ByVal ms As MemoryStream) As Int32
        Return 0
	End Function

	Private Function StringLesen(ByVal ms As MemoryStream, ByVal count As Integer) As String
        Return Nothing
	End Function

    Public Sub DruckeProtokollBild(ByVal iBildNr As Int32, Optional ByVal Drucker As String = "", Optional ByVal Druckerparameter As String = "")

    End Sub

    Private Function ProtokollierungDrucker_Win32(ByVal Slot As Integer) As Boolean
        Return True
	End Function

    Private Sub PR_BeginPrint(ByVal sender As Object, ByVal e As Printing.PrintEventArgs) Handles PR.BeginPrint

    End Sub

    Private Sub PR_EndPrint(ByVal sender As Object, ByVal e As Printing.PrintEventArgs) Handles PR.EndPrint

    End Sub

    Private Function PrintPageContent() As Bitmap
        Return Nothing
    End Function

    Private Sub PR_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles PR.PrintPage

    End Sub

    Private Function ProtokollierungDrucker_RAW(ByVal Druckername As String, ByVal Slot As Integer) As Boolean
        Return True
    End Function

    Private Function GetPrintername(ByVal slot As Integer) As String
        Return Nothing
    End Function

    Private Function IsPrinter_LPT(ByVal slot As Integer) As Boolean
        Return True
    End Function

    Private Sub SchreibeCSV(ByVal Zeichenkette As String, ByVal Slot As Integer)

    End Sub

    Private Function HoleFeldnamen(ByVal Slot As Integer) As String
        Return Nothing
    End Function

    Private Sub Protokollbild_VDF_auffrischen(ByVal Slot As Integer)

    End Sub

    Private Function Protokollbild_Sind_alle_VDF_aufgefrischt(ByVal Slot As Integer) As Boolean
        Return True
    End Function

    Private Function ProtokollierenASCII(ByVal Slot As Integer) As Boolean
        Return True
    End Function

    Private Function ProtokollierenDrucker(ByVal Slot As Integer) As Boolean
        Return True
    End Function

    Private Function ProtokollierenCSV(ByVal Slot As Integer) As Boolean
        Return True
    End Function

    Public Sub Drucken_per_thread()

    End Sub

	''' <summary>
	''' Must complete before any slot-indexed member touches the threading arrays, because until
	''' then those arrays are Nothing.
	''' </summary>
	Public Sub New()
		' ReDim a(n) creates n + 1 elements. For example, if MaxBilder were 10, each array would
		' have 11 slots, indices 0 to 10.
		ReDim m_lock(VoreinstellKonstanten.MaxBilder)
		ReDim m_headers(VoreinstellKonstanten.MaxBilder)
		ReDim m_columnSizes(VoreinstellKonstanten.MaxBilder)
		ReDim m_dataTypes(VoreinstellKonstanten.MaxBilder)
		ReDim m_params(VoreinstellKonstanten.MaxBilder)
		ReDim m_threadRunning(VoreinstellKonstanten.MaxBilder)
		ReDim m_maxPBlockSizes(VoreinstellKonstanten.MaxBilder)

		ReDim m_DBProtokollsegmente(VoreinstellKonstanten.MaxBilder)
		ReDim m_DBTableInitialized(VoreinstellKonstanten.MaxBilder)

		' The loop uses the same bounds as the ReDim calls, so every slot gets its own objects.
		' Without it, calling m_headers(i).Add or locking on m_lock(i) would fail on a Nothing
		' element.
		For i As Integer = 0 To VoreinstellKonstanten.MaxBilder
			m_lock(i) = New Object()
			m_headers(i) = New List(Of String)()
			m_columnSizes(i) = New List(Of Integer)()
			m_dataTypes(i) = New List(Of DBDataTypes)()
			m_params(i) = New List(Of DBParamCollection)()
			m_DBTableInitialized(i) = False
		Next
	End Sub

End Class
