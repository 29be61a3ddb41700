''' <summary>
''' An owner-drawn Windows Forms control, derived from CSchalter, that hosts a details-view ListView
''' with ten columns. Every instance adds itself to a shared registry when constructed and removes
''' itself when disposed. SaveGroupConfig walks that registry and repaints the instances that are
''' not yet initialized. One-time setup for GROUPED mode is deferred to the first OnPaint outside
''' the designer. Changing Mode or FeldGruppierungModus starts a refresh or a reload of the group
''' configuration, but only when the value actually changes.
''' </summary>
Public Class Systemfeld

    Inherits CSchalter
    ''' <summary>
    ''' Shared registry of every live Systemfeld; SaveGroupConfig iterates it, so each instance must
    ''' be added in New and removed in Dispose.
    ''' </summary>
    Private Shared col As ArrayList = New ArrayList()

    Private m_Modus As Systemfeld_Modus
    Private m_Formatierung As String
    Private m_Ausgabe As String
    Private m_Bitmap As Bitmap
    Private m_BitmapDown As Bitmap
    Private m_MouseButton As Boolean
    Private m_MouseEvent As System.Windows.Forms.MouseEventArgs
    ''' <summary>
    ''' Becomes True on the first runtime paint; stays False until then, which is what
    ''' SaveGroupConfig checks before invalidating.
    ''' </summary>
    Private mode_init As Boolean
    Private m_hide_multiline_char As Boolean
    Private m_thin As Boolean
    Private m_ignore_designmode As Boolean
    Private m_hide_header As Boolean
    Private m_imagelist As System.Windows.Forms.ImageList
    Private m_lastupdate As Date
    Private m_aktualisiert As Boolean
    Private m_startup As Integer
    Private m_FeldGruppierungModus As Systemfeld_FeldGruppierung_Modus
    Private m_CtrlPressed As Boolean
    Private m_GridHighlight As Integer
    Public listGrouped As List(Of Integer)
    Private WithEvents GroupedTimerEdit As Timer
    Private WithEvents GroupedTimerEditEnd As Timer
    Private m_Clicked As Boolean
    Private WithEvents _blinkTimer As Timer
    Private WithEvents _listView As ListView
    Dim filter As MessageFilter
    Dim m_ListViewDateTimeFormat As String

