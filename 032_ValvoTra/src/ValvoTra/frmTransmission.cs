/*
 * Builds a WinForms dialog with two group boxes: a device group where the user picks a target
 * system and chooses FTP mode (server, port, user, password) or folder mode (path and browse
 * button), and an administration group of buttons. When the form loads, the texts of the form and
 * its controls are replaced through GlobalFile.Language.GetString, then loadVTP runs. The rdbFTP
 * and rdbFolder property setters attach ModeChanged to both radio buttons, so every mode switch
 * re-evaluates which inputs are enabled. Folder mode also disables the whole administration group.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmTransmission : System.Windows.Forms.Form
	{

		/// <summary>
		/// Load is subscribed before InitializeComponent, but it only fires when the form is first
		/// shown, so the handler always finds the controls already created.
		/// </summary>
		public frmTransmission()
		{
			Load += frmTransmission_Load;
			InitializeComponent();
		}

		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// The finally block makes sure base.Dispose runs even if disposing the component
			// container throws. The null check covers the case where no container was ever
			// created.
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		//Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Assigning rdbFTP and rdbFolder through their properties attaches ModeChanged. Setting
		/// rdbFTP.Checked to true therefore runs ModeChanged during this method. That works only
		/// because every control ModeChanged touches has already been created by then. btnFolder
		/// and txtFolder start disabled, which matches the initial FTP mode. The control texts set
		/// here are later passed to the language lookup on load.
		/// </summary>
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.grpDevice = new System.Windows.Forms.GroupBox();
			this.btnIPList = new System.Windows.Forms.Button();
			this.btnFolder = new System.Windows.Forms.Button();
			this.rdbFolder = new System.Windows.Forms.RadioButton();
			this.lblPassword = new System.Windows.Forms.Label();
			this.txtFolder = new System.Windows.Forms.TextBox();
			this.lblUser = new System.Windows.Forms.Label();
			this.rdbFTP = new System.Windows.Forms.RadioButton();
			this.lblPort = new System.Windows.Forms.Label();
			this.lblFTPServer = new System.Windows.Forms.Label();
			this.txtFTP_Password = new System.Windows.Forms.TextBox();
			this.cmbFTP_User = new System.Windows.Forms.ComboBox();
			this.cmbFTP_Port = new System.Windows.Forms.ComboBox();
			this.cmbFTP_Server = new System.Windows.Forms.ComboBox();
			this.lblZielsystem = new System.Windows.Forms.Label();
			this.cmbZielsysteme = new System.Windows.Forms.ComboBox();
			this.btnStartCALROZO = new System.Windows.Forms.Button();
			this.btnKillCALROZO = new System.Windows.Forms.Button();
			this.Button3 = new System.Windows.Forms.Button();
			this.Button2 = new System.Windows.Forms.Button();
			this.ButtonSysadmin = new System.Windows.Forms.Button();
			this.grpAdministration = new System.Windows.Forms.GroupBox();
			this.grpDevice.SuspendLayout();
			this.grpAdministration.SuspendLayout();
			this.SuspendLayout();
			//
			//grpDevice
			//
			this.grpDevice.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.grpDevice.Controls.Add(this.btnIPList);
			this.grpDevice.Controls.Add(this.btnFolder);
			this.grpDevice.Controls.Add(this.rdbFolder);
			this.grpDevice.Controls.Add(this.lblPassword);
			this.grpDevice.Controls.Add(this.txtFolder);
			this.grpDevice.Controls.Add(this.lblUser);
			this.grpDevice.Controls.Add(this.rdbFTP);
			this.grpDevice.Controls.Add(this.lblPort);
			this.grpDevice.Controls.Add(this.lblFTPServer);
			this.grpDevice.Controls.Add(this.txtFTP_Password);
			this.grpDevice.Controls.Add(this.cmbFTP_User);
			this.grpDevice.Controls.Add(this.cmbFTP_Port);
			this.grpDevice.Controls.Add(this.cmbFTP_Server);
			this.grpDevice.Controls.Add(this.lblZielsystem);
			this.grpDevice.Controls.Add(this.cmbZielsysteme);
			this.grpDevice.Location = new System.Drawing.Point(12, 12);
			this.grpDevice.Name = "grpDevice";
			this.grpDevice.Size = new System.Drawing.Size(493, 179);
			this.grpDevice.TabIndex = 3;
			this.grpDevice.TabStop = false;
			this.grpDevice.Text = "*frmGetFromDevice_grpDevice";
			//
			//btnIPList
			//
			this.btnIPList.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnIPList.Location = new System.Drawing.Point(457, 22);
			this.btnIPList.Name = "btnIPList";
			this.btnIPList.Size = new System.Drawing.Size(29, 20);
			this.btnIPList.TabIndex = 128;
			this.btnIPList.Text = "...";
			this.btnIPList.UseVisualStyleBackColor = true;
			//
			//btnFolder
			//
			this.btnFolder.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.btnFolder.Enabled = false;
			this.btnFolder.Location = new System.Drawing.Point(457, 151);
			this.btnFolder.Name = "btnFolder";
			this.btnFolder.Size = new System.Drawing.Size(29, 20);
			this.btnFolder.TabIndex = 23;
			this.btnFolder.Text = "...";
			this.btnFolder.UseVisualStyleBackColor = true;
			//
			//rdbFolder
			//
			this.rdbFolder.Location = new System.Drawing.Point(24, 129);
			this.rdbFolder.Name = "rdbFolder";
			this.rdbFolder.Size = new System.Drawing.Size(90, 17);
			this.rdbFolder.TabIndex = 21;
			this.rdbFolder.Text = "*frmTransmission_Folder";
			this.rdbFolder.UseVisualStyleBackColor = true;
			//
			//lblPassword
			//
			this.lblPassword.Location = new System.Drawing.Point(269, 106);
			this.lblPassword.Name = "lblPassword";
			this.lblPassword.Size = new System.Drawing.Size(62, 15);
			this.lblPassword.TabIndex = 19;
			this.lblPassword.Text = "*frmSendToDevice_FTPPass";
			this.lblPassword.TextAlign = System.Drawing.ContentAlignment.TopRight;
			//
			//txtFolder
			//
			this.txtFolder.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.txtFolder.Enabled = false;
			this.txtFolder.Location = new System.Drawing.Point(46, 152);
			this.txtFolder.Name = "txtFolder";
			this.txtFolder.Size = new System.Drawing.Size(407, 20);
			this.txtFolder.TabIndex = 22;
			//
			//lblUser
			//
			this.lblUser.Location = new System.Drawing.Point(45, 105);
			this.lblUser.Name = "lblUser";
			this.lblUser.Size = new System.Drawing.Size(62, 15);
			this.lblUser.TabIndex = 18;
			this.lblUser.Text = "*frmSendToDevice_FTPUser";
			this.lblUser.TextAlign = System.Drawing.ContentAlignment.TopRight;
			//
			//rdbFTP
			//
			this.rdbFTP.Checked = true;
			this.rdbFTP.Location = new System.Drawing.Point(24, 49);
			this.rdbFTP.Name = "rdbFTP";
			this.rdbFTP.Size = new System.Drawing.Size(90, 17);
			this.rdbFTP.TabIndex = 20;
			this.rdbFTP.TabStop = true;
			this.rdbFTP.Text = "*frmTransmission_FTP";
			this.rdbFTP.UseVisualStyleBackColor = true;
			//
			//lblPort
			//
			this.lblPort.Location = new System.Drawing.Point(269, 76);
			this.lblPort.Name = "lblPort";
			this.lblPort.Size = new System.Drawing.Size(62, 15);
			this.lblPort.TabIndex = 17;
			this.lblPort.Text = "Port";
			this.lblPort.TextAlign = System.Drawing.ContentAlignment.TopRight;
			//
			//lblFTPServer
			//
			this.lblFTPServer.Location = new System.Drawing.Point(43, 76);
			this.lblFTPServer.Name = "lblFTPServer";
			this.lblFTPServer.Size = new System.Drawing.Size(62, 15);
			this.lblFTPServer.TabIndex = 16;
			this.lblFTPServer.Text = "*frmSendToDevice_FTPServer";
			this.lblFTPServer.TextAlign = System.Drawing.ContentAlignment.TopRight;
			//
			//txtFTP_Password
			//
			this.txtFTP_Password.Location = new System.Drawing.Point(337, 103);
			this.txtFTP_Password.Name = "txtFTP_Password";
			this.txtFTP_Password.Size = new System.Drawing.Size(148, 20);
			this.txtFTP_Password.TabIndex = 0;
			this.txtFTP_Password.Text = "admin";
			this.txtFTP_Password.UseSystemPasswordChar = true;
			//
			//cmbFTP_User
			//
			this.cmbFTP_User.FormattingEnabled = true;
			this.cmbFTP_User.Location = new System.Drawing.Point(111, 102);
			this.cmbFTP_User.Name = "cmbFTP_User";
			this.cmbFTP_User.Size = new System.Drawing.Size(148, 21);
			this.cmbFTP_User.TabIndex = 13;
			//
			//cmbFTP_Port
			//
			this.cmbFTP_Port.FormattingEnabled = true;
			this.cmbFTP_Port.Location = new System.Drawing.Point(337, 73);
			this.cmbFTP_Port.Name = "cmbFTP_Port";
			this.cmbFTP_Port.Size = new System.Drawing.Size(148, 21);
			this.cmbFTP_Port.TabIndex = 13;
			//
			//cmbFTP_Server
			//
			this.cmbFTP_Server.FormattingEnabled = true;
			this.cmbFTP_Server.Items.AddRange(new object[] { "10.0.0.1" });
			this.cmbFTP_Server.Location = new System.Drawing.Point(111, 73);
			this.cmbFTP_Server.Name = "cmbFTP_Server";
			this.cmbFTP_Server.Size = new System.Drawing.Size(148, 21);
			this.cmbFTP_Server.TabIndex = 6;
			//
			//lblZielsystem
			//
			this.lblZielsystem.Location = new System.Drawing.Point(6, 25);
			this.lblZielsystem.Name = "lblZielsystem";
			this.lblZielsystem.Size = new System.Drawing.Size(62, 15);
			this.lblZielsystem.TabIndex = 13;
			this.lblZielsystem.Text = "*Project_Properties_TargetDevice";
			//
			//cmbZielsysteme
			//
			this.cmbZielsysteme.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.cmbZielsysteme.DropDownHeight = 550;
			this.cmbZielsysteme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbZielsysteme.DropDownWidth = 274;
			this.cmbZielsysteme.FormattingEnabled = true;
			this.cmbZielsysteme.IntegralHeight = false;
			this.cmbZielsysteme.Location = new System.Drawing.Point(72, 22);
			this.cmbZielsysteme.Name = "cmbZielsysteme";
			this.cmbZielsysteme.Size = new System.Drawing.Size(381, 21);
			this.cmbZielsysteme.TabIndex = 12;
			//
			//btnStartCALROZO
			//
			this.btnStartCALROZO.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.btnStartCALROZO.Location = new System.Drawing.Point(12, 20);
			this.btnStartCALROZO.Name = "btnStartCALROZO";
			this.btnStartCALROZO.Size = new System.Drawing.Size(124, 23);
			this.btnStartCALROZO.TabIndex = 9;
			this.btnStartCALROZO.Text = "*frmSendToDevice_btnStartCALROZO";
			this.btnStartCALROZO.UseVisualStyleBackColor = true;
			//
			//btnKillCALROZO
			//
			this.btnKillCALROZO.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.btnKillCALROZO.Location = new System.Drawing.Point(12, 47);
			this.btnKillCALROZO.Name = "btnKillCALROZO";
			this.btnKillCALROZO.Size = new System.Drawing.Size(124, 23);
			this.btnKillCALROZO.TabIndex = 8;
			this.btnKillCALROZO.Text = "*frmSendToDevice_btnKillCALROZO";
			this.btnKillCALROZO.UseVisualStyleBackColor = true;
			//
			//Button3
			//
			this.Button3.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.Button3.Location = new System.Drawing.Point(12, 148);
			this.Button3.Name = "Button3";
			this.Button3.Size = new System.Drawing.Size(124, 23);
			this.Button3.TabIndex = 15;
			this.Button3.Text = "*ButtonRemoteDisplay";
			this.Button3.UseVisualStyleBackColor = true;
			//
			//Button2
			//
			this.Button2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.Button2.Location = new System.Drawing.Point(12, 119);
			this.Button2.Name = "Button2";
			this.Button2.Size = new System.Drawing.Size(124, 23);
			this.Button2.TabIndex = 14;
			this.Button2.Text = "*ButtonRemoteadmin";
			this.Button2.UseVisualStyleBackColor = true;
			//
			//ButtonSysadmin
			//
			this.ButtonSysadmin.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.ButtonSysadmin.Location = new System.Drawing.Point(12, 90);
			this.ButtonSysadmin.Name = "ButtonSysadmin";
			this.ButtonSysadmin.Size = new System.Drawing.Size(124, 23);
			this.ButtonSysadmin.TabIndex = 13;
			this.ButtonSysadmin.Text = "*ButtonSysadmin";
			this.ButtonSysadmin.UseVisualStyleBackColor = true;
			//
			//grpAdministration
			//
			this.grpAdministration.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.grpAdministration.Controls.Add(this.btnStartCALROZO);
			this.grpAdministration.Controls.Add(this.btnKillCALROZO);
			this.grpAdministration.Controls.Add(this.Button3);
			this.grpAdministration.Controls.Add(this.Button2);
			this.grpAdministration.Controls.Add(this.ButtonSysadmin);
			this.grpAdministration.Location = new System.Drawing.Point(511, 12);
			this.grpAdministration.Name = "grpAdministration";
			this.grpAdministration.Size = new System.Drawing.Size(142, 179);
			this.grpAdministration.TabIndex = 16;
			this.grpAdministration.TabStop = false;
			this.grpAdministration.Text = "*frmTransmission_grpAdministration";
			//
			//frmTransmission
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(665, 516);
			this.Controls.Add(this.grpAdministration);
			this.Controls.Add(this.grpDevice);
			this.MinimizeBox = false;
			this.Name = "frmTransmission";
			this.ShowInTaskbar = false;
			this.Text = "frmTransmission";
			this.grpDevice.ResumeLayout(false);
			this.grpDevice.PerformLayout();
			this.grpAdministration.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		[AccessedThroughProperty("grpDevice")]
		private System.Windows.Forms.GroupBox _grpDevice;

		/// <summary>
		/// Every control property follows this pattern. The getter returns the backing field. The
		/// setter is marked Synchronized, so assignments lock on the form instance.
		/// </summary>
		internal virtual System.Windows.Forms.GroupBox grpDevice
		{
			get
			{
				return _grpDevice;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_grpDevice = value;
			}
		}

		[AccessedThroughProperty("btnStartCALROZO")]
		private System.Windows.Forms.Button _btnStartCALROZO;

		internal virtual System.Windows.Forms.Button btnStartCALROZO
		{
			get
			{
				return _btnStartCALROZO;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_btnStartCALROZO = value;
			}
		}

		[AccessedThroughProperty("btnKillCALROZO")]
		private System.Windows.Forms.Button _btnKillCALROZO;

		internal virtual System.Windows.Forms.Button btnKillCALROZO
		{
			get
			{
				return _btnKillCALROZO;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_btnKillCALROZO = value;
			}
		}

		[AccessedThroughProperty("Button3")]
		private System.Windows.Forms.Button _Button3;

		internal virtual System.Windows.Forms.Button Button3
		{
			get
			{
				return _Button3;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Button3 = value;
			}
		}

		[AccessedThroughProperty("Button2")]
		private System.Windows.Forms.Button _Button2;

		internal virtual System.Windows.Forms.Button Button2
		{
			get
			{
				return _Button2;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Button2 = value;
			}
		}

		[AccessedThroughProperty("ButtonSysadmin")]
		private System.Windows.Forms.Button _ButtonSysadmin;

		internal virtual System.Windows.Forms.Button ButtonSysadmin
		{
			get
			{
				return _ButtonSysadmin;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_ButtonSysadmin = value;
			}
		}

		[AccessedThroughProperty("cmbFTP_Port")]
		private System.Windows.Forms.ComboBox _cmbFTP_Port;

		internal virtual System.Windows.Forms.ComboBox cmbFTP_Port
		{
			get
			{
				return _cmbFTP_Port;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_cmbFTP_Port = value;
			}
		}

		[AccessedThroughProperty("txtFTP_Password")]
		private System.Windows.Forms.TextBox _txtFTP_Password;

		internal virtual System.Windows.Forms.TextBox txtFTP_Password
		{
			get
			{
				return _txtFTP_Password;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtFTP_Password = value;
			}
		}

		[AccessedThroughProperty("cmbFTP_User")]
		private System.Windows.Forms.ComboBox _cmbFTP_User;

		internal virtual System.Windows.Forms.ComboBox cmbFTP_User
		{
			get
			{
				return _cmbFTP_User;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_cmbFTP_User = value;
			}
		}

		[AccessedThroughProperty("cmbFTP_Server")]
		private System.Windows.Forms.ComboBox _cmbFTP_Server;

		internal virtual System.Windows.Forms.ComboBox cmbFTP_Server
		{
			get
			{
				return _cmbFTP_Server;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_cmbFTP_Server = value;
			}
		}

		[AccessedThroughProperty("lblZielsystem")]
		private System.Windows.Forms.Label _lblZielsystem;

		internal virtual System.Windows.Forms.Label lblZielsystem
		{
			get
			{
				return _lblZielsystem;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblZielsystem = value;
			}
		}

		[AccessedThroughProperty("cmbZielsysteme")]
		private System.Windows.Forms.ComboBox _cmbZielsysteme;

		internal virtual System.Windows.Forms.ComboBox cmbZielsysteme
		{
			get
			{
				return _cmbZielsysteme;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_cmbZielsysteme = value;
			}
		}

		[AccessedThroughProperty("lblPassword")]
		private System.Windows.Forms.Label _lblPassword;

		internal virtual System.Windows.Forms.Label lblPassword
		{
			get
			{
				return _lblPassword;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblPassword = value;
			}
		}

		[AccessedThroughProperty("lblUser")]
		private System.Windows.Forms.Label _lblUser;

		internal virtual System.Windows.Forms.Label lblUser
		{
			get
			{
				return _lblUser;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblUser = value;
			}
		}

		[AccessedThroughProperty("lblPort")]
		private System.Windows.Forms.Label _lblPort;

		internal virtual System.Windows.Forms.Label lblPort
		{
			get
			{
				return _lblPort;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblPort = value;
			}
		}

		[AccessedThroughProperty("lblFTPServer")]
		private System.Windows.Forms.Label _lblFTPServer;

		internal virtual System.Windows.Forms.Label lblFTPServer
		{
			get
			{
				return _lblFTPServer;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblFTPServer = value;
			}
		}

		[AccessedThroughProperty("rdbFolder")]
		private System.Windows.Forms.RadioButton _rdbFolder;

		internal virtual System.Windows.Forms.RadioButton rdbFolder
		{
			get
			{
				return _rdbFolder;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The old control's CheckedChanged handler is removed before the field is
				// replaced. This keeps a replaced radio button from still calling ModeChanged.
				// Assigning null is allowed and simply leaves nothing subscribed.
				EventHandler __rdbFolder_CheckedChanged = ModeChanged;
				if (_rdbFolder != null)
				{
					_rdbFolder.CheckedChanged -= __rdbFolder_CheckedChanged;
				}
				_rdbFolder = value;
				if (_rdbFolder != null)
				{
					_rdbFolder.CheckedChanged += __rdbFolder_CheckedChanged;
				}
			}
		}

		[AccessedThroughProperty("rdbFTP")]
		private System.Windows.Forms.RadioButton _rdbFTP;

		internal virtual System.Windows.Forms.RadioButton rdbFTP
		{
			get
			{
				return _rdbFTP;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// This is the same swap as for rdbFolder. Both radio buttons share ModeChanged, so
				// either one changing re-evaluates the whole form state.
				EventHandler __rdbFTP_CheckedChanged = ModeChanged;
				if (_rdbFTP != null)
				{
					_rdbFTP.CheckedChanged -= __rdbFTP_CheckedChanged;
				}
				_rdbFTP = value;
				if (_rdbFTP != null)
				{
					_rdbFTP.CheckedChanged += __rdbFTP_CheckedChanged;
				}
			}
		}

		[AccessedThroughProperty("btnFolder")]
		private System.Windows.Forms.Button _btnFolder;

		internal virtual System.Windows.Forms.Button btnFolder
		{
			get
			{
				return _btnFolder;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_btnFolder = value;
			}
		}

		[AccessedThroughProperty("txtFolder")]
		private System.Windows.Forms.TextBox _txtFolder;

		internal virtual System.Windows.Forms.TextBox txtFolder
		{
			get
			{
				return _txtFolder;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtFolder = value;
			}
		}

		[AccessedThroughProperty("grpAdministration")]
		private System.Windows.Forms.GroupBox _grpAdministration;

		internal virtual System.Windows.Forms.GroupBox grpAdministration
		{
			get
			{
				return _grpAdministration;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_grpAdministration = value;
			}
		}
		[AccessedThroughProperty("btnIPList")]
		private System.Windows.Forms.Button _btnIPList;

		internal virtual System.Windows.Forms.Button btnIPList
		{
			get
			{
				return _btnIPList;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_btnIPList = value;
			}
		}
		private VTP _vtpInfo;
		/// <summary>
		/// This handler runs once when the form is first shown. It translates the UI texts, sets
		/// the icon, and then calls loadVTP.
		/// </summary>
		private void frmTransmission_Load(object sender, EventArgs e)
		{
			// Sprache laden
			Text = GlobalFile.Language.GetString(Text);
			// The icon is built from the handle of a bitmap resource, so the form shows that image
			// in its title bar.
			Icon = System.Drawing.Icon.FromHandle(global::ValvoTra.My.Resources.Resources._16x16_Sync.GetHicon());
			// Translation goes exactly three levels deep: the form's direct children, their
			// children, and their grandchildren. For example, grpDevice is level one and rdbFTP
			// inside it is level two. A control nested a fourth level down would keep its
			// untranslated text.
			foreach (System.Windows.Forms.Control thisCtl in Controls)
			{
				thisCtl.Text = GlobalFile.Language.GetString(thisCtl.Text);
				foreach (System.Windows.Forms.Control thisCtl2 in thisCtl.Controls)
				{
					thisCtl2.Text = GlobalFile.Language.GetString(thisCtl2.Text);
					foreach (System.Windows.Forms.Control thisCtl3 in thisCtl2.Controls)
					{
						thisCtl3.Text = GlobalFile.Language.GetString(thisCtl3.Text);
					}
				}
			}
			// loadVTP is called last, after every visible text has already been translated.
			loadVTP();
		}

		/// <summary>
		/// When the selection moves between the radio buttons, both of them raise CheckedChanged,
		/// so this method can run twice per click. Each run reads the current Checked states, so
		/// the outcome does not depend on which sender triggered it.
		/// </summary>
		private void ModeChanged(object sender, EventArgs e)
		{
			try
			{
				// switch (true) with when guards picks the first matching case. If rdbFTP is
				// checked, the FTP branch wins. If neither radio button is checked, no case
				// matches and the enabled states stay as they are.
				switch (true)
				{
					case object _ when rdbFTP.Checked:
						{
							// FTP mode enables the administration buttons and all FTP inputs and
							// labels, and disables the folder path and its browse button.
							grpAdministration.Enabled = true;
							txtFolder.Enabled = false;
							btnFolder.Enabled = false;
							lblFTPServer.Enabled = true;
							lblPort.Enabled = true;
							lblUser.Enabled = true;
							lblPassword.Enabled = true;
							cmbFTP_Server.Enabled = true;
							cmbFTP_Port.Enabled = true;
							cmbFTP_User.Enabled = true;
							txtFTP_Password.Enabled = true;
							break;
						}

					case object _ when rdbFolder.Checked:
						{
							// Folder mode is the mirror image of FTP mode: it disables the
							// administration group and all FTP fields, and enables the folder path
							// and browse button.
							grpAdministration.Enabled = false;
							txtFolder.Enabled = true;
							btnFolder.Enabled = true;
							lblFTPServer.Enabled = false;
							lblPort.Enabled = false;
							lblUser.Enabled = false;
							lblPassword.Enabled = false;
							cmbFTP_Server.Enabled = false;
							cmbFTP_Port.Enabled = false;
							cmbFTP_User.Enabled = false;
							txtFTP_Password.Enabled = false;
							break;
						}
				}
			}
			catch (Exception ex)
			{
				// Exceptions are only written to the error log and not rethrown, so a failed
				// toggle leaves the form open with whatever enabled states were set before the
				// error.
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}
	}
}
