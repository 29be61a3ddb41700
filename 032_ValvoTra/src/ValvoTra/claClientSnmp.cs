/*
 * Loads and saves an SNMP agent setup kept in three delimited text files in one folder: a server
 * file with an IPv4 row and an optional IPv6 row, a user file and a variable file. SetPath, and
 * SetTrennzeichen if the delimiter isn't ';', come first. ReadSnmpData then turns each file into a
 * string table through ReadCSV and fills three dictionaries, which GetServer, GetUsers and
 * GetVariablen hand out as the live objects. Callers edit those dictionaries and take fresh keys
 * from GetNewUserID and GetNewVariID, and WriteSnmpData writes all three files back as UTF-16
 * text. Both directions handle server, users and variables in that order and report problems only
 * as false.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ValvoTra
{
    public class claClientSnmp
    {
        /// <summary>
        /// Server entries keyed by data row, 1 for the IPv4 row and 2 for the IPv6 row;
        /// Write_SNMP_Server looks them up by 1 through Count, so the keys must run without gaps
        /// from 1.
        /// </summary>
        private Dictionary<int, snmp_Server> ldicServer;

        /// <summary>
        /// Users keyed by their nr column; a repeated nr makes Dictionary.Add throw, which ends the
        /// read with false.
        /// </summary>
        private Dictionary<int, snmp_User> ldicUsers;

        /// <summary>
        /// Variables keyed by their nr column, with the same rule for a repeated nr.
        /// </summary>
        private Dictionary<int, snmp_variable> ldicVariablen;

        /// <summary>
        /// Folder ending in a separator, set by SetPath; the file names are joined to it both by
        /// plain concatenation and by Path.Combine, which give the same result because of that
        /// trailing separator.
        /// </summary>
        private string lstrPath;

        private string lstrFilenameServer;

        private string lstrFilenameClients;

        private string lstrFilenameVariablen;

        /// <summary>
        /// Field delimiter, used to split every line when reading and to join the fields of data
        /// rows when writing.
        /// </summary>
        private string lstrTrennzeichen;

        /// <summary>
        /// IPv4 server values; the constructor sets defaults, and the first data row of the server
        /// file replaces them column by column where the table is wide enough.
        /// </summary>
        private int pr_Snmp_Port;

        private int pr_Snmp_version;

        private string pr_Snmp_Name;

        private string pr_Snmp_Description;

        private string pr_Snmp_Contact;

        private string pr_Snmp_Location;

        private string pr_Snmp_ObjectID;

        /// <summary>
        /// IPv6 counterparts, filled from the second data row; the port stays -1 when the file has
        /// no such row.
        /// </summary>
        private int pr_Snmp_Port_IPV6;

        private int pr_Snmp_version_IPV6;

        private string pr_Snmp_Name_IPV6;

        private string pr_Snmp_Description_IPV6;

        private string pr_Snmp_Contact_IPV6;

        private string pr_Snmp_Location_IPV6;

        private string pr_Snmp_ObjectID_IPV6;

        /// <summary>
        /// Largest variable nr seen while reading or handed out; GetNewVariID returns the next
        /// value.
        /// </summary>
        private int iNewVariID;

        /// <summary>
        /// Largest user nr seen while reading or handed out; GetNewUserID returns the next value.
        /// </summary>
        private int iNewUserID;

        /// <summary>
        /// Trims the folder, turns every backslash into the platform separator and appends one
        /// separator if it is missing. For example, "cfg\snmp " becomes "cfg/snmp/" on Linux. An
        /// empty argument becomes a lone separator, which passes the non-blank check in
        /// ReadSnmpData and WriteSnmpData.
        /// </summary>
        public void SetPath(string Path)
        {
            lstrPath = Path.Trim().Replace('\\', System.IO.Path.DirectorySeparatorChar);
            if (!lstrPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                lstrPath = lstrPath + System.IO.Path.DirectorySeparatorChar;
            }
        }

        /// <summary>
        /// Takes effect for every later ReadCSV call and for the data rows the Write methods build.
        /// </summary>
        public void SetTrennzeichen(string Trennzeichen)
        {
            lstrTrennzeichen = Trennzeichen;
        }

        /// <summary>
        /// Starts with empty collections, the three default file names and fallback server values,
        /// so Read_SNMP_Server can leave any column the file lacks at its default.
        /// </summary>
        public claClientSnmp()
        {
            ldicServer = new Dictionary<int, snmp_Server>();
            ldicUsers = new Dictionary<int, snmp_User>();
            ldicVariablen = new Dictionary<int, snmp_variable>();

            lstrPath = "";
            lstrFilenameServer = "SNMP_CFG.CSV";
            lstrFilenameClients = "SNMP_USERS.CSV";
            lstrFilenameVariablen = "SNMP_VARS.CSV";
            lstrTrennzeichen = ";";
            // 161 is the standard SNMP agent port.
            pr_Snmp_Port = 161;
            pr_Snmp_version = 4;
            pr_Snmp_Name = "CALLARO";
            pr_Snmp_Description = "CALLARO VGATE SNMP SERVER IPV4";
            pr_Snmp_Contact = "Example Company, Sample Street 1, 00000 Sampletown, Germany";
            pr_Snmp_Location = "NOT DEFINED";
            pr_Snmp_ObjectID = "1.1";
            pr_Snmp_Port_IPV6 = -1;
            pr_Snmp_version_IPV6 = 4;
            pr_Snmp_Name_IPV6 = "CALLARO";
            pr_Snmp_Description_IPV6 = "CALLARO VGATE SNMP SERVER IPV6";
            pr_Snmp_Contact_IPV6 = "Example Company, Sample Street 1, 00000 Sampletown, Germany";
            pr_Snmp_Location_IPV6 = "NOT DEFINED";
            pr_Snmp_ObjectID_IPV6 = "1.1";
            // With no users or variables read, the first ID handed out is 1.
            iNewVariID = 0;
            iNewUserID = 0;
            ldicServer.Clear();
            ldicUsers.Clear();
            ldicVariablen.Clear();
        }

        /// <summary>
        /// Returns the dictionary itself, not a copy, so entries the caller adds or changes are
        /// what WriteSnmpData saves.
        /// </summary>
        public Dictionary<int, snmp_Server> GetServer()
        {
            return ldicServer;
        }

        public Dictionary<int, snmp_User> GetUsers()
        {
            return ldicUsers;
        }

        public Dictionary<int, snmp_variable> GetVariablen()
        {
            return ldicVariablen;
        }

        /// <summary>
        /// Needs a non-blank path. It then reads server, users and variables in that order and
        /// stops at the first failure, keeping whatever earlier steps loaded. A missing server file
        /// is a failure, but missing user or variable files return true with nothing loaded. The
        /// dictionaries aren't cleared first, so reading again into the same instance hits existing
        /// keys on Add and returns false.
        /// </summary>
        public bool ReadSnmpData()
        {
            if (lstrPath.Trim().Length > 0)
            {
                if (Read_SNMP_Server())
                {
                    if (Read_SNMP_Users())
                    {
                        if (Read_SNMP_VARS())
                        {
                            return true;
                        }
                        else
                        {
                            return false;
                        }
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Row 0 of the table is the header and is skipped; data row 1 fills the IPv4 fields, row 2
        /// the IPv6 fields, and any further rows are ignored. Returns false when the file is
        /// missing or a number fails to convert. A table with fewer than two columns, or a null
        /// result from ReadCSV, loads nothing and still returns true.
        /// </summary>
        private bool Read_SNMP_Server()
        {
            int i;
            int j;
            int iZeilenAnzahl;
            string[,] strTabelle;
            string strfilename;

            int iSpaltenAnzahl;
            snmp_Server strsnmp;

            try
            {
                strfilename = System.IO.Path.Combine(lstrPath, lstrFilenameServer);
                if (File.Exists(strfilename))
                {
                    strTabelle = ReadCSV(lstrPath + lstrFilenameServer);
                    if (strTabelle != null)
                    {
                        // These are upper bounds, not counts: a header plus two rows of seven
                        // fields gives 2 and 6.
                        iZeilenAnzahl = strTabelle.GetUpperBound(0);
                        iSpaltenAnzahl = strTabelle.GetUpperBound(1);
                        if (iSpaltenAnzahl >= 1)
                        {
                            i = 1;
                            var loopTo = iZeilenAnzahl;
                            for (j = i; j <= loopTo; j++)
                            {
                                // IPv4
                                if (j == 1)
                                {
                                    // A column index k exists when the upper bound is at least k,
                                    // so columns 0 and 1 both need a bound above 0, and each later
                                    // column k needs a bound above k - 1.
                                    if (iSpaltenAnzahl > 0)
                                    {
                                        pr_Snmp_Port = Conversions.ToInteger(strTabelle[j, 0]);
                                    }

                                    if (iSpaltenAnzahl > 0)
                                    {
                                        pr_Snmp_version = Conversions.ToInteger(strTabelle[j, 1]);
                                    }

                                    if (iSpaltenAnzahl > 1)
                                    {
                                        pr_Snmp_Name = strTabelle[j, 2];
                                    }

                                    if (iSpaltenAnzahl > 2)
                                    {
                                        pr_Snmp_Description = strTabelle[j, 3];
                                    }

                                    if (iSpaltenAnzahl > 3)
                                    {
                                        pr_Snmp_Contact = strTabelle[j, 4];
                                    }

                                    if (iSpaltenAnzahl > 4)
                                    {
                                        pr_Snmp_Location = strTabelle[j, 5];
                                    }

                                    if (iSpaltenAnzahl > 5)
                                    {
                                        pr_Snmp_ObjectID = strTabelle[j, 6];
                                    }

                                    // The entry is built from the fields after the overrides, so a
                                    // short table still yields a full entry with the defaults. A
                                    // row shorter than the header leaves null cells, and Trim on
                                    // one of them throws and ends the read with false.
                                    strsnmp = new snmp_Server();
                                    strsnmp.iPort = pr_Snmp_Port;
                                    strsnmp.iVersion = pr_Snmp_version;
                                    strsnmp.strName = pr_Snmp_Name.Trim();
                                    strsnmp.strDescription = pr_Snmp_Description.Trim();
                                    strsnmp.strContact = pr_Snmp_Contact.Trim();
                                    strsnmp.strLocation = pr_Snmp_Location.Trim();
                                    strsnmp.strObjectID = pr_Snmp_ObjectID.Trim();
                                    // The key is the data row number, 1 here and 2 in the IPv6
                                    // branch below.
                                    ldicServer.Add(j, strsnmp);
                                }

                                // IPv6
                                if (j == 2)
                                {
                                    if (iSpaltenAnzahl > 0)
                                    {
                                        pr_Snmp_Port_IPV6 = Conversions.ToInteger(strTabelle[j, 0]);
                                    }

                                    if (iSpaltenAnzahl > 0)
                                    {
                                        pr_Snmp_version_IPV6 = Conversions.ToInteger(strTabelle[j, 1]);
                                    }

                                    if (iSpaltenAnzahl > 1)
                                    {
                                        pr_Snmp_Name_IPV6 = strTabelle[j, 2];
                                    }

                                    if (iSpaltenAnzahl > 2)
                                    {
                                        pr_Snmp_Description_IPV6 = strTabelle[j, 3];
                                    }

                                    if (iSpaltenAnzahl > 3)
                                    {
                                        pr_Snmp_Contact_IPV6 = strTabelle[j, 4];
                                    }

                                    if (iSpaltenAnzahl > 4)
                                    {
                                        pr_Snmp_Location_IPV6 = strTabelle[j, 5];
                                    }

                                    if (iSpaltenAnzahl > 5)
                                    {
                                        pr_Snmp_ObjectID_IPV6 = strTabelle[j, 6];
                                    }

                                    strsnmp = new snmp_Server();
                                    strsnmp.iPort = pr_Snmp_Port_IPV6;
                                    strsnmp.iVersion = pr_Snmp_version_IPV6;
                                    strsnmp.strName = pr_Snmp_Name_IPV6.Trim();
                                    strsnmp.strDescription = pr_Snmp_Description_IPV6.Trim();
                                    strsnmp.strContact = pr_Snmp_Contact_IPV6.Trim();
                                    strsnmp.strLocation = pr_Snmp_Location_IPV6.Trim();
                                    strsnmp.strObjectID = pr_Snmp_ObjectID_IPV6.Trim();
                                    ldicServer.Add(j, strsnmp);
                                }
                            }
                        }
                    }
                }
                else
                {
                    return false;
                }

                // These fallbacks run after the entries were added, so they change only the
                // fields; an entry read with port 0 keeps 0 in ldicServer.
                if (pr_Snmp_Port == 0)
                {
                    pr_Snmp_Port = 161;
                }

                if (pr_Snmp_version == 0)
                {
                    pr_Snmp_version = 4;
                }

                if (pr_Snmp_version_IPV6 == 0)
                {
                    pr_Snmp_version_IPV6 = 4;
                }
            }
            catch (Exception ex)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Needs an upper bound of at least 6, that is seven columns: nr, name, auth method, auth
        /// password, privacy method, privacy password and level, with an optional description as an
        /// eighth column. Each data row becomes one entry keyed by nr. A missing file or a null
        /// table returns true with nothing loaded. A bad number, a short row or a repeated nr
        /// returns false and keeps the rows added before it.
        /// </summary>
        private bool Read_SNMP_Users()
        {
            int i;
            int j;
            int iZeilenAnzahl;
            string[,] strTabelle;
            string strfilename;

            int iSpaltenAnzahl;
            snmp_User strsnmp;

            try
            {
                strfilename = System.IO.Path.Combine(lstrPath, lstrFilenameClients);
                if (File.Exists(strfilename))
                {
                    strTabelle = ReadCSV(lstrPath + lstrFilenameClients);
                    if (strTabelle != null)
                    {
                        iZeilenAnzahl = strTabelle.GetUpperBound(0);
                        iSpaltenAnzahl = strTabelle.GetUpperBound(1);
                        if (iSpaltenAnzahl >= 6)
                        {
                            i = 1;
                            var loopTo = iZeilenAnzahl;
                            for (j = i; j <= loopTo; j++)
                            {
                                strsnmp = new snmp_User();
                                strsnmp.nr = Conversions.ToInteger(strTabelle[j, 0]);
                                // Example: rows with nr 2 and 5 leave iNewUserID at 5, so the next
                                // GetNewUserID call returns 6.
                                if (iNewUserID < strsnmp.nr)
                                {
                                    iNewUserID = strsnmp.nr;
                                }

                                strsnmp.Name = strTabelle[j, 1].Trim();
                                strsnmp.AuthMethod = strTabelle[j, 2].Trim();
                                // Passwords are stored without Trim, so spaces around them in the
                                // file stay part of them.
                                strsnmp.PWAuthMethod = strTabelle[j, 3];
                                strsnmp.PrivMethod = strTabelle[j, 4].Trim();
                                strsnmp.PWPrivMethod = strTabelle[j, 5];
                                strsnmp.Level = Conversions.ToInteger(strTabelle[j, 6]);
                                // Without the eighth column the description stays null.
                                if (iSpaltenAnzahl > 6)
                                {
                                    strsnmp.description = strTabelle[j, 7].Trim();
                                }

                                ldicUsers.Add(strsnmp.nr, strsnmp);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Parses a slash-separated address such as "3/12/4/1" into GR 3, PV 12, Offset 4 and
        /// BitAnzahl 1; the fourth part is optional and stays 0, and parts after it are ignored.
        /// Fewer than three parts give an all-zero result. unTemp is copied into unStruktur only
        /// after every conversion has succeeded, so a part that isn't a 16-bit number, or a null
        /// input, also yields all zeros and never a half-filled address.
        /// </summary>
        public PVADR GetPV_Address(string sPV)
        {
            string[] words;
            string[] saFeatureList;
            var unTemp = new PVADR();
            var unStruktur = new PVADR();

            try
            {
                words = new string[1];
                words[0] = "/";

                // StringSplitOptions.None keeps empty parts, so "3//4" has three parts and the
                // empty middle one fails conversion.
                saFeatureList = sPV.Split(words, StringSplitOptions.None);
                if (saFeatureList != null)
                {
                    if (saFeatureList.Length > 2)
                    {
                        unTemp.GR = Convert.ToInt16(saFeatureList[0]);
                        unTemp.PV = Convert.ToInt16(saFeatureList[1]);
                        unTemp.Offset = Convert.ToInt16(saFeatureList[2]);
                        if (saFeatureList.Length > 3)
                        {
                            unTemp.BitAnzahl = Convert.ToInt16(saFeatureList[3]);
                        }
                    }
                }

                unStruktur = unTemp;
            }
            catch (Exception ex)
            {
            }

            return unStruktur;
        }

        /// <summary>
        /// Needs an upper bound of at least 7, that is eight columns: nr, name, OID, type, PV
        /// address, RW, level and description, and the description is required. Like the user
        /// reader, it keys entries by nr and tracks the largest nr, returns true when the file or
        /// table is missing, and returns false on the first bad row.
        /// </summary>
        private bool Read_SNMP_VARS()
        {
            int i;
            int j;
            int iZeilenAnzahl;
            string[,] strTabelle;
            string strfilename;

            int iSpaltenAnzahl;
            snmp_variable strsnmp;
            string Typ;

            try
            {
                strfilename = System.IO.Path.Combine(lstrPath, lstrFilenameVariablen);
                if (File.Exists(strfilename))
                {
                    strTabelle = ReadCSV(lstrPath + lstrFilenameVariablen);
                    if (strTabelle != null)
                    {
                        iZeilenAnzahl = strTabelle.GetUpperBound(0);
                        iSpaltenAnzahl = strTabelle.GetUpperBound(1);
                        if (iSpaltenAnzahl >= 7)
                        {
                            i = 1;
                            var loopTo = iZeilenAnzahl;
                            for (j = i; j <= loopTo; j++)
                            {
                                strsnmp = new snmp_variable();
                                strsnmp.nr = Conversions.ToInteger(strTabelle[j, 0]);
                                if (iNewVariID < strsnmp.nr)
                                {
                                    iNewVariID = strsnmp.nr;
                                }

                                strsnmp.Name = strTabelle[j, 1].Trim();
                                strsnmp.OID = strTabelle[j, 2].Trim();
                                // The type text is matched regardless of case to a numeric code:
                                // BIT gives 1, BYTE gives 2, INT, INTEGER, INTEGER32 and WORD all
                                // give 3, STRING gives 6, and anything else gives 0.
                                Typ = strTabelle[j, 3].Trim().ToUpper(); // Int / Word / Bit / Byte / String
                                if (Typ == "BIT")
                                {
                                    strsnmp.Typ = 1;
                                }
                                else if (Typ == "BYTE")
                                {
                                    strsnmp.Typ = 2;
                                }
                                else if (Typ == "INT" | Typ == "INTEGER" | Typ == "INTEGER32")
                                {
                                    strsnmp.Typ = 3;
                                }
                                else if (Typ == "STRING")
                                {
                                    strsnmp.Typ = 6;
                                }
                                else if (Typ == "WORD")
                                {
                                    strsnmp.Typ = 3;
                                }
                                else
                                {
                                    strsnmp.Typ = 0;
                                }

                                // sTyp keeps the upper-cased text, which Write_SNMP_VARS writes
                                // back, so "word" is saved as "WORD" and an unknown type name
                                // survives even though its code is 0.
                                strsnmp.sTyp = strTabelle[j, 3].Trim().ToUpper();
                                strsnmp.sPV = strTabelle[j, 4].Trim();
                                // A malformed PV text doesn't fail the row; it only gives an
                                // all-zero address.
                                strsnmp.pv = GetPV_Address(strsnmp.sPV);
                                strsnmp.RW = Conversions.ToInteger(strTabelle[j, 5]);
                                strsnmp.Level = Conversions.ToInteger(strTabelle[j, 6]);
                                // Column 7 is read on every row, which is why this reader requires
                                // an upper bound of 7.
                                strsnmp.description = strTabelle[j, 7].Trim();
                                ldicVariablen.Add(strsnmp.nr, strsnmp);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Treats a file as UTF-16 little-endian when its second byte is zero, which is the case
        /// when the first character is ASCII. A file from the Write methods starts with 'P' or '0'
        /// followed by a zero byte, so it returns true. Files shorter than two bytes return false,
        /// and a missing file returns false through default.
        /// </summary>
        public bool IsUniCode(string Filename)
        {
            System.IO.FileStream oFS;
            Byte[] arrbBytes;
            if (File.Exists(Filename))
            {
                oFS = new System.IO.FileStream(Filename, FileMode.Open, FileAccess.Read);
                if (oFS.Length >= 2)
                {
                    arrbBytes = new Byte[3];
                    oFS.Read(arrbBytes, 0, 2);
                    oFS.Close();
                    if (arrbBytes[1] == 0)
                    {
                        return true;
                    }
                }

                return false;
            }

            return default;
        }

        public string[,] ReadCSV(string Filename)
        {
            int i;
            int j;
            try
            {
                if (!File.Exists(Filename))
                {
                    return null;
                }
                System.IO.StreamReader reader;
                // This StreamReader constructor still honours a byte order mark over the encoding
                // passed here, so only files without one depend on the guess above.
                if (IsUniCode(Filename) == true)
                    reader = new StreamReader(Filename, System.Text.Encoding.Unicode);
                else
                    reader = new StreamReader(Filename, System.Text.Encoding.Default);
                string line = " ";
                System.Text.StringBuilder strBuilder = new System.Text.StringBuilder();
                // Lines are rejoined with CR LF whatever the file's own line ends were and then
                // split on CR LF again, so files with bare LF work too. No separator follows the
                // last line, so a trailing line break adds no empty row.
                while (!reader.EndOfStream)
                {
                    line = reader.ReadLine();
                    strBuilder.Append(line);
                    if ((reader.EndOfStream == false))
                    {
                        strBuilder.Append("\r\n");
                    }
                }

                reader.Close();
                string src = strBuilder.ToString();
                string[] param = Microsoft.VisualBasic.Strings.Split(src, "\r\n");
                string[] param_0 = Microsoft.VisualBasic.Strings.Split(param[0], lstrTrennzeichen);
                // Example: a header "a;b;c" and two data lines give a 3 by 3 table; a data line
                // "1;2;3;4" would write past column index 2 and make the method return null.
                string[,] Tabelle = new string[param.Length - 1 + 1, param_0.Length - 1 + 1];
                var loopTo = param.Length - 1;
                for (i = 0; i <= loopTo; i++)
                {
                    string[] param_1 = Microsoft.VisualBasic.Strings.Split(param[i], lstrTrennzeichen);
                    var loopTo1 = param_1.Length - 1;
                    for (j = 0; j <= loopTo1; j++)
                    {
                        Tabelle[i, j] = param_1[j];
                    }
                }

                return Tabelle;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// Needs a non-blank path, then writes server, users and variables in that order and stops
        /// at the first failure, leaving any files already written in their new state.
        /// </summary>
        public bool WriteSnmpData()
        {
            if (lstrPath.Trim().Length > 0)
            {
                if (Write_SNMP_Server())
                {
                    if (Write_SNMP_Users())
                    {
                        if (Write_SNMP_VARS())
                        {
                            return true;
                        }
                        else
                        {
                            return false;
                        }
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Overwrites the server file with a header line and one line per entry. Entries are looked
        /// up by the keys 1 through Count, so a gap in those keys throws and the method returns
        /// false. The text is encoded as UTF-16 little-endian without a byte order mark, which
        /// IsUniCode recognises by its zero second byte.
        /// </summary>
        private bool Write_SNMP_Server()
        {
            int i;
            string Ausgabe;
            string filename;
            System.Text.StringBuilder strBuilder;
            snmp_Server strsnmp;
            try
            {
                Ausgabe = "";
                strBuilder = new System.Text.StringBuilder();
                filename = System.IO.Path.Combine(lstrPath, lstrFilenameServer);

                // Server
                strBuilder.Append("Port;Version;Name;Description;Contact;Location;ObjectID");
                strBuilder.Append(Environment.NewLine);
                // An empty dictionary writes only the header line.
                var loopTo = ldicServer.Count;
                for (i = 1; i <= loopTo; i++)
                {
                    strsnmp = ldicServer[i];
                    strBuilder.Append(strsnmp.iPort.ToString());
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.iVersion.ToString());
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.strName);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.strDescription);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.strContact);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.strLocation);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.strObjectID);
                    // Line breaks go only between rows, so reading the file back produces no empty
                    // last row.
                    if (i < ldicServer.Count)
                    {
                        strBuilder.Append(Environment.NewLine);
                    }
                }

                Ausgabe = strBuilder.ToString();
                Byte[] contents = Encoding.Unicode.GetBytes(Ausgabe.ToCharArray(), 0, Ausgabe.Length);
                // FileMode.Create replaces the content of any existing file.
                System.IO.FileStream oFS = new System.IO.FileStream(filename, FileMode.Create, FileAccess.Write);
                oFS.Write(contents, 0, contents.Length);
                oFS.Flush();
                oFS.Close();
                contents = null;
                strBuilder = null;
            }
            catch (Exception ex)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Users are written in the order of their nr, which may have gaps, e.g. after a user
        /// was removed: nr 2 and 5 give two lines.
        /// </summary>
        private bool Write_SNMP_Users()
        {
            // Eight fields per row in the column order Read_SNMP_Users reads, with passwords as
            // held in memory; a null description is appended as nothing.
            int i;
            string Ausgabe;
            string filename;
            System.Text.StringBuilder strBuilder;
            snmp_User strsnmp;
            try
            {
                Ausgabe = "";
                strBuilder = new System.Text.StringBuilder();
                filename = System.IO.Path.Combine(lstrPath, lstrFilenameClients);

                // Users
                strBuilder.Append("0;Name;AuthMethod;AuthPassword;PrivMethod;PrivPassword;Level;Decription");
                strBuilder.Append(Environment.NewLine);
                var loopTo = ldicUsers.Count;
                // The keys are sorted into a separate list because enumerating a Dictionary
                // doesn't follow key order.
                var keys = new List<int>(ldicUsers.Keys);
                keys.Sort();
                for (i = 1; i <= loopTo; i++)
                {
                    // i starts at 1, so keys[i - 1] walks the sorted list from its first element.
                    strsnmp = ldicUsers[keys[i - 1]];
                    strBuilder.Append(strsnmp.nr.ToString());
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.Name);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.AuthMethod);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.PWAuthMethod);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.PrivMethod);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.PWPrivMethod);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.Level.ToString());
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.description);
                    if (i < ldicUsers.Count)
                    {
                        strBuilder.Append(Environment.NewLine);
                    }
                }

                Ausgabe = strBuilder.ToString();
                Byte[] contents = Encoding.Unicode.GetBytes(Ausgabe.ToCharArray(), 0, Ausgabe.Length);
                System.IO.FileStream oFS = new System.IO.FileStream(filename, FileMode.Create, FileAccess.Write);
                oFS.Write(contents, 0, contents.Length);
                oFS.Flush();
                oFS.Close();
                contents = null;
                strBuilder = null;
            }
            catch (Exception ex)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Like the users, the variables are written in the order of their nr, gaps and all.
        /// </summary>
        private bool Write_SNMP_VARS()
        {
            // Writes the type as the stored text sTyp and the address as the stored string sPV,
            // not the derived Typ and pv, so a read and write keeps them as read apart from
            // trimming and upper-casing.
            int i;
            string Ausgabe;
            string filename;
            System.Text.StringBuilder strBuilder;
            snmp_variable strsnmp;
            try
            {
                Ausgabe = "";
                strBuilder = new System.Text.StringBuilder();
                filename = System.IO.Path.Combine(lstrPath, lstrFilenameVariablen);

                // Variablen
                strBuilder.Append("0;Name;OID;Typ;PV;RW;Level;Description");
                strBuilder.Append(Environment.NewLine);
                var loopTo = ldicVariablen.Count;
                var keys = new List<int>(ldicVariablen.Keys);
                keys.Sort();
                for (i = 1; i <= loopTo; i++)
                {
                    strsnmp = ldicVariablen[keys[i - 1]];
                    strBuilder.Append(strsnmp.nr.ToString());
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.Name);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.OID);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.sTyp);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.sPV);
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.RW.ToString());
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.Level.ToString());
                    strBuilder.Append(lstrTrennzeichen);
                    strBuilder.Append(strsnmp.description);
                    if (i < ldicVariablen.Count)
                    {
                        strBuilder.Append(Environment.NewLine);
                    }
                }

                Ausgabe = strBuilder.ToString();
                Byte[] contents = Encoding.Unicode.GetBytes(Ausgabe.ToCharArray(), 0, Ausgabe.Length);
                System.IO.FileStream oFS = new System.IO.FileStream(filename, FileMode.Create, FileAccess.Write);
                oFS.Write(contents, 0, contents.Length);
                oFS.Flush();
                oFS.Close();
                contents = null;
                strBuilder = null;
            }
            catch (Exception ex)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Each call advances the counter even if the ID goes unused, and removing the highest
        /// entry doesn't lower it; after reading variables 1, 2 and 7, the first call returns 8.
        /// </summary>
        public int GetNewVariID()
        {
            iNewVariID = iNewVariID + 1;
            return iNewVariID;
        }

        /// <summary>
        /// Works the same way for users: returns one more than the largest nr read or handed out so
        /// far.
        /// </summary>
        public int GetNewUserID()
        {
            iNewUserID = iNewUserID + 1;
            return iNewUserID;
        }

        /// <summary>
        /// Parsed form of a variable's slash-separated PV text; every field is 0 when parsing
        /// fails.
        /// </summary>
        public struct PVADR
        {
            public short GR;

            public short PV;

            public short Offset;

            /// <summary>
            /// Stays 0 when the text has no fourth part.
            /// </summary>
            public short BitAnzahl;
        }

        /// <summary>
        /// One row of the server file; Read_SNMP_Server adds at most two of these, under the keys 1
        /// and 2.
        /// </summary>
        public struct snmp_Server
        {
            public int iPort;

            public int iVersion;

            public string strName;

            public string strDescription;

            public string strContact;

            public string strLocation;

            public string strObjectID;
        }

        /// <summary>
        /// One row of the user file; nr is also the key under which Read_SNMP_Users stores the
        /// entry in ldicUsers.
        /// </summary>
        public struct snmp_User
        {
            public int nr;

            public string Name;

            public string AuthMethod;

            public string PWAuthMethod;

            public string PrivMethod;

            public string PWPrivMethod;

            public int Level;

            public string description;
        }

        /// <summary>
        /// One row of the variable file: Typ is the numeric code derived from sTyp and pv the
        /// address parsed from sPV, and only sTyp and sPV are written back.
        /// </summary>
        public struct snmp_variable
        {
            public int nr;

            public string Name;

            public string OID;

            public int Typ;

            public string sTyp;

            public string sPV;

            public PVADR pv;

            public int RW;

            public int Level;

            public string description;
        }
    }
}
