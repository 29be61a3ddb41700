' Draws a 24-hour switching schedule as coloured bands and lets the user edit it, either by
' dragging switch points with the mouse or through a modal dialog. Times are minutes since
' midnight (0 to 1440) and are held with a state value per point in the two parallel Timeline
' arrays. Aktualisieren loads those arrays from one of two stores: an array entry in ht_ARRAY, or
' consecutive VDF variables. It sorts them, writes back any reordering and flags a repaint.
' OnPaint rebuilds an off-screen bitmap only while the dirty flag is set. The mouse handlers share
' EingabeX, EingabeElement and MouseStatus, and a release that should open the dialog only sets
' m_callOnClick. The click itself is raised by the next Aktualisieren.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports System.Drawing.Imaging

''' <summary>
''' All positions convert minutes to pixels as Width * minutes / 1440 and back as x * 1440 / Width.
''' With Width 720, one pixel is two minutes.
''' </summary>
Public Class CTimeLine
    Inherits CSchalter

    ''' <summary>
    ''' Only angle 0 is laid out in OnPaint. For any other value the Select Case blocks there fall
    ''' through without setting positions or sizes.
    ''' </summary>
    Private m_iWinkel As Integer = 0
    Private m_bAktualisieren As Boolean = True
    ''' <summary>
    ''' Dirty flag for the off-screen bitmap. OnPaint rebuilds the bitmap only while this is True
    ''' and clears it itself. VB names are case-insensitive, so the m_geändert writes elsewhere set
    ''' this same field.
    ''' </summary>
    Private m_geÄndert As Boolean = True
    ''' <summary>
    ''' Cached drawing surface the size of the client area. It is reused across paints, replaced
    ''' when the size changes and released in Dispose.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing
    ''' <summary>
    ''' Comparisons such as "InputMethod &gt; Dialog" rely on this order: both slider modes lie
    ''' above Dialog, and everything except NoInput lies above NoInput.
    ''' </summary>
    Enum TimeLineInputMethod
        NoInput = 0
        Dialog = 1
        Slider_ohne_Icon = 2
        Slider_mit_Icon = 3
    End Enum

    Private pr_Grid As Boolean = False
    ''' <summary>
    ''' Turns the current-time marker feature on. Whether the marker is drawn on a given paint is
    ''' decided separately in pr_ShowActualTimeNow.
    ''' </summary>
    Private pr_ShowActualTime As Boolean = False
    ''' <summary>
    ''' Set by Aktualisieren. In array mode it is True only when today's day type maps to this
    ''' timeline's ArrayItem. Otherwise it follows ShowActualTime.
    ''' </summary>
    Private pr_ShowActualTimeNow As Boolean = False

    ''' <summary>
    ''' Legend mode as read by OnPaint: 1 draws hour numbers 01 to 23, 2 draws each band's start
    ''' time, 3 draws each band's state text, and 4 draws time and state text as two lines. Any
    ''' other value draws no labels.
    ''' </summary>
    Private pr_Legende As Integer

    Private m_inputMethod As Integer

    ''' <summary>
    ''' Sixteen colours. Entries 0 to 7 fill the bands for state values 0 to 7. Entries 8 to 15 are
    ''' the matching label colours (8 + state). Entry 8 also colours the grid and the hour numbers.
    ''' </summary>
    Private pr_Farben(15) As System.Drawing.Color

    ''' <summary>
    ''' Column 0 of rows 0 to 7 is handed to the dialog as the caption for each of the eight states.
    ''' </summary>
    Private m_Texte(7, 2) As String
    ''' <summary>
    ''' Pixel x of the drag cursor. The value -1 means no cursor, and OnPaint then skips the slider
    ''' handle and the tooltip.
    ''' </summary>
    Private EingabeX As Integer = -1
    Private EingabeY As Integer = -1
    ''' <summary>
    ''' Index 1 to 23 of the switch point under the mouse. Values below 1 (0 or -1) mean no point is
    ''' selected, and both the drag and the commit on release are skipped.
    ''' </summary>
    Private EingabeElement As Integer = -1
    Private EingabeElementValue As Integer = -1
    ''' <summary>
    ''' 1 while a left-button drag or press is in progress, 0 otherwise. ProcessUpEvent commits a
    ''' new time only when it is 1.
    ''' </summary>
    Private MouseStatus As Integer
    ''' <summary>
    ''' Deferred click request set by ProcessUpEvent. Aktualisieren clears it and raises the base
    ''' OnClick once no mouse button is held any more.
    ''' </summary>
    Private m_callOnClick As Boolean = False
    ''' <summary>
    ''' Carries only the button of the releasing event. Clicks and coordinates are zeroed when it is
    ''' created in ProcessUpEvent.
    ''' </summary>
    Private m_mouseEventArgs As System.Windows.Forms.MouseEventArgs

    ''' <summary>
    ''' Switch times in minutes. Slot 0 is the start of the day and is forced to 0 after dialog
    ''' input. In slots 1 to 23 a 0 marks an unused point, and Sort_Times keeps used points
    ''' ascending with unused ones at the end.
    ''' </summary>
    Private Timeline_Times(23) As Short
    ''' <summary>
    ''' State value for the band that starts at the same slot in Timeline_Times. It doubles as the
    ''' colour and text index and is clamped to 0..7 wherever it is used for drawing.
    ''' </summary>
    Private Timeline_Value(23) As Short


    ''' <summary>
    ''' Environment.TickCount at the press that selected a point. A release within 500 ms of it does
    ''' not write a new time.
    ''' </summary>
    Private ZeitStempel As Long
    Private m_TextBezeichnung As Integer
    ''' <summary>
    ''' Upper limit handed to the dialog as Anzahl_Schaltpunkte_Backup, after subtracting 1. Zero or
    ''' less means 23.
    ''' </summary>
    Private m_MaxSchaltPunkte As Integer

    ''' <summary>
    ''' Bounds of the tool icon, recorded while painting in Slider_mit_Icon mode. A left release
    ''' inside them opens the dialog.
    ''' </summary>
    Private WerkzeugX As Integer
    Private WerkzeugY As Integer
    Private WerkzeugW As Integer
    Private WerkzeugH As Integer

    ''' <summary>
    ''' Set together with DialogX and DialogY when a release asks for the dialog. This class does
    ''' not read these three fields back.
    ''' </summary>
    Public DialogZeigen As Boolean

    Public DialogX As Int32
    Public DialogY As Int32

    Public Property MaxSchaltPunkte() As Integer
        Get
            MaxSchaltPunkte = m_MaxSchaltPunkte
        End Get
        Set(ByVal Value As Integer)
            m_MaxSchaltPunkte = Value
        End Set
    End Property

    ''' <summary>
    ''' Only 0 is handled by the drawing code. See m_iWinkel.
    ''' </summary>
    Public Property Winkel() As Integer
        Get
            Winkel = m_iWinkel
        End Get
        Set(ByVal Value As Integer)
            m_iWinkel = Value
        End Set
    End Property

    Public Property ShowActualTime() As Boolean
        Get
            ShowActualTime = pr_ShowActualTime
        End Get
        Set(ByVal Value As Boolean)
            pr_ShowActualTime = Value
        End Set
    End Property
    Public Property Grid() As Boolean
        Get
            Grid = pr_Grid
        End Get
        Set(ByVal Value As Boolean)
            pr_Grid = Value
        End Set
    End Property
    ''' <summary>
    ''' Selects the label style drawn by OnPaint. See pr_Legende for the values.
    ''' </summary>
    Public Property Legende() As Integer
        Get
            Legende = pr_Legende
        End Get
        Set(ByVal Value As Integer)
            pr_Legende = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the array object itself, so changing its elements changes this
    ''' control's colours without going through the setter.
    ''' </summary>
    Public Property Farben() As System.Drawing.Color()
        Get
            Farben = pr_Farben
        End Get
        Set(ByVal Value As System.Drawing.Color())
            pr_Farben = Value
        End Set
    End Property
    Public Property TextBezeichnung() As Integer
        Get
            TextBezeichnung = m_TextBezeichnung
        End Get
        Set(ByVal Value As Integer)
            m_TextBezeichnung = Value
        End Set
    End Property
    ''' <summary>
    ''' Like Farben, the getter returns the stored array itself rather than a copy.
    ''' </summary>
    Public Property Feldtexte() As String(,)
        Get
            Feldtexte = m_Texte
        End Get
        Set(ByVal Value As String(,))
            m_Texte = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain Integer and cast back to the enum on read, so values outside the enum are
    ''' kept as they are.
    ''' </summary>
    Public Property InputMethod() As TimeLineInputMethod
        Get
            InputMethod = m_inputMethod
        End Get
        Set(ByVal Value As TimeLineInputMethod)
            m_inputMethod = Value
        End Set
    End Property

    ''' <summary>
    ''' Releases the off-screen bitmap and the region before the base Dispose. Exceptions are
    ''' swallowed, and the Finally block makes sure the base Dispose still runs.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If m_bmpOff IsNot Nothing Then
                m_bmpOff.Dispose()
                m_bmpOff = Nothing
            End If

            DeleteRegion(Me, RGN)

        Catch ex As System.Exception
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub
    ''' <summary>
    ''' Polling refresh. It raises a pending deferred click and reloads the 24 points and values
    ''' from the bound store. It then sorts them, writes back all points if the order changed, and
    ''' flags a repaint when anything differs or on the first run.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Dim bGeändert As Boolean = False

        ' Returns at once while BinAmLayerAktualisieren is set, before any pending click is
        ' raised.
        If (BinAmLayerAktualisieren) Then Exit Sub

        Try
            ' The click is raised only after every mouse button is up, so the handler runs once
            ' after the release and not while a button is still pressed.
            If m_callOnClick Then
                If Control.MouseButtons = 0 Then
                    m_callOnClick = False
                    MyBase.OnClick(m_mouseEventArgs)

                End If
            End If

            With PVADResse

                ' An address with BitAnzahl 0 counts as unset. Nothing is read, and the control is
                ' not marked initialized.
                If .BitAnzahl = 0 Then Exit Sub

                Dim temp_Array As Boolean = False
                Dim typ As Byte = VDF(.GR, .PV).VariablenTyp
                ' Array storage must report an Anzahl of at least 1939. Smaller arrays are
                ' reported through DebugMeldung and the refresh stops without touching the arrays.
                If (typ = ModGlobal.VariablenTypen.Wht_Array) Then
                    temp_Array = True
                    Dim x_Anzahl As Integer = VDF(.GR, .PV).Anzahl
                    If x_Anzahl < 1939 Then
                        DebugMeldung("ARRAY to small (" & (x_Anzahl + 1).ToString & " should > 1939 , Timeline NR " & Feldnummer.ToString & " VDF= " & PVADResse.GR.ToString & "/" & PVADResse.PV.ToString, 1)
                        Exit Sub
                    End If
                End If

                Dim key As String

                If (temp_Array) Then
                    ' The lookup key is GR and PV, each padded to three digits. For example, GR 5
                    ' and PV 12 give "005012".
                    key = VB.Format(PVADResse.GR, "000") & VB.Format(PVADResse.PV, "000")

                    If (ht_ARRAY.ContainsKey(key)) Then

                        Dim inhalt As New ht_ARRAY_Content_Structure
                        inhalt = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)
                        Dim index As Integer = 0
                        ' ArrayItem is this timeline's base index inside the shared array. It is
                        ' clamped to the last element so that reads cannot run past the end.
                        index = ArrayItem


                        If (index > inhalt.INT_ARRAY.Length - 1) Then index = inhalt.INT_ARRAY.Length - 1
                        Dim tempValue As Short

                        ' The value of slot 0 sits two elements before the base index. With
                        ' ArrayItem 100 it is read from element 98. It is not read when the base
                        ' index is 2 or less, and slot 0's time is not read in array mode at all.
                        If (index > 2) Then
                            tempValue = CShort(inhalt.INT_ARRAY(index - 2))
                            If (Timeline_Value(0) <> tempValue) Then
                                bGeändert = True
                                Timeline_Value(0) = tempValue
                            End If
                        End If

                        ' Each point i takes four elements: its time at base + (i-1)*4 and its
                        ' value two elements later. With ArrayItem 100, point 1 uses 100/102,
                        ' point 2 uses 104/106 and point 23 uses 188/190. Indices past the end are
                        ' clamped to the last element.
                        For i As Integer = 1 To 23

                            Dim ind As Integer = index + (i - 1) * 4
                            If (ind > inhalt.INT_ARRAY.Length - 1) Then ind = inhalt.INT_ARRAY.Length - 1
                            tempValue = CShort(inhalt.INT_ARRAY(ind))
                            If (Timeline_Times(i) <> tempValue) Then
                                bGeändert = True
                                Timeline_Times(i) = tempValue
                            End If


                            ind = index + 2 + (i - 1) * 4
                            If (ind > inhalt.INT_ARRAY.Length - 1) Then ind = inhalt.INT_ARRAY.Length - 1

                            tempValue = CShort(inhalt.INT_ARRAY(ind))
                            If (Timeline_Value(i) <> tempValue) Then
                                bGeändert = True
                                Timeline_Value(i) = tempValue
                            End If

                        Next

                        If ShowActualTime Then

                            Dim pos_month As Integer

                            ' The day type for today sits in a block of 33 entries per month
                            ' starting at element 20. For 5 March this gives element 20 + 2*33 + 4
                            ' = 90.
                            pos_month = 20 + (Month(Now) - 1) * (33)

                            Dim tag_value As Integer = inhalt.INT_ARRAY(pos_month + Now.Day - 1)

                            Dim zeit_value As Integer = inhalt.INT_ARRAY(2)


                            Dim index_hour As Integer = ArrayItem


                            Dim value As Integer = 0
                            ' Day type 0 means the real weekday (Monday = 1 to Sunday = 7). Types
                            ' 2 to 9 map to 8 to 15. Type 1 and any value outside 0 to 9 give 0,
                            ' which hides the marker.
                            Select Case tag_value
                                Case 0
                                    value = Weekday(Now, vbMonday)
                                Case 1
                                    value = 0
                                Case 2
                                    value = 8
                                Case 3
                                    value = 9
                                Case 4
                                    value = 10
                                Case 5
                                    value = 11
                                Case 6
                                    value = 12
                                Case 7
                                    value = 13
                                Case 8
                                    value = 14
                                Case 9
                                    value = 15

                            End Select

                            ' This static local belongs to each control instance and holds the
                            ' last minute checked, so the match is recomputed and a repaint forced
                            ' once per minute. The marker shows only if value*100 + 340 equals
                            ' ArrayItem. For example, on a Wednesday with day type 0 the value is
                            ' 3, so only the timeline with ArrayItem 640 shows it.
                            Static iCurrentMonthLast As Integer = -1
                            If (iCurrentMonthLast <> Now.Minute) Then
                                iCurrentMonthLast = Now.Minute
                                If (value > 0) Then
                                    If (value * 100 + 300 + 40 = index_hour) Then
                                        pr_ShowActualTimeNow = True
                                    Else
                                        pr_ShowActualTimeNow = False
                                    End If
                                Else
                                    pr_ShowActualTimeNow = False
                                End If

                                bGeändert = True
                            End If
                        End If
                    End If
                Else
                    ' Read Single Values from VDF or PV 

                    If (ShowActualTime = True) Then
                        ' Without array storage the marker is always shown when enabled. The
                        ' static minute check only forces a repaint once per minute so that the
                        ' marker moves.
                        pr_ShowActualTimeNow = True

                        Static iCurrentMonth As Integer
                        If (iCurrentMonth <> Now.Minute) Then
                            iCurrentMonth = Now.Minute

                            bGeändert = True
                        End If
                    End If

                    ' Reads 48 consecutive variables starting at PV: the time of slot i at PV + 2i
                    ' and its value at PV + 2i + 1. With PV 10, slot 0 uses 10/11 and slot 3 uses
                    ' 16/17.
                    For i As Integer = 0 To 23


                        Dim tempValue As Short
                        tempValue = VDF(.GR, .PV + i * 2).Wert
                        If (Timeline_Times(i) <> tempValue) Then
                            bGeändert = True
                            Timeline_Times(i) = tempValue
                        End If


                        tempValue = VDF(.GR, .PV + i * 2 + 1).Wert
                        If (Timeline_Value(i) <> tempValue) Then
                            bGeändert = True
                            Timeline_Value(i) = tempValue
                        End If

                    Next


                End If

                ' When nothing changed after the first run, sorting, write-back and repainting are
                ' all skipped.
                If Not bGeändert And m_bInitialized Then Exit Sub

                ' Sort_Times returns True only when it had to swap points. Points 1 to 23 are then
                ' written back in the same layout they were read from, so the store ends up
                ' ascending. Slot 0 is never written here.
                If Sort_Times() Then

                    For i As Integer = 1 To 23
                        Dim tempPVADR As PVADR
                        Dim tempValue As Integer
                        If (temp_Array) Then

                            Dim ind As Integer = ArrayItem
                            ind = ind + (i - 1) * 4

                            tempValue = Timeline_Times(i)
                            cScriptVdf.WriteArrayItem(PVADResse.GR, PVADResse.PV, ind, tempValue)
                            tempValue = Timeline_Value(i)
                            ind = ind + 2
                            cScriptVdf.WriteArrayItem(PVADResse.GR, PVADResse.PV, ind, tempValue)
                        Else
                            tempPVADR.GR = PVADResse.GR
                            tempPVADR.PV = PVADResse.PV
                            tempPVADR.PV += i * 2
                            tempPVADR.Offset = 0
                            ' Each point is written as a 16-bit value at offset 0. The PV is
                            ' advanced by one between the time and the value, matching the read
                            ' layout.
                            tempPVADR.BitAnzahl = 16
                            tempValue = Timeline_Times(i)
                            SchreibePV16(tempValue, tempPVADR, -1)
                            tempPVADR.PV += 1
                            tempValue = Timeline_Value(i)
                            SchreibePV16(tempValue, tempPVADR, -1)
                        End If

                    Next
                End If

                ' The first successful pass always repaints, even if the values happen to equal
                ' the array defaults.
                If Not m_bInitialized Then bGeändert = True
                If Not m_bInitialized Then m_bInitialized = True

                If bGeändert Then
                    ' Setting the dirty flag makes the next OnPaint rebuild the bitmap instead of
                    ' reusing the previous image.
                    m_geändert = True
                    Invalidate()

                    bGeändert = False
                End If
            End With
        Catch ex As Exception
            ' Any exception ends the refresh with only a debug message, so the arrays keep
            ' whatever had been loaded up to that point.
            DebugMeldung("error timeline Aktualisieren:" & ex.ToString, 0)
        End Try


    End Sub

    ''' <summary>
    ''' Opens the modal input dialog filled with the current points. On OK it copies the edited
    ''' points back, sorts them, forces slot 0 to time 0 and writes all 24 entries to the store.
    ''' Inside this method the name ArrayItem refers to the Arrayitem parameter, since VB names are
    ''' case-insensitive, so the array writes below are based on the argument passed in.
    ''' </summary>
    Public Sub ShowFormInput(Optional ByVal Arrayitem As Integer = -1, Optional ByVal x As Integer = -1, Optional ByVal y As Integer = -1)
        Dim ret As DialogResult
        ' The key-state timer is stopped for the duration of the dialog and restarted as the last
        ' step.
        fr.KeyStateTimer.Enabled = False
        Dim frmTLinput As New frm_Timeline_input_single

        Dim Anzahl_Schaltpunkte As Integer = -1
        ' Counts the used points as the index of the first zero time after slot 0, or 23 if there
        ' is none. Times 0, 360, 720, 0, … give 3.
        For i As Integer = 0 To 23

            frmTLinput.Times(i) = Timeline_Times(i)
            frmTLinput.Values(i) = Timeline_Value(i)
            If (i > 0) Then
                If (Anzahl_Schaltpunkte = -1) Then
                    If Timeline_Times(i) = 0 Then Anzahl_Schaltpunkte = i
                End If
            End If
        Next
        If (Anzahl_Schaltpunkte = -1) Then Anzahl_Schaltpunkte = 23

        ' State i gets fill colour i, label colour i + 8 and caption Feldtexte(i, 0).
        For i As Integer = 0 To 7
            frmTLinput.SchalterHintergrundfarbe(i) = pr_Farben(i)
            frmTLinput.SchalterVordergrundfarbe(i) = pr_Farben(i + 8)
            frmTLinput.SchalterText(i) = Feldtexte(i, 0)
        Next
        ' Der Dialog beschriftet die Zustände mit den Textnummern des Feldes.
        For i As Integer = 0 To 7
            ' Passes the text number of each of the eight states through the dialog's default
            ' indexed property.
            frmTLinput(i) = iFeldtexte(i)
        Next

        frmTLinput.Effect = Me.Effects
        frmTLinput.Anzahl_Schaltpunkte = Anzahl_Schaltpunkte

        ' The minimum and maximum number of states are read from their addresses when configured.
        ' A negative maximum becomes 0, and an unconfigured maximum allows 7.
        If (MinAdresse.BitAnzahl > 0) Then frmTLinput.SchaltMöglichkeiten_Min = LesePVA(MinAdresse)
        If (MaxAdresse.BitAnzahl > 0) Then
            frmTLinput.SchaltMöglichkeiten_max = LesePVA(MaxAdresse)
            If frmTLinput.SchaltMöglichkeiten_max < 0 Then frmTLinput.SchaltMöglichkeiten_max = 0
        Else
            frmTLinput.SchaltMöglichkeiten_max = 7
        End If

        ' MaxSchaltPunkte 6 gives a limit of 5. A MaxSchaltPunkte of 0 or less allows all 23.
        If (MaxSchaltPunkte > 0) Then
            frmTLinput.Anzahl_Schaltpunkte_Backup = MaxSchaltPunkte - 1
            If frmTLinput.Anzahl_Schaltpunkte_Backup < 0 Then frmTLinput.Anzahl_Schaltpunkte_Backup = 0
        Else
            frmTLinput.Anzahl_Schaltpunkte_Backup = 23
        End If
        ' Recounts on the dialog's copy, stopping at the first zero time within the current count.
        Dim Anzahl As Integer = frmTLinput.Anzahl_Schaltpunkte
        For i As Integer = 1 To frmTLinput.Anzahl_Schaltpunkte
            If frmTLinput.Times(i) = 0 Then
                Anzahl = i
                Exit For
            End If
        Next
        frmTLinput.Anzahl_Schaltpunkte = Anzahl
        frmTLinput.offset = Offset
        frmTLinput.Faktor = Faktor
        frmTLinput.Text = GetFieldtext(TextBezeichnung, Projekt.AktuelleSprache + 1)


        ' fx and fY start from the requested position (-1 when none is given) and the form size.
        ' The values adjusted by Adjust_window_to_Screen, not the raw x and y, give the final
        ' location through SetLocation.
        Dim fx As Integer = x
        Dim fY As Integer = y
        Dim fw As Integer = frmTLinput.Width
        Dim fh As Integer = frmTLinput.Height
        If (x > -1 And y > -1) Then
            frmTLinput.Left = x
            frmTLinput.Top = y

        End If

        Adjust_window_to_Screen(fx, fY, fw, fh)
        frmTLinput.SetLocation(fx, fY)
        frmTLinput.Left = frmTLinput.Left

        frmTLinput.Show()
        frmTLinput.Hide()

        frmTLinput.KeyPreview = True
        ret = frmTLinput.ShowDialog()
        Thread.Sleep(100)

        ' Any other dialog result writes nothing, but the reread and repaint below still run.
        If (ret = Windows.Forms.DialogResult.OK) Then
            Dim temp_Array As Boolean = False


            If (VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = VariablenTypen.Wht_Array) Then
                temp_Array = True
            Else

            End If

            Dim index As Integer = 0
            For index = 0 To 23
                Timeline_Times(index) = frmTLinput.Times(index)
                Timeline_Value(index) = frmTLinput.Values(index)
            Next
            ' Sorting puts unused points last. Slot 0 is then pinned to minute 0 so that the first
            ' band always starts at midnight.
            If (Sort_Times()) Then


            End If

            If (Timeline_Times(0) <> 0) Then
                Timeline_Times(0) = 0


            End If

            ' Slot 0's time is never written, only its value. For slot 0 the array index works out
            ' to ArrayItem - 4 + 2 = ArrayItem - 2, the same element Aktualisieren reads the value
            ' from. In variable mode slot 0's value goes to PV + 1.
            For index = 0 To 23
                Dim tempPVADR As PVADR
                If (temp_Array) Then
                    Dim ind As Integer = ArrayItem
                    ind = ind + (index - 1) * 4
                    If (index > 0) Then
                        cScriptVdf.WriteArrayItem(PVADResse.GR, PVADResse.PV, ind, Timeline_Times(index))

                    End If
                    ind = ind + 2

                    cScriptVdf.WriteArrayItem(PVADResse.GR, PVADResse.PV, ind, Timeline_Value(index))


                Else
                    tempPVADR.GR = PVADResse.GR
                    tempPVADR.PV = PVADResse.PV
                    tempPVADR.PV += (index) * 2
                    tempPVADR.Offset = 0
                    tempPVADR.BitAnzahl = 16

                    If index > 0 Then SchreibePV16(Timeline_Times(index), tempPVADR, -1)

                    tempPVADR.PV += 1

                    SchreibePV16(Timeline_Value(index), tempPVADR, -1)
                End If

            Next
        End If
        ' After the dialog closes the cursor is cleared and Aktualisieren rereads the store, so
        ' the display shows what was actually stored. EingabeErfolgt then reports the input for
        ' this field number.
        frmTLinput.Dispose()
        EingabeX = -1
        EingabeElement = 0

        m_geändert = True
        Aktualisieren()
        Invalidate()

        EingabeErfolgt(Feldnummer)
        fr.KeyStateTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' A set TouchDownHandled flag makes one press skip ProcessDownEvent and clears the flag. The
    ''' global button codes (1 left, 2 right, 4 middle) are updated either way.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not TouchDownHandled Then
            ProcessDownEvent(e)

        Else
            TouchDownHandled = False

        End If

        If e.Button = MouseButtons.Left Then glbMouseBL = 1
        If e.Button = MouseButtons.Right Then glbMouseBR = 2
        If e.Button = MouseButtons.Middle Then glbMouseBM = 4

    End Sub
    ''' <summary>
    ''' Picks the switch point to drag. With password management active, the press continues only if
    ''' a user is logged in and already has the right without a dialog. Otherwise the permission
    ''' prompt is shown, its result is ignored, and the press ends.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Klickposition bestimmen
        EingabeX = e.X

        Static Passw_Count As Integer

        If Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
            If (BenutzerVerwaltung.UserLoginTime >= 1) Then

                If fr.BerechtigungVorhandenOhneDialog(Passwort) Then
                    Passw_Count += 1
                    BenutzerVerwaltung.TimerZurücksetzen()
                Else
                    If (fr.BerechtigungVorhanden(Passwort)) Then
                    End If
                    Passw_Count = 0
                    Exit Sub
                End If
                If (Passw_Count > 2) Then Passw_Count = 2
            Else
                Passw_Count = 0
                Exit Sub
            End If
        End If
        ' Every input mode except NoInput marks this control as the current input field on press.
        If (Me.InputMethod > InputMethod.NoInput) Then
            fr.AktuellesEingabeFeld = Feldnummer

        End If

        If (MouseStatus = 0) Then

            If e.Button = MouseButtons.Left Then
                ' Converts the click to minutes. With Width 720, x 300 gives 300 / 720 * 1440 =
                ' 600.
                Dim nEingabeX As Integer = EingabeX / Width * 1440
                Dim isValidClick As Boolean = False
                'Suchen welches Element
                EingabeElement = -1
                ' Hit-test with times 0, 360, 720, 1080, 0…: minute 400 lies in the first half of
                ' band 1, so point 1 is selected. Minute 600 lies in the second half, so nothing
                ' is selected. Minute 1200 is past the last used point, so point 3 is selected.
                ' Bands shorter than 60 minutes select their start point anywhere inside them.
                For i As Integer = 1 To 23
                    If (nEingabeX >= Timeline_Times(i)) Then
                        If (i < 23) Then
                            If Timeline_Times(i + 1) = 0 Then isValidClick = True
                            If nEingabeX < Timeline_Times(i + 1) Then

                                Dim zeitdiff As Short = Timeline_Times(i + 1) - Timeline_Times(i)

                                Dim minimumzeitdiff As Integer = (Width / 1440) * 50
                                If (zeitdiff < 60) Then
                                    isValidClick = True
                                    EingabeElement = i
                                    Exit For
                                Else

                                    Dim eingabeAbstand As Integer = nEingabeX - Timeline_Times(i)
                                    Dim zeitDiffHalbe As Integer = zeitdiff \ 2
                                    If (eingabeAbstand < zeitDiffHalbe) Then
                                        isValidClick = True
                                    Else
                                        EingabeElement = -1
                                        Exit For
                                    End If

                                End If
                            End If
                        Else
                            isValidClick = True
                        End If
                        If (isValidClick) Then
                            EingabeElement = i
                            Exit For
                        End If

                    Else
                        EingabeElement = i - 1
                        Exit For
                    End If
                Next
                ' A click before the first point, in the second half of a band, or with no match
                ' ends the press here, so the mouse-down status is not set and no drag starts.
                If EingabeElement < 1 Then EingabeElement = -1 : Exit Sub
                EingabeElementValue = Timeline_Times(EingabeElement)
                ZeitStempel = Environment.TickCount


            End If


        End If
        ' Only the two slider modes start a drag from a press, and only when a point was found.
        ' The repaint then shows the handle immediately.
        Me.SetMouseDownStatus()
        Select Case Me.InputMethod

            Case InputMethod.Slider_ohne_Icon, InputMethod.Slider_mit_Icon
                fr.AktuellesEingabeFeld = Feldnummer
                If (EingabeElement > -1) Then
                    MouseStatus = 1

                    bMouseDown = True
                    m_geändert = True
                    Invalidate()
                End If

        End Select


    End Sub
    ''' <summary>
    ''' A set TouchMoveHandled flag makes one move skip ProcessMoveEvent and clears the flag. The
    ''' global mouse position is stored relative to the parent, and each button code is reset to 0
    ''' when its button is not held.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not TouchMoveHandled Then
            ProcessMoveEvent(e)

        Else
            TouchMoveHandled = False

        End If

        glbMouseX = Left + e.X
        glbMouseY = Top + e.Y
        If e.Button = MouseButtons.Left Then
            glbMouseBL = 1
        Else
            glbMouseBL = 0
        End If
        If e.Button = MouseButtons.Right Then
            glbMouseBR = 2
        Else
            glbMouseBR = 0
        End If
        If e.Button = MouseButtons.Middle Then
            glbMouseBM = 4
        Else
            glbMouseBM = 0
        End If
    End Sub
    ' MOVE --------------------------

    Public Overrides Sub ProcessMoveEvent(ByVal e As MouseEventArgs)
        ' Moves the drag cursor in the slider modes. The cursor x is clamped between one pixel
        ' past the previous point and one pixel before the next. With Width 720 (two minutes per
        ' pixel), neighbours at 360 and 720 keep the cursor between 181 and 359. An unused next
        ' point allows up to Width, and points 22 and 23 have no upper clamp.
        Try
            ' Verschiebeelement
            If (Me.Eingabefeld AndAlso IsEnabled()) Then

                If (Me.InputMethod > InputMethod.Dialog) Then
                    If MouseStatus = 1 And e.Button = MouseButtons.Left Then
                        If EingabeElement < 1 Then Exit Sub
                        Dim newX As Integer = e.X
                        Dim EingabeX_t As Integer
                        Dim faktor As Single = Width / 1440.0
                        Dim EingabeEL_min As Integer
                        If EingabeElement > 0 Then
                            EingabeEL_min = Timeline_Times(EingabeElement - 1) * faktor + 1
                        Else
                            EingabeEL_min = newX
                        End If


                        EingabeX_t = newX


                        If EingabeX_t < EingabeEL_min Then EingabeX_t = EingabeEL_min

                        Dim EingabeX_max As Integer
                        If EingabeElement < 22 Then
                            EingabeX_max = Timeline_Times(EingabeElement + 1) * faktor - 1
                            If Timeline_Times(EingabeElement + 1) = 0 Then EingabeX_max = Width
                        Else
                            EingabeX_max = EingabeX_t
                        End If

                        If EingabeX_t > EingabeX_max Then EingabeX_t = EingabeX_max

                        EingabeX = EingabeX_t
                        EingabeY = e.Y
                        ' If the pointer leaves the control vertically, or the clamped x ends up
                        ' outside it, the drag is abandoned through MyLostFocus. The cursor is
                        ' cleared and nothing is written.
                        If EingabeX < 0 Then
                            MyLostFocus()
                            Exit Sub
                        Else
                            If EingabeX > Width Then
                                MyLostFocus()
                                Exit Sub
                            Else
                                If EingabeY < 0 Then
                                    MyLostFocus()
                                    Exit Sub
                                Else
                                    If EingabeY > Height Then
                                        MyLostFocus()
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If

                        m_geändert = True
                        Invalidate()
                    Else
                        ' A left-button move without an active drag first passes the password
                        ' check and then sets MouseStatus. It does not select a point, so the drag
                        ' branch exits while EingabeElement stays below 1.
                        If e.Button = MouseButtons.Left Then
                            'Passwortabfrage:
                            If Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
                                If fr.BerechtigungVorhanden(Passwort) = False Then Exit Sub
                            End If

                            MouseStatus = 1
                            Invalidate()
                        Else

                        End If
                    End If

                End If
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clears the cursor and any drag state without writing a time, then repaints. It is used when
    ''' the pointer leaves during a drag and when the control loses focus.
    ''' </summary>
    Private Sub MyLostFocus()
        EingabeX = -1
        EingabeElement = 0


        If MouseStatus = 1 Then MouseLosgelassen()
        MouseStatus = 0
        m_geändert = True
        Invalidate()
    End Sub

    Public Sub MouseLosgelassen()

        Try
        Catch ex As System.Exception
        End Try

    End Sub


    ''' <summary>
    ''' SetzeSystemEreignisMaustaste and the mouse-up status run before the up event is processed.
    ''' The same TouchMoveHandled flag used for moves makes one release skip ProcessUpEvent, and the
    ''' button globals are reset to MouseButtons.None.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)

        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()
        If Not TouchMoveHandled Then
            ProcessUpEvent(e)

        Else
            TouchMoveHandled = False

        End If

        If (bMouseDown) Then bMouseDown = False : Invalidate()
        If e.Button = MouseButtons.Left Then glbMouseBL = MouseButtons.None
        If e.Button = MouseButtons.Right Then glbMouseBR = MouseButtons.None
        If e.Button = MouseButtons.Middle Then glbMouseBM = MouseButtons.None
    End Sub


    ''' <summary>
    ''' Commits a drag. The release x is turned into minutes, kept 5 minutes inside the neighbouring
    ''' points, rounded to the nearest 5 minutes and limited to 5..1435. Only this point's time is
    ''' then written. Releases within 500 ms of the press are ignored.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As MouseEventArgs)
        If MouseStatus = 1 And e.Button = MouseButtons.Left Then
            If EingabeX > -1 And EingabeElement > 0 Then


                If Environment.TickCount > ZeitStempel + 500 Then
                    ZeitStempel = Environment.TickCount
                    If (EingabeElement > 0) Then


                        Dim faktor As Single = 1440.0 / Width
                        Dim element_x As Integer = e.X

                        If (element_x > Width) Then element_x = Width - 1
                        If (element_x < 0) Then element_x = 0
                        ' With Width 720 each pixel is two minutes. x 301 gives 602, which rounds
                        ' down to 600, and x 302 gives 604, which rounds up to 605.
                        element_x = element_x * faktor

                        ' The lower neighbour clamp applies from point 2 on; point 1 is held at 5
                        ' or more by the limit below. A new time of 590 next to a neighbour at 600
                        ' becomes 605.
                        If (EingabeElement - 1 > 0) Then
                            If (element_x <= Timeline_Times(EingabeElement - 1)) Then
                                element_x = Timeline_Times(EingabeElement - 1) + 5
                            End If
                        End If

                        ' The upper clamp applies only to points 1 to 21 and only when the next
                        ' point is in use.
                        If EingabeElement + 1 < Timeline_Times.Length - 1 Then
                            If (element_x >= Timeline_Times(EingabeElement + 1)) And (Timeline_Times(EingabeElement + 1) > 0) Then
                                element_x = Timeline_Times(EingabeElement + 1) - 5
                            End If
                        End If
                        If (element_x Mod 5) <> 0 Then
                            Dim tempElement As Integer = element_x \ 5
                            If element_x Mod 5 > 2 Then
                                element_x = (tempElement + 1) * 5
                            Else
                                element_x = tempElement * 5

                            End If
                        End If


                        If (element_x < 5) Then element_x = 5
                        If (element_x > 1435) Then element_x = 1435
                        Timeline_Times(EingabeElement) = element_x

                        Dim temp_Array As Boolean = False
                        If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = VariablenTypen.Wht_Array Then
                            temp_Array = True

                        End If


                        ' Writes to the same place Aktualisieren reads from: base + (point-1)*4 in
                        ' array mode, or PV + 2*point as a 16-bit value otherwise. The point's
                        ' value is left untouched.
                        If (temp_Array) Then

                            Dim index As Integer = ArrayItem

                            index += (EingabeElement - 1) * 4

                            cScriptVdf.WriteArrayItem(PVADResse.GR, PVADResse.PV, index, element_x)


                        Else

                            With PVADResse

                                Dim TMPPVADR As PVADR
                                TMPPVADR.GR = .GR
                                TMPPVADR.PV = .PV
                                TMPPVADR.PV += (EingabeElement) * 2

                                TMPPVADR.Offset = 0
                                TMPPVADR.BitAnzahl = 16

                                SchreibePV16(element_x, TMPPVADR, -1)

                            End With
                        End If




                        EingabeErfolgt(Feldnummer)
                    End If

                End If



            End If


        End If

        ' The drag state is reset after every release, including ignored short clicks and releases
        ' without a selected point.
        EingabeX = -1
        EingabeElement = 0
        MouseStatus = 0

        Dim openDialog As Boolean = False
        ' Dialog mode opens the dialog on a left or right release. Slider_mit_Icon opens it on a
        ' right release, or on a left release inside the tool icon. The other modes never open it
        ' here.
        Select Case Me.InputMethod
            Case InputMethod.Dialog
                If (e.Button = Windows.Forms.MouseButtons.Right) Or (e.Button = Windows.Forms.MouseButtons.Left) Then
                    openDialog = True
                End If
            Case InputMethod.Slider_mit_Icon
                If (e.Button = Windows.Forms.MouseButtons.Right) Then
                    openDialog = True
                ElseIf (e.Button = Windows.Forms.MouseButtons.Left) Then
                    If (e.X > WerkzeugX AndAlso e.X < WerkzeugX + WerkzeugW AndAlso e.Y > WerkzeugY AndAlso e.Y < WerkzeugY + WerkzeugH) Then
                        openDialog = True
                    End If
                End If

        End Select

        If (openDialog) Then


            ' The screen position is the form origin plus the control position plus the click.
            ' Values left of or above the form are moved to its edge, and values past its right or
            ' bottom edge are pulled 150 pixels back inside.
            Dim DialogX As Int32 = fr.Left + Left + e.X
            If DialogX < fr.Left Then DialogX = fr.Left ' So that Dialog on Screen
            If DialogX > (fr.Left + fr.Width) Then DialogX = fr.Left + fr.Width - 150 ' Tuning für Dialogtastatur

            Dim DialogY As Int32 = fr.Top + Top + e.Y
            If DialogY < fr.Top Then DialogY = fr.Top ' So that Dialog on Screen
            If DialogY > (fr.Top + fr.Height) Then DialogY = fr.Top + fr.Height - 150  ' Tuning für Dialogtastatur
            DialogZeigen = True
            Me.DialogX = DialogX
            Me.DialogY = DialogY
            ' The dialog is not opened here. The deferred click flag makes the next Aktualisieren
            ' raise the base OnClick with this button once all buttons are up.
            m_mouseEventArgs = New MouseEventArgs(e.Button, 0, 0, 0, 0)
            m_callOnClick = True

        End If
        If (bMouseDown) Then bMouseDown = False : m_geändert = True : Invalidate()

    End Sub


    ''' <summary>
    ''' Background erasing is suppressed. OnPaint covers the whole client area by drawing the
    ''' off-screen bitmap.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' do nothing

    End Sub
    ''' <summary>
    ''' Rebuilds the off-screen bitmap when dirty, then always draws it and the status overlays on
    ''' screen. The static is_Drawing flag rejects re-entrant paints, and the Finally block clears
    ''' it even after the early Exit Sub calls inside the Try.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Static is_Drawing As Boolean = False
        Dim Wtemp, Htemp, TLTemp, TTTemp As Integer

        Try
            ' Losing focus hides the drag cursor on the next paint.
            If Not Focused Then EingabeX = -1 : EingabeElement = 0

            If is_Drawing Then Exit Sub

            is_Drawing = True
            If (ModGlobal.Clear_Active) Then Exit Sub


            If Not m_Aktualisieren Then
                Exit Sub
            End If

            Dim sizeCHanged As Boolean = False
            ' These statics start as the position at the first paint. A later move of the control
            ' counts like a resize, so a transparent background is fetched again.
            Static lastLeft As Integer = Left
            Static lastTop As Integer = Top

            If (lastLeft <> Left) Then
                lastLeft = Left
                sizeCHanged = True
            End If
            If (lastTop <> Top) Then
                lastTop = Top
                sizeCHanged = True
            End If
            ' The first bitmap uses Width and Height, and later checks compare against ClientSize.
            ' If recreation fails the field stays Nothing, and the drawing that follows throws
            ' into the outer Catch.
            If m_bmpOff Is Nothing Then
                m_bmpOff = New System.Drawing.Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)

            Else
                If Not (m_bmpOff.Width = ClientSize.Width) Or Not (m_bmpOff.Height = ClientSize.Height) Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing
                    Try
                        m_bmpOff = New System.Drawing.Bitmap(ClientSize.Width, ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Catch ex As System.Exception
                    End Try
                    sizeCHanged = True
                End If
            End If
            ' The transparent background is refetched only after a move or resize. The source
            ' rectangle is the control's own bounds, so the part of the image at Left and Top is
            ' copied.
            If (Transparent) Then
                If (sizeCHanged) Then
                    Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                End If
            End If

            If m_geändert Then
                Dim gr As Graphics = Graphics.FromImage(m_bmpOff)

                If (Transparent AndAlso (Hintergrundbild IsNot Nothing)) Then
                    gr.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Left, Top, Width, Height), System.Drawing.GraphicsUnit.Pixel)
                End If

                ' ForeColor is first set from colour 1 and then overwritten with colour 8 below.
                Me.BackColor = Farben(0)
                Me.ForeColor = Farben(1)

                ' HoleSchriftart returns Nothing on failure, and Times New Roman 10 bold is used
                ' instead. Either font is disposed at the end of the rebuild.
                Dim f2 As Font = HoleSchriftart()
                If f2 Is Nothing Then f2 = New System.Drawing.Font("Times New Roman", 10, FontStyle.Bold)
                ForeColor = Me.Farben(8)

                'Fill Background
                Dim fx As Integer = Width
                Dim fY As Integer = Height

                ' The 3D frame takes two pixels on each side, so the first band's size uses the
                ' reduced width and height.
                If (Darstellung_3D) Then
                    Htemp = 2
                    TTTemp = 2
                    fx = fx - 4
                    fY = fY - 4
                Else
                End If
                Dim text As String = ""


                ' The cap is stored back into Timeline_Value(0), so the next Aktualisieren sees a
                ' difference whenever the source value is above 7.
                If Timeline_Value(0) > 7 Then Timeline_Value(0) = 7
                Dim iSize As Integer
                iSize = Timeline_Times(1)

                Select Case (Winkel)
                    Case 0
                        ' The first band runs from 0 to point 1. With fx 716 and point 1 at 360 it
                        ' is 716 * 360 / 1440 = 179 pixels wide.
                        iSize = fx * (iSize / 1440)

                    Case Else

                End Select


                Dim r As New Rectangle(0, 0, iSize, fY)
                If (Effects = 0) Then
                    gr.FillRectangle(New SolidBrush(Farben(Timeline_Value(0))), r)

                Else
                    FillEffectRectangle(gr, r, Me.Farben(Timeline_Value(0)), pr_Farben(0), Effects, 0)
                End If

                ' Felder zeichnen , ausser Feld von 0 bis erstes Element
                Dim einElement As Boolean = True
                ' When all 24 times are 0 the whole control is filled with colour 0, replacing the
                ' first band drawn above.
                For i As Integer = 0 To Timeline_Times.Length - 1
                    If (Timeline_Times(i) <> 0) Then
                        einElement = False
                        Exit For
                    End If
                Next

                If (einElement) Then
                    Dim rr As New Rectangle(0, 0, Width, Height)
                    Dim c As Color = Color.FromArgb(Farben(0).A, Farben(0).R, Farben(0).G, Farben(0).B)
                    If (Effects = 0) Then
                        gr.FillRectangle(New SolidBrush(c), rr)

                    Else
                        FillEffectRectangle(gr, rr, c, c, Effects, 0)
                    End If


                Else
                    For i As Integer = 0 To Timeline_Times.Length - 1
                        Try
                            If (i > 0) Then ' Erstes Start und Endpunkt Ignorieren
                                Dim StartValue As Integer = Timeline_Times(i)
                                Dim EndValue As Integer
                                ' A band ends at the next point. It runs to 1440 when the next
                                ' point is unused or when it is the last slot. With Width 720, a
                                ' band from 360 to 720 starts at x 180 and ends at x 360.
                                If (i < Timeline_Times.Length - 1) Then EndValue = Timeline_Times(i + 1) Else EndValue = 1440
                                If StartValue > 0 Then
                                    If (EndValue = 0) Then EndValue = 1440
                                    Dim index As Integer = Timeline_Value(i)
                                    If (index < 0) Then index = 0
                                    If (index > 7) Then index = 7
                                    Dim f_col As Color = Farben(index)
                                    Dim b_col As Color = Farben(8 + index)

                                    Dim y As Integer
                                    Dim ysize As Integer
                                    Select Case Winkel
                                        Case 0
                                            y = 0
                                            ysize = Height
                                        Case Else
                                    End Select


                                    StartValue = Width * (StartValue / 1440)
                                    EndValue = Width * (EndValue / 1440)



                                    r = New Rectangle(StartValue, y, EndValue, ysize)
                                    If (Effects = 0) Then
                                        gr.FillRectangle(New SolidBrush(f_col), r)
                                    Else
                                        FillEffectRectangle(gr, r, f_col, pr_Farben(0), Effects, 0)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            Dim text2 As String = ex.ToString.Trim
                        End Try
                        ' Only legend modes 2, 3 and 4 draw per-band labels. Every other mode
                        ' moves straight to the next slot.
                        Select Case Legende
                            Case 2, 3, 4

                            Case Else
                                Continue For
                        End Select

                        Dim StartValue2 As Integer = Timeline_Times(i)
                        Dim EndValue2 As Integer
                        If (i < Timeline_Times.Length - 1) Then EndValue2 = Timeline_Times(i + 1) Else EndValue2 = 1440
                        ' Labels are drawn for slot 0 and for every used point.
                        If StartValue2 > 0 Or i = 0 Then
                            If (EndValue2 = 0) Then EndValue2 = 1440
                            Dim index As Integer = Timeline_Value(i)
                            If (index < 0) Then index = 0
                            If (index > 7) Then index = 7
                            Dim f_col As Color = Farben(index)
                            Dim b_col As Color = Farben(8 + index)
                            Dim hour As Integer = 0
                            Dim min As Integer = 0
                            ' Minute 605 is shown as 10:05.
                            hour = Timeline_Times(i) \ 60
                            min = Timeline_Times(i) Mod 60
                            text = ""
                            Dim y As Integer

                            Select Case Winkel
                                Case 0
                                    y = Height / 2
                                Case Else
                            End Select


                            StartValue2 = Width * (StartValue2 / 1440)
                            Select Case Legende
                                Case 2, 4

                                    text = VB.Format(hour, "00") & ":" & VB.Format(min, "00")
                                    Dim size As SizeF = gr.MeasureString(text, f2)
                                    ' A time label that would run past the right edge is pulled
                                    ' left so that it ends one pixel inside.
                                    If (StartValue2 + size.Width) > Width Then StartValue2 = Width - size.Width - 1
                                    y = y - (size.Height / 2)


                                Case 3
                                    Try

                                        Dim tmp As Integer = Me.iFeldtexte(index)
                                        text = GetFieldtext(tmp, Projekt.AktuelleSprache + 1)
                                        Dim size As SizeF = gr.MeasureString(text, f2)

                                        y = y - (size.Height / 2)

                                    Catch ex As System.Exception
                                    End Try
                            End Select

                            Dim ysize As Integer
                            Select Case Winkel
                                Case 0
                                    y = 0
                                    ysize = Height
                                Case Else
                            End Select

                            ' Mode 4 stacks time and state text around the middle. With Height 40
                            ' and text 14 high, the first line starts at (40 - 28) / 2 - 1 = 5 and
                            ' the second at 21.
                            Select Case Legende
                                Case 4
                                    Dim size As SizeF = gr.MeasureString(text, f2)
                                    y = Height - (size.Height * 2)
                                    y = CInt(y / 2) - 1
                                    gr.DrawString(text, f2, New SolidBrush(b_col), StartValue2, y)
                                    y = y + size.Height + 2

                                    Dim tmp As Integer = Me.iFeldtexte(index)
                                    text = GetFieldtext(tmp, Projekt.AktuelleSprache + 1)
                                    gr.DrawString(text, f2, New SolidBrush(b_col), StartValue2, y)
                                Case Else
                                    gr.DrawString(text, f2, New SolidBrush(b_col), StartValue2, y)
                            End Select
                            y = 0

                        End If
                    Next
                End If

                Dim StempelPos As Integer
                StempelPos = Width
                ' Pixels per hour. Width 720 gives 30, so hour 5 is at x 150.
                Dim StempelSize As Single = StempelPos / 24

                ' The grid is dotted: a short segment every third pixel down each of the 23 inner
                ' hour lines.
                If Grid Then
                    For i As Integer = 1 To 23
                        Dim Pos As Integer = i * StempelSize
                        For j As Integer = 0 To Height - 1 Step 3
                            gr.DrawLine(New Pen(Farben(8), 1), Pos, j, Pos, j + 1)
                        Next
                    Next
                End If

                Select Case Legende
                    Case 0

                    Case 1

                        ' Hour numbers are centred on their hour line and on the vertical middle,
                        ' and are shifted 2 pixels right for input fields and 3D frames.
                        For i As Integer = 1 To 23
                            text = VB.Format(i, "00")
                            Dim size As SizeF = gr.MeasureString(text, f2)
                            Dim x As Integer
                            Dim y As Integer

                            Select Case Winkel
                                Case 0
                                    x = i * StempelSize
                                    x = x - (size.Width / 2)
                                    y = Height / 2
                                    y = y - (size.Height / 2)
                                    If Eingabefeld Or Darstellung_3D Then x = x + 2
                                    gr.DrawString(text, f2, New SolidBrush(Farben(8)), x, y)
                                Case Else

                            End Select

                        Next

                End Select
                ' At 14:30 (870 minutes) and Width 720 the marker is at x 435. Three nested
                ' triangles (black, light grey, white) point from the top edge towards the middle,
                ' mirrored from the bottom edge. The fourth point repeats the first to close each
                ' polygon.
                If (pr_ShowActualTimeNow) Then
                    Dim hour As Integer = Now.Hour
                    Dim min As Integer = Now.Minute
                    Dim time As Integer = hour * 60 + min
                    Dim width As Integer = Me.Width
                    Dim x As Single = (width / 1440) * time


                    Dim pArray(3) As Point
                    pArray(0).X = x - 5
                    pArray(0).Y = 0
                    pArray(1).X = x + 5
                    pArray(1).Y = pArray(0).Y
                    pArray(2).X = x
                    pArray(2).Y = (Height / 2) - 3
                    pArray(3).X = pArray(0).X
                    pArray(3).Y = pArray(0).Y

                    Dim col As Color = Color.Black
                    gr.FillPolygon(New SolidBrush(col), pArray)
                    pArray(0).X = x - 4
                    pArray(0).Y = 1
                    pArray(1).X = x + 4
                    pArray(1).Y = pArray(0).Y
                    pArray(2).X = x
                    pArray(2).Y = (Height / 2) - 5
                    pArray(3).X = pArray(0).X
                    pArray(3).Y = pArray(0).Y
                    col = Color.LightGray
                    gr.FillPolygon(New SolidBrush(col), pArray)
                    pArray(0).X = x - 3
                    pArray(0).Y = 2
                    pArray(1).X = x + 3
                    pArray(1).Y = pArray(0).Y
                    pArray(2).X = x
                    pArray(2).Y = (Height / 2) - 8
                    pArray(3).X = pArray(0).X
                    pArray(3).Y = pArray(0).Y
                    col = Color.White
                    gr.FillPolygon(New SolidBrush(col), pArray)

                    pArray(0).X = x - 5
                    pArray(0).Y = Height
                    pArray(1).X = x + 5
                    pArray(1).Y = pArray(0).Y
                    pArray(2).X = x
                    pArray(2).Y = (Height / 2) + 3
                    pArray(3).X = pArray(0).X
                    pArray(3).Y = pArray(0).Y
                    col = Color.Black
                    gr.FillPolygon(New SolidBrush(col), pArray)
                    pArray(0).X = x - 4
                    pArray(0).Y = Height - 1
                    pArray(1).X = x + 4
                    pArray(1).Y = pArray(0).Y
                    pArray(2).X = x
                    pArray(2).Y = (Height / 2) + 5
                    pArray(3).X = pArray(0).X
                    pArray(3).Y = pArray(0).Y
                    col = Color.LightGray
                    gr.FillPolygon(New SolidBrush(col), pArray)
                    pArray(0).X = x - 3
                    pArray(0).Y = Height - 2
                    pArray(1).X = x + 3
                    pArray(1).Y = pArray(0).Y
                    pArray(2).X = x
                    pArray(2).Y = (Height / 2) + 8
                    pArray(3).X = pArray(0).X
                    pArray(3).Y = pArray(0).Y
                    col = Color.White
                    gr.FillPolygon(New SolidBrush(col), pArray)

                End If

                If (Darstellung_3D) Then
                    If (Me.InputMethod = InputMethod.NoInput) Then
                        Draw3DBorder(Me, gr, 0)
                    Else
                        Draw3DBorder(Me, gr, 0)
                    End If
                Else
                End If

                ' The flag is cleared before the cursor, tooltip and icon are drawn. They still go
                ' into the same rebuilt bitmap, so any cursor change needs another m_geändert =
                ' True.
                m_geändert = False

                'SOFORT BEI MAUSRUNTER INNENDRIN Zeichnen Cursor:

                If (EingabeX > -1 AndAlso EingabeElement > 0) Then
                    Dim threed As Integer = 0
                    Dim rcl As New Rectangle
                    If (Darstellung_3D) Then threed = 2

                    Select Case Me.InputMethod
                        Case InputMethod.Slider_ohne_Icon, InputMethod.Slider_mit_Icon
                            rcl.X = EingabeX - 5
                            rcl.Width = 10
                            rcl.Y = threed
                            rcl.Height = Height - (2 * threed) - 1
                            gr.FillRectangle(New SolidBrush(Color.LightGray), rcl)
                            For i As Integer = -3 To 3 Step 3
                                rcl.X = EingabeX + i
                                rcl.Width = 1
                                gr.DrawRectangle(New Pen(Color.DarkGray), rcl)
                            Next
                            rcl.X = EingabeX - 5
                            rcl.Width = 10

                            gr.DrawRectangle(New Pen(Color.Black), rcl)
                            rcl.X = EingabeX
                            rcl.Width = 1
                            gr.DrawLine(New Pen(Color.Black), rcl.X, rcl.Y, rcl.X, rcl.Height)

                    End Select


                    ' ZEICHNEN Tooltip:

                    If (Me.InputMethod > InputMethod.Dialog) Then
                        ' The tooltip rounds the cursor to 5 minutes in the same way
                        ' ProcessUpEvent does, so it shows the time a release would store, before
                        ' the neighbour clamp. With Width 720 and cursor x 301 it shows 10:00.
                        rcl.Y = Height - 18

                        rcl.X = EingabeX - 15
                        rcl.Width = 30
                        rcl.Height = 15
                        Dim ti As Integer = EingabeX

                        Dim sng As Single = (CSng(ti) / CSng(Width))
                        sng *= 1440

                        ti = sng

                        If (ti Mod 5) <> 0 Then

                            Dim tempEl As Integer = ti \ 5
                            If ti Mod 5 > 2 Then
                                ti = (tempEl + 1) * 5
                            Else

                                ti = tempEl * 5
                            End If
                        End If

                        Dim str As String = VB.Format(ti \ 60, "00") & ":" & VB.Format(ti Mod 60, "00")
                        ' A configured text number is put in front of the time, and the box is
                        ' resized and re-centred on the measured string. Measuring errors keep the
                        ' fixed 30-pixel box.
                        If (Me.TextBezeichnung > 0) Then
                            Try
                                str = GetFieldtext(Me.TextBezeichnung, Projekt.AktuelleSprache + 1) + " " + str

                                Dim meassure As SizeF = gr.MeasureString(str, New Font("Times New Roman", 8, FontStyle.Regular))
                                rcl.X = EingabeX - (meassure.Width / 2)
                                rcl.Width = meassure.Width + 4
                            Catch ex As System.Exception
                            End Try
                        Else

                        End If
                        gr.FillRectangle(New SolidBrush(Color.LightGray), rcl)

                        Dim rectF1 As New RectangleF(rcl.X, rcl.Y, rcl.Width, rcl.Height)


                        gr.DrawString(str, New Font("Times New Roman", 8, FontStyle.Regular), New SolidBrush(Color.Black), rectF1)


                    End If

                Else

                End If
                ' The icon is loaded and copied on every rebuild and placed at the right edge,
                ' vertically centred. If it is taller than the control it is scaled to the control
                ' height, keeping its aspect ratio. The recorded hit area uses the image's own
                ' width and height.
                If (Me.InputMethod = InputMethod.Slider_mit_Icon) Then
                    ' Paint Helpericon
                    Dim quelle As Bitmap = GetImageFromResource("SYSTEM_Werkzeug.PNG")
                    Dim img As Bitmap = New Bitmap(quelle)
                    quelle.Dispose()
                    Dim height_ico As Integer = img.Height
                    Dim widt_ico As Integer = img.Width
                    Dim y As Integer
                    Dim x As Integer
                    y = Height - img.Height
                    If (y > 0) Then
                        y = y / 2
                    Else
                        y = 0
                        height_ico = Height
                        widt_ico = (Height / img.Height) * widt_ico
                    End If

                    x = Width - widt_ico

                    Dim imageAttr As New ImageAttributes()
                    gr.DrawImage(img, New Rectangle(x, y, widt_ico, height_ico), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, imageAttr)
                    WerkzeugX = x
                    WerkzeugY = y
                    WerkzeugW = img.Width
                    WerkzeugH = img.Height

                    img.Dispose()
                    img = Nothing


                End If
                f2.Dispose()
                f2 = Nothing
                gr.Dispose()


            End If
            ' The cached bitmap is drawn on every paint. Inactive, invalid-value and input-frame
            ' overlays go straight onto the screen graphics, so they are never part of the cache.
            e.Graphics.DrawImage(m_bmpOff, 0, 0)

            If StatusAdresse.BitAnzahl > 0 Then DrawInactive(e.Graphics)
            If ValueIsInvalid() Then DrawInvalidOnlineValue(e.Graphics, Me.Width, Me.Height, Me.ForeColor)
            If (IsCurrentInputField() AndAlso bMouseDown = False) Then DrawInputFrame(e.Graphics, Me.Width, Me.Height)


        Catch ex As System.Exception
            ' Drawing errors are swallowed. The Finally block still releases the re-entry guard.
            Dim text As String = ex.ToString.Trim
        Finally
            is_Drawing = False
        End Try


    End Sub
    ''' <summary>
    ''' Builds the label font. If FieldFontEx holds more than three entries, the current language's
    ''' entry supplies the font name from glbFieldFontList, the size and the style bits. Otherwise
    ''' the project-wide tables are used, with the language index capped at 2. Style bits: 1 bold, 2
    ''' italic, 4 strikeout, 8 underline, so 5 gives bold and strikeout. Any exception returns
    ''' Nothing, and the caller owns and disposes the font.
    ''' </summary>
    Public Function HoleSchriftart() As System.Drawing.Font

        Try
            Dim S_Replace As Boolean = False
            Dim fa As System.Drawing.FontStyle
            Dim Schriftart As String = ""
            If FieldFontEx Is Nothing Then
                S_Replace = False
            Else
                If FieldFontEx.Length > 3 Then
                    S_Replace = True

                End If
            End If
            If S_Replace = False Then
                Dim li As Integer = Projekt.AktuelleSprache

                If li > 2 Then li = 2

                Schriftart = Schriftarten(li)

                If (Textparameter(li) And 1) Then fa = FontStyle.Bold
                If (Textparameter(li) And 2) Then fa = fa Or FontStyle.Italic
                If (Textparameter(li) And 4) Then fa = fa Or FontStyle.Strikeout
                If (Textparameter(li) And 8) Then fa = fa Or FontStyle.Underline

                HoleSchriftart = New System.Drawing.Font(Schriftart, Schriftgrößen(li), fa)
            Else
                Schriftart = CType(glbFieldFontList.Item(FieldFontEx(Projekt.AktuelleSprache).FontNR), String)
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) Then fa = FontStyle.Bold
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) Then fa = fa Or FontStyle.Italic
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) Then fa = fa Or FontStyle.Strikeout
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) Then fa = fa Or FontStyle.Underline


                HoleSchriftart = New System.Drawing.Font(Schriftart, FieldFontEx(Projekt.AktuelleSprache).Fontsize, fa)
            End If
        Catch
            HoleSchriftart = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Draws an effect by stretching a one-pixel-wide strip of height h across the target. The
    ''' strip is rendered once by DrawEffectNew and cached in EffectHash under height, background
    ''' ARGB, foreground ARGB and effect name. Without an effect it just fills the background
    ''' colour.
    ''' </summary>
    Private Sub DrawEffect_(ByRef g As System.Drawing.Graphics, ByVal effects As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal w As Integer, ByVal h As Integer, ByVal fcol As System.Drawing.Color, ByVal bcol As System.Drawing.Color)
        If (effects = 0) Then  ' kein Effect
            g.FillRectangle(New SolidBrush(bcol), x0, y0, w, h)
        Else
            Dim eff As FieldEffect = CType(effects, FieldEffect)
            Dim key As String = ""
            key = CStr(h) & ":" & VB.Hex(bcol.ToArgb) & ":" & VB.Hex(fcol.ToArgb) & ":" & eff.ToString
            If EffectHash.Count > 0 And EffectHash.ContainsKey(key) Then
                Dim img As Bitmap
                img = CType(EffectHash.Item(key), Bitmap)
                DrawStretchedImage(g, img, x0, y0, w, h)
            Else
                Dim img As Bitmap

                img = New Bitmap(1, h, PixelFormat.Format32bppRgb)
                Dim gr As Graphics = Graphics.FromImage(img)

                DrawEffectNew(gr, eff, 0, 0, 1, h, bcol, fcol)
                DrawStretchedImage(g, img, x0, y0, w, h)
                EffectHash.Add(key, img)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Fills a rectangle with a cached effect strip. The key combines the height, the hex ARGB of
    ''' both colours and the effect name, so each distinct height and colour pair renders only once
    ''' through FillEffectRectangle_old and is then stretched to the width. Both the zero check and
    ''' the effect used come from the control's Effects property.
    ''' </summary>
    Private Function FillEffectRectangle(ByRef g As Graphics, ByRef MyRect As Rectangle, ByRef fCol As Color, ByRef bCol As Color, ByVal e As FieldEffect, ByRef Orientierung As Integer) As Integer
        If (Effects = 0) Then  ' kein Effect
            g.FillRectangle(New SolidBrush(bCol), MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
            Exit Function
        End If
        Dim eff As FieldEffect = CType(effects, FieldEffect)
        Dim key As String = ""
        Dim h, w, x, y As Integer
        x = MyRect.X
        y = MyRect.Y
        w = MyRect.Width
        h = MyRect.Height
        key = CStr(h) & ":" & VB.Hex(bCol.ToArgb) & ":" & VB.Hex(fCol.ToArgb) & ":" & eff.ToString
        If EffectHash.Count > 0 And EffectHash.ContainsKey(key) Then
            Dim img As Bitmap
            img = CType(EffectHash.Item(key), Bitmap)
            DrawStretchedImage(g, img, x, y, w, h)
        Else
            Dim img As Bitmap

            img = New Bitmap(1, h, PixelFormat.Format32bppRgb)
            Dim gr As Graphics = Graphics.FromImage(img)
            Dim rc As New Rectangle(0, 0, 1, h)
            FillEffectRectangle_old(gr, rc, fCol, bCol, eff, 0)
            DrawStretchedImage(g, img, x, y, w, h)
            EffectHash.Add(key, img)
        End If

    End Function
    ''' <summary>
    ''' Renders one effect directly. The Metallic variants lay gradients over the top and bottom
    ''' halves or thirds, Glass lightens only the top half, and unknown effects clear to the
    ''' background colour. For special colours GetColors supplies the gradient colours, and fewer
    ''' colours than needed (four for Metallic_2) fall back to a plain fill or no gradient.
    ''' Orientation 0 splits along the height and 1 along the width.
    ''' </summary>
    Private Function FillEffectRectangle_old(ByVal g As Graphics, ByVal MyRect As Rectangle, ByVal fCol As Color, ByVal bCol As Color, ByVal e As FieldEffect, ByVal Orientierung As Integer) As Integer
        Dim x, y, w, h As Integer
        If (Effects = 0) Then  ' kein Effect
            Exit Function
        End If

        x = MyRect.Left
        y = MyRect.Top
        w = MyRect.Width
        h = MyRect.Height
        Select Case e
            Case FieldEffect.Metallic_1
                Dim br As New SolidBrush(bCol)

                g.FillRectangle(br, x, y, w, h)
                br.Dispose()
                br = Nothing

                Select Case Orientierung
                    Case 0 ' horizontal
                        Gradient(g, x, y, w, h / 3, bCol, BrightnessColor(fCol, 80), 0)


                        Gradient(g, x, y + h / 3 * 2, w, h / 3, BrightnessColor(fCol, 80), bCol, 0)
                    Case 1 ' vertikal
                        Gradient(g, x, y, w / 3, y + h, bCol, BrightnessColor(fCol, 80), 1)

                        Gradient(g, x + w / 3, y, w / 3 * 2, h, BrightnessColor(fCol, 80), bCol, 1)
                End Select

            Case FieldEffect.Metallic_2

                If (IsSpecialColor(fCol)) Then
                    Dim col_cat() As Color = GetColors(fCol, e)
                    If col_cat IsNot Nothing AndAlso col_cat.Length >= 4 Then
                        Select Case Orientierung
                            Case 0 ' horizontal

                                Gradient(g, x, y, w, h / 2, col_cat(0), col_cat(1), 0)

                                Gradient(g, x, y + h / 2, w, h / 2, col_cat(2), col_cat(3), 0)


                            Case 1 ' vertikal
                                Gradient(g, x, y, w / 2, h, col_cat(0), col_cat(1), 1)
                                Gradient(g, x + w / 2, y, w / 2, h, col_cat(2), col_cat(3), 1)


                        End Select
                    Else
                        g.FillRectangle(New SolidBrush(fCol), MyRect)
                    End If
                    col_cat = Nothing
                Else
                    Select Case Orientierung
                        Case 0 ' horizontal

                            Gradient(g, x, y, w, h / 2, BrightnessColor(fCol, 80), BrightnessColor(fCol, 150), 0)

                            Gradient(g, x, y + h / 2, w, h / 2, BrightnessColor(fCol, 150), BrightnessColor(fCol, 70), 0)


                        Case 1 ' vertikal
                            Gradient(g, x, y, w / 2, h, BrightnessColor(fCol, 80), BrightnessColor(fCol, 150), 1)
                            Gradient(g, x + w / 2, y, w / 2, h, BrightnessColor(fCol, 150), BrightnessColor(fCol, 70), 1)


                    End Select
                End If


            Case FieldEffect.Metallic_3
                Dim br As New SolidBrush(fCol)
                g.FillRectangle(br, x, y, w, h)
                br.Dispose()
                br = Nothing


                br = New SolidBrush(fCol)

                g.FillRectangle(br, x, y, w, h)
                br.Dispose()
                br = Nothing

                If (IsSpecialColor(fCol)) Then

                    Dim col_cat() As Color = GetColors(fCol, e)
                    If col_cat IsNot Nothing AndAlso col_cat.Length >= 1 Then
                        Select Case Orientierung
                            Case 0 ' horizontal

                                Gradient(g, x, y, w, h / 3, fCol, col_cat(0), 0)

                                Gradient(g, x, y + h / 3 * 2, w, h / 3, col_cat(0), fCol, 0)


                            Case 1 ' vertikal
                                Gradient(g, x, y, w / 3, h, fCol, col_cat(0), 1)
                                Gradient(g, x + w / 3 * 2, y, w / 3, h, col_cat(0), fCol, 1)


                        End Select
                    End If
                    col_cat = Nothing
                Else
                    Select Case Orientierung
                        Case 0 ' horizontal

                            Gradient(g, x, y, w, h / 3, fCol, BrightnessColor(fCol, 180), 0)

                            Gradient(g, x, y + h / 3 * 2, w, h / 3, BrightnessColor(fCol, 180), fCol, 0)


                        Case 1 ' vertikal
                            Gradient(g, x, y, w / 3, h, fCol, BrightnessColor(fCol, 180), 1)
                            Gradient(g, x + w / 3 * 2, y, w / 3, h, BrightnessColor(fCol, 180), fCol, 1)


                    End Select

                End If


            Case FieldEffect.Metallic_4
                Dim br As New SolidBrush(bCol)

                g.FillRectangle(br, x, y, w, h)
                br.Dispose()
                br = Nothing

                If (IsSpecialColor(fCol)) Then
                    Dim col_cat() As Color = GetColors(fCol, e)
                    If col_cat IsNot Nothing AndAlso col_cat.Length >= 1 Then


                        Select Case Orientierung
                            Case 0 ' horizontal

                                Gradient(g, x, y, w, h / 2, col_cat(0), fCol, 0)

                                Gradient(g, x, y + h / 2, w, h / 2, fCol, col_cat(0), 0)


                            Case 1 ' vertikal
                                Gradient(g, x, y, w / 2, h, col_cat(0), fCol, 1)
                                Gradient(g, x + w / 2, y, w / 2, h, fCol, col_cat(0), 1)


                        End Select
                    End If
                    col_cat = Nothing
                Else
                    Select Case Orientierung
                        Case 0 ' horizontal

                            Gradient(g, x, y, w, h / 2, BrightnessColor(fCol, 200), BrightnessColor(fCol, 60), 0)

                            Gradient(g, x, y + h / 2, w, h / 2, BrightnessColor(fCol, 60), BrightnessColor(fCol, 200), 0)


                        Case 1 ' vertikal
                            Gradient(g, x, y, w / 2, h, BrightnessColor(fCol, 200), BrightnessColor(fCol, 60), 1)
                            Gradient(g, x + w / 2, y, w / 2, h, BrightnessColor(fCol, 60), BrightnessColor(fCol, 200), 1)


                    End Select
                End If
            Case FieldEffect.Glass
                Dim br As New SolidBrush(fCol)
                g.FillRectangle(br, x, y, w, h)
                br.Dispose()
                br = Nothing
                If (IsSpecialColor(fCol)) Then
                    Dim col_cat() As Color = GetColors(fCol, e)
                    If col_cat IsNot Nothing AndAlso col_cat.Length >= 1 Then
                        Select Case Orientierung
                            Case 0 ' horizontal
                                Gradient(g, x, y, w, h / 2, fCol, col_cat(0), 0)
                            Case 1 ' vertikal
                                Gradient(g, x, y, w / 2, h, fCol, col_cat(0), 1)
                        End Select
                    End If
                    col_cat = Nothing

                Else
                    Select Case Orientierung
                        Case 0 ' horizontal

                            Gradient(g, x, y, w, h / 2, fCol, BrightnessColor(fCol, 200), 0)


                        Case 1 ' vertikal
                            Gradient(g, x, y, w / 2, h, fCol, BrightnessColor(fCol, 200), 1)

                    End Select

                End If

            Case Else
                g.Clear(bCol)

        End Select

    End Function
    ''' <summary>
    ''' Bubble sort over slots 1 to 23 that moves each value with its time and leaves slot 0 out.
    ''' Unused slots (0) are treated as 1441 so they sink to the end, and afterwards anything at
    ''' 1441 or above becomes 0 again. Times 0, 720, 360, 0, … become 0, 360, 720, 0, … and the
    ''' function returns True. It returns False when no swap was needed.
    ''' </summary>
    Public Function Sort_Times() As Boolean
        ' Sortiert alle Times gemäß Ihrer größe
        Dim ret As Boolean = False
        For i As Integer = 1 To Timeline_Times.Length - 1
            If Timeline_Times(i) = 0 Then Timeline_Times(i) = 1441
        Next
SortVorgang:

        Dim bSorted As Boolean = False
        Dim tausch As Integer
        For j As Integer = 1 To Timeline_Times.Length - 2

            If Timeline_Times(j) > Timeline_Times(j + 1) Then
                tausch = Timeline_Times(j)
                Timeline_Times(j) = Timeline_Times(j + 1)
                Timeline_Times(j + 1) = tausch
                tausch = Timeline_Value(j)
                Timeline_Value(j) = Timeline_Value(j + 1)
                Timeline_Value(j + 1) = tausch
                bSorted = True
                ret = True
            End If
        Next

        ' The pass is repeated until one full pass makes no swap.
        If bSorted Then GoTo SortVorgang
        For k As Integer = 1 To Timeline_Times.Length - 1
            If Timeline_Times(k) >= 1441 Then Timeline_Times(k) = 0
        Next
        Sort_Times = ret

    End Function

    ''' <summary>
    ''' Enter opens the dialog after the same login and permission check as a mouse press. The
    ''' dialog is placed at the form's left plus half the control's Left minus 150, but not left of
    ''' the form, and at the form's top plus the control's Top.
    ''' </summary>
    Private Sub CTimeLine_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Static Passw_Count As Integer
        If Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
            If (BenutzerVerwaltung.UserLoginTime >= 1) Then

                If fr.BerechtigungVorhandenOhneDialog(Passwort) Then
                    Passw_Count += 1
                    BenutzerVerwaltung.TimerZurücksetzen()
                Else
                    If (fr.BerechtigungVorhanden(Passwort)) Then
                    End If
                    Passw_Count = 0
                    Exit Sub
                End If
                If (Passw_Count > 2) Then Passw_Count = 2
            Else
                Passw_Count = 0
                Exit Sub
            End If
        End If

        If e.KeyChar = vbCr Then
            If (Me.InputMethod > InputMethod.NoInput) Then
                Dim x As Int32 = fr.Left
                x += Me.Left / 2
                x -= 150
                If (x < fr.Left) Then x = fr.Left
                Dim y As Int32 = fr.Top
                y += Me.Top

                If (y < fr.Top) Then y = fr.Top
                ShowFormInput(-1, x, y)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Losing focus ends any drag without writing a time.
    ''' </summary>
    Private Sub CTimeLine_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        MyLostFocus()
    End Sub

End Class
