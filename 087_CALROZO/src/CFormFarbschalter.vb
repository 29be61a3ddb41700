' Draws a color-switch fill into a shared background bitmap. Aktualisieren turns a process value
' into an index into a 16-entry color table and sets NeedUpdate and the global
' GlbFormFarbschalterGeändert flag. Fill or FillForce later paint with that color, either along
' the point pairs set through Pixel or, when there are none, at the single pixel X, Y. m_Arbeitet
' keeps a second fill from starting while one runs; once the drawing step has run or failed, it is
' cleared and Füllen is raised. The target bitmap must be passed with SetzeHintergrundbild before
' filling, and the control itself starts with zero size.
Imports System
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports MySql.Data.MySqlClient
Imports System.IO.Ports


Public Class CFormFarbschalter
    Inherits CSteuerelement


    ''' <summary>
    ''' Sixteen fill colors, indices 0 to 15. Aktualisieren clamps the index to the bounds of
    ''' whatever array is currently stored here.
    ''' </summary>
    Private m_Füllfarben(15) As Color

    ' Position, auf die alle Füllaktionen angewendet werden
    Private m_PosX As Integer
    Private m_PosY As Integer

    ' Hintergrundbild des Farbschalters, in das die Füllung vorgenommen wird
    Private m_Hintergrundbild As Bitmap

    ' Index der Füllfarbe
    Private m_Farbindex As Integer
    ''' <summary>
    ''' Set by Fill and FillForce before drawing and cleared afterwards. While it is True, further
    ''' fill calls return at once and Aktualisieren takes no new value.
    ''' </summary>
    Private m_Arbeitet As Boolean = False

    Private m_NeedUpdate As Boolean = False
    ''' <summary>
    ''' False until the first Aktualisieren, which then takes the value even if it equals PVWert.
    ''' </summary>
    Private m_bInitialFill As Boolean = False

    Private bc As Color

    ''' <summary>
    ''' Point list from Pixel, read in pairs. m_graphics and m_pen are fields so that the Finally
    ''' block can dispose them if drawing throws.
    ''' </summary>
    Dim m_Points() As Point
    Dim m_graphics As Graphics
    Dim m_pen As Pen

    ''' <summary>
    ''' Raised after a fill has run, including one whose drawing threw.
    ''' </summary>
    Event Füllen(ByVal sender As Object, ByVal e As System.EventArgs)

    ' Füllalgorithmus
    Protected Sub FloodFill()
        Try
            ' Without a target bitmap nothing is drawn. Exit Sub leaves after the Finally block,
            ' so the lines after End Try do not run.
            If m_Hintergrundbild Is Nothing Then
                Exit Sub

            End If

            ' With points set, each pair (i, i+1) becomes one stroke. A single or trailing
            ' unpaired point is never drawn; for example, five points give the pairs 0-1 and 2-3
            ' only.
            If Not m_Points Is Nothing AndAlso m_Points.Length > 0 Then
                Dim b As Color
                ' An index outside the color array throws here. The Catch absorbs the exception,
                ' and the flag reset and the event below still run.
                b = m_Füllfarben(m_Farbindex)
                m_pen = New Pen(b)
                m_pen.Width = 1

                ' Locking the bitmap keeps other code that locks the same object from using it
                ' while the Graphics is open.
                SyncLock m_Hintergrundbild
                    m_graphics = Graphics.FromImage(m_Hintergrundbild)


                    For i As Int32 = 0 To m_Points.Length - 2 Step 2

                        ' Same X and same Y fill exactly one pixel with a 1x1 rectangle; same X
                        ' alone draws a vertical line.
                        If m_Points(i).X = m_Points(i + 1).X Then




                            If m_Points(i).Y = m_Points(i + 1).Y Then

                                Using br As New SolidBrush(b)
                                    m_graphics.FillRectangle(br, m_Points(i).X, m_Points(i).Y, 1, 1)
                                End Using
                            Else
                                m_graphics.DrawLine(m_pen, m_Points(i).X, m_Points(i).Y, m_Points(i).X, m_Points(i + 1).Y)
                            End If

                        Else

                            ' Any other pair is drawn as a straight line between its two points
                            ' with the 1-pixel pen.
                            m_graphics.DrawLine(m_pen, m_Points(i).X, m_Points(i).Y, m_Points(i + 1).X, m_Points(i + 1).Y)
                        End If


                    Next

                    m_pen.Dispose()
                    m_pen = Nothing
                    m_graphics.Dispose()
                    m_graphics = Nothing
                End SyncLock


            Else

                ' With no points, only the single pixel at X, Y is colored.
                Dim b As Color
                b = m_Füllfarben(m_Farbindex)

                m_pen = New Pen(b)
                m_pen.Width = 1


                SyncLock m_Hintergrundbild
                    m_graphics = Graphics.FromImage(m_Hintergrundbild)

                    Using br As New SolidBrush(b)
                        m_graphics.FillRectangle(br, X, Y, 1, 1)
                    End Using

                    m_pen.Dispose()
                    m_pen = Nothing
                    m_graphics.Dispose()
                    m_graphics = Nothing
                End SyncLock

            End If



        Catch ex As Exception

        Finally

            ' These are normally already Nothing; the checks release the objects when an exception
            ' left them open.
            If Not m_graphics Is Nothing Then
                m_graphics.Dispose()
                m_graphics = Nothing
            End If
            If Not m_pen Is Nothing Then
                m_pen.Dispose()
                m_pen = Nothing
            End If


        End Try

        ' Reached after a completed or a failed draw, so Fill and FillForce accept calls again.
        m_Arbeitet = False

        RaiseEvent Füllen(Me, New EventArgs)

    End Sub


    ''' <summary>
    ''' Repaints with the current m_Farbindex, for example after Pixel, X/Y or the bitmap changed.
    ''' Returns immediately while a fill is running.
    ''' </summary>
    Public Sub FillForce()
        ' Ausgabe des Hintergrundbildes inklusive Füllung
        ' Größe des Hintergrundbildes soll bereits der des Steuerelementes entsprechen.
        If m_Arbeitet Then
            Exit Sub
        End If
        m_Arbeitet = True


        FloodFill()
    End Sub


    ''' <summary>
    ''' Stores FarbIndex and draws with it. The drawing target is the bitmap given to
    ''' SetzeHintergrundbild.
    ''' </summary>
    Public Sub Fill(ByVal FarbIndex As Integer, ByRef HintergrundBild As Bitmap)
        ' Ausgabe des Hintergrundbildes inklusive Füllung
        ' Größe des Hintergrundbildes soll bereits der des Steuerelementes entsprechen.
        If m_Arbeitet Then
            Exit Sub
        End If
        m_Arbeitet = True

        m_Farbindex = FarbIndex
        FloodFill()
    End Sub

    Public Sub New()
        Me.Size = New Size(0, 0)
    End Sub

    Dim pr_Offset_Array As Integer = 0

    Public Property ArrayItem() As Integer
        Get
            Return pr_Offset_Array

        End Get
        Set(ByVal Value As Integer)
            ' Negative offsets are stored as 0.
            If Value < 0 Then Value = 0
            pr_Offset_Array = Value
        End Set
    End Property
    ''' <summary>
    ''' Derives the color index: value plus Offset, then times Faktor when it is nonzero, then
    ''' clamped. Example: raw 7, Offset 2 and Faktor 0.5 give 9 * 0.5 = 4.5, which CInt rounds to
    ''' the even 4.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Try
            Dim lWert As Integer
            Dim pMaxWert As Short
            Dim pMinWert As Short

            lWert = CInt(LesePVA(PVADResse))

            ' CShort throws for values outside -32768..32767; the Catch then leaves the state
            ' unchanged.
            pMaxWert = CShort(LesePVA(MaxAdresse))
            pMinWert = CShort(LesePVA(MinAdresse))

            'Offset hinzurechnen
            lWert += Offset

            'Multiplikation mit dem Faktor
            If Faktor <> 0 Then lWert = CInt(lWert * Faktor)

            ' The min and max limits apply only when their address has bits assigned.
            If MinAdresse.BitAnzahl > 0 AndAlso lWert < pMinWert Then lWert = CInt(pMinWert)
            If MaxAdresse.BitAnzahl > 0 AndAlso lWert > pMaxWert Then lWert = CInt(pMaxWert)

            ' Final clamp to the color table, so with 16 colors a value of 30 becomes 15 and -3
            ' becomes 0.
            If lWert > m_Füllfarben.GetUpperBound(0) Then lWert = m_Füllfarben.GetUpperBound(0)
            If lWert < m_Füllfarben.GetLowerBound(0) Then lWert = m_Füllfarben.GetLowerBound(0)

            ' The first call always takes the value. Later calls take it only when it differs from
            ' PVWert, no fill is running and AbortFill is off. Nothing is drawn here: the index is
            ' stored and the update flags are set.
            If Not m_bInitialFill Or (Not lWert = PVWert And Not m_Arbeitet And Not AbortFill) Then
                PVWert = lWert
                m_Farbindex = lWert

                ' destination image must change
                GlbFormFarbschalterGeändert = True
                NeedUpdate = True
                If Not m_bInitialFill Then m_bInitialFill = True

            End If

        Catch ex As Exception
            Dim st As String = ex.ToString
            st = st
        End Try
    End Sub


    ''' <summary>
    ''' Set by Aktualisieren when the index changed; this class never clears it itself.
    ''' </summary>
    Public Property NeedUpdate() As Boolean
        Get
            Return m_NeedUpdate
        End Get
        Set(ByVal v As Boolean)
            m_NeedUpdate = v
        End Set
    End Property


    ''' <summary>
    ''' Flat list of point pairs for FloodFill. The array is kept by reference, not copied.
    ''' </summary>
    Public Property Pixel() As Point()
        Get
            Return m_Points
        End Get
        Set(ByVal Value() As Point)
            m_Points = Value

        End Set
    End Property
    Public ReadOnly Property Arbeitet() As Boolean
        Get
            Return m_Arbeitet
        End Get
    End Property

    ''' <summary>
    ''' This pixel is colored when Pixel is empty or Nothing.
    ''' </summary>
    Public Property X() As Integer
        Get
            Return m_PosX
        End Get
        Set(ByVal Value As Integer)
            m_PosX = Value
        End Set
    End Property
    Public Property Y() As Integer
        Get
            Return m_PosY
        End Get
        Set(ByVal Value As Integer)
            m_PosY = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the table changes both the colors and the clamping range used in Aktualisieren.
    ''' </summary>
    Public Property Füllfarben() As Color()
        Get
            Return m_Füllfarben
        End Get
        Set(ByVal Value() As Color)
            m_Füllfarben = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps a reference to the caller's bitmap, so fills draw directly into it.
    ''' </summary>
    Public Sub SetzeHintergrundbild(ByRef Hintergrundbild As Bitmap)
        m_Hintergrundbild = Hintergrundbild
    End Sub



End Class
