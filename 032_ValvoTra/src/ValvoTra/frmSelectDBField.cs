/*
 * Lists the project's database connections and, once one is picked, shows the columns its select
 * string uses so they can be dragged out as text. Selecting a connection stores it in _dbConn,
 * empties _list, disables the connection list and starts a background thread running
 * GetConfiguration. That thread reads the table's column schema through the Firebird, SQL Server
 * or MySQL client and adds each column with a LanneTec type to _list. It then calls OnBindData,
 * which runs BindData on the UI thread; BindData marks the columns named in the select string,
 * fills lstFields with them and enables the connection list again. Dragging from lstFields hands
 * out a "connection.field|type|length" string.
 */
using FirebirdSql.Data.FirebirdClient;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using MySql.Data.MySqlClient;
using System;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using VB = Microsoft.VisualBasic;

namespace ValvoTra
{
  [DesignerGenerated]
  public class frmSelectDBField : Form
  {
    private IContainer components;
    [AccessedThroughProperty("lstConnections")]
    private ListBox _lstConnections;
    [AccessedThroughProperty("lstFields")]
    private ListBox _lstFields;
    [AccessedThroughProperty("splitContainer")]
    private SplitContainer _splitContainer;
    [AccessedThroughProperty("grpConnections")]
    private GroupBox _grpConnections;
    [AccessedThroughProperty("grpFields")]
    private GroupBox _grpFields;
    [AccessedThroughProperty("btnClose")]
    private Button _btnClose;
    [AccessedThroughProperty("Label1")]
    private Label _Label1;
    /// <summary>
    /// Columns read for the current connection. The worker thread in GetConfiguration fills it,
    /// BindData reads it only after OnBindData has moved to the UI thread, and each new connection
    /// selection clears it.
    /// </summary>
    private BindingList<FieldInfo> _list;
    /// <summary>
    /// Connection last chosen in lstConnections. GetConfiguration, BindData and lstFields_MouseDown
    /// all read it, and no drag starts while it or its Name is null.
    /// </summary>
    private DBConnection _dbConn;
    private string _itemString;

    /// <summary>
    /// Form-level handlers are attached before InitializeComponent runs. The control handlers are
    /// attached by the property setters when InitializeComponent assigns each control.
    /// </summary>
    public frmSelectDBField()
    {
      this.HelpRequested += new HelpEventHandler(this.frmSelectDBField_HelpRequested);
      this.KeyUp += new KeyEventHandler(this.frmSelectDBField_KeyUp);
      this.FormClosing += new FormClosingEventHandler(this.frmSelectDBField_FormClosing);
      this.Load += new EventHandler(this.frmSelectDBField_Load);
      this.InitializeComponent();
    }

    /// <summary>
    ///   Overrides dispose to clean up the component list.
    /// </summary>
    [DebuggerNonUserCode]
    protected override void Dispose(bool disposing)
    {
      try
      {
        // components is disposed only on an explicit Dispose; base.Dispose sits in the finally so
        // it still runs if that call throws.
        if (!disposing || this.components == null)
          return;
        this.components.Dispose();
      }
      finally
      {
        base.Dispose(disposing);
      }
    }