#Region "DISPOSE"
    ''' <summary>
    ''' Removing the control from the shared list keeps SaveGroupConfig from invalidating a disposed
    ''' control; any error raised here, including one from the base Dispose, is swallowed.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        On Error GoTo ErrorHandler
        If disposing Then
            ' unregister from TickList notification
            Systemfeld.col.Remove(Me)
        End If
        MyBase.Dispose(disposing)

        Exit Sub

ErrorHandler:
        On Error GoTo 0
        Exit Sub

    End Sub 'Dispose
#End Region

    ''' <summary>
    ''' Registration happens first, so the instance is in the shared list even before the ListView
    ''' is built.
    ''' </summary>
    Sub New()
        Systemfeld.col.Add(Me)
        _listView = New ListView
        With _listView
            .View = View.Details
            .Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            .ForeColor = System.Drawing.SystemColors.ControlText
            .OwnerDraw = True
            .Tag = "OP"
            ' Takes whatever ContextMenu this control has at construction time; a menu assigned
            ' later is not passed on.
            .ContextMenu = Me.ContextMenu
            .Sorting = SortOrder.Ascending
            .Columns.Add("Nr.")
            .Columns.Add("Datum")
            .Columns.Add("Ergebnis")
            .Columns.Add("Netto")
            .Columns.Add("Brutto")
            .Columns.Add("ID")
            .Columns.Add("Bediener")
            .Columns.Add("[HP]")
            .Columns.Add("[TARE]")
            .Columns.Add("")
            ' Gives all ten columns a width of 50, then the block below overrides the first nine,
            ' so only the last, unnamed column keeps 50.
            For i As Int32 = 0 To 9
                .Columns(i).Width = 50
            Next

            ' The condition is the constant 1, so these widths are always applied.
            If 1 Then
                .Columns(0).Width = 30
                .Columns(1).Width = 100
                .Columns(2).Width = 70
                .Columns(3).Width = 70
                .Columns(4).Width = 70
                .Columns(5).Width = 90
                .Columns(6).Width = 90
                .Columns(7).Width = 70
                .Columns(8).Width = 70
            End If

            AddHandler .ColumnClick, AddressOf Systemfeld_ListView_ColumnClick
            AddHandler .ColumnWidthChanged, AddressOf Systemfeld_ListView_ColumnWidthChanged
        End With

        filter = New MessageFilter(_listView)

    End Sub

    Property Mode() As Systemfeld_Modus
        Get
            Return m_Modus
        End Get
        Set(ByVal Value As Systemfeld_Modus)
            ' Assigning the current value again does nothing; only a real change triggers
            ' AktualisierenIntern.
            If Value <> m_Modus Then
                m_Modus = Value
                Call AktualisierenIntern()
            End If
        End Set
    End Property

    Property FeldGruppierungModus() As Systemfeld_FeldGruppierung_Modus
        Get
            Return m_FeldGruppierungModus
        End Get
        Set(ByVal Value As Systemfeld_FeldGruppierung_Modus)
            ' As with Mode, LoadGroupConfig runs only when the grouping mode actually changes.
            If Value <> m_FeldGruppierungModus Then
                m_FeldGruppierungModus = Value
                Call LoadGroupConfig()
            End If
        End Set
    End Property

    Property DateTimeFormatString() As String
        Get
            Return m_ListViewDateTimeFormat
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning "" while the field
            ' is still Nothing leaves it Nothing.
            If Value <> m_ListViewDateTimeFormat Then
                m_ListViewDateTimeFormat = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' One-shot handoff: the timer stops itself, then starts GroupedTimerEdit unless the INI key
    ''' GROUPED/PasswordEnabled reads as 1.
    ''' </summary>
    Private Sub GroupedTimerEditEnd_Tick(ByVal a As Object, ByVal b As EventArgs) Handles GroupedTimerEditEnd.Tick
        GroupedTimerEditEnd.Stop()
        If p_ini_read_int32("GROUPED", "PasswordEnabled", 0, False) = 1 Then
            Exit Sub
        End If

        GroupedTimerEdit.Start()
    End Sub 'GroupedTimerEditEnd_Tick

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' GetAsyncKeyState sets its high bit while Ctrl is held. Only that case counts as
        ' pressed.
        If (GetAsyncKeyState(Keys.ControlKey) And &H8000) <> 0 Then
            m_CtrlPressed = True
        Else
            m_CtrlPressed = False
        End If
        ' The Integer 1 converts to True; OnMouseUp sets it back to False, so the flag is True
        ' only while a button is held over the control.
        m_Clicked = 1

    End Sub 'OnMouseDown

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        m_Clicked = 0
    End Sub 'OnMouseUp

    Public Overrides Sub ProcessDownEvent(ByVal e As MouseEventArgs)

        Exit Sub

    End Sub 'ProcessDownEvent

    Public Overrides Sub ProcessUpEvent(ByVal e As MouseEventArgs)

        ' Both branches end in Invalidate, so the control repaints on every mouse-up whatever the
        ' option or mode; this branch only exits earlier.
        If p_GraphikOptimierung = 1 Then   ' Screen nicht sofort zugefügte Kurven anzeigen ???
            If Mode = Systemfeld_Modus.GROUPED Then
                Me.Invalidate()
                Exit Sub
            End If
        End If

        Me.Invalidate()

        Exit Sub

    End Sub 'ProcessUpEvent

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        Exit Sub

    End Sub 'OnClick

    Public Property FeldGruppierungWriteMode() As Int32
        Get
            ' In any mode other than FREMDWAAGEN the getter returns nothing explicitly, so it
            ' yields the Int32 default 0; the setter discards its value.
            If Mode = Systemfeld_Modus.FREMDWAAGEN Then
                Return KeyNr
            End If
        End Get
        Set(ByVal value As Int32)

        End Set
    End Property


    Private Sub ClickTimer_Tick(ByVal a As Object, ByVal b As EventArgs)
    End Sub 'ClickTimer_Tick


    Private Sub FeldGruppierung_001()

    End Sub

    Private Sub FeldGruppierung_002()

    End Sub

    Private Sub FeldGruppierung_003()

    End Sub

    Private Sub FeldGruppierung_004()

    End Sub

    Private Sub FeldGruppierung_005()

    End Sub

    Private Sub FeldGruppierung_006()
    End Sub


    Private Sub _blinkTimer_Tick(ByVal a As Object, ByVal b As EventArgs) Handles _blinkTimer.Tick
        ' While p_blink is 0 the timer is not stopped and keeps ticking; any nonzero value stops
        ' it on the next tick.
        If p_blink = 0 Then
            Exit Sub
        End If

        _blinkTimer.Stop()
    End Sub


    Private Sub Systemfeld_ListView_ColumnClick(ByVal a As Object, ByVal b As ColumnClickEventArgs)

    End Sub

    Private Sub Systemfeld_ListView_ColumnWidthChanged(ByVal a As Object, ByVal b As ColumnWidthChangedEventArgs)

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If DesignMode Then
            MyBase.OnPaint(e)
            Exit Sub
        End If

        ' mode_init is Boolean, so comparing with 0 is True only while it is False; setting it
        ' before the setup work ensures the block runs once even if a later call triggers another
        ' paint.
        If mode_init = 0 Then
            mode_init = 1
            Select Case m_Modus
                Case Systemfeld_Modus.GROUPED
                    ' Gruppierungsfelder setzen, anpassen bzw. entfernen
                    Call LoadGroupConfig()
                    ' The parameterless IndexSetzen always returns -1, so in GROUPED mode
                    ' AktualisierenIntern runs on every first paint.
                    If IndexSetzen() <> 8 Then Call AktualisierenIntern()
                Case Else

            End Select
        End If

        MyBase.OnPaint(e)
    End Sub 'OnPaint
    Private Function SystemFeldVisible() As Boolean
        Return True


    End Function
    ''' <summary>
    ''' Searches dimension 0 by default.
    ''' </summary>
    Protected Overrides Function IndexSetzen(ByVal arr As Array) As Short
        IndexSetzen = Me.IndexSetzen(arr, 0)
    End Function

    Private Overloads Function IndexSetzen() As Short
        IndexSetzen = -1
    End Function
    ''' <summary>
    ''' Returns the first index whose element is this same object (reference equality, not value
    ''' equality), or -1 when the dimension exceeds the array's rank or no match exists; for
    ''' example, with three controls and this one at position 2 the result is 2.
    ''' </summary>
    Protected Overrides Function IndexSetzen(ByVal arr As Array, ByVal dimension As Integer) As Short
        If Not Me.SystemFeldVisible Then Return False

        Dim res As Short = -1
        Dim i As Integer

        If dimension >= arr.Rank Then Return -1
        For i = 0 To arr.GetUpperBound(dimension)
            If Object.ReferenceEquals(arr.GetValue(i), Me) Then
                res = CShort(i)
                Exit For
            End If
        Next i
        Return res
    End Function


    Private Sub VisibleOptionen(ByVal a As Int32, ByVal b As Int32)


    End Sub


    Private Sub VisibleMaxMinXYZ(ByVal a As Int32, ByVal b As Int32)


    End Sub
    Private Sub VisibleMittelwertname(ByVal a As Int32, ByVal b As Int32)


    End Sub

    Public Sub LoadGroupConfig()

    End Sub


    Public Sub SaveGroupConfig()

        ' Invalidating an uninitialized instance forces OnPaint, which is where its one-time
        ' GROUPED setup runs; instances already initialized are not repainted.
        For a As Int32 = 0 To Systemfeld.col.Count - 1
            If Not DirectCast(Systemfeld.col(a), Systemfeld).mode_init Then
                DirectCast(Systemfeld.col(a), Systemfeld).Invalidate()
            End If
        Next

    End Sub

    Private Sub MyControls()
        ' The rest of this routine applies only to GROUPED mode.
        If Mode <> Systemfeld_Modus.GROUPED Then Exit Sub


    End Sub

    Private Sub CreateMyControls()


    End Sub

    Private Sub AktualisierenIntern(Optional ByVal all As Boolean = False, Optional ByVal feld_sqlNAME As String = "")


    End Sub

    Private Sub AktualisierenIntern_FREMDWAAGEN_ONE(ByVal F_Name As String)



    End Sub

    Private Sub AktualisierenIntern_FREMDWAAGEN(ByVal Feldname_sql As String, ByVal F_ID1 As String)

    End Sub

    Public Overrides Sub Aktualisieren()

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal a As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

    End Sub

    Private Sub PrintDataset()


    End Sub

    Private Sub LV_DoubleClick(ByVal a As Object, ByVal b As EventArgs)


    End Sub

    Private Sub Systemfeld_MouseUp(ByVal a As Object, ByVal b As System.Windows.Forms.MouseEventArgs)
        On Error GoTo ErrorHandler


        ' Only the combination of the GraphikOptimierung option with GROUPED mode causes a repaint
        ' here; any error is caught and dropped silently.
        If p_GraphikOptimierung = 1 Then   ' Screen nicht sofort zugefügte Kurven anzeigen ???
            If Mode = Systemfeld_Modus.GROUPED Then
                Me.Invalidate()
                Exit Sub
            End If
        End If

        Exit Sub

ErrorHandler:
        On Error GoTo 0
        Exit Sub

    End Sub

End Class
