using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmMain : System.Windows.Forms.Form
    {
        internal virtual ToolStripMenuItem FieldrezeptrezeptspeichernToolStripMenuItem
        {
            get
            {
                return _FieldrezeptrezeptspeichernToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldrezeptrezeptspeichernToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_RezeptSpeichern_Click);
                if (_FieldrezeptrezeptspeichernToolStripMenuItem != null)
                {
                    _FieldrezeptrezeptspeichernToolStripMenuItem.MouseMove -= value1;
                    _FieldrezeptrezeptspeichernToolStripMenuItem.Click -= value2;
                }

                _FieldrezeptrezeptspeichernToolStripMenuItem = value;
                if (_FieldrezeptrezeptspeichernToolStripMenuItem != null)
                {
                    _FieldrezeptrezeptspeichernToolStripMenuItem.MouseMove += value1;
                    _FieldrezeptrezeptspeichernToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldrezeptrezeptlöschenToolStripMenuItem
        {
            get
            {
                return _FieldrezeptrezeptlöschenToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldrezeptrezeptlöschenToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_RezeptLöschen_Click);
                if (_FieldrezeptrezeptlöschenToolStripMenuItem != null)
                {
                    _FieldrezeptrezeptlöschenToolStripMenuItem.MouseMove -= value1;
                    _FieldrezeptrezeptlöschenToolStripMenuItem.Click -= value2;
                }

                _FieldrezeptrezeptlöschenToolStripMenuItem = value;
                if (_FieldrezeptrezeptlöschenToolStripMenuItem != null)
                {
                    _FieldrezeptrezeptlöschenToolStripMenuItem.MouseMove += value1;
                    _FieldrezeptrezeptlöschenToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypereportsToolStripMenuItem
        {
            get
            {
                return _FieldtypereportsToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypereportsToolStripMenuItem_MouseMove);
                if (_FieldtypereportsToolStripMenuItem != null)
                {
                    _FieldtypereportsToolStripMenuItem.MouseMove -= value1;
                }

                _FieldtypereportsToolStripMenuItem = value;
                if (_FieldtypereportsToolStripMenuItem != null)
                {
                    _FieldtypereportsToolStripMenuItem.MouseMove += value1;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldreporttextToolStripMenuItem
        {
            get
            {
                return _FieldreporttextToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldreporttextToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_TextReport_Click);
                if (_FieldreporttextToolStripMenuItem != null)
                {
                    _FieldreporttextToolStripMenuItem.MouseMove -= value1;
                    _FieldreporttextToolStripMenuItem.Click -= value2;
                }

                _FieldreporttextToolStripMenuItem = value;
                if (_FieldreporttextToolStripMenuItem != null)
                {
                    _FieldreporttextToolStripMenuItem.MouseMove += value1;
                    _FieldreporttextToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldreportdbToolStripMenuItem
        {
            get
            {
                return _FieldreportdbToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldreportdbToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_DBReport_Click);
                if (_FieldreportdbToolStripMenuItem != null)
                {
                    _FieldreportdbToolStripMenuItem.MouseMove -= value1;
                    _FieldreportdbToolStripMenuItem.Click -= value2;
                }

                _FieldreportdbToolStripMenuItem = value;
                if (_FieldreportdbToolStripMenuItem != null)
                {
                    _FieldreportdbToolStripMenuItem.MouseMove += value1;
                    _FieldreportdbToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator38
        {
            get
            {
                return _ToolStripSeparator38;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator38 = value;
            }
        }

        internal virtual ToolStripMenuItem FieldtypeformfarbschalterToolStripMenuItem
        {
            get
            {
                return _FieldtypeformfarbschalterToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypeformfarbschalterToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_FormFarbSchalter_Click);
                if (_FieldtypeformfarbschalterToolStripMenuItem != null)
                {
                    _FieldtypeformfarbschalterToolStripMenuItem.MouseMove -= value1;
                    _FieldtypeformfarbschalterToolStripMenuItem.Click -= value2;
                }

                _FieldtypeformfarbschalterToolStripMenuItem = value;
                if (_FieldtypeformfarbschalterToolStripMenuItem != null)
                {
                    _FieldtypeformfarbschalterToolStripMenuItem.MouseMove += value1;
                    _FieldtypeformfarbschalterToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypesymbolanimationToolStripMenuItem
        {
            get
            {
                return _FieldtypesymbolanimationToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypesymbolanimationToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_SymbolAnimation_Click);
                if (_FieldtypesymbolanimationToolStripMenuItem != null)
                {
                    _FieldtypesymbolanimationToolStripMenuItem.MouseMove -= value1;
                    _FieldtypesymbolanimationToolStripMenuItem.Click -= value2;
                }

                _FieldtypesymbolanimationToolStripMenuItem = value;
                if (_FieldtypesymbolanimationToolStripMenuItem != null)
                {
                    _FieldtypesymbolanimationToolStripMenuItem.MouseMove += value1;
                    _FieldtypesymbolanimationToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypetabelleToolStripMenuItem
        {
            get
            {
                return _FieldtypetabelleToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypetabelleToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_Tabelle_Click);
                if (_FieldtypetabelleToolStripMenuItem != null)
                {
                    _FieldtypetabelleToolStripMenuItem.MouseMove -= value1;
                    _FieldtypetabelleToolStripMenuItem.Click -= value2;
                }

                _FieldtypetabelleToolStripMenuItem = value;
                if (_FieldtypetabelleToolStripMenuItem != null)
                {
                    _FieldtypetabelleToolStripMenuItem.MouseMove += value1;
                    _FieldtypetabelleToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypelinienanimationToolStripMenuItem
        {
            get
            {
                return _FieldtypelinienanimationToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypelinienanimationToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_LinienAnimation_Click);
                if (_FieldtypelinienanimationToolStripMenuItem != null)
                {
                    _FieldtypelinienanimationToolStripMenuItem.MouseMove -= value1;
                    _FieldtypelinienanimationToolStripMenuItem.Click -= value2;
                }

                _FieldtypelinienanimationToolStripMenuItem = value;
                if (_FieldtypelinienanimationToolStripMenuItem != null)
                {
                    _FieldtypelinienanimationToolStripMenuItem.MouseMove += value1;
                    _FieldtypelinienanimationToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypeproformatToolStripMenuItem
        {
            get
            {
                return _FieldtypeproformatToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypeproformatToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_ProFormat_Click);
                if (_FieldtypeproformatToolStripMenuItem != null)
                {
                    _FieldtypeproformatToolStripMenuItem.MouseMove -= value1;
                    _FieldtypeproformatToolStripMenuItem.Click -= value2;
                }

                _FieldtypeproformatToolStripMenuItem = value;
                if (_FieldtypeproformatToolStripMenuItem != null)
                {
                    _FieldtypeproformatToolStripMenuItem.MouseMove += value1;
                    _FieldtypeproformatToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypebildformatToolStripMenuItem
        {
            get
            {
                return _FieldtypebildformatToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypebildformatToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_BildFormat_Click);
                if (_FieldtypebildformatToolStripMenuItem != null)
                {
                    _FieldtypebildformatToolStripMenuItem.MouseMove -= value1;
                    _FieldtypebildformatToolStripMenuItem.Click -= value2;
                }

                _FieldtypebildformatToolStripMenuItem = value;
                if (_FieldtypebildformatToolStripMenuItem != null)
                {
                    _FieldtypebildformatToolStripMenuItem.MouseMove += value1;
                    _FieldtypebildformatToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypetastentransferToolStripMenuItem
        {
            get
            {
                return _FieldtypetastentransferToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypetastentransferToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_TastenTransfer_Click);
                if (_FieldtypetastentransferToolStripMenuItem != null)
                {
                    _FieldtypetastentransferToolStripMenuItem.MouseMove -= value1;
                    _FieldtypetastentransferToolStripMenuItem.Click -= value2;
                }

                _FieldtypetastentransferToolStripMenuItem = value;
                if (_FieldtypetastentransferToolStripMenuItem != null)
                {
                    _FieldtypetastentransferToolStripMenuItem.MouseMove += value1;
                    _FieldtypetastentransferToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypeprotokollblockToolStripMenuItem
        {
            get
            {
                return _FieldtypeprotokollblockToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypeprotokollblockToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_ProtokollBlock_Click);
                if (_FieldtypeprotokollblockToolStripMenuItem != null)
                {
                    _FieldtypeprotokollblockToolStripMenuItem.MouseMove -= value1;
                    _FieldtypeprotokollblockToolStripMenuItem.Click -= value2;
                }

                _FieldtypeprotokollblockToolStripMenuItem = value;
                if (_FieldtypeprotokollblockToolStripMenuItem != null)
                {
                    _FieldtypeprotokollblockToolStripMenuItem.MouseMove += value1;
                    _FieldtypeprotokollblockToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypebezeichnungToolStripMenuItem
        {
            get
            {
                return _FieldtypebezeichnungToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypebezeichnungToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_Bezeichnung_Click);
                if (_FieldtypebezeichnungToolStripMenuItem != null)
                {
                    _FieldtypebezeichnungToolStripMenuItem.MouseMove -= value1;
                    _FieldtypebezeichnungToolStripMenuItem.Click -= value2;
                }

                _FieldtypebezeichnungToolStripMenuItem = value;
                if (_FieldtypebezeichnungToolStripMenuItem != null)
                {
                    _FieldtypebezeichnungToolStripMenuItem.MouseMove += value1;
                    _FieldtypebezeichnungToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldtypemediaToolStripMenuItem
        {
            get
            {
                return _FieldtypemediaToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypemediaToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_Media_Click);
                if (_FieldtypemediaToolStripMenuItem != null)
                {
                    _FieldtypemediaToolStripMenuItem.MouseMove -= value1;
                    _FieldtypemediaToolStripMenuItem.Click -= value2;
                }

                _FieldtypemediaToolStripMenuItem = value;
                if (_FieldtypemediaToolStripMenuItem != null)
                {
                    _FieldtypemediaToolStripMenuItem.MouseMove += value1;
                    _FieldtypemediaToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator39
        {
            get
            {
                return _ToolStripSeparator39;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator39 = value;
            }
        }

        internal virtual ToolStripMenuItem FieldtypemeldestatistikToolStripMenuItem
        {
            get
            {
                return _FieldtypemeldestatistikToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldtypemeldestatistikToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(newField_MeldeStatistik_Click);
                if (_FieldtypemeldestatistikToolStripMenuItem != null)
                {
                    _FieldtypemeldestatistikToolStripMenuItem.MouseMove -= value1;
                    _FieldtypemeldestatistikToolStripMenuItem.Click -= value2;
                }

                _FieldtypemeldestatistikToolStripMenuItem = value;
                if (_FieldtypemeldestatistikToolStripMenuItem != null)
                {
                    _FieldtypemeldestatistikToolStripMenuItem.MouseMove += value1;
                    _FieldtypemeldestatistikToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem ProjectTestToolStripMenuItem
        {
            get
            {
                return _ProjectTestToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(ProjectTestToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(ProjectTestToolStripMenuItem_Click);
                if (_ProjectTestToolStripMenuItem != null)
                {
                    _ProjectTestToolStripMenuItem.MouseMove -= value1;
                    _ProjectTestToolStripMenuItem.Click -= value2;
                }

                _ProjectTestToolStripMenuItem = value;
                if (_ProjectTestToolStripMenuItem != null)
                {
                    _ProjectTestToolStripMenuItem.MouseMove += value1;
                    _ProjectTestToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator40
        {
            get
            {
                return _ToolStripSeparator40;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator40 = value;
            }
        }

        internal virtual ToolStripMenuItem Appearance_ToolTipsToolStripMenuItem
        {
            get
            {
                return _Appearance_ToolTipsToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(Appearance_ToolTipsToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(Appearance_ToolTipsToolStripMenuItem_Click);
                if (_Appearance_ToolTipsToolStripMenuItem != null)
                {
                    _Appearance_ToolTipsToolStripMenuItem.MouseMove -= value1;
                    _Appearance_ToolTipsToolStripMenuItem.Click -= value2;
                }

                _Appearance_ToolTipsToolStripMenuItem = value;
                if (_Appearance_ToolTipsToolStripMenuItem != null)
                {
                    _Appearance_ToolTipsToolStripMenuItem.MouseMove += value1;
                    _Appearance_ToolTipsToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldNumberingHorizontalToolStripMenuItem
        {
            get
            {
                return _FieldNumberingHorizontalToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldNumberingHorizontalToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(FieldNumberingHorizontalToolStripMenuItem_Click);
                if (_FieldNumberingHorizontalToolStripMenuItem != null)
                {
                    _FieldNumberingHorizontalToolStripMenuItem.MouseMove -= value1;
                    _FieldNumberingHorizontalToolStripMenuItem.Click -= value2;
                }

                _FieldNumberingHorizontalToolStripMenuItem = value;
                if (_FieldNumberingHorizontalToolStripMenuItem != null)
                {
                    _FieldNumberingHorizontalToolStripMenuItem.MouseMove += value1;
                    _FieldNumberingHorizontalToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldNumberingVertikalToolStripMenuItem
        {
            get
            {
                return _FieldNumberingVertikalToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(FieldNumberingVertikalToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(FieldNumberingVertikalToolStripMenuItem_Click);
                if (_FieldNumberingVertikalToolStripMenuItem != null)
                {
                    _FieldNumberingVertikalToolStripMenuItem.MouseMove -= value1;
                    _FieldNumberingVertikalToolStripMenuItem.Click -= value2;
                }

                _FieldNumberingVertikalToolStripMenuItem = value;
                if (_FieldNumberingVertikalToolStripMenuItem != null)
                {
                    _FieldNumberingVertikalToolStripMenuItem.MouseMove += value1;
                    _FieldNumberingVertikalToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem Container_NewToolStripMenuItem
        {
            get
            {
                return _Container_NewToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(Container_NewToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(Container_NewToolStripMenuItem_Click);
                if (_Container_NewToolStripMenuItem != null)
                {
                    _Container_NewToolStripMenuItem.MouseMove -= value1;
                    _Container_NewToolStripMenuItem.Click -= value2;
                }

                _Container_NewToolStripMenuItem = value;
                if (_Container_NewToolStripMenuItem != null)
                {
                    _Container_NewToolStripMenuItem.MouseMove += value1;
                    _Container_NewToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem Project_ChangePicSizeToolStripMenuItem
        {
            get
            {
                return _Project_ChangePicSizeToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(Project_ChangePicSizeToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(Project_ChangePicSizeToolStripMenuItem_Click);
                if (_Project_ChangePicSizeToolStripMenuItem != null)
                {
                    _Project_ChangePicSizeToolStripMenuItem.MouseMove -= value1;
                    _Project_ChangePicSizeToolStripMenuItem.Click -= value2;
                }

                _Project_ChangePicSizeToolStripMenuItem = value;
                if (_Project_ChangePicSizeToolStripMenuItem != null)
                {
                    _Project_ChangePicSizeToolStripMenuItem.MouseMove += value1;
                    _Project_ChangePicSizeToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem UpdateToolStripMenuItem
        {
            get
            {
                return _UpdateToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(UpdateToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(UpdateToolStripMenuItem_Click);
                if (_UpdateToolStripMenuItem != null)
                {
                    _UpdateToolStripMenuItem.MouseMove -= value1;
                    _UpdateToolStripMenuItem.Click -= value2;
                }

                _UpdateToolStripMenuItem = value;
                if (_UpdateToolStripMenuItem != null)
                {
                    _UpdateToolStripMenuItem.MouseMove += value1;
                    _UpdateToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator41
        {
            get
            {
                return _ToolStripSeparator41;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator41 = value;
            }
        }

        internal virtual ToolStripMenuItem Appearance_Raster
        {
            get
            {
                return _Appearance_Raster;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(Appearance_Raster_MouseMove);
                if (_Appearance_Raster != null)
                {
                    _Appearance_Raster.MouseMove -= value1;
                }

                _Appearance_Raster = value;
                if (_Appearance_Raster != null)
                {
                    _Appearance_Raster.MouseMove += value1;
                }
            }
        }

        internal virtual ToolStripMenuItem Appearance_IntelliVDF
        {
            get
            {
                return _Appearance_IntelliVDF;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(Appearance_IntelliVDF_MouseMove);
                EventHandler value2 = new EventHandler(Appearance_IntelliVDF_Click);
                if (_Appearance_IntelliVDF != null)
                {
                    _Appearance_IntelliVDF.MouseMove -= value1;
                    _Appearance_IntelliVDF.Click -= value2;
                }

                _Appearance_IntelliVDF = value;
                if (_Appearance_IntelliVDF != null)
                {
                    _Appearance_IntelliVDF.MouseMove += value1;
                    _Appearance_IntelliVDF.Click += value2;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator14
        {
            get
            {
                return _ToolStripSeparator14;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator14 = value;
            }
        }

        internal virtual ToolStripMenuItem ContainerChangeSizeToolStripMenuItem
        {
            get
            {
                return _ContainerChangeSizeToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(ContainerChangeSizeToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(ContainerChangeSizeToolStripMenuItem_Click);
                if (_ContainerChangeSizeToolStripMenuItem != null)
                {
                    _ContainerChangeSizeToolStripMenuItem.MouseMove -= value1;
                    _ContainerChangeSizeToolStripMenuItem.Click -= value2;
                }

                _ContainerChangeSizeToolStripMenuItem = value;
                if (_ContainerChangeSizeToolStripMenuItem != null)
                {
                    _ContainerChangeSizeToolStripMenuItem.MouseMove += value1;
                    _ContainerChangeSizeToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripMenuItem AppearanceRasterInactiveToolStripMenuItem
        {
            get
            {
                return _AppearanceRasterInactiveToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value1 = new MouseEventHandler(AppearanceRasterInactiveToolStripMenuItem_MouseMove);
                EventHandler value2 = new EventHandler(AppearanceRasterInactiveToolStripMenuItem_Click);
                if (_AppearanceRasterInactiveToolStripMenuItem != null)
                {
                    _AppearanceRasterInactiveToolStripMenuItem.MouseMove -= value1;
                    _AppearanceRasterInactiveToolStripMenuItem.Click -= value2;
                }

                _AppearanceRasterInactiveToolStripMenuItem = value;
                if (_AppearanceRasterInactiveToolStripMenuItem != null)
                {
                    _AppearanceRasterInactiveToolStripMenuItem.MouseMove += value1;
                    _AppearanceRasterInactiveToolStripMenuItem.Click += value2;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator42
        {
            get
            {
                return _ToolStripSeparator42;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator42 = value;
            }
        }

        internal virtual ToolStripMenuItem RasterAbstand5ToolStripMenuItem
        {
            get
            {
                return _RasterAbstand5ToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = new EventHandler(RasterAbstand5ToolStripMenuItem_Click);
                if (_RasterAbstand5ToolStripMenuItem != null)
                {
                    _RasterAbstand5ToolStripMenuItem.Click -= value1;
                }

                _RasterAbstand5ToolStripMenuItem = value;
                if (_RasterAbstand5ToolStripMenuItem != null)
                {
                    _RasterAbstand5ToolStripMenuItem.Click += value1;
                }
            }
        }
    }
}
