' Declares a field-description structure, a private enumeration of column data types, and instance
' state for database connections, buffered column headers, sizes and parameters, a lock object and
' DAO database objects. No method in the class reads or writes that state. Readers, lookups and
' the add methods return zero or Nothing, the boolean operations return True, and the subroutines
' have empty bodies. The two error properties discard assigned values and read back Nothing and 0.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Collections.Generic
Imports FirebirdSql.Data.FirebirdClient

Public Class scProtocoll

    ''' <summary>
    ''' Describes one column by name, numeric type, auto-increment flag, length and field number;
    ''' Create_Field_MDB takes it by value.
    ''' </summary>
    Public Structure Dao_FeldTyp
        Dim Name As String
        Dim Type As Integer
        Dim Autoincrement As Boolean
        Dim Length As Integer
        Dim FeldNR As Integer
    End Structure

    ''' <summary>
    ''' Each member has an explicit value from 0 to 10 with no duplicates, so the numbers stay fixed
    ''' if members are reordered.
    ''' </summary>
    Private Enum DBDataTypes
        DB_Double = 0
        DB_Single = 1
        DB_Long = 2
        DB_Byte = 3
        DB_Text = 4
        DB_Date = 5
        DB_Time = 6
        DB_DateTime = 7
        DB_AutoIncrement = 8
        DB_Int16 = 9
        DB_Int32 = 10
    End Enum

    Dim p_GetLastError As String
    ''' <summary>
    ''' The getter returns Nothing and ignores p_GetLastError, and the setter discards its value, so
    ''' callers always read Nothing here.
    ''' </summary>
    Public Property GetLastSQLError() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Dim p_GetLastErrorNR As Integer

    ''' <summary>
    ''' Always reads 0, whatever was assigned, so a caller cannot tell success from failure through
    ''' this property.
    ''' </summary>
    Public Property GetLastSQLErrorNR() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Private m_DBProtokollsegmente As DBConnection

    Private m_DBTableInitialized As Boolean

    Private m_threadRunning As Boolean
    Private m_lock As Object
    Private m_headers As List(Of String)
    Private m_columnSizes As List(Of Integer)
    Private m_params As List(Of DBParamCollection)
    Private m_dataTypes As List(Of DBDataTypes)
    Private m_maxPBlockSizes As Integer
    Private m_PufferAktiv As Boolean
    Private dbconn As DBConnection
    Private m_SQLActive As Boolean

    Private dbDatBankName As DAO.Database
    Private tdfDBTabelle As DAO.TableDef
    Private wspArbBereich As DAO.Workspace
    Private rsDatensZeiger As DAO.Recordset
    Private priDBEng As DAO.PrivDBEngine
    Private fldLoop As DAO.Field
    Private sTabelName As String
    Private iMGDB As Integer

    ''' <summary>
    ''' Both Int16Lesen overloads return 0 and leave the stream untouched; the offset in the second
    ''' overload has no effect.
    ''' </summary>
    Private Function Int16Lesen(ByVal ms As MemoryStream) As Integer
        Return 0
    End Function
    Private Function Int16Lesen(ByVal ms As MemoryStream, offset As Int32) As Integer
        Return 0
    End Function
    Private Function Int32Lesen(ByVal ms As MemoryStream) As Integer
        Return 0
    End Function
    Private Function StringLesen(ByVal ms As MemoryStream, ByVal count As Integer) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for every input, and tExtData is not assigned despite being ByRef, so
    ''' callers must handle a Nothing control.
    ''' </summary>
    Private Function FeldDateiZuordnen(ByVal ms As MemoryStream, ByVal aFieldFontEx() As ModGlobal.StructFieldFontEx, ByRef tExtData As ModGlobal.ExtData, Optional ByVal Protokollfeld As Boolean = False) As [Global].CControl
        Return Nothing
    End Function

    Public Sub Protokollbild2Database(ByVal iBildNR As Integer, ByVal DatabaseConnection As String)
    End Sub

    Private Function GetDBConnection(dbconnection As String) As DBConnection
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True for any bild and connection string without touching the ByRef argument.
    ''' </summary>
    Private Function ProtokollierenSQL(ByRef bild As sCProtokollbild, DatabaseConnection As String) As Boolean
        Return True
    End Function

    Private Sub DB_Threaded(obj As Object)
    End Sub

    ''' <summary>
    ''' Reports success unconditionally; the dbconn parameter shadows the class field of the same
    ''' name.
    ''' </summary>
    Private Function InsertIntoTable(ByRef dbconn As DBConnection) As Boolean
        Return True
    End Function

    Private Function CreateOrAlterTable(dbconn As DBConnection) As Boolean
        Return True
    End Function

    Private Sub CreateAutoIncrementGenerator_FB(conn As FbConnection, table As String, column As String)
    End Sub

    ''' <summary>
    ''' Yields Nothing for every DBMS, data type and size, so any SQL text built from it contains no
    ''' type name.
    ''' </summary>
    Private Function GetTypeString(dbms As DBMS, datatype As DBDataTypes, columnSize As Integer) As String
        Return Nothing
    End Function

    Private Function Create_Field_MDB(ByVal Feld As Dao_FeldTyp) As Boolean
        Return True
    End Function

    Private Sub Close_MDB()
    End Sub

    Public Sub MGD_PROTOCOLL_SHUTDOWN()
    End Sub
    Private Sub MsgBoxTop(ByVal instring As String)
    End Sub

    ''' <summary>
    ''' Each of the public add methods returns Nothing regardless of the control or the
    ''' Protokollfeld flag.
    ''' </summary>
    Public Function DezimalfeldHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As CDezimal
        Return Nothing
    End Function

    Public Function ProFormatHinzufügen(ByVal ctl As [Global].CControl) As CProFormat
        Return Nothing
    End Function

    Public Function SchalterHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As CSchalter
        Return Nothing
    End Function

    Public Function MeldetextHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As CMeldetext
        Return Nothing
    End Function

    Public Function ASCIIZeichenketteHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As CASCIIZeichenkette
        Return Nothing
    End Function

    Public Function DatumHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As CDatum
        Return Nothing
    End Function

    Public Function ZeitHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As CZeit
        Return Nothing
    End Function

    ''' <summary>
    ''' Like the public add methods, it returns Nothing whatever control is passed.
    ''' </summary>
    Private Function ProtokollBlockHinzuFügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As cProtokollBlock
        Return Nothing
    End Function
End Class
