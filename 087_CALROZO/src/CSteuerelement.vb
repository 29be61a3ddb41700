' Base class for the field controls of a Windows CE runtime form. Each field holds its
' configuration: PVADR addresses for value, status, min and max, scaling, layer, texts and
' grouping. It also shares helpers for reading and writing a status word and for drawing.
' UpdateStatus reads the status word into Status, and IsEnabled and DrawInactive then decide from
' that cached copy. The Rounded setter checks the rounding level against the control size and
' builds a region held in RGN, which ClearRegion or RemoveRegion later delete. Mouse events copy
' pointer state into globals, and SetMouseDownStatus and SetMouseUpStatus set and clear bit 15 of
' a status word that several pressed fields may share.
Imports Microsoft.WindowsCE.Forms
Imports System.Drawing
Imports System.Drawing.Imaging


Public MustInherit Class CSteuerelement
    Inherits Control


    ''' <summary>
    ''' Each concrete field must supply its own refresh routine; no code in this base class calls
    ''' it.
    ''' </summary>
    Mustoverride Sub Aktualisieren()

#Region "Scriptspezifische Variablen"
    Private m_Geändert_durchScript As Boolean
    ''' <summary>
    ''' Setting this True suspends layout and setting it False resumes it on every assignment, so
    ''' script code should pair a True with a later False.
    ''' </summary>
    Public Property Geändert_durchScript As Boolean
        Get
            Return m_Geändert_durchScript
        End Get
        Set(value As Boolean)
            m_Geändert_durchScript = value
            If value = TRUE Then
                Me.SuspendLayout()
            Else
                Me.ResumeLayout()
            End If
        End Set
    End Property

    Private m_FieldgroupableBlocked As Boolean
    Public Property FieldgroupableBlocked As Boolean
        Get
            Return m_FieldgroupableBlocked
        End Get
        Set(value As Boolean)
            m_FieldgroupableBlocked = value
        End Set
    End Property

    Public Property TouchDownHandled As Boolean
        Get
            Return m_touchDownHandled
        End Get
        Set(value As Boolean)
            m_touchDownHandled = value
        End Set
    End Property

    Public Property TouchUpHandled As Boolean
        Get
            Return m_touchUpHandled
        End Get
        Set(value As Boolean)
            m_touchUpHandled = value
        End Set
    End Property

    Public Property TouchMoveHandled As Boolean
        Get
            Return m_touchMoveHandled
        End Get
        Set(value As Boolean)
            m_touchMoveHandled = value
        End Set
    End Property

    Public Property ChangedFlag As Boolean
        Get
            Return m_Changedflag
        End Get
        Set(value As Boolean)
            m_Changedflag = value
        End Set
    End Property


