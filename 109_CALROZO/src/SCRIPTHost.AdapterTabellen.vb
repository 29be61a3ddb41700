' Hosts the adapter that script code calls into, nested inside SCRIPTHost and written against two
' interfaces that are both declared as Lannetec.IVOK in different namespaces. Its members fall
' into five regions: program control, text slots, message windows, printing and port I/O, and
' table fields. Table methods take a field number first and then optional column and row arguments
' that mostly default to -1. Several interface methods have a twin that returns a Rectangle or
' Point, where the interface form hands values back through ByRef parameters. One PrintDocument
' field is owned per adapter instance, and its events are routed to two private handlers.
Imports System
Imports Lannetec.CALROZO_Dienstleister
Imports System.Globalization.CultureInfo
Imports System.Data.OleDb

''' <summary>
''' LannetecScriptAdapter serves both script interfaces from one set of methods. Each Implements
''' clause binds a single method to the same-named member of ScriptingInterfaces.Lannetec.IVOK
''' and FB_Interfaces.Lannetec.IVOK, so a signature change must be made in both interface
''' declarations at once. Methods prefixed DG_ carry no Implements clause and are reachable only
''' through the class itself, not through either interface.
''' </summary>
Public Class SCRIPTHost

    'Hier wird die Schnittstelle der Script-Sprache zum Programm definiert
    Public Class LannetecScriptAdapter
        Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK

#Region "Programm"

        ''' <summary>
        ''' A script call on CallDBRep through either interface arrives here with a segment number,
        ''' a database name and a report type code, in that order, none of them optional.
        ''' </summary>
        Public Overloads Sub CallDBRep(ByVal SegNR As Integer, _
                               ByVal DBName As String, _
                                          ByVal Reporttyp As Integer) _
            Implements ScriptingInterfaces.Lannetec.IVOK.CallDBRep, FB_Interfaces.Lannetec.IVOK.CallDBRep

        End Sub

        ''' <summary>
        ''' Takes the same three arguments in the same order as CallDBRep, so a caller holding the
        ''' concrete adapter type can switch between the two by the prefix alone.
        ''' </summary>
        Public Overloads Sub DG_CallDBRep(ByVal SegNR As Integer, _
                               ByVal DBName As String, _
                                          ByVal Reporttyp As Integer)
        End Sub

        ''' <summary>
        ''' When a caller omits PV, it is compiled in as 0. A caller bound to an interface gets the
        ''' default written in that interface's declaration, not the one written here.
        ''' </summary>
        Public Overloads Sub StartHtml(ByVal Gruppe As Integer, Optional ByVal PV As Integer = 0) _
            Implements ScriptingInterfaces.Lannetec.IVOK.StartHtml, FB_Interfaces.Lannetec.IVOK.StartHtml

        End Sub

        ''' <summary>
        ''' Takes no arguments and reports its outcome only as an Integer, so any status must be
        ''' read from the return value.
        ''' </summary>
        Public Overloads Function StartDircheck() As Integer _
            Implements ScriptingInterfaces.Lannetec.IVOK.StartDircheck, FB_Interfaces.Lannetec.IVOK.StartDircheck

        End Function

        ''' <summary>
        ''' FeldNR selects the field and Befehl carries the command text, passed through as a plain
        ''' string.
        ''' </summary>
        Public Overloads Sub Mediaexecute(ByVal FeldNR As Integer, ByVal Befehl As String) _
            Implements ScriptingInterfaces.Lannetec.IVOK.Mediaexecute, FB_Interfaces.Lannetec.IVOK.Mediaexecute

        End Sub

        ''' <summary>
        ''' Same two parameters as Mediaexecute, so the two can be exchanged without changing
        ''' arguments.
        ''' </summary>
        Public Overloads Sub DG_Mediaexecute(ByVal FeldNR As Integer, ByVal Befehl As String)

        End Sub

        ''' <summary>
        ''' An omitted Username arrives as an empty string rather than Nothing. A caller passing ""
        ''' explicitly therefore cannot be told apart from one that passed nothing.
        ''' </summary>
        Public Overloads Sub UserLogoff(Optional ByVal Username As String = "") _
            Implements ScriptingInterfaces.Lannetec.IVOK.UserLogoff, FB_Interfaces.Lannetec.IVOK.UserLogoff

        End Sub

#End Region

#Region "Text"
        ''' <summary>
        ''' Reads the text slot addressed by vaTIndex and pairs with WriteFText, which addresses
        ''' slots by the same index.
        ''' </summary>
        Public Overloads Function ReadFText(ByVal vaTIndex As Integer) As String _
            Implements ScriptingInterfaces.Lannetec.IVOK.ReadFText, FB_Interfaces.Lannetec.IVOK.ReadFText

        End Function

        ''' <summary>
        ''' Writes vaText into the slot that ReadFText reads with the same vaTIndex.
        ''' </summary>
        Public Overloads Sub WriteFText(ByVal vaTIndex As Integer, ByVal vaText As String) _
            Implements ScriptingInterfaces.Lannetec.IVOK.WriteFText, FB_Interfaces.Lannetec.IVOK.WriteFText

        End Sub

        ''' <summary>
        ''' The method name differs from the interface member it serves: scripts call ReadIText, and
        ''' renaming that interface member means editing this Implements clause by hand.
        ''' </summary>
        Public Overloads Function ReadInfoText(ByVal vaTIndex As Integer) As String _
            Implements ScriptingInterfaces.Lannetec.IVOK.ReadIText, FB_Interfaces.Lannetec.IVOK.ReadIText

        End Function

        ''' <summary>
        ''' Bound to WriteIText rather than to a member named WriteInfoText, mirroring ReadInfoText
        ''' above.
        ''' </summary>
        Public Overloads Sub WriteInfoText(ByVal vaTIndex As Integer, ByVal vaText As String) _
            Implements ScriptingInterfaces.Lannetec.IVOK.WriteIText, FB_Interfaces.Lannetec.IVOK.WriteIText

        End Sub

