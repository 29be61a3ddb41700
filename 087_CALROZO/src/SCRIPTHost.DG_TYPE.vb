' Delegaten für fr.Invoke: die Aufrufe aus den Skripten laufen so im Thread des Bildes.
' Jeder hat die Parameter der DG_-Methode, die er aufruft.
Partial Public Class SCRIPTHost
    Partial Public Class CVOK
        ''' <summary>
        ''' Each delegate here fixes only a signature. Control.Invoke and BeginInvoke match the
        ''' Object array to it by position and by type, not by parameter name, so a wrong element
        ''' count or a wrong element type fails at run time rather than at compile time. Function
        ''' types such as this one return their result boxed as Object, and the caller casts it
        ''' back, as TabGetRowSelected does with CInt.
        ''' </summary>
        Private Delegate Function DG_TYPE_LW_GetXaxisscale(ByVal fieldNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetXaxisStepping(ByVal fieldNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetFilename(ByVal fieldNo As Integer) As String
        ''' <summary>
        ''' A Sub delegate type like this suits BeginInvoke: the caller neither waits for the call
        ''' nor needs a result from it.
        ''' </summary>
        Private Delegate Sub DG_TYPE_CallDBRep(ByVal SegNR As Integer, ByVal DBName As String, ByVal Reporttyp As Integer)
        Private Delegate Sub DG_TYPE_Mediaexecute(ByVal FeldNR As Integer, ByVal Befehl As String)
        Private Delegate Sub DG_TYPE_Hardcopy(ByVal X As Integer, ByVal Y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer)
        ''' <summary>
        ''' The four region integers come in the same order as in Hardcopy, but after the file name,
        ''' so the argument array must put the file name first.
        ''' </summary>
        Private Delegate Sub DG_TYPE_HardcopyToFile(ByVal Filename1 As String, ByVal X As Integer, ByVal Y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer)
        ''' <summary>
        ''' The argument array must list all nine values in this order: five strings, then four
        ''' integers.
        ''' </summary>
        Private Delegate Sub DG_TYPE_Meldefenster(ByVal MelBoTitel As String, ByVal MelBoMeld As String, ByVal MelBoTxtB1 As String, ByVal MelBoTxtB2 As String, ByVal MelBoTxtB3 As String, ByVal MelBoFu As Integer, ByVal MelBoPVGR As Integer, ByVal MelBoPVNR As Integer, ByVal MelBoSymb As Integer)
        Private Delegate Sub DG_TYPE_MeldefensterClose()
        ''' <summary>
        ''' A Function delegate passed to BeginInvoke would lose its Integer result, so a caller
        ''' that needs the value must use Invoke and wait for the UI thread.
        ''' </summary>
        Private Delegate Function DG_TYPE_PrintText(ByVal Datei As String, ByVal TextHand As String, ByVal Drucker As String, ByVal Fontname As String, ByVal Fontsize As Integer) As Integer
        Private Delegate Sub DG_TYPE_PrintDocument(ByVal BildNummer As Integer, ByVal Drucker As String, ByVal Druckerparameter As String)
        ''' <summary>
        ''' Rectangle is a structure, so the value comes back boxed inside the Object that Invoke
        ''' returns and must be unboxed with CType or DirectCast.
        ''' </summary>
        Private Delegate Function DG_TYPE_TabGetSelection(ByVal FeldNR As Integer) As Rectangle
        Private Delegate Sub DG_TYPE_TabAutoFormat(ByVal vaFeldNr As Integer, ByVal Column As Integer)
        ''' <summary>
        ''' TT is ByRef. Through Invoke with an Object array, any value the callee assigns to TT
        ''' lands in that array element, so the caller must read it back from the array, not from
        ''' its own variable.
        ''' </summary>
        Private Delegate Function DG_TYPE_TABImport_Stringarray(fieldNr As Integer, ByRef TT As String(,), rowHeight As Integer, rowHeaderWidth As Integer, columnWidth As Integer, fontName As String, fontSize As Integer, alignment As Integer, fontStyle As Integer, UseHeaders As Boolean) As Integer
        Private Delegate Function DG_TYPE_TABExport_Stringarray(fieldNr As Integer) As String(,)
        ''' <summary>
        ''' The colour parts are Byte, so the array must hold Byte values. A boxed Integer such as
        ''' 255 is not narrowed to Byte, and Invoke throws ArgumentException.
        ''' </summary>
        Private Delegate Sub DG_TYPE_LW_SetLineColor(fieldNo As Integer, lineNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
        Private Delegate Sub DG_TYPE_LW_SetBGColor(fieldNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
        Private Delegate Sub DG_TYPE_LW_SetGridColor(fieldNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
        Private Delegate Sub DG_TYPE_LW_SetLineStyle(fieldNo As Integer, lineNo As Integer, filled As Boolean)
        Private Delegate Sub DG_TYPE_LW_SetLineMode(fieldNo As Integer, lineNo As Integer, binary As Boolean)
        Private Delegate Sub DG_TYPE_LW_SetValueCount(fieldNo As Integer, valueCount As Integer)
        ''' <summary>
        ''' SetLine1, SetLine2 and SetLine3 give each way of assigning a line its own delegate type:
        ''' a column number, a column name, or a gr and pv byte pair.
        ''' </summary>
        Private Delegate Sub DG_TYPE_LW_SetLine1(fieldNo As Integer, lineNo As Integer, columnNo As Integer)
        Private Delegate Sub DG_TYPE_LW_SetLine2(fieldNo As Integer, lineNo As Integer, column As String)
        Private Delegate Sub DG_TYPE_LW_SetLine3(fieldNo As Integer, lineNo As Integer, gr As Byte, pv As Byte)
        ''' <summary>
        ''' The X axis variants follow the same split as the SetLine types, without the line number.
        ''' </summary>
        Private Delegate Sub DG_TYPE_LW_SetXAxis1(fieldNo As Integer, columnNo As Integer)
        Private Delegate Sub DG_TYPE_LW_SetXAxis2(fieldNo As Integer, column As String)
        Private Delegate Sub DG_TYPE_LW_SetXAxis3(ByVal fieldNo As Integer, ByVal gr As Byte, ByVal pv As Byte)
        Private Delegate Sub DG_TYPE_LW_SetFactor(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal factor As Single)
        Private Delegate Sub DG_TYPE_LW_SetOffset(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal offset As Single)
        Private Delegate Sub DG_TYPE_LW_SetGridSize(ByVal fieldNo As Integer, ByVal gridWidth As Integer, ByVal gridHeight As Integer)
        Private Delegate Sub DG_TYPE_LW_SetLineScale(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal scaleNo As Integer)
        Private Delegate Sub DG_TYPE_LW_SetXAxisScale(ByVal fieldNo As Integer, ByVal scaleNo As Integer)
        Private Delegate Sub DG_TYPE_LW_SetXAxisStepping(ByVal fieldNo As Integer, ByVal stepping As Integer)
        Private Delegate Sub DG_TYPE_LW_Print(ByVal fieldNo As Integer)
        Private Delegate Sub DG_TYPE_LW_Refresh(ByVal fieldNo As Integer)
        Private Delegate Sub DG_TYPE_LW_SetFilter(ByVal fieldNo As Integer, ByVal dateTimeField As String, ByVal startDate As String, ByVal endDate As String)
        ''' <summary>
        ''' There are six arguments. sTrenner and Encoder follow the record range, so their places
        ''' in the array must not be swapped.
        ''' </summary>
        Private Delegate Sub DG_TYPE_LW_LoadFile(ByVal fieldNo As Integer, ByVal filename As String, ByVal startRecord As Integer, ByVal endRecord As Integer, ByVal sTrenner As String, ByVal Encoder As Integer)
        Private Delegate Sub DG_TYPE_LW_ExportFile(ByVal fieldNo As Integer, ByVal filename As String)
        Private Delegate Sub DG_TYPE_LW_KeyPress(ByVal fieldNo As Integer, ByVal KeyCode As String, ByVal Modifiers As String)
        Private Delegate Function DG_TYPE_LW_ReadyToPrint(ByVal fieldNo As Integer) As Boolean
        Private Delegate Sub DG_TYPE_LW_SetSelectString(ByVal fieldNo As Integer, ByVal SelectString As String)
        Private Delegate Sub DG_TYPE_LW_SetDBConnection(ByVal fieldNo As Integer, ByVal DBConnection As String)
        Private Delegate Function DG_TYPE_LW_GetLineColor(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetBGColor(ByVal fieldNo As Integer) As Integer
        ''' <summary>
        ''' TabRemoveCol queues this type with BeginInvoke and the two-element array {vaFeldNr,
        ''' vaSpalte}, which lines up with these two Integers.
        ''' </summary>
        Private Delegate Sub DG_TYPE_TabRemoveCol(ByVal vaFeldNr As Integer, ByVal vaSpalte As Integer)
        Private Delegate Sub DG_TYPE_TabRemoveRow(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer)
        ''' <summary>
        ''' TabGetRowSelected is the only table method in this group that calls Invoke. The script
        ''' thread blocks until DG_TabGetRowSelected has run, and then CInt unboxes the Integer
        ''' result.
        ''' </summary>
        Private Delegate Function DG_TYPE_TabGetRowSelected(ByVal vaFeldNr As Integer) As Integer
        Private Delegate Sub DG_TYPE_TabSetRowSelected(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer)
        ''' <summary>
        ''' DG_TabPrint declares five Optional parameters, but a delegate type carries no defaults.
        ''' TabPrint therefore always fills all six array slots explicitly, even when the script
        ''' omitted them.
        ''' </summary>
        Private Delegate Sub DG_TYPE_TabPrint(ByVal vaFeldNr As Integer, ByVal sPrinter As String, ByVal Ausrichtung As Integer, ByVal Header As String, ByVal Mode As Integer, ByVal UseDialog As Boolean)
        ''' <summary>
        ''' The parameter is spelled vaspalte here and vaSpalte in TabSort. Only position and type
        ''' count, so the spelling does not matter.
        ''' </summary>
        Private Delegate Sub DG_TYPE_TabSort(ByVal vaFeldNr As Integer, ByVal vaspalte As Integer, ByVal Mode As Integer)
        Private Delegate Sub DG_TYPE_TabRow(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer, ByVal vaHoehe As Integer)
        ''' <summary>
        ''' TabInit sends nine values in this order. wordWrap stays an Integer here and becomes a
        ''' Boolean only inside DG_TabInit, through the test wordWrap &lt;&gt; 0.
        ''' </summary>
        Private Delegate Sub DG_TYPE_TabInit(ByVal vaFeldNr As Integer, ByVal vaSpalten As Integer, ByVal vaSpFix As Integer, ByVal vaZeilen As Integer, ByVal vaZeiFix As Integer, ByVal vaGrFontName As String, ByVal vaFontSize As Integer, ByVal vaModus As Integer, ByVal wordWrap As Integer)
        ''' <summary>
        ''' The window delegates take no parameters, so ShowWindowAlarms and its siblings call
        ''' BeginInvoke with the delegate alone and no argument array.
        ''' </summary>
        Private Delegate Sub DG_TYPE_ShowWindowAlarms()
        Private Delegate Sub DG_TYPE_CloseWindowAlarms()
        Private Delegate Sub DG_TYPE_ShowWindowUserAdministration()
        Private Delegate Sub DG_TYPE_ShowWindowOnline()
        Private Delegate Sub DG_TYPE_ShowWindowInfo()
        Private Delegate Function DG_TYPE_DB_ShowTable(ByVal dbConnection As String, ByVal fieldNr As Integer, ByVal rowHeight As Integer, ByVal rowHeaderWidth As Integer, ByVal columnWidth As Integer, ByVal fontName As String, ByVal fontSize As Integer, ByVal alignment As Integer, ByVal fontStyle As Integer) As Integer
        ''' <summary>
        ''' In Visual Basic, Int32 and Integer name the same type, so mixing the two spellings in
        ''' these table delegates changes nothing for argument matching.
        ''' </summary>
        Private Delegate Sub DG_TYPE_TabAlign(ByVal vaFeldNr As Int32, ByVal Column As Int32, ByVal Row As Int32, ByVal Alignment As Integer)
        Private Delegate Sub DG_TYPE_TabShowCel(ByVal vaFeldNr As Int32, ByVal Column As Int32, ByVal vaZeile As Int32, ByVal OffOn As Integer)
        Private Delegate Sub DG_TYPE_TabSetStyle(ByVal vaFeldNr As Int32, ByVal Style As Integer, ByVal Col1 As Integer, ByVal Col2 As Integer, ByVal Col3 As Integer, ByVal Col4 As Integer, ByVal Col5 As Integer, ByVal Col6 As Integer, ByVal ShowLeftHeader As Integer)
        Private Delegate Function DG_TYPE_TabGetCursPos(ByVal vaFeldNr As Int32) As Integer
        Private Delegate Sub DG_TYPE_TabSetCursPos(ByVal vaFeldNr As Int32, ByVal vaPosition As Int32, ByVal TopRowModus As Int32)
        Private Delegate Sub DG_TYPE_TabCelColor(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vazeile As Int32, ByVal vordergrund As Int32, ByVal Hintergrund As Int32)
        ''' <summary>
        ''' Point is a structure as well, so it comes back boxed in the same way as Rectangle.
        ''' </summary>
        Private Delegate Function DG_TYPE_TabReadInfo(ByVal vaFeldNr As Int32) As System.Drawing.Point
        Private Delegate Sub DG_TYPE_TabDelRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32)
        Private Delegate Sub DG_TYPE_TabInsRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32, ByVal vaText As String)
        Private Delegate Function DG_TYPE_TabReadCel(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vaZeile As Int32) As String
        Private Delegate Sub DG_TYPE_TabWriteRow(ByVal vaFeldNr As Int32, ByVal vaZeile As Int32, ByVal vaText As String)
        ''' <summary>
        ''' The array needs seven elements: four for position and text, then alignment, font size
        ''' and font attribute.
        ''' </summary>
        Private Delegate Sub DG_TYPE_TabWriteCel(ByVal vaFeldNr As Int32, ByVal vaSpalte As Int32, ByVal vaZeile As Int32, ByVal vaText As String, ByVal vaAusrichtung As Int32, ByVal vaFontSize As Int32, ByVal vaFontAttribut As Int32)
        Private Delegate Sub DG_TYPE_TabCol(ByVal vaFeldNr As Int32, ByVal vaspalte As Int32, ByVal vaBreite As Int32)
        Private Delegate Sub DG_TYPE_TabFont(ByVal vaFeldNr As Int32, ByVal vaSpalte As Int32, ByVal vaZeile As Int32, ByVal vaFontText As String, ByVal vaFontSize As Int32, ByVal vaFontAttribut As Int32)
        Private Delegate Sub DG_TYPE_TabInsertCol(ByVal vaFeldNr As Int32, ByVal vaSpalte As Int32, ByVal SpaltenText As String, ByVal SpaltenInhalt As String)
        Private Delegate Sub DG2_TYPE_WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Single)
        ''' <summary>
        ''' Vstatus is ByRef, like TT. A status written by the callee reaches the caller only
        ''' through the Object array element.
        ''' </summary>
        Private Delegate Sub DG_TYPE_Changepicture(ByVal BName As String, ByRef Vstatus As Integer)
        ''' <summary>
        ''' This type takes no arguments and returns a String. A caller that needs the text must use
        ''' Invoke.
        ''' </summary>
        Private Delegate Function DG_TYPE_SClipbGetText() As String
        Private Delegate Sub DG_TYPE_SClipbSetText(ByVal Text As String)
        Private Delegate Sub DG_TYPE_Goto_Picture(ByVal PictureNumber As Integer, ByVal Offset_GR As Integer, ByVal Offset_pv As Integer, ByVal Offset_Array As Integer, ByVal Offset_Remote1 As String, ByVal Offset_Remote2 As String, ByVal Offset_Remote3 As String)
        ''' <summary>
        ''' Call_Picture takes the same offsets as Goto_Picture, but X and Y come right after
        ''' PictureNumber, so every later offset moves two places further back in the array.
        ''' </summary>
        Private Delegate Sub DG_TYPE_Call_Picture(ByVal PictureNumber As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal Offset_GR As Integer, ByVal Offset_pv As Integer, ByVal Offset_Array As Integer, ByVal Offset_Remote1 As String, ByVal Offset_Remote2 As String, ByVal Offset_Remote3 As String)
        Private Delegate Function DG_TYPE_LW_GetgridColor(ByVal fieldNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetLinestyle(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetLineMode(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetValueCount(ByVal fieldNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetLine(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetLineValueAtCursorInt(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
        ''' <summary>
        ''' For the same arguments this returns a Single, while the Int variant returns an Integer.
        ''' The Object from Invoke holds a Single, so DirectCast to Integer fails, while CInt
        ''' converts it.
        ''' </summary>
        Private Delegate Function DG_TYPE_LW_GetLineValueAtCursorReal(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single
        Private Delegate Function DG_TYPE_LW_GetLineString(ByVal fieldNo As Integer, ByVal lineNo As Integer) As String
        Private Delegate Function DG_TYPE_LW_GetLinePV(ByVal fieldNo As Integer, ByVal lineNo As Integer) As String
        Private Delegate Function DG_TYPE_LW_GetXAxis(ByVal fieldNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetXAxisString(ByVal fieldNo As Integer) As String
        Private Delegate Function DG_TYPE_LW_GetXAxisPV(ByVal fieldNo As Integer) As String
        Private Delegate Function DG_TYPE_LW_GetFactor(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single
        Private Delegate Function DG_TYPE_LW_GetOffset(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single
        Private Delegate Function DG_TYPE_LW_GetGridWidth(ByVal fieldNo As Integer) As Integer
        Private Delegate Function DG_TYPE_LW_GetGridHeight(ByVal fieldNo As Integer) As Integer
        ''' <summary>
        ''' This is the last getter type. It returns the scale number of one line as a boxed
        ''' Integer, to be unboxed like the other Integer results.
        ''' </summary>
        Private Delegate Function DG_TYPE_LW_Getlinescale(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
    End Class
End Class
