/*
 * Holds the settings of one named database connection, builds a provider connection string from
 * them, and reads and writes lists of such settings to an XML file. Property setters mark the
 * object as changed only when a value actually differs. The constructors set the starting flag:
 * fresh defaults start changed, while loaded or copied settings start unchanged. LoadConnections
 * turns each DBConnection_ entry into an object through the full constructor and, as a side
 * effect, copies the alarm, log and recipe connection names into GlobalFile.glbProject.
 * SaveConnections writes the same layout back, so both must agree on element names, the DBMS
 * number and the encryption of user and password. LoadConnectionNames reads only the names from
 * the same file.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
namespace ValvoTra
{
	public class DBConnection
	{
		private static string[] _dbmsList;

		private DBMS _dbms;

		private string _server;

		private string _user;

		private string _password;

		private string _database;

		private string _schema;

		private string _table;

		private string _name;

		private string _parameters;

		private string _selectString;

		/// <summary>
		/// True when the settings were created from defaults or a setter changed a value; false
		/// after the full or the copying constructor.
		/// </summary>
		private bool _changed;

		public static string[] DBMS_List
		{
			get
			{
			    return DBConnection._dbmsList;
			}
		}

		public DBMS DBMS
		{
			get
			{
			    return this._dbms;
			}
			set
			{
			    // Only a real change sets _changed, so assigning the current enum value leaves the
			    // flag as it was.
			    if (value != this._dbms)
			    {
			        this._dbms = value;
			        this._changed = true;
			    }
			}
		}

		public string Server
		{
			get
			{
				return this._server;
			}
			set
			{
			    // CompareString with false does a binary, case-sensitive comparison and, as in
			    // Visual Basic, treats null like an empty string, so replacing "" with null is not
			    // counted as a change. The other string setters follow the same rule.
			    if (Operators.CompareString(value, this._server, false) != 0)
			    {
			        this._server = value;
			        this._changed = true;
			    }
			}
		}

		public string User
		{
			get
			{
				return this._user;
			}
			set
			{
			    if (Operators.CompareString(value, this._user, false) != 0)
			    {
			        this._user = value;
			        this._changed = true;
			    }
            }
		}

		public string Password
		{
			get
			{
			    return this._password;
			}
			set
			{
			    if (Operators.CompareString(value, this._password, false) != 0)
			    {
			        this._password = value;
			        this._changed = true;
			    }
			}
		}

		public string Database
		{
			get
			{
			    return this._database;
			}
			set
			{
			    if (Operators.CompareString(value, this._database, false) != 0)
			    {
			        this._database = value;
			        this._changed = true;
			    }
            }
		}

		public string Schema
		{
			get
			{
			    return this._schema;
			}
			set
			{
				if (Operators.CompareString(value, this._schema, false) != 0)
				{
				    this._schema = value;
				    this._changed = true;
				}
			}
		}

		public string Table
		{
			get
			{
			    return this._table;
			}
			set
			{
			    if (Operators.CompareString(value, this._table, false) != 0)
			    {
			        this._table = value;
			        this._changed = true;
			    }
            }
		}

		public string Name
		{
			get
			{
			    return this._name;
			}
			set
			{
			    if (Operators.CompareString(value, this._name, false) != 0)
			    {
			        this._name = value;
			        this._changed = true;
			    }
            }
		}

		public string Parameters
		{
			get
			{
			    return this._parameters;
			}
			set
			{
			    if (Operators.CompareString(value, this._parameters, false) != 0)
			    {
			        this._parameters = value;
			        this._changed = true;
			    }
            }
		}

		public string SelectString
		{
			get
			{
			    return this._selectString;
			}
			set
			{
			    if (Operators.CompareString(value, this._selectString, false) != 0)
			    {
			        this._selectString = value;
			        this._changed = true;
			    }
            }
		}

		/// <summary>
		/// Fills the shared list with three display names once, before the class is first used.
		/// </summary>
		static DBConnection()
		{
			DBConnection._dbmsList = new string[]
			{
				"Firebird",
				"Microsoft SQL Server",
				"MySQL"
			};
		}

		public DBConnection()
		{
			// A new connection starts as MySQL on the loopback address with every other text
			// empty, and its name comes from the language table's *NewDBConnection entry.
			this._dbms = DBMS.MySQL;
			this._server = "127.0.0.1";
			this._user = string.Empty;
			this._password = string.Empty;
			this._database = string.Empty;
			this._schema = string.Empty;
			this._table = string.Empty;
			this._parameters = string.Empty;
			this._selectString = string.Empty;
			this._name = GlobalFile.Language.GetString("*NewDBConnection");
			// Starting as changed means a connection built from defaults counts as modified from
			// the start.
			this._changed = true;
		}

		public DBConnection(string name)
		{
			this._dbms = DBMS.MySQL;
			this._server = "127.0.0.1";
			this._user = string.Empty;
			this._password = string.Empty;
			this._database = string.Empty;
			this._schema = string.Empty;
			this._table = string.Empty;
			this._parameters = string.Empty;
			this._selectString = string.Empty;
			// A null or whitespace-only name falls back to the localized default; a usable name is
			// stored as given, not trimmed, so "  Plant " keeps its spaces.
			if (name != null && Operators.CompareString(name.Trim(), string.Empty, false) != 0)
			{
				this._name = name;
			}
			else
			{
				this._name = GlobalFile.Language.GetString("*NewDBConnection");
			}
			this._changed = true;
		}

		public DBConnection(string name, DBMS dbms, string server, string user, string password, string database, string schema, string table, string parameters, string selectString)
		{
			// Stores every argument as passed, nulls included, and starts unchanged;
			// LoadConnections uses this constructor for each entry it reads.
			this._name = name;
			this._dbms = dbms;
			this._server = server;
			this._user = user;
			this._password = password;
			this._database = database;
			this._schema = schema;
			this._table = table;
			this._parameters = parameters;
			this._selectString = selectString;
			this._changed = false;
		}

		public DBConnection(DBConnection dbConn)
		{
			// Copies the values but not the _changed flag, so the copy always starts unchanged. A
			// null source yields the same defaults as the parameterless constructor, also
			// unchanged.
			if (dbConn != null)
			{
			    DBConnection dBConnection = dbConn;
			    this._name = dBConnection.Name;
			    this._dbms = dBConnection.DBMS;
			    this._server = dBConnection.Server;
			    this._user = dBConnection.User;
			    this._password = dBConnection.Password;
			    this._database = dBConnection.Database;
			    this._schema = dBConnection.Schema;
			    this._table = dBConnection.Table;
			    this._parameters = dBConnection.Parameters;
			    this._selectString = dBConnection.SelectString;
			    dBConnection = null;
			}
			else
			{
			    this._name = GlobalFile.Language.GetString("*NewDBConnection");
			    this._dbms = DBMS.MySQL;
			    this._server = "127.0.0.1";
			    this._user = string.Empty;
			    this._password = string.Empty;
			    this._database = string.Empty;
			    this._schema = string.Empty;
			    this._table = string.Empty;
			    this._parameters = string.Empty;
			    this._selectString = string.Empty;
			}
			this._changed = false;
		}

		public static List<DBConnection> LoadConnections(string path)
		{
			// Returns this empty list when path is null or the file does not exist.
			List<DBConnection> connections = new List<DBConnection>();
            if (path != null && File.Exists(path))
            {
                try
                {
                    XmlReaderSettings xmlReaderSettings = new XmlReaderSettings();
                    // DTD processing is off and no validation is done, so the file is read as
                    // plain XML.
                    xmlReaderSettings.ProhibitDtd = true;
                    xmlReaderSettings.ValidationType = ValidationType.None;
                    XmlReader xmlReader = XmlReader.Create(path, xmlReaderSettings);
                    XmlDocument xmlDocument = new XmlDocument();
                    xmlDocument.Load(xmlReader);
                    if (xmlDocument.HasChildNodes)
                    {
                        // Only direct children of this root element are examined; elements
                        // elsewhere in the file are ignored.
                        XmlNode rootNode = xmlDocument["LanneTec_DB_Connections"];
                        if (rootNode != null && rootNode.HasChildNodes)
                        {
                            int last = checked(rootNode.ChildNodes.Count - 1);
                            for (int i = 0; i <= last; i = checked(i + 1))
                            {
                                XmlNode entryNode = rootNode.ChildNodes[i];
                                XmlNode xmlNode = null;
                                // Entries are recognized by a case-insensitive DBConnection_
                                // prefix, so the number after it and the element order do not
                                // matter, and the list keeps file order. An entry with no child
                                // elements is skipped.
                                if (entryNode.Name != null && entryNode.Name.StartsWith("DBConnection_", StringComparison.InvariantCultureIgnoreCase) && entryNode.HasChildNodes)
                                {
                                    // Missing child elements leave these defaults, so an entry
                                    // with only a Name still loads as MySQL with empty fields.
                                    string name = string.Empty;
                                    DBMS dbms = DBMS.MySQL;
                                    string server = string.Empty;
                                    string user = string.Empty;
                                    string password = string.Empty;
                                    string database = string.Empty;
                                    string schema = string.Empty;
                                    string table = string.Empty;
                                    string parameters = string.Empty;
                                    string selectString = string.Empty;
                                    xmlNode = entryNode["Name"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        name = xmlNode.InnerText.Trim();
                                    }
                                    xmlNode = entryNode["DBMS"];
                                    int dbmsValue;
                                    // The number maps 0 to Firebird, 1 to Microsoft SQL Server, 2
                                    // to MySQL and 3 to ODBC. Any other number or non-numeric text
                                    // keeps MySQL, so "7" and "abc" both load as MySQL.
                                    if (xmlNode != null && xmlNode.InnerText != null && int.TryParse(xmlNode.InnerText.Trim(), out dbmsValue))
                                    {
                                        switch (dbmsValue)
                                        {
                                            case 0:
                                                dbms = DBMS.Firebird;
                                                break;
                                            case 1:
                                                dbms = DBMS.Microsoft_SQL_Server;
                                                break;
                                            case 2:
                                                dbms = DBMS.MySQL;
                                                break;
                                            case 3:
                                                dbms = DBMS.ODBC;
                                                break;
                                        }
                                    }
                                    xmlNode = entryNode["Server"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        server = xmlNode.InnerText.Trim();
                                    }
                                    xmlNode = entryNode["User"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        // User and Password are stored encrypted and decrypted
                                        // here. SaveConnections encrypts them with
                                        // GlobalFile.EncryptString, so both helpers must stay
                                        // matched or the stored credentials cannot be read back.
                                        user = GlobalFile.DecryptString_DES(xmlNode.InnerText.Trim());
                                    }
                                    xmlNode = entryNode["Password"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        password = GlobalFile.DecryptString_DES(xmlNode.InnerText.Trim());
                                    }
                                    xmlNode = entryNode["Database"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        database = xmlNode.InnerText.Trim();
                                    }
                                    xmlNode = entryNode["Schema"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        schema = xmlNode.InnerText.Trim();
                                    }
                                    xmlNode = entryNode["Table"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        table = xmlNode.InnerText.Trim();
                                    }
                                    xmlNode = entryNode["Parameters"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        parameters = xmlNode.InnerText.Trim();
                                    }
                                    xmlNode = entryNode["SelectString"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        selectString = xmlNode.InnerText.Trim();
                                    }
                                    connections.Add(new DBConnection(name, dbms, server, user, password, database, schema, table, parameters, selectString));
                                }
                                else if (entryNode.Name != null && string.Compare(entryNode.Name, "AlarmSystem", true) == 0)
                                {
                                    // AlarmSystem, LOG and Recipe hold connection names for those
                                    // features and are written into the shared
                                    // GlobalFile.glbProject. When the element is present without a
                                    // DBConnection child, the field is cleared; when it is absent,
                                    // the field keeps its earlier value.
                                    xmlNode = entryNode["DBConnection"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        GlobalFile.glbProject.MeldeDBConnection = xmlNode.InnerText.Trim();
                                    }
                                    else
                                    {
                                        GlobalFile.glbProject.MeldeDBConnection = string.Empty;
                                    }
                                }
                                else if (entryNode.Name != null && string.Compare(entryNode.Name, "LOG", true) == 0)
                                {
                                    xmlNode = entryNode["DBConnection"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        GlobalFile.glbProject.LOG_DBConnection = xmlNode.InnerText.Trim();
                                    }
                                    else
                                    {
                                        GlobalFile.glbProject.LOG_DBConnection = string.Empty;
                                    }
                                }
                                else if (entryNode.Name != null && string.Compare(entryNode.Name, "Recipe", true) == 0)
                                {
                                    xmlNode = entryNode["DBConnection"];
                                    if (xmlNode != null && xmlNode.InnerText != null)
                                    {
                                        GlobalFile.glbProject.Rezept_DBConnection = xmlNode.InnerText.Trim();
                                    }
                                    else
                                    {
                                        GlobalFile.glbProject.Rezept_DBConnection = string.Empty;
                                    }
                                }
                                entryNode = null;
                                xmlNode = null;
                            }
                        }
                        rootNode = null;
                    }
                    xmlDocument = null;
                    xmlReader.Close();
                    xmlReader = null;
                }
                catch (Exception ex)
                {
                    // Any failure, including malformed XML, is logged and shown in a message box,
                    // and the entries read before it are still returned.
                    ProjectData.SetProjectError(ex);
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation, null);
                    ProjectData.ClearProjectError();
                }
            }
			return connections;
        }

		/// <summary>
		/// Schreibt die Verbindungen als DBConnection_n und die Verbindungen des Meldesystems, des
		/// Protokolls und der Rezepte in DBConnections.xml, wie LoadConnections sie liest; Benutzer und
		/// Passwort gehen durch EncryptString wie sie beim Lesen durch DecryptString_DES gehen.
		/// </summary>
		public static void SaveConnections(string path, List<DBConnection> connections)
		{
			XmlDocument xmlDocument = new XmlDocument();
			XmlNode rootNode = xmlDocument.AppendChild(xmlDocument.CreateElement("LanneTec_DB_Connections"));
			// Entries are renumbered from the list index, so the third connection becomes
			// DBConnection_2 whatever number it had when loaded; LoadConnections only checks the
			// prefix.
			for (int i = 0; i < connections.Count; i++)
			{
				DBConnection c = connections[i];
				XmlNode entryNode = rootNode.AppendChild(xmlDocument.CreateElement("DBConnection_" + i));
				Element(entryNode, "Name", c.Name);
				// The enum's integer value is written, and LoadConnections turns it back through
				// its 0 to 3 mapping, so that mapping and the enum's values must stay in step.
				Element(entryNode, "DBMS", ((int)c.DBMS).ToString());
				Element(entryNode, "Server", c.Server);
				// A null user or password is written as the encryption of an empty string rather
				// than left out.
				Element(entryNode, "User", GlobalFile.EncryptString(c.User ?? string.Empty));
				Element(entryNode, "Password", GlobalFile.EncryptString(c.Password ?? string.Empty));
				Element(entryNode, "Database", c.Database);
				Element(entryNode, "Schema", c.Schema);
				Element(entryNode, "Table", c.Table);
				Element(entryNode, "Parameters", c.Parameters);
				Element(entryNode, "SelectString", c.SelectString);
			}
			// These three elements are always written, even with empty text, so a later load
			// clears rather than keeps the corresponding project fields.
			Element(rootNode.AppendChild(xmlDocument.CreateElement("AlarmSystem")), "DBConnection", GlobalFile.glbProject.MeldeDBConnection);
			Element(rootNode.AppendChild(xmlDocument.CreateElement("LOG")), "DBConnection", GlobalFile.glbProject.LOG_DBConnection);
			Element(rootNode.AppendChild(xmlDocument.CreateElement("Recipe")), "DBConnection", GlobalFile.glbProject.Rezept_DBConnection);
			// Nothing here catches exceptions: a null list, a null entry or a failed write
			// propagates to the caller. Saving to an existing path replaces that file.
			xmlDocument.Save(path);
		}

		/// <summary>
		/// Appends a child element holding the given text under parent. Null text becomes an empty
		/// element, and InnerText escapes markup characters, so any value is stored as text.
		/// </summary>
		private static void Element(XmlNode parent, string name, string text)
		{
			parent.AppendChild(parent.OwnerDocument.CreateElement(name)).InnerText = text ?? string.Empty;
		}

		/// <summary>
		/// Lists only the trimmed Name of each DBConnection_ entry, in file order, without building
		/// connection objects. Entries lacking a Name element are left out here, while
		/// LoadConnections still loads them with an empty name, so an index in this list need not
		/// match an index in that one.
		/// </summary>
		public static List<string> LoadConnectionNames(string path)
		{
			List<string> names = new List<string>();
			if (path != null && File.Exists(path))
			{
				try
				{
					XmlDocument xmlDocument = new XmlDocument();
					// With no resolver, external resources referenced by the file are not fetched
					// while loading.
					xmlDocument.XmlResolver = null;
					xmlDocument.Load(path);
					if (xmlDocument.HasChildNodes)
					{
						XmlNode xmlNode = xmlDocument["LanneTec_DB_Connections"];
						if (xmlNode != null && xmlNode.HasChildNodes)
						{
							int num = checked(xmlNode.ChildNodes.Count - 1);
							for (int i = 0; i <= num; i = checked(i + 1))
							{
								XmlNode xmlNode2 = xmlNode.ChildNodes[i];
								XmlNode xmlNode3 = null;
								if (xmlNode2.Name != null && xmlNode2.Name.StartsWith("DBConnection_", StringComparison.InvariantCultureIgnoreCase) && xmlNode2.HasChildNodes)
								{
									xmlNode3 = xmlNode2["Name"];
									if (xmlNode3 != null && xmlNode3.InnerText != null)
									{
										names.Add(xmlNode3.InnerText.Trim());
									}
								}
								xmlNode2 = null;
								xmlNode3 = null;
							}
						}
						xmlNode = null;
					}
					xmlDocument = null;
				}
				catch (Exception ex)
				{
                    // Failures are logged and shown as in LoadConnections, and the names gathered
                    // so far are returned.
                    ProjectData.SetProjectError(ex);
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation, null);
                    ProjectData.ClearProjectError();
				}
			}
			return names;
		}
		/// <summary>
		/// Builds a provider-style connection string from the stored fields; for a DBMS value
		/// outside the four cases the result stays empty.
		/// </summary>
		public string getConnectString()
		{
			string result = string.Empty;
			try
			{
				switch (this._dbms)
				{
				case DBMS.Firebird:
				    // Values are inserted verbatim and the fixed part ends with a semicolon, so
				    // Parameters is appended after it, trimmed. Firebird uses the DataSource and
				    // User keys.
				    result = "DataSource=" + this._server + ";Database=" + this._database + ";User=" + this._user + ";Password=" + this._password + ";";
				    if (this._parameters != null && Operators.CompareString(this._parameters, string.Empty, false) != 0)
				    {
				        result += this._parameters.Trim();
				    }
				    break;
				case DBMS.Microsoft_SQL_Server:
				    // SQL Server uses the Server and User ID keys.
				    result = "Server=" + this._server + ";Database=" + this._database + ";User ID=" + this._user + ";Password=" + this._password + ";";
				    if (this._parameters != null && Operators.CompareString(this._parameters, string.Empty, false) != 0)
				    {
				        result += this._parameters.Trim();
				    }
				    break;
				case DBMS.MySQL:
				    result = "Server=" + this._server + ";Database=" + this._database + ";Uid=" + this._user + ";Pwd=" + this._password + ";";
				    if (this._parameters != null && Operators.CompareString(this._parameters, string.Empty, false) != 0)
				    {
				        result += this._parameters.Trim();
				    }
				    break;
				case DBMS.ODBC:
				    // ODBC gets the same keys and layout as MySQL.
				    result = "Server=" + this._server + ";Database=" + this._database + ";Uid=" + this._user + ";Pwd=" + this._password + ";";
				    if (this._parameters != null && Operators.CompareString(this._parameters, string.Empty, false) != 0)
				    {
				        result += this._parameters.Trim();
				    }
				    break;
				}
			}
			catch (Exception ex)
			{
                // Any exception yields an empty string instead of being reported to the caller.
                ProjectData.SetProjectError(ex);
                result = string.Empty;
                ProjectData.ClearProjectError();
			}
			return result;
		}

		public override string ToString()
		{
			// The display text is the name alone, and it is null if the full constructor was given
			// a null name.
			return this._name;
		}
	}
}
