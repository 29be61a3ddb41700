' Holds the print attributes of one label text as plain fields behind properties: placement, size,
' layer, rotation angle, alignment, text, colour and font. The properties store and return values
' without validating or converting them. The language property is the exception, because it passes
' straight through to the project-wide current language in ModGlobal, so all instances share it.
' Drucke has an empty body, so calling it draws nothing.
Imports System.Drawing

Public Class CBezeichnungDruck
    Dim bMouseDown As Boolean
    Dim m_TextParameter As Integer
    Dim m_Schriftarten As String
    Dim m_Schriftgröße As Integer
    Dim m_Text As String
    Dim m_Vordergrund As Color
    ''' <summary>
    ''' Alignment is 0 until Ausrichtung is set, and this class gives no meaning to any of its
    ''' values.
    ''' </summary>
    Dim m_iAusrichtung As Integer = 0

    Dim m_LayerNR As Byte
    Dim m_TextWinkel As Integer
    Dim m_Location As Point
    Dim m_Size As Size
    Dim m_font As Font

    ''' <summary>
    ''' Stays Nothing until a caller assigns an array, and nothing in this class fills or reads it.
    ''' </summary>
    Public FieldFontEx() As ModGlobal.StructFieldFontEx

    Public Property Location() As Point
        Get
            Return m_Location
        End Get
        Set(ByVal Value As Point)
            m_Location = Value
        End Set
    End Property

    Public Property Size() As Size
        Get
            Return m_Size
        End Get
        Set(ByVal Value As Size)
            m_Size = Value
        End Set
    End Property

    Public Property LayerNR() As Byte
        Get
            Return m_LayerNR
        End Get
        Set(ByVal Value As Byte)
            m_LayerNR = Value
        End Set
    End Property

    ''' <summary>
    ''' The angle is stored exactly as given, with no range check, so 370 stays 370 and is not
    ''' reduced to 10.
    ''' </summary>
    Public Property TextWinkel() As Integer
        Get
            Return m_TextWinkel
        End Get
        Set(ByVal Value As Integer)
            m_TextWinkel = Value
        End Set
    End Property

    Public Property Ausrichtung() As Integer
        Get
            Return m_iAusrichtung
        End Get
        Set(ByVal Value As Integer)
            m_iAusrichtung = Value
        End Set
    End Property


    '****************************************************************
    '*          S P R A C H E   des   E L E M E N T S
    Public Property Feldtext() As String
        Get
            Return m_Text
        End Get
        Set(ByVal newValue As String)
            m_Text = newValue
        End Set
    End Property

    Public Property Textparameter() As Integer
        Get
            Return m_TextParameter
        End Get
        Set(ByVal newValue As Integer)
            m_TextParameter = newValue
        End Set
    End Property

    Public Property Vordergrundfarbe() As Color
        Get
            Return m_Vordergrund
        End Get
        Set(ByVal newValue As Color)
            m_Vordergrund = newValue
        End Set
    End Property

    ''' <summary>
    ''' Uses ModGlobal.Projekt.AktuelleSprache instead of an instance field, so setting it on one
    ''' object changes the language that every other object and the rest of the program see.
    ''' </summary>
    Public Property Sprache() As Integer
        Get
            Return ModGlobal.Projekt.AktuelleSprache
        End Get
        Set(ByVal newValue As Integer)
            ModGlobal.Projekt.AktuelleSprache = newValue
        End Set
    End Property

    Public Property Schriftgröße() As Integer
        Get
            Return m_Schriftgröße
        End Get
        Set(ByVal newValue As Integer)
            m_Schriftgröße = newValue
        End Set
    End Property

    Public Property Schriftart() As String
        Get
            Return m_Schriftarten
        End Get
        Set(ByVal newValue As String)
            m_Schriftarten = newValue
        End Set
    End Property

    ''' <summary>
    ''' This Font object is stored separately from Schriftart and Schriftgröße, and setting one does
    ''' not update the others, so callers must keep them consistent.
    ''' </summary>
    Public Property Font() As Font
        Get
            Return m_font
        End Get
        Set(ByVal newValue As Font)
            m_font = newValue
        End Set
    End Property

    ''' <summary>
    ''' Takes a Graphics but has an empty body, so the surface is left unchanged.
    ''' </summary>
    Public Sub Drucke(ByVal g As Graphics)
    End Sub
End Class
