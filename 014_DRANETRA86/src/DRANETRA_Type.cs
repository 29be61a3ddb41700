/*
 * Runs a host-driven channel driver that turns numbered jobs, passed as short arrays, into HTTPS
 * JSON requests to remote stations and returns each result through the host callback.
 * DRANETRA_INIT reads per-station address and login data from an INI file beside the assembly into
 * Verbindung. DRANETRA_Auftrag copies each job into gAuftrag and MyArray and answers two
 * pseudo-variables locally from FehlerStation. It can skip stations whose status has bit 8 set,
 * and otherwise calls GoforGold. GoforGold logs in through ConnectDigitalstrom when no token
 * exists or the last reply is over 50 seconds old, sends the command, and packs the answer into
 * MyArray[30] onward. HostCallBack must be set before DRANETRA_INIT, since every step reports
 * through it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Newtonsoft.Json;
using Schnittstellen;

namespace DRANETRA_86
{
    /// <summary>
    /// With opt-in serialization, Json.NET reads and writes only the members marked JsonProperty
    /// (result and ok). This lets ConnectDigitalstrom deserialize login replies straight into
    /// throwaway instances of this class.
    /// </summary>
    [JsonObject(MemberSerialization = MemberSerialization.OptIn)]
    public class DRANETRA_Type : iDRANETRA_Type
    {

        /// <summary>
        /// Holds the current job. DRANETRA_Auftrag fills it from the host array: Station from [22],
        /// GR from [13], PV from [14], VarTyp from [15], Datenbereich from [23], Offset from [24],
        /// Anzahl from [25] and Auftragstyp from [1]. The three names come from the string
        /// arguments.
        /// </summary>
        public struct Auftrag_Structure
        {
            public short GR;
            public short PV;
            public short Offset;
            public short Anzahl;
            public short VarTyp;
            public short AuffrischModus;
            public short Datenbereich;
            public short Station;
            public short VarZeit;
            public string ServerName;
            public string TopicName;
            public string GlobalName;
            public short Auftragstyp;
        }

        private iDRANETRA_Status m_DRANETRA_Status;

        /// <summary>
        /// Reply buffer of 301 words (indices 0 to 300) handed to the host by reference. [1] holds
        /// the job type, [13]/[14] GR/PV, [25] the count of valid words, and [30] onward the data
        /// words.
        /// </summary>
        private short[] MyArray = new short[301];
        private short m_AuftragNR;
        /// <summary>
        /// Returned by DRANETRA_Version and written to the log when init succeeds.
        /// </summary>
        private const string Version = "V1.0 digitalSTROM";
        private short m_KanalNR;
        /// <summary>
        /// Set in DRANETRA_INIT to iVKKInit[4] plus one and logged when positive.
        /// </summary>
        private short Fehlertoleranz;
        private string gsServerName;
        private string gsTopicName;
        private string gsGlobalName;
        private Auftrag_Structure gAuftrag;
        private short RefNR;
        private short GlbAnzahl;
        /// <summary>
        /// Turns on request and response logging in GoforGold. Init sets it from bit 0 of
        /// iVKKInit[19], and each job then overwrites it with bit 0 of iVKKDat[29].
        /// </summary>
        private bool DebugMode;
        bool IsRunning;
        /// <summary>
        /// Reentrancy guard for DRANETRA_Auftrag. While it is true, another job call returns at
        /// once and gets no reply at all.
        /// </summary>
        bool BinNochDran;

        // Variablen für DRANETRA #3
        public struct FehlerStationType
        {
            /// <summary>
            /// Per-station flags. DRANETRA_Auftrag skips the station while FlagErrorStatusAktiv is
            /// set and bit 8 of this value is on. The host reads and writes it through the
            /// pseudo-variable dranetra_error_status.
            /// </summary>
            public int Status;
            public int Anzahl;
            /// <summary>
            /// fGR, fPV and fAnz record the GR, PV and Anzahl of the first real job seen for the
            /// station. fAnz being zero marks that nothing has been recorded yet.
            /// </summary>
            public int fGR;
            public int fPV;
            public int fAnz;
            /// <summary>
            /// GR_Status/PV_Status and GR_Counter/PV_counter are the host addresses where
            /// SendErrorChanges reports Status and Anzahl. The two *_active flags show that such an
            /// address was registered.
            /// </summary>
            public int GR_Status;
            public int PV_Status;
            public bool Status_active;
            public int GR_Counter;
            public int PV_counter;
            public bool Counter_active;
            // ReSharper disable once InconsistentNaming
            public DateTime Timestamp_LetzterAuftrag;
        }

        // ReSharper disable once InconsistentNaming
        public FehlerStationType[] FehlerStation = new FehlerStationType[257];
        /// <summary>
        /// Set by the first access to either error pseudo-variable and not cleared in this class.
        /// Until then the bit-8 skip test in DRANETRA_Auftrag never fires.
        /// </summary>
        public bool FlagErrorStatusAktiv;

        /// <summary>
        /// Connection data for one station. Adresse, User and Pass come from the INI file. An empty
        /// Token means no session exists yet. Errorstring receives the last failing server reply or
        /// WebException text.
        /// </summary>
        public struct VerbindungType
        {
            public string StationName;
            public string Adresse;
            public string User;
            public string Pass;
            /// <summary>
            /// Session token appended to every command URL. GoforGold clears it to force a fresh
            /// login.
            /// </summary>
            public string Token;
            public int Status;
            public string Errorstring;
        }

        /// <summary>
        /// Indexed by station number 0 to 255. DRANETRA_INIT resets every entry's strings to empty
        /// but leaves Adresse null until an INI line sets it.
        /// </summary>
        public VerbindungType[] Verbindung = new VerbindungType[256];

        /// <summary>
        /// Shared by all requests. Each call to FreeDigitalStromCommand, DisconnectDigitalstrom or
        /// ConnectDigitalstrom replaces it.
        /// </summary>
        HttpWebRequest Request = null;

        #region Für JSON DigitalStrom

        /// <summary>
        /// Filled only when a server reply is deserialized into a DRANETRA_Type.
        /// ConnectDigitalstrom reads result.applicationToken and result.token from it.
        /// </summary>
        [JsonProperty]
        public Result result;
        [JsonProperty]
        public bool ok;

        #endregion

      

        public bool AcceptAllCertifications(object sender, System.Security.Cryptography.X509Certificates.X509Certificate certification, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return true;
        }

        #region INITIALIZING

        /// <summary>
        /// Host interface used for every log line (DRANETRA_Fehler) and every job reply
        /// (DRANETRA_AuftragFertig). It must be assigned before DRANETRA_INIT runs.
        /// </summary>
        public iDRANETRA_Status HostCallBack
        {
            get { return m_DRANETRA_Status; }
            set { m_DRANETRA_Status = value; }
        }

        public string DRANETRA_Version
        {
            get { return Version; }
        }
        /// <summary>
        /// Prepares the channel. It stores the channel number and debug bit, clears all station
        /// entries, then parses Dranetra_digitalSTROM.INI in the assembly directory. Each useful
        /// line has the form
        /// "&lt;station&gt;=##USER=&lt;name&gt;##PASS=&lt;password&gt;##&lt;address&gt;", with both
        /// ## blocks optional. Any exception stops parsing and is shown in a message box; the
        /// method does not rethrow.
        /// </summary>
        public void DRANETRA_INIT(short KanalNR, ref short[] iVKKInit)
        {
            try
            {
                m_KanalNR = KanalNR;

                // A clear bit leaves DebugMode unchanged, so init can turn it on but never off.
                if ((iVKKInit[19] & 1) != 0)
                {
                    DebugMode = true;
                }

                // reset error RETCODE
                iVKKInit[9] = 0;
                IsRunning = false;
                BinNochDran = false;
                // Lese Ini Datei 
                Fehlertoleranz = checked((short)(iVKKInit[4] + 1));
                // pfad feststellen
                string strThisExeFilePath = "";
                string InitDatei = "";

                // Uses the file path of the executing assembly's first module, so the INI file
                // must sit next to the driver assembly, not the host program.
                strThisExeFilePath = System.Reflection.Assembly.GetExecutingAssembly().GetModules()[0].FullyQualifiedName;
                InitDatei = Path.GetDirectoryName(strThisExeFilePath);

                // Adds a trailing separator so appending the file name yields a valid path.
                if (!InitDatei.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    InitDatei = InitDatei + Path.DirectorySeparatorChar;
                }

                // Clears the strings of all 256 entries so later concatenations, Length checks and
                // the empty-token test in GoforGold see "" instead of null.
                int i = 0;
                do
                {
                    Verbindung[i].StationName = "";
                    Verbindung[i].User = "";
                    Verbindung[i].Pass = "";
                    Verbindung[i].Token = "";
                    Verbindung[i].Errorstring = "";
                    i = checked(i + 1);
                } while (i <= 255);

                string IniPfad = InitDatei + @"Dranetra_digitalSTROM.INI";
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "INIDATEI= " + IniPfad, 0, ref MyArray);

                // A missing or empty file is not an error: stations simply have no address, and
                // GoforGold logs "no adress given" for their jobs.
                if (File.Exists(IniPfad))
                {
                    var dinfo = new FileInfo(IniPfad);
                    if (dinfo.Length > 0)
                    {
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Try examine " + IniPfad, 0, ref MyArray);

                        var sr = new StreamReader(IniPfad);

                        string Zeile = "";

                        while (!sr.EndOfStream)
                        {
                            Zeile = sr.ReadLine();
                            // Blank lines are skipped.
                            if (Zeile.Length > 0)
                            {
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Entry= " + Zeile, 0, ref MyArray);

                                // InStr is 1-based and returns 0 when nothing is found. Everything
                                // from "//" on is cut, so "3=xyz // note" becomes "3=xyz ".
                                // Neither a password nor an address can contain "//".
                                int pos_auskommentiert = Strings.InStr(1, Zeile, "//");
                                // enfernen des Kommentarteils Zeile
                                if (pos_auskommentiert > 0)
                                    Zeile = Strings.Left(Zeile, pos_auskommentiert - 1);

                                int iStationID = -1;

                                // Val reads the leading number before the first "=". "12=..."
                                // gives 12, and text with no digits gives 0. A line without "="
                                // keeps -1 and is ignored. An id above 255 throws and ends the
                                // whole parse through the catch below.
                                int posDelim = Strings.InStr(1, Zeile, "=");
                                if (posDelim > 0)
                                {
                                    iStationID = (int) System.Math.Round(Conversion.Val(Strings.Left(Zeile, posDelim - 1)));
                                }

                                if (iStationID > -1)
                                {
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "check for Station " + iStationID.ToString(), 0, ref MyArray);

                                    // The ##USER= marker is found case-insensitively, but the
                                    // closing "##" is searched in the original line from just
                                    // after the marker. For "5=##USER=bob##PASS=pw##host", pos2
                                    // points at "##PASS". That gives User "bob", and the block
                                    // "##USER=bob" is removed, leaving "5=##PASS=pw##host".
                                    // Without a closing "##" the user stays empty and the text
                                    // stays in the line.
                                    string SuchString = @"##USER=";
                                    Verbindung[iStationID].User = "";

                                    int pos = Strings.InStr(1, Zeile.ToUpper(), SuchString);
                                    if (pos > 0)
                                    {
                                        int pos2 = Strings.InStr(pos + 1, Zeile, @"##");
                                        if (pos2 > 0)
                                        {
                                            Verbindung[iStationID].User = Strings.Mid(Zeile, pos + SuchString.Length, pos2 - pos - SuchString.Length);
                                            Zeile = Strings.Replace(Zeile, Strings.Mid(Zeile, pos, pos2-pos), "", 1);
                                        }
                                    }

                                    // Same extraction for the password. Continuing the example,
                                    // Pass becomes "pw" and the line shrinks to "5=##host".
                                    SuchString = @"##PASS=";
                                    Verbindung[iStationID].Pass = "";

                                    pos = Strings.InStr(1, Zeile.ToUpper(), SuchString);
                                    if (pos > 0)
                                    {
                                        int pos2 = Strings.InStr(pos + 1, Zeile, @"##");
                                        if (pos2 > 0)
                                        {
                                            Verbindung[iStationID].Pass = Strings.Mid(Zeile, pos + SuchString.Length, pos2 - pos - SuchString.Length);
                                            Zeile = Strings.Replace(Zeile, Strings.Mid(Zeile, pos, pos2 - pos), "");
                                        }
                                    }

                                    // Removes every remaining "#", so "5=##host" becomes "5=host".
                                    // The id is read again, and the trimmed text after the first
                                    // "=" becomes Adresse, here "host". Any "#" inside an address
                                    // is lost.
                                    Zeile = Strings.Replace(Zeile, "#", "");
                                    posDelim = Strings.InStr(1, Zeile, "=");
                                    if (posDelim > 0)
                                    {
                                        iStationID = (int) System.Math.Round(Conversion.Val(Strings.Left(Zeile, posDelim - 1)));
                                        Zeile = Strings.Trim(Strings.Right(Zeile, Strings.Len(Zeile) - posDelim));
                                        Verbindung[iStationID].Adresse = Zeile;
                                    }

                                    // Logs the parsed station with the password replaced by "***"
                                    // when one was given.
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Station " + iStationID.ToString() + " " + Verbindung[iStationID].StationName + " User=" + Verbindung[iStationID].User + " pass=" + (Verbindung[iStationID].Pass.Length > 0 ? "***" : ""), 0, ref MyArray);
                                }
                            }
                        }
                        sr.Close();
                    }

                }

                if (Fehlertoleranz > 0)
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Fehlertoleranz = " + Fehlertoleranz.ToString(), 0, ref MyArray);

                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init " + DRANETRA_Version + " ok", 0, ref MyArray);
            }
            catch (Exception ex)
            {

                // Errors show a modal message box. The remaining INI lines are not read, and "init
                // ... ok" is not logged.
                Interaction.MsgBox("Error Init dranetra : " + ex.ToString());
            }
        }
        #endregion

        // Verarbeitung
        public void DRANETRA_Auftrag(short AuftragNR, ref short[] iVKKDat, string sServerName, string sTopicName, string sGlobalName)
        {
            // A call arriving while a job is still being processed is dropped without any reply to
            // the host.
            if (BinNochDran) return;

            BinNochDran = true;

            // iVKKDat[22] is used unchecked as an index into FehlerStation and Verbindung, so it
            // must be a valid station number.
            int iStation = iVKKDat[22];

            m_AuftragNR = AuftragNR;

            // Parameter ummappen
            gAuftrag.Station = iVKKDat[22];
            gAuftrag.GR = iVKKDat[13];
            gAuftrag.PV = iVKKDat[14];
            gAuftrag.VarTyp = iVKKDat[15];
            gAuftrag.Datenbereich = iVKKDat[23];
            gAuftrag.Offset = iVKKDat[24];
            gAuftrag.Anzahl = iVKKDat[25];

            gAuftrag.ServerName = Strings.Trim(sServerName);
            gAuftrag.TopicName = sTopicName;
            gAuftrag.GlobalName = sGlobalName;
            gAuftrag.Auftragstyp = iVKKDat[1];

            // A type 2 job (read) copies only header words 0 to 29. A type 3 job (write) copies
            // the whole host array, including the values from [30] that GoforGold will send, and
            // needs iVKKDat to have at most 301 entries. Any other type copies nothing and leaves
            // the previous job's words in MyArray.
            switch (gAuftrag.Auftragstyp)
            {
                case 2:
                    for (short i = 0; i <= 29; i = checked((short)unchecked(i + 1)))
                        MyArray[i] = iVKKDat[i];
                    break;
                case 3:
                    for (short i = 0; i <= Information.UBound(iVKKDat); i = checked((short)unchecked(i + 1)))
                        MyArray[i] = iVKKDat[i];
                    break;
            }


            // Pseudo-variable handled without any HTTP request; the name is compared lower-cased.
            // It registers GR/PV as the station's status address. A read returns Status in
            // MyArray[30]. A write stores MyArray[30] as the new Status unless bit 0x10 of
            // iVKKDat[30] is set. The reply carries a count of 1.
            if (Operators.CompareString(gAuftrag.GlobalName.ToLower(), "dranetra_error_status", false) == 0)
            {
                FlagErrorStatusAktiv = true;

                FehlerStation[iStation].GR_Status = gAuftrag.GR;
                FehlerStation[iStation].PV_Status = gAuftrag.PV;
                FehlerStation[iStation].Status_active = true;

                if (gAuftrag.Auftragstyp == 2)
                    MyArray[30] = (short) FehlerStation[iStation].Status;

                if (gAuftrag.Auftragstyp == 3)
                if ((iVKKDat[30] & 0x10) == 0)
                    FehlerStation[iStation].Status = MyArray[30];
                
                MyArray[25] = 1;
                MyArray[13] = gAuftrag.GR;
                MyArray[14] = gAuftrag.PV;

                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref MyArray);
                BinNochDran = false;
                return;
            }

            // Same pattern for the error counter. A read returns Anzahl and a write sets it from
            // MyArray[30], here without any bit test.
            if (Operators.CompareString(gAuftrag.GlobalName.ToLower(), "dranetra_error_count", false) == 0)
            {
                FlagErrorStatusAktiv = true;

                FehlerStation[iStation].GR_Counter = gAuftrag.GR;
                FehlerStation[iStation].PV_counter = gAuftrag.PV;
                FehlerStation[iStation].Counter_active = true;
                if (gAuftrag.Auftragstyp == 2)
                    MyArray[30] = (short)FehlerStation[iStation].Anzahl;

                if (gAuftrag.Auftragstyp == 3)
                FehlerStation[iStation].Anzahl = MyArray[30];

                MyArray[25] = 1;
                MyArray[13] = gAuftrag.GR;
                MyArray[14] = gAuftrag.PV;

                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref MyArray);
                BinNochDran = false;
                return;
            }


            // The first real job for a station records its GR, PV and Anzahl and clears Status. If
            // that job's Anzahl is 0, fAnz stays 0, so this runs again on every job and keeps
            // resetting Status.
            if (FehlerStation[iStation].fAnz == 0)
            {
                FehlerStation[iStation].fGR = gAuftrag.GR;
                FehlerStation[iStation].fPV = gAuftrag.PV;
                FehlerStation[iStation].fAnz = gAuftrag.Anzahl;
                FehlerStation[iStation].Status = 0;
            }

            // Resets the counter to 10 once it passes 30000, which keeps it inside short range for
            // the (short) cast when the count is read back.
            if (FehlerStation[iStation].Anzahl > 30000)
            {
                FehlerStation[iStation].Anzahl = 10;
            }

            // Convert.ToInt32(true) is 1, so its negation is -1 (all bits set), and false gives 0.
            // The test is therefore "flag set and bit 8 set". With the flag on and Status 9, -1 &
            // 8 = 8, so the job is skipped. With the flag off, the result is 0 and the job runs.
            if ((-Convert.ToInt32(FlagErrorStatusAktiv) & (FehlerStation[iStation].Status & 8)) >= 1)
            {
                // ########################################################
                // REPETICIO: wenn aktiv -> überspringen
                // ########################################################

                MyArray[25] = 0;
                // A skipped job is still completed, with count 0 so the host gets no data. The
                // guard is released before the callbacks.
                MyArray[13] = gAuftrag.GR;
                MyArray[14] = gAuftrag.PV;
                BinNochDran = false;

                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Skip Station " +
                                                    gAuftrag.Station.ToString() + " PV(" +
                                                    gAuftrag.GR.ToString() + "/" +
                                                    gAuftrag.PV.ToString() + ")", 0, ref MyArray);

                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref MyArray);
                return;
            }

            // The per-job debug bit overrides the value set at init.
            if ((iVKKDat[29] & 0x1) != 0)
            {
                DebugMode = true;
            } else
            {
                DebugMode = false;
            }

                // GoforGold catches its own errors. Anything escaping it is discarded here, so the
                // guard below is always released.
                try
                {
                    GoforGold();

                }
                catch (Exception)
                {

            }
            BinNochDran = false;


        }

     
        /// <summary>
        /// Nothing is released at shutdown; tokens and station state stay as they are.
        /// </summary>
        public void DRANETRA_Beenden(ref short[] iVKKInit)
        {

        }

        /// <summary>
        /// Sends one command as an HTTPS GET and returns the raw body. The token is added as
        /// "?token=" or "&amp;token=" depending on whether the path already has a query. For
        /// example, "/json/x/get?id=1" becomes ".../get?id=1&amp;token=T". A WebException returns
        /// "" with Errorstring set. Other exceptions reach the caller.
        /// </summary>
        private string FreeDigitalStromCommand(string sCommand, string adress, string Token, ref string Errorstring)
        {
            string o = "";
            string uriString = "";

            uriString = "https://" + adress + sCommand;

            if (Strings.InStr(1, uriString, "?") == 0)
            {
                uriString = uriString + "?token=" + Token;
            } else
            {
                uriString = uriString + "&token=" + Token;
            }

            Request = (HttpWebRequest) WebRequest.Create(uriString);
            Request.ServerCertificateValidationCallback = AcceptAllCertifications;


            if (Request != null)
            {
                try
                {
                    System.IO.Stream Answer = Request.GetResponse().GetResponseStream();
                    System.IO.StreamReader AnswerReader = new StreamReader(Answer);


                    o = AnswerReader.ReadToEnd();
                    AnswerReader.Close();
                    AnswerReader = null;
                    Answer.Close();
                    Answer = null;
                }
                catch (WebException ex)
                {
                    // The full exception text, not only its message, is stored per station and
                    // later appears in GoforGold's error log.
                    var re = ex;
                    Errorstring = re.ToString();
                }

            }
            return o;
        }

        /// <summary>
        /// Requests a logout at the address without a token. A failing request throws, and the
        /// exception travels up through ConnectDigitalstrom into GoforGold's catch.
        /// </summary>
        private bool DisconnectDigitalstrom(string adress, ref string Errorstring)
        {
            string o = "";
            string uriString = "";

            uriString = "https://" + adress + "/json/system/logout";

            Request = (HttpWebRequest)WebRequest.Create(uriString);
            Request.ServerCertificateValidationCallback = AcceptAllCertifications;


            System.IO.Stream Answer = Request.GetResponse().GetResponseStream();
            System.IO.StreamReader AnswerReader = new StreamReader(Answer);


            o = AnswerReader.ReadToEnd();

            if (!CheckAntwort(o, ref Errorstring))
            {
                return false;
            }

            Request.GetResponse().Close();
            AnswerReader.Close();
            AnswerReader = null;
            Answer.Close();
            Answer = null;
        
            return false;
        }

        /// <summary>
        /// Four-step login. It gets an application token, logs in with user and password to get a
        /// session token, pairs the two with enableToken, then logs in with the application token.
        /// The token from that final reply goes into Token. Any reply without "ok":true returns
        /// false and leaves Token as it was. Network errors throw to the caller.
        /// </summary>
        private bool ConnectDigitalstrom(string adress, string User, string Pass, ref string Token, ref string Errorstring)
        {
            string uriString = "";
            string uriStringAnswer = "";

            // Its result is ignored; only an exception from the logout request stops the login.
            DisconnectDigitalstrom(adress, ref Errorstring);


            // The applicationName parameter is fixed text sent with every token request.
            uriString = "https://" + adress + "/json/system/requestApplicationToken?applicationName=CALLARO";

            Request = (HttpWebRequest) WebRequest.Create(uriString);
            Request.ServerCertificateValidationCallback = AcceptAllCertifications;


            System.IO.Stream Answer = Request.GetResponse().GetResponseStream();
            System.IO.StreamReader AnswerReader = new StreamReader(Answer);


            uriStringAnswer = AnswerReader.ReadToEnd();
            AnswerReader.Close();
            AnswerReader = null;
            Answer.Close();
            Answer = null;

            // A failed step returns false. GoforGold ignores the return value and sees failure
            // only as an empty Token.
            if (!CheckAntwort(uriStringAnswer, ref Errorstring))
                return false; 


            DRANETRA_Type CurrentDigReturn = new DRANETRA_Type();
            CurrentDigReturn = (DRANETRA_Type) JsonConvert.DeserializeObject<DRANETRA_Type>(uriStringAnswer);

            string ApplicationToken = "";
            ApplicationToken = CurrentDigReturn.result.applicationToken;
            CurrentDigReturn = null;

            // Escaping keeps characters such as "&", "=" or "#" in the credentials from breaking
            // the query string.
            uriString = "https://" + adress + "/json/system/login?user=" + Uri.EscapeDataString(User) + "&password=" + Uri.EscapeDataString(Pass);

            Request = (HttpWebRequest) WebRequest.Create(uriString);
            Request.ServerCertificateValidationCallback = AcceptAllCertifications;


            Answer = Request.GetResponse().GetResponseStream();
            AnswerReader = new StreamReader(Answer);


            uriStringAnswer = AnswerReader.ReadToEnd();
            AnswerReader.Close();
            AnswerReader = null;
            Answer.Close();
            Answer = null;

            if (!CheckAntwort(uriStringAnswer, ref Errorstring))
                return false; 


            CurrentDigReturn = new DRANETRA_Type();
            CurrentDigReturn = (DRANETRA_Type) JsonConvert.DeserializeObject<DRANETRA_Type>(uriStringAnswer);

            string PreToken = "";
            PreToken = CurrentDigReturn.result.token;
            CurrentDigReturn = null;

            // No session token means the pairing step cannot run.
            if (PreToken == null || PreToken.Length < 1)
                return false;
            


            uriString = "https://" + adress + "/json/system/enableToken?applicationToken=" +
                        ApplicationToken + @"&token=" + PreToken;

            Request = (HttpWebRequest) WebRequest.Create(uriString);
            Request.ServerCertificateValidationCallback = AcceptAllCertifications;


            Answer = Request.GetResponse().GetResponseStream();
            AnswerReader = new StreamReader(Answer);

            uriStringAnswer = AnswerReader.ReadToEnd();
            AnswerReader.Close();
            AnswerReader = null;
            Answer.Close();
            Answer = null;

            if (!CheckAntwort(uriStringAnswer, ref Errorstring))
                return false;


            uriString = "https://" + adress + "/json/system/loginApplication?loginToken=" + ApplicationToken;

            Request = (HttpWebRequest) WebRequest.Create(uriString);
            Request.ServerCertificateValidationCallback = AcceptAllCertifications;


            Answer = Request.GetResponse().GetResponseStream();
            AnswerReader = new StreamReader(Answer);

            uriStringAnswer = AnswerReader.ReadToEnd();
            AnswerReader.Close();
            AnswerReader = null;
            Answer.Close();
            Answer = null;

            if (!CheckAntwort(uriStringAnswer, ref Errorstring))
                return false;


            CurrentDigReturn = new DRANETRA_Type();
            CurrentDigReturn = (DRANETRA_Type) JsonConvert.DeserializeObject<DRANETRA_Type>(uriStringAnswer);

            // Writes through the ref argument, which GoforGold passes as
            // Verbindung[station].Token, so the session is stored per station.
            Token = CurrentDigReturn.result.token;
            CurrentDigReturn = null;

            Console.WriteLine("echtes Token antwort erhalten");

            return true;
        }

        /// <summary>
        /// Uses plain substring tests, not JSON parsing. "\"ok\":true" anywhere returns true. An
        /// explicit false also copies the whole reply into errorstring. A reply written as "ok":
        /// true, with a space, matches neither and returns false with errorstring left empty.
        /// </summary>
        private bool CheckAntwort(string Antwort, ref string errorstring)
        {
            string cok = "\"ok\":true";
            string cna = "\"ok\":false";

            errorstring = "";
            if (Strings.InStr(1, Antwort, cok) > 0)
                return true;

            if (Strings.InStr(1, Antwort, cna) > 0)
            {
                errorstring = Antwort;
                return false;
            }

            return false;
        }

        /// <summary>
        /// Runs the job held in gAuftrag and MyArray. It makes sure a token exists, builds the
        /// command path from GlobalName and sends it. Reads parse the JSON answer into MyArray[30]
        /// onward, and writes build a set command from MyArray[30]. Success completes the job
        /// through DRANETRA_AuftragFertig. Failures are logged with code 10000, and most of them
        /// give no completion call.
        /// </summary>
        public void GoforGold()
        {
            try
            {
                int iStation = gAuftrag.Station; 

                // An empty token means no session, so log in before the age check below.
                if (Operators.CompareString(Verbindung[iStation].Token, "", false) == 0)
                {

                    // Without an address the job ends here: an error is logged, and the host never
                    // gets DRANETRA_AuftragFertig for it.
                    if (Verbindung[iStation].Adresse == null || Verbindung[iStation].Adresse.Length < 1)
                    {
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no adress given for station nr " + iStation.ToString(), 0, ref MyArray);
                        return;
                    }

                    if (DebugMode)
                    {
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Connecting first time-> " + Verbindung[iStation].Adresse + "  (" +
                                                        gAuftrag.GR.ToString() + "/" +
                                                        gAuftrag.PV.ToString() + ") = ", 0, ref MyArray);
                    }
                    // The timestamp is set even if the login failed. A failure shows only as a
                    // still-empty token, which the block below retries at once.
                    ConnectDigitalstrom(Verbindung[iStation].Adresse, Verbindung[iStation].User, Verbindung[iStation].Pass, ref Verbindung[iStation].Token, ref Verbindung[iStation].Errorstring);

                    FehlerStation[iStation].Timestamp_LetzterAuftrag = DateTime.Now;
                }

                DateTime second = DateTime.Now;
                // Sessions are treated as stale after 50 seconds without a successful reply. With
                // the last reply at t and this job at t+51 s, delta is 51, the token is cleared
                // and a new login follows.
                long delta = DateAndTime.DateDiff(DateInterval.Second, FehlerStation[iStation].Timestamp_LetzterAuftrag, second);
                if (delta > 50)
                {
                    Verbindung[iStation].Token = "";
                }


                if (Operators.CompareString(Verbindung[iStation].Token, "", false) ==0)
                {
                    ConnectDigitalstrom(Verbindung[iStation].Adresse, Verbindung[iStation].User, Verbindung[iStation].Pass, ref Verbindung[iStation].Token, ref Verbindung[iStation].Errorstring);

                    FehlerStation[iStation].Timestamp_LetzterAuftrag = DateTime.Now;
                }

                string o = "";






                // GlobalName holds the command path, optionally with query parameters.
                string DSCommand = gAuftrag.GlobalName.Trim();


                // Adds the prefix when missing; the check ignores case. "device/getName?dsid=d"
                // becomes "/json/device/getName?dsid=d".
                if (Operators.CompareString(Strings.Left(DSCommand.ToLower(), 6), "/json/", false) != 0)
                {
                    DSCommand = "/json/" + DSCommand;
                }

                if (gAuftrag.Auftragstyp == 2)
                {
                    int i;
                    // Clears the data area so words left over from an earlier job cannot reach the
                    // host.
                    for (i = 30; i <= 299; i++) // Buffler clearen
                    {
                        MyArray[i] = 0;
                    }

                    // For getOutputValue without an explicit &offset, the job's Offset is
                    // appended. With Offset 2 this gives "...&offset=2".
                    int pos = Strings.InStr(1, DSCommand.ToLower(), "getoutputvalue");

                    if (pos > 0) // Soll die Kanlnummer hinzugefügt werden?
                    {
                        pos = Strings.InStr(1, DSCommand.ToLower(), "&offset");
                        if (pos == 0)
                        {
                            string sOffset = gAuftrag.Offset.ToString();
                            DSCommand = DSCommand + "&offset=" + sOffset;
                        }
                    }
                }

                // For a write, MyArray[30] onward is first turned into text according to VarTyp.
                // Any VarTyp outside 0 to 7 leaves WertString empty.
                if (gAuftrag.Auftragstyp == 3)
                {
                    string WertString = "";

                    // These types send the single word at [30] as a decimal number, so 5 gives
                    // "5".
                    switch (gAuftrag.VarTyp)
                    {
                        case 0:         // short
                        case 2:         // long
                        case 3:         // word
                        case 6:         // string
                        case 7:         // single
                            WertString = MyArray[30].ToString();
                            break;
                        // Zero sends "false"; any other value sends "true".
                        case 1:     // boolean
                            if (MyArray[30] == 0)
                                WertString = "false";
                            else
                                WertString = "true";
                            break;
                        // [30] is the low word and [31] the high word. [30]=1 and [31]=1 give
                        // 65537.
                        case 4:                             // int32
                            int iWert = Int16ToInt32(MyArray[30], MyArray[31]);
                            WertString = iWert.ToString();
                            break;
                        // Same word order, read as an IEEE single. [30]=0 and [31]=16256 give 1.
                        case 5:                             // float
                            float fWert = Int16ToSingle(MyArray[30], MyArray[31]);
                            WertString = fWert.ToString();
                            break;
                    }

                    // pos is 1-based, so Substring(0, pos-1) keeps the text before the match, and
                    // pos+13 skips the 14 letters of "getoutputvalue". Without &offset the command
                    // becomes setValue with &value= appended. With &offset it becomes
                    // setOutputValue, and &value= is inserted just before &offset.
                    // "/json/device/getOutputValue?dsid=d&offset=0" with value 5 becomes
                    // "/json/device/setOutputValue?dsid=d&value=5&offset=0".
                    int pos = Strings.InStr(1, DSCommand.ToLower(), "getoutputvalue");
                    if (pos > 0)
                    {
                        if (Strings.InStr(1, DSCommand.ToLower(), "&offset") == 0)
                        {
                            DSCommand = DSCommand.Substring(0,pos-1) + "setValue" + DSCommand.Substring(pos+13, DSCommand.Length-pos-13);
                            DSCommand = DSCommand + "&value=" + WertString;
                        } else
                        {
                            DSCommand = DSCommand.Substring(0, pos - 1) + "setOutputValue" + DSCommand.Substring(pos + 13, DSCommand.Length - pos - 13);
                            pos = Strings.InStr(1, DSCommand.ToLower(), "&offset");
                            DSCommand = DSCommand.Substring(0, pos - 1) + "&value=" + WertString + DSCommand.Substring(pos - 1, DSCommand.Length - pos + 1);
                        }
                    }



                    // The 7 letters of "getname" are replaced by "setName" (pos+6 skips them). The
                    // new name is read from MyArray[30] onward, Anzahl words long, and appended
                    // unescaped as &newName=.
                    pos = Strings.InStr(1, DSCommand.ToLower(), "getname");
                    if (pos > 0)
                    {
                        DSCommand = DSCommand.Substring(0, pos - 1) + "setName" + DSCommand.Substring(pos + 6, DSCommand.Length - pos - 6);
                        string NewName = "";
                        NewName = I2Str(gAuftrag.Anzahl).Trim();

                        DSCommand = DSCommand + "&newName=" + NewName;
                    }

                    // Action commands are sent only when MyArray[30] is non-zero. A zero value
                    // completes the job with count and type echoed and no HTTP request. For
                    // example, callScene with value 0 calls no scene.
                    bool turnon = false;
                    if (Strings.InStr(1, DSCommand.ToLower(), "turnon") > 0)
                        turnon = true;
                    if (Strings.InStr(1, DSCommand.ToLower(), "turnoff") > 0)
                        turnon = true;
                    if (Strings.InStr(1, DSCommand.ToLower(), "increasevalue") > 0)
                        turnon = true;
                    if (Strings.InStr(1, DSCommand.ToLower(), "decreasevalue") > 0)
                        turnon = true;
                    if (Strings.InStr(1, DSCommand.ToLower(), "blink") > 0)
                        turnon = true;
                    if (Strings.InStr(1, DSCommand.ToLower(), "callscene") > 0)
                        turnon = true;
                    if (Strings.InStr(1, DSCommand.ToLower(), "savescene") > 0)
                        turnon = true;



                    if (turnon && MyArray[30] == 0)
                    {
                        MyArray[25] = gAuftrag.Anzahl;
                        MyArray[1] = gAuftrag.Auftragstyp;
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref MyArray);
                        IsRunning = false;
                        return;
                    }

                }



                if (DebugMode)
                {
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-> " + DSCommand + "  ("
                        + gAuftrag.GR.ToString() + "/"
                        + gAuftrag.PV.ToString() + ") = ", 0, ref MyArray);
                }

                o = "";
                // An empty result means the request failed with a WebException and Errorstring
                // holds the reason.
                o = FreeDigitalStromCommand(DSCommand, Verbindung[iStation].Adresse, Verbindung[iStation].Token, ref Verbindung[iStation].Errorstring);

                MyArray[13] = gAuftrag.GR;
                MyArray[14] = gAuftrag.PV;

                // Any non-empty body refreshes the session age, even one that CheckAntwort then
                // rejects.
                if (o != null && o.Length>0)
                {
                    FehlerStation[iStation].Timestamp_LetzterAuftrag = DateTime.Now;

                    if (DebugMode)
                    {
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "<- " + o, 0, ref MyArray);
                    }


                    string ferr = "";

                    // The server answered but did not report ok. The reply is logged, and the job
                    // still completes with the count echoed and no new data.
                    if (!CheckAntwort(o, ref ferr))
                    {
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERR " + o, 0, ref MyArray);

                        MyArray[25] = gAuftrag.Anzahl;
                        MyArray[1] = gAuftrag.Auftragstyp;
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref MyArray);
                        IsRunning = false;
                        return;
                    }

                    // A write needs no parsing once the server reports ok.
                    if (gAuftrag.Auftragstyp == 3)
                    {
                        MyArray[25] = gAuftrag.Anzahl;
                        MyArray[1] = gAuftrag.Auftragstyp;
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref MyArray);
                        IsRunning = false;
                        return;
                    }

                    // Reads choose the JSON field by matching substrings of the command, and later
                    // matches overwrite earlier ones. "getSensorValue" first matches "value" and
                    // then "getsensorvalue", so sensorValue wins. If no pattern matches, Antwort
                    // stays empty and no completion is sent. If the chosen field is missing,
                    // Antwort is null, and the Length check throws into the outer catch.
                    string Antwort = "";

                    if (Strings.InStr(1, DSCommand.ToLower(), "value") > 0)
                    {
                        JSON_Result AnswerJson = new JSON_Result();
                        AnswerJson = JsonConvert.DeserializeObject<JSON_Result>(o);

                        Antwort = AnswerJson.result.value;
                        AnswerJson = null;	// close 
                    }

                    if (Strings.InStr(1, DSCommand.ToLower(), "name") > 0)
                    {
                        JSON_Result AnswerJson = new JSON_Result();
                        AnswerJson = JsonConvert.DeserializeObject<JSON_Result>(o);

                        Antwort = AnswerJson.result.name;
                        AnswerJson = null;	// close 
                    }


                    if (Strings.InStr(1, DSCommand.ToLower(), "getconsumption") > 0)
                    {
                        JSON_Result AnswerJson = new JSON_Result();
                        AnswerJson = JsonConvert.DeserializeObject<JSON_Result>(o);

                        Antwort = AnswerJson.result.consumption;
                        AnswerJson = null;	// close 
                    }

                    if (Strings.InStr(1, DSCommand.ToLower(), "getenergymeter") > 0)
                    {
                        JSON_Result AnswerJson = new JSON_Result();
                        AnswerJson = JsonConvert.DeserializeObject<JSON_Result>(o);

                        Antwort = AnswerJson.result.meterValue;
                        AnswerJson = null;	// close 
                    }

                    if (Strings.InStr(1, DSCommand.ToLower(), "getsensorvalue") > 0)
                    {
                        JSON_Result AnswerJson = new JSON_Result();
                        AnswerJson = JsonConvert.DeserializeObject<JSON_Result>(o);

                        Antwort = AnswerJson.result.sensorValue;
                        AnswerJson = null;	// close 
                    }

                    if (Strings.InStr(1, DSCommand.ToLower(), "getlastcalledscene") > 0)
                    {
                        JSON_Result AnswerJson = new JSON_Result();
                        AnswerJson = JsonConvert.DeserializeObject<JSON_Result>(o);

                        Antwort = AnswerJson.result.scene;
                        AnswerJson = null;	// close 
                    }
                    
                    if (Antwort.Length > 0)
                    {
                        try
                        {
                            // Writes the answer text into MyArray by VarTyp, the reverse of the
                            // write conversions above. Types 0, 2, 3 and 7 need text that
                            // Convert.ToInt16 accepts. A fractional value such as "12.5" or one
                            // beyond short range throws.
                            switch (gAuftrag.VarTyp)
                            {
                                case 0:         // short
                                case 2:         // long
                                case 3:         // word
                                case 7:         // float
                                    MyArray[30] = Convert.ToInt16(Antwort);
                                    break;
                                case 1:     // boolean
                                    // Only "true", in any case, gives 1; every other text gives 0.
                                    if (Operators.CompareString(Antwort.ToLower(), "true", false) == 0)
                                        MyArray[30] = 1;
                                    else
                                        MyArray[30] = 0;
                                    break;
                                // Splits into low word [30] and high word [31]. 65537 gives 1 and
                                // 1.
                                case 4:         // int32
                                    Int32ToInt16(Convert.ToInt32(Antwort), ref MyArray[30], ref MyArray[31]);
                                    break;
                                // Stores the single's bit pattern across [30] and [31]. 1.0 gives
                                // 0 and 16256.
                                case 5:			// float
                                    SingleToInt16(Convert.ToSingle(Antwort), ref MyArray[30], ref MyArray[31]);
                                    break;
                                // Packs the text two characters per word into Anzahl words, padded
                                // with spaces.
                                case 6:                 // string
                                    Str2I(Antwort, gAuftrag.Anzahl);
                                    break;
                            }
                        } catch (Exception)
                        {
                            // A failed conversion is logged with code 10000, and the method
                            // returns without completing the job.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "conversion error at " +
                                                                gAuftrag.GR.ToString() + "/" +
                                                                gAuftrag.PV.ToString() + " = " + Antwort, 10000, ref MyArray);
                            return;
                        }


                        // The reply carries the job's count and type, with the data area marked in
                        // [22].
                        MyArray[25] = gAuftrag.Anzahl;
                        MyArray[1] = gAuftrag.Auftragstyp;
                        MyArray[22] = 2;    // Datenbereich Merker
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref MyArray);
                    }

                } else
                {
                    // Clearing the token forces a new login on the next job. The error is logged
                    // with code 10000, and no completion call is made on this path.
                    Verbindung[iStation].Token = "";
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error digitalstrom at " +
                                                        gAuftrag.GR.ToString() + "/" +
                                                        gAuftrag.PV.ToString()
                                                        + ") = " + Verbindung[iStation].Errorstring
                                                        , 10000, ref MyArray);
                    MyArray[25] = 0;
                }


                IsRunning = false;
            }  catch (Exception e)
            {
                // Exceptions from login, parsing or the callbacks end here. GR/PV and a zero count
                // are placed in MyArray for the error report, no completion call is made, and the
                // full stack text is logged only in debug mode.
                MyArray[13] = gAuftrag.GR;
                MyArray[14] = gAuftrag.PV;
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error digitalstrom at " +
                                                    gAuftrag.GR.ToString() + "/" +
                                                    gAuftrag.PV.ToString() + " = " + e.Message, 10000, ref MyArray);
                MyArray[25] = 0;
                if (DebugMode)
                {
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Exception Go :" + e.ToString(), 0, ref MyArray);
                }
            }           
            finally { IsRunning = false; }
            
        }

        /// <summary>
        /// Combines two bytes into a short with Byte1 as the high byte on a little-endian machine.
        /// B2I(0x12, 0x34) gives 0x1234.
        /// </summary>
        public short B2I(byte Byte1, byte Byte2)
        {
            byte[] ByteTemp = new byte[3];
            ByteTemp[0] = Byte2;
            ByteTemp[1] = Byte1;

            return BitConverter.ToInt16(ByteTemp, 0);
        }

        /// <summary>
        /// Joins two words into an int, with w1 as the low half and w2 as the high half. w1=1, w2=1
        /// give 65537, and w1=-1, w2=0 give 65535. This is the inverse of Int32ToInt16.
        /// </summary>
        private int Int16ToInt32(short w1, short w2)
        {
            byte[] b1 = new byte[2];
            byte[] b2 = new byte[2];
            byte[] b = new byte[4];

            b1 = BitConverter.GetBytes(w1);
            b2 = BitConverter.GetBytes(w2);

            b1.CopyTo(b, 0);
            b2.CopyTo(b, 2);

            return BitConverter.ToInt32(b, 0);
        }
        /// <summary>
        /// Same word order as Int16ToInt32, with the four bytes read as a float. i1=0, i2=16256
        /// give bytes 00 00 80 3F, which is 1.0. Any exception yields 0.
        /// </summary>
        private float Int16ToSingle(short i1, short i2)
        {
            try
            {
                byte[] b1 = new byte[2];
                byte[] b2 = new byte[2];
                byte[] b = new byte[4];

                b1 = BitConverter.GetBytes(i1);
                b2 = BitConverter.GetBytes(i2);

                b1.CopyTo(b, 0);
                b2.CopyTo(b, 2);

                return BitConverter.ToSingle(b, 0);

            }  catch (Exception)
            {
                return Convert.ToSingle(0);
            }
        }

        /// <summary>
        /// Returns the two lowest bytes of the int, low byte first, and drops the rest. 0x12345
        /// gives bWert1=0x45 and bWert2=0x23.
        /// </summary>
        private void L2B(ref int iWert, ref byte bWert1, ref byte bWert2)
        {
            byte[] bByte;

            try
            {
                bByte = BitConverter.GetBytes(iWert);
                bWert1 = bByte[0];
                bWert2 = bByte[1];
            }  catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
        }

        /// <summary>
        /// Builds a string from länge words starting at MyArray[30]. Each word adds its high byte
        /// and then its low byte as characters, so 0x4142 gives "AB". This is the inverse of Str2I.
        /// A länge of 0 gives "". Reading beyond MyArray[300] throws.
        /// </summary>
        private string I2Str(int länge)
        {
            object TempString = string.Empty;
            int tempI;
            byte s1 = 0;
            byte s2 = 0;

            for (tempI = 0; tempI <= checked(länge - 1); tempI++)
            {
                // I2B returns the low byte in s1 and the high byte in s2, which is why s2 is
                // appended first.
                I2B(ref MyArray[checked(30 + tempI)], ref s1, ref s2);
                TempString = Conversions.ToString(Operators.ConcatenateObject(
                    Operators.ConcatenateObject(TempString, Strings.Chr(s2)), Strings.Chr(s1)));
            }


            return Conversions.ToString(TempString);
        }

        /// <summary>
        /// Packs text into MyArray[30] onward, two characters per word with the first character in
        /// the high byte. The text is first cut or space-padded to exactly Länge*2 characters, and
        /// the number of words written is returned.
        /// </summary>
        private int Str2I(string Zeichenkette, int Länge)
        {
            if (Zeichenkette.Length > Länge * 2)
            {
                Zeichenkette = Strings.Left(Zeichenkette, Länge * 2);
            }

            if (Zeichenkette.Length < Länge * 2)
            {
                Zeichenkette = Zeichenkette + Strings.Space(Länge * 2 - Zeichenkette.Length);
            }

            int iPos = 1;
            int l = Zeichenkette.Length;

            var Teil1 = "";
            int tempInt;
            int i;
            int iIndex = 0;

            // Each pair of character codes becomes four hex digits. "AB" gives "41" and "42", so
            // "&H4142" is 16706.
            for (i = iPos; i <= l; i = checked(i + 2))
            {
                Teil1 = Strings.Right("00" + Conversion.Hex(Strings.Asc(Strings.Mid(Zeichenkette, i, 1))), 2);

                Teil1 = Teil1 + Strings.Right("00" + Conversion.Hex(Strings.Asc(Strings.Mid(Zeichenkette, checked(i + 1), 1))), 2);

                tempInt = (int)System.Math.Round(Conversion.Val("&H" + Teil1));
                checked { MyArray[30 + iIndex] = (short)tempInt; }
                iIndex = checked(iIndex + 1);
            }

            return iIndex;
        }

        /// <summary>
        /// Splits an int into low word w1 and high word w2. 65537 gives 1 and 1.
        /// </summary>
        private void Int32ToInt16(int s, ref short w1, ref short w2)
        {
            try
            {
                byte[] tempByte = new byte[4];
                tempByte = BitConverter.GetBytes(s);
                w1 = BitConverter.ToInt16(tempByte, 0);
                w2 = BitConverter.ToInt16(tempByte, 2);
            }  catch (Exception)
            {
            }
        }

        /// <summary>
        /// Splits a float's bit pattern into low word w1 and high word w2. 1.0 gives w1=0 and
        /// w2=16256.
        /// </summary>
        private void SingleToInt16(float s, ref short w1, ref short w2)
        {
            byte[] tempByte = new byte[4];
            tempByte = BitConverter.GetBytes(s);
            w1 = BitConverter.ToInt16(tempByte, 0);
            w2 = BitConverter.ToInt16(tempByte, 2);
        }

        /// <summary>
        /// Splits a short into its low byte (bWert1) and high byte (bWert2). 0x4142 gives 0x42 and
        /// 0x41.
        /// </summary>
        private void I2B(ref short iWert, ref byte bWert1, ref byte bWert2)
        {
            byte[] bByte;
            try
            {
                bByte = BitConverter.GetBytes(iWert);

                bWert1 = bByte[0];
                bWert2 = bByte[1];
            }  catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
        }

        /// <summary>
        /// Builds a fresh type 2 reply with count 1 for the given station. It reports Status at the
        /// registered status address and Anzahl at the counter address, each through its own
        /// DRANETRA_AuftragFertig call under the current job number.
        /// </summary>
        void SendErrorChanges(int Station)
        {
            short[] iVKKDat = new short[301];
            iVKKDat[1] = 2;
            iVKKDat[22] = checked((short) Station);
            iVKKDat[25] = 1;
            iVKKDat[25] = 1;


            if (FehlerStation[Station].Status_active)
            {
                iVKKDat[13] = checked((short) FehlerStation[Station].GR_Status);
                iVKKDat[14] = checked((short) FehlerStation[Station].PV_Status);
                iVKKDat[30] = (short) (FehlerStation[Station].Status);
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref iVKKDat);
            }

            if (FehlerStation[gAuftrag.Station].Counter_active)
            {
                iVKKDat[13] = checked((short) FehlerStation[Station].GR_Counter);
                iVKKDat[14] = checked((short) FehlerStation[Station].PV_counter);
                iVKKDat[30] = (short) (FehlerStation[Station].Anzahl);
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, ref iVKKDat);
            }
        }

        /// <summary>
        /// Blocks the calling thread for the given number of milliseconds.
        /// </summary>
        public void Sleep(int ms)
        {
            System.Threading.Thread.Sleep(ms);
        }
    }



}