#End Region

#Region "eMSgbox"
        ''' <summary>
        ''' Has neither an Implements clause nor the DG_ prefix, so it can only be reached through a
        ''' reference typed as LannetecScriptAdapter.
        ''' </summary>
        Public Overloads Sub eMsgbox(ByVal MelBoMeld As String)

        End Sub

        ''' <summary>
        ''' All nine parameters are required and positional: title, message, three button texts,
        ''' then four integers. Swapping two of the integer arguments still compiles, so call sites
        ''' must keep this exact order.
        ''' </summary>
        Public Overloads Sub Meldefenster(ByVal MelBoTitel As String, ByVal MelBoMeld As String, _
              ByVal MelBoTxtB1 As String, ByVal MelBoTxtB2 As String, ByVal MelBoTxtB3 As String, _
              ByVal MelBoFu As Integer, ByVal MelBoPVGR As Integer, ByVal MelBoPVNR As Integer, ByVal MelBoSymb As Integer) _
            Implements ScriptingInterfaces.Lannetec.IVOK.Meldefenster, FB_Interfaces.Lannetec.IVOK.Meldefenster

        End Sub

        ''' <summary>
        ''' Keeps Meldefenster's exact parameter order, so the nine arguments can be forwarded
        ''' unchanged between the two.
        ''' </summary>
        Public Overloads Sub DG_Meldefenster(ByVal MelBoTitel As String, ByVal MelBoMeld As String, _
          ByVal MelBoTxtB1 As String, ByVal MelBoTxtB2 As String, ByVal MelBoTxtB3 As String, _
          ByVal MelBoFu As Integer, ByVal MelBoPVGR As Integer, ByVal MelBoPVNR As Integer, ByVal MelBoSymb As Integer)

        End Sub

        ''' <summary>
        ''' Takes no arguments, so it can only act on whatever message window state the adapter
        ''' holds, not on a window chosen by the caller.
        ''' </summary>
        Public Overloads Sub MeldefensterClose() _
            Implements ScriptingInterfaces.Lannetec.IVOK.MeldefensterClose, FB_Interfaces.Lannetec.IVOK.MeldefensterClose

        End Sub

        ''' <summary>
        ''' Parameterless twin of MeldefensterClose.
        ''' </summary>
        Public Overloads Sub DG_MeldefensterClose()
        End Sub
#End Region