#End Region

    Private m_FeldTyp As Integer
    ''' <summary>
    ''' 0 is the default; the value is only stored here and read back through Passwort.
    ''' </summary>
    Private m_iPasswort As Byte = 0
    Private m_bEingabefeld As Boolean = False
    Private m_LayerNR As Byte
    ''' <summary>
    ''' Eight entries, indices 0 to 7; the iFeldtexte setter replaces the whole array reference, so
    ''' the length can differ afterwards.
    ''' </summary>
    Private m_iTexte(7) As Integer
    Private m_InfoText As Integer
    Private dn As Boolean

    Public Property iFeldtexte() As Integer()
        Get
            Return m_iTexte

        End Get
        Set(ByVal value As Integer())
            m_iTexte = value
        End Set
    End Property

    Public Property InfoText() As Integer
        Get
            Return m_InfoText

        End Get
        Set(ByVal value As Integer)
            m_InfoText = value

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


    Public Property Bild_Offset_verwenden() As Integer
        Get
            Return m_Bild_Offset_verwenden
        End Get
        Set(Value As Integer)
            m_Bild_Offset_verwenden = Value
        End Set
    End Property
    Public Property Bild_Offset_GR() As Byte
        Get
            Return m_Bild_Offset_gr
        End Get
        Set(Value As Byte)
            m_Bild_Offset_gr = Value
        End Set
    End Property

    Public Property Bild_Offset_PV() As Byte
        Get
            Return m_Bild_Offset_pv
        End Get
        Set(Value As Byte)
            m_Bild_Offset_pv = Value
        End Set
    End Property

    Public Property Bild_Offset_Array() As Integer
        Get
            Return m_Bild_Offset_array
        End Get
        Set(Value As Integer)
            m_Bild_Offset_array = Value
        End Set
    End Property

    Public Property ContainerNR() As Integer
        Get
            Return m_ContainerNr
        End Get
        Set(ByVal Value As Integer)
            m_ContainerNr = Value
        End Set
    End Property

    Public Property Eingabefeld() As Boolean
        Get
            Return m_bEingabefeld
        End Get
        Set(ByVal Value As Boolean)
            m_bEingabefeld = Value
        End Set
    End Property

    Public Property Passwort() As Byte
        Get
            Return m_iPasswort
        End Get
        Set(ByVal Value As Byte)
            m_iPasswort = Value
        End Set
    End Property


#Region "PV_Adressen und Wertespeicherung"

    Private m_Bildnummer As Integer
    Private m_Feldnummer As Integer
    Private m_Feldname As String
    Protected m_FüNull As Byte

    Public Property Bildnummer() As Integer
        Get
            Return m_Bildnummer
        End Get
        Set(ByVal Value As Integer)
            m_Bildnummer = Value
        End Set
    End Property


    Public Property Feldnummer() As Integer
        Get
            Return m_Feldnummer
        End Get
        Set(ByVal Value As Integer)
            m_Feldnummer = Value
        End Set
    End Property


    Public Property Feldname() As String
        Get
            Return m_Feldname
        End Get
        Set(ByVal Value As String)
            m_Feldname = Value
        End Set
    End Property

    Private m_PVADResse As PVADR
    ''' <summary>
    ''' The code treats a BitAnzahl of 0 on this address as "no status word"; every status method
    ''' below checks BitAnzahl before reading.
    ''' </summary>
    Private m_statusAdresse As PVADR
    Private m_MinAdresse As PVADR
    Private m_MaxAdresse As PVADR
    ''' <summary>
    ''' The value is held as a Double but exposed as an Integer; the setter only accepts Integer, so
    ''' the stored value stays whole.
    ''' </summary>
    Private m_PVWert As Double

    Public Property PVWert() As Integer
        Get
            Return CInt(m_PVWert)
        End Get
        Set(ByVal Value As Integer)
            m_PVWert = Value
        End Set
    End Property

    Public Property PVADResse() As PVADR
        Get
            Return m_PVADResse
        End Get
        Set(ByVal Value As PVADR)
            m_PVADResse = Value
        End Set
    End Property

    Public Property MinAdresse() As PVADR
        Get
            Return m_MinAdresse
        End Get
        Set(ByVal Value As PVADR)
            m_MinAdresse = Value
        End Set
    End Property

    Public Property MaxAdresse() As PVADR
        Get
            Return m_MaxAdresse
        End Get
        Set(ByVal Value As PVADR)
            m_MaxAdresse = Value
        End Set
    End Property

    Public Property StatusAdresse() As PVADR
        Get
            Return m_statusAdresse
        End Get
        Set(ByVal Value As PVADR)
            m_statusAdresse = Value
        End Set
    End Property

    'Problem bei Feldern mit mehereren Bits/Bytes/Feldern --> für hex/bin nicht nötig, da nur 1 bit benötigt wird

    Public Overridable Property FüNull() As Byte
        Get
            Return m_FüNull
        End Get
        Set(ByVal Value As Byte)
            m_FüNull = Value
        End Set
    End Property


    Public Property Feldtyp() As Integer
        Get
            Return m_FeldTyp
        End Get
        Set(ByVal Value As Integer)
            m_FeldTyp = Value
        End Set
    End Property


    ''' <summary>
    ''' The defaults Faktor 1 and Offset 0 make IndexSetzen map PVWert to itself before clamping.
    ''' </summary>
    Private m_Faktor As Decimal = 1
    Private m_Offset As Integer = 0


    ''' <summary>
    ''' Faktor Listenfelder
    ''' </summary>
    Public Property Faktor() As Decimal
        Get
            Return m_Faktor
        End Get
        Set(ByVal Value As Decimal)
            m_Faktor = Value
        End Set
    End Property


    Public Property Offset() As Integer
        Get
            Return m_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Offset = Value
        End Set
    End Property


    Private m_TextWinkel As Integer

    Public Property TextWinkel() As Integer
        Get
            Return m_TextWinkel
        End Get
        Set(ByVal Value As Integer)
            m_TextWinkel = Value
        End Set

    End Property

    Private m_NurAlsProtokollFeld As Boolean

#End Region

    Private m_Transparent As Boolean
    Property NurAlsProtokollFeld() As Boolean
        Get
            Return m_NurAlsProtokollFeld
        End Get
        Set(ByVal Value As Boolean)
            m_NurAlsProtokollFeld = Value
        End Set
    End Property

    Public Property Transparent() As Boolean
        Get
            Return m_Transparent
        End Get
        Set(ByVal Value As Boolean)
            m_Transparent = Value
        End Set
    End Property

    Private m_status As FieldStatus
    Public Property Status() As FieldStatus
        Get
            Return m_status

        End Get
        Set(ByVal value As FieldStatus)
            m_status = value
        End Set
    End Property

    Private m_bmpParent As Bitmap = Nothing
    Private m_bmpHandleParent As IntPtr
    ''' <summary>
    ''' Only the reference is kept; the class never copies or disposes the bitmap.
    ''' </summary>
    Public Overridable Property Hintergrundbild() As Bitmap
        Get
            Return m_bmpParent
        End Get
        Set(ByVal value As Bitmap)
            m_bmpParent = value
        End Set
    End Property

    Public Property BackgroundHandle() As IntPtr
        Get
            Return m_bmpHandleParent
        End Get
        Set(ByVal value As IntPtr)
            m_bmpHandleParent = value
        End Set
    End Property


#Region "Structure"


#End Region