    /// <summary>
    ///   Required method for Designer support - do not modify
    ///   the contents of this method with the code editor.
    /// </summary>
    [DebuggerStepThrough]
    private void InitializeComponent()
    {
      this.lstConnections = new ListBox();
      this.lstFields = new ListBox();
      this.splitContainer = new SplitContainer();
      this.grpConnections = new GroupBox();
      this.grpFields = new GroupBox();
      this.btnClose = new Button();
      this.Label1 = new Label();
      this.splitContainer.Panel1.SuspendLayout();
      this.splitContainer.Panel2.SuspendLayout();
      this.splitContainer.SuspendLayout();
      this.grpConnections.SuspendLayout();
      this.grpFields.SuspendLayout();
      this.SuspendLayout();
      this.lstConnections.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.lstConnections.FormattingEnabled = true;
      this.lstConnections.Location = new Point(9, 19);
      this.lstConnections.Name = "lstConnections";
      this.lstConnections.Size = new Size(141, 199);
      this.lstConnections.TabIndex = 2;
      this.lstFields.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.lstFields.FormattingEnabled = true;
      this.lstFields.Location = new Point(6, 19);
      this.lstFields.Name = "lstFields";
      this.lstFields.Size = new Size(304, 199);
      this.lstFields.TabIndex = 3;
      this.splitContainer.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.splitContainer.Location = new Point(0, 0);
      this.splitContainer.Name = "splitContainer";
      this.splitContainer.Panel1.Controls.Add((Control) this.grpConnections);
      this.splitContainer.Panel2.Controls.Add((Control) this.grpFields);
      this.splitContainer.Size = new Size(488, 252);
      this.splitContainer.SplitterDistance = 162;
      this.splitContainer.TabIndex = 4;
      this.splitContainer.TabStop = false;
      this.grpConnections.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.grpConnections.Controls.Add((Control) this.lstConnections);
      this.grpConnections.Location = new Point(3, 4);
      this.grpConnections.Name = "grpConnections";
      this.grpConnections.Size = new Size(156, 242);
      this.grpConnections.TabIndex = 3;
      this.grpConnections.TabStop = false;
      this.grpConnections.Text = "*frmDBConnections_grpConnections";
      this.grpFields.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.grpFields.Controls.Add((Control) this.lstFields);
      this.grpFields.Location = new Point(3, 4);
      this.grpFields.Name = "grpFields";
      this.grpFields.Size = new Size(316, 242);
      this.grpFields.TabIndex = 4;
      this.grpFields.TabStop = false;
      this.grpFields.Text = "*frmDBConnections_grpFields";
      this.btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
      this.btnClose.Location = new Point(371, 258);
      this.btnClose.Name = "btnClose";
      this.btnClose.Size = new Size(108, 29);
      this.btnClose.TabIndex = 16;
      this.btnClose.Text = "*btnClose";
      this.btnClose.UseVisualStyleBackColor = true;
      this.Label1.Location = new Point(2, 255);
      this.Label1.Name = "Label1";
      this.Label1.Size = new Size(363, 37);
      this.Label1.TabIndex = 17;
      this.Label1.Text = "...";
      this.AutoScaleDimensions = new SizeF(6f, 13f);
      this.AutoScaleMode = AutoScaleMode.Font;
      this.BackColor = Color.FromArgb(222, 222, 222);
      this.ClientSize = new Size(488, 290);
      this.Controls.Add((Control) this.btnClose);
      this.Controls.Add((Control) this.splitContainer);
      this.Controls.Add((Control) this.Label1);
      this.KeyPreview = true;
      this.MinimizeBox = false;
      this.MinimumSize = new Size(350, 250);
      this.Name = nameof (frmSelectDBField);
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.SizeGripStyle = SizeGripStyle.Hide;
      this.Text = "*frmSelectDBField";
      this.TopMost = true;
      this.splitContainer.Panel1.ResumeLayout(false);
      this.splitContainer.Panel2.ResumeLayout(false);
      this.splitContainer.ResumeLayout(false);
      this.grpConnections.ResumeLayout(false);
      this.grpFields.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    /// <summary>
    /// The setter moves the SelectedIndexChanged handler from the old control to the new one, so it
    /// stays attached once to whatever list the property holds. Assigning null only detaches it.
    /// </summary>
    internal virtual ListBox lstConnections
    {
      get
      {
        return this._lstConnections;
      }
      [MethodImpl(MethodImplOptions.Synchronized)] set
      {
        EventHandler eventHandler = new EventHandler(this.lstConnections_SelectedIndexChanged);
        if (this._lstConnections != null)
          this._lstConnections.SelectedIndexChanged -= eventHandler;
        this._lstConnections = value;
        if (this._lstConnections == null)
          return;
        this._lstConnections.SelectedIndexChanged += eventHandler;
      }
    }

    /// <summary>
    /// Same pattern as lstConnections, but it wires MouseDown, which starts the drag.
    /// </summary>
    internal virtual ListBox lstFields
    {
      get
      {
        return this._lstFields;
      }
      [MethodImpl(MethodImplOptions.Synchronized)] set
      {
        MouseEventHandler mouseEventHandler = new MouseEventHandler(this.lstFields_MouseDown);
        if (this._lstFields != null)
          this._lstFields.MouseDown -= mouseEventHandler;
        this._lstFields = value;
        if (this._lstFields == null)
          return;
        this._lstFields.MouseDown += mouseEventHandler;
      }
    }

    internal virtual SplitContainer splitContainer
    {
      get
      {
        return this._splitContainer;
      }
      [MethodImpl(MethodImplOptions.Synchronized)] set
      {
        this._splitContainer = value;
      }
    }

    internal virtual GroupBox grpConnections
    {
      get
      {
        return this._grpConnections;
      }
      [MethodImpl(MethodImplOptions.Synchronized)] set
      {
        this._grpConnections = value;
      }
    }

    internal virtual GroupBox grpFields
    {
      get
      {
        return this._grpFields;
      }
      [MethodImpl(MethodImplOptions.Synchronized)] set
      {
        this._grpFields = value;
      }
    }

    /// <summary>
    /// Wires btnClose_Click with the same detach-then-attach pattern.
    /// </summary>
    internal virtual Button btnClose
    {
      get
      {
        return this._btnClose;
      }
      [MethodImpl(MethodImplOptions.Synchronized)] set
      {
        EventHandler eventHandler = new EventHandler(this.btnClose_Click);
        if (this._btnClose != null)
          this._btnClose.Click -= eventHandler;
        this._btnClose = value;
        if (this._btnClose == null)
          return;
        this._btnClose.Click += eventHandler;
      }
    }

    internal virtual Label Label1
    {
      get
      {
        return this._Label1;
      }
      [MethodImpl(MethodImplOptions.Synchronized)] set
      {
        this._Label1 = value;
      }
    }

    public string ItemString
    {
      get
      {
        return this._itemString;
      }
    }

    /// <summary>
    /// Opens help for this form through GlobalFile.CallHelp with a fixed topic number.
    /// </summary>
    private void frmSelectDBField_HelpRequested(object sender, HelpEventArgs hlpevent)
    {
      GlobalFile.CallHelp((Form) this, 6347);
    }

    /// <summary>
    /// KeyPreview is set in InitializeComponent, so the form sees Escape even when one of the lists
    /// has focus. Marking the key handled keeps it from reaching that control.
    /// </summary>
    private void frmSelectDBField_KeyUp(object sender, KeyEventArgs e)
    {
      if (e.KeyCode != Keys.Escape)
        return;
      e.Handled = true;
      this.Close();
    }

    /// <summary>
    /// Saves the form state under the same empty key that frmSelectDBField_Load passes to
    /// LoadFormState.
    /// </summary>
    private void frmSelectDBField_FormClosing(object sender, FormClosingEventArgs e)
    {
      GlobalFile.SaveFormState((Form) this, "");
    }

    private void frmSelectDBField_Load(object sender, EventArgs e)
    {
      // Form state is restored first. The designer captions are then passed to Language.GetString
      // as keys and replaced by the returned text. Label1 is not translated, because BindData
      // later sets it to the select string. The connection list is filled last.
      GlobalFile.LoadFormState((Form) this, "");
      this.Text = GlobalFile.Language.GetString(this.Text);
      this.grpConnections.Text = GlobalFile.Language.GetString(this.grpConnections.Text);
      this.grpFields.Text = GlobalFile.Language.GetString(this.grpFields.Text);
      this.btnClose.Text = GlobalFile.Language.GetString(this.btnClose.Text);
      this.LoadConnections();
    }

    /// <summary>
    /// Runs on every selection change, including one made from code. A null selection or an item
    /// that is not a DBConnection is ignored.
    /// </summary>
    private void lstConnections_SelectedIndexChanged(object sender, EventArgs e)
    {
      try
      {
        if (this.lstConnections.SelectedItem == null || !(this.lstConnections.SelectedItem is DBConnection))
          return;
        this._dbConn = (DBConnection) this.lstConnections.SelectedItem;
        // Fields of the previously chosen connection are discarded before the worker adds the new
        // ones.
        if (this._list != null)
          this._list.Clear();
        else
          this._list = new BindingList<FieldInfo>();
        // Disabling the list keeps a second selection from starting another worker that would fill
        // the same _list. BindData enables it again once the worker has finished.
        this.lstConnections.Enabled = false;
        // A background thread does not keep the process alive if the application exits during a
        // slow connection attempt.
        new Thread(new ThreadStart(this.GetConfiguration))
        {
          IsBackground = true
        }.Start();
      }
      catch (Exception ex)
      {
        ProjectData.SetProjectError(ex);
        Exception ex2 = ex;
        // Starting the worker failed, so BindData will not run; the list is enabled here instead.
        this.lstConnections.Enabled = true;
        this.Cursor = Cursors.Default;
        GlobalFile.WriteToErrorLog(ex2.ToString());
        VB.Interaction.MsgBox(ex2.Message, MsgBoxStyle.Exclamation, null);
        ProjectData.ClearProjectError();
      }
    }

    /// <summary>
    /// Starts a drag only when the press lands on a FieldInfo item whose LanneTec type is
    /// non-empty. IndexFromPoint returns -1 for a point below the last item, and the range check
    /// rejects that.
    /// </summary>
    private void lstFields_MouseDown(object sender, MouseEventArgs e)
    {
      if (!(sender is ListBox) || this._dbConn == null || this._dbConn.Name == null)
        return;
      ListBox listBox = (ListBox) sender;
      int index = listBox.IndexFromPoint(e.X, e.Y);
      if (index >= 0 && index < listBox.Items.Count && (listBox.Items[index] != null && listBox.Items[index] is FieldInfo))
      {
        // The dragged field is read from lstFields.SelectedItem.
        FieldInfo fieldInfo = (FieldInfo) this.lstFields.SelectedItem;
        string lanneTecType = fieldInfo.GetLanneTecType();
        // The drag data is Name.FieldName|type|maxLength. For a connection named Sales, a field
        // Qty, a type string t and a maximum length of 10 it is "Sales.Qty|t|10". DoDragDrop
        // returns only when the drag operation ends.
        if (lanneTecType != null && VB.CompilerServices.Operators.CompareString(lanneTecType, string.Empty, false) != 0)
          listBox.DoDragDrop((object) (this._dbConn.Name + "." + fieldInfo.FieldName + "|" + lanneTecType + "|" + VB.CompilerServices.Conversions.ToString(fieldInfo.GetMaxLength())), DragDropEffects.All);
      }
    }

    /// <summary>
    /// Called from the worker thread. Invoke runs BindData on the thread that owns the form and
    /// waits for it to finish, so the two threads do not use _list at the same time. Any exception
    /// from Invoke is dropped silently, and BindData catches its own errors.
    /// </summary>
    private void OnBindData()
    {
      try
      {
        EventHandler eventHandler = new EventHandler(this.BindData);
        this.Invoke((Delegate) eventHandler);
      }
      catch (Exception ex)
      {
        ProjectData.SetProjectError(ex);
        ProjectData.ClearProjectError();
      }
    }

    /// <summary>
    /// Re-enables lstConnections before anything else, because the worker run began with it
    /// disabled. lstFields is emptied even when no columns were read, so a failed or empty read
    /// leaves the field list blank.
    /// </summary>
    private void BindData(object sender, EventArgs e)
    {
      try
      {
        this.lstConnections.Enabled = true;
        this._lstFields.Items.Clear();
        // A null connection, a null list or zero columns returns here with lstFields already empty
        // and Label1 unchanged.
        if (this._dbConn == null || this._list == null || this._list.Count <= 0)
          return;
        // AnalyzeSQLString sets Selected on the FieldInfo objects in _list. The loop below then
        // adds only those objects, in the order of the schema.
        this.AnalyzeSQLString(this._dbConn.SelectString);
        this.Label1.Text = this._dbConn.SelectString;
        int lastField = checked (this._list.Count - 1);
        for (int index = 0; index <= lastField; ++index)
        {
          if (this._list[index] != null && this._list[index].Selected)
            this.lstFields.Items.Add((object) this._list[index]);
        }
      }
      catch (Exception ex)
      {
        ProjectData.SetProjectError(ex);
        Exception ex2 = ex;
        GlobalFile.WriteToErrorLog(ex2.ToString());
        VB.Interaction.MsgBox(ex2.Message, MsgBoxStyle.Exclamation, null);
        ProjectData.ClearProjectError();
      }
    }

    private void btnClose_Click(object sender, EventArgs e)
    {
      this.Close();
    }

    /// <summary>
    /// Adds each non-null connection of the current project to lstConnections as the DBConnection
    /// object itself, which lstConnections_SelectedIndexChanged casts back. Any exception is
    /// discarded without a message, which can leave the list partly or fully empty.
    /// </summary>
    private void LoadConnections()
    {
      try
      {
        if (GlobalFile.glbProject.dbConnections == null || GlobalFile.glbProject.dbConnections.Count <= 0)
          return;
        int lastConnection = checked (GlobalFile.glbProject.dbConnections.Count - 1);
        for (int index = 0; index <= lastConnection; ++index)
        {
          if (GlobalFile.glbProject.dbConnections[index] != null)
            this.lstConnections.Items.Add((object) GlobalFile.glbProject.dbConnections[index]);
        }
      }
      catch (Exception ex)
      {
        ProjectData.SetProjectError(ex);
        ProjectData.ClearProjectError();
      }
    }

    /// <summary>
    /// Doubles every closing-quote character in the name, so it is read as a literal inside the
    /// quoted identifier. For the SQL Server table a]b the command becomes SELECT * FROM [a]]b]. A
    /// null name yields an empty string.
    /// </summary>
    private static string EscapeIdentifier(string name, string quote)
    {
      if (name == null)
        return string.Empty;
      return name.Replace(quote, quote + quote);
    }

    /// <summary>
    /// Runs on the worker thread. Each branch opens its own connection from getConnectString and
    /// runs SELECT * on the connection's Table with CommandBehavior.SchemaOnly, so only column
    /// metadata comes back. Each row of GetSchemaTable becomes a FieldInfo. Provider errors are
    /// turned into errorText along with their codes; other errors are also written to the error
    /// log.
    /// </summary>
    private void GetConfiguration()
    {
      if (this._dbConn == null)
        return;
      string errorText = null;
      // A DBMS value with no case here adds nothing and reports no error, so BindData shows an
      // empty field list.
      switch (this._dbConn.DBMS)
      {
        case DBMS.Firebird:
          string connectionString1 = null;
          FbConnection fbConnection = null;
          FbCommand fbCommand = null;
          FbDataReader fbDataReader = null;
          DataTable fbSchemaTable = null;
          try
          {
            connectionString1 = this._dbConn.getConnectString();
            fbConnection = new FbConnection(connectionString1);
            fbConnection.Open();
            // The table name is placed in double quotes, with any double quotes inside it doubled.
            fbCommand = new FbCommand("SELECT * FROM \"" + EscapeIdentifier(this._dbConn.Table, "\"") + "\"", fbConnection);
            fbDataReader = fbCommand.ExecuteReader(CommandBehavior.SchemaOnly);
            fbSchemaTable = fbDataReader.GetSchemaTable();
            // A null schema table or one with no rows adds nothing and is not treated as an error.
            if (fbSchemaTable != null && fbSchemaTable.Rows.Count > 0)
            {
              int lastRow = checked (fbSchemaTable.Rows.Count - 1);
              for (int index = 0; index <= lastRow; ++index)
              {
                // Each schema row describes one column. ProviderType is cast to the provider's own
                // type enum so its name, not the raw number, is stored. Only columns that map to a
                // non-empty LanneTec type are kept, so unmapped types never reach the list.
                FieldInfo fieldInfo = new FieldInfo(VB.CompilerServices.Conversions.ToString(fbSchemaTable.Rows[index]["ColumnName"]), ((FbDbType) fbSchemaTable.Rows[index]["ProviderType"]).ToString(), (Type) fbSchemaTable.Rows[index]["DataType"], VB.CompilerServices.Conversions.ToInteger(fbSchemaTable.Rows[index]["ColumnSize"]));
                string lanneTecType = fieldInfo.GetLanneTecType();
                if (lanneTecType != null && VB.CompilerServices.Operators.CompareString(lanneTecType, string.Empty, false) != 0)
                  this._list.Add(fieldInfo);
              }
              // Each break leaves the switch only after the finally block below has released the
              // objects.
              break;
            }
            break;
          }
          catch (FbException ex1)
          {
            ProjectData.SetProjectError((Exception) ex1);
            FbException fbException = ex1;
            // Firebird errors report only the error code and the message. The other two branches
            // also add the server error number.
            errorText = "ErrorCode: " + VB.CompilerServices.Conversions.ToString(fbException.ErrorCode) + "\r\nErrorMsg: " + fbException.Message;
            ProjectData.ClearProjectError();
            break;
          }
          catch (Exception ex2)
          {
            ProjectData.SetProjectError(ex2);
            Exception exception = ex2;
            // Only unexpected exceptions that are not provider exceptions are written to the error
            // log. Provider exceptions are shown to the user but not logged.
            GlobalFile.WriteToErrorLog(exception.ToString());
            errorText = exception.Message;
            ProjectData.ClearProjectError();
            break;
          }
          finally
          {
            // Runs on success and on every error path. It disposes whichever of the connection,
            // command, reader and schema table were created; any that are still null were never
            // created.
            connectionString1 = null;
            if (fbConnection != null)
            {
              if (fbConnection.State == ConnectionState.Open)
                fbConnection.Close();
              fbConnection.Dispose();
              fbConnection = null;
            }
            if (fbCommand != null)
            {
              fbCommand.Dispose();
              fbCommand = null;
            }
            if (fbDataReader != null)
            {
              if (!fbDataReader.IsClosed)
                fbDataReader.Close();
              fbDataReader = null;
            }
            if (fbSchemaTable != null)
            {
              fbSchemaTable.Dispose();
              fbSchemaTable = null;
            }
          }
        // Same steps as the Firebird branch, using SqlClient. The table name is put in brackets,
        // and any ] inside it is doubled.
        case DBMS.Microsoft_SQL_Server:
          string connectionString2 = null;
          SqlConnection cnnMSSQL = null;
          SqlCommand sqlCommand = null;
          SqlDataReader sqlDataReader = null;
          DataTable sqlSchemaTable = null;
          try
          {
            connectionString2 = this._dbConn.getConnectString();
            cnnMSSQL = new SqlConnection(connectionString2);
            cnnMSSQL.Open();
            sqlCommand = new SqlCommand("SELECT * FROM [" + EscapeIdentifier(this._dbConn.Table, "]") + "]", cnnMSSQL);
            sqlDataReader = sqlCommand.ExecuteReader(CommandBehavior.SchemaOnly);
            sqlSchemaTable = sqlDataReader.GetSchemaTable();
            if (sqlSchemaTable != null && sqlSchemaTable.Rows.Count > 0)
            {
              int lastRow = checked (sqlSchemaTable.Rows.Count - 1);
              for (int index = 0; index <= lastRow; ++index)
              {
                FieldInfo fieldInfo = new FieldInfo(VB.CompilerServices.Conversions.ToString(sqlSchemaTable.Rows[index]["ColumnName"]), ((SqlDbType) sqlSchemaTable.Rows[index]["ProviderType"]).ToString(), (Type) sqlSchemaTable.Rows[index]["DataType"], VB.CompilerServices.Conversions.ToInteger(sqlSchemaTable.Rows[index]["ColumnSize"]));
                string lanneTecType = fieldInfo.GetLanneTecType();
                if (lanneTecType != null && VB.CompilerServices.Operators.CompareString(lanneTecType, string.Empty, false) != 0)
                  this._list.Add(fieldInfo);
              }
              break;
            }
            break;
          }
          catch (SqlException ex1)
          {
            ProjectData.SetProjectError((Exception) ex1);
            SqlException sqlException = ex1;
            errorText = "ErrorCode: " + VB.CompilerServices.Conversions.ToString(sqlException.ErrorCode) + "\r\nErrorNr: " + VB.CompilerServices.Conversions.ToString(sqlException.Number) + "\r\nErrorMsg: " + sqlException.Message;
            ProjectData.ClearProjectError();
            break;
          }
          catch (Exception ex2)
          {
            ProjectData.SetProjectError(ex2);
            Exception exception = ex2;
            GlobalFile.WriteToErrorLog(exception.ToString());
            errorText = exception.Message;
            ProjectData.ClearProjectError();
            break;
          }
          finally
          {
            connectionString2 = null;
            if (cnnMSSQL != null)
            {
              if (cnnMSSQL.State == ConnectionState.Open)
                cnnMSSQL.Close();
              cnnMSSQL.Dispose();
              cnnMSSQL = null;
            }
            if (sqlCommand != null)
            {
              sqlCommand.Dispose();
              sqlCommand = null;
            }
            if (sqlDataReader != null)
            {
              if (!sqlDataReader.IsClosed)
                sqlDataReader.Close();
              sqlDataReader = null;
            }
            if (sqlSchemaTable != null)
            {
              sqlSchemaTable.Dispose();
              sqlSchemaTable = null;
            }
          }
        // Same steps again with the MySQL client. The table name is quoted in backticks, and any
        // backticks inside it are doubled.
        case DBMS.MySQL:
          string connectionString3 = null;
          MySqlConnection mySqlConnection = null;
          MySqlCommand mySqlCommand = null;
          MySqlDataReader mySqlDataReader = null;
          DataTable mySqlSchemaTable = null;
          try
          {
            connectionString3 = this._dbConn.getConnectString();
            mySqlConnection = new MySqlConnection(connectionString3);
            mySqlConnection.Open();
            mySqlCommand = new MySqlCommand("SELECT * FROM `" + EscapeIdentifier(this._dbConn.Table, "`") + "`", mySqlConnection);
            mySqlDataReader = mySqlCommand.ExecuteReader(CommandBehavior.SchemaOnly);
            mySqlSchemaTable = mySqlDataReader.GetSchemaTable();
            if (mySqlSchemaTable != null && mySqlSchemaTable.Rows.Count > 0)
            {
              int lastRow = checked (mySqlSchemaTable.Rows.Count - 1);
              for (int index = 0; index <= lastRow; ++index)
              {
                FieldInfo fieldInfo = new FieldInfo(VB.CompilerServices.Conversions.ToString(mySqlSchemaTable.Rows[index]["ColumnName"]), ((MySqlDbType) mySqlSchemaTable.Rows[index]["ProviderType"]).ToString(), (Type) mySqlSchemaTable.Rows[index]["DataType"], VB.CompilerServices.Conversions.ToInteger(mySqlSchemaTable.Rows[index]["ColumnSize"]));
                string lanneTecType = fieldInfo.GetLanneTecType();
                if (lanneTecType != null && VB.CompilerServices.Operators.CompareString(lanneTecType, string.Empty, false) != 0)
                  this._list.Add(fieldInfo);
              }
              break;
            }
            break;
          }
          catch (MySqlException ex1)
          {
            ProjectData.SetProjectError((Exception) ex1);
            MySqlException mySqlException = ex1;
            errorText = "ErrorCode: " + VB.CompilerServices.Conversions.ToString(mySqlException.ErrorCode) + "\r\nErrorNr: " + VB.CompilerServices.Conversions.ToString(mySqlException.Number) + "\r\nErrorMsg: " + mySqlException.Message;
            ProjectData.ClearProjectError();
            break;
          }
          catch (Exception ex2)
          {
            ProjectData.SetProjectError(ex2);
            Exception exception = ex2;
            GlobalFile.WriteToErrorLog(exception.ToString());
            errorText = exception.Message;
            ProjectData.ClearProjectError();
            break;
          }
          finally
          {
            connectionString3 = null;
            if (mySqlConnection != null)
            {
              if (mySqlConnection.State == ConnectionState.Open)
                mySqlConnection.Close();
              mySqlConnection.Dispose();
              mySqlConnection = null;
            }
            if (mySqlCommand != null)
            {
              mySqlCommand.Dispose();
              mySqlCommand = null;
            }
            if (mySqlDataReader != null)
            {
              if (!mySqlDataReader.IsClosed)
                mySqlDataReader.Close();
              mySqlDataReader = null;
            }
            if (mySqlSchemaTable != null)
            {
              mySqlSchemaTable.Dispose();
              mySqlSchemaTable = null;
            }
          }
      }
      // errorText is only non-empty when one of the catch blocks ran, so a failed read shows the error
      // with the table and query for context and the field list is emptied. The message box
      // is raised from the worker thread.
      if (errorText != null && VB.CompilerServices.Operators.CompareString(errorText, string.Empty, false) != 0)
      {
        if (this._dbConn.Table != null && this._dbConn.Table.Length > 0)
          errorText = errorText + "\r\n\r\nTable = " + this._dbConn.Table;
        if (this._dbConn.SelectString != null && this._dbConn.SelectString.Length > 0)
          errorText = errorText + "\r\n\r\n" + this._dbConn.SelectString;
        VB.Interaction.MsgBox(errorText, MsgBoxStyle.OkOnly, null);
        this._list.Clear();
        // Both outcomes end in OnBindData, which is what re-enables lstConnections after a
        // finished read. After a failure it shows an empty field list.
        this.OnBindData();
      }
      else
        this.OnBindData();
    }

    /// <summary>
    /// Marks the fields of _list used by the select string by setting FieldInfo.Selected. A select
    /// list that contains *, or a null or empty sqlString, marks every field. Otherwise the list is
    /// split on commas and each part is matched to a field name. This method never sets Selected to
    /// false. Errors are logged and shown in a message box.
    /// </summary>
    private void AnalyzeSQLString(string sqlString)
    {
      string selectList = null;
      string[] columnNames = null;
      string columnName = null;
      char[] quoteChars = null;
      try
      {
        if (sqlString != null && VB.CompilerServices.Operators.CompareString(sqlString, string.Empty, false) != 0)
        {
          if (this._list != null && this._list.Count > 0)
          {
            // Finds the select list between SELECT and FROM. For "SELECT a, b FROM t", listStart = 0 +
            // 6 = 6 and listEnd = 12 - 1 = 11, so the text is " a, b", which becomes "A, B". Without
            // a FROM, listEnd is -2, so no column is marked.
            int listStart = checked (sqlString.IndexOf("SELECT", StringComparison.InvariantCultureIgnoreCase) + 6);
            int listEnd = checked (sqlString.IndexOf("FROM", StringComparison.InvariantCultureIgnoreCase) - 1);
            if (listEnd > listStart)
            {
              // The select list is upper-cased. Field names are compared case-insensitively below,
              // so this does not change which fields match.
              selectList = sqlString.Substring(listStart, checked (listEnd - listStart)).Trim().ToUpper();
              if (VB.CompilerServices.Operators.CompareString(selectList, string.Empty, false) != 0)
              {
                // InStr is 1-based and returns 0 when the text is absent. Any * anywhere in the
                // select list, even one inside an expression, therefore selects every field.
                if (VB.Strings.InStr(1, selectList, "*", VB.CompareMethod.Binary) > 0)
                {
                  int lastField = checked (this._list.Count - 1);
                  for (int index = 0; index <= lastField; ++index)
                  {
                    if (this._list[index] != null)
                      this._list[index].Selected = true;
                  }
                }
                else
                {
                  // For "TOP 10 [A], [B]" (15 characters) the first [ is at position 8, so Right
                  // keeps the last 15 - 8 + 1 = 8 characters, "[A], [B]". With no [ present,
                  // bracketPos is 0 and Right returns the whole string, so a part such as "TOP 10
                  // A" stays as it is and matches no field.
                  if (selectList.StartsWith("TOP") || selectList.StartsWith("LAST"))
                  {
                    int bracketPos = VB.Strings.InStr(1, selectList, "[", VB.CompareMethod.Binary);
                    if (listEnd > bracketPos)
                      selectList = VB.Strings.Right(selectList, checked (selectList.Length - bracketPos + 1));
                  }
                  columnNames = selectList.Split(',');
                  if (columnNames != null && columnNames.Length > 0)
                  {
                    // Trims backticks, single quotes, brackets and double quotes from both ends of
                    // each part.
                    quoteChars = new char[6]
                    {
                      '`',
                      '`',
                      '\'',
                      '[',
                      ']',
                      '"'
                    };
                    int lastPart = checked (columnNames.Length - 1);
                    int partIndex = 0;
                    while (partIndex <= lastPart)
                    {
                      if (columnNames[partIndex] != null && VB.CompilerServices.Operators.CompareString(columnNames[partIndex], string.Empty, false) != 0)
                      {
                        // The part " [QTY]" becomes "[QTY]" after Trim and "QTY" after the quotes
                        // are trimmed, which matches a field named Qty. A part that still holds an
                        // alias or an expression matches no field.
                        columnName = columnNames[partIndex].Trim().Trim(quoteChars);
                        int lastField = checked (this._list.Count - 1);
                        for (int fieldIndex = 0; fieldIndex <= lastField; ++fieldIndex)
                        {
                          // Only the first field with that name is marked, because the inner loop
                          // stops at the first match.
                          if (this._list[fieldIndex] != null && this._list[fieldIndex].FieldName != null && string.Compare(this._list[fieldIndex].FieldName, columnName, true) == 0)
                          {
                            this._list[fieldIndex].Selected = true;
                            break;
                          }
                        }
                      }
                      checked { ++partIndex; }
                    }
                  }
                }
              }
            }
          }
        }
        else
        {
          // With no select string every field is selected, so BindData lists all columns read from
          // the table. BindData calls this method only when _list is non-empty, and this branch
          // relies on that.
          int lastField = checked (this._list.Count - 1);
          for (int index = 0; index <= lastField; ++index)
          {
            if (this._list[index] != null)
              this._list[index].Selected = true;
          }
        }
      }
      catch (Exception ex)
      {
        ProjectData.SetProjectError(ex);
        Exception ex2 = ex;
        GlobalFile.WriteToErrorLog(ex2.ToString());
        VB.Interaction.MsgBox(ex2.Message, MsgBoxStyle.Exclamation, null);
        ProjectData.ClearProjectError();
      }
      finally
      {
        selectList = null;
        columnNames = null;
        columnName = null;
        quoteChars = null;
      }
    }
  }
}
