namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmProperties : global::WeifenLuo.WinFormsUI.Docking.DockContent
    {
        private global::System.ComponentModel.IContainer components;

        [global::System.Runtime.CompilerServices.AccessedThroughProperty("PropertyGrid")]
        private global::System.Windows.Forms.PropertyGrid _PropertyGrid;

        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.PropertyGrid = new global::System.Windows.Forms.PropertyGrid();
            this.SuspendLayout();
            //PropertyGrid
            this.PropertyGrid.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            this.PropertyGrid.BackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
            this.PropertyGrid.Font = new global::System.Drawing.Font("Microsoft Sans Serif", 8.25f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, 0);
            this.PropertyGrid.HelpBackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
            this.PropertyGrid.LineColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
            this.PropertyGrid.Location = new global::System.Drawing.Point(1, 1);
            this.PropertyGrid.Name = "PropertyGrid";
            this.PropertyGrid.PropertySort = global::System.Windows.Forms.PropertySort.Categorized;
            this.PropertyGrid.Size = new global::System.Drawing.Size(274, 426);
            this.PropertyGrid.TabIndex = 1;
            this.PropertyGrid.ToolbarVisible = false;
            //frmProperties
            this.AutoScaleDimensions = new global::System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new global::System.Drawing.Size(275, 427);
            this.Controls.Add(this.PropertyGrid);
            this.DockAreas = global::WeifenLuo.WinFormsUI.Docking.DockAreas.Float | global::WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft | global::WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight;
            this.HideOnClose = true;
            this.KeyPreview = true;
            this.Name = "frmProperties";
            this.ShowInTaskbar = false;
            this.TabText = "frmProperties";
            this.Text = "frmProperties";
            this.ResumeLayout(false);
        }

        internal virtual global::System.Windows.Forms.PropertyGrid PropertyGrid
        {
            get
            {
                return _PropertyGrid;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.Windows.Forms.KeyEventHandler valuePropertyGrid_KeyDown = new global::System.Windows.Forms.KeyEventHandler(PropertyGrid_KeyDown);
                global::System.Windows.Forms.KeyPressEventHandler valuePropertyGrid_KeyPress = new global::System.Windows.Forms.KeyPressEventHandler(PropertyGrid_KeyPress);
                global::System.Windows.Forms.PropertyValueChangedEventHandler valuePropertyGrid_PropertyValueChanged = new global::System.Windows.Forms.PropertyValueChangedEventHandler(PropertyGrid1_PropertyValueChanged);
                global::System.Windows.Forms.SelectedGridItemChangedEventHandler valuePropertyGrid_SelectedGridItemChanged = new global::System.Windows.Forms.SelectedGridItemChangedEventHandler(PropertyGrid_SelectedGridItemChanged);
                global::System.Windows.Forms.KeyEventHandler valuePropertyGrid_KeyUp = new global::System.Windows.Forms.KeyEventHandler(PropertyGrid_KeyUp);
                global::System.Windows.Forms.InvalidateEventHandler valuePropertyGrid_Invalidated = new global::System.Windows.Forms.InvalidateEventHandler(PropertyGrid_Invalidated);
                global::System.Windows.Forms.HelpEventHandler valuePropertyGrid_HelpRequested = new global::System.Windows.Forms.HelpEventHandler(PropertyGrid_HelpRequested);
                if (_PropertyGrid != null)
                {
                    _PropertyGrid.KeyDown -= valuePropertyGrid_KeyDown;
                    _PropertyGrid.KeyPress -= valuePropertyGrid_KeyPress;
                    _PropertyGrid.PropertyValueChanged -= valuePropertyGrid_PropertyValueChanged;
                    _PropertyGrid.SelectedGridItemChanged -= valuePropertyGrid_SelectedGridItemChanged;
                    _PropertyGrid.KeyUp -= valuePropertyGrid_KeyUp;
                    _PropertyGrid.Invalidated -= valuePropertyGrid_Invalidated;
                    _PropertyGrid.HelpRequested -= valuePropertyGrid_HelpRequested;
                }

                _PropertyGrid = value;
                if (_PropertyGrid != null)
                {
                    _PropertyGrid.KeyDown += valuePropertyGrid_KeyDown;
                    _PropertyGrid.KeyPress += valuePropertyGrid_KeyPress;
                    _PropertyGrid.PropertyValueChanged += valuePropertyGrid_PropertyValueChanged;
                    _PropertyGrid.SelectedGridItemChanged += valuePropertyGrid_SelectedGridItemChanged;
                    _PropertyGrid.KeyUp += valuePropertyGrid_KeyUp;
                    _PropertyGrid.Invalidated += valuePropertyGrid_Invalidated;
                    _PropertyGrid.HelpRequested += valuePropertyGrid_HelpRequested;
                }
            }
        }
    }
}
