/*
 * Lets the user pick columns of one database table, build a SELECT statement from them and run it
 * against Firebird, Microsoft SQL Server or MySQL, showing the rows in a second grid. The
 * constructor stores the connection and a starting query. Load translates the captions, fills in a
 * default query and starts a background thread (GetConfiguration) that reads the table's column
 * schema into _list. That thread then uses Invoke to run BindData on the UI thread, which ticks
 * fields named in the current query, binds the schema grid and only then attaches the edit
 * handlers. Ticking fields, the selection buttons and the checkbox call BuildSQLString to rewrite
 * the query. The Query button runs the text on another thread (GetData) into _dataTable, and
 * BindDataSet binds it. _selectString is kept in step with the text box and read back through
 * GetSelectString.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Threading;
using System.Windows.Forms;
using FirebirdSql.Data.FirebirdClient;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using MySql.Data.MySqlClient;
using ValvoTra.My.Resources;

namespace ValvoTra
{
    public partial class frmSQLConfiguration : Form
    {
        /// <summary>
        /// Connection settings (DBMS kind, name, schema, table, connect string) that every query
        /// built or run in this form relies on.
        /// </summary>
        private DBConnection _dbConn;
        /// <summary>
        /// One entry per column of the table, filled by GetConfiguration and bound to dgvSchema, so
        /// flags changed here are what the grid shows. It stays null until the first schema load,
        /// so the button handlers must not run before then.
        /// </summary>
        private BindingList<FieldInfo> _list;
        /// <summary>
        /// Result rows of the last query. btnQuery_Click replaces it before each run, GetData fills
        /// it on the worker thread and BindDataSet binds it to dgvResult.
        /// </summary>
        private DataTable _dataTable;
        /// <summary>
        /// Current query text, shared by the text box handler, BuildSQLString, AnalyzeSQLString and
        /// GetSelectString, so it always matches the last text typed or built.
        /// </summary>
        private string _selectString;

        /// <summary>
        /// Takes the connection and an optional starting query. When selectString is null or empty,
        /// Load later builds a default SELECT for the configured table instead.
        /// </summary>
        public frmSQLConfiguration(DBConnection dbConn, string selectString) 
        {
            // Must run first, because the Designer code creates the controls and wires their event
            // handlers through the property setters.
            InitializeComponent();

            this._dbConn = dbConn;
            this._selectString = selectString;
        }

        #region "FormEvents"
        /// <summary>
        /// Saves the window layout and detaches the two schema grid handlers that BindData
        /// attached, so grid changes during teardown cannot rebuild the query. Any exception here
        /// is ignored so closing is never blocked.
        /// </summary>
        private void frmSQLConfiguration_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Save Form State
                GlobalFile.SaveFormState(this, "");

                // Remove Events
                dgvSchema.CellValueChanged -= dgvSchema_CellValueChanged;
                // These two handlers are added by hand in BindData rather than by the Designer, so
                // they are removed by hand here too.
                dgvSchema.CurrentCellDirtyStateChanged -= dgvSchema_CurrentCellDirtyStateChanged;
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// KeyPreview is set in the Designer, so this sees Escape even while a child control such
        /// as the text box has focus. Close then raises FormClosing, which saves the form state.
        /// </summary>
        private void frmSQLConfiguration_KeyUp(object sender, KeyEventArgs e)
        {
            // Only Escape is handled; every other key passes through unchanged.
            if (e.KeyCode == Keys.Escape)
            {
                // Close
                this.Close();
            }
        }

        /// <summary>
        /// Restores the layout, translates the captions, sets the DBMS identifier quotes, builds
        /// the default query and starts loading the column schema in the background. The wait
        /// cursor set here is reset in BindData once the schema is bound.
        /// </summary>
        private void frmSQLConfiguration_Load(object sender, EventArgs e)
        {
            // Load Form State
            GlobalFile.LoadFormState(this, "");

            // Translate Text
            this.Text = GlobalFile.Language.GetString(Text);
            // Translation goes exactly three levels deep: tabGrids and the OK/Cancel buttons, then
            // the two tab pages, then the controls on the pages such as btnQuery and CheckBox1. A
            // control nested any deeper would keep its untranslated key text.
            foreach (Control c in this.Controls)
            {
                // Each Text holds a resource key such as "*btnOK", which the language lookup swaps
                // for the displayed caption.
                c.Text = GlobalFile.Language.GetString(c.Text);
                foreach (Control cc in c.Controls)
                {
                    cc.Text = GlobalFile.Language.GetString(cc.Text);
                    foreach (Control ccc in cc.Controls)
                    {
                        ccc.Text = GlobalFile.Language.GetString(ccc.Text);
                    }
                }
            }

            // Get Control Chars for DBMS
            string startChar = string.Empty;
            // For a DBMS not listed in the switch both stay empty, so table names are written
            // unquoted.
            string endChar = string.Empty;

            // The connection name is appended to the caption so the user can see which database
            // the dialog targets.
            if (_dbConn != null)
            {
                Text += " [" + _dbConn.Name + "]";
                // Quote characters used to delimit identifiers in each dialect. They wrap the
                // schema and table names in the default query built below.
                switch (_dbConn.DBMS)
                {
                    // Firebird quotes identifiers with double quotes.
                    case DBMS.Firebird:
                        {
                            startChar = "\"";
                            endChar = "\"";
                            break;
                        }

                    // SQL Server quotes identifiers with square brackets.
                    case DBMS.Microsoft_SQL_Server:
                        {
                            startChar = "[";
                            endChar = "]";
                            break;
                        }

                    // MySQL quotes identifiers with backticks.
                    case DBMS.MySQL:
                        {
                            startChar = "`";
                            endChar = "`";
                            break;
                        }
                }
            }
            // Show/Hide Top
            switch (_dbConn.DBMS)
            {
                case DBMS.Firebird:
                    {
                        CheckBox1.Visible = false;
                        break;
                    }

                case DBMS.Microsoft_SQL_Server:
                    {
                        CheckBox1.Visible = true;
                        break;
                    }

                case DBMS.MySQL:
                    {
                        CheckBox1.Visible = false;
                        break;
                    }

                default:
                    {
                        CheckBox1.Visible = false;
                        break;
                    }
            }

            CheckBox1.Visible = false;
            // Starting unchecked means BuildSQLString adds no TOP clause until the checkbox is
            // clicked.
            CheckBox1.Checked = false;

            // Create Default Select String
            if (_selectString != null && !string.Equals(_selectString, string.Empty))
            {
                // A query passed to the constructor wins over the generated default. Setting Text
                // also raises txtSQLString_TextChanged, which copies it back into _selectString.
                txtSQLString.Text = _selectString;
            }
            else if (_dbConn.DBMS == DBMS.Microsoft_SQL_Server && _dbConn.Schema != null && !string.Equals(_dbConn.Schema, string.Empty))
            {
                // The schema is added only for SQL Server. For example, schema "dbo" and table
                // "Items" give SELECT TOP 1000 * FROM [dbo].[Items];
                txtSQLString.Text = "SELECT TOP 1000 * FROM " + startChar + _dbConn.Schema + endChar + "." + startChar + _dbConn.Table + endChar + ";";
            }
            else
            {
                // With no schema, table "Items" on SQL Server gives SELECT TOP 1000 * FROM
                // [Items];
                txtSQLString.Text = "SELECT TOP 1000 * FROM " + startChar + _dbConn.Table + endChar + ";";
            }

            startChar = null;
            endChar = null;

            // Start Thread
            this.Cursor = Cursors.WaitCursor;

            // The schema read runs off the UI thread so the dialog appears at once.
            // GetConfiguration marshals its result back through OnBindData.
            var work = new Thread(GetConfiguration);
            // A background thread does not keep the process alive if the application exits while
            // the schema read is still running.
            work.IsBackground = true;
            work.Start();
        }

        /// <summary>
        /// Discards the previous result, unbinds the grid, runs the text box query on a worker
        /// thread and switches to the data tab. _dataTable must exist before the thread starts,
        /// because GetData fills it without creating it.
        /// </summary>
        private void btnQuery_Click(object sender, EventArgs e)
        {
            // Create DataTable
            if (_dataTable != null)
            {
                // Clear removes the rows and Reset also drops the columns, so a query with a
                // different column list does not mix with the old schema.
                _dataTable.Clear();
                _dataTable.Reset();
                _dataTable.Dispose();
                // A fresh table per run means the grid never stays bound to a disposed table.
                _dataTable = new DataTable();
            }
            else
            {
                _dataTable = new DataTable();
            }

            // Unbinding here keeps the grid from showing the table while the worker thread fills
            // it. BindDataSet binds it again after the fill.
            dgvResult.DataSource = null;

            // Start Thread
            this.Cursor = Cursors.WaitCursor;

            // GetData reads txtSQLString.Text and fills _dataTable, then hands off to BindDataSet
            // on the UI thread.
            var work = new Thread(GetData);
            work.IsBackground = true;
            work.Start();

            // Index 1 is tabData, the tab added second in the Designer, so the user sees the
            // results as they arrive.
            tabGrids.SelectedIndex = 1;
        }
        #endregion

        #region "DataGridViewEvents"
        /// <summary>
        /// Only a change in column 0 rebuilds the query text. Edits to any other column leave it
        /// alone.
        /// </summary>
        private void dgvSchema_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == 0)
            {
                // The Selected flag the user changed is already committed to the bound FieldInfo,
                // so BuildSQLString sees the new value.
                BuildSQLString();
            }
        }

        /// <summary>
        /// A checkbox cell normally commits its value only when focus leaves the cell. Committing
        /// on the dirty-state change makes CellValueChanged fire as soon as the box is clicked, so
        /// the query updates at once.
        /// </summary>
        private void dgvSchema_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            if (dgvSchema.CurrentCell != null && dgvSchema.CurrentCell is DataGridViewCheckBoxCell)
            {
                // Only checkbox cells are committed early; text cells keep the normal
                // commit-on-leave behaviour.
                dgvSchema.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }
        #endregion

        #region "HelperFunctions"
        /// <summary>
        /// Rewrites the query from the Selected flags in _list, quoting names for the DBMS, and
        /// writes it to both _selectString and the text box. It does nothing while _list is null or
        /// empty, and it shows and logs any exception rather than throwing.
        /// </summary>
        private void BuildSQLString()
        {
            // The three locals are cleared in finally.
            string selectCommand = null;
            string startChar = null;
            string endChar = null;

            try
            {
                // Before GetConfiguration has produced any fields there is nothing to build from,
                // so the current text is kept.
                if (_list != null && _list.Count > 0)
                {
                    // Get Control Chars for DBMS
                    switch (_dbConn.DBMS)
                    {
                        // Same quote characters as in the Load handler. An unlisted DBMS leaves
                        // them null, which concatenates as nothing.
                        case DBMS.Firebird:
                            {
                                startChar = "\"";
                                endChar = "\"";
                                break;
                            }

                        case DBMS.Microsoft_SQL_Server:
                            {
                                startChar = "[";
                                endChar = "]";
                                break;
                            }

                        case DBMS.MySQL:
                            {
                                startChar = "`";
                                endChar = "`";
                                break;
                            }
                    }

                    // Table name, with schema for SQL Server
                    string tableName = startChar + _dbConn.Table + endChar;
                    // For example, SQL Server with schema "dbo" and table "Items" turns [Items]
                    // into [dbo].[Items].
                    if (_dbConn.DBMS == DBMS.Microsoft_SQL_Server && _dbConn.Schema != null && !string.Equals(_dbConn.Schema, string.Empty))
                    {
                        tableName = startChar + _dbConn.Schema + endChar + "." + tableName;
                    }

                    // Check how many items have been selected
                    int selCount = 0;
                    // Counts the ticked fields so the code can tell all, none or some. Null
                    // entries are skipped and do not count.
                    int loopTo = _list.Count - 1;
                    for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i++)
                    {
                        if (_list[i] != null)
                        {
                            if (_list[i].Selected)
                            {
                                selCount += 1;
                            }
                        }
                    }

                    // TOP is added only for SQL Server, and only while the checkbox is both
                    // visible and checked. Firebird and MySQL always get an empty clause here.
                    string top = "";
                    switch (_dbConn.DBMS)
                    {
                        case DBMS.Firebird:
                            {
                                break;
                            }                       

                        case DBMS.Microsoft_SQL_Server:
                            {
                                if (CheckBox1.Visible && CheckBox1.Checked)
                                {
                                    top = " TOP 1000";
                                }

                                break;
                            }

                        case DBMS.MySQL:
                            {
                                break;
                            }
                    }

                    // All Items or none have been selected
                    if (selCount == _list.Count || selCount == 0)
                    {
                        // Selecting every field, or none, gives SELECT *. For example, 3 of 3
                        // ticked gives SELECT * FROM [dbo].[Items]; and 0 of 3 gives the same
                        // text.
                        selectCommand = "SELECT" + top + " * FROM " + tableName + ";";
                    }
                    // Some selected items
                    else
                    {
                        // The ticked fields are listed in _list order, each quoted and followed by
                        // ", ".
                        selectCommand = "SELECT" + top + " ";

                        int loopTo2 = _list.Count - 1;
                        for (int i = 0, loopTo3 = loopTo2; i <= loopTo3; i++)
                        {
                            if (_list[i] != null)
                            {
                                if (_list[i].Selected)
                                {
                                    selectCommand += startChar + _list[i].FieldName + endChar + ", ";
                                }
                            }
                        }

                        // For example, with Name and Price ticked the text is "SELECT [Name],
                        // [Price], ". TrimEnd drops the trailing space and TrimEnd(',') the comma,
                        // leaving "SELECT [Name], [Price]", and then " FROM [dbo].[Items];" is
                        // appended.
                        selectCommand = selectCommand.TrimEnd().TrimEnd(',');
                        selectCommand += " FROM " + tableName + ";";
                    }

                    // Save select string for later, set textBox
                    _selectString = selectCommand;
                    // Setting Text raises txtSQLString_TextChanged, which writes the same value to
                    // _selectString again.
                    txtSQLString.Text = selectCommand;
                }
            }
            catch (Exception ex)
            {
                // Errors are logged in full and shown to the user as a warning message.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
            finally
            {
                selectCommand = null;
                startChar = null;
                endChar = null;
            }
        }

        /// <summary>
        /// Reads the field list between SELECT and FROM in sqlString and sets Selected on matching
        /// entries in _list. It only ever sets flags to true and never clears one. A null or empty
        /// string ticks every field.
        /// </summary>
        private void AnalyzeSQLString(string sqlString)
        {
            string fieldString = null;
            string[] fieldStringList = null;
            string fieldName = null;
            char[] trimChars = null;
            
            try
            {
                // Empty input is handled by the else branch at the end, which selects all fields.
                if (sqlString != null && !string.Equals(sqlString, string.Empty))
                {
                    // With no schema loaded there is nothing to mark.
                    if (_list != null && _list.Count > 0)
                    {
                        // Both searches ignore case. For "SELECT Name, Price FROM Items", SELECT
                        // is found at 0 so selStart is 6, and FROM at 19 so selEnd is 18.
                        int selStart = sqlString.IndexOf("SELECT", StringComparison.InvariantCultureIgnoreCase) + 6;
                        // If SELECT is missing, selStart is -1 + 6 = 5; if FROM is missing, selEnd
                        // is -2. That fails the check below, so no flags change.
                        int selEnd = sqlString.IndexOf("FROM", StringComparison.InvariantCultureIgnoreCase) - 1;

                        // Requires at least one character between the two keywords; otherwise the
                        // statement is left unanalysed.
                        if (selEnd > selStart)
                        {
                            // Get FieldString
                            fieldString = sqlString.Substring(selStart, selEnd - selStart).Trim();

                            // Get SelectedFieldNames
                            if (!string.Equals(fieldString, string.Empty))
                            {
                                // A lone asterisk ticks every field in _list.
                                if (string.Compare(fieldString, "*", true) == 0)
                                {
                                    // Select all items
                                    int loopTo = _list.Count - 1;
                                    // Sets every non-null entry, whatever it was before.
                                    for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i++)
                                    {
                                        if (_list[i] != null)
                                        {
                                            _list[i].Selected = true;
                                        }
                                    }
                                }
                                else
                                {
                                    // Get Items
                                    fieldStringList = fieldString.Split(',');

                                    // Split always returns at least one element, so the loop below
                                    // runs for each comma-separated piece.
                                    if (fieldStringList != null && fieldStringList.Length > 0)
                                    {
                                        // Get CharacterTable for TrimChars
                                        trimChars = new[] { '`', '`', '\'', '[', ']', '"' };

                                        // Each piece is trimmed of spaces and then of quote and
                                        // bracket characters. For example, " [Price]" becomes
                                        // "Price" and is compared case-insensitively with each
                                        // FieldName.
                                        int loopTo2 = fieldStringList.Length - 1;
                                        for (int i = 0, loopTo3 = loopTo2; i <= loopTo3; i++)
                                        {
                                            // Empty pieces, as from "A,,B", are skipped.
                                            if (fieldStringList[i] != null && !string.Equals(fieldStringList[i], string.Empty))
                                            {
                                                fieldName = fieldStringList[i].Trim().Trim(trimChars);

                                                int loopTo4 = _list.Count - 1;
                                                // Stops at the first field whose name matches, so a
                                                // duplicate name in _list only has its first entry
                                                // ticked.
                                                for (int j = 0, loopTo5 = loopTo4; j <= loopTo5; j++)
                                                {
                                                    if (_list[j] != null && _list[j].FieldName != null)
                                                    {
                                                        if (string.Compare(_list[j].FieldName, fieldName, true) == 0)
                                                        {
                                                            _list[j].Selected = true;
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            // else nothing found
                        }
                        // else no fields (FIELD1, FIELD2, ...)  or * found
                    }
                    // else no _list or no rows
                }
                else
                {
                    // No SQLString or Empty
                    int loopTo6 = _list.Count - 1;
                    // A null or empty query ticks every field. _list is read here without the null
                    // check used in the other branch.
                    for (int i = 0, loopTo7 = loopTo6; i <= loopTo7; i++)
                    {
                        if (_list[i] != null)
                        {
                            _list[i].Selected = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged in full and shown as a warning message.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
            finally
            {
                fieldString = null;
                fieldStringList = null;
                fieldName = null;
                trimChars = null;
            }
        }
        #endregion

        #region "BackgroundJobs"
        /// <summary>
        /// Runs on the background thread started in Load. It opens a connection for the configured
        /// DBMS, asks for the table's column metadata only, and adds one FieldInfo per column to
        /// _list. An error is shown in a message box, and OnBindData runs even after a failure, so
        /// the UI still binds (possibly an empty list) and the cursor is reset.
        /// </summary>
        private void GetConfiguration()
        {
            // With no connection nothing happens, not even OnBindData, so the wait cursor set in
            // Load stays on.
            if (_dbConn != null)
            {
                string errorString = null;

                // The same list object is reused when it already exists, so a grid already bound
                // to it sees the cleared contents.
                if (_list != null)
                {
                    _list.Clear();
                }
                else
                {
                    _list = new BindingList<FieldInfo>();
                }

                switch (_dbConn.DBMS)
                {
                    // Each case follows the same steps with that provider's classes: open,
                    // schema-only reader, GetSchemaTable, then copy the rows.
                    case DBMS.Firebird:
                        {
                            string connStr = null;
                            FbConnection conn = null;
                            FbCommand command = null;
                            FbDataReader dataReader = null;
                            DataTable schemaTable = null;

                            try
                            {
                                // Create Connection
                                connStr = _dbConn.getConnectString();

                                // The connect string comes from the DBConnection settings; opening
                                // fails with an FbException on bad credentials or an unreachable
                                // server.
                                conn = new FbConnection(connStr);
                                conn.Open();

                                // Create SchemaOnly-DataReader
                                command = new FbCommand("SELECT * FROM \"" + _dbConn.Table + "\"", conn);
                                // SchemaOnly returns only column metadata and reads no rows, so
                                // even a large table is described at once.
                                dataReader = command.ExecuteReader(CommandBehavior.SchemaOnly);

                                // Get SchemaTable
                                schemaTable = dataReader.GetSchemaTable();

                                // GetSchemaTable has one row per result column, giving its name,
                                // provider type code, .NET type and size.
                                if (schemaTable != null && schemaTable.Rows.Count > 0)
                                {
                                    // Get Fields
                                    int loopTo = schemaTable.Rows.Count - 1;
                                    for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i++)
                                    {
                                        // ProviderType is cast to the provider's type enum so that
                                        // ToString gives a type name rather than a number.
                                        _list.Add(new FieldInfo(Conversions.ToString(schemaTable.Rows[i]["ColumnName"]), ((FbDbType)schemaTable.Rows[i]["ProviderType"]).ToString(), (Type)schemaTable.Rows[i]["DataType"], Conversions.ToInteger(schemaTable.Rows[i]["ColumnSize"])));
                                    }
                                }
                            }
                            catch (FbException ex)
                            {
                                // Firebird errors carry an error code, which is put into the text
                                // shown to the user.
                                errorString = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (Exception ex)
                            {
                                // Any other failure is logged in full, and only its message is
                                // shown.
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errorString = ex.Message;
                            }
                            finally
                            {
                                // Clean-up runs whether the read succeeded or not; each object is
                                // checked for null because the try may have stopped before
                                // creating it.
                                connStr = null;

                                if (conn != null)
                                {
                                    if (conn.State == ConnectionState.Open)
                                        conn.Close();
                                    conn.Dispose();
                                    conn = null;
                                }

                                if (command != null)
                                {
                                    command.Dispose();
                                    command = null;
                                }

                                if (dataReader != null)
                                {
                                    if (!dataReader.IsClosed)
                                        dataReader.Close();
                                    dataReader = null;
                                }

                                if (schemaTable != null)
                                {
                                    schemaTable.Dispose();
                                    schemaTable = null;
                                }
                            }

                            break;
                        }

                    // Same steps as the Firebird branch, using SqlClient classes and bracket
                    // quoting.
                    case DBMS.Microsoft_SQL_Server:
                        {
                            string connStr = null;
                            SqlConnection conn = null;
                            SqlCommand command = null;
                            SqlDataReader dataReader = null;
                            DataTable schemaTable = null;

                            try
                            {
                                // Create Connection

                                connStr = _dbConn.getConnectString();

                                // The connection is closed in finally whether or not the read
                                // succeeds.
                                conn = new SqlConnection(connStr);
                                conn.Open();

                                // Create SchemaOnly-DataReader
                                if (_dbConn.Schema != null && !string.Equals(_dbConn.Schema, string.Empty))
                                {
                                    // With a schema, the table is addressed as [schema].[table],
                                    // matching the query built by BuildSQLString.
                                    command = new SqlCommand("SELECT * FROM [" + _dbConn.Schema + "].[" + _dbConn.Table + "]", conn);
                                }
                                else
                                {
                                    command = new SqlCommand("SELECT * FROM [" + _dbConn.Table + "]", conn);
                                }
                                // Again only metadata is read, with no rows.
                                dataReader = command.ExecuteReader(CommandBehavior.SchemaOnly);

                                // Get SchemaTable
                                schemaTable = dataReader.GetSchemaTable();

                                if (schemaTable != null && schemaTable.Rows.Count > 0)
                                {
                                    // Get Fields
                                    int loopTo2 = schemaTable.Rows.Count - 1;
                                    for (int i = 0, loopTo3 = loopTo2; i <= loopTo3; i++)
                                    {
                                        // ProviderType becomes an SqlDbType name, such as the name
                                        // for an integer or text column.
                                        _list.Add(new FieldInfo(Conversions.ToString(schemaTable.Rows[i]["ColumnName"]), ((SqlDbType)schemaTable.Rows[i]["ProviderType"]).ToString(), (Type)schemaTable.Rows[i]["DataType"], Conversions.ToInteger(schemaTable.Rows[i]["ColumnSize"])));
                                    }
                                }
                            }
                            catch (SqlException ex)
                            {
                                // SQL Server errors include both the provider error code and the
                                // server error number.
                                errorString = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorNr: " + Conversions.ToString(ex.Number) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (Exception ex)
                            {
                                // Other failures are logged in full, and the message is shown.
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errorString = ex.Message;
                            }
                            finally
                            {
                                connStr = null;

                                if (conn != null)
                                {
                                    if (conn.State == ConnectionState.Open)
                                        conn.Close();
                                    conn.Dispose();
                                    conn = null;
                                }

                                if (command != null)
                                {
                                    command.Dispose();
                                    command = null;
                                }

                                if (dataReader != null)
                                {
                                    if (!dataReader.IsClosed)
                                        dataReader.Close();
                                    dataReader = null;
                                }

                                if (schemaTable != null)
                                {
                                    schemaTable.Dispose();
                                    schemaTable = null;
                                }
                            }

                            break;
                        }

                    // Same steps as the other branches, using the MySQL provider classes and
                    // backtick quoting.
                    case DBMS.MySQL:
                        {
                            string connStr = null;

                            MySqlConnection conn = null;
                            MySqlCommand command = null;
                            MySqlDataReader dataReader = null;
                            DataTable schemaTable = null;

                            try
                            {
                                // Create Connection
                                connStr = _dbConn.getConnectString();

                                // Creating the connection object does not contact the server; that
                                // happens in Open.
                                conn = new MySqlConnection(connStr);

                                try
                                {
                                    conn.Open();
                                }
                                catch (KeyNotFoundException ex)
                                {
                                }
                                catch (Exception ex)
                                {
                                }

                                // Create SchemaOnly-DataReader
                                command = new MySqlCommand("SELECT * FROM `" + _dbConn.Table + "`", conn);

                                // The reader call is wrapped separately; dataReader stays null if
                                // it throws.
                                try
                                {
                                    dataReader = command.ExecuteReader(CommandBehavior.SchemaOnly);
                                }                              
                                catch (Exception ex)
                                {
                                }

                                // Get SchemaTable
                                schemaTable = dataReader.GetSchemaTable();
                                                                                                      
                                // Column metadata from MySQL is copied the same way as for the
                                // other providers.
                                if (schemaTable != null && schemaTable.Rows.Count > 0)
                                {
                                    // Get Fieldnames
                                    int loopTo4 = schemaTable.Rows.Count - 1;
                                    for (int i = 0, loopTo5 = loopTo4; i <= loopTo5; i++)
                                    {
                                        // ProviderType is cast to MySqlDbType for its name.
                                        _list.Add(new FieldInfo(Conversions.ToString(schemaTable.Rows[i]["ColumnName"]), ((MySqlDbType)schemaTable.Rows[i]["ProviderType"]).ToString(), (Type)schemaTable.Rows[i]["DataType"], Conversions.ToInteger(schemaTable.Rows[i]["ColumnSize"])));
                                    }
                                }
                            }
                            catch (MySqlException ex)
                            {
                                // MySQL errors show the error code, the server error number and
                                // the message.
                                errorString = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorNr: " + Conversions.ToString(ex.Number) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (Exception ex)
                            {
                                // Other failures are logged in full, and the message is shown.
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errorString = ex.Message;
                            }
                            finally
                            {
                                connStr = null;

                                // Closing is wrapped in its own try, so an error while closing
                                // does not stop disposal.
                                if (conn != null)
                                {
                                    try
                                    {
                                        if (conn.State == ConnectionState.Open)
                                            conn.Close();
                                    }
                                    catch (Exception ex)
                                    {
                                    }

                                    conn.Dispose();
                                    conn = null;
                                }

                                if (command != null)
                                {
                                    command.Dispose();
                                    command = null;
                                }

                                if (dataReader != null)
                                {
                                    if (!dataReader.IsClosed)
                                        dataReader.Close();
                                    dataReader = null;
                                }

                                if (schemaTable != null)
                                {
                                    schemaTable.Dispose();
                                    schemaTable = null;
                                }
                            }

                            break;
                        }
                }

                // The message box is shown from this worker thread, before the bind is marshalled
                // to the UI thread.
                if (errorString != null && !string.Equals(errorString, string.Empty))
                {
                    Interaction.MsgBox(errorString, MsgBoxStyle.OkOnly);
                }

                // Always reached when _dbConn is set, even after an error, so the UI leaves the
                // wait state.
                OnBindData();
            }
        }

        /// <summary>
        /// Runs on the thread started by btnQuery_Click. It executes the current text box query
        /// with the provider's data adapter into _dataTable, shows any error and then binds the
        /// result through OnBindDataSet.
        /// </summary>
        private void GetData()
        {
            if (_dbConn != null)
            {
                // Collects the text of the first error raised in the branch; it stays null on
                // success.
                string errorString = null;
                
                switch (_dbConn.DBMS)
                {
                    case DBMS.Firebird:
                        {
                            string connStr = null;
                            
                            FbConnection conn = null;
                            FbDataAdapter adapter = null;

                            try
                            {
                                // Create Connection
                                connStr = _dbConn.getConnectString();

                                // ClearPool discards the pooled connections for this connection
                                // string, so the query runs on a freshly opened connection.
                                conn = new FbConnection(connStr);
                                FbConnection.ClearPool(conn);
                                // Opening fails with an FbException if the server cannot be
                                // reached or rejects the login.
                                conn.Open();

                                // Fill DataTable
                                adapter = new FbDataAdapter(txtSQLString.Text, conn);

                                // BeginLoadData turns off notifications, index upkeep and
                                // constraints while Fill adds rows; EndLoadData turns them back
                                // on.
                                _dataTable.BeginLoadData();
                                // Fill creates the columns from the result and adds its rows; the
                                // table was reset in btnQuery_Click, so no old columns remain.
                                adapter.Fill(_dataTable);
                                _dataTable.EndLoadData();
                            }
                            catch (FbException ex)
                            {
                                // Firebird errors report their error code and message.
                                errorString = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (Exception ex)
                            {
                                // Other failures are logged in full, and the message is shown.
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errorString = ex.Message;
                            }
                            finally
                            {
                                // Clean-up runs on success and on failure.
                                connStr = null;

                                if (conn != null)
                                {
                                    if (conn.State == ConnectionState.Open)
                                        conn.Close();
                                    conn.Dispose();
                                    conn = null;
                                }

                                if (adapter != null)
                                {
                                    adapter.Dispose();
                                    adapter = null;
                                }
                            }

                            break;
                        }

                    // Same steps as the Firebird branch, with SqlClient classes.
                    case DBMS.Microsoft_SQL_Server:
                        {
                            string connStr = null;
                            SqlConnection conn = null;
                            SqlDataAdapter adapter = null;

                            try
                            {
                                // Create Connection

                                connStr = _dbConn.getConnectString();

                                // The connect string comes from the DBConnection settings, as in
                                // GetConfiguration.
                                conn = new SqlConnection(connStr);
                                SqlConnection.ClearPool(conn);
                                conn.Open();

                                // Fill DataTable
                                adapter = new SqlDataAdapter(txtSQLString.Text, conn);

                                // Loading is bracketed the same way as in the Firebird branch.
                                _dataTable.BeginLoadData();
                                adapter.Fill(_dataTable);
                                _dataTable.EndLoadData();
                            }
                            catch (SqlException ex)
                            {
                                // SQL Server errors report the error code, the server error number
                                // and the message.
                                errorString = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorNr: " + Conversions.ToString(ex.Number) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (Exception ex)
                            {
                                // Other failures are logged in full, and the message is shown.
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errorString = ex.Message;
                            }
                            finally
                            {
                                connStr = null;

                                if (conn != null)
                                {
                                    if (conn.State == ConnectionState.Open)
                                        conn.Close();
                                    conn.Dispose();
                                    conn = null;
                                }

                                if (adapter != null)
                                {
                                    adapter.Dispose();
                                    adapter = null;
                                }
                            }

                            break;
                        }

                    // Same steps as the other branches, with MySQL provider classes.
                    case DBMS.MySQL:
                        {
                            string connStr = null;

                            MySqlConnection conn = null;
                            MySqlDataAdapter adapter = null;

                            try
                            {
                                // Create Connection

                                connStr = _dbConn.getConnectString();

                                // The pool is cleared and a new connection opened, as in the other
                                // branches.
                                conn = new MySqlConnection(connStr);
                                MySqlConnection.ClearPool(conn);
                                conn.Open();

                                // Fill DataTable
                                adapter = new MySqlDataAdapter(txtSQLString.Text, conn);

                                // Loading is bracketed the same way as in the other branches.
                                _dataTable.BeginLoadData();
                                adapter.Fill(_dataTable);
                                _dataTable.EndLoadData();
                            }
                            catch (MySqlException ex)
                            {
                                // MySQL errors report the error code, the server error number and
                                // the message.
                                errorString = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorNr: " + Conversions.ToString(ex.Number) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (Exception ex)
                            {
                                // Other failures are logged in full, and the message is shown.
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errorString = ex.Message;
                            }
                            finally
                            {
                                connStr = null;

                                if (conn != null)
                                {
                                    if (conn.State == ConnectionState.Open)
                                        conn.Close();
                                    conn.Dispose();
                                    conn = null;
                                }

                                if (adapter != null)
                                {
                                    adapter.Dispose();
                                    adapter = null;
                                }
                            }

                            break;
                        }
                }

                // After a failed query the table is still bound, empty or partly filled.
                if (errorString != null && !string.Equals(errorString, string.Empty))
                {
                    Interaction.MsgBox(errorString, MsgBoxStyle.Exclamation);
                }

                // Rebinds the grid on the UI thread and resets the cursor.
                OnBindDataSet();
            }
        }

        /// <summary>
        /// Returns the query text as last built or typed, since every text box change is copied
        /// into _selectString.
        /// </summary>
        public string GetSelectString()
        {
            return _selectString;
        }
        #endregion

        #region "BindingJobs"
        /// <summary>
        /// Invoke runs BindData on the thread that owns the form's handle and blocks the worker
        /// until it finishes. An exception, such as the form having been closed while the schema
        /// loaded, is swallowed so the background thread ends quietly.
        /// </summary>
        private void OnBindData()
        {
            try
            {
                {
                    EventHandler argfunction = this.BindData;
                    var _with1 = this;
                    _with1.Invoke(argfunction);
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Marshals BindDataSet to the UI thread the same way; exceptions are dropped for the same
        /// reason.
        /// </summary>
        private void OnBindDataSet()
        {
            try
            {
                {
                    EventHandler argfunction = this.BindDataSet;
                    var _with2 = this;
                    _with2.Invoke(argfunction);
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Runs on the UI thread after the schema load. It resets the cursor, ticks fields from the
        /// current query, binds _list to dgvSchema, translates the column headers and only then
        /// attaches the two edit handlers. Setting flags and binding therefore cannot trigger
        /// BuildSQLString and overwrite the starting query.
        /// </summary>
        private void BindData(object sender, EventArgs e)
        {
            try
            {
                // Show info
                this.Cursor = Cursors.Default;

                // Analyze SQLString
                AnalyzeSQLString(_selectString);

                // Bind Grid
                dgvSchema.DataSource = _list;

                // The grid's columns are generated from the FieldInfo properties when the list is
                // bound, so their header texts match the property names tested here.
                if (dgvSchema.Columns != null)
                {
                    if (dgvSchema.Columns.Count > 0)
                    {
                        int loopTo = dgvSchema.Columns.Count - 1;
                        for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i++)
                        {
                            // Header names are compared case-insensitively, and the matching ones
                            // are replaced by their translated captions.
                            if (string.Compare(dgvSchema.Columns[i].HeaderText, "Selected", true) == 0)
                            {
                                dgvSchema.Columns[i].HeaderText = GlobalFile.Language.GetString("*frmSQLConfiguration_clmSelected");
                            }
                            else if (string.Compare(dgvSchema.Columns[i].HeaderText, "FieldName", true) == 0)
                            {
                                dgvSchema.Columns[i].HeaderText = GlobalFile.Language.GetString("*frmSQLConfiguration_clmFieldName");
                            }
                            else if (string.Compare(dgvSchema.Columns[i].HeaderText, "FieldType", true) == 0)
                            {
                                dgvSchema.Columns[i].HeaderText = GlobalFile.Language.GetString("*frmSQLConfiguration_clmFieldType");
                            }
                            else if (string.Compare(dgvSchema.Columns[i].HeaderText, "Restriction", true) == 0)
                            {
                                dgvSchema.Columns[i].HeaderText = GlobalFile.Language.GetString("*frmSQLConfiguration_clmRestriction");
                            }
                        }
                    }
                }

                // Set Event
                dgvSchema.CellValueChanged += dgvSchema_CellValueChanged;
                // Attached here rather than in the Designer; FormClosing detaches both again.
                dgvSchema.CurrentCellDirtyStateChanged += dgvSchema_CurrentCellDirtyStateChanged;
            }
            catch (Exception ex)
            {
                // Binding errors are logged in full and shown as a warning message.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Runs on the UI thread after GetData and binds the freshly filled table, so dgvResult
        /// builds its columns from whatever the query returned.
        /// </summary>
        private void BindDataSet(object sender, EventArgs e)
        {
            try
            {
                // This binding replaces the null DataSource set in btnQuery_Click.
                dgvResult.DataSource = _dataTable;

                // Show info
                this.Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                // Binding errors are logged in full and shown as a warning message.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }
        #endregion

        #region "ButtonEvents"
        /// <summary>
        /// Ticks every field, then rebuilds the query, which with all fields ticked is SELECT *
        /// FROM the table. Clicking before the schema has loaded finds _list null, and the empty
        /// catch ignores that.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            try
            {
                int loopTo = _list.Count - 1;
                for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i++)
                {
                    if (_list[i] != null)
                    {
                        if (!_list[i].Selected)
                        {
                            _list[i].Selected = true;
                        }
                    }
                }

                BuildSQLString();
                // Refresh repaints the grid so the changed flags are shown.
                dgvSchema.Refresh();
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Flips each field's flag. For example, with fields A, B and C and only A ticked, B and C
        /// become ticked and the query lists [B], [C].
        /// </summary>
        private void btnInvertSelection_Click(object sender, EventArgs e)
        {
            try
            {
                int loopTo = _list.Count - 1;
                for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i++)
                {
                    if (_list[i] != null)
                    {
                        // Null entries are skipped.
                        _list[i].Selected = !_list[i].Selected;
                    }
                }

                BuildSQLString();
                dgvSchema.Refresh();
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Handling DataError stops DataGridView from showing its default error dialog for cells
        /// that cannot be formatted; such errors are dropped without a message.
        /// </summary>
        private void dgvResult_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
        }

        /// <summary>
        /// Keeps _selectString equal to the text box, covering both typing and the text set by
        /// BuildSQLString.
        /// </summary>
        private void txtSQLString_TextChanged(object sender, EventArgs e)
        {
            _selectString = txtSQLString.Text;
        }

        private void dgvResult_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
        }

        private void CheckBox1_CheckedChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Rebuilds the query so the TOP clause follows the new checked state; BuildSQLString adds
        /// it only while the checkbox is visible and checked.
        /// </summary>
        private void CheckBox1_Click(object sender, EventArgs e)
        {
            BuildSQLString();
        }
        #endregion
    }
}