#Region "MyHardcopy"

        ''' <summary>
        ''' Declared WithEvents with New, so each adapter instance creates its own PrintDocument on
        ''' construction. If the field is ever reassigned, the Handles clauses below detach from the
        ''' old object and attach to the new one automatically.
        ''' </summary>
        Private WithEvents Printer As New System.Drawing.Printing.PrintDocument

        ''' <summary>
        ''' PrintDocument raises PrintPage once per page during Print. Another page follows only if
        ''' the handler sets e.HasMorePages to True; otherwise printing ends after this page.
        ''' </summary>
        Private Sub HandlePrintPage(ByVal sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles Printer.PrintPage


        End Sub

        ''' <summary>
        ''' Raised once before the first PrintPage of each print job, and setting e.Cancel to True
        ''' here stops the job before any page is drawn.
        ''' </summary>
        Private Sub HandleBeginPrint(ByVal sender As Object, e As System.Drawing.Printing.PrintEventArgs) Handles Printer.BeginPrint

        End Sub

        ''' <summary>
        ''' Takes the same region arguments as Hardcopy plus a leading file name. X and Y default to
        ''' 0, while Breite and Höhe default to -1.
        ''' </summary>
        Public Overloads Sub HardcopyToFile(ByVal Filename1 As String, Optional ByVal X As Integer = 0, _
                                        Optional ByVal Y As Integer = 0, Optional ByVal Breite As Integer = -1, _
                                        Optional ByVal Höhe As Integer = -1) _
            Implements ScriptingInterfaces.Lannetec.IVOK.HardcopyToFile, FB_Interfaces.Lannetec.IVOK.HardcopyToFile

        End Sub

        ''' <summary>
        ''' Same parameters and defaults as HardcopyToFile, so omitted region arguments arrive
        ''' identically through either entry point.
        ''' </summary>
        Public Overloads Sub DG_HardcopyToFile(ByVal Filename1 As String, Optional ByVal X As Integer = 0, _
                                        Optional ByVal Y As Integer = 0, Optional ByVal Breite As Integer = -1, _
                                        Optional ByVal Höhe As Integer = -1)
        End Sub

        ''' <summary>
        ''' Binds to the interface member HardCopy despite the different casing, because Visual
        ''' Basic matches member names case-insensitively.
        ''' </summary>
        Public Overloads Sub Hardcopy(Optional ByVal X As Integer = 0, _
                                        Optional ByVal Y As Integer = 0, Optional ByVal Breite As Integer = -1, _
                                        Optional ByVal Höhe As Integer = -1) _
            Implements ScriptingInterfaces.Lannetec.IVOK.HardCopy, FB_Interfaces.Lannetec.IVOK.HardCopy


        End Sub

        ''' <summary>
        ''' Same region defaults as Hardcopy: 0 for X and Y and -1 for Breite and Höhe.
        ''' </summary>
        Public Overloads Sub DG_HardCopy(Optional ByVal X As Integer = 0, _
                                        Optional ByVal Y As Integer = 0, Optional ByVal Breite As Integer = -1, _
                                        Optional ByVal Höhe As Integer = -1)

        End Sub

        ''' <summary>
        ''' Sends MText to the port numbered LPTNR and hands back an Integer result to the script.
        ''' </summary>
        Public Overloads Function RPrint(ByVal MText As String, ByVal LPTNR As Integer) As Integer _
            Implements ScriptingInterfaces.Lannetec.IVOK.RPrint, FB_Interfaces.Lannetec.IVOK.RPrint

        End Function

        ''' <summary>
        ''' Reads from the port number given and returns the value as an Integer.
        ''' </summary>
        Public Overloads Function IOPortRead(ByVal IOPort As Integer) As Integer _
            Implements ScriptingInterfaces.Lannetec.IVOK.IOPortRead, FB_Interfaces.Lannetec.IVOK.IOPortRead

        End Function

        ''' <summary>
        ''' Writes Data to the port number given; nothing is returned, so a script cannot see
        ''' whether the write took effect.
        ''' </summary>
        Public Overloads Sub IOPortWrite(ByVal IOPort As Integer, ByVal Data As Integer) _
            Implements ScriptingInterfaces.Lannetec.IVOK.IOPortWrite, FB_Interfaces.Lannetec.IVOK.IOPortWrite

        End Sub

        ''' <summary>
        ''' Addresses printers by the same LPTNR number as RPrint, so a script can query status
        ''' before or after printing to that port.
        ''' </summary>
        Public Overloads Function PrinterStatus(ByVal LPTNR As Integer) As Integer _
            Implements ScriptingInterfaces.Lannetec.IVOK.PrinterStatus, FB_Interfaces.Lannetec.IVOK.PrinterStatus

        End Function

        ''' <summary>
        ''' Only Datei is required. For example, PrintText("a.txt") arrives with TextHand "",
        ''' Drucker "system", Fontname "Courier New" and Fontsize 12.
        ''' </summary>
        Public Overloads Function PrintText(ByVal Datei As String, _
                                           Optional ByVal TextHand As String = "", _
                                           Optional ByVal Drucker As String = "system", _
                                           Optional ByVal Fontname As String = "Courier New", _
                                           Optional ByVal Fontsize As Integer = 12) As Integer _
            Implements ScriptingInterfaces.Lannetec.IVOK.PrintText, FB_Interfaces.Lannetec.IVOK.PrintText


        End Function

        ''' <summary>
        ''' Carries the same four defaults as PrintText, so omitting arguments gives the same values
        ''' on both paths.
        ''' </summary>
        Public Overloads Function DG_PrintText(ByVal Datei As String, _
                                           Optional ByVal TextHand As String = "", _
                                           Optional ByVal Drucker As String = "system", _
                                           Optional ByVal Fontname As String = "Courier New", _
                                           Optional ByVal Fontsize As Integer = 12) As Integer

        End Function

        ''' <summary>
        ''' Shares its name with the System.Drawing.Printing.PrintDocument type. The Printer field
        ''' therefore names that type fully qualified, because an unqualified PrintDocument inside
        ''' this class resolves to this method.
        ''' </summary>
        Public Overloads Sub PrintDocument(ByVal BildNummer As Integer, _
                                           Optional ByVal Drucker As String = "", _
                                           Optional ByVal Druckerparameter As String = "") _
            Implements ScriptingInterfaces.Lannetec.IVOK.PrintDocument, FB_Interfaces.Lannetec.IVOK.PrintDocument

        End Sub

        ''' <summary>
        ''' Same parameters as PrintDocument, with both printer strings defaulting to "".
        ''' </summary>
        Public Overloads Sub DG_PrintDocument(ByVal BildNummer As Integer, _
                                           Optional ByVal Drucker As String = "", _
                                           Optional ByVal Druckerparameter As String = "")

        End Sub
