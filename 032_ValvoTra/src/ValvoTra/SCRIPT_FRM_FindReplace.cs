/*
 * Runs a find-and-replace dialog over the text control RTF of a SCRIPT_CodeBox, with a find panel
 * and a replace panel that fill the same area and are switched by DialogType. The owner sets
 * OwnerCodeBox, which copies the current selection into both search boxes. Typing in either box
 * stores its text in the shared SearchText and enables that panel's search button. Search buttons
 * call FindTextDownward or FindTextUpward, which use Visual Basic InStr and InStrRev on 1-based
 * positions and either select the hit or show a message. Replace writes over the selection and
 * searches on, Replace All rewrites the whole text, and captions are translated on Load.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
    /// <summary>
    /// Nothing can be searched until OwnerCodeBox is set. The form keeps no search result between
    /// clicks: each search starts again from the code box's current caret.
    /// </summary>
    public class SCRIPT_FRM_FindReplace : System.Windows.Forms.Form
    {
        /// <summary>
        /// A 1-based start position for InStr or InStrRev. It is recomputed from the caret on every
        /// search, so it carries nothing from one click to the next.
        /// </summary>
        private int FindStartPosition;
        /// <summary>
        /// Holds the text of whichever search box changed last, and both panels' searches read it.
        /// After DialogType switches panels, it still holds the other panel's text until the
        /// visible box is edited.
        /// </summary>
        private string SearchText;
        /// <summary>
        /// Set only through OwnerCodeBox. Every search and replace dereferences it, so it must be
        /// assigned before any button is used.
        /// </summary>
        private SCRIPT_CodeBox m_CodeBox;
        /// <summary>
        /// Chooses the visible panel and which match-case box the search methods consult. The
        /// constructor sets Find, which matches the designer state where Panel_Replace starts
        /// hidden.
        /// </summary>
        private SCRIPT_FRM_FindReplace.DialogTypeValue m_DialogType;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel _Panel_Find;

        private System.Windows.Forms.Button _cmdFind;

        private System.Windows.Forms.Button _cmdCancelFind;

        private System.Windows.Forms.Label _lblFind;

        private System.Windows.Forms.TextBox _txtFind;

        private System.Windows.Forms.CheckBox _chkFindMatchCase;

        private System.Windows.Forms.GroupBox _GroupBox_FindDirection;

        private System.Windows.Forms.RadioButton _optUp;

        private System.Windows.Forms.RadioButton _optDown;

        private System.Windows.Forms.Panel _Panel_Replace;

        private System.Windows.Forms.CheckBox _chkReplaceMatchCase;

        private System.Windows.Forms.TextBox _txtReplace;

        private System.Windows.Forms.Label _lblReplace;

        private System.Windows.Forms.TextBox _txtFindWhat;

        private System.Windows.Forms.Label _lblFindWhat;

        private System.Windows.Forms.Button _cmdCancelReplace;

        private System.Windows.Forms.Button _cmdReplaceAll;

        private System.Windows.Forms.Button _cmdReplace;

        private System.Windows.Forms.Button _cmdReplaceFind;

        private System.Windows.Forms.GroupBox _GroupBox_ReplaceDirection;

        private System.Windows.Forms.RadioButton _optReplaceDown;

        private System.Windows.Forms.RadioButton _optReplaceUp;


        /// <summary>
        /// The form's own FormClosing and Load handlers are attached here. The controls' handlers
        /// are attached by the property setters that InitializeComponent assigns through.
        /// </summary>
        public SCRIPT_FRM_FindReplace()
        {
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.SCRIPT_FRM_FindReplace_FormClosing);
            this.Load += new System.EventHandler(this.SCRIPT_FRM_FindReplace_Load);
            m_DialogType = DialogTypeValue.Find;
            this.InitializeComponent();
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// A plain wrapper with no handler to move. Only the setters of controls that raise handled
        /// events do more than store the value.
        /// </summary>
        internal virtual System.Windows.Forms.Panel Panel_Find
        {
            get
            {
                return _Panel_Find;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Panel_Find = value;
            }
        }

        /// <summary>
        /// Assigning a button moves its Click handler from the old instance to the new one.
        /// Removing it with a freshly built delegate works because delegates compare equal by
        /// target and method. The Synchronized attribute makes the setter lock the form instance
        /// while it runs.
        /// </summary>
        internal virtual System.Windows.Forms.Button cmdFind
        {
            get
            {
                return _cmdFind;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.cmdFind_Click);
                if (_cmdFind != null)
                {
                    _cmdFind.Click -= handler;
                }
                _cmdFind = value;
                if (_cmdFind != null)
                {
                    _cmdFind.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button cmdCancelFind
        {
            get
            {
                return _cmdCancelFind;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.cmdCancelFind_Click);
                if (_cmdCancelFind != null)
                {
                    _cmdCancelFind.Click -= handler;
                }
                _cmdCancelFind = value;
                if (_cmdCancelFind != null)
                {
                    _cmdCancelFind.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblFind
        {
            get
            {
                return _lblFind;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblFind = value;
            }
        }

        /// <summary>
        /// Rewires TextChanged in the same way, so a replacement text box still enables cmdFind and
        /// updates SearchText.
        /// </summary>
        internal virtual System.Windows.Forms.TextBox txtFind
        {
            get
            {
                return _txtFind;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.txtFind_TextChanged);
                if (_txtFind != null)
                {
                    _txtFind.TextChanged -= handler;
                }
                _txtFind = value;
                if (_txtFind != null)
                {
                    _txtFind.TextChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkFindMatchCase
        {
            get
            {
                return _chkFindMatchCase;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkFindMatchCase = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox GroupBox_FindDirection
        {
            get
            {
                return _GroupBox_FindDirection;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox_FindDirection = value;
            }
        }

        internal virtual System.Windows.Forms.RadioButton optUp
        {
            get
            {
                return _optUp;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _optUp = value;
            }
        }

        internal virtual System.Windows.Forms.RadioButton optDown
        {
            get
            {
                return _optDown;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _optDown = value;
            }
        }

        internal virtual System.Windows.Forms.Panel Panel_Replace
        {
            get
            {
                return _Panel_Replace;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Panel_Replace = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkReplaceMatchCase
        {
            get
            {
                return _chkReplaceMatchCase;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkReplaceMatchCase = value;
            }
        }

        /// <summary>
        /// The TextChanged handler wired here is the only thing that enables cmdReplace and
        /// cmdReplaceAll.
        /// </summary>
        internal virtual System.Windows.Forms.TextBox txtReplace
        {
            get
            {
                return _txtReplace;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.txtReplace_TextChanged);
                if (_txtReplace != null)
                {
                    _txtReplace.TextChanged -= handler;
                }
                _txtReplace = value;
                if (_txtReplace != null)
                {
                    _txtReplace.TextChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblReplace
        {
            get
            {
                return _lblReplace;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblReplace = value;
            }
        }

        /// <summary>
        /// Rewires TextChanged so that this box drives cmdReplaceFind and SearchText while the
        /// replace panel is in use.
        /// </summary>
        internal virtual System.Windows.Forms.TextBox txtFindWhat
        {
            get
            {
                return _txtFindWhat;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.txtFindWhat_TextChanged);
                if (_txtFindWhat != null)
                {
                    _txtFindWhat.TextChanged -= handler;
                }
                _txtFindWhat = value;
                if (_txtFindWhat != null)
                {
                    _txtFindWhat.TextChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblFindWhat
        {
            get
            {
                return _lblFindWhat;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblFindWhat = value;
            }
        }

        internal virtual System.Windows.Forms.Button cmdCancelReplace
        {
            get
            {
                return _cmdCancelReplace;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.cmdCancelReplace_Click);
                if (_cmdCancelReplace != null)
                {
                    _cmdCancelReplace.Click -= handler;
                }
                _cmdCancelReplace = value;
                if (_cmdCancelReplace != null)
                {
                    _cmdCancelReplace.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button cmdReplaceAll
        {
            get
            {
                return _cmdReplaceAll;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.cmdReplaceAll_Click);
                if (_cmdReplaceAll != null)
                {
                    _cmdReplaceAll.Click -= handler;
                }
                _cmdReplaceAll = value;
                if (_cmdReplaceAll != null)
                {
                    _cmdReplaceAll.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button cmdReplace
        {
            get
            {
                return _cmdReplace;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.cmdReplace_Click);
                if (_cmdReplace != null)
                {
                    _cmdReplace.Click -= handler;
                }
                _cmdReplace = value;
                if (_cmdReplace != null)
                {
                    _cmdReplace.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button cmdReplaceFind
        {
            get
            {
                return _cmdReplaceFind;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.cmdReplaceFind_Click);
                if (_cmdReplaceFind != null)
                {
                    _cmdReplaceFind.Click -= handler;
                }
                _cmdReplaceFind = value;
                if (_cmdReplaceFind != null)
                {
                    _cmdReplaceFind.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.GroupBox GroupBox_ReplaceDirection
        {
            get
            {
                return _GroupBox_ReplaceDirection;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox_ReplaceDirection = value;
            }
        }

        internal virtual System.Windows.Forms.RadioButton optReplaceDown
        {
            get
            {
                return _optReplaceDown;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _optReplaceDown = value;
            }
        }

        internal virtual System.Windows.Forms.RadioButton optReplaceUp
        {
            get
            {
                return _optReplaceUp;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _optReplaceUp = value;
            }
        }


        /// <summary>
        /// Building the controls through the wrapper properties, not the fields, is what hooks up
        /// their Click and TextChanged handlers. Both panels fill the whole client area and
        /// overlap. Panel_Replace starts hidden, both Down options start checked, and all four
        /// search and replace buttons start disabled until their box gets text. The Load handler
        /// later passes every caption here through GlobalFile.Language.GetString.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.Panel_Find = new System.Windows.Forms.Panel();
            this.GroupBox_FindDirection = new System.Windows.Forms.GroupBox();
            this.optDown = new System.Windows.Forms.RadioButton();
            this.optUp = new System.Windows.Forms.RadioButton();
            this.chkFindMatchCase = new System.Windows.Forms.CheckBox();
            this.txtFind = new System.Windows.Forms.TextBox();
            this.lblFind = new System.Windows.Forms.Label();
            this.cmdCancelFind = new System.Windows.Forms.Button();
            this.cmdFind = new System.Windows.Forms.Button();
            this.Panel_Replace = new System.Windows.Forms.Panel();
            this.GroupBox_ReplaceDirection = new System.Windows.Forms.GroupBox();
            this.optReplaceDown = new System.Windows.Forms.RadioButton();
            this.optReplaceUp = new System.Windows.Forms.RadioButton();
            this.chkReplaceMatchCase = new System.Windows.Forms.CheckBox();
            this.txtReplace = new System.Windows.Forms.TextBox();
            this.lblReplace = new System.Windows.Forms.Label();
            this.txtFindWhat = new System.Windows.Forms.TextBox();
            this.lblFindWhat = new System.Windows.Forms.Label();
            this.cmdCancelReplace = new System.Windows.Forms.Button();
            this.cmdReplaceAll = new System.Windows.Forms.Button();
            this.cmdReplace = new System.Windows.Forms.Button();
            this.cmdReplaceFind = new System.Windows.Forms.Button();
            this.Panel_Find.SuspendLayout();
            this.GroupBox_FindDirection.SuspendLayout();
            this.Panel_Replace.SuspendLayout();
            this.GroupBox_ReplaceDirection.SuspendLayout();
            this.SuspendLayout();
            // 
            // Panel_Find
            // 
            this.Panel_Find.Controls.Add(this.GroupBox_FindDirection);
            this.Panel_Find.Controls.Add(this.chkFindMatchCase);
            this.Panel_Find.Controls.Add(this.txtFind);
            this.Panel_Find.Controls.Add(this.lblFind);
            this.Panel_Find.Controls.Add(this.cmdCancelFind);
            this.Panel_Find.Controls.Add(this.cmdFind);
            this.Panel_Find.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Panel_Find.Location = new System.Drawing.Point(0, 0);
            this.Panel_Find.Name = "Panel_Find";
            this.Panel_Find.Size = new System.Drawing.Size(455, 172);
            this.Panel_Find.TabIndex = 0;
            // 
            // GroupBox_FindDirection
            // 
            this.GroupBox_FindDirection.Controls.Add(this.optDown);
            this.GroupBox_FindDirection.Controls.Add(this.optUp);
            this.GroupBox_FindDirection.Location = new System.Drawing.Point(127, 66);
            this.GroupBox_FindDirection.Name = "GroupBox_FindDirection";
            this.GroupBox_FindDirection.Size = new System.Drawing.Size(165, 66);
            this.GroupBox_FindDirection.TabIndex = 7;
            this.GroupBox_FindDirection.TabStop = false;
            this.GroupBox_FindDirection.Text = "*frmScriptEditor_Direction";
            // 
            // optDown
            // 
            this.optDown.Checked = true;
            this.optDown.Location = new System.Drawing.Point(16, 36);
            this.optDown.Name = "optDown";
            this.optDown.Size = new System.Drawing.Size(131, 24);
            this.optDown.TabIndex = 1;
            this.optDown.TabStop = true;
            this.optDown.Text = "*frmScriptEditor_Direction_Down";
            // 
            // optUp
            // 
            this.optUp.Location = new System.Drawing.Point(16, 16);
            this.optUp.Name = "optUp";
            this.optUp.Size = new System.Drawing.Size(131, 24);
            this.optUp.TabIndex = 0;
            this.optUp.Text = "*frmScriptEditor_Direction_Up";
            // 
            // chkFindMatchCase
            // 
            this.chkFindMatchCase.Location = new System.Drawing.Point(16, 64);
            this.chkFindMatchCase.Name = "chkFindMatchCase";
            this.chkFindMatchCase.Size = new System.Drawing.Size(181, 71);
            this.chkFindMatchCase.TabIndex = 4;
            this.chkFindMatchCase.Text = "*frmScriptEditor_MatchCase";
            // 
            // txtFind
            // 
            this.txtFind.Location = new System.Drawing.Point(88, 8);
            this.txtFind.Name = "txtFind";
            this.txtFind.Size = new System.Drawing.Size(176, 20);
            this.txtFind.TabIndex = 3;
            // 
            // lblFind
            // 
            this.lblFind.AutoSize = true;
            this.lblFind.Location = new System.Drawing.Point(16, 11);
            this.lblFind.Name = "lblFind";
            this.lblFind.Size = new System.Drawing.Size(151, 13);
            this.lblFind.TabIndex = 2;
            this.lblFind.Text = "*frmScriptEditor_Search_What";
            // 
            // cmdCancelFind
            // 
            this.cmdCancelFind.Location = new System.Drawing.Point(272, 40);
            this.cmdCancelFind.Name = "cmdCancelFind";
            this.cmdCancelFind.Size = new System.Drawing.Size(75, 23);
            this.cmdCancelFind.TabIndex = 1;
            this.cmdCancelFind.Text = "*Abbruch";
            // 
            // cmdFind
            // 
            this.cmdFind.Enabled = false;
            this.cmdFind.Location = new System.Drawing.Point(272, 8);
            this.cmdFind.Name = "cmdFind";
            this.cmdFind.Size = new System.Drawing.Size(75, 23);
            this.cmdFind.TabIndex = 0;
            this.cmdFind.Text = "*frmScriptEditor_Main_Edit_Search";
            // 
            // Panel_Replace
            // 
            this.Panel_Replace.Controls.Add(this.GroupBox_ReplaceDirection);
            this.Panel_Replace.Controls.Add(this.chkReplaceMatchCase);
            this.Panel_Replace.Controls.Add(this.txtReplace);
            this.Panel_Replace.Controls.Add(this.lblReplace);
            this.Panel_Replace.Controls.Add(this.txtFindWhat);
            this.Panel_Replace.Controls.Add(this.lblFindWhat);
            this.Panel_Replace.Controls.Add(this.cmdCancelReplace);
            this.Panel_Replace.Controls.Add(this.cmdReplaceAll);
            this.Panel_Replace.Controls.Add(this.cmdReplace);
            this.Panel_Replace.Controls.Add(this.cmdReplaceFind);
            this.Panel_Replace.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Panel_Replace.Location = new System.Drawing.Point(0, 0);
            this.Panel_Replace.Name = "Panel_Replace";
            this.Panel_Replace.Size = new System.Drawing.Size(455, 172);
            this.Panel_Replace.TabIndex = 2;
            this.Panel_Replace.Visible = false;
            // 
            // GroupBox_ReplaceDirection
            // 
            this.GroupBox_ReplaceDirection.Controls.Add(this.optReplaceDown);
            this.GroupBox_ReplaceDirection.Controls.Add(this.optReplaceUp);
            this.GroupBox_ReplaceDirection.Location = new System.Drawing.Point(127, 69);
            this.GroupBox_ReplaceDirection.Name = "GroupBox_ReplaceDirection";
            this.GroupBox_ReplaceDirection.Size = new System.Drawing.Size(165, 66);
            this.GroupBox_ReplaceDirection.TabIndex = 12;
            this.GroupBox_ReplaceDirection.TabStop = false;
            this.GroupBox_ReplaceDirection.Text = "*frmScriptEditor_Direction";
            // 
            // optReplaceDown
            // 
            this.optReplaceDown.Checked = true;
            this.optReplaceDown.Location = new System.Drawing.Point(16, 35);
            this.optReplaceDown.Name = "optReplaceDown";
            this.optReplaceDown.Size = new System.Drawing.Size(95, 24);
            this.optReplaceDown.TabIndex = 1;
            this.optReplaceDown.TabStop = true;
            this.optReplaceDown.Text = "*frmScriptEditor_Direction_Down";
            // 
            // optReplaceUp
            // 
            this.optReplaceUp.Location = new System.Drawing.Point(16, 16);
            this.optReplaceUp.Name = "optReplaceUp";
            this.optReplaceUp.Size = new System.Drawing.Size(95, 24);
            this.optReplaceUp.TabIndex = 0;
            this.optReplaceUp.Text = "*frmScriptEditor_Direction_Up";
            // 
            // chkReplaceMatchCase
            // 
            this.chkReplaceMatchCase.Location = new System.Drawing.Point(14, 141);
            this.chkReplaceMatchCase.Name = "chkReplaceMatchCase";
            this.chkReplaceMatchCase.Size = new System.Drawing.Size(183, 24);
            this.chkReplaceMatchCase.TabIndex = 7;
            this.chkReplaceMatchCase.Text = "*frmScriptEditor_MatchCase";
            // 
            // txtReplace
            // 
            this.txtReplace.Location = new System.Drawing.Point(94, 37);
            this.txtReplace.Name = "txtReplace";
            this.txtReplace.Size = new System.Drawing.Size(198, 20);
            this.txtReplace.TabIndex = 6;
            // 
            // lblReplace
            // 
            this.lblReplace.AutoSize = true;
            this.lblReplace.Location = new System.Drawing.Point(16, 40);
            this.lblReplace.Name = "lblReplace";
            this.lblReplace.Size = new System.Drawing.Size(153, 13);
            this.lblReplace.TabIndex = 6;
            this.lblReplace.Text = "*frmScriptEditor_Replace_With";
            // 
            // txtFindWhat
            // 
            this.txtFindWhat.Location = new System.Drawing.Point(94, 11);
            this.txtFindWhat.Name = "txtFindWhat";
            this.txtFindWhat.Size = new System.Drawing.Size(198, 20);
            this.txtFindWhat.TabIndex = 5;
            // 
            // lblFindWhat
            // 
            this.lblFindWhat.AutoSize = true;
            this.lblFindWhat.Location = new System.Drawing.Point(16, 11);
            this.lblFindWhat.Name = "lblFindWhat";
            this.lblFindWhat.Size = new System.Drawing.Size(151, 13);
            this.lblFindWhat.TabIndex = 4;
            this.lblFindWhat.Text = "*frmScriptEditor_Search_What";
            // 
            // cmdCancelReplace
            // 
            this.cmdCancelReplace.Location = new System.Drawing.Point(298, 95);
            this.cmdCancelReplace.Name = "cmdCancelReplace";
            this.cmdCancelReplace.Size = new System.Drawing.Size(136, 23);
            this.cmdCancelReplace.TabIndex = 11;
            this.cmdCancelReplace.Text = "*Abbruch";
            // 
            // cmdReplaceAll
            // 
            this.cmdReplaceAll.Enabled = false;
            this.cmdReplaceAll.Location = new System.Drawing.Point(298, 66);
            this.cmdReplaceAll.Name = "cmdReplaceAll";
            this.cmdReplaceAll.Size = new System.Drawing.Size(136, 23);
            this.cmdReplaceAll.TabIndex = 10;
            this.cmdReplaceAll.Text = "*frmScriptEditor_Main_Edit_ReplaceAll";
            // 
            // cmdReplace
            // 
            this.cmdReplace.Enabled = false;
            this.cmdReplace.Location = new System.Drawing.Point(298, 37);
            this.cmdReplace.Name = "cmdReplace";
            this.cmdReplace.Size = new System.Drawing.Size(136, 23);
            this.cmdReplace.TabIndex = 9;
            this.cmdReplace.Text = "*frmScriptEditor_Main_Edit_Replace";
            // 
            // cmdReplaceFind
            // 
            this.cmdReplaceFind.Enabled = false;
            this.cmdReplaceFind.Location = new System.Drawing.Point(298, 8);
            this.cmdReplaceFind.Name = "cmdReplaceFind";
            this.cmdReplaceFind.Size = new System.Drawing.Size(136, 23);
            this.cmdReplaceFind.TabIndex = 8;
            this.cmdReplaceFind.Text = "*frmScriptEditor_Main_Edit_Search";
            // 
            // SCRIPT_FRM_FindReplace
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(455, 172);
            this.Controls.Add(this.Panel_Replace);
            this.Controls.Add(this.Panel_Find);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "SCRIPT_FRM_FindReplace";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = " *frmScriptEditor_Main_Edit_Search";
            this.Panel_Find.ResumeLayout(false);
            this.Panel_Find.PerformLayout();
            this.GroupBox_FindDirection.ResumeLayout(false);
            this.Panel_Replace.ResumeLayout(false);
            this.Panel_Replace.PerformLayout();
            this.GroupBox_ReplaceDirection.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Setting this runs UpdateForm at once, so the title and the visible panel follow the new
        /// value. The constructor writes the field directly and does not run UpdateForm.
        /// </summary>
        internal SCRIPT_FRM_FindReplace.DialogTypeValue DialogType
        {
            get
            {
                return m_DialogType;
            }
            set
            {
                m_DialogType = value;
                this.UpdateForm();
            }
        }
        /// <summary>
        /// This property is write-only. Both search boxes receive the current selection, which
        /// raises their TextChanged handlers whenever the text differs, and so updates SearchText
        /// and the search buttons' Enabled state. Passing null throws at the RTF access after the
        /// field has been stored.
        /// </summary>
        public SCRIPT_CodeBox OwnerCodeBox
        {
            set
            {
                m_CodeBox = value;
                this.txtFind.Text = m_CodeBox.RTF.SelectedText;
                // This box is set second, so when both boxes change, SearchText ends with this
                // box's text. Both boxes hold the same value at this point.
                this.txtFindWhat.Text = m_CodeBox.RTF.SelectedText;
            }
        }
        /// <summary>
        /// Shows exactly one of the two overlapping panels and takes the title from the language
        /// table. Any value other than Find is handled as Replace.
        /// </summary>
        private void UpdateForm()
        {
            if (m_DialogType == DialogTypeValue.Find)
            {
                this.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Edit_Search");
                this.Panel_Replace.Visible = false;
                this.Panel_Find.Visible = true;
            }
            else
            {
                this.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Edit_Replace");
                this.Panel_Replace.Visible = true;
                this.Panel_Find.Visible = false;
            }
        }

        /// <summary>
        /// Searches forward from one character past the selection start, so a match that is already
        /// selected is skipped. Example: SelectionStart 10 gives FindStartPosition 12, which is
        /// 0-based index 11. If InStr then returns 15, the selection starts at index 14 and covers
        /// SearchText.Length characters.
        /// </summary>
        private void FindTextDownward()
        {
            // SelectionStart is 0-based and InStr is 1-based. Adding 1 would point at the
            // selection's first character, and adding 2 points at the character after it.
            FindStartPosition = this.m_CodeBox.RTF.SelectionStart + 2;
            // A start past the end leaves nothing to search, so the message is shown without
            // calling InStr. A start equal to the length still checks the last character.
            if (FindStartPosition > this.m_CodeBox.RTF.Text.Length)
            {
                System.Windows.Forms.MessageBox.Show(GlobalFile.Language.GetString("*frmScriptEditor_NothingFound") + ":" + SearchText, "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly);
                return;
            }
            int check;
            // && binds tighter than ||, so this reads as: the find panel is active and its box is
            // checked, or the replace panel is active and its box is checked. Binary compares
            // case-sensitively, and Text ignores case.
            if (this.chkFindMatchCase.Checked && this.m_DialogType == DialogTypeValue.Find || this.chkReplaceMatchCase.Checked && this.m_DialogType == DialogTypeValue.Replace)
            {
                check = Microsoft.VisualBasic.Strings.InStr(this.FindStartPosition, this.m_CodeBox.RTF.Text, SearchText, Microsoft.VisualBasic.CompareMethod.Binary);
            }
            else
            {
                check = Microsoft.VisualBasic.Strings.InStr(this.FindStartPosition, this.m_CodeBox.RTF.Text, SearchText, Microsoft.VisualBasic.CompareMethod.Text);
            }
            // InStr returns 0 when there is no match and a 1-based position otherwise, hence check
            // - 1 for the 0-based Select.
            if (check != 0)
            {
                this.m_CodeBox.RTF.Select(check - 1, SearchText.Length);
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(GlobalFile.Language.GetString("*frmScriptEditor_NothingFound") + ":" + SearchText, "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly);
            }
        }
        private void FindTextUpward()
        {
            // SelectionStart is the 1-based position of the last character before the current
            // selection, so the backward search ends before the match that is already selected.
            // With SelectionStart 10 the search begins at 1-based position 10.
            FindStartPosition = this.m_CodeBox.RTF.SelectionStart;
            // SelectionStart 0 means no text lies before the caret, so the message is shown
            // without calling InStrRev, which rejects a Start of 0.
            if (FindStartPosition <= 0)
            {
                System.Windows.Forms.MessageBox.Show(GlobalFile.Language.GetString("*frmScriptEditor_NothingFound") + ":" + SearchText, "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly);
                return;
            }
            int check;
            // Applies the same rule as the downward search for choosing the panel's match-case
            // box.
            if (this.chkFindMatchCase.Checked && this.m_DialogType == DialogTypeValue.Find || this.chkReplaceMatchCase.Checked && this.m_DialogType == DialogTypeValue.Replace)
            {
                check = Microsoft.VisualBasic.Strings.InStrRev(this.m_CodeBox.RTF.Text, SearchText, this.FindStartPosition, Microsoft.VisualBasic.CompareMethod.Binary);
            }
            else
            {
                check = Microsoft.VisualBasic.Strings.InStrRev(this.m_CodeBox.RTF.Text, SearchText, this.FindStartPosition, Microsoft.VisualBasic.CompareMethod.Text);
            }
            // InStrRev also returns 0 when there is no match, and otherwise the 1-based position
            // of the match's first character.
            if (check != 0)
            {
                this.m_CodeBox.RTF.Select(check - 1, SearchText.Length);
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(GlobalFile.Language.GetString("*frmScriptEditor_NothingFound") + ":" + SearchText, "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly);
            }
        }

        /// <summary>
        /// optDown starts checked in the designer, so the find panel searches downward unless Up is
        /// chosen.
        /// </summary>
        private void cmdFind_Click(object sender, System.EventArgs e)
        {
            if (this.optDown.Checked)
            {
                this.FindTextDownward();
            }
            else
            {
                this.FindTextUpward();
            }
        }
        /// <summary>
        /// Close raises FormClosing, so the form state is saved on this path too.
        /// </summary>
        private void cmdCancelFind_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Every edit overwrites the shared SearchText, not only the last one before a click. An
        /// empty box disables Find.
        /// </summary>
        private void txtFind_TextChanged(object sender, System.EventArgs e)
        {
            this.cmdFind.Enabled = (this.txtFind.Text != "");
            SearchText = this.txtFind.Text;
        }
        
        /// <summary>
        /// Enables only the replace panel's search button. Replace and Replace All depend on
        /// txtReplace instead.
        /// </summary>
        private void txtFindWhat_TextChanged(object sender, System.EventArgs e)
        {
            this.cmdReplaceFind.Enabled = (this.txtFindWhat.Text != "");
            SearchText = this.txtFindWhat.Text;
        }

        /// <summary>
        /// Takes the direction from the replace panel's options. The case rule comes from
        /// chkReplaceMatchCase through m_DialogType.
        /// </summary>
        private void cmdReplaceFind_Click(object sender, System.EventArgs e)
        {
            if (this.optReplaceDown.Checked)
            {
                this.FindTextDownward();
            }
            else
            {
                this.FindTextUpward();
            }
        }
        /// <summary>
        /// Writes txtReplace over whatever is currently selected, then searches for the next
        /// occurrence in the replace panel's direction.
        /// </summary>
        private void cmdReplace_Click(object sender, System.EventArgs e)
        {
            this.m_CodeBox.RTF.SelectedText = this.txtReplace.Text;
            // After the assignment the caret sits just after the inserted text. Example: replacing
            // a selection at index 5 with "abc" gives caretPos 8. The selection then moves to
            // index 7, and the downward search starts at 1-based position 9, which is index 8, the
            // first character after the replacement.
            int caretPos = this.m_CodeBox.RTF.SelectionStart;
            this.m_CodeBox.RTF.Visible = false;
            this.m_CodeBox.RecolorCode();
            this.m_CodeBox.RTF.Visible = true;
            // The downward search begins one character past the selection start, so the caret is
            // placed one character back to let a match right after the replaced text be found.
            if (this.optReplaceDown.Checked && caretPos > 0)
            {
                this.m_CodeBox.RTF.Select(caretPos - 1, 0);
            }
            // The handler reads neither argument, so passing null for both is harmless.
            this.cmdReplaceFind_Click(null, null);
        }
        /// <summary>
        /// Replaces every occurrence in the whole text, whatever the selection and direction.
        /// Binary comparison makes it case-sensitive regardless of chkReplaceMatchCase. Example: "a
        /// A a" with find "a" and replace "b" becomes "b A b".
        /// </summary>
        private void cmdReplaceAll_Click(object sender, System.EventArgs e)
        {
            int startPos = this.m_CodeBox.RTF.SelectionStart;
            this.m_CodeBox.RTF.Visible = false;
            // Start 1 keeps the whole string in the result, and Count -1 sets no limit on the
            // number of replacements. Assigning Text swaps the entire content in one step.
            this.m_CodeBox.RTF.Text = Microsoft.VisualBasic.Strings.Replace(this.m_CodeBox.RTF.Text, this.txtFindWhat.Text, this.txtReplace.Text, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            m_CodeBox.RecolorCode();
            // The caret returns to its old index. If replacements before that index changed the
            // text's length, the index now points at shifted text.
            this.m_CodeBox.RTF.SelectionStart = startPos;
            this.m_CodeBox.RTF.Visible = true;
        }
        private void cmdCancelReplace_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }
        /// <summary>
        /// Both replace buttons require a non-empty replacement, so replacing with an empty string
        /// cannot be started from them.
        /// </summary>
        private void txtReplace_TextChanged(object sender, System.EventArgs e)
        {
            this.cmdReplace.Enabled = (this.txtReplace.Text != "");
            this.cmdReplaceAll.Enabled = this.cmdReplace.Enabled;
        }

        /// <summary>
        /// Runs on every way of closing, including both cancel buttons, since they call Close.
        /// </summary>
        private void SCRIPT_FRM_FindReplace_FormClosing(Object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// Passes the title and each control's text through GlobalFile.Language.GetString, four
        /// levels below the form. That depth reaches the panels, their controls, and the radio
        /// buttons inside the group boxes. The text boxes are included, so any text OwnerCodeBox
        /// placed there before the first load also passes through GetString.
        /// </summary>
        private void SCRIPT_FRM_FindReplace_Load(Object sender, System.EventArgs e)
        {
            this.Text = GlobalFile.Language.GetString(this.Text);
            foreach (System.Windows.Forms.Control c in this.Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
                foreach (System.Windows.Forms.Control c1 in c.Controls)
                {
                    c1.Text = GlobalFile.Language.GetString(c1.Text);
                    foreach (System.Windows.Forms.Control c2 in c1.Controls)
                    {
                        c2.Text = GlobalFile.Language.GetString(c2.Text);
                        foreach (System.Windows.Forms.Control c3 in c2.Controls)
                        {
                            c3.Text = GlobalFile.Language.GetString(c3.Text);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Find shows Panel_Find and makes searches read chkFindMatchCase. Replace shows
        /// Panel_Replace and makes them read chkReplaceMatchCase.
        /// </summary>
        internal enum DialogTypeValue
        {
            Find,
            Replace
        }
    }
}
