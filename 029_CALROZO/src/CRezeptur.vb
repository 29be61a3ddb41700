Option Explicit On
Option Strict On

Imports FirebirdSql.Data.FirebirdClient
Imports System.IO

''' <summary>
''' Holds the link table between segments and four raw recipe buffers. The properties hand the
''' buffers in and out by reference without checks or copies.
''' </summary>
Public Class CRezeptur

    'Structure für die Verriegelung der REZ_PV-Arrays untereinander 
    Public Structure REZ_PV
        Dim GR As Integer ' Gruppennummer
        Dim PV As Integer 'Position der Variable innerhalb der Gruppe
        Dim Anzahl As Integer 'Anzahl der zu verriegelnden Elemente
    End Structure

    Private m_Segmente() As Segment 'die disponiblen Segmente

    Private Structure Segment
        Dim Index As Integer
        Dim SegmentAdr As PVADR
        Dim Verkettet As Boolean 'damit wir wissen, ob in diesem Segment bereits eine Verkettung vorliegt
    End Structure

    Private m_Verkettungen() As Short 'Welche Segmente sind miteinander verkettet ?...

    Private m_Rezept1() As Byte 'Rezeptverwaltung + Verkettungen
    Private m_Rezept2() As Byte 'Teil 1
    Private m_Rezept3() As Byte 'Teil 2
    Private m_Rezept4() As Short 'Gruppendaten

    'Bemerkung
    'Für das Speichern der Daten in einer Binären Datei verwende ich 
    'die Limitation von CLB_Couplerdaten. Wenn man möchte kann man hier
    'auch alle Daten aufnehmen (Coupler 3 bis 7). Ich wollte vermeiden, dass hier
    'unnötig viel Daten aufgenommen werden und somit der Platzbedarf und die Speicherzeit
    'unnötig erhöht werden. Somit wurde die Limitierung auf dieselbe Limitation gesetzt, wie
    'für das speichern von Visualisierungsseiten...

    'Welche Segmente sind miteinander verkettet ?...
    Property Verkettungen() As Short()
        Set(ByVal Value() As Short)
            ' A Nothing value is replaced by a one-element array rather than stored, so this
            ' setter never leaves the field at Nothing. Debug.Assert only stops debug builds;
            ' release builds continue with the replacement.
            If Value Is Nothing Then
                Debug.Assert(False) 'Fehlfunktion o. Fehlprogrammierung !...

                ReDim m_Verkettungen(0)
                Exit Property
            End If

            ' Arrays are reference types, so this keeps the caller's array itself. Later changes
            ' the caller makes to it show up here, and the reverse.
            m_Verkettungen = Value
        End Set

        Get
            ' The constructor does not fill this field, so it stays Nothing until the setter runs.
            ' In a release build the assert is gone and callers receive Nothing.
            If m_Verkettungen Is Nothing Then
                Debug.Assert(False) 'Fehlfunktion o. Fehlprogrammierung !...
            End If

            Verkettungen = m_Verkettungen
        End Get
    End Property

    'Rezeptverwaltung + Verkettungen
    Property Rezept1() As Byte()
        Get
            ' The stored array itself is returned. Writing into it changes this recipe's data
            ' directly, and the result is Nothing if no buffer was ever assigned.
            Return m_Rezept1
        End Get

        Set(ByVal Value() As Byte)
            ' Nothing is accepted here, so the getter can later return Nothing.
            m_Rezept1 = Value
        End Set
    End Property

    'Teil 1
    Property Rezept2() As Byte()
        Get
            Return m_Rezept2
        End Get

        Set(ByVal Value() As Byte)
            m_Rezept2 = Value
        End Set
    End Property

    'Teil 2
    Property Rezept3() As Byte()
        Get
            Return m_Rezept3
        End Get

        Set(ByVal Value() As Byte)
            m_Rezept3 = Value
        End Set
    End Property

    'Gruppendaten
    Property Rezept4() As Short()
        Get
            ' Like the byte buffers, the group data is shared by reference and may be Nothing.
            Return m_Rezept4
        End Get

        Set(ByVal Value() As Short)
            m_Rezept4 = Value
        End Set
    End Property

#Region "Rezeptur Initialisieren"
    Private m_Rezept_aktiv() As Boolean

    Public Sub Initialisieren()


    End Sub

    Public Sub New()

    End Sub

#End Region

    Private FileListCache As Hashtable 'Das MDB-File Cache

#Region "Segmente"
    Public Sub PrüfeSegmente()
        'prüft ob die Segmente verkettet sind oder nicht
        'die Daten befinden sich in den  pv3-dateien
        'sollte von außen usermässig ausgelöst werden z.B RecipeCreate

    End Sub

    Public Function IsFile_in_Segment(strDatei As String, segment As Integer) As Boolean
        'prüft ob das file (mdb o. bin) im segment enthalten ist...
        Return True
    End Function

#End Region

#Region "Laden, SQL"

#Region "MDB"

    Private Function GetTables(Rezeptname As String) As ArrayList
        Dim tables = New ArrayList()



        Return tables
    End Function

    Private Function Rezept_Laden_MDB(Rezeptname As String, Segment As Integer) As Integer

    End Function

    Private Function Rezept_Speichern_MDB(Rezeptname As String, Segment As Integer) As Integer

    End Function

#End Region

#Region "BIN"

    Private Function Rezept_Laden_Binaer(Rezeptname As String, Segment As Integer) As Integer

    End Function

    Private Function Rezept_Speichern_Binaer(Rezeptname As String, Segment As Integer) As Integer

    End Function

#End Region

#Region "SQL"

    Private m_dbConnection As DBConnection
    Private m_DBTableInitialized As Boolean

    Public Sub GetDBConnection()

    End Sub

    Private m_threadRunning As Boolean
    Private Enum RezeptModus
        Laden
        Speichern
    End Enum

    Private Sub RezeptSQL(modus As RezeptModus, Rezeptname As String, Segment As Integer)

    End Sub

    Private Sub Rezept_Threaded(ByVal parameter As Object)

    End Sub

    Private m_rezeptSchalterClicked As Boolean
    Private m_lock As Object

    Public Sub RezeptSchalter_Threaded(ByVal parameter As Object)

    End Sub

    Public Sub RezeptSchalterClick_SQL(ByVal rezeptFunktion As CRezeptSchalter.SchalterFunktion, ByVal segment As Integer, ByVal bildIndex As Integer,
                                           ByVal feldNummer As Integer, ByVal feldName As String, ByVal overwriteMode As OverwriteRecipeMode)

    End Sub

    Private Sub RezeptSchalter_Aktion(ByVal rezeptFunktion As CRezeptSchalter.SchalterFunktion, ByVal segment As Integer, ByVal bildIndex As Integer,
                                          ByVal feldNummer As Integer, ByVal feldName As String, ByVal overwriteMode As OverwriteRecipeMode)

    End Sub

    Private Sub LoadSQL(Rezeptname As String, Segment As Integer)

    End Sub

    Private Sub SaveSQL(Rezeptname As String, Segment As Integer)

    End Sub

    Private Sub DeleteSQL(Rezeptname As String, Segment As Integer)

    End Sub

    Private Function CreateOrAlterTable() As Boolean


        Return True
    End Function

    Private m_params() As List(Of IDbDataParameter)

    Private m_lastTableName As String

    Private Function GetRecipeNames(segment As Integer) As String()

        Return Nothing
    End Function

#End Region

#End Region

End Class