#End Region

#Region "Table"

        ''' <summary>
        ''' Has no Implements clause, and returns the selection as two corners through ByRef X1, Y1,
        ''' X2, Y2, which the caller must pass as writable variables.
        ''' </summary>
        Public Overloads Sub TabGetSelection(ByVal FeldNR As Integer, ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer)
        End Sub

        ''' <summary>
        ''' Returns one Rectangle instead of four ByRef integers. Rectangle stores X, Y, Width and
        ''' Height, so corners (2,3) and (5,7) in the ByRef form correspond to a width of 3 and a
        ''' height of 4, not to a second point.
        ''' </summary>
        Public Overloads Function DG_TabGetSelection(ByVal FeldNR As Integer) As Drawing.Rectangle

        End Function

        ''' <summary>
        ''' Column defaults to -1 when the script omits it.
        ''' </summary>
        Public Overloads Sub TabAutoFormat(ByVal vaFeldNr As Integer, Optional ByVal Column As Integer = -1) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabAutoFormat, FB_Interfaces.Lannetec.IVOK.TabAutoFormat


        End Sub

        ''' <summary>
        ''' Same parameters and default as TabAutoFormat.
        ''' </summary>
        Public Overloads Sub DG_TabAutoFormat(ByVal vaFeldNr As Integer, Optional ByVal Column As Integer = -1)


        End Sub

        ''' <summary>
        ''' Alignment lacks ByVal, but Visual Basic passes by value by default, so it behaves like
        ''' the other parameters. Column and Row default to -1, Alignment to 0.
        ''' </summary>
        Public Overloads Sub TabAlign(ByVal vaFeldNr As Integer, Optional ByVal Column As Integer = -1, _
                                      Optional ByVal Row As Integer = -1, Optional Alignment As Integer = 0) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabAlign, FB_Interfaces.Lannetec.IVOK.TabAlign


        End Sub

        ''' <summary>
        ''' Same three defaults as TabAlign: -1, -1 and 0.
        ''' </summary>
        Public Overloads Sub DG_TabAlign(ByVal vaFeldNr As Integer, Optional ByVal Column As Integer = -1, _
                                  Optional ByVal Row As Integer = -1, Optional ByVal Alignment As Integer = 0)


        End Sub

        ''' <summary>
        ''' OffOn defaults to 1 here but to 0 in DG_TabShowCel. TabShowCel(5) receives OffOn 1,
        ''' while DG_TabShowCel(5) receives OffOn 0.
        ''' </summary>
        Public Overloads Sub TabShowCel(ByVal vaFeldNr As Integer, _
                                             Optional ByVal Column As Integer = -1, _
                                             Optional ByVal vaZeile As Integer = -1, _
                                             Optional ByVal OffOn As Integer = 1) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabShowCel, FB_Interfaces.Lannetec.IVOK.TabShowCel

        End Sub

        ''' <summary>
        ''' Differs from TabShowCel in the OffOn default, so callers omitting it get 0 on this path.
        ''' </summary>
        Public Overloads Sub DG_TabShowCel(ByVal vaFeldNr As Integer, _
                                             Optional ByVal Column As Integer = -1, _
                                             Optional ByVal vaZeile As Integer = -1, _
                                             Optional ByVal OffOn As Integer = 0)

        End Sub

        ''' <summary>
        ''' Style defaults to 0, Col1 through Col6 each default to -1, and ShowLeftHeader defaults
        ''' to 1. A script can therefore pass only the leading column values it needs.
        ''' </summary>
        Public Overloads Sub TabSetStyle(ByVal vaFeldNr As Integer, _
                             Optional ByVal Style As Integer = 0, _
                             Optional ByVal Col1 As Integer = -1, _
                             Optional ByVal Col2 As Integer = -1, _
                             Optional ByVal Col3 As Integer = -1, _
                             Optional ByVal Col4 As Integer = -1, _
                             Optional ByVal Col5 As Integer = -1, _
                             Optional ByVal Col6 As Integer = -1, _
                             Optional ByVal ShowLeftHeader As Integer = 1) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabSetStyle, FB_Interfaces.Lannetec.IVOK.TabSetStyle
        End Sub

        ''' <summary>
        ''' Same nine parameters and defaults as TabSetStyle.
        ''' </summary>
        Public Overloads Sub DG_TabSetStyle(ByVal vaFeldNr As Integer, _
                             Optional ByVal Style As Integer = 0, _
                             Optional ByVal Col1 As Integer = -1, _
                             Optional ByVal Col2 As Integer = -1, _
                             Optional ByVal Col3 As Integer = -1, _
                             Optional ByVal Col4 As Integer = -1, _
                             Optional ByVal Col5 As Integer = -1, _
                             Optional ByVal Col6 As Integer = -1, _
                             Optional ByVal ShowLeftHeader As Integer = 1)
        End Sub

        ''' <summary>
        ''' Returns the cursor position of field vaFeldNr as a single Integer, the same form
        ''' TabSetCursPos accepts.
        ''' </summary>
        Public Overloads Function TabGetCursPos(ByVal vaFeldNr As Integer) As Integer _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabGetCursPos, FB_Interfaces.Lannetec.IVOK.TabGetCursPos

        End Function

        ''' <summary>
        ''' Same signature as TabGetCursPos.
        ''' </summary>
        Public Overloads Function DG_TabGetCursPos(ByVal vaFeldNr As Integer) As Integer

        End Function

        ''' <summary>
        ''' vaPosition is a single Integer like the one TabGetCursPos returns. TopRowModus defaults
        ''' to 0.
        ''' </summary>
        Public Overloads Sub TabSetCursPos(ByVal vaFeldNr As Integer, ByVal vaPosition As Integer, _
                                                Optional ByVal TopRowModus As Integer = 0) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabSetCursPos, FB_Interfaces.Lannetec.IVOK.TabSetCursPos

        End Sub

        ''' <summary>
        ''' Same parameters and default as TabSetCursPos.
        ''' </summary>
        Public Overloads Sub DG_TabSetCursPos(ByVal vaFeldNr As Integer, ByVal vaPosition As Integer, _
                                                Optional ByVal TopRowModus As Integer = 0)

        End Sub

        ''' <summary>
        ''' Column comes before row, then the foreground and background colours as integers, all
        ''' required.
        ''' </summary>
        Public Overloads Sub TabCelColor(ByVal vaFeldNr As Integer, ByVal vaspalte As Integer, ByVal vazeile As Integer, _
                                          ByVal vordergrund As Integer, ByVal Hintergrund As Integer) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabCelColor, FB_Interfaces.Lannetec.IVOK.TabCelColor

        End Sub

        ''' <summary>
        ''' Same order: field, column, row, foreground, background.
        ''' </summary>
        Public Overloads Sub DG_TabCelColor(ByVal vaFeldNr As Integer, ByVal vaspalte As Integer, ByVal vazeile As Integer, _
                                          ByVal vordergrund As Integer, ByVal Hintergrund As Integer)

        End Sub

        ''' <summary>
        ''' Has no Implements clause, and writes the column count and row count back through the two
        ''' ByRef parameters.
        ''' </summary>
        Public Overloads Sub TabReadInfo(ByVal vaFeldNr As Integer, ByRef vaAnzSpalten As Integer, ByRef vaAnzZeilen As Integer)


        End Sub

        ''' <summary>
        ''' Returns both counts packed in one Point instead of two ByRef arguments.
        ''' </summary>
        Public Overloads Function DG_TabReadInfo(ByVal vaFeldNr As Integer) As Drawing.Point


        End Function

        ''' <summary>
        ''' Takes only field and row. TabRemoveRow takes the same arguments but is bound to a
        ''' separate interface member.
        ''' </summary>
        Public Overloads Sub TabDelRow(ByVal vaFeldNr As Integer, _
                                            ByVal vaZeile As Integer) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabDelRow, FB_Interfaces.Lannetec.IVOK.TabDelRow

        End Sub

        ''' <summary>
        ''' Same two parameters as TabDelRow.
        ''' </summary>
        Public Overloads Sub DG_TabDelRow(ByVal vaFeldNr As Integer, _
                                            ByVal vaZeile As Integer)

        End Sub

        ''' <summary>
        ''' Takes the row position and the row text as one string.
        ''' </summary>
        Public Overloads Sub TabInsRow(ByVal vaFeldNr As Integer, _
                                            ByVal vaZeile As Integer, _
                                            ByVal vaText As String) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabInsRow, FB_Interfaces.Lannetec.IVOK.TabInsRow

        End Sub

        ''' <summary>
        ''' Same parameters as TabInsRow.
        ''' </summary>
        Public Overloads Sub DG_TabInsRow(ByVal vaFeldNr As Integer, _
                                            ByVal vaZeile As Integer, _
                                            ByVal vaText As String)

        End Sub

        ''' <summary>
        ''' Column comes before row, matching TabCelColor and TabWriteCel, and the cell content is
        ''' returned as a String.
        ''' </summary>
        Public Overloads Function TabReadCel(ByVal vaFeldNr As Integer, _
                                                  ByVal vaspalte As Integer, _
                                                  ByVal vaZeile As Integer) As String _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabReadCel, FB_Interfaces.Lannetec.IVOK.TabReadCel


        End Function

        ''' <summary>
        ''' Same column-then-row order as TabReadCel.
        ''' </summary>
        Public Overloads Function DG_TabReadCel(ByVal vaFeldNr As Integer, _
                                                  ByVal vaspalte As Integer, _
                                                  ByVal vaZeile As Integer) As String


        End Function

        ''' <summary>
        ''' Takes the whole row as one string, like TabInsRow, but targets an existing row index.
        ''' </summary>
        Public Overloads Sub TabWriteRow(ByVal vaFeldNr As Integer, _
                                              ByVal vaZeile As Integer, _
                                              ByVal vaText As String) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabWriteRow, FB_Interfaces.Lannetec.IVOK.TabWriteRow

        End Sub

        ''' <summary>
        ''' Same parameters as TabWriteRow.
        ''' </summary>
        Public Overloads Sub DG_TabWriteRow(ByVal vaFeldNr As Integer, _
                                              ByVal vaZeile As Integer, _
                                              ByVal vaText As String)

        End Sub

        ''' <summary>
        ''' Alignment, font size and font attribute each default to 0 when omitted.
        ''' </summary>
        Public Overloads Sub TabWriteCel(ByVal vaFeldNr As Integer, ByVal vaSpalte As Integer, _
                                        ByVal vaZeile As Integer, ByVal vaText As String, _
                                        Optional ByVal vaAusrichtung As Integer = 0, _
                            Optional ByVal vaFontSize As Integer = 0, _
                            Optional ByVal vaFontAttribut As Integer = 0) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabWriteCel, FB_Interfaces.Lannetec.IVOK.TabWriteCel

        End Sub

        ''' <summary>
        ''' Same parameters and defaults as TabWriteCel.
        ''' </summary>
        Public Overloads Sub DG_TabWriteCel(ByVal vaFeldNr As Integer, ByVal vaSpalte As Integer, _
                                         ByVal vaZeile As Integer, ByVal vaText As String, _
                                         Optional ByVal vaAusrichtung As Integer = 0, _
                             Optional ByVal vaFontSize As Integer = 0, _
                             Optional ByVal vaFontAttribut As Integer = 0)

        End Sub

        ''' <summary>
        ''' Takes the field, the column and the width, all required.
        ''' </summary>
        Public Overloads Sub TabCol(ByVal vaFeldNr As Integer, _
                                    ByVal vaspalte As Integer, _
                                    ByVal vaBreite As Integer) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabCol, FB_Interfaces.Lannetec.IVOK.TabCol

        End Sub

        ''' <summary>
        ''' Same parameters as TabCol.
        ''' </summary>
        Public Overloads Sub DG_TabCol(ByVal vaFeldNr As Integer, _
                                    ByVal vaspalte As Integer, _
                                    ByVal vaBreite As Integer)

        End Sub

        ''' <summary>
        ''' Column and row default to -1, the font name to "Times New Roman", the size to 10 and the
        ''' attribute to 0.
        ''' </summary>
        Public Overloads Sub TabFont(ByVal vaFeldNr As Integer, _
                                      Optional ByVal vaspalte As Integer = -1, _
                                      Optional ByVal vaZeile As Integer = -1, _
                                      Optional ByVal vaFontText As String = "Times New Roman", _
                                      Optional ByVal vaFontSize As Integer = 10, _
                                      Optional ByVal vaFontAttribut As Integer = 0) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabFont, FB_Interfaces.Lannetec.IVOK.TabFont

        End Sub

        ''' <summary>
        ''' Names its column parameter vaSpalte rather than vaspalte. Named arguments in Visual
        ''' Basic are case-insensitive, so calls using either spelling bind the same way.
        ''' </summary>
        Public Overloads Sub DG_TabFont(ByVal vaFeldNr As Integer, _
                                          Optional ByVal vaSpalte As Integer = -1, _
                                          Optional ByVal vaZeile As Integer = -1, _
                                          Optional ByVal vaFontText As String = "Times New Roman", _
                                          Optional ByVal vaFontSize As Integer = 10, _
                                          Optional ByVal vaFontAttribut As Integer = 0)

        End Sub

        ''' <summary>
        ''' SpaltenText has no ByVal and is therefore passed by value like SpaltenInhalt. Both
        ''' default to "".
        ''' </summary>
        Public Overloads Sub TabInsertCol(ByVal vaFeldNr As Integer, _
                                                  ByVal vaSpalte As Integer, _
                                                  Optional SpaltenText As String = "", _
                                                  Optional ByVal SpaltenInhalt As String = "") _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabInsertCol, FB_Interfaces.Lannetec.IVOK.TabInsertCol


        End Sub

        ''' <summary>
        ''' Same parameters and defaults as TabInsertCol.
        ''' </summary>
        Public Overloads Sub DG_TabInsertCol(ByVal vaFeldNr As Integer, _
                                                  ByVal vaSpalte As Integer, _
                                                  Optional ByVal SpaltenText As String = "", _
                                                  Optional ByVal SpaltenInhalt As String = "")


        End Sub

        ''' <summary>
        ''' Takes the same field and column pair as TabInsertCol, without the text arguments.
        ''' </summary>
        Public Overloads Sub TabRemoveCol(ByVal vaFeldNr As Integer, ByVal vaSpalte As Integer) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabRemoveCol, FB_Interfaces.Lannetec.IVOK.TabRemoveCol

        End Sub

        ''' <summary>
        ''' Same parameters as TabRemoveCol.
        ''' </summary>
        Public Overloads Sub DG_TabRemoveCol(ByVal vaFeldNr As Integer, ByVal vaSpalte As Integer)

        End Sub

        ''' <summary>
        ''' Bound to its own interface member TabRemoveRow, separate from TabDelRow, though both
        ''' take field and row.
        ''' </summary>
        Public Overloads Sub TabRemoveRow(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer) _
            Implements ScriptingInterfaces.Lannetec.IVOK.TabRemoveRow, FB_Interfaces.Lannetec.IVOK.TabRemoveRow

        End Sub

        ''' <summary>
        ''' Same parameters as TabRemoveRow.
        ''' </summary>
        Public Overloads Sub DG_TabRemoveRow(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer)

        End Sub

#End Region

    End Class

End Class
