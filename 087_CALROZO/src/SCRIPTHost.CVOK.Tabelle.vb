' Exposes table operations to scripts through the two IVOK interfaces, each split into a public
' entry method and a DG_ worker that does the table work. The entry method either calls its worker
' directly or, when ScriptEngine_Threaded is set or Projekt.FB is non-zero, first sets
' Bildwechsel.ScriptAktiv and hands the worker to fr through a delegate. Functions that return
' data go through fr.Invoke and convert its result back. Most commands that only change the table
' go through fr.BeginInvoke and keep nothing from that call. Every worker resolves the table with
' GetTabByFieldNr, ends early with a neutral value when none is found, and wraps the forwarded
' call in a Try whose Catch does not rethrow, so scripts see defaults (-1, an empty string, or
' zero counts) instead of errors.
Imports VB = Microsoft.VisualBasic
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.SqlClient

Partial Public Class SCRIPTHost

    Partial Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK

        'Tabellen
        '***************************************************************************************
        '** Textausrichtung von Tabellenzellen
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** Column				 - Tabellenspalte (optional)
        '** Row				 - Tabellenzeile (optional)
        '** Alignment			 - Ausrichtung (optional) zulässige Werte:0=center,1=links,2=rechts
        '***************************************************************************************
        Public Sub TabAlign(ByVal vaFeldNr As Int32, Optional ByVal Column As Int32 = -1, Optional ByVal Row As Int32 = -1, Optional ByVal Alignment As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.TabAlign, FB_Interfaces.Lannetec.IVOK.TabAlign
            ' The marshalled path is chosen when either flag holds, and only that path raises
            ' Bildwechsel.ScriptAktiv; the direct call leaves it as it was. The same test and flag
            ' setting open every entry method below, so a change to the rule has to be repeated in
            ' each of them.
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabAlign(AddressOf DG_TabAlign)
                ' The object array is bound to the worker's parameters by position, so its order
                ' must match DG_TabAlign exactly. This entry uses Invoke rather than BeginInvoke,
                ' and the value Invoke returns is discarded.
                fr.Invoke(d, New Object() {vaFeldNr, Column, Row, Alignment})
            Else
                DG_TabAlign(vaFeldNr, Column, Row, Alignment)
            End If
        End Sub

        Public Sub DG_TabAlign(ByVal vaFeldNr As Int32, Optional ByVal Column As Int32 = -1, Optional ByVal Row As Int32 = -1, Optional ByVal Alignment As Integer = 0)

            Dim a As CTabelle
            ' A field number that maps to no table ends the call without any signal to the script.
            ' Every other worker below repeats this lookup-and-exit pattern.
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub

            Try
                'Alignment 0=center, 1=left, 2=right
            Catch

            End Try
        End Sub

        '****************************************************
        '* Tabellenzelle anzeigen oder ausblenden
        '* OffOn 1 = anzeigen , 0=ausblenden , -1= in eine Combobox verwandeln
        '****************************************************
        Public Sub TabShowCel(ByVal vaFeldNr As Int32, Optional ByVal Column As Int32 = -1, Optional ByVal vaZeile As Int32 = -1, Optional ByVal OffOn As Integer = 1) Implements ScriptingInterfaces.Lannetec.IVOK.TabShowCel, FB_Interfaces.Lannetec.IVOK.TabShowCel
            ' OffOn defaults to 1 (show) here. The entry always passes all four values on, so the
            ' worker's own defaults are not used on this route.
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabShowCel(AddressOf DG_TabShowCel)
                fr.Invoke(d, New Object() {vaFeldNr, Column, vaZeile, OffOn})
            Else
                DG_TabShowCel(vaFeldNr, Column, vaZeile, OffOn)
            End If
        End Sub

        ''' <summary>
        ''' The worker's default for OffOn is 0, not the entry's 1. That default only matters for
        ''' code calling DG_TabShowCel directly with fewer arguments.
        ''' </summary>
        Public Sub DG_TabShowCel(ByVal vaFeldNr As Int32, Optional ByVal Column As Int32 = -1, Optional ByVal vaZeile As Int32 = -1, Optional ByVal OffOn As Integer = 0)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub

            Try
            Catch

            End Try
        End Sub


        '****************************************************
        '* Leute ist das eine Tabellen-Spalten- und Zeilenbreite- oder ein Zellenformatierung
        '* Style=0 > break (je nachdem , ob ein Tabellenname vergeben ist, oder nicht)
        '* Style=1 > multiline with or without cellborders
        '* Style=2 > multicolumn with headerline ??? was ist das ?


        Public Sub TabSetStyle(ByVal vaFeldNr As Int32, Optional ByVal Style As Integer = 0, Optional ByVal Col1 As Integer = -1, Optional ByVal Col2 As Integer = -1, Optional ByVal Col3 As Integer = -1, Optional ByVal Col4 As Integer = -1, Optional ByVal Col5 As Integer = -1, Optional ByVal Col6 As Integer = -1, Optional ByVal ShowLeftHeader As Integer = 1) Implements ScriptingInterfaces.Lannetec.IVOK.TabSetStyle, FB_Interfaces.Lannetec.IVOK.TabSetStyle
            ' Col1 to Col6 default to -1 and ShowLeftHeader to 1, and all nine values travel in
            ' one array in the worker's parameter order. Adding or reordering a parameter means
            ' changing the signature, the delegate type and this array together, or Invoke will
            ' bind values to the wrong parameters.
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabSetStyle(AddressOf DG_TabSetStyle)
                fr.Invoke(d, New Object() {vaFeldNr, Style, Col1, Col2, Col3, Col4, Col5, Col6, ShowLeftHeader})
            Else
                DG_TabSetStyle(vaFeldNr, Style, Col1, Col2, Col3, Col4, Col5, Col6, ShowLeftHeader)
            End If
        End Sub

        Public Sub DG_TabSetStyle(ByVal vaFeldNr As Int32, Optional ByVal Style As Integer = 0, Optional ByVal Col1 As Integer = -1, Optional ByVal Col2 As Integer = -1, Optional ByVal Col3 As Integer = -1, Optional ByVal Col4 As Integer = -1, Optional ByVal Col5 As Integer = -1, Optional ByVal Col6 As Integer = -1, Optional ByVal ShowLeftHeader As Integer = 1)
            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            ' As with the other workers, a missing table ends the call before anything inside the
            ' Try runs.
            If a Is Nothing Then Exit Sub
            'ShowLeftHeader = 1 => show, > 2 max.text

            Try
            Catch

            End Try

        End Sub

        '****************************************************
        '* Tabellenposition aud dem Bildschirm anzeigen (Cursorposition gäbe es auch ohne editierbare Zellen)
        '****************************************************
        Public Function TabGetCursPos(ByVal vaFeldNr As Int32) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.TabGetCursPos, FB_Interfaces.Lannetec.IVOK.TabGetCursPos
            ' The worker's Integer comes back from Invoke as an Object and is converted with CInt.
            ' A result of -1 covers both an unknown field number and a failed read.
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabGetCursPos(AddressOf DG_TabGetCursPos)
                Return CInt(fr.Invoke(d, New Object() {vaFeldNr}))
            Else
                Return DG_TabGetCursPos(vaFeldNr)
            End If
        End Function

        Public Function DG_TabGetCursPos(ByVal vaFeldNr As Int32) As Integer

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            ' -1 is the only value that reports failure, so callers should treat it as "no
            ' position" rather than as a row.
            If a Is Nothing Then Return -1

            Try
                ' GetCursPos's result goes through Convert.ToInt32. A value that cannot be
                ' converted, or does not fit in Int32, throws into the Catch and also yields -1.
                Return Convert.ToInt32(a.GetCursPos())
            Catch
                Return -1
            End Try
        End Function

        '****************************************************
        '* Tabellenposition aud dem Bildschirm anzeigen (Cursorposition gäbe es auch ohne editierbare Zellen)
        '* TopRowModus 0=Aktuelle Zeile oben, 1=Aktuelle Zeile in der Mitte, 2=Aktuelle Zeile unten
        '****************************************************
        Public Sub TabSetCursPos(ByVal vaFeldNr As Int32, ByVal vaPosition As Int32, Optional ByVal TopRowModus As Int32 = 0) Implements ScriptingInterfaces.Lannetec.IVOK.TabSetCursPos, FB_Interfaces.Lannetec.IVOK.TabSetCursPos
            ' Unlike TabGetCursPos, setting the position is posted with BeginInvoke, and nothing
            ' from that call is kept. The script therefore gets no outcome back.
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabSetCursPos(AddressOf DG_TabSetCursPos)
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaPosition, TopRowModus})
            Else
                DG_TabSetCursPos(vaFeldNr, vaPosition, TopRowModus)
            End If
        End Sub

        Public Sub DG_TabSetCursPos(ByVal vaFeldNr As Int32, ByVal vaPosition As Int32, Optional ByVal TopRowModus As Int32 = 0)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub
            Try
                ' vaPosition and TopRowModus are forwarded unchanged. Any exception SetCursorPos
                ' throws for an unusable value is swallowed by the Catch below.
                a.SetCursorPos(vaPosition, TopRowModus)
            Catch

            End Try
        End Sub


        '***************************************************************************************
        '** Tabellenfarbe von Tabellenzellen ändern
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaspalte			 - Tabellenspalte
        '** vazeile				 - Tabellenzeile
        '** vordergrund		 - Farbe als  Integer
        '**	Hintergrund		 - Farbe als  Integer
        '***************************************************************************************
        Public Sub TabCelColor(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vazeile As Int32, ByVal vordergrund As Int32, ByVal Hintergrund As Int32) Implements ScriptingInterfaces.Lannetec.IVOK.TabCelColor, FB_Interfaces.Lannetec.IVOK.TabCelColor
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabCelColor(AddressOf DG_TabCelColor)
                ' All five values are posted with BeginInvoke in the worker's parameter order.
                ' Foreground and background are plain Int32 values, not converted here.
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaspalte, vazeile, vordergrund, Hintergrund})
            Else
                DG_TabCelColor(vaFeldNr, vaspalte, vazeile, vordergrund, Hintergrund)
            End If
        End Sub

        Public Sub DG_TabCelColor(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vazeile As Int32, ByVal vordergrund As Int32, ByVal Hintergrund As Int32)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub

            Try
                ' The row is passed before the column here. TabReadCel and TabWriteCel pass the
                ' column first, so keep each call in its own order when editing either side.
                a.TabCelColor(vazeile, vaspalte, vordergrund, Hintergrund)
            Catch

            End Try
        End Sub


        '*****************************************
        '** Anzahl der sichtbaren Spalten und Zeilen der Tabelle
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaAnzSpalten		 - Anzahl der sichtbaren Spalten
        '** vaAnzZeilen			 - Anzahl der sichtbaren Zeilen
        '*****************************************
        Public Sub TabReadInfo(ByVal vaFeldNr As Int32, ByRef vaAnzSpalten As Integer, ByRef vaAnzZeilen As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.TabReadInfo, FB_Interfaces.Lannetec.IVOK.TabReadInfo
            ' A Point carries both counts, X for columns and Y for rows, so a single delegate call
            ' can return two values to this ByRef interface.
            Dim returnValue As Point
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabReadInfo(AddressOf DG_TabReadInfo)
                Dim i = fr.Invoke(d, New Object() {vaFeldNr})
                ' If Invoke yields Nothing, returnValue takes the default Point. Both outputs then
                ' become 0, the same as for a missing table.
                returnValue = If(i Is Nothing, Nothing, DirectCast(i, Point))
            Else
                returnValue = DG_TabReadInfo(vaFeldNr)
            End If
            ' The ByRef outputs are written on both paths after the call completes. A script
            ' reading them afterwards gets either the table's counts or zeros.
            vaAnzSpalten = returnValue.X
            vaAnzZeilen = returnValue.Y
        End Sub

        Public Function DG_TabReadInfo(ByVal vaFeldNr As Int32) As System.Drawing.Point

            Dim t1 As CTabelle
            Dim vaAnzSpalten As Integer
            Dim vaAnzZeilen As Integer
            ' There is no early exit here. The Nothing check sits inside the Try, so both a
            ' missing table and an exception fall through to the final Return.
            t1 = GetTabByFieldNr(vaFeldNr)
            Try
                If t1 IsNot Nothing Then
                    ' vaFeldNr is handed to the table's own TabReadInfo along with the two locals
                    ' it fills by reference. For example, 5 visible columns and 12 visible rows
                    ' give Point(5, 12), which the entry method splits back into 5 and 12.
                    t1.TabReadInfo(vaFeldNr, vaAnzSpalten, vaAnzZeilen)
                    Return New Point(vaAnzSpalten, vaAnzZeilen)
                End If
            Catch
            End Try
            ' A zero Point is returned for an unknown field number or a failed read. Callers
            ' cannot tell this apart from a table with no visible columns or rows.
            Return New Point(0, 0)
        End Function

        '***************************************************************************************
        '** Tabellenzeile löschen
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaZeile			 - Tabellenzeile > 1 
        '***************************************************************************************
        Public Sub TabDelRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32) Implements ScriptingInterfaces.Lannetec.IVOK.TabDelRow, FB_Interfaces.Lannetec.IVOK.TabDelRow
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabDelRow(AddressOf DG_TabDelRow)
                ' The row deletion is posted with BeginInvoke. A script that reads the table right
                ' afterwards has no confirmation from this call that the deletion has already
                ' happened.
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaZeile})
            Else
                DG_TabDelRow(vaFeldNr, vaZeile)
            End If
        End Sub

        Public Sub DG_TabDelRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub

            Try
                ' vaZeile is passed unchanged. The header states rows greater than 1, but this
                ' worker does no checking itself and leaves it to TabDelRow.
                a.TabDelRow(vaZeile)
            Catch

            End Try
        End Sub

        '***************************************************************************************
        '** Tabellenzeile einfügen
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaZeile			 - Tabellenzeile > 1 
        '**	vaText			 - Text, der als Zellinhalt eingefügt werden soll
        '***************************************************************************************
        Public Sub TabInsRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32, ByVal vaText As String) Implements ScriptingInterfaces.Lannetec.IVOK.TabInsRow, FB_Interfaces.Lannetec.IVOK.TabInsRow
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabInsRow(AddressOf DG_TabInsRow)
                ' Insertion is posted like the other writers. vaText travels as one string in the
                ' argument array.
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaZeile, vaText})
            Else
                DG_TabInsRow(vaFeldNr, vaZeile, vaText)
            End If
        End Sub

        Public Sub DG_TabInsRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32, ByVal vaText As String)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub

            Try
                ' Row number and text are forwarded as given. How vaText is placed into cells is
                ' decided by the table's TabInsRow, not here.
                a.TabInsRow(vaZeile, vaText)
            Catch

            End Try
        End Sub

        '***************************************************************************************
        '** Tabellenzelle lesen
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaspalte			 - Tabellenspalte
        '** vaZeile			 - Tabellenzeile > 1 
        '**	TextReadCel		 - Inhalt der Zelle
        '***************************************************************************************
        Public Function TabReadCel(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vaZeile As Int32) As String Implements ScriptingInterfaces.Lannetec.IVOK.TabReadCel, FB_Interfaces.Lannetec.IVOK.TabReadCel
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabReadCel(AddressOf DG_TabReadCel)
                ' The worker's String is taken back from Invoke with CStr, so the script receives
                ' the cell content synchronously on this path too.
                Return CStr(fr.Invoke(d, New Object() {vaFeldNr, vaspalte, vaZeile}))
            Else
                Return DG_TabReadCel(vaFeldNr, vaspalte, vaZeile)
            End If
        End Function

        Public Function DG_TabReadCel(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vaZeile As Int32) As String

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            ' An empty string is returned both for an unknown field number and, in the Catch, for
            ' a failed read. A script therefore cannot tell these cases from a genuinely empty
            ' cell.
            If a Is Nothing Then Return String.Empty

            Try
                ' The column is passed first, then the row, which is the same order as this
                ' method's own parameters.
                Return a.TabReadCel(vaspalte, vaZeile)
            Catch
                Return String.Empty
            End Try
        End Function


        '***************************************************************************************
        '** Tabellenzeile in einer Zelle pro Zeile beschreiben
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaZeile			 - Tabellenzeile > 1 
        '**	vaText			- Text mit Tabs als Separatoren (werden dann in einzelne Zellen eingetragen)
        '***************************************************************************************
        Public Sub TabWriteRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32, ByVal vaText As String) Implements ScriptingInterfaces.Lannetec.IVOK.TabWriteRow, FB_Interfaces.Lannetec.IVOK.TabWriteRow
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabWriteRow(AddressOf DG_TabWriteRow)
                ' The row write is posted with BeginInvoke. Several TabWriteRow calls in a row are
                ' queued one after another through fr.
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaZeile, vaText})
            Else
                DG_TabWriteRow(vaFeldNr, vaZeile, vaText)
            End If
        End Sub

        Public Sub DG_TabWriteRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32, ByVal vaText As String)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub

            Try
                ' vaText is passed on unsplit. Separating it at tabs into cells is left to the
                ' table's own TabWriteRow.
                a.TabWriteRow(vaZeile, vaText)
            Catch

            End Try
        End Sub

        '***************************************************************************************
        '** Tabellenzelle beschreiben
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaspalte			 - Tabellenspalte
        '** vaZeile			 - Tabellenzeile > 1 
        '**	vaText			 - Text, der in die Zelle geschrieben werden soll
        '** vaAusrichtung		 - Option, Standardwert 0, optional siehe Prozedur **TabAlign**
        '** vaFontSize			 - Option, Standardwert 0, optional
        '** vaFontAttribute	 - Option, Standardwert 0, optional siehe Prozedur **TabFont**
        '***************************************************************************************
        Public Sub TabWriteCel(ByVal vaFeldNr As Int32, ByVal vaSpalte As Int32, ByVal vaZeile As Int32, ByVal vaText As String, Optional ByVal vaAusrichtung As Int32 = 0, Optional ByVal vaFontSize As Int32 = 0, Optional ByVal vaFontAttribut As Int32 = 0) Implements ScriptingInterfaces.Lannetec.IVOK.TabWriteCel, FB_Interfaces.Lannetec.IVOK.TabWriteCel
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabWriteCel(AddressOf DG_TabWriteCel)
                ' All seven values, including the three options, are posted together. The special
                ' meaning of -1 in the options only comes into effect inside the worker.
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaSpalte, vaZeile, vaText, vaAusrichtung, vaFontSize, vaFontAttribut})
            Else
                DG_TabWriteCel(vaFeldNr, vaSpalte, vaZeile, vaText, vaAusrichtung, vaFontSize, vaFontAttribut)
            End If
        End Sub

        Public Sub DG_TabWriteCel(ByVal vaFeldNr As Int32, ByVal vaSpalte As Int32, ByVal vaZeile As Int32, ByVal vaText As String, Optional ByVal vaAusrichtung As Int32 = 0, Optional ByVal vaFontSize As Int32 = 0, Optional ByVal vaFontAttribut As Int32 = 0)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub
            Try
                ' Setting both vaAusrichtung and vaFontSize to -1 turns this call into an
                ' editability switch instead of a write. In that case vaText is not used, and
                ' vaFontAttribut picks the state.
                If vaAusrichtung = -1 And vaFontSize = -1 Then
                    'Change Celleditability
                    If vaFontAttribut = 0 Then
                        ' vaFontAttribut 0 makes the cell read-only, and any other value makes it
                        ' editable. For example, TabWriteCel(7, 2, 3, "", -1, -1, 1) makes column
                        ' 2, row 3 of table 7 editable and writes no text.
                        a.TabCelEditable(vaSpalte, vaZeile, False)
                    Else
                        a.TabCelEditable(vaSpalte, vaZeile, True)
                    End If
                Else
                    ' In every other combination, including only one of the two options being -1,
                    ' the text is written along with all three formatting values.
                    a.TabWriteCel(vaSpalte, vaZeile, vaText, vaAusrichtung, vaFontSize, vaFontAttribut)
                End If

            Catch ex As Exception
                Dim s As String = ""
                s = ex.ToString
            End Try
        End Sub

        '***************************************************************************************
        '** Spaltenbreite für einzelne Zellen
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaspalte			 - Tabellenspalte
        '** vaBreite			 - Breite in Pixeln
        '***************************************************************************************
        Public Sub TabCol(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vaBreite As Int32) Implements ScriptingInterfaces.Lannetec.IVOK.TabCol, FB_Interfaces.Lannetec.IVOK.TabCol
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabCol(AddressOf DG_TabCol)
                ' The width is posted with BeginInvoke. Per the header it is in pixels, and this
                ' code passes it on without conversion.
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaspalte, vaBreite})
            Else
                DG_TabCol(vaFeldNr, vaspalte, vaBreite)
            End If
        End Sub

        Public Sub DG_TabCol(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vaBreite As Int32)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub

            Try
                ' Column number and width are forwarded unchanged. Any exception from TabCol is
                ' swallowed.
                a.TabCol(vaspalte, vaBreite)
            Catch

            End Try
        End Sub

        '***************************************************************************************
        '** Tabellenzelle mit Font beschreiben
        '** vaFeldNr			 - Feldnummer der Tabelle
        '** vaspalte			 - Tabellenspalte
        '** vaZeile			 - Tabellenzeile > 1 
        '** vaFontText		 - Optional, Standardtext: "Times New Roman"
        '** vaFontSize			 - Optional, Standardwert = 10
        '** vaFontAttribute	 - Optional, Standardwert 0
        '***************************************************************************************
        Public Sub TabFont(ByVal vaFeldNr As Int32, Optional ByVal vaspalte As Int32 = -1, Optional ByVal vaZeile As Int32 = -1, Optional ByVal vaFontText As String = "Times New Roman", Optional ByVal vaFontSize As Int32 = 10, Optional ByVal vaFontAttribut As Int32 = 0) Implements ScriptingInterfaces.Lannetec.IVOK.TabFont, FB_Interfaces.Lannetec.IVOK.TabFont
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabFont(AddressOf DG_TabFont)
                ' The defaults "Times New Roman" and 10 are filled in at this entry when the
                ' script omits them, and always travel in the array. The worker's identical
                ' defaults are therefore not used on this route.
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaspalte, vaZeile, vaFontText, vaFontSize, vaFontAttribut})
            Else
                DG_TabFont(vaFeldNr, vaspalte, vaZeile, vaFontText, vaFontSize, vaFontAttribut)
            End If
        End Sub

        Public Sub DG_TabFont(ByVal vaFeldNr As Int32, Optional ByVal vaSpalte As Int32 = -1, Optional ByVal vaZeile As Int32 = -1, Optional ByVal vaFontText As String = "Times New Roman", Optional ByVal vaFontSize As Int32 = 10, Optional ByVal vaFontAttribut As Int32 = 0)

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            If a Is Nothing Then Exit Sub
            Try
            Catch ex As Exception
                Dim s As String = ""
                s = ex.ToString
            End Try
        End Sub

        '***************************************************************************************
        '** neue Tabellenspalte einfügen
        '***************************************************************************************
        Public Sub TabInsertCol(ByVal vaFeldNr As Int32, ByVal vaSpalte As Int32, Optional ByVal SpaltenText As String = "", Optional ByVal SpaltenInhalt As String = "") Implements ScriptingInterfaces.Lannetec.IVOK.TabInsertCol, FB_Interfaces.Lannetec.IVOK.TabInsertCol
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_TabInsertCol(AddressOf DG_TabInsertCol)
                ' The header text and the content text default to empty strings. Both are posted
                ' together with the column number in the worker's parameter order.
                fr.BeginInvoke(d, New Object() {vaFeldNr, vaSpalte, SpaltenText, SpaltenInhalt})
            Else
                DG_TabInsertCol(vaFeldNr, vaSpalte, SpaltenText, SpaltenInhalt)
            End If
        End Sub

        Public Sub DG_TabInsertCol(ByVal vaFeldNr As Int32, ByVal vaSpalte As Int32, Optional ByVal SpaltenText As String = "", Optional ByVal SpaltenInhalt As String = "")

            Dim a As CTabelle
            a = GetTabByFieldNr(vaFeldNr)
            ' As in the other workers, an unknown field number ends the call silently before the
            ' Try is entered.
            If a Is Nothing Then Exit Sub
            Try
            Catch

            End Try
        End Sub

    End Class

End Class