#Region "Region"
    ''' <summary>
    ''' Region handle passed to RoundedRegionPre and DeleteRegion; IntPtr.Zero means no region has
    ''' been built.
    ''' </summary>
    Public RGN As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Deletes the region only while a rounding level is active and a handle is set; RemoveRegion
    ''' below skips the rounding check.
    ''' </summary>
    Public Sub ClearRegion()
        If Me.Rounded > 0 Then
            If RGN.ToInt32 <> 0 Then
                DeleteRegion(Me, RGN)
            End If
        End If
    End Sub


    Dim m_Rounded As Integer = 0

    Public Property Rounded() As Integer
        Get
            Return m_Rounded

        End Get
        Set(ByVal Value As Integer)
            ' The value is stored first so that the Rounded getter and RoundingInvalid see it. An
            ' invalid level resets it to 0. The region is built only on the first valid
            ' assignment; later valid assignments only change the stored level.
            m_Rounded = Value
            If Me.Rounded > 0 Then
                If Me.RoundingInvalid(Me.Rounded) = False Then
                    If Me.dn = False Then
                        RoundedRegionPre(Me, Me.Rounded, RGN)
                        Me.dn = True
                    End If
                Else
                    m_Rounded = 0
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Checks the level against the smaller side of the control. Levels 1, 2 and 3 need at least
    ''' 16, 32 and 60 pixels, level 4 is always accepted, and any other value, including 0, is
    ''' invalid. Example: on a 40x20 control, level 2 compares height 20 with 32 and returns True.
    ''' </summary>
    Protected Function RoundingInvalid(ByVal rounding As Integer) As Boolean
        If Me.Height > Me.Width Then
            Select Case rounding
                Case 1
                    Return Me.Width < 16
                Case 2
                    Return Me.Width < 32
                Case 3
                    Return Me.Width < 60
                Case 4
                    Return False
                Case Else
                    Return True
            End Select
        Else
            Select Case rounding
                Case 1
                    Return Me.Height < 16
                Case 2
                    Return Me.Height < 32
                Case 3
                    Return Me.Height < 60
                Case 4
                    Return False
                Case Else
                    Return True
            End Select
        End If
    End Function

#End Region

    Dim m_GroupMode As Integer = 0

    Public Property GroupMode() As Integer
        Get
            Return m_GroupMode

        End Get
        Set(ByVal Value As Integer)
            m_GroupMode = Value
        End Set
    End Property
    Dim m_GroupMode_Choosen As Boolean = False

    Public Property GroupMode_Choosen() As Boolean
        Get
            Return m_GroupMode_Choosen
        End Get
        Set(ByVal Value As Boolean)
            m_GroupMode_Choosen = Value
        End Set
    End Property
    Dim m_GroupMode_Rectangle As Boolean = False

    Public Property GroupMode_Rectangle() As Boolean
        Get
            Return m_GroupMode_Rectangle
        End Get
        Set(ByVal Value As Boolean)
            m_GroupMode_Rectangle = Value
        End Set
    End Property

    Dim m_Effects As Integer = 0
    Public Property Effects() As Integer
        Get
            Return m_Effects
        End Get
        Set(ByVal Value As Integer)
            m_Effects = Value
        End Set
    End Property

#Region "ScriptEx"
    Dim m_Changedflag As Boolean = False


#End Region


    ''' <summary>
    ''' Interface to script
    ''' </summary>
    Public ReadOnly Property GetForeColor As Integer
        Get
            Dim c As Color = ForeColor
            Dim colorArr() As Byte
            Dim colorVal As Integer = c.ToArgb
            Dim tmpColor(3) As Byte

            ' On a little-endian device GetBytes yields the bytes in the order blue, green, red,
            ' alpha, so index 2 is red and index 0 is blue.
            colorArr = BitConverter.GetBytes(colorVal)
            colorArr(3) = 0

            ' The bytes are copied in reverse order into a new array whose fourth byte stays 0.
            ' ToInt32 then puts red in the least significant byte.
            tmpColor(0) = colorArr(2)
            tmpColor(1) = colorArr(1)
            tmpColor(2) = colorArr(0)

            Return BitConverter.ToInt32(tmpColor, 0)

        End Get
    End Property
    Dim m_touchDownHandled As Boolean = FALSE
    Dim m_touchUpHandled As Boolean = FALSE
    Dim m_touchMoveHandled As Boolean = FALSE
    Dim m_multitouchEnabled As Boolean = FALSE
    Dim p_TouchDisabled As Boolean = FALSE

    Public FieldFontEx() As StructFieldFontEx
    ''' <summary>
    ''' Lets outside code raise this control's Click event as if the user had clicked it.
    ''' </summary>
    Public Overridable Sub RaiseOnClick()
        OnClick(New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Empty hooks for derived fields; the base class itself does nothing on down, move or up.
    ''' </summary>
    Public Overridable Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Public Overridable Sub ProcessMoveEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Public Overridable Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    ''' <summary>
    ''' Marks the field as pressed by setting bit 15 of its status word. This runs only for status
    ''' addresses of at least 16 bits, and any exception is swallowed.
    ''' </summary>
    Public Sub SetMouseDownStatus()
        Try
            If Me.StatusAdresse.BitAnzahl >= 16 Then
                Dim GR As Short = Me.StatusAdresse.GR
                Dim PV As Short = Me.StatusAdresse.PV
                Dim b As Short = Convert.ToInt16(LesePVA(Me.StatusAdresse))
                ' Writes only when the bit is still clear, so a repeated press causes no extra
                ' write.
                If IsBit16(b, 15) = False Then
                    SchreibePVA(StatusAdresse, SetBit16(b, 15))
                End If
                ' The field is registered as pressed even when the bit was already set;
                ' SetMouseUpStatus relies on that list.
                If Not fr Is Nothing Then fr.AddPressedField(Me)
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Clears bit 15 of the status word on release, but only when no other pressed field uses the
    ''' same GR/PV status address.
    ''' </summary>
    Public Sub SetMouseUpStatus()
        Try
            If Me.StatusAdresse.BitAnzahl >= 16 Then
                Dim GR As Short = Me.StatusAdresse.GR
                Dim PV As Short = Me.StatusAdresse.PV

                Dim b As Short = Convert.ToInt16(LesePVA(Me.StatusAdresse))
                Dim found As Boolean = False
                Dim cnt As Integer
                ' The field removes itself from the pressed list before the scan, so the scan
                ' finds only other fields.
                If Not fr Is Nothing Then
                    fr.RemovePressedField(Me)
                    If Not fr.PressedFields Is Nothing Then
                        ' The scan stops at the first pressed field with a non-empty status
                        ' address that matches both GR and PV. Example: two buttons share one
                        ' status word; releasing the first leaves bit 15 set, and releasing the
                        ' second clears it.
                        For cnt = 0 To fr.PressedFields.Count - 1
                            If Not fr.PressedFields(cnt) Is Nothing Then
                                If fr.PressedFields(cnt).StatusAdresse.BitAnzahl > 0 Then
                                    With fr.PressedFields(cnt).StatusAdresse
                                        If .GR = GR AndAlso .PV = PV Then
                                            found = True
                                            Exit For
                                        End If
                                    End With
                                End If
                            End If
                        Next
                    End If
                End If
                ' When fr is Nothing, found stays False and the bit is cleared straight away.
                If Not found Then 'Nur wenn alle PressedFields mit dieser Status-Adresse auf UP sind
                    If IsBit16(b, 15) = True Then
                        SchreibePVA(StatusAdresse, ClearBit16(b, 15))
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Uses the field name as the column header, or falls back to "ViNr_" plus the field number
    ''' when the name is Nothing or empty. Example: field 12 without a name gives "ViNr_12".
    ''' </summary>
    Public Function GetProtokollHeader() As String
        If m_Feldname IsNot Nothing AndAlso m_Feldname <> String.Empty Then
            Return m_Feldname
        Else
            Return "ViNr_" & m_Feldnummer.ToString
        End If
    End Function

    ''' <summary>
    ''' Reads the status word and decodes its low five bits into Status. Nothing changes when there
    ''' is no status address or the read throws.
    ''' </summary>
    Public Sub UpdateStatus()
        Dim GR, PV As Short
        Dim status As FieldStatus
        Dim wrt As Short
        Try
            If Me.StatusAdresse.BitAnzahl > 0 Then
                GR = Me.StatusAdresse.GR
                PV = Me.StatusAdresse.PV
                wrt = Convert.ToInt16(LesePVA(Me.StatusAdresse))
                ' Each flag is one bit: 1 Disabled, 2 Activate, 4 Invisible, 8 Inactive, 16
                ' DisabledAndInactive. Example: a word of 9 sets Disabled and Inactive.
                status.Disabled = ((wrt And 1) = 1)
                status.Activate = ((wrt And 2) = 2)
                status.Invisible = ((wrt And 4) = 4)
                status.Inactive = ((wrt And 8) = 8)
                status.DisabledAndInactive = ((wrt And 16) = 16)
                Me.Status = status
                ' This method only hides the control; clearing the Invisible bit does not make it
                ' visible again here.
                If Me.Status.Invisible And Me.Visible Then
                    Me.Visible = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Decides from the Status cached by UpdateStatus, not from a fresh read. A field without a
    ''' status address always counts as enabled.
    ''' </summary>
    Public Function IsEnabled() As Boolean
        If Me.StatusAdresse.BitAnzahl > 0 Then
            If m_status.Disabled = True OrElse m_status.DisabledAndInactive OrElse m_status.Invisible = True Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clamps PVWert into MinValue..MaxValue and writes the clamped value back to PVWert before
    ''' returning it as a Short.
    ''' </summary>
    Protected Function PVWertPrüfen(ByVal MinValue As Integer, ByVal MaxValue As Integer) As Short
        If Me.PVWert < MinValue Then Me.PVWert = MinValue
        If Me.PVWert > MaxValue Then Me.PVWert = MaxValue
        Return CShort(Me.PVWert)
    End Function
    ''' <summary>
    ''' Maps the current value to an index into arr. The value is scaled by Faktor and shifted by
    ''' Offset, then capped at the largest value the address bit count can hold. It is then capped
    ''' at the last array index, and negatives become 0.
    ''' </summary>
    Protected Overridable Function IndexSetzen(ByVal arr As Array) As Short
        ' A Faktor of 0 is replaced by 1 on the field itself, so the change stays after this call.
        If Me.Faktor = 0 Then Me.Faktor = 1 'Schutz vor Faktor 0
        ' The result passes through Single here, unlike the other overload. Example: PVWert 3,
        ' Faktor 2 and Offset 1 give 7.
        Dim iValue As Decimal = CSng((Me.PVWert * Me.Faktor) + Me.Offset)
        ' 2 ^ BitAnzahl - 1 is the largest unsigned value of that width. Example: with 2 bits, 7
        ' is capped at 3.
        If Convert.ToDouble(iValue) > 2 ^ Me.PVADResse.BitAnzahl - 1 Then iValue = 2 ^ Me.PVADResse.BitAnzahl - 1
        ' Continuing the example, an array of length 10 leaves 3 unchanged; an array of length 3
        ' would cap it at 2.
        If iValue >= arr.Length Then iValue = arr.Length - 1
        ' Decimal.ToInt16 truncates toward zero, so 2.7 becomes 2.
        If iValue < 0 Then iValue = 0 Else iValue = Decimal.ToInt16(iValue)
        Return Convert.ToInt16(iValue)
    End Function

    ''' <summary>
    ''' Same mapping as above, but capped at the upper bound of the given array dimension. It
    ''' returns 0 at once when the value address has no bits.
    ''' </summary>
    Protected Overridable Function IndexSetzen(ByVal arr As Array, ByVal dimension As Integer) As Short
        If Me.PVADResse.BitAnzahl = 0 Then Return 0
        If Me.Faktor = 0 Then Me.Faktor = 1 'Schutz vor Faktor 0
        Dim iValue As Decimal = (Me.PVWert * Me.Faktor) + Me.Offset
        If Convert.ToDouble(iValue) > 2 ^ Me.PVADResse.BitAnzahl - 1 Then iValue = 2 ^ Me.PVADResse.BitAnzahl - 1
        ' GetUpperBound already gives the last valid index, so no minus 1 is needed, unlike the
        ' Length check in the other overload.
        Dim iMaxVal As Integer = arr.GetUpperBound(dimension)
        If iValue > iMaxVal Then iValue = iMaxVal
        If iValue < 0 Then iValue = 0 Else iValue = Decimal.ToInt16(iValue)
        Return Convert.ToInt16(iValue)

    End Function

#Region "Scripting"
    Dim m_Bild_Offset_verwenden As Integer 'Wenn 1 wurde Bild_Offset_GR und Bild_Offset_PV gesetzt.
    Dim m_Bild_Offset_gr, m_Bild_Offset_pv As Byte 'Adressen nur befüllt, wenn m_Bild_Offset_verwenden=1
    Dim m_Bild_Offset_array As Integer 'Merker, welches Bild gesetzt wurde

#End Region
    Private m_ContainerNr As Integer

#Region "Standard_Grouped"


#End Region

    ''' <summary>
    ''' Fills the control with diagonal stripes and, for modes other than 0, a two-pen frame. Modus
    ''' 0, 1 and 2 pick gray, green, or orange and dark red.
    ''' </summary>
    Protected Sub DrawGrouped(ByVal g As Graphics, ByVal Modus As Integer)
        Dim br As SolidBrush = Nothing
        Dim color1 As Color
        Dim color2 As Color
        Try
            If Not g Is Nothing Then
                ' Each mode fixes a light outer color and a dark inner color.
                Select Case Modus
                    Case 0
                        color1 = Color.LightGray
                        color2 = Color.DarkGray
                    Case 1
                        color1 = Color.LightGreen
                        color2 = Color.DarkGreen
                    Case 2
                        color1 = Color.Orange
                        color2 = Color.DarkRed
                End Select
                Dim pen As New Pen(color1)
                Dim pen2 As New Pen(color2)
                'zebrastreifen
                Dim alternate As Boolean = False
                ' Stripes run from (0,cnt) to (cnt,0), so cnt must reach twice the larger side to
                ' cover the far corner. Example: on 30x20, cnt runs 0 to 60 in steps of 6, giving
                ' 11 lines.
                Dim maxS As Integer = Me.Width
                If Me.Height > maxS Then maxS = Me.Height
                Dim cnt As Integer
                For cnt = 0 To maxS * 2 Step 6
                    ' Modes 0 and 1 switch pens on each stripe; mode 2 and any other mode draw
                    ' both pens one pixel apart as a double line.
                    Select Case Modus
                        Case 0
                            If alternate = False Then
                                g.DrawLine(pen, 0, cnt, cnt, 0)
                            Else
                                g.DrawLine(pen2, 0, cnt, cnt, 0)
                            End If
                            alternate = Not (alternate)
                        Case 1
                            If alternate = False Then
                                g.DrawLine(pen, 0, cnt, cnt, 0)
                            Else
                                g.DrawLine(pen2, 0, cnt, cnt, 0)
                            End If
                            alternate = Not (alternate)
                        Case 2
                            g.DrawLine(pen, 0, cnt, cnt, 0)
                            g.DrawLine(pen2, 0, cnt + 1, cnt + 1, 0)
                        Case Else
                            g.DrawLine(pen, 0, cnt, cnt, 0)
                            g.DrawLine(pen2, 0, cnt + 1, cnt + 1, 0)
                    End Select
                Next
                ' The frame is skipped for mode 0 and for rounded controls, where a rectangle
                ' would cross the cut corners.
                Select Case Modus
                    Case 0
                    Case Else
                        If Me.Rounded = 0 Then
                            g.DrawRectangle(pen, 0, 0, Me.Width - 1, Me.Height - 1)
                            g.DrawRectangle(pen2, 1, 1, Me.Width - 3, Me.Height - 3)
                        End If

                End Select
                pen.Dispose()
                pen2.Dispose()
                pen = Nothing
                pen2 = Nothing
                color1 = Nothing
                color2 = Nothing
            End If
        Catch
        Finally
            If Not br Is Nothing Then
                br.Dispose()
                br = Nothing
            End If
        End Try

    End Sub

#Region "Standard_Dimmen"
    ''' <summary>
    ''' Darkens the whole control with a black overlay at alpha 120 when the cached status says
    ''' Inactive or DisabledAndInactive.
    ''' </summary>
    Protected Sub DrawInactive(ByVal g As Graphics)
        Dim br As SolidBrush = Nothing
        Try
            If Not g Is Nothing Then
                ' The Inactive check on this outer condition lets a status set by other code dim
                ' the field even without a status address.
                If Me.StatusAdresse.BitAnzahl > 0 OrElse Status.Inactive = True Then
                    If Status.Inactive = True OrElse Status.DisabledAndInactive Then
                        AlphaBlending.AlphaBlend(g, 0, 0, Me.Width, Me.Height, 120, 0, 0, 0)
                    End If
                End If
            End If
        Catch
        Finally
            If Not br Is Nothing Then
                br.Dispose()
                br = Nothing
            End If
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' The getter compares the VDF ValidOnlineValue of the field address with the last value seen.
    ''' On a difference it stores the new value and returns True, so each change is reported once
    ''' per read. The setter ignores its value.
    ''' </summary>
    Public Property ValueIsInvalid_Changed As Boolean
        Get
            If glb_Show_Value_is_Valid_in_Field = False Then Return False
            ' Reading this property changes BCK_ValueIsInvalid, so a second read right after a
            ' change returns False.
            If VDF(Me.PVADResse.GR, Me.PVADResse.PV).ValidOnlineValue <> Me.BCK_ValueIsInvalid Then
                Me.BCK_ValueIsInvalid = VDF(Me.PVADResse.GR, Me.PVADResse.PV).ValidOnlineValue
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            'nichts
        End Set
    End Property
    Private BCK_ValueIsInvalid As Boolean

    ''' <summary>
    ''' Reports an invalid online value only when the global display flag is on, the field has a
    ''' value address, the VDF Kopplung is between 1 and 9, and its Modus is not 4.
    ''' </summary>
    Function ValueIsInvalid() As Boolean
        If glb_Show_Value_is_Valid_in_Field = False Then Return False
        If Me.PVADResse.BitAnzahl > 0 Then
            If VDF(Me.PVADResse.GR, Me.PVADResse.PV).Kopplung > 0 And VDF(Me.PVADResse.GR, Me.PVADResse.PV).Kopplung < 10 Then
                If VDF(Me.PVADResse.GR, Me.PVADResse.PV).Modus <> 4 Then Return Not VDF(Me.PVADResse.GR, Me.PVADResse.PV).ValidOnlineValue
                Return FALSE
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' True only for an input field whose number equals the parent form's current input field
    ''' number. A parent of another type than frmRuntime makes DirectCast throw.
    ''' </summary>
    Protected Function IsCurrentInputField() As Boolean
        Return Eingabefeld AndAlso Not Me.Parent Is Nothing AndAlso DirectCast(Me.Parent, frmRuntime).AktuellesEingabeFeld_FeldNummer = Feldnummer
    End Function
    ''' <summary>
    ''' Draws the inconsistency image at (2,2) unless the computed size drops to 0 or less. The size
    ''' shrinks in proportion to the smaller side below 20 pixels. Example: w 10 and h 30 give a
    ''' factor of 0.5 and a size of 8.
    ''' </summary>
    Protected Sub DrawInvalidOnlineValue(ByVal g As Graphics, ByVal w As Integer, ByVal h As Integer, col As Color)
        Try

            Dim size As Integer = 16
            Dim preferedSize As Integer = 20
            If w < preferedSize OrElse h < preferedSize Then
                Dim factor As Double = Math.Min(w, h) / preferedSize
                size = CInt(size * factor)
            End If
            If size > 0 Then
                ' The image is drawn at its own size; the computed size only decides whether it is
                ' drawn at all.
                g.DrawImage(GetImageFromResource("PV_Inconsistency.png"), 2, 2)
            End If
        Catch
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Draws a three-pen frame that marks the current input field, either along rounded corners or
    ''' as three nested rectangles. Nothing is drawn when EingabeRahmenUnsichtbar is set.
    ''' </summary>
    Protected Sub DrawInputFrame(ByVal g As Graphics, ByVal w As Integer, ByVal h As Integer)

        Dim pen As Pen = Nothing
        Dim pen2 As Pen = Nothing
        Dim pen3 As Pen = Nothing
        Try
            If Not (EingabeRahmenUnsichtbar) Then

                ' glbCursorArt picks the outer, middle and inner colors; 0 and any value not
                ' listed give red, yellow and blue.
                Select Case glbCursorArt
                    Case Is = 1
                        pen = New Pen(Color.Black, 1)
                        pen2 = New Pen(Color.Gray, 1)
                        pen3 = New Pen(Color.White, 1)
                    Case Is = 2
                        pen = New Pen(Color.White, 1)
                        pen2 = New Pen(Color.White, 1)
                        pen3 = New Pen(Color.White, 1)
                    Case Is = 3
                        pen = New Pen(Color.Black, 1)
                        pen2 = New Pen(Color.Yellow, 1)
                        pen3 = New Pen(Color.Yellow, 1)
                    Case Is = 4
                        pen = New Pen(Color.Black, 1)
                        pen2 = New Pen(Color.Gray, 1)
                        pen3 = New Pen(Color.Green, 1)
                    Case Is = 5
                        pen = New Pen(Color.Blue, 1)
                        pen2 = New Pen(Color.Turquoise, 1)
                        pen3 = New Pen(Color.White, 1)
                    Case Is = 6
                        pen = New Pen(Color.White, 1)
                        pen2 = New Pen(Color.Turquoise, 1)
                        pen3 = New Pen(Color.Blue, 1)
                    Case Else '0
                        pen = New Pen(Color.Red, 1)
                        pen2 = New Pen(Color.Yellow, 1)
                        pen3 = New Pen(Color.Blue, 1)
                End Select

                ' A corner radius is derived from the smaller side. Levels 1, 2 and 3 cap it at 8,
                ' 16 and 30, and level 4 always uses half the side. Example: w 100, h 40, level 2
                ' gives d 40 and r 16.
                If Me.Rounded > 0 Then
                    Dim d, r As Integer
                    If h > w Then d = w Else d = h
                    Select Case Me.Rounded
                        Case 1
                            If d > 16 Then r = 8 Else r = d \ 2
                        Case 2
                            If d > 32 Then r = 16 Else r = d \ 2
                        Case 3
                            If d > 60 Then r = 30 Else r = d \ 2
                        Case 4
                            r = d \ 2
                        Case Else
                            r = d \ 2
                    End Select
                    ' The ellipses have diameter 2r, and each corner is clipped to an r x r
                    ' square, so only a quarter arc shows there.
                    Dim r2 As Integer = r * 2
                    Dim rec As New Rectangle(0, 0, r, r)
                    Dim rec2 As Region
                    rec2 = New Region(rec)
                    g.Clip = rec2
                    g.DrawEllipse(pen, 0, -1, r2, r2)
                    g.DrawEllipse(pen, -1, 0, r2, r2)
                    g.DrawEllipse(pen, 0, 0, r2, r2)
                    g.DrawEllipse(pen2, 0, 1, r2, r2)
                    g.DrawEllipse(pen2, 1, 1, r2, r2)
                    g.DrawEllipse(pen3, 1, 2, r2, r2)
                    rec2.Dispose()
                    rec2 = Nothing
                    rec = Nothing

                    rec = New Rectangle(w - r, h - r, r, r)
                    rec2 = New Region(rec)
                    g.Clip = rec2
                    g.DrawEllipse(pen, w - r2, h - r2, r2, r2)
                    g.DrawEllipse(pen, w - r2, h - r2 - 1, r2, r2)
                    g.DrawEllipse(pen2, w - r2 - 1, h - r2 - 1, r2, r2)
                    g.DrawEllipse(pen3, w - r2 - 2, h - r2 - 2, r2, r2)
                    rec2.Dispose()
                    rec2 = Nothing
                    rec = Nothing

                    rec = New Rectangle(w - r, 0, r, r)
                    rec2 = New Region(rec)
                    g.Clip = rec2
                    g.DrawEllipse(pen, Width - r2 - 1, -1, r2, r2)
                    g.DrawEllipse(pen, Width - r2, 0, r2, r2)
                    g.DrawEllipse(pen, Width - r2, 1, r2, r2)
                    g.DrawEllipse(pen2, Width - r2 + 1, 1, r2 - 2, r2 - 2)
                    g.DrawEllipse(pen3, Width - r2 + 2, 2, r2 - 4, r2 - 4)
                    rec2.Dispose()
                    rec2 = Nothing
                    rec = Nothing

                    rec = New Rectangle(0, h - r, r, r)
                    rec2 = New Region(rec)
                    g.Clip = rec2
                    g.DrawEllipse(pen, -1, Height - r2, r2, r2)
                    g.DrawEllipse(pen, 0, Height - r2, r2, r2)
                    g.DrawEllipse(pen, +1, Height - r2, r2, r2)
                    g.DrawEllipse(pen2, 1, Height - r2 + 1, r2 - 2, r2 - 2)
                    g.DrawEllipse(pen3, 2, Height - r2 + 2, r2 - 4, r2 - 4)
                    rec2.Dispose()
                    rec2 = Nothing
                    rec = Nothing

                    ' The clip must be reset before the straight edges, or they would be cut to
                    ' the last corner square.
                    g.ResetClip()

                    ' Levels 1 to 3 start the edges slightly inside the radius. Level 4 extends
                    ' them further and doubles the top outer line, so the wider arcs join up.
                    If Me.Rounded <= 3 Then

                        g.DrawLine(pen, r - 1, 0, w - r + 4, 0)
                        g.DrawLine(pen2, r - 1, 1, w - r + 4, 1)
                        g.DrawLine(pen3, r - 1, 2, w - r + 4, 2)

                        g.DrawLine(pen, 0, r - 3, 0, h - r + 4)
                        g.DrawLine(pen2, 1, r - 3, 1, h - r + 3)
                        g.DrawLine(pen3, 2, r - 3, 2, h - r + 2)

                        g.DrawLine(pen, r - 4, h - 1, w - r + 3, h - 1)
                        g.DrawLine(pen2, r - 4, h - 2, w - r + 3, h - 2)
                        g.DrawLine(pen3, r - 4, h - 3, w - r + 3, h - 3)


                        g.DrawLine(pen, w - 1, r - 3, w - 1, h - r + 3)
                        g.DrawLine(pen2, w - 2, r - 3, w - 2, h - r + 3)
                        g.DrawLine(pen3, w - 3, r - 3, w - 3, h - r + 3)
                    Else
                        g.DrawLine(pen, r - 6, 0, w - r + 8, 0)
                        g.DrawLine(pen, r - 6, 1, w - r + 8, 1)
                        g.DrawLine(pen2, r - 6, 2, w - r + 8, 2)
                        g.DrawLine(pen3, r - 6, 3, w - r + 8, 3)

                        g.DrawLine(pen, 0, r - 8, 0, h - r + 9)
                        g.DrawLine(pen2, 1, r - 8, 1, h - r + 8)
                        g.DrawLine(pen3, 2, r - 8, 2, h - r + 7)

                        g.DrawLine(pen, r - 9, h - 1, w - r + 8, h - 1)
                        g.DrawLine(pen2, r - 9, h - 2, w - r + 8, h - 2)
                        g.DrawLine(pen3, r - 9, h - 3, w - r + 8, h - 3)


                        g.DrawLine(pen, w - 1, r - 8, w - 1, h - r + 8)
                        g.DrawLine(pen2, w - 2, r - 8, w - 2, h - r + 8)
                        g.DrawLine(pen3, w - 3, r - 8, w - 3, h - r + 8)
                    End If

                Else
                    ' Without rounding, three one-pixel rectangles are nested, with the first pen
                    ' outermost and the third innermost.
                    Dim o As Integer = 3
                    Dim u As Integer = 3
                    ' Shrinking by 6 makes o + w + 2 land on the last pixel. Example: a width of
                    ' 50 becomes 44, and 3 + 44 + 2 = 49.
                    w -= 6
                    h -= 6
                    With g
                        .DrawLine(pen, (o - 3), (u - 3), (o + w + 2), (u - 3))
                        .DrawLine(pen2, (o - 2), (u - 2), (o + w + 1), (u - 2))
                        .DrawLine(pen3, (o - 1), (u - 1), (o + w), (u - 1))

                        .DrawLine(pen, (o - 3), (u - 2), (o - 3), (u + h + 1))
                        .DrawLine(pen2, (o - 2), (u - 2), (o - 2), (u + h + 1))
                        .DrawLine(pen3, (o - 1), (u - 1), (o - 1), (u + h))

                        .DrawLine(pen, (o + w + 2), (u - 3), (o + w + 2), (u + h + 2))
                        .DrawLine(pen2, (o + w + 1), (u - 2), (o + w + 1), (u + h + 1))
                        .DrawLine(pen3, (o + w), (u - 1), (o + w), (u + h))

                        .DrawLine(pen, (o - 3), (u + h + 2), (o + w + 2), (u + h + 2))
                        .DrawLine(pen2, (o - 2), (u + h + 1), (o + w + 1), (u + h + 1))
                        .DrawLine(pen3, (o - 1), (u + h), (o + w), (u + h))
                    End With
                End If
            End If
        Catch
        Finally
            If Not pen Is Nothing Then
                pen.Dispose()
                pen = Nothing
            End If
            If Not pen2 Is Nothing Then
                pen2.Dispose()
                pen2 = Nothing
            End If
            If Not pen3 Is Nothing Then
                pen3.Dispose()
                pen3 = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the region whenever a handle is set, whatever the rounding level, unlike
    ''' ClearRegion.
    ''' </summary>
    Public Sub RemoveRegion()
        If Me.RGN.ToInt32 <> 0 Then
            DeleteRegion(Me, RGN)
        End If
    End Sub

    ''' <summary>
    ''' Each button sets its own global to its own value (1, 2, 4); MouseUp resets it to 0.
    ''' </summary>
    Private Sub CSteuerelement_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then glbMouseBL = 1
        If e.Button = Windows.Forms.MouseButtons.Right Then glbMouseBR = 2
        If e.Button = Windows.Forms.MouseButtons.Middle Then glbMouseBM = 4
    End Sub

    Private Sub CSteuerelement_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then glbMouseBL = 0
        If e.Button = Windows.Forms.MouseButtons.Right Then glbMouseBR = 0
        If e.Button = Windows.Forms.MouseButtons.Middle Then glbMouseBM = 0
    End Sub

    ''' <summary>
    ''' Records activity time and the pointer position relative to the parent. Example: a control at
    ''' Left 100 with e.X 5 gives glbMouseX 105.
    ''' </summary>
    Private Sub CSteuerelement_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If TypeOf (sender) Is Control Then
            lastActivity = Date.Now
            glbMouseX = CType(sender, Control).Left + e.X
            glbMouseY = CType(sender, Control).Top + e.Y

            ' The button globals are overwritten from the current button state on every move, so
            ' they follow the state even if a down or up event was missed.
            If e.Button = Windows.Forms.MouseButtons.Left Then glbMouseBL = 1 Else glbMouseBL = 0
            If e.Button = Windows.Forms.MouseButtons.Right Then glbMouseBR = 2 Else glbMouseBR = 0
            If e.Button = Windows.Forms.MouseButtons.Middle Then glbMouseBM = 4 Else glbMouseBM = 0
        End If
    End Sub

End Class
