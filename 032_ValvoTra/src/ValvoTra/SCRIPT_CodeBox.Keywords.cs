/*
 * Fills the editor's keyword tables with fixed strings and numbers. These tables are array fields
 * of the class, and this method only writes to them. The DEBUG block and the four parallel CALROZO
 * and VDF arrays are written at fixed subscripts. The four VB tables are filled through their own
 * local counters, which restart at zero on every call. No block reads what another block wrote, so
 * the blocks could be run in any order. Every value is a constant, so a second call writes the
 * same values again, and any slot that is never written keeps whatever it held before.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ValvoTra
{
    /// <summary>
    /// Summary description for CodeBox.
    /// </summary>
    public partial class SCRIPT_CodeBox : UserControl
    {
/// <summary>
/// Fills the keyword tables the editor uses for highlighting and context help. The CALROZO and VDF
/// tables are parallel: the same subscript in KeyWords, Parameter, HelpTopic and Description
/// describes one command. Moving or renumbering a command therefore means changing it in all four
/// together. Nothing here sizes the tables, so each must already accept the highest slot written:
/// 273 for CALROZO, 86 for VDF, 107 for VB_FC, 16 for VB_Math, 30 for VB_KeyWords, 3 for VB_Error and 2
/// for DEBUG.
/// </summary>
public void InitKeyWords()
{
	// The debug names go into their own table. Only the keyword array is written for them: no
	// hint, help topic or description is set for any of the three.
	DEBUG_KeyWords[0] = "dPRint";
	DEBUG_KeyWords[1] = "dCLS";
	DEBUG_KeyWords[2] = "DEBUG";

	// Slot 0 receives only the group name itself. The other three CALROZO arrays are not written
	// at slot 0, so their first element keeps whatever it held before this method ran.
	CALROZO_KeyWords[0] = "CALROZO";
	// Each command entry writes the same subscript in up to four arrays. Here slot 1 gets its
	// name, an empty hint, a help-topic number and a description. Later entries often leave out
	// one of the four, and the missing array then keeps its prior value at that slot.
	CALROZO_KeyWords[1] = "DDE_Read";
	CALROZO_Parameter[1] = "";
	CALROZO_HelpTopic[1] = 16630;
	// Descriptions are optional in this table. Among slots 1 to 40, only slots 1 and 5 get one.
	// The rest of that range leaves the description array untouched, so a reader that shows the
	// description has to cope with whatever value was already there.
	CALROZO_Description[1] = "Führt einen DDE-Lesebefehl aus";
	CALROZO_KeyWords[2] = "DDE_Pok";
	// Hint strings are stored exactly as written, with nothing trimmed. This hint starts straight
	// with a name, while the next one starts with a space. A consumer that lines up or compares
	// hints therefore sees that leading space as part of the text.
	CALROZO_Parameter[2] = "DDEServer, DDETopic, DDEItem, Wert";
	CALROZO_HelpTopic[2] = 16640;
	CALROZO_KeyWords[3] = "DDE_Exec";
	CALROZO_Parameter[3] = " DDEServer, DDETopic, Befehl";
	CALROZO_HelpTopic[3] = 16610;
	CALROZO_KeyWords[4] = "ReadUserName";
	// Here the hint is wrapped in parentheses, while neighbouring hints are plain comma lists. The
	// format is free text chosen per entry, and nothing in this method enforces one style over the
	// other.
	CALROZO_Parameter[4] = "(BenutzerNr)";
	CALROZO_HelpTopic[4] = 16210;
	CALROZO_KeyWords[5] = "ReadMsg";
	CALROZO_Parameter[5] = "(MeldeNr)";
	CALROZO_HelpTopic[5] = 16250;
	CALROZO_Description[5] = "Liest einen Meldetext mit der MeldeNummer. Funktion";
	CALROZO_KeyWords[6] = "WriteMsg";
	CALROZO_Parameter[6] = " MeldeNr, MeldeText";
	CALROZO_HelpTopic[6] = 16254;
	CALROZO_KeyWords[7] = "WriteFattr";
	CALROZO_Parameter[7] = " FeldNr, AttrNr, Wert";
	CALROZO_HelpTopic[7] = 16258;
	CALROZO_KeyWords[8] = "Meldefenster";
	// The whole argument list for this command is one string. The nine comma-separated names are
	// part of that text and are not separate elements, so the arrays keep exactly one hint per
	// slot.
	CALROZO_Parameter[8] = " MeBoTitel, MeBoMeld, MeBoTxtB1, MeBoTxtB2, MeBoTxtB3, MeBoFu, MeBoPvGr, MeBoPvNr, MeBoSymb";
	CALROZO_HelpTopic[8] = 16260;
	CALROZO_KeyWords[9] = "Meldefensterclose";
	CALROZO_Parameter[9] = "";
	CALROZO_HelpTopic[9] = 16262;
	CALROZO_KeyWords[10] = "RPrint";
	CALROZO_Parameter[10] = "(Text, LptNr)";
	CALROZO_HelpTopic[10] = 16510;
	CALROZO_KeyWords[11] = "PrinterStatus";
	CALROZO_Parameter[11] = "(LptNr)";
	CALROZO_HelpTopic[11] = 16520;
	CALROZO_KeyWords[12] = "Vkk32B_HL";
	CALROZO_Parameter[12] = " VkkNr, 32BTyp";
	CALROZO_HelpTopic[12] = 16266;
	CALROZO_KeyWords[13] = "FCursor";
	CALROZO_Parameter[13] = " FCursor";
	CALROZO_HelpTopic[13] = 16264;
	CALROZO_KeyWords[14] = "StartDirCheck";
	CALROZO_Parameter[14] = "";
	// Help topic 100 shows up on several entries, for example slots 14, 37, 40, 41, 46, 61, 62,
	// 103 and 128. A topic number therefore does not point back to a single command. Only the
	// subscript ties the four arrays together.
	CALROZO_HelpTopic[14] = 100;
	CALROZO_KeyWords[15] = "HardCopy";
	CALROZO_Parameter[15] = " Optional act.Window";
	CALROZO_HelpTopic[15] = 16530;
	CALROZO_KeyWords[16] = "ChangePicture";
	CALROZO_Parameter[16] = " PicName, Status";
	CALROZO_HelpTopic[16] = 16270;
	CALROZO_KeyWords[17] = "SaveUserLogin";
	CALROZO_Parameter[17] = " Status, Zeit";
	CALROZO_HelpTopic[17] = 16214;
	CALROZO_KeyWords[18] = "PrintText";
	CALROZO_Parameter[18] = " FileName, optional Text, optional PrinterName, optional PrinterFont, optional FontSize";
	CALROZO_HelpTopic[18] = 16272;
	CALROZO_KeyWords[19] = "SetProtDBName";
	CALROZO_Parameter[19] = " SegmNr, DBName";
	CALROZO_HelpTopic[19] = 16278;
	CALROZO_KeyWords[20] = "TabWriteRow";
	CALROZO_Parameter[20] = " FeldNr, ZeilenNr, ZeilenText";
	// The table commands at slots 20 to 32 do not follow their topic numbers. For example, TabInit
	// sits at slot 24 with topic 17110, and TabWriteRow sits at slot 20 with topic 17180. Neither
	// ordering can be worked out from the other.
	CALROZO_HelpTopic[20] = 17180;
	CALROZO_KeyWords[21] = "TabWriteCel";
	CALROZO_Parameter[21] = " FeldNr, SpaltenNr, ZeilenNr, Text, optional Ausrichtung, optional FontGroesse, optional FontAttr";
	CALROZO_HelpTopic[21] = 17150;
	CALROZO_KeyWords[22] = "TabCol";
	CALROZO_Parameter[22] = " FeldNr, SpaltenNr, SpaltenBreite";
	CALROZO_HelpTopic[22] = 17140;
	CALROZO_KeyWords[23] = "TabRow";
	CALROZO_Parameter[23] = " FeldNr, ZeilenNr, Zeilenhoehe";
	CALROZO_HelpTopic[23] = 17130;
	CALROZO_KeyWords[24] = "TabInit";
	CALROZO_Parameter[24] = " FeldNr, AnzahlSpalten, SpaltenBreiteFix, AnzahlZeilen, ZeilenHoeheFix, optional FontName, optional FontGroesse, optional Modus, optional TextUmbruch";
	CALROZO_HelpTopic[24] = 17110;
	CALROZO_KeyWords[25] = "TabDelRow";
	CALROZO_Parameter[25] = " FeldNr, ZeilenNr";
	CALROZO_HelpTopic[25] = 17200;
	CALROZO_KeyWords[26] = "TabReadCel";
	CALROZO_Parameter[26] = "(FeldNr, SpaltenNr, ZeilenNr)";
	CALROZO_HelpTopic[26] = 17160;
	CALROZO_KeyWords[27] = "ReadFText";
	CALROZO_Parameter[27] = "(TextNr)";
	CALROZO_HelpTopic[27] = 16274;
	CALROZO_KeyWords[28] = "TabReadInfo";
	CALROZO_Parameter[28] = " FeldNr, AnzahlSpalten, AnzahlZeilen";
	CALROZO_HelpTopic[28] = 17120;
	CALROZO_KeyWords[29] = "TabSetCursPos";
	CALROZO_Parameter[29] = " FeldNr, ZeilenNr [optional TopRow-MODUS]";
	CALROZO_HelpTopic[29] = 17210;
	CALROZO_KeyWords[30] = "TabGetCursPos";
	CALROZO_Parameter[30] = "(FeldNr)";
	CALROZO_HelpTopic[30] = 17220;
	CALROZO_KeyWords[31] = "TabCelColor";
	CALROZO_Parameter[31] = " FeldNr, SpaltenNr, ZeilenNr, VgFarbe, HgFarbe";
	CALROZO_HelpTopic[31] = 17170;
	CALROZO_KeyWords[32] = "TabInsRow";
	CALROZO_Parameter[32] = " FeldNr, ZeilenNr, ZeilenText";
	CALROZO_HelpTopic[32] = 17190;
	CALROZO_KeyWords[33] = "GetMousePos";
	CALROZO_Parameter[33] = " XPosition, YPosition, Optional Mousebuttons as integer";
	CALROZO_HelpTopic[33] = 16280;
	CALROZO_KeyWords[34] = "SetVkkStat";
	CALROZO_Parameter[34] = " VKKNr, Status";
	CALROZO_HelpTopic[34] = 16284;
	CALROZO_KeyWords[35] = "ScrUpdate";
	CALROZO_Parameter[35] = "";
	CALROZO_HelpTopic[35] = 16400;
	CALROZO_KeyWords[36] = "SetFieldCurs";
	CALROZO_Parameter[36] = " FeldNr";
	CALROZO_HelpTopic[36] = 16282;
	CALROZO_KeyWords[37] = "SetScrXWriteFlag";
	CALROZO_Parameter[37] = " Status";
	CALROZO_HelpTopic[37] = 100;

	CALROZO_KeyWords[38] = "MsgSend";
	// The hint text may hold semicolons, parentheses and umlauts, and all of it is stored
	// verbatim. MsgSend and MsgState at slot 39 share topic 7450.
	CALROZO_Parameter[38] = " ( SMS-Type(D1;D2;EPlus;EMAIL;FAX) , Absender, Empfängeradresse(Telefonnummer oder Emailadresse) ,Nachricht) Function";
	CALROZO_HelpTopic[38] = 7450;
	CALROZO_KeyWords[39] = "MsgState";
	CALROZO_Parameter[39] = " (MessageNumber)  Function";
	CALROZO_HelpTopic[39] = 7450;
	CALROZO_KeyWords[40] = "Speak";
	CALROZO_Parameter[40] = "Text , Optional Speed, Optional Sprecher   SUB";
	CALROZO_HelpTopic[40] = 100;

	// Index is used only as a short-hand subscript for the entries from 41 to 102. It starts at 0
	// but is overwritten before it is first read.
	int Index = 0;

	// Inside the brackets, the assignment Index = 41 both stores 41 and returns 41 as the
	// subscript. The next lines then write slot 41 through Index without repeating the number.
	// Changing the number in the brackets alone therefore moves the whole four-array entry.
	CALROZO_KeyWords[Index = 41] = "StartHtml";
	CALROZO_Parameter[Index] = "Gruppe SUB";
	CALROZO_HelpTopic[Index] = 100;

	// Worked trace: this line sets Index to 42, so the hint and topic lines right after it write
	// slot 42. The next bracketed assignment sets 43, and the following hint, topic and
	// description go to slot 43.
	CALROZO_KeyWords[Index = 42] = "WriteFText";
	CALROZO_Parameter[Index] = "TextNR, Text)";
	CALROZO_HelpTopic[Index] = 16276;
	CALROZO_KeyWords[Index = 43] = "DDE_Req";
	CALROZO_Parameter[Index] = "DDEServer, DDETopic, DDEItem";
	CALROZO_HelpTopic[Index] = 16620;
	// DDE_Req is one of the few early entries that fill all four arrays. It sits at slot 43,
	// although the other DDE commands sit at slots 1 to 3.
	CALROZO_Description[Index] = "Führt einen DDE-Request aus";

	CALROZO_KeyWords[Index = 44] = "GetAFL_Msg";
	CALROZO_Parameter[Index] = "vaAktiv,vaFMsg,vaLMsg";
	CALROZO_HelpTopic[Index] = 16252;
	CALROZO_Description[Index] = "Informationen über aktive,erste und letzte Meldung";

	CALROZO_KeyWords[Index = 45] = "CallDBRep";
	CALROZO_Parameter[Index] = "SegmentNR,DBName,Reporttyp";
	CALROZO_HelpTopic[Index] = 16248;
	// The description is one string. It joins a heading and four report-type lines with
	// carriage-return characters, one line for each type value from 0 to 3. Whether it shows as
	// several lines depends on how the reader displays a lone carriage return.
	CALROZO_Description[Index] = "Aufruf DBReport\rReporttyp=0 (Dateinamenbezogen als Tabelle)\rReporttyp=1 (Dateinamenbezogen als Diagramm)\rReporttyp=2 (Datumsbezogen als Tabelle)\rReporttyp=3 (Datumsbezogen als Diagramm)";

	CALROZO_KeyWords[Index = 46] = "WriteServerName";
	CALROZO_Parameter[Index] = "VKKNR,Servername";
	CALROZO_HelpTopic[Index] = 100;
	CALROZO_Description[Index] = "Ändert den Servernamen des VKK's";

	CALROZO_KeyWords[Index = 47] = "AktUserAdr";
	CALROZO_Parameter[Index] = "VDF-Gruppe,VDF-PV";
	CALROZO_HelpTopic[Index] = 16216;
	CALROZO_Description[Index] = "Schreibt den User in VDF";

	CALROZO_KeyWords[Index = 48] = "TabGetSelection";
	CALROZO_Parameter[Index] = "FeldNR,X1,Y1,X2,Y2";
	CALROZO_HelpTopic[Index] = 17230;
	CALROZO_Description[Index] = "Ermöglicht die Auswahl eines Bereiches innerhalb einer Tabelle";

	CALROZO_KeyWords[Index = 49] = "MediaExecute";
	CALROZO_Parameter[Index] = " FeldNummer,BefehlsString";
	CALROZO_HelpTopic[Index] = 3300;
	CALROZO_Description[Index] = " führt den Befehl auf dem MediaFeld aus";

	CALROZO_KeyWords[Index = 50] = "SClipbSetText";
	CALROZO_Parameter[Index] = " Text";
	CALROZO_HelpTopic[Index] = 16244;
	CALROZO_Description[Index] = "Legt Text im Clipboard(Zwischenablage) ab";

	CALROZO_KeyWords[Index = 51] = "SClipbGetText";
	CALROZO_Parameter[Index] = " ()";
	CALROZO_HelpTopic[Index] = 16246;
	CALROZO_Description[Index] = "holt Text aus dem Clipboard(Zwischenablage) ab";

	CALROZO_KeyWords[Index = 52] = "StartTimer";
	CALROZO_Parameter[Index] = " TimerNr , Zeit (in msecs), GR , PV , Bit";
	CALROZO_HelpTopic[Index] = 16242;
	CALROZO_Description[Index] = "Startet einen Timer mit der Zeit (in Millisekunden) und setzt nach dessen Ablauf das Bit in GR,PV,BIT";

	CALROZO_KeyWords[Index = 53] = "StopTimer";
	CALROZO_Parameter[Index] = " TimerNr ";
	CALROZO_HelpTopic[Index] = 16242;
	CALROZO_Description[Index] = "Stoppt einen Timer";

	CALROZO_KeyWords[Index = 54] = "AppRun";
	CALROZO_Parameter[Index] = " Programname AufrufParameter";
	CALROZO_HelpTopic[Index] = 16224;
	CALROZO_Description[Index] = " startet ein externes Programm";

	CALROZO_KeyWords[Index = 55] = "ReStart";
	CALROZO_Parameter[Index] = "ProjektName optional";
	CALROZO_HelpTopic[Index] = 16236;
	CALROZO_Description[Index] = " restartet aktuelles Projekt oder ein anderes Projekt";

	CALROZO_KeyWords[Index = 56] = "WriteSpMSG";
	CALROZO_Parameter[Index] = "SpMsgNr , SpMsgText , SpMStatus";
	CALROZO_HelpTopic[Index] = 16256;
	CALROZO_Description[Index] = " schreibt/ändert eine benutzerdefinierte Störmeldung";

	CALROZO_KeyWords[Index = 57] = "GetFolder";
	CALROZO_Parameter[Index] = "Foldertyp";
	CALROZO_HelpTopic[Index] = 16240;
	CALROZO_Description[Index] = " ergibt LANNETEC Sytemverzeichnisse zurück";

	CALROZO_KeyWords[Index = 58] = "WriteTextFile";
	CALROZO_Parameter[Index] = "vaDateiname , vaText";
	CALROZO_HelpTopic[Index] = 16232;
	CALROZO_Description[Index] = " schreibt Text in eine Datei";

	CALROZO_KeyWords[Index = 59] = "LoadTextFile";
	CALROZO_Parameter[Index] = "(vaDateiname)";
	CALROZO_HelpTopic[Index] = 16230;
	CALROZO_Description[Index] = " Liest Daten aus einer Datei";

	CALROZO_KeyWords[Index = 60] = "DeleteFile";
	CALROZO_Parameter[Index] = "vaDateiname";
	CALROZO_HelpTopic[Index] = 16234;
	CALROZO_Description[Index] = " Löscht eine Datei";

	CALROZO_KeyWords[Index = 61] = "WriteGlobBuffer";
	CALROZO_Parameter[Index] = "vaBufferNR,vaDaten";
	CALROZO_HelpTopic[Index] = 100;
	CALROZO_Description[Index] = " Schreibt Daten in den globalen Buffer";

	CALROZO_KeyWords[Index = 62] = "ReadGlobBuffer";
	CALROZO_Parameter[Index] = "(vaBufferNR)";
	CALROZO_HelpTopic[Index] = 100;
	CALROZO_Description[Index] = " Liest Daten von dem globalen Buffer";

	CALROZO_KeyWords[Index = 63] = "SetFolder";
	CALROZO_Parameter[Index] = "(VerzeichnisArt,VerzeichnisPfad)";
	CALROZO_HelpTopic[Index] = 16238;
	CALROZO_Description[Index] = " Setzt die Systemverzeichniss neu";

	CALROZO_KeyWords[Index = 64] = "AppRunEnd";
	CALROZO_Parameter[Index] = " Programname AufrufParameter";
	CALROZO_HelpTopic[Index] = 16228;
	CALROZO_Description[Index] = " startet ein externes Programm und beendet sich dann selbst";

	CALROZO_KeyWords[Index = 65] = "DefUser";
	CALROZO_Parameter[Index] = " UserNummer";
	CALROZO_HelpTopic[Index] = 16212;
	// The range 1-8, the value 0 and the value 9 appear only inside the description text. Nothing
	// in this method checks or uses those numbers.
	CALROZO_Description[Index] = " Definiert ein User für die Anmeldung (1-8) , 0 deaktiviert, 9=System-admin";

	CALROZO_KeyWords[Index = 66] = "SetRiName";
	CALROZO_Parameter[Index] = " RechteNummer,RechteName";
	CALROZO_HelpTopic[Index] = 16226;
	CALROZO_Description[Index] = " Rechte-Bezeichnung nach LanneTec übernehmen";

	CALROZO_KeyWords[Index = 67] = "SetUserName";
	CALROZO_Parameter[Index] = "UserNummer,Username";
	CALROZO_HelpTopic[Index] = 16218;
	CALROZO_Description[Index] = " Benutzername an LanneTec BenVerw übergeben (schreiben)";

	CALROZO_KeyWords[Index = 68] = "SetUserRi";
	CALROZO_Parameter[Index] = "UserNummer,RechteNummer,RechteStatus";
	CALROZO_HelpTopic[Index] = 16222;
	CALROZO_Description[Index] = " Benutzer-Rechte an LanneTec übergeben (schreiben)";

	CALROZO_KeyWords[Index = 69] = "SetUserPW";
	CALROZO_Parameter[Index] = " UserNummer,Passwort";
	CALROZO_HelpTopic[Index] = 16220;
	CALROZO_Description[Index] = " neues PW für Benutzer an LanneTec übergeben (schreiben)";

	CALROZO_KeyWords[Index = 70] = "WriteLogRow";
	CALROZO_Parameter[Index] = " Text";
	CALROZO_HelpTopic[Index] = 16286;
	CALROZO_Description[Index] = " Zeile mit TEXT in System-log schreiben ";

	CALROZO_KeyWords[Index = 71] = "SetLocalTime";
	CALROZO_Parameter[Index] = " Jahr,Monat,Tag,Stunde,Minute,Sekunde";
	CALROZO_HelpTopic[Index] = 16292;
	CALROZO_Description[Index] = " Setzt die Uhrzeit/Datum neu ";

	CALROZO_KeyWords[Index = 72] = "GetLocalTime";
	CALROZO_Parameter[Index] = " Jahr,Monat,Tag,Stunde,Minute,Sekunde,WochenTag";
	CALROZO_HelpTopic[Index] = 16290;
	CALROZO_Description[Index] = " Liest die Uhrzeit/Datum aus ";

	CALROZO_KeyWords[Index = 73] = "LogOnUserNR";
	CALROZO_Parameter[Index] = " Benutzernummer, Anmeldezeit";
	CALROZO_HelpTopic[Index] = 16288;
	CALROZO_Description[Index] = " Meldet den User Nummer an ";

	CALROZO_KeyWords[Index = 74] = "LogOnUserName";
	CALROZO_Parameter[Index] = " Benutzername, Anmeldezeit";
	CALROZO_HelpTopic[Index] = 16288;
	CALROZO_Description[Index] = " Meldet den User an ";

	CALROZO_KeyWords[Index = 75] = "GetUserRi";
	CALROZO_Parameter[Index] = "UserNummer,RechteNummer";
	CALROZO_HelpTopic[Index] = 16223;
	CALROZO_Description[Index] = " Benutzer-Rechte auslesen";

	CALROZO_KeyWords[Index = 76] = "SetMousePos";
	CALROZO_Parameter[Index] = " XPosition, YPosition";
	CALROZO_HelpTopic[Index] = 16281;
	CALROZO_Description[Index] = " Mouse-Position setzen ";

	CALROZO_KeyWords[Index = 77] = "UserLogoff";
	CALROZO_Parameter[Index] = " Benutzername";
	CALROZO_HelpTopic[Index] = 16215;
	CALROZO_Description[Index] = " Loggt den angemeldeten Benutzer aus";

	CALROZO_KeyWords[Index = 78] = "HardCopyToFile";
	CALROZO_Parameter[Index] = " Filename";
	CALROZO_HelpTopic[Index] = 16269;
	CALROZO_Description[Index] = " Speichert eine Hardcopy in eine Datei";

	CALROZO_KeyWords[Index = 79] = "PrintDocument";
	CALROZO_Parameter[Index] = " Bildnummer [,Optional DruckerName] [,Optional Druckerparameter ]";
	// From this entry on, the description is sometimes written before the help topic. The order of
	// these statements does not matter, because each one writes its own array at the same fixed
	// subscript.
	CALROZO_Description[Index] = " Druckt ein BildDocument auf den Drucker oder in eine Datei (Drucker=Filename)";
	CALROZO_HelpTopic[Index] = 16273;

	CALROZO_KeyWords[Index = 80] = "ProtocollToDatabase";
	CALROZO_Parameter[Index] = " BildNummer, Database-ConnectionParameter";
	CALROZO_Description[Index] = " Protokolliert ein Bild in eine SQL-Datenbank";
	// Topic 0 appears here and on many later slots, such as 183 to 185, 187, 188 and 260 to 273.
	// It is stored like any other number, and nothing here treats it in a special way.
	CALROZO_HelpTopic[Index] = 0;

	CALROZO_KeyWords[Index = 81] = "MsgProto";
	CALROZO_Parameter[Index] = " MeldeNR, Text, Status";
	CALROZO_HelpTopic[Index] = 16257;
	CALROZO_Description[Index] = " Protokolliert in die Meldedatei manuell";

	// The database commands fill slots 82 to 102 without a gap. Their topics start at 18010 and
	// rise in steps of ten, but not always in slot order. DB_SetSelectString at slot 93, for
	// example, has topic 18190.
	CALROZO_KeyWords[Index = 82] = "DB_Load";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18010;
	CALROZO_Description[Index] = " Öffnet eine Datenbankverbindung";

	CALROZO_KeyWords[Index = 83] = "DB_Next";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18020;
	CALROZO_Description[Index] = " Springt einen Datensatz nach vorne";

	CALROZO_KeyWords[Index = 84] = "DB_Previous";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18030;
	CALROZO_Description[Index] = " Springt einen Datensatz zurück";

	CALROZO_KeyWords[Index = 85] = "DB_First";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18040;
	CALROZO_Description[Index] = " Springt an den Anfang der Datensätze";

	CALROZO_KeyWords[Index = 86] = "DB_Last";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18050;
	CALROZO_Description[Index] = " Springt an das Ende der Datensätze";

	CALROZO_KeyWords[Index = 87] = "DB_New";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18060;
	CALROZO_Description[Index] = " Legt einen neuen Datensatz an";

	CALROZO_KeyWords[Index = 88] = "DB_Delete";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18070;
	CALROZO_Description[Index] = " Löscht einen Datensatz ";

	CALROZO_KeyWords[Index = 89] = "DB_Save";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18080;
	CALROZO_Description[Index] = " Speichert alles im SQL-Server";

	CALROZO_KeyWords[Index = 90] = "DB_Discard";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_HelpTopic[Index] = 18090;
	CALROZO_Description[Index] = " verwirft alle Änderungen zum SQL-Server";

	CALROZO_KeyWords[Index = 91] = "DB_GetValue";
	// The vertical bar in this hint is ordinary text that offers two alternatives for the third
	// argument. It is not a separator that this method splits on.
	CALROZO_Parameter[Index] = " dbConnection as string, Datensatzzeiger as integer, Feldname as string | FeldNummer as Integer";
	CALROZO_Description[Index] = " Holt ein Feldinhalt";
	CALROZO_HelpTopic[Index] = 18100;

	CALROZO_KeyWords[Index = 92] = "DB_SetValue";
	CALROZO_Parameter[Index] = " dbConnection as string, Datensatzzeiger as integer, Feldname as string | FeldNummer as Integer, Feldinhalt";
	CALROZO_Description[Index] = " Setzt ein Feldinhalt";
	CALROZO_HelpTopic[Index] = 18110;

	CALROZO_KeyWords[Index = 93] = "DB_SetSelectString";
	CALROZO_Parameter[Index] = " dbConnection as string, Select-ausdruck as string";
	CALROZO_Description[Index] = " bestimmt den SQL-Ausdruck neu";
	CALROZO_HelpTopic[Index] = 18190;

	CALROZO_KeyWords[Index = 94] = "DB_SetTable";
	CALROZO_Parameter[Index] = " dbConnection as string, TableName as string";
	CALROZO_Description[Index] = " wählt die Tabelle(Name) aus der Datenverbindung neu";
	CALROZO_HelpTopic[Index] = 18200;

	CALROZO_KeyWords[Index = 95] = "DB_GetCurrentRecordIndex";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_Description[Index] = " gibt die aktuelle DatensatzNummer zurück";
	CALROZO_HelpTopic[Index] = 18140;

	CALROZO_KeyWords[Index = 96] = "DB_GetRecordCount";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_Description[Index] = " gibt die Anzahl aller Datensätze zurück";
	CALROZO_HelpTopic[Index] = 18120;

	CALROZO_KeyWords[Index = 97] = "DB_GetFieldCount";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_Description[Index] = " gibt die Anzahl aller Felder innerhalb eines Datensatzes zurück";
	CALROZO_HelpTopic[Index] = 18130;

	CALROZO_KeyWords[Index = 98] = "DB_GetFieldNames";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_Description[Index] = " gibt die Feldnamen innerhalb eines Datensatzes als StringArray zurück";
	CALROZO_HelpTopic[Index] = 18150;

	CALROZO_KeyWords[Index = 99] = "DB_IsActive";
	CALROZO_Parameter[Index] = " dbConnection as string";
	CALROZO_Description[Index] = " gibt an ob die Datenverbindung aktiv (Beschäftigt) ist";
	CALROZO_HelpTopic[Index] = 18210;

	CALROZO_KeyWords[Index = 100] = "DB_ShowTable";
	CALROZO_Parameter[Index] = " dbConnection , TabellenFeldNummer, Optional Zeilenhöhe,Optional ZeilenkopfBreite,Optional Spaltenbreite,Optional Zeichensatz, Optional Zeichensatzgröße, Optional ZeichensatzAusrichtung, Optional ZeichensatzStyle";
	CALROZO_Description[Index] = " Füllt eine Tabelle direkt mit der Datenverbindung";
	CALROZO_HelpTopic[Index] = 18170;

	CALROZO_KeyWords[Index = 101] = "DB_Execute";
	CALROZO_Parameter[Index] = " dbConnection as string, Anweisung ";
	CALROZO_Description[Index] = " Führt direkt eine Anweisung auf dem SQL-Server aus";
	CALROZO_HelpTopic[Index] = 18180;

	CALROZO_KeyWords[Index = 102] = "DB_ClearTable";
	CALROZO_Parameter[Index] = " dbConnection as string ";
	CALROZO_Description[Index] = " Löscht die interne Datentabelle (Nicht auf dem Server) und gibt Speicherplatz frei";
	CALROZO_HelpTopic[Index] = 18160;
	// From slot 103 on, subscripts are written as literal numbers again. Index keeps its last
	// value, 102, and is not read again in this method, so a new entry here must spell out its own
	// subscript in all four arrays.
	CALROZO_KeyWords[103] = "GetLDAPUsers";
	CALROZO_Parameter[103] = " Domain as string ";
	CALROZO_Description[103] = " Gibt eine Liste (String-Array) aller Benutzer der Domain zurück";
	CALROZO_HelpTopic[103] = 100;

	// The three LDAP commands at slots 104 to 106 take the same three-part hint. GetLDAPUsers at
	// slot 103 takes only a domain.
	CALROZO_KeyWords[104] = "GetLDAPGroups";
	CALROZO_Parameter[104] = " Domain as string , Benutzer as string, password as string";
	CALROZO_Description[104] = " Gibt eine Liste (String-Array) der Berechtigungsgruppen des Benutzers zurück";
	CALROZO_HelpTopic[104] = 19020;

	CALROZO_KeyWords[105] = "VerifyLDAPUser";
	CALROZO_Parameter[105] = " Domain as string , Benutzer as string, password as string";
	CALROZO_Description[105] = " Überprüft Benutzer und password auf der Domain , True oder False als Rückgabe";
	CALROZO_HelpTopic[105] = 19010;

	CALROZO_KeyWords[106] = "GetLDAPFullUserName";
	CALROZO_Parameter[106] = " Domain as string , Benutzer as string, password as string";
	CALROZO_Description[106] = " Gibt den vollen BenutzerName  der Domain zurück";
	CALROZO_HelpTopic[106] = 19030;

	CALROZO_KeyWords[107] = "LW_SetLineColor";
	CALROZO_Parameter[107] = " FeldNr As Integer, LinienNr As Integer, Alpha As Byte, Rot_Anteil As Byte, Gruen_Anteil As Byte, Blau_Anteil As Byte";
	CALROZO_Description[107] = " Ändert die Farbe der Ganglinien eines Linienschreiber-Feldes";
	CALROZO_HelpTopic[107] = 17600;

	CALROZO_KeyWords[108] = "LW_SetBGColor";
	CALROZO_Parameter[108] = " FeldNr As Integer, Alpha As Byte, Rot_Anteil As Byte, Gruen_Anteil As Byte, Blau_Anteil As Byte";
	CALROZO_Description[108] = " Ändert die Hintergrundfarbe eines Linienschreiber-Feldes";
	CALROZO_HelpTopic[108] = 17700;

	CALROZO_KeyWords[109] = "LW_SetGridColor";
	CALROZO_Parameter[109] = " FeldNr As Integer, Alpha As Byte, Rot_Anteil As Byte, Gruen_Anteil As Byte, Blau_Anteil As Byte";
	CALROZO_Description[109] = " Ändert die Farbe der Rasters eines Linienschreiber-Feldes";
	CALROZO_HelpTopic[109] = 17710;

	CALROZO_KeyWords[110] = "LW_SetLineStyle";
	CALROZO_Parameter[110] = " FeldNr As Integer, LinienNr As Integer, Style As Boolean";
	CALROZO_Description[110] = " Ändert die Darstellung (Linie/Füllfläche) von Ganglinien eines Linieschreiber-Feldes";
	CALROZO_HelpTopic[110] = 17610;

	CALROZO_KeyWords[111] = "LW_SetLineMode";
	CALROZO_Parameter[111] = " FeldNr As Integer, LinienNr As Integer, Modus As Boolean";
	CALROZO_Description[111] = " Ändert den Anzeigemodus von Ganglinien eines Linienschreiber-Feldes";
	CALROZO_HelpTopic[111] = 17620;

	CALROZO_KeyWords[112] = "LW_SetValueCount";
	CALROZO_Parameter[112] = " FeldNr As Integer, AnzahlWerte As Integer";
	CALROZO_Description[112] = " Ändert die Anzahl der durch Ganglinien anzuzeigenden Werte eines Linienschreiber-Feldes";
	CALROZO_HelpTopic[112] = 17720;

	CALROZO_KeyWords[113] = "LW_SetLine";
	// Type words such as As Byte or As Single are just part of the hint text. This method does not
	// check the types, and neither do the tables.
	CALROZO_Parameter[113] = " FeldNr As Integer, LinienNr As Integer, VDF_Gruppe As Byte, PV_Nr As Byte";
	CALROZO_Description[113] = " Ändert die Zuordnung eines bestimmten Protokoll- bzw. Prozesswertes oder eines Array-Datenfeldes (VDF), zu einer Ganglinie eines Linieschreiber-Feldes";
	CALROZO_HelpTopic[113] = 17660;

	CALROZO_KeyWords[114] = "LW_SetXAxis";
	CALROZO_Parameter[114] = " FeldNr As Integer,, [SpaltenNR As Integer] or [SpalteName As String] or [ gr , pv  (  from ARRAY) ]";
	CALROZO_Description[114] = " Ändert die Zuordnung für die X-Achsen-Skalenbeschriftung Linieschreiber-Feldes .Sie bestimmt bzw. ändert also, welcher Wert (Spalte) zur Skalen Beschriftung der X-Achse verwendet wird";
	CALROZO_HelpTopic[114] = 17980;

	CALROZO_KeyWords[115] = "LW_SetFactor";
	CALROZO_Parameter[115] = " FeldNr As Integer, LinienNr As Integer, Faktor As Single";
	CALROZO_Description[115] = " Ändert der Faktor für die Ganglinien eines Linienschreiber-Feldes";
	CALROZO_HelpTopic[115] = 17630;

	CALROZO_KeyWords[116] = "LW_SetOffset";
	CALROZO_Parameter[116] = " FeldNr As Integer, LinienNr As Integer, Offset As Single";
	CALROZO_Description[116] = " Ändert der Offset (Additonswert)für die Ganglinien eines Linieschreiber-Feldes";
	CALROZO_HelpTopic[116] = 17640;

	CALROZO_KeyWords[117] = "LW_SetGridSize";
	CALROZO_Parameter[117] = " FeldNr As Integer, Raster_Breite As Integer, Raster_Hoehe As Integer";
	CALROZO_Description[117] = " Ändert die Größe des Rasters eines Linienschreiber-Feldes";
	CALROZO_HelpTopic[117] = 17715;

	CALROZO_KeyWords[118] = "LW_SetLineScale";
	CALROZO_Parameter[118] = " FeldNr As Integer, LinienNr As Integer, SkalenFeldNr As Integer";
	CALROZO_Description[118] = " Ändert die Zuordnung einer Skala (Skala-Feld) zu einer Ganglinie";
	CALROZO_HelpTopic[118] = 17650;

	CALROZO_KeyWords[119] = "LW_SetXAxisScale";
	CALROZO_Parameter[119] = " FeldNr As Integer, SkalenFeldNr As Integer";
	CALROZO_Description[119] = " Ändert die Zuordnung einer Skala (Skala-Feld) für die X-Achse eines Linieschreiber-Feldes";
	CALROZO_HelpTopic[119] = 17982;

	CALROZO_KeyWords[120] = "LW_SetXAxisStepping";
	CALROZO_Parameter[120] = "(FeldNr As Integer, Schrittweite As Integer";
	CALROZO_Description[120] = " Ändert die Schrittweite der X-Achsenbeschriftung einer Skala (Skala-Feld) das einem Linieschreiber-Feld zugeordnet ist";
	CALROZO_HelpTopic[120] = 17984;

	CALROZO_KeyWords[120] = "LW_Print";
	CALROZO_Parameter[120] = " FeldNr As Integer";
	CALROZO_Description[120] = " Aktuelle Darstellung eines Linieschreiber-Feldes auf einen Drucker ausgeben";
	CALROZO_HelpTopic[120] = 17910;

	// LW_SetFilter, LW_LoadFile and LW_ReadyToPrint fill slots 121 to 123. Each has a topic in the
	// 179xx range, like LW_Print.
	CALROZO_KeyWords[121] = "LW_SetFilter";
	CALROZO_Parameter[121] = "  FeldNr As Integer, DB_Feld As String, StartZeit As DateTime, EndeZeit As DateTime";
	CALROZO_Description[121] = " Definiert einen Filter, der bestimmt, welche Daten selektiv von einem Linienschreiber-Feld angezeigt werden sollen";
	CALROZO_HelpTopic[121] = 17930;

	CALROZO_KeyWords[122] = "LW_LoadFile";
	CALROZO_Parameter[122] = " FeldNr As Integer, Dateiname As String";
	CALROZO_Description[122] = " Bestimmt eine Protokoll-Datei deren Inhalt (Werte) von eimem Linienschreiber-Feld angezeigt werden sollen";
	CALROZO_HelpTopic[122] = 17920;

	CALROZO_KeyWords[123] = "LW_ReadyToPrint";
	CALROZO_Parameter[123] = " FeldNr As Integer";
	CALROZO_Description[123] = " Statusabfrage um zu ermitteln, ob das Ausdrucken eines Linienschreiber-Feldes sinnvoll ist.";
	CALROZO_HelpTopic[123] = 17900;

	CALROZO_KeyWords[124] = "ReadFattr";
	CALROZO_Parameter[124] = " (FeldNr, AttrNr) As Integer";
	CALROZO_Description[124] = "Liest ein Feldattribut aus";
	CALROZO_HelpTopic[124] = 16258;

	CALROZO_KeyWords[125] = "PlaySound";
	CALROZO_Parameter[125] = " SoundFilename as string ";
	CALROZO_Description[125] = " Lädt einen Sound (*.WAV Datei) und spielt ihn ab";
	CALROZO_HelpTopic[125] = 16300;

	// DB_GetStatus and DB_SetStatus get a description of a single space, not text. They share
	// topic 18160 with DB_ClearTable at slot 102.
	CALROZO_KeyWords[126] = "DB_GetStatus";
	CALROZO_Parameter[126] = " dbConnection as string, StatusNR as integer , StatusText as string ";
	CALROZO_Description[126] = " ";
	CALROZO_HelpTopic[126] = 18160;

	CALROZO_KeyWords[127] = "DB_SetStatus";
	CALROZO_Parameter[127] = " dbConnection as string , StatusNR as integer , StatusText as string";
	CALROZO_Description[127] = " ";
	CALROZO_HelpTopic[127] = 18160;


	// KW and GetLastGestureInformation have English descriptions, while most entries around them
	// are German. The tables hold whatever language each string uses.
	CALROZO_KeyWords[128] = "KW";
	CALROZO_Parameter[128] = " ";
	CALROZO_Description[128] = " Get the actual Calender-week (german) as integer";
	CALROZO_HelpTopic[128] = 100;

	CALROZO_KeyWords[129] = "GetLastGestureInformation";
	CALROZO_Parameter[129] = " ID, StartX, StartY, EndX, EndY";
	CALROZO_Description[129] = " Dieser Befehl ermöglicht es die Gesten-ID sowie Start- und Endpunkt der zuletzt ausgeführten Geste zu ermitteln.";
	CALROZO_HelpTopic[129] = 16320;


	// The offset commands fill slots 130 to 138. The three Remote readers share topic 16338, and
	// the three Remote writers share 16339.
	CALROZO_KeyWords[130] = "Read_Offset_GR";
	CALROZO_Parameter[130] = " ";
	CALROZO_Description[130] = " Liest den aktuellen Bild-Offset VDF-Gruppe Wert aus";
	CALROZO_HelpTopic[130] = 16330;

	CALROZO_KeyWords[131] = "Read_Offset_PV";
	CALROZO_Parameter[131] = " ";
	CALROZO_Description[131] = " Liest den aktuellen Bild-Offset VDF-PV Wert aus";
	CALROZO_HelpTopic[131] = 16332;

	CALROZO_KeyWords[132] = "Read_Offset_Array";
	CALROZO_Parameter[132] = " ";
	CALROZO_Description[132] = " Liest den aktuellen Bild-Offset Array-Zeiger aus";
	CALROZO_HelpTopic[132] = 16334;

	CALROZO_KeyWords[133] = "Read_Offset_Remote1";
	CALROZO_Parameter[133] = " ";
	// The two percent signs are stored literally. No format call runs on these strings here, so
	// the text keeps both characters.
	CALROZO_Description[133] = " Liest den aktuellen Bild-Offset Remote%%X (X = 1,2,3) - Variablen (Typ = String!) aus";
	CALROZO_HelpTopic[133] = 16338;

	CALROZO_KeyWords[134] = "Read_Offset_Remote2";
	CALROZO_Parameter[134] = " ";
	CALROZO_Description[134] = " Liest den aktuellen Bild-Offset Remote%%X (X = 1,2,3) - Variablen (Typ = String!) aus";
	CALROZO_HelpTopic[134] = 16338;

	CALROZO_KeyWords[135] = "Read_Offset_Remote3";
	CALROZO_Parameter[135] = " ";
	CALROZO_Description[135] = " Liest den aktuellen Bild-Offset Remote%%X (X = 1,2,3) - Variablen (Typ = String!) aus";
	CALROZO_HelpTopic[135] = 16338;

	CALROZO_KeyWords[136] = "Write_Offset_Remote1";
	CALROZO_Parameter[136] = " Wert as String";
	CALROZO_Description[136] = " Schreibt den aktuellen Bild-Offset Remote%%X (X = 1,2,3) - Variablen (Typ = String!) ";
	CALROZO_HelpTopic[136] = 16339;

	CALROZO_KeyWords[137] = "Write_Offset_Remote2";
	CALROZO_Parameter[137] = " Wert as String";
	CALROZO_Description[137] = " Schreibt den aktuellen Bild-Offset Remote%%X (X = 1,2,3) - Variablen (Typ = String!) ";
	CALROZO_HelpTopic[137] = 16339;

	CALROZO_KeyWords[138] = "Write_Offset_Remote3";
	CALROZO_Parameter[138] = " Wert as String";
	CALROZO_Description[138] = " Schreibt den aktuellen Bild-Offset Remote%%X (X = 1,2,3) - Variablen (Typ = String!) ";
	CALROZO_HelpTopic[138] = 16339;

	// The CSV and XLSX commands fill slots 139 to 150, with topics from 20662 to 20673. These
	// topics are not ascending by slot; TabExport_XLSX at 145, for example, has 20669.
	CALROZO_KeyWords[139] = "Write_CSV";
	CALROZO_Parameter[139] = " Filename as String, Stringfield(,) as String";
	CALROZO_Description[139] = " Schreibt das 2-dimensionale  Stringfeld als CSV-Format in eine Datei ";
	CALROZO_HelpTopic[139] = 20662;

	CALROZO_KeyWords[140] = "Write_XLSX";
	CALROZO_Parameter[140] = " Filename as String, Stringfield(,) as String";
	CALROZO_Description[140] = " Schreibt das 2-dimensionale  Stringfeld als XLSX-Format in eine Datei ";
	CALROZO_HelpTopic[140] = 20663;

	CALROZO_KeyWords[141] = "Read_CSV";
	CALROZO_Parameter[141] = " ( Filename as String) as  Stringfield(,) as String";
	CALROZO_Description[141] = " Liest ein 2-dimensionale  Stringfeld aus einer CSV-Datei ";
	CALROZO_HelpTopic[141] = 20664;

	CALROZO_KeyWords[142] = "Read_XLSX";
	CALROZO_Parameter[142] = " ( Filename as String) as  Stringfield(,) as String";
	CALROZO_Description[142] = " Liest ein 2-dimensionale  Stringfeld aus einer XLSX-Datei ";
	CALROZO_HelpTopic[142] = 20665;

	CALROZO_KeyWords[143] = "DB_Export_CSV";
	CALROZO_Parameter[143] = " dbConnection , Dateiname as string";
	CALROZO_Description[143] = " exportiert die Daten  in eine csv Datei";
	CALROZO_HelpTopic[143] = 20671;

	CALROZO_KeyWords[144] = "DB_Export_XLSX";
	CALROZO_Parameter[144] = " dbConnection , Dateiname as string";
	CALROZO_Description[144] = " exportiert die Daten  in eine XLSX Datei";
	CALROZO_HelpTopic[144] = 20670;

	CALROZO_KeyWords[145] = "TabExport_XLSX";
	CALROZO_Parameter[145] = " FeldNr, Dateiname as string";
	CALROZO_Description[145] = " exportiert die Daten der Tabelle in eine XLSX Datei";
	CALROZO_HelpTopic[145] = 20669;

	CALROZO_KeyWords[146] = "TabImport_XLSX";
	CALROZO_Parameter[146] = " FeldNr, Dateiname as string , Optional Zeilenhöhe,Optional ZeilenkopfHöhe,Optional Spaltenbreite,Optional Zeichensatz, Optional Zeichensatzgröße, Optional ZeichensatzAusrichtung, Optional ZeichensatzStyle";
	CALROZO_Description[146] = " importiert die Daten einer XLSX Datei in das Feld  Tabelle ";
	CALROZO_HelpTopic[146] = 20667;

	CALROZO_KeyWords[147] = "TabExport_CSV";
	CALROZO_Parameter[147] = " FeldNr, Dateiname as string";
	CALROZO_Description[147] = " exportiert die Daten der Tabelle in eine CSV Datei";
	CALROZO_HelpTopic[147] = 20668;

	CALROZO_KeyWords[148] = "TabImport_CSV";
	CALROZO_Parameter[148] = " FeldNr, Dateiname as string , Optional Zeilenhöhe,Optional ZeilenkopfHöhe,Optional Spaltenbreite,Optional Zeichensatz, Optional Zeichensatzgröße, Optional ZeichensatzAusrichtung, Optional ZeichensatzStyle";
	CALROZO_Description[148] = " importiert die Daten einer CSV Datei in das Feld  Tabelle ";
	CALROZO_HelpTopic[148] = 20666;

	CALROZO_KeyWords[149] = "DB_Export_StringArray";
	CALROZO_Parameter[149] = " dbConnection ";
	CALROZO_Description[149] = " exportiert die Daten  in ein 2 dimensionales Stringarray ";
	CALROZO_HelpTopic[149] = 20672;

	CALROZO_KeyWords[150] = "TABExport_StringArray";
	CALROZO_Parameter[150] = " FeldNr ";
	CALROZO_Description[150] = " exportiert die Daten  in ein 2 dimensionales Stringarray ";
	CALROZO_HelpTopic[150] = 20673;

	// Call_Picture and Goto_Picture have the same offset list. The only difference is that
	// Call_Picture also takes an optional X and Y.
	CALROZO_KeyWords[151] = "Call_Picture";
	CALROZO_Parameter[151] = " BildNR , Optional X , Optional Y , Optional Offset_GR , Optional Offset_PV , Optional Offset_Array , Optional Offset_Remote1 as string , Optional Offset_Remote2 as string  , Optional Offset_Remote3 as string ";
	CALROZO_Description[151] = " ruft ein Bild in Bild auf ";
	CALROZO_HelpTopic[151] = 16362;

	CALROZO_KeyWords[152] = "Goto_Picture";
	 CALROZO_Parameter[152] = " BildNR , Optional Offset_GR , Optional Offset_PV , Optional Offset_Array , Optional Offset_Remote1 as string , Optional Offset_Remote2 as string  , Optional Offset_Remote3 as string ";
	 CALROZO_Description[152] = " ruft ein Bild auf ";
	CALROZO_HelpTopic[152] = 16271;

CALROZO_KeyWords[153] = "CopyFile";
CALROZO_Parameter[153] = "SourceFile,DestinationFile";
CALROZO_HelpTopic[153] = 16234;
CALROZO_Description[153] = " kopiert eine Datei";
CALROZO_HelpTopic[153] = 0;

CALROZO_KeyWords[154] = "MoveFile";
CALROZO_Parameter[154] = "SourceFile,DestinationFile";
CALROZO_HelpTopic[154] = 16234;
CALROZO_Description[154] = " verschiebt eine Datei";
CALROZO_HelpTopic[154] = 0;
CALROZO_KeyWords[155] = "Filelength";
CALROZO_Parameter[155] = "Dateiname";
CALROZO_HelpTopic[155] = 16234;
CALROZO_Description[155] = " ermittelt die Größe einer Datei";
CALROZO_HelpTopic[155] = 0;

CALROZO_KeyWords[156] = "CopyFolder";
CALROZO_Parameter[156] = "SourceFolder,DestinationFolder";
CALROZO_HelpTopic[156] = 16234;
CALROZO_Description[156] = " kopiert ein Verzeichnis";
CALROZO_HelpTopic[156] = 0;
CALROZO_KeyWords[157] = "MoveFolder";
CALROZO_Parameter[157] = "SourceFolder,DestinationFolder";
CALROZO_HelpTopic[157] = 16234;
CALROZO_Description[157] = " verschiebt ein Verzeichnis";

// DeleteFolder and CreateFolder, like MoveFolder before them, keep topic 16234. DeleteFile at slot
// 60 has the same topic.
CALROZO_KeyWords[158] = "DeleteFolder";
CALROZO_Parameter[158] = "SourceFolder";
CALROZO_HelpTopic[158] = 16234;
CALROZO_Description[158] = " löscht ein Verzeichnis";

CALROZO_KeyWords[159] = "CreateFolder";
CALROZO_Parameter[159] = "SourceFolder";
CALROZO_HelpTopic[159] = 16234;
CALROZO_Description[159] = " legt ein Verzeichnis an";

// This setter shares topic 18140 with DB_GetCurrentRecordIndex at slot 95, so one help topic
// serves both the getter and the setter.
CALROZO_KeyWords[160] = "DB_SetCurrentRecordIndex";
CALROZO_Parameter[160] = " dbConnection as string , NewRecordindex as Integer";
CALROZO_Description[160] = " Setzt den neuen RecordIndex, gibt die aktuelle DatensatzNummer zurück";
CALROZO_HelpTopic[160] = 18140;

CALROZO_KeyWords[161] = "GetFieldNRbyFieldName";
CALROZO_Parameter[161] = " Fieldname as string ";
CALROZO_Description[161] = " Gibt die Feld-Nummer anhand des Feldnamens zurück";
CALROZO_HelpTopic[161] = 16207;

CALROZO_KeyWords[162] = "MsgCount";
CALROZO_Parameter[162] = " ";
CALROZO_Description[162] = " Gibt die Anzahl (integer)der vorhandenen Nachrichten (im Nachrichtenbuffer) zurück";
CALROZO_HelpTopic[162] = 16298;

CALROZO_KeyWords[163] = "MsgFetch";
CALROZO_Parameter[163] = " ";
CALROZO_Description[163] = " Gibt die vorhandenen Nachrichten (vom Nachrichtenbuffer) als String zurück und löscht diese";
CALROZO_HelpTopic[163] = 16298;

CALROZO_KeyWords[164] = "LW_Refresh";
CALROZO_Parameter[164] = " FeldNr As Integer";
CALROZO_Description[164] = " refreshes the Linewriter";
CALROZO_HelpTopic[164] = 17550;

CALROZO_KeyWords[165] = "GetFieldNamebyFieldNR";
CALROZO_Parameter[165] = " Fieldnumber as string ";
CALROZO_Description[165] = " Gibt die Feld-Name anhand der Feldnummer zurück";
CALROZO_HelpTopic[165] = 16207;

CALROZO_KeyWords[166] = "SetFieldNamebyFieldNR";
CALROZO_Parameter[166] = " Fieldnumber as string,Fieldname as string";
CALROZO_Description[166] = " Setzt den Feld-Name anhand der Feldnummer ";
CALROZO_HelpTopic[166] = 16208;

CALROZO_KeyWords[167] = "RefreshPicture";
CALROZO_Parameter[167] = " ";
CALROZO_Description[167] = " führt einen Refresh des Bildes aus ";
CALROZO_HelpTopic[167] = 16206;

// The four window commands at slots 168 to 171, and CloseWindowAlarms at slot 235, all use topic
// 16209.
CALROZO_KeyWords[168] = "ShowWindowAlarms";
CALROZO_Parameter[168] = " ";
CALROZO_Description[168] = " zeigt das Meldefenster ";
CALROZO_HelpTopic[168] = 16209;

CALROZO_KeyWords[169] = "ShowWindowUseradministration";
CALROZO_Parameter[169] = " ";
CALROZO_Description[169] = " zeigt das fenster für Administration";
CALROZO_HelpTopic[169] = 16209;

CALROZO_KeyWords[170] = "ShowWindowOnline";
CALROZO_Parameter[170] = " ";
CALROZO_Description[170] = " zeigt das VKKfenster ";
CALROZO_HelpTopic[170] = 16209;

CALROZO_KeyWords[171] = "ShowWindowInfo";
CALROZO_Parameter[171] = " ";
CALROZO_Description[171] = " zeigt das Infofenster ";
CALROZO_HelpTopic[171] = 16209;

CALROZO_KeyWords[172] = "GetSessionCount";
CALROZO_Parameter[172] = " ";
CALROZO_Description[172] = " Gibt die Anzahl der angemeldeten WebRemote-user an (Integer)";
CALROZO_HelpTopic[172] = 20600;

CALROZO_KeyWords[173] = "GetSessionInfo";
CALROZO_Parameter[173] = " ";
CALROZO_Description[173] = " erhält Informationen über angemeldete Webremote-User (String-Array)";
CALROZO_HelpTopic[173] = 20605;

// The modem message commands fill slots 174 to 179. They share topic 16298 with MsgCount, MsgFetch
// and Msg_GetCreditString. MsgCount and Msg_Count differ only by the underscore, and the tables
// keep them as separate entries.
CALROZO_KeyWords[174] = "Msg_Count";
CALROZO_Parameter[174] = " ";
CALROZO_Description[174] = " Gibt die Anzahl der Nachrichten im GSM Modem zurück";
CALROZO_HelpTopic[174] = 16298;

CALROZO_KeyWords[175] = "Msg_Fetch";
CALROZO_Parameter[175] = " Optional DeleteFlag as boolean";
CALROZO_Description[175] = " Gibt die Nachrichten vom GSM Modem zurück ";
CALROZO_HelpTopic[175] = 16298;

CALROZO_KeyWords[176] = "Msg_Delete";
CALROZO_Parameter[176] = " MessageNR as integer (-1 for all)";
CALROZO_Description[176] = " löscht Nachrichten im GSM Modem";
CALROZO_HelpTopic[176] = 16298;

CALROZO_KeyWords[177] = "Msg_GetQuality";
CALROZO_Parameter[177] = " ";
CALROZO_Description[177] = " gibt die SendeQualität des GSM Modems zurück als REAL";
CALROZO_HelpTopic[177] = 16298;

CALROZO_KeyWords[178] = "Msg_GetCredit";
CALROZO_Parameter[178] = " ";
CALROZO_Description[178] = " gibt das Prepaid Guthaben des GSM Modems zurück als REAL";
CALROZO_HelpTopic[178] = 16298;

CALROZO_KeyWords[179] = "Msg_Raw";
// The escaped quotes put literal double-quote characters into the stored hint.
CALROZO_Parameter[179] = " USDCODE as string (z.Bsp. AT+CUSD=1,\"*135#\"";
CALROZO_Description[179] = " gibt das Ergebnis des USDCODEs vom GSM Modems zurück als String";
CALROZO_HelpTopic[179] = 16298;

CALROZO_KeyWords[180] = "TABAutoformat";
CALROZO_Parameter[180] = " Feldnumer, Optional SpaltenNR";
CALROZO_Description[180] = " formatiert die Spalten automatisch";
CALROZO_HelpTopic[180] = 17260;

CALROZO_KeyWords[181] = "TABSetStyle";
CALROZO_Parameter[181] = " Feldnumer, Optional Style as Integer,Optional Farbe1 as Integer,Optional Farbe2 as Integer";
CALROZO_Description[181] = " Setzt einen Style für die Zeilen der Tabelle";
CALROZO_HelpTopic[181] = 17250;

CALROZO_KeyWords[182] = "TABImport_StringArray";
CALROZO_Parameter[182] = " FeldNr , Stringarray(,) ";
CALROZO_Description[182] = " importiert aus einem 2 dimensionalem Stringarray Daten in die tabelle";
CALROZO_HelpTopic[182] = 16325;

CALROZO_KeyWords[183] = "TABInsertCol";
CALROZO_Parameter[183] = " FeldNr , SpalteNr";
CALROZO_Description[183] = " fügt eine Spalte in die tabelle an";
CALROZO_HelpTopic[183] = 0;

CALROZO_KeyWords[184] = "TABRemoveCol";
CALROZO_Parameter[184] = " FeldNr , SpalteNr";
CALROZO_Description[184] = " entfernt eine Spalte aus der Tabelle";
CALROZO_HelpTopic[184] = 0;

CALROZO_KeyWords[185] = "TABRemoveRow";
CALROZO_Parameter[185] = " FeldNr , ZeileNr";
CALROZO_Description[185] = " entfernt eine Zeile aus der Tabelle";
CALROZO_HelpTopic[185] = 0;

CALROZO_KeyWords[186] = "TABAlign";
CALROZO_Parameter[186] = " FeldNr , Optional SpalteNR,Optional ZeileNr,Optional Ausrichtung";
CALROZO_Description[186] = " Setzt die Ausrichtung von Zellen,Spalten oder Zeilen";
CALROZO_HelpTopic[186] = 20610;

CALROZO_KeyWords[187] = "TABFont";
CALROZO_Parameter[187] = " FeldNr , Optional SpalteNR,Optional ZeileNr,Optional Fontname as string,Optional Fontsize,Optional FontAttribut";
CALROZO_Description[187] = " Setzt den Font von Zellen,Spalten oder Zeilen";
CALROZO_HelpTopic[187] = 0;

CALROZO_KeyWords[188] = "TABShowCel";
CALROZO_Parameter[188] = " FeldNr , Optional SpalteNR,Optional ZeileNr,AnAus";
CALROZO_Description[188] = " blendet Zellen,Spalten oder Zeilen an und aus";
CALROZO_HelpTopic[188] = 0;

CALROZO_KeyWords[189] = "GetPictureName";
CALROZO_Parameter[189] = " Optional BildNummer";
CALROZO_Description[189] = " gibt den Bildnamen der Bildnummer oder des aktuellen Bildes zurück";
CALROZO_HelpTopic[189] = 16205;

CALROZO_KeyWords[190] = "GetPVAdr";
CALROZO_Parameter[190] = " Index,Gr,PV,Offset,Anzahl,Optional String1,Optional String2";
CALROZO_Description[190] = " gibt eine über Index nummerierte PV zurück";
CALROZO_HelpTopic[190] = 16300;

// Slot 191 is given an empty name, an empty description and topic 0. Its hint array is not written
// here, so that slot keeps its prior value.
CALROZO_KeyWords[191] = "";
CALROZO_Description[191] = "";
CALROZO_HelpTopic[191] = 0;

CALROZO_KeyWords[192] = "Msg_GetCreditString";
CALROZO_Parameter[192] = " ";
CALROZO_Description[192] = " gibt das Prepaid Guthaben des GSM Modems zurück als String";
CALROZO_HelpTopic[192] = 16298;

CALROZO_KeyWords[193] = "GetPictureNumber";
CALROZO_Parameter[193] = "";
CALROZO_Description[193] = " gibt die aktuelle Bildnummer zurück";
CALROZO_HelpTopic[193] = 16204;

// The channel commands at slots 194 to 203 all use topic 16285. GetVkkInfo at slot 201 gets no
// description.
CALROZO_KeyWords[194] = "GetVkkStat";
CALROZO_Parameter[194] = " VKKNr";
CALROZO_Description[194] = " gibt den Status des Kanals zurück";
CALROZO_HelpTopic[194] = 16285;

CALROZO_KeyWords[195] = "GetVkkGoodJobs";
CALROZO_Parameter[195] = " VKKNr";
CALROZO_Description[195] = " gibt die Anzahl der erfolgreichen Aufträge des Kanals zurück";
CALROZO_HelpTopic[195] = 16285;

CALROZO_KeyWords[196] = "GetVkkBadJobs";
CALROZO_Parameter[196] = " VKKNr";
CALROZO_Description[196] = " gibt die Anzahl der verworfenen Aufträge des Kanals zurück";
CALROZO_HelpTopic[196] = 16285;

CALROZO_KeyWords[197] = "GetVkkWriteJobs";
CALROZO_Parameter[197] = " VKKNr";
CALROZO_Description[197] = " gibt die Anzahl der anstehenden Schreibaufträge des Kanals zurück";
CALROZO_HelpTopic[197] = 16285;

CALROZO_KeyWords[198] = "ClearVkkWriteJobs";
CALROZO_Parameter[198] = " VKKNr";
CALROZO_Description[198] = " löscht alle anstehenden Schreibaufträge des Kanals";
CALROZO_HelpTopic[198] = 16285;

CALROZO_KeyWords[199] = "TabGetRowSelected";
CALROZO_Parameter[199] = " FeldNR";
CALROZO_Description[199] = " gibt die ausgewählte Zeilennummer zurück";
CALROZO_HelpTopic[199] = 17240;

CALROZO_KeyWords[200] = "TabSetRowSelected";
CALROZO_Parameter[200] = " FeldNR,ZeilenNR";
CALROZO_Description[200] = " setzt die zeilenNR  als ausgewählte Zeile";
CALROZO_HelpTopic[200] = 20611;

CALROZO_KeyWords[201] = "GetVkkInfo";
// This hint copies a full Visual Basic signature, including ByVal, ByRef and an array bound. It is
// still stored as plain text.
CALROZO_Parameter[201] = "byval vkkNR As Integer, ByRef vkkName As String, ByRef Name1 As String, ByRef Name2 As String, ByRef Name3 As String, ByRef DllName As String, ByRef extended(20) As Integer)";
CALROZO_HelpTopic[201] = 16285;

CALROZO_KeyWords[202] = "ClearVkkGoodJobs";
CALROZO_Parameter[202] = " VKKNr";
CALROZO_Description[202] = " löscht den Auftragszähler";
CALROZO_HelpTopic[202] = 16285;

CALROZO_KeyWords[203] = "ClearVkkBadJobs";
CALROZO_Parameter[203] = " VKKNr";
CALROZO_Description[203] = " löscht den Auftragszähler der schlechten ";
CALROZO_HelpTopic[203] = 16285;

CALROZO_KeyWords[204] = "GETLDAP_UserAttr";
CALROZO_Parameter[204] = " Domain as string , Benutzer as string, password as string, Attribut as string";
CALROZO_Description[204] = " Überprüft Benutzer und password auf der Domain , und gibt entsprechend dem Attribut(z.Bsp. accountexpires ) einen String zurück";
CALROZO_HelpTopic[204] = 20609;

CALROZO_KeyWords[205] = "LW_ExportFile";
CALROZO_Parameter[205] = " FeldNr As Integer, Filename as string";
CALROZO_Description[205] = " exports the table content";
CALROZO_HelpTopic[205] = 20607;

CALROZO_KeyWords[206] = "LW_KeyPress";
CALROZO_Parameter[206] = " FeldNr As Integer, Keyboardstroke as string";
CALROZO_Description[206] = " sends a keytroke to the linewriter(remote steering)";
CALROZO_HelpTopic[206] = 20608;

CALROZO_KeyWords[207] = "LW_GetLineColor";
CALROZO_Parameter[207] = " FeldNr As Integer, LinienNr as integer";
CALROZO_Description[207] = " gibt die Farbe der Linie als Integer zurück";
CALROZO_HelpTopic[207] = 20616;

CALROZO_KeyWords[208] = "LW_GetBGColor";
CALROZO_Parameter[208] = " FeldNr As Integer";
CALROZO_Description[208] = " gibt die Farbe des Hintergrundes als Integer zurück";
CALROZO_HelpTopic[208] = 20617;

CALROZO_KeyWords[209] = "LW_GetGridColor";
CALROZO_Parameter[209] = " FeldNr As Integer";
CALROZO_Description[209] = " gibt die Farbe des Grids als Integer zurück";
CALROZO_HelpTopic[209] = 20618;

CALROZO_KeyWords[210] = "LW_GetLineSytle";
CALROZO_Parameter[210] = " FeldNr As Integer, LinienNr as integer";
CALROZO_Description[210] = " gibt den Style der Linie als Integer zurück";
CALROZO_HelpTopic[210] = 20619;

CALROZO_KeyWords[211] = "LW_GetLineMode";
CALROZO_Parameter[211] = " FeldNr As Integer, LinienNr as integer";
CALROZO_Description[211] = " gibt den Modus der Linie als Integer zurück";
CALROZO_HelpTopic[211] = 20620;

CALROZO_KeyWords[212] = "LW_GetValueCount";
CALROZO_Parameter[212] = " FeldNr As Integer";
CALROZO_Description[212] = " gibt die Anzahl der Werte als Integer zurück";
CALROZO_HelpTopic[212] = 20621;

CALROZO_KeyWords[213] = "LW_GetLine";
CALROZO_Parameter[213] = " FeldNr As Integer, LinienNr As Integer";
CALROZO_Description[213] = " gibt die Zuordnung eines bestimmten Protokoll- bzw. Prozesswertes oder eines Array-Datenfeldes (VDF), zu einer Ganglinie eines Linieschreiber-Feldes zürück";
CALROZO_HelpTopic[213] = 20622;

CALROZO_KeyWords[214] = "LW_GetLineString";
CALROZO_Parameter[214] = " FeldNr As Integer, LinienNr As Integer";
CALROZO_Description[214] = " gibt die Zuordnung eines bestimmten Protokoll- bzw. Prozesswertes oder eines Array-Datenfeldes (VDF), zu einer Ganglinie eines Linieschreiber-Feldes als String (Klartext) zürück";
CALROZO_HelpTopic[214] = 20623;

CALROZO_KeyWords[215] = "LW_GetLinePV";
CALROZO_Parameter[215] = " FeldNr As Integer, LinienNr As Integer";
CALROZO_Description[215] = " gibt die Zuordnung eines bestimmten Protokoll- bzw. Prozesswertes oder eines Array-Datenfeldes (VDF), zu einer Ganglinie eines Linieschreiber-Feldes als String (Gruppe/PV) zürück";
CALROZO_HelpTopic[215] = 20624;

CALROZO_KeyWords[216] = "LW_GetXAxis";
CALROZO_Parameter[216] = " FeldNr As Integer";
CALROZO_Description[216] = " gibt die Zuordnung der X-Achse(Line)  als Integer zurück";
CALROZO_HelpTopic[216] = 20628;

CALROZO_KeyWords[217] = "LW_GetXAxisString";
CALROZO_Parameter[217] = " FeldNr As Integer";
CALROZO_Description[217] = " gibt die Zuordnung der X-Achse(Line)  als String(Klartext) zurück";
CALROZO_HelpTopic[217] = 20625;

CALROZO_KeyWords[218] = "LW_GetXAxisPV";
CALROZO_Parameter[218] = " FeldNr As Integer";
CALROZO_Description[218] = " gibt die Zuordnung der X-Achse(Line)  als String(Gruppe/PV) zurück";
CALROZO_HelpTopic[218] = 20626;

CALROZO_KeyWords[219] = "LW_GetFactor";
CALROZO_Parameter[219] = " FeldNr As Integer, LinienNr As Integer";
CALROZO_Description[219] = " gibt den Faktor der Linie als Real zurück";
CALROZO_HelpTopic[219] = 20627;

CALROZO_KeyWords[220] = "LW_GetOffset";
CALROZO_Parameter[220] = " FeldNr As Integer, LinienNr As Integer";
CALROZO_Description[220] = " gibt den Offset der Linie als Real zurück";
CALROZO_HelpTopic[220] = 20629;

CALROZO_KeyWords[221] = "LW_GetGridWidth";
CALROZO_Parameter[221] = " FeldNr As Integer";
CALROZO_Description[221] = " gibt die Breite des Grids als Integer zurück";
CALROZO_HelpTopic[221] = 20630;

CALROZO_KeyWords[222] = "LW_GetGridHeight";
CALROZO_Parameter[222] = " FeldNr As Integer";
CALROZO_Description[222] = " gibt die Höhe des Grids als Integer zurück";
CALROZO_HelpTopic[222] = 20631;

CALROZO_KeyWords[223] = "LW_GetLineScale";
CALROZO_Parameter[223] = " FeldNr As Integer, LinienNr As Integer";
CALROZO_Description[223] = " gibt das zugehörige Skalenfeld als Integer zurück";
CALROZO_HelpTopic[223] = 20632;

CALROZO_KeyWords[224] = "LW_GetXAxisScale";
CALROZO_Parameter[224] = " FeldNr As Integer";
CALROZO_Description[224] = " gibt das zur X-Achse gehörige Skalenfeld als Integer zurück";
CALROZO_HelpTopic[224] = 20633;

CALROZO_KeyWords[225] = "LW_GetXAxisStepping";
CALROZO_Parameter[225] = " FeldNr As Integer";
CALROZO_Description[225] = " gibt das zur X-Achse gehörige Schrittweite als Integer zurück";
CALROZO_HelpTopic[225] = 20634;

CALROZO_KeyWords[226] = "LW_GetFilename";
CALROZO_Parameter[226] = " FeldNr As Integer";
CALROZO_Description[226] = " gibt den gerade verwendeten Dateinamen als String zurück";
CALROZO_HelpTopic[226] = 20635;

CALROZO_KeyWords[227] = "LW_GetLineValueAtCursorInt";
CALROZO_Parameter[227] = " FeldNr As Integer, LinienNr As Integer";
CALROZO_Description[227] = " gibt den zugehörige Wert eine Linie an der Mausposition als Integer zurück";
CALROZO_HelpTopic[227] = 20636;

CALROZO_KeyWords[228] = "LW_GetLineValueAtCursorReal";
CALROZO_Parameter[228] = " FeldNr As Integer, LinienNr As Integer";
CALROZO_Description[228] = " gibt den zugehörige Wert eine Linie an der Mausposition als real zurück";
CALROZO_HelpTopic[228] = 20637;

// The description says this swaps the red and blue parts of a colour. The swap itself is not done
// here; the tables only describe the command.
CALROZO_KeyWords[229] = "ChangeRGBColor";
CALROZO_Parameter[229] = " Farbe As Integer";
CALROZO_Description[229] = " tauscht den Rot und Blau Anteil der Farbe und gibt ihn als Integer zurück";
CALROZO_HelpTopic[229] = 20638;

// The three SNMP entries fill slots 230 to 232. Their topics are 20709, 20707 and 20708, so they
// run in a different order from the slots.
CALROZO_KeyWords[230] = "SNMP_SendTrap";
CALROZO_Parameter[230] = " DestinationIP As String,  OID As String, Content As String, Optional DestinationPort As String,Optional Community as string,Optional ID As String,Optional  SubID As String,";
CALROZO_Description[230] = " sendet eine SNMP Trap an Destination IP  und gibt das Ergebnis als String zurück";
CALROZO_HelpTopic[230] = 20709;

CALROZO_KeyWords[231] = "SNMP_Get_Trap_Count";
CALROZO_Parameter[231] = " ";
CALROZO_Description[231] = " gibt die anzahl der empfangenen TRAPS im Buffer zurück";
CALROZO_HelpTopic[231] = 20707;

CALROZO_KeyWords[232] = "SNMP_Get_Trap_Messages";
CALROZO_Parameter[232] = " Optional ByVal index As Integer = -1, Optional ByVal Mode As Integer = 0";
CALROZO_Description[232] = " gibt empfangene TRAPS als Stringarray zurück";
CALROZO_HelpTopic[232] = 20708;

CALROZO_KeyWords[233] = "TabPrint";
CALROZO_Parameter[233] = " FeldNummer as Integer,Optional Drucker  As String, Optional Querformt as Integer, Optional Header As String, Optional Mode as integer,Optional UseDialog as Integer";
CALROZO_Description[233] = " druckt den Inhalt einer Tabelle zu einem Drucker";
CALROZO_HelpTopic[233] = 20642;

CALROZO_KeyWords[234] = "TabSort";
CALROZO_Parameter[234] = " FeldNummer as Integer,Spalte As Integer, Modus as integer";
CALROZO_Description[234] = " Sortiert den Inhalt einer Tabelle nach einer Spalte , Modus = 0 Alphabetisch Auf, = 1 Alphabetisch Ab, = 2 Numerisch Auf, = 3 Alphabetisch Ab, = 4 Datum Auf, = 5 Datum Ab";
CALROZO_HelpTopic[234] = 20643;

CALROZO_KeyWords[235] = "CloseWindowAlarms";
CALROZO_Parameter[235] = " ";
CALROZO_Description[235] = " schliesst das Meldefenster ";
CALROZO_HelpTopic[235] = 16209;

CALROZO_KeyWords[236] = "GetColorAtMousePosition";
CALROZO_Parameter[236] = " ";
CALROZO_Description[236] = " get the color as integer at the actual mouse position ";
CALROZO_HelpTopic[236] = 20653;

CALROZO_KeyWords[237] = "GetSystemEvents";
CALROZO_Parameter[237] = " ";
CALROZO_Description[237] = " get the systemevents as integer ";
CALROZO_HelpTopic[237] = 20654;

CALROZO_KeyWords[238] = "SetSystemEvents";
CALROZO_Parameter[238] = " newValue as integer";
CALROZO_Description[238] = " Set the newValue as systemevents ";
CALROZO_HelpTopic[238] = 20655;

CALROZO_KeyWords[239] = "GetSystemTimer";
CALROZO_Parameter[239] = "";
CALROZO_Description[239] = " Get the SystemTimer";
CALROZO_HelpTopic[239] = 20656;

CALROZO_KeyWords[240] = "SetSystemTimer";
CALROZO_Parameter[240] = " newValue as integer";
CALROZO_Description[240] = " Set the newValue to the SystemTimer";
CALROZO_HelpTopic[240] = 20657;

// The name is built from two literals, and the second holds a tab character. The stored keyword is
// therefore ten characters long, one more than the visible name. The same holds for WriteIText at
// slot 242.
CALROZO_KeyWords[241] = "ReadIText" + "	";
CALROZO_Parameter[241] = "(TextNr)";
CALROZO_Description[241] = " reads the Info Text with number TextNR";
CALROZO_HelpTopic[241] = 20639;

CALROZO_KeyWords[242] = "WriteIText" + "	";
CALROZO_Parameter[242] = "(TextNr as integer, NewInfoText as string)";
CALROZO_Description[242] = " writes the Info Text with number TextNR";
CALROZO_HelpTopic[242] = 20640;

CALROZO_KeyWords[243] = "GetServerStatus";
CALROZO_Parameter[243] = "(ServerNr as integer) as Integer";
CALROZO_Description[243] = " gets the status of the Server (feature) 0=Disabled ";
CALROZO_HelpTopic[243] = 20659;

CALROZO_KeyWords[244] = "ServerStart";
CALROZO_Parameter[244] = "(ServerNr as integer)";
CALROZO_Description[244] = " starts or restarts a Server ";
CALROZO_HelpTopic[244] = 20660;

CALROZO_KeyWords[245] = "ServerStop";
CALROZO_Parameter[245] = "(ServerNr as integer)";
CALROZO_Description[245] = " stops a Server ";
CALROZO_HelpTopic[245] = 20661;
// Slots 246 to 249 get empty names and descriptions and topic 0. Their hint arrays are not
// written.
CALROZO_KeyWords[246] = "";
CALROZO_Description[246] = "";
CALROZO_HelpTopic[246] = 0;
CALROZO_KeyWords[247] = "";
CALROZO_Description[247] = "";
CALROZO_HelpTopic[247] = 0;
CALROZO_KeyWords[248] = "";
CALROZO_Description[248] = "";
CALROZO_HelpTopic[248] = 0;
CALROZO_KeyWords[249] = "";
CALROZO_Description[249] = "";
CALROZO_HelpTopic[249] = 0;
// The absolute-mouse and picture-geometry commands fill slots 250 to 255. Their topics run
// downward from 20698 to 20694, in the opposite order to the slots.
CALROZO_KeyWords[250] = "GetMousePosAbsolute";
CALROZO_Parameter[250] = "(ByRef XPos As Integer, ByRef YPos As Integer, ByRef MousebuttonLeft As Integer, ByRef MousebuttonMiddle As Integer, ByRef MousebuttonRight As Integer)";
CALROZO_Description[250] = " Gets the absolute Mouseposition and Buttons ";
CALROZO_HelpTopic[250] = 20698;

CALROZO_KeyWords[251] = "SetMousePosAbsolute";
CALROZO_Parameter[251] = "(XPos As Integer, YPos As Integer)";
CALROZO_Description[251] = " Sets the absolute Mouseposition ";
CALROZO_HelpTopic[251] = 20697;

CALROZO_KeyWords[252] = "SetMouseEvent";
CALROZO_Parameter[252] = "(dwFlags As Integer,  dx As Integer,  dy As Integer,  cButtons As Integer,  dwExtraInfo As Integer)";
CALROZO_Description[252] = " Sets MouseEvents ";
CALROZO_HelpTopic[252] = 20699;

CALROZO_KeyWords[253] = "GetPicturePos";
CALROZO_Parameter[253] = "(XPos As Integer, YPos As Integer)";
CALROZO_Description[253] = " get the left top Corner position of the picture ";
CALROZO_HelpTopic[253] = 20696;

CALROZO_KeyWords[254] = "GetPictureDimension";
CALROZO_Parameter[254] = "(Width As Integer, Height As Integer)";
CALROZO_Description[254] = " get the width and height of the picture ";
CALROZO_HelpTopic[254] = 20695;

CALROZO_KeyWords[255] = "GetPictureMode";
CALROZO_Parameter[255] = "() as integer";
// The bit numbers in this description are text only. This method does not test or set any bits.
CALROZO_Description[255] = " get the mode of picture (Bit 1 = WINDOW-Mode , Bit 2= PictureInPicture , Bit 3=NoStatusBar , Bit 4 = small StatusBar )";
CALROZO_HelpTopic[255] = 20694;
CALROZO_KeyWords[256] = "GetAlarmStatus";
CALROZO_Parameter[256] = "() as integer";
CALROZO_Description[256] = " get the status of the alarms (value= 1, new alarms arrived , value=2 alarms , but all acknowledged  )";
CALROZO_HelpTopic[256] = 20693;
CALROZO_KeyWords[257] = "GetUserLoginTime";
CALROZO_Parameter[257] = "() as integer";
CALROZO_Description[257] = " get the time the user will be logged in";
CALROZO_HelpTopic[257] = 20692;
CALROZO_KeyWords[258] = "Prot_GetLastSQLErrorNr";
CALROZO_Parameter[258] = "(Slot as integer) as integer";
CALROZO_Description[258] = " get the last sql error number";
CALROZO_HelpTopic[258] = 20700;
CALROZO_KeyWords[259] = "Prot_GetLastSQLErrorString";
CALROZO_Parameter[259] = "(Slot as integer) as String";
CALROZO_Description[259] = " get the last sql error as string";
CALROZO_HelpTopic[259] = 20701;

// The three HTML-writing commands at slots 260 to 262 use Visual Basic optional-argument syntax
// with default values inside the hint. Each has topic 0.
CALROZO_KeyWords[260] = "WriteHTMLTableFromCSV";
CALROZO_Parameter[260] = "(ByVal Filename As String, ByVal CSVFile As String, Optional ByVal Header As String = \", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) as Boolean";
CALROZO_Description[260] = " Writes a html file out of a csv file";
CALROZO_HelpTopic[260] = 0;

CALROZO_KeyWords[261] = "WriteHTMLTableFromString";
CALROZO_Parameter[261] = "(ByVal Filename As String, ByVal sF As String, Optional ByVal Header As String = \", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) as Boolean";
CALROZO_Description[261] = " Writes a html file out of a string(which is dived by CRLF and  semikolons";
CALROZO_HelpTopic[261] = 0;

CALROZO_KeyWords[262] = "WriteHTMLTableFromStringArray";
CALROZO_Parameter[262] = "(ByVal Filename As String, ByVal sFArray As String(), Optional ByVal Header As String = \", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) as Boolean";
CALROZO_Description[262] = " Writes a html file out of a string Array";
CALROZO_HelpTopic[262] = 0;

CALROZO_KeyWords[263] = "GetStringWithoutUmlauts";
CALROZO_Parameter[263] = "(ByVal sInstring As String) as string";
CALROZO_Description[263] = " remove UMLAUTS from a string";
CALROZO_HelpTopic[263] = 20710;

// PulseTimer uses the same hint text as StartTimer at slot 52. The two are told apart only by
// name, description and topic.
CALROZO_KeyWords[264] = "PulseTimer";
CALROZO_Parameter[264] = " TimerNr , Zeit (in msecs), GR , PV , Bit";
CALROZO_Description[264] = "Startet einen Impuls mit der Zeit (in Millisekunden) und setzt nach dessen Ablauf das Bit in GR,PV,BIT zurück";
CALROZO_HelpTopic[264] = 20714;

CALROZO_KeyWords[265] = "GetServerJobCounter";
CALROZO_Parameter[265] = " ServerNr ";
CALROZO_Description[265] = "Gibt die Anzahl der Jobs für den entsprechenden Server zurück.";
CALROZO_HelpTopic[265] = 20716;

CALROZO_KeyWords[266] = "GetServerConnections";
CALROZO_Parameter[266] = " ServerNr ";
CALROZO_Description[266] = "Gibt die aktuelle Anzahl der verbunenen Clients für den Server zurück";
CALROZO_HelpTopic[266] = 20717;

CALROZO_KeyWords[267] = "DB_GetTable";
CALROZO_Parameter[267] = " dbConnection ";
CALROZO_Description[267] = "Gibt die aktuelle Tabelle der DBConnection zurück";
CALROZO_HelpTopic[267] = 0;

CALROZO_KeyWords[268] = "DB_GetDatabase";
CALROZO_Parameter[268] = " dbConnection ";
CALROZO_Description[268] = "Gibt die aktuelle Datenbank der DBConnection zurück";
CALROZO_HelpTopic[268] = 0;

CALROZO_KeyWords[269] = "DB_GetSelectString";
CALROZO_Parameter[269] = " dbConnection ";
CALROZO_Description[269] = "Gibt die aktuelle SelectString der DBConnection zurück";
CALROZO_HelpTopic[269] = 0;

CALROZO_KeyWords[270] = "DB_GetDBConnections";
CALROZO_Parameter[270] = " ";
CALROZO_Description[270] = "Gibt die DBConnection zurück (String Array)";
CALROZO_HelpTopic[270] = 0;

// DB_GetFieldTypes at slot 271 is the last entry in the unbroken run. The next entry is written at
// 273, so slot 272 is not written in any of the four arrays.
CALROZO_KeyWords[271] = "DB_GetFieldTypes";
CALROZO_Parameter[271] = " dbConnection ";
CALROZO_Description[271] = "Gibt die FieldTypes einer DBConnection zurück (String Array)";
CALROZO_HelpTopic[271] = 0;

// This is the highest CALROZO subscript written, so all four CALROZO tables must accept slot 273.
CALROZO_KeyWords[273] = "FB_UpdateParameter";
CALROZO_Parameter[273] = " Optional ByVal FBNr As Integer = -1 ";
CALROZO_Description[273] = "lädt die Parameter eines/aller FB neu ";
CALROZO_HelpTopic[273] = 0;

	// The VDF table uses the same parallel layout as CALROZO, with subscripts 0 to 86. Before slot 50
	// no entry sets a Description.
	VDF_KeyWords[0] = "ReadInt";
	// The VDF table starts at slot 0 with a real command, not with the group name, and its hint,
	// topic and name arrays follow the same subscript rule as CALROZO.
	VDF_Parameter[0] = "(GR,PV)";
	VDF_HelpTopic[0] = 16104;
	VDF_KeyWords[1] = "ReadReal";
	VDF_Parameter[1] = "(GR,PV)";
	VDF_HelpTopic[1] = 16118;
	VDF_KeyWords[2] = "ReadBitB";
	VDF_Parameter[2] = "(GR,PV,BitOffset,BitAnzahl)";
	VDF_HelpTopic[2] = 16114;
	VDF_KeyWords[3] = "ReadAscii";
	VDF_Parameter[3] = "(GR,PV,Laenge)";
	VDF_HelpTopic[3] = 16122;
	VDF_KeyWords[4] = "WriteInt";
	VDF_Parameter[4] = " GR,PV,Wert, Optional Writeflag";
	VDF_HelpTopic[4] = 16106;
	VDF_KeyWords[5] = "WriteDInt";
	VDF_Parameter[5] = "GR,PV,Wert, Optional Writeflag";
	VDF_HelpTopic[5] = 16112;
	VDF_KeyWords[6] = "ReadDInt";
	VDF_Parameter[6] = "(GR,PV)";
	VDF_HelpTopic[6] = 16110;
	VDF_KeyWords[7] = "WriteReal";
	VDF_Parameter[7] = " GR,PV,Wert, Optional Writeflag";
	VDF_HelpTopic[7] = 16120;
	VDF_KeyWords[8] = "WriteBitB";
	VDF_Parameter[8] = " GR,PV,BitOffset,BitAnzahl,Wert, Optional Writeflag";
	VDF_HelpTopic[8] = 16116;
	VDF_KeyWords[9] = "WriteAscii";
	// The escaped quotes put double-quote characters around Wert inside the stored hint text.
	VDF_Parameter[9] = " GR,PV,\"Wert\", Optional Writeflag, Optional Writelength";
	VDF_HelpTopic[9] = 16124;
	VDF_KeyWords[10] = "ReadIntB";
	VDF_Parameter[10] = "(GR,PV)";
	VDF_HelpTopic[10] = 16107;
	VDF_KeyWords[11] = "WriteIntB";
	VDF_Parameter[11] = " GR,PV, Optional Writeflag";
	VDF_HelpTopic[11] = 16108;
	VDF_KeyWords[12] = "WriteGlobname";
	VDF_Parameter[12] = " GR,PV,\"GlobName\"";
	VDF_HelpTopic[12] = 16820;
	VDF_KeyWords[13] = "ReadGlobname";
	VDF_Parameter[13] = "(GR,PV)";
	VDF_HelpTopic[13] = 16810;
	VDF_KeyWords[14] = "WriteStatNR";
	VDF_Parameter[14] = " GR,PV";
	VDF_HelpTopic[14] = 16840;
	VDF_KeyWords[15] = "WriteDatber";
	VDF_Parameter[15] = " GR,PV";
	VDF_HelpTopic[15] = 16850;
	VDF_KeyWords[16] = "WriteWOoffs";
	VDF_Parameter[16] = " GR,PV";
	VDF_HelpTopic[16] = 16860;
	VDF_KeyWords[17] = "WriteWOanz";
	VDF_Parameter[17] = " GR,PV";
	VDF_HelpTopic[17] = 16862;
	VDF_KeyWords[18] = "WriteModus";
	VDF_Parameter[18] = " GR,PV,Modus";
	VDF_HelpTopic[18] = 16870;
	VDF_KeyWords[19] = "WriteInterv";
	VDF_Parameter[19] = " GR,PV,Intervall";
	VDF_HelpTopic[19] = 16880;
	VDF_KeyWords[20] = "PvCopy";
	VDF_Parameter[20] = " VonGR,VonPV,ZielGR,ZielPV,Laenge";
	VDF_HelpTopic[20] = 16134;
	VDF_KeyWords[21] = "Loadbuf";
	VDF_Parameter[21] = "(Pfadname,Status)";
	VDF_HelpTopic[21] = 16850;
	VDF_KeyWords[22] = "Savebuf";
	VDF_Parameter[22] = " Pfadname,Status";
	VDF_HelpTopic[22] = 16730;
	VDF_KeyWords[23] = "LoadExBuf";
	VDF_Parameter[23] = "(PufferNR,Pfadname,Status)";
	VDF_HelpTopic[23] = 16740;
	VDF_KeyWords[24] = "SaveExBuf";
	VDF_Parameter[24] = " PufferNR,Pfadname,Status";
	VDF_HelpTopic[24] = 16720;
	// Like slot 0 of the CALROZO table, this slot holds only a name, with no hint or topic.
	VDF_KeyWords[25] = "VDF";
	// SaveVdf comes straight after the bare group-name slot 25, so the numbered command entries
	// pick up again at slot 26.
	VDF_KeyWords[26] = "SaveVdf";
	VDF_Parameter[26] = "(GR,PV)";
	VDF_HelpTopic[26] = 16102;
	VDF_KeyWords[27] = "ReadSiT";
	VDF_Parameter[27] = "(GR,PV)";
	VDF_HelpTopic[15] = 16850;

	VDF_KeyWords[28] = "WriteSiT";
	VDF_Parameter[28] = " GR,PV,Wert";
	VDF_HelpTopic[28] = 16130;
	VDF_KeyWords[29] = "WriteBin";
	VDF_Parameter[29] = "GR,PV,Wert";
	VDF_HelpTopic[29] = 16128;
	VDF_KeyWords[30] = "ReadBin";
	VDF_Parameter[30] = "(GR,PV)";
	VDF_HelpTopic[30] = 16126;
	VDF_KeyWords[31] = "LoadDosRez";
	VDF_Parameter[31] = " vaDosRezPfad,vaDosRezName, vaZielVDFGruppe, varstatus";
	VDF_HelpTopic[31] = 16136;
	VDF_KeyWords[32] = "WriteWord";
	VDF_Parameter[32] = "GR,PV,Wert, Optional Writeflag";
	VDF_HelpTopic[32] = 20681;
	VDF_KeyWords[33] = "ReadWord";
	VDF_Parameter[33] = "(GR,PV)";
	VDF_HelpTopic[33] = 20680;
	VDF_KeyWords[34] = "WriteQuad";
	VDF_Parameter[34] = "GR,PV,Wert, Optional Writeflag";
	VDF_HelpTopic[34] = 20679;
	VDF_KeyWords[35] = "ReadQuad";
	VDF_Parameter[35] = "(GR,PV)";
	VDF_HelpTopic[35] = 20678;

	VDF_KeyWords[36] = "ReadDouble";
	VDF_Parameter[36] = "(GR,PV)";
	VDF_HelpTopic[36] = 20676;
	VDF_KeyWords[37] = "WriteDouble";
	VDF_Parameter[37] = "GR,PV,Wert,";
	VDF_HelpTopic[37] = 20677;
	// Swap16 and Swap32 share topic 16190 with the conversion helpers at slots 50 to 57. That one
	// topic number covers ten VDF entries.
	VDF_KeyWords[38] = "Swap16";
	VDF_Parameter[38] = "(Value)";
	VDF_HelpTopic[38] = 16190;
	VDF_KeyWords[39] = "Swap32";
	VDF_Parameter[39] = "(Value)";
	VDF_HelpTopic[39] = 16190;
	// The array commands fill slots 40 to 49, with topics from 16140 to 16156. Their slot order
	// does not follow the topic order.
	VDF_KeyWords[40] = "ReadArray";
	VDF_Parameter[40] = "(GR,PV , Optional Offset , Optional Anzahl)";
	VDF_HelpTopic[40] = 16140;
	VDF_KeyWords[41] = "ReadArrayItem";
	VDF_Parameter[41] = "(GR,PV , Offset )";
	VDF_HelpTopic[41] = 16143;
	VDF_KeyWords[42] = "WriteArray";
	VDF_Parameter[42] = "(GR,PV , Values(), Optional Offset )";
	VDF_HelpTopic[42] = 16142;
	VDF_KeyWords[43] = "WriteArrayItem";
	VDF_Parameter[43] = "(GR,PV , Offset,Value )";
	VDF_HelpTopic[43] = 16144;
	VDF_KeyWords[44] = "FifoArray";
	VDF_Parameter[44] = " GR,PV ,Value ";
	VDF_HelpTopic[44] = 16146;
	VDF_KeyWords[45] = "AverageArray";
	VDF_Parameter[45] = "(GR,PV )";
	VDF_HelpTopic[45] = 16148;
	VDF_KeyWords[46] = "Array_Load";
	VDF_Parameter[46] = "(GR,PV,Filename )";
	VDF_HelpTopic[46] = 16156;
	VDF_KeyWords[47] = "Array_Save";
	VDF_Parameter[47] = "(GR,PV,Filename )";
	VDF_HelpTopic[47] = 16154;
	VDF_KeyWords[48] = "Array_Copy";
	VDF_Parameter[48] = "(GR_Source,PV_Soure,GR_Destination,PV_Destination , Optional Offset_source , Optional Offset_Destination , Optional Length)";
	VDF_HelpTopic[48] = 16150;
	VDF_KeyWords[49] = "Array_Length";
	VDF_Parameter[49] = "(GR,PV)";
	VDF_HelpTopic[49] = 16152;
	VDF_KeyWords[50] = "Int2Dint";
	VDF_Parameter[50] = "(Int1,Int2)";
	VDF_HelpTopic[50] = 16190;
	VDF_Description[50] = "build a new DINT from 2 Integer(Function)";
	VDF_KeyWords[51] = "Int2Real";
	VDF_Parameter[51] = "(Int1,Int2)";
	VDF_HelpTopic[51] = 16190;
	VDF_Description[51] = "build a new DINT from 2 Integer(Function)";
	VDF_KeyWords[52] = "Dint2Int";
	VDF_Parameter[52] = "(Dint,Int1,Int2)";
	VDF_HelpTopic[52] = 16190;
	VDF_Description[52] = "Get 2 Integers from a DINT (SUB)";
	VDF_KeyWords[53] = "Real2Int";
	VDF_Parameter[53] = "(Real,Int1,Int2)";
	VDF_HelpTopic[53] = 16190;
	VDF_Description[53] = "Get 2 Integers from a Real (SUB)";
	VDF_KeyWords[54] = "GetDINTLow";
	VDF_Parameter[54] = "(DINT)";
	VDF_HelpTopic[54] = 16190;
	VDF_Description[54] = "Get the Low Integer from a Dint(Function)";
	VDF_KeyWords[55] = "GetDINTHigh";
	VDF_Parameter[55] = "(DINT)";
	VDF_HelpTopic[55] = 16190;
	VDF_Description[55] = "Get the High Integer from a Dint(Function)";
	VDF_KeyWords[56] = "GetRealLow";
	VDF_Parameter[56] = "(Real)";
	VDF_HelpTopic[56] = 16190;
	VDF_Description[56] = "Get the Low Integer from a Real(Function)";
	VDF_KeyWords[57] = "GetRealHigh";
	VDF_Parameter[57] = "(Real)";
	VDF_HelpTopic[57] = 16190;

	VDF_Description[57] = "Get the High Integer from a Real(Function)";
	// Slots 58 to 63 are not written in ascending order: slot 63 is filled before 60, 61 and 62.
	// Because every statement uses a fixed subscript, the order of writing has no effect. The
	// reads share topic 16143 and the writes share 16144.
	VDF_KeyWords[58] = "ReadArrayItemDint";
	VDF_Parameter[58] = "(GR,PV , Offset )";
	VDF_HelpTopic[58] = 16143;
	VDF_Description[58] = "Read a DINT from 2 Integers from the array";
	VDF_KeyWords[59] = "ReadArrayItemReal";
	VDF_Parameter[59] = "(GR,PV , Offset )";
	VDF_HelpTopic[59] = 16143;
	VDF_Description[59] = "Read a Real from 2 Integers from the array";
	VDF_KeyWords[63] = "ReadArrayItemAscii";
	VDF_Parameter[63] = "(GR,PV , Offset,Length )";
	VDF_HelpTopic[63] = 16143;
	VDF_Description[63] = "Read a String from the array";
	VDF_KeyWords[60] = "WriteArrayItemDint";
	VDF_Parameter[60] = "(GR,PV , Offset,Value )";
	VDF_HelpTopic[60] = 16144;
	VDF_Description[60] = "Write a DINT into the array";
	VDF_KeyWords[61] = "WriteArrayItemReal";
	VDF_Parameter[61] = "(GR,PV , Offset,Value as single)";
	VDF_HelpTopic[61] = 16144;
	VDF_Description[61] = "Write a Real into the array";
	VDF_KeyWords[62] = "WriteArrayItemAscii";
	VDF_Parameter[62] = "(GR,PV , Offset,Value as String,Optional Length)";
	VDF_HelpTopic[62] = 16144;
	VDF_Description[62] = "Write a string into the array";
	// Slots 64 to 73 hold writers and readers for the stored settings of a value. The six readers
	// at slots 66 to 71 take topics 16813 to 16818 in step with their slots, while ReadVkkNR and
	// ReadVarTyp sit at 72 and 73 with the lower topics 16812 and 16811.
	VDF_KeyWords[64] = "WriteVarTyp";
	VDF_Parameter[64] = " GR,PV, Value";
	VDF_HelpTopic[64] = 16830;
	VDF_Description[64] = "writes the type of Var";
	VDF_KeyWords[65] = "WriteVkkNR";
	VDF_Parameter[65] = " GR,PV, VKKNR";
	VDF_HelpTopic[65] = 16835;
	VDF_Description[65] = "writes the vkk nr";
	VDF_KeyWords[66] = "ReadStatNr";
	VDF_Parameter[66] = "(GR,PV)";
	VDF_HelpTopic[66] = 16813;
	VDF_Description[66] = "Read the Station NR from VDF(GR,PV)";
	VDF_KeyWords[67] = "ReadDatBer";
	VDF_Parameter[67] = "(GR,PV)";
	VDF_HelpTopic[67] = 16814;
	VDF_Description[67] = "Read the DatenBereich from VDF(GR,PV)";
	VDF_KeyWords[68] = "ReadWoOffs";
	VDF_Parameter[68] = "(GR,PV)";
	VDF_HelpTopic[68] = 16815;
	VDF_Description[68] = "Read the offset from VDF(GR,PV)";
	VDF_KeyWords[69] = "ReadWoAnz";
	VDF_Parameter[69] = "(GR,PV)";
	VDF_HelpTopic[69] = 16816;
	VDF_Description[69] = "Read the wordcount from VDF(GR,PV)";
	VDF_KeyWords[70] = "ReadModus";
	VDF_Parameter[70] = "(GR,PV)";
	VDF_HelpTopic[70] = 16817;
	VDF_Description[70] = "Read the reading-mode from VDF(GR,PV)";
	VDF_KeyWords[71] = "ReadInterv";
	VDF_Parameter[71] = "(GR,PV)";
	VDF_HelpTopic[71] = 16818;
	VDF_Description[71] = "Read the reading-intervall from VDF(GR,PV)";
	VDF_KeyWords[72] = "ReadVkkNR";
	VDF_Parameter[72] = "(GR,PV)";
	VDF_HelpTopic[72] = 16812;
	VDF_Description[72] = "Read the vkknr from VDF(GR,PV)";
	VDF_KeyWords[73] = "ReadVarTyp";
	VDF_Parameter[73] = "(GR,PV)";
	VDF_HelpTopic[73] = 16811;
	VDF_Description[73] = "Read the vartype from VDF(GR,PV)";

	// Refresh is the first entry after the run of descriptions that began at slot 50. It is
	// written with the same four arrays as its neighbours.
	VDF_KeyWords[74] = "Refresh";
	VDF_Parameter[74] = "(GR,PV)";
	VDF_HelpTopic[74] = 20641;
	VDF_Description[74] = "Refresh the VDF remote block at VDF(GR,PV)";
	// The Quad and Double item accessors at slots 75 to 78 reuse the topics of the other
	// array-item readers and writers, 16143 and 16144.
	VDF_KeyWords[75] = "ReadArrayItemQuad";
	VDF_Parameter[75] = "(GR,PV , Offset)";
	VDF_HelpTopic[75] = 16143;
	VDF_Description[75] = "Read a Quad (Int 64)  from the array";
	VDF_KeyWords[76] = "WriteArrayItemQuad";
	VDF_Parameter[76] = "(GR,PV , Offset,Value )";
	VDF_HelpTopic[76] = 16144;
	VDF_Description[76] = "Write a Quad into the array";
	VDF_KeyWords[77] = "ReadArrayItemDouble";
	VDF_Parameter[77] = "(GR,PV , Offset)";
	VDF_HelpTopic[77] = 16143;
	VDF_Description[77] = "Read a Double from the array";
	VDF_KeyWords[78] = "WriteArrayItemDouble";
	VDF_Parameter[78] = "(GR,PV , Offset,Value )";
	VDF_HelpTopic[78] = 16144;
	VDF_Description[78] = "Write a Double into the array";

	// The timestamp commands fill slots 79 to 83. Each has its own topic, from 20702 to 20706.
	VDF_KeyWords[79] = "ReadAsciiRaw";
	VDF_Parameter[79] = "(GR,PV,Laenge)";
	VDF_Description[79] = "reads a string with all characters";
	VDF_HelpTopic[79] = 20702;

	VDF_KeyWords[80] = "GetLastChangeDate";
	VDF_Parameter[80] = "(GR,PV)";
	VDF_Description[80] = "reads last updatetime in a INT64";
	VDF_HelpTopic[80] = 20703;

	VDF_KeyWords[81] = "GetLastChangeDateString";
	VDF_Parameter[81] = "(GR,PV)";
	VDF_Description[81] = "reads last updatetime in a String";
	VDF_HelpTopic[81] = 20704;

	VDF_KeyWords[82] = "SetLastChangeDate";
	VDF_Parameter[82] = "(GR,PV)";
	VDF_Description[82] = "writes last updatetime with a INT64";
	VDF_HelpTopic[82] = 20705;

	VDF_KeyWords[83] = "SetLastChangeDateString";
	VDF_Parameter[83] = "(GR,PV)";
	VDF_Description[83] = "writes last updatetime with a String";
	VDF_HelpTopic[83] = 20706;

	// The last three VDF entries, slots 84 to 86, all use topic 0. Slot 86 is the highest VDF slot
	// written.
	VDF_KeyWords[84] = "ReadBitName";
	VDF_Parameter[84] = "(GR,PV,BitOffset)";
	VDF_Description[84] = "reads the BitName";
	VDF_HelpTopic[84] = 0;

	VDF_KeyWords[85] = "WriteBitName";
	VDF_Parameter[85] = "(GR,PV,BitOffset,Value)";
	VDF_Description[85] = "writes the BitName";
	VDF_HelpTopic[85] = 0;

	VDF_KeyWords[86] = "ReLoad";
	VDF_Parameter[86] = "(optional GR,optional PV)";
	VDF_Description[86] = "reloads the VDF from the Project";
	VDF_HelpTopic[86] = 0;

	// Unlike the CALROZO and VDF tables, this one is filled through a running counter: each name goes
	// to the current slot and the counter then moves on by one. Inserting a line in the middle
	// shifts every later name by one slot, so nothing may rely on a fixed position in this table.
	// Slot 0 holds an empty string, so Atn lands in slot 1. The counter is a local and is gone
	// once the method returns.
	int nInstanceVB_FC_KeyWords = 0;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Atn";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Cos";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Sin";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Tan";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Exp";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Fix";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Int";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Log";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Rnd";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Log";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Round";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Sgn";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Sqr";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Lcase";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Ucase";
	nInstanceVB_FC_KeyWords++;
	// Worked count: the empty slot 0 and fifteen names come before this line, so InStr lands in
	// slot 16 and InStrRev in slot 17.
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "InStr";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "InStrRev";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Left";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Right";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Mid";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Len";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Ltrim";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Rtrim";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Trim";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Space";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Split";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Strcomp";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "String";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "StrReverse";
	nInstanceVB_FC_KeyWords++;
	// Counting on from InStr, Asc lands in slot 30 and the conversion functions Cbool to Cstr fill
	// slots 31 to 39.
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Asc";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Cbool";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Cbyte";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Cdate";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Cdbl";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Csng";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Chr";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Cint";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Clng";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Cstr";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Hex";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Oct";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Weekday";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Second";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Minute";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Hour";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Day";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Month";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "MonthName";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Year";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Chr";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Weekday";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "WeekdayName";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "TimeValue";
	nInstanceVB_FC_KeyWords++;
	// These two extra increments move the counter from 54 to 56 without a write. Slots 54 and 55
	// keep their prior contents, and TimeSerial lands in slot 56.
	nInstanceVB_FC_KeyWords++;
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "TimeSerial";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Date";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "IsDate";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "IsNumeric";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "IsNull";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "IsEmpty";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "IsArray";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "CreateObject";
	nInstanceVB_FC_KeyWords++;
	// Names such as GetFolder, CopyFile and DeleteFile also appear in the CALROZO table. Each
	// table is filled on its own, so the same word can sit in both, at unrelated slots.
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "GetFile";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "GetFolder";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "BuildPath";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "CopyFile";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "MoveFile";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "CopyFolder";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "MoveFolder";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "CreateFolder";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "CreateTextFile";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "DeleteFile";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "DeleteFolder";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "DriveExists";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "FileExists";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "FolderExists";
	nInstanceVB_FC_KeyWords++;
	// Here the counter moves from 78 to 79 without a write. Slot 78 is left unwritten, and
	// OpenTextFile lands in slot 79.
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "OpenTextFile";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "FormatNumber";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "FormatPercent";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "FormatDateTime";
	nInstanceVB_FC_KeyWords++;
	// Timer lands in slot 83 here and is also the last entry of the statement table. The same name
	// in two tables does not link their slots.
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Timer";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "WriteLine";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "WriteBlankLines";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "ReadLine";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Skip";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "SkipLine";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Close";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Column";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "AtEndOfLine";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "AtEndOfStream";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "DateCreated";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "DateLastAccessed";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "DateLastModiefied";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Delete";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Move";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Name";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Copy";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Size";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Type";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "Path";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "ParentFolder";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "ShortName";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "ShortPath";
	nInstanceVB_FC_KeyWords++;
	// The last two names land in slots 106 and 107. The counter is not increased after the final
	// write.
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "LineNrOn";
	nInstanceVB_FC_KeyWords++;
	VB_FC_KeyWords[nInstanceVB_FC_KeyWords] = "LineNrOff";

	// The operator table gets its own local counter, starting at 0. Symbols and word operators
	// share one table, in the order written, from slot 0 to slot 16.
	int nInstancevbMathKeyWords = 0;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "=";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = ">";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "<";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "+";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "-";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "/";
	nInstancevbMathKeyWords++;
	// The escaped backslash stores one backslash character, so this entry is a single-character
	// string like the others.
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "\\";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "mod";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "*";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "^";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "&";
	nInstancevbMathKeyWords++;
	// From slot 11 on, the operators are words. Capitalisation is kept as written, so mod at slot
	// 7 is lower case while And is not.
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "And";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "Or";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "Xor";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "Not";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "Eqv";
	nInstancevbMathKeyWords++;
	VB_Math_KeyWords[nInstancevbMathKeyWords] = "Imp";

	// The statement table uses its own local counter from 0. End sits in slot 0, with no empty
	// entry in front as in the function table.
	int nInstancevbKeyWords = 0;
	VB_KeyWords[nInstancevbKeyWords] = "End";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "If";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Else";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Then";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "While";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Wend";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Loop";
	nInstancevbKeyWords++;
	// DO at slot 7 and the three-character string at slot 17, which has a trailing space, are
	// stored as two separate entries. They differ in case and in that space.
	VB_KeyWords[nInstancevbKeyWords] = "DO";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Case";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Select";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "For";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Each";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Next";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "To";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "step";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Dim";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Call";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Do ";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Until";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Erase";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Exit";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Sub";
	nInstancevbKeyWords++;
	// The counter is raised twice here, from 21 to 23, with no write in between. Slot 22 keeps its
	// prior contents, and Const lands in slot 23.
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Const";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Randomize";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Redim";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Set";
	nInstancevbKeyWords++;
	// Date, Time, Now and Timer fill slots 27 to 30. Date and Timer also appear in the function
	// table, at slots 57 and 83.
	VB_KeyWords[nInstancevbKeyWords] = "Date";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Time";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Now";
	nInstancevbKeyWords++;
	VB_KeyWords[nInstancevbKeyWords] = "Timer";

	// The error table has its own local counter. Its four entries fill slots 0 to 3 in the order
	// written.
	int nInstanceVBError_KeyWords = 0;
	nInstanceVBError_KeyWords = 0;
	// These entries are whole phrases with spaces or dots, not single words. Each phrase is stored
	// as one string.
	VB_Error_Keywords[nInstanceVBError_KeyWords] = "On Error Resume Next";
	nInstanceVBError_KeyWords++;
	VB_Error_Keywords[nInstanceVBError_KeyWords] = "Err.Clear";
	nInstanceVBError_KeyWords++;
	VB_Error_Keywords[nInstanceVBError_KeyWords] = "Err.Number";
	nInstanceVBError_KeyWords++;
	VB_Error_Keywords[nInstanceVBError_KeyWords] = "Err.Description";
}
	}
}
