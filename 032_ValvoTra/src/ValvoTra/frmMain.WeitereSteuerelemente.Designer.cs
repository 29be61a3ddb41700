using System;
using System.Windows.Forms;
using System.Runtime;
using Microsoft.VisualBasic;
using ValvoTra.My;
using System.Threading;
using System.Diagnostics.Tracing;
using JalneLia;
using Microsoft.VisualBasic.CompilerServices;
using System.Linq.Expressions;


namespace ValvoTra
{
    public partial class frmMain : System.Windows.Forms.Form
    {

#region "Init"
       
        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator19
        {
            get
            {
                return _ToolStripSeparator19;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator19 = value;
            }
        }

        


        internal virtual System.Windows.Forms.ToolStripMenuItem ContainerEditBackGroundPictureStdAppToolStripMenuItem
        {
            get
            {
                return _ContainerEditBackGroundPictureStdAppToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                MouseEventHandler __ContainerEditBackGroundPictureStdAppToolStripMenuItem_MouseMove = ContainerEditBackGroundPictureStdAppToolStripMenuItem_MouseMove;
                EventHandler __ContainerEditBackGroundPictureStdAppToolStripMenuItem_Click = ContainerEditBackGroundPictureStdAppToolStripMenuItem_Click;
                if (_ContainerEditBackGroundPictureStdAppToolStripMenuItem != null)
                {
                    _ContainerEditBackGroundPictureStdAppToolStripMenuItem.MouseMove -= __ContainerEditBackGroundPictureStdAppToolStripMenuItem_MouseMove;
                    _ContainerEditBackGroundPictureStdAppToolStripMenuItem.Click -= __ContainerEditBackGroundPictureStdAppToolStripMenuItem_Click;
                }

                _ContainerEditBackGroundPictureStdAppToolStripMenuItem = value;
                if (_ContainerEditBackGroundPictureStdAppToolStripMenuItem != null)
                {
                    _ContainerEditBackGroundPictureStdAppToolStripMenuItem.MouseMove += __ContainerEditBackGroundPictureStdAppToolStripMenuItem_MouseMove;
                    _ContainerEditBackGroundPictureStdAppToolStripMenuItem.Click += __ContainerEditBackGroundPictureStdAppToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator44
        {
            get
            {
                return _ToolStripSeparator44;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator44 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem PictureInsertContainerToolStripMenuItem
        {
            get
            {
                return _PictureInsertContainerToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __PictureInsertContainerToolStripMenuItem_Click = PictureInsertContainerToolStripMenuItem_Click;
                MouseEventHandler __PictureInsertContainerToolStripMenuItem_MouseMove = PictureInsertContainerToolStripMenuItem_MouseMove;
                if (_PictureInsertContainerToolStripMenuItem != null)
                {
                    _PictureInsertContainerToolStripMenuItem.Click -= __PictureInsertContainerToolStripMenuItem_Click;
                    _PictureInsertContainerToolStripMenuItem.MouseMove -= __PictureInsertContainerToolStripMenuItem_MouseMove;
                }

                _PictureInsertContainerToolStripMenuItem = value;
                if (_PictureInsertContainerToolStripMenuItem != null)
                {
                    _PictureInsertContainerToolStripMenuItem.Click += __PictureInsertContainerToolStripMenuItem_Click;
                    _PictureInsertContainerToolStripMenuItem.MouseMove += __PictureInsertContainerToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem PictureRemoveContainerToolStripMenuItem
        {
            get
            {
                return _PictureRemoveContainerToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                MouseEventHandler __PictureRemoveContainerToolStripMenuItem_MouseMove = PictureRemoveContainerToolStripMenuItem_MouseMove;
                if (_PictureRemoveContainerToolStripMenuItem != null)
                {
                    _PictureRemoveContainerToolStripMenuItem.MouseMove -= __PictureRemoveContainerToolStripMenuItem_MouseMove;
                }

                _PictureRemoveContainerToolStripMenuItem = value;
                if (_PictureRemoveContainerToolStripMenuItem != null)
                {
                    _PictureRemoveContainerToolStripMenuItem.MouseMove += __PictureRemoveContainerToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldCopyDirectToolStripMenuItem
        {
            get
            {
                return _FieldCopyDirectToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                MouseEventHandler __FieldCopyDirectToolStripMenuItem_MouseMove = FieldCopyDirectToolStripMenuItem_MouseMove;
                EventHandler __FieldCopyDirectToolStripMenuItem_Click = FieldCopyDirectToolStripMenuItem_Click;
                if (_FieldCopyDirectToolStripMenuItem != null)
                {
                    _FieldCopyDirectToolStripMenuItem.MouseMove -= __FieldCopyDirectToolStripMenuItem_MouseMove;
                    _FieldCopyDirectToolStripMenuItem.Click -= __FieldCopyDirectToolStripMenuItem_Click;
                }

                _FieldCopyDirectToolStripMenuItem = value;
                if (_FieldCopyDirectToolStripMenuItem != null)
                {
                    _FieldCopyDirectToolStripMenuItem.MouseMove += __FieldCopyDirectToolStripMenuItem_MouseMove;
                    _FieldCopyDirectToolStripMenuItem.Click += __FieldCopyDirectToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem Communication_VarWizardToolStrip
        {
            get
            {
                return _Communication_VarWizardToolStrip;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                MouseEventHandler __Communication_VarWizardToolStrip_MouseMove = Communication_VarWizardToolStrip_MouseMove;
                EventHandler __Communication_VarWizardToolStrip_Click = Communication_VarWizardToolStrip_Click;
                if (_Communication_VarWizardToolStrip != null)
                {
                    _Communication_VarWizardToolStrip.MouseMove -= __Communication_VarWizardToolStrip_MouseMove;
                    _Communication_VarWizardToolStrip.Click -= __Communication_VarWizardToolStrip_Click;
                }

                _Communication_VarWizardToolStrip = value;
                if (_Communication_VarWizardToolStrip != null)
                {
                    _Communication_VarWizardToolStrip.MouseMove += __Communication_VarWizardToolStrip_MouseMove;
                    _Communication_VarWizardToolStrip.Click += __Communication_VarWizardToolStrip_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Timer tmrMemory
        {
            get
            {
                return _tmrMemory;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __tmrMemory_Tick = tmrMemory_Tick;
                if (_tmrMemory != null)
                {
                    _tmrMemory.Tick -= __tmrMemory_Tick;
                }

                _tmrMemory = value;
                if (_tmrMemory != null)
                {
                    _tmrMemory.Tick += __tmrMemory_Tick;
                }
            }
        }
        
        internal virtual System.Windows.Forms.ToolStripMenuItem AppearanceFullScreenToolStripMenuItem
        {
            get
            {
                return _AppearanceFullScreenToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __AppearanceFullScreenToolStripMenuItem_Click = AppearanceFullScreenToolStripMenuItem_Click;
                if (_AppearanceFullScreenToolStripMenuItem != null)
                {
                    _AppearanceFullScreenToolStripMenuItem.Click -= __AppearanceFullScreenToolStripMenuItem_Click;
                }

                _AppearanceFullScreenToolStripMenuItem = value;
                if (_AppearanceFullScreenToolStripMenuItem != null)
                {
                    _AppearanceFullScreenToolStripMenuItem.Click += __AppearanceFullScreenToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator45
        {
            get
            {
                return _ToolStripSeparator45;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator45 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem OptionFontReplacementToolStripMenuItem
        {
            get
            {
                return _OptionFontReplacementToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __OptionFontReplacementToolStripMenuItem_Click = OptionFontReplacementToolStripMenuItem_Click;
                MouseEventHandler __OptionFontReplacementToolStripMenuItem_MouseMove = OptionFontReplacementToolStripMenuItem_MouseMove;
                if (_OptionFontReplacementToolStripMenuItem != null)
                {
                    _OptionFontReplacementToolStripMenuItem.Click -= __OptionFontReplacementToolStripMenuItem_Click;
                    _OptionFontReplacementToolStripMenuItem.MouseMove -= __OptionFontReplacementToolStripMenuItem_MouseMove;
                }

                _OptionFontReplacementToolStripMenuItem = value;
                if (_OptionFontReplacementToolStripMenuItem != null)
                {
                    _OptionFontReplacementToolStripMenuItem.Click += __OptionFontReplacementToolStripMenuItem_Click;
                    _OptionFontReplacementToolStripMenuItem.MouseMove += __OptionFontReplacementToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem ProjectGetFilesToolStripMenuItem
        {
            get
            {
                return _ProjectGetFilesToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __ProjectGetFilesToolStripMenuItem_Click = ProjectGetFilesToolStripMenuItem_Click;
                MouseEventHandler __ProjectGetFilesToolStripMenuItem_MouseMove = ProjectGetFilesToolStripMenuItem_MouseMove;
                if (_ProjectGetFilesToolStripMenuItem != null)
                {
                    _ProjectGetFilesToolStripMenuItem.Click -= __ProjectGetFilesToolStripMenuItem_Click;
                    _ProjectGetFilesToolStripMenuItem.MouseMove -= __ProjectGetFilesToolStripMenuItem_MouseMove;
                }

                _ProjectGetFilesToolStripMenuItem = value;
                if (_ProjectGetFilesToolStripMenuItem != null)
                {
                    _ProjectGetFilesToolStripMenuItem.Click += __ProjectGetFilesToolStripMenuItem_Click;
                    _ProjectGetFilesToolStripMenuItem.MouseMove += __ProjectGetFilesToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem HelpOnlineSupportToolStripMenuItem
        {
            get
            {
                return _HelpOnlineSupportToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __HelpOnlineSupportToolStripMenuItem_Click = HelpOnlineSupportToolStripMenuItem_Click;
                MouseEventHandler __HelpOnlineSupportToolStripMenuItem_MouseMove = HelpOnlineSupportToolStripMenuItem_MouseMove;
                if (_HelpOnlineSupportToolStripMenuItem != null)
                {
                    _HelpOnlineSupportToolStripMenuItem.Click -= __HelpOnlineSupportToolStripMenuItem_Click;
                    _HelpOnlineSupportToolStripMenuItem.MouseMove -= __HelpOnlineSupportToolStripMenuItem_MouseMove;
                }

                _HelpOnlineSupportToolStripMenuItem = value;
                if (_HelpOnlineSupportToolStripMenuItem != null)
                {
                    _HelpOnlineSupportToolStripMenuItem.Click += __HelpOnlineSupportToolStripMenuItem_Click;
                    _HelpOnlineSupportToolStripMenuItem.MouseMove += __HelpOnlineSupportToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem Layer11ToolStripMenuItem
        {
            get
            {
                return _Layer11ToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Layer11ToolStripMenuItem = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem Layer12ToolStripMenuItem
        {
            get
            {
                return _Layer12ToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Layer12ToolStripMenuItem = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem Layer13ToolStripMenuItem
        {
            get
            {
                return _Layer13ToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Layer13ToolStripMenuItem = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem Layer14ToolStripMenuItem
        {
            get
            {
                return _Layer14ToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Layer14ToolStripMenuItem = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem Layer15ToolStripMenuItem
        {
            get
            {
                return _Layer15ToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Layer15ToolStripMenuItem = value;
            }
        }


        internal virtual System.Windows.Forms.ToolStripStatusLabel lblTimeStamp
        {
            get
            {
                return _lblTimeStamp;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblTimeStamp = value;
            }
        }

        internal virtual System.Windows.Forms.Timer Timer1
        {
            get
            {
                return _Timer1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __Timer1_Tick = Timer1_Tick;
                if (_Timer1 != null)
                {
                    _Timer1.Tick -= __Timer1_Tick;
                }

                _Timer1 = value;
                if (_Timer1 != null)
                {
                    _Timer1.Tick += __Timer1_Tick;
                }
            }
        }
        #endregion

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypelinienschreiberToolStripMenuItem
        {
            get
            {
                return _FieldtypelinienschreiberToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                MouseEventHandler __FieldtypelinienschreiberToolStripMenuItem_MouseMove = FieldtypelinienschreiberToolStripMenuItem_MouseMove;
                EventHandler __FieldtypelinienschreiberToolStripMenuItem_Click = newField_DBReportPRO_Click;
                if (_FieldtypelinienschreiberToolStripMenuItem != null)
                {
                    _FieldtypelinienschreiberToolStripMenuItem.MouseMove -= __FieldtypelinienschreiberToolStripMenuItem_MouseMove;
                    _FieldtypelinienschreiberToolStripMenuItem.Click -= __FieldtypelinienschreiberToolStripMenuItem_Click;
                }

                _FieldtypelinienschreiberToolStripMenuItem = value;
                if (_FieldtypelinienschreiberToolStripMenuItem != null)
                {
                    _FieldtypelinienschreiberToolStripMenuItem.MouseMove += __FieldtypelinienschreiberToolStripMenuItem_MouseMove;
                    _FieldtypelinienschreiberToolStripMenuItem.Click += __FieldtypelinienschreiberToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypeskalaToolStripMenuItem
        {
            get
            {
                return _FieldtypeskalaToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                MouseEventHandler __FieldtypeskalaToolStripMenuItem_MouseMove = FieldtypeSkalaToolStripMenuItem_MouseMove;
                EventHandler __FieldtypeskalaToolStripMenuItem_Click = newField_Skala_Click;
                if (_FieldtypeskalaToolStripMenuItem != null)
                {
                    _FieldtypeskalaToolStripMenuItem.MouseMove -= __FieldtypeskalaToolStripMenuItem_MouseMove;
                    _FieldtypeskalaToolStripMenuItem.Click -= __FieldtypeskalaToolStripMenuItem_Click;
                }

                _FieldtypeskalaToolStripMenuItem = value;
                if (_FieldtypeskalaToolStripMenuItem != null)
                {
                    _FieldtypeskalaToolStripMenuItem.MouseMove += __FieldtypeskalaToolStripMenuItem_MouseMove;
                    _FieldtypeskalaToolStripMenuItem.Click += __FieldtypeskalaToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem CommunicationDBConnections
        {
            get
            {
                return _CommunicationDBConnections;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                MouseEventHandler __CommunicationDBConnections_MouseMove = CommunicationDBConnections_MouseMove;
                EventHandler __CommunicationDBConnections_Click = CommunicationDBConnections_Click;
                if (_CommunicationDBConnections != null)
                {
                    _CommunicationDBConnections.MouseMove -= __CommunicationDBConnections_MouseMove;
                    _CommunicationDBConnections.Click -= __CommunicationDBConnections_Click;
                }

                _CommunicationDBConnections = value;
                if (_CommunicationDBConnections != null)
                {
                    _CommunicationDBConnections.MouseMove += __CommunicationDBConnections_MouseMove;
                    _CommunicationDBConnections.Click += __CommunicationDBConnections_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypeDBProviderToolStripMenuItem
        {
            get
            {
                return _FieldtypeDBProviderToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __FieldtypeDBProviderToolStripMenuItem_Click = newField_DBDataProvider_Click;
                if (_FieldtypeDBProviderToolStripMenuItem != null)
                {
                    _FieldtypeDBProviderToolStripMenuItem.Click -= __FieldtypeDBProviderToolStripMenuItem_Click;
                }

                _FieldtypeDBProviderToolStripMenuItem = value;
                if (_FieldtypeDBProviderToolStripMenuItem != null)
                {
                    _FieldtypeDBProviderToolStripMenuItem.Click += __FieldtypeDBProviderToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypesystemfeldToolStripMenuItem
        {
            get
            {
                return _FieldtypesystemfeldToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __FieldtypesystemfeldToolStripMenuItem_Click = newField_Systemfeld_Click;
                if (_FieldtypesystemfeldToolStripMenuItem != null)
                {
                    _FieldtypesystemfeldToolStripMenuItem.Click -= __FieldtypesystemfeldToolStripMenuItem_Click;
                }

                _FieldtypesystemfeldToolStripMenuItem = value;
                if (_FieldtypesystemfeldToolStripMenuItem != null)
                {
                    _FieldtypesystemfeldToolStripMenuItem.Click += __FieldtypesystemfeldToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypelogviewToolStripMenuItem
        {
            get
            {
                return _FieldtypelogviewToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __FieldtypelogviewToolStripMenuItem_Click = newField_ReportFeld_Click;
                if (_FieldtypelogviewToolStripMenuItem != null)
                {
                    _FieldtypelogviewToolStripMenuItem.Click -= __FieldtypelogviewToolStripMenuItem_Click;
                }

                _FieldtypelogviewToolStripMenuItem = value;
                if (_FieldtypelogviewToolStripMenuItem != null)
                {
                    _FieldtypelogviewToolStripMenuItem.Click += __FieldtypelogviewToolStripMenuItem_Click;
                }
            }
        }


        internal virtual System.Windows.Forms.ToolStripStatusLabel lblImageSize
        {
            get
            {
                return _lblImageSize;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblImageSize = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem HelpForumToolStripMenuItem
        {
            get
            {
                return _HelpForumToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __HelpForumToolStripMenuItem_Click = HelpForumToolStripMenuItem_Click;
                if (_HelpForumToolStripMenuItem != null)
                {
                    _HelpForumToolStripMenuItem.Click -= __HelpForumToolStripMenuItem_Click;
                }

                _HelpForumToolStripMenuItem = value;
                if (_HelpForumToolStripMenuItem != null)
                {
                    _HelpForumToolStripMenuItem.Click += __HelpForumToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton mnuUndo
        {
            get
            {
                return _mnuUndo;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __mnuUndo_Click = mnuUndo_Click;
                MouseEventHandler __mnuUndo_MouseMove = mnuUndo_MouseMove;
                if (_mnuUndo != null)
                {
                    _mnuUndo.Click -= __mnuUndo_Click;
                    _mnuUndo.MouseMove -= __mnuUndo_MouseMove;
                }

                _mnuUndo = value;
                if (_mnuUndo != null)
                {
                    _mnuUndo.Click += __mnuUndo_Click;
                    _mnuUndo.MouseMove += __mnuUndo_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton mnuRedo
        {
            get
            {
                return _mnuRedo;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __mnuRedo_Click = mnuRedo_Click;
                MouseEventHandler __mnuRedo_MouseMove = mnuRedo_MouseMove;
                if (_mnuRedo != null)
                {
                    _mnuRedo.Click -= __mnuRedo_Click;
                    _mnuRedo.MouseMove -= __mnuRedo_MouseMove;
                }

                _mnuRedo = value;
                if (_mnuRedo != null)
                {
                    _mnuRedo.Click += __mnuRedo_Click;
                    _mnuRedo.MouseMove += __mnuRedo_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator46
        {
            get
            {
                return _ToolStripSeparator46;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator46 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldRedoToolStripMenuItem
        {
            get
            {
                return _FieldRedoToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __FieldRedoToolStripMenuItem_Click = mnuRedo_Click;
                if (_FieldRedoToolStripMenuItem != null)
                {
                    _FieldRedoToolStripMenuItem.Click -= __FieldRedoToolStripMenuItem_Click;
                }

                _FieldRedoToolStripMenuItem = value;
                if (_FieldRedoToolStripMenuItem != null)
                {
                    _FieldRedoToolStripMenuItem.Click += __FieldRedoToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldUndoToolStripMenuItem
        {
            get
            {
                return _FieldUndoToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __FieldUndoToolStripMenuItem_Click = mnuUndo_Click;
                if (_FieldUndoToolStripMenuItem != null)
                {
                    _FieldUndoToolStripMenuItem.Click -= __FieldUndoToolStripMenuItem_Click;
                }

                _FieldUndoToolStripMenuItem = value;
                if (_FieldUndoToolStripMenuItem != null)
                {
                    _FieldUndoToolStripMenuItem.Click += __FieldUndoToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator47
        {
            get
            {
                return _ToolStripSeparator47;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator47 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem RefreshFieldsInPictureZORDER_ToolStripMenuItem2
        {
            get
            {
                return _RefreshFieldsInPictureZORDER_ToolStripMenuItem2;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __RefreshFieldsInPictureZORDER_ToolStripMenuItem2_Click = RefreshFieldsInPicture_ZORDER;
                if (_RefreshFieldsInPictureZORDER_ToolStripMenuItem2 != null)
                {
                    _RefreshFieldsInPictureZORDER_ToolStripMenuItem2.Click -= __RefreshFieldsInPictureZORDER_ToolStripMenuItem2_Click;
                }

                _RefreshFieldsInPictureZORDER_ToolStripMenuItem2 = value;
                if (_RefreshFieldsInPictureZORDER_ToolStripMenuItem2 != null)
                {
                    _RefreshFieldsInPictureZORDER_ToolStripMenuItem2.Click += __RefreshFieldsInPictureZORDER_ToolStripMenuItem2_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem TextReportToolStripMenuItem
        {
            get
            {
                return _TextReportToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __TextReportToolStripMenuItem_Click = TextReportToolStripMenuItem_Click;
                MouseEventHandler __TextReportToolStripMenuItem_MouseMove = TextReport_MouseMove;
                if (_TextReportToolStripMenuItem != null)
                {
                    _TextReportToolStripMenuItem.Click -= __TextReportToolStripMenuItem_Click;
                    _TextReportToolStripMenuItem.MouseMove -= __TextReportToolStripMenuItem_MouseMove;
                }

                _TextReportToolStripMenuItem = value;
                if (_TextReportToolStripMenuItem != null)
                {
                    _TextReportToolStripMenuItem.Click += __TextReportToolStripMenuItem_Click;
                    _TextReportToolStripMenuItem.MouseMove += __TextReportToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem TextLWHeadersToolStripMenuItem
        {
            get
            {
                return _TextLWHeadersToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __TextLWHeadersToolStripMenuItem_Click = TextLWHeadersToolStripMenuItem_Click;
                MouseEventHandler __TextLWHeadersToolStripMenuItem_MouseMove = TextLWKopfzeilen_MouseMove;
                if (_TextLWHeadersToolStripMenuItem != null)
                {
                    _TextLWHeadersToolStripMenuItem.Click -= __TextLWHeadersToolStripMenuItem_Click;
                    _TextLWHeadersToolStripMenuItem.MouseMove -= __TextLWHeadersToolStripMenuItem_MouseMove;
                }

                _TextLWHeadersToolStripMenuItem = value;
                if (_TextLWHeadersToolStripMenuItem != null)
                {
                    _TextLWHeadersToolStripMenuItem.Click += __TextLWHeadersToolStripMenuItem_Click;
                    _TextLWHeadersToolStripMenuItem.MouseMove += __TextLWHeadersToolStripMenuItem_MouseMove;
                }
            }
        }


        internal virtual System.Windows.Forms.ToolStripMenuItem PictureGesturesToolStripMenuItem
        {
            get
            {
                return _PictureGesturesToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __PictureGesturesToolStripMenuItem_Click = PictureGesturesToolStripMenuItem_Click;
                MouseEventHandler __PictureGesturesToolStripMenuItem_MouseMove = PictureGesturesToolStripMenuItem_MouseMove;
                if (_PictureGesturesToolStripMenuItem != null)
                {
                    _PictureGesturesToolStripMenuItem.Click -= __PictureGesturesToolStripMenuItem_Click;
                    _PictureGesturesToolStripMenuItem.MouseMove -= __PictureGesturesToolStripMenuItem_MouseMove;
                }

                _PictureGesturesToolStripMenuItem = value;
                if (_PictureGesturesToolStripMenuItem != null)
                {
                    _PictureGesturesToolStripMenuItem.Click += __PictureGesturesToolStripMenuItem_Click;
                    _PictureGesturesToolStripMenuItem.MouseMove += __PictureGesturesToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator29
        {
            get
            {
                return _ToolStripSeparator29;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator29 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem2
        {
            get
            {
                return _ToolStripMenuItem2;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                MouseEventHandler __ToolStripMenuItem2_MouseMove = ToolStripMenuItem2_MouseMove;
                EventHandler __ToolStripMenuItem2_Click = ToolStripMenuItem2_Click;
                if (_ToolStripMenuItem2 != null)
                {
                    _ToolStripMenuItem2.MouseMove -= __ToolStripMenuItem2_MouseMove;
                    _ToolStripMenuItem2.Click -= __ToolStripMenuItem2_Click;
                }

                _ToolStripMenuItem2 = value;
                if (_ToolStripMenuItem2 != null)
                {
                    _ToolStripMenuItem2.MouseMove += __ToolStripMenuItem2_MouseMove;
                    _ToolStripMenuItem2.Click += __ToolStripMenuItem2_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FieldStylesToolStripMenuItem
        {
            get
            {
                return _FieldStylesToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __FieldStylesToolStripMenuItem_Click = FieldStylesToolStripMenuItem_Click;
                if (_FieldStylesToolStripMenuItem != null)
                {
                    _FieldStylesToolStripMenuItem.Click -= __FieldStylesToolStripMenuItem_Click;
                }

                _FieldStylesToolStripMenuItem = value;
                if (_FieldStylesToolStripMenuItem != null)
                {
                    _FieldStylesToolStripMenuItem.Click += __FieldStylesToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator48
        {
            get
            {
                return _ToolStripSeparator48;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator48 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton SymbolManager_Aufrufen_ToolStripButton
        {
            get
            {
                return _SymbolManager_Aufrufen_ToolStripButton;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __SymbolManager_Aufrufen_ToolStripButton_Click = SymbolManager_Aufrufen_ToolStripButton_Click;
                if (_SymbolManager_Aufrufen_ToolStripButton != null)
                {
                    _SymbolManager_Aufrufen_ToolStripButton.Click -= __SymbolManager_Aufrufen_ToolStripButton_Click;
                }

                _SymbolManager_Aufrufen_ToolStripButton = value;
                if (_SymbolManager_Aufrufen_ToolStripButton != null)
                {
                    _SymbolManager_Aufrufen_ToolStripButton.Click += __SymbolManager_Aufrufen_ToolStripButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton FB_Editor_ToolStripButton
        {
            get
            {
                return _FB_Editor_ToolStripButton;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            set
            {
                EventHandler __FB_Editor_ToolStripButton_Click = FB_Editor_ToolStripButton_Click;
                if (_FB_Editor_ToolStripButton != null)
                {
                    _FB_Editor_ToolStripButton.Click -= __FB_Editor_ToolStripButton_Click;
                }

                _FB_Editor_ToolStripButton = value;
                if (_FB_Editor_ToolStripButton != null)
                {
                    _FB_Editor_ToolStripButton.Click += __FB_Editor_ToolStripButton_Click;
                }
            }
        }
    }
}
