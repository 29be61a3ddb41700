' Declares the state of the partial class CProtokollierung: per-instance fields for a FileStream,
' DAO database objects, a PrintDocument, fonts, bitmaps and parallel arrays of lists, plus one
' thread list shared by all instances. Bilder and Steuerwort read and write their backing fields
' directly. For any index, the indexed MDBFlag, SQLFlag and PufferAktiv getters return True, and
' the error getters return Nothing and 0. The column-type lists use the DBDataTypes enum from the
' other part of the class.
Imports CALROZO.CBR
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Text
Imports System.Windows.Forms
Imports System.Collections.Generic

Partial Public Class CProtokollierung

    ''' <summary>
    ''' Shared, so one ArrayList serves every CProtokollierung instance instead of one per object.
    ''' </summary>
    Private Shared MyThreads As ArrayList = New ArrayList

    Private m_Bilder() As CProtokollbild

    Private m_Datei As System.IO.FileStream
    Private m_Dateiname As String
    Private m_Pfad As String
    Private m_Text As String
    ''' <summary>
    ''' These array fields have no bounds, so each stays Nothing until it is sized with ReDim; the
    ''' constructor leaves all of them unsized.
    ''' </summary>
    Private m_MDBFlag() As Boolean
    Private m_Aktiv() As Boolean
    Private m_Bild As Bitmap
    Private m_Zeitpunkt As DateTime
    Private m_Verbindungen() As DBConnection
    Private m_Verbunden() As Boolean
    Private m_TabelleVorhanden() As Boolean
    Private m_Sperren() As Object
    Private m_Spaltennamen() As List(Of String)
    Private m_Spaltenlaengen() As List(Of Integer)
    Private m_Parameter() As List(Of DBParamCollection)
    ''' <summary>
    ''' The element type is the DBDataTypes enum declared in the other part of this partial class.
    ''' </summary>
    Private m_Spaltentypen() As List(Of CProtokollierung.DBDataTypes)
    Private m_Segmente() As Integer
    Public RefreshSQLHeader As Boolean
    Private m_Drucker As String
    Private m_Skalierung As Single
    Private m_Druckt As Boolean
    Private m_Querformat As Boolean
    Private m_Vorschau As Boolean
    Private m_Datenbank As DAO.Database
    Private m_Tabelle As DAO.TableDef
    Private m_Workspace As DAO.Workspace
    Private m_Recordset As DAO.Recordset
    Private m_Engine As DAO.PrivDBEngine
    Private m_Feld As DAO.Field
    Private m_Datenbankpfad As String
    Private m_BildNr As Integer
    ''' <summary>
    ''' WithEvents lets methods handle PrintDocument events through Handles clauses, and assigning a
    ''' new object to PR moves those handlers to it.
    ''' </summary>
    Private WithEvents PR As PrintDocument
    Private m_Seite As Integer
    Private m_Zeile As Integer
    Private m_ZeilenProSeite As Integer
    Private m_AnzahlZeilen As Integer
    Private m_Startzeile As Integer
    Private m_Schrift As Font
    Private m_KopfSchrift As Font
    Private m_RandLinks As Integer
    Private m_RandOben As Integer
    Private m_PosX As Single
    Private m_PosY As Single
    Private m_Druckfertig As Boolean
    Private m_AktuellesBild As CProtokollbild
    Private m_Bezeichnungen As List(Of CBezeichnungDruck)
    Private m_Druckerparameter As String


    ''' <summary>
    ''' Dieser String wird vor jeden Sätzen in einer ASCII-Protokollierung gesetzt zur Segmentierung
    ''' </summary>
    Public Property Trennzeichen As String


    ''' <summary>
    ''' Get and Set pass the array reference itself, so a caller that changes elements changes this
    ''' instance's m_Bilder.
    ''' </summary>
    Public Property Bilder As CProtokollbild()
        Get
            Return m_Bilder
        End Get
        Set(value As CProtokollbild())
            m_Bilder = value
        End Set
    End Property


    Dim m_steuerwort As ModGlobal.PVADR
    ''' <summary>
    ''' Legt die Ablageposition des Steuerwortes fest
    ''' </summary>
    Public Property Steuerwort As ModGlobal.PVADR
        Get
            Return m_steuerwort
        End Get
        Set(value As ModGlobal.PVADR)
            m_steuerwort = value
        End Set
    End Property


    ''' <summary>
    ''' Legt fest, ob die Protokolldaten in die Datenbank geschrieben werden sollten
    ''' </summary>
    Default Public Property MDBFlag(index As Integer) As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Private m_SQLFlag() As Boolean


    Public Property SQLFlag(index As Integer) As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Private m_PufferAktiv() As Boolean


    Public Property PufferAktiv(index As Integer) As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property


    Public Sub SteuerwortPrüfen()
    End Sub


    Public Sub LoadDBProtokollsegments()
    End Sub


    Private m_GetLastSQLError() As String


    ''' <summary>
    ''' For any index the getter returns Nothing and the setter stores nothing; GetLastSQLErrorNR
    ''' works the same way with 0.
    ''' </summary>
    Public Property GetLastSQLError(index As Integer) As String
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Private m_GetLastSQLErrorNR() As Integer

    Public Property GetLastSQLErrorNR(index As Integer) As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property


    Public Sub MGD_PROTOCOLL_SHUTDOWN()
    End Sub


    Public Sub DruckeProtokollBild(iBildNr As Integer, Optional Drucker As String = "", Optional Druckerparameter As String = "")
    End Sub


    Public Sub Drucken_per_thread()
    End Sub


    Public Sub New()
    End Sub

End Class
