/*
 * Holds the name and visibility of one of the 16 numbered layers, 0 to 15, kept in
 * GlobalFile.Layers, and applies visibility changes to the GUI. Setting isVisible raises the
 * project change flag and runs visibleChanged. For layer 0 that switches the background of each
 * open FrmBild. For other layers it shows or hides the matching fields on the canvas and in loaded
 * containers, then updates the main menu check mark and the layer properties window. SaveAsXML and
 * LoadFromXML store and restore all 16 layers in LayerSettings.xml in the project folder, and
 * LoadFromXML ends the static loading phase.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class Layer
    {
        private string _name;
        private int _nr;
        private bool _visible;
        /// <summary>
        /// Shared by all layers. It stays true until LoadFromXML has run once, and while it is true
        /// visibleChanged leaves the layer properties window alone.
        /// </summary>
        private static bool _loading = true;

        /// <summary>
        /// The parameterless form starts as layer 1, visible, with an empty name.
        /// </summary>
        public Layer()
        {
            _nr = 1;
            _name = string.Empty;
            _visible = true;
        }

        public Layer(int nr)
        {
            _nr = nr;
            _name = string.Empty;
            _visible = true;
        }

        public string LayerName
        {
            get
            {
                if (this._name == null)
                {
                    return string.Empty;
                }
                return this._name;
            }

            // Any assignment raises the project change flag, even one that leaves the name
            // unchanged, so the names set during loading also mark the project changed. A null
            // value is stored as an empty string.
            set
            {
                if (value == null)
                {
                    _name = string.Empty;
                    GlobalFile.SetChangeFlag(true);
                }
                else
                {
                    if (Operators.CompareString(value, _name, false) != 0)
                    {
                        _name = value;
                    }
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        public int LayerNr
        {
            get
            {
                return _nr;
            }
        }
        
        public bool isVisible
        {
            get
            {
                return _visible;
            }
            // No equality check, so assigning the current value still raises the change flag and
            // reapplies visibility to every field.
            set
            {
                _visible = value;
                GlobalFile.SetChangeFlag(true);
                visibleChanged();
            }
        }

        /// <summary>
        /// For example, layer 3 named "Valves" gives "3 - Valves", and layer 3 with no name gives
        /// "3".
        /// </summary>
        public override string ToString()
        {
            if (_name == null || Operators.CompareString(_name, string.Empty, false) == 0)
                return _nr.ToString();
            else
                return _nr.ToString() + " - " + _name;
        }

        private void visibleChanged()
        {
            // Process Gui elements
            if (_nr == 0)
            {
                foreach (Form f in GlobalFile.frmMain0.dockPanel.Contents)
                {
                    if (f is FrmBild)
                    {
                        FrmBild fb = (FrmBild)f;
                        fb.SetBackgroundLayer(_visible, new System.Drawing.Size(1, 1));
                    }
                }
            }
            else
            {
                // Process visible objects on canvas
                foreach (Feld f in GlobalFile.glbProject.fieldProperties)
                {
                    // Showing a layer makes its fields visible and enabled, and also reveals any
                    // hidden field assigned to layer 0. For example, showing layer 2 brings back
                    // layer-0 fields that were hidden.
                    if (_visible)
                    {
                        if (f.Layer == _nr || (f.Layer == 0 && f.Visible == false))
                        {
                            f.Visible = _visible;
                            f.Enabled = _visible;
                        }
                    }
                    else
                    {
                        // Hiding a layer hides its own fields. Layer-0 fields are hidden only if
                        // no other layer from 1 to 15 is still visible; for example, hiding layer
                        // 3 while layer 5 is shown leaves them in place.
                        if (f.Layer == _nr || (f.Layer == 0 && !AnyOtherLayerVisible(_nr)))
                        {
                            f.Visible = _visible;
                            f.Enabled = _visible;
                        }
                    }
                }

                // Process Containers
                if (GlobalFile.glbProject.loadedContainers != null)
                {
                    foreach (ContainerData cd in GlobalFile.glbProject.loadedContainers)
                    {
                        foreach (Feld f in cd.FieldList)
                        {
                            if (_visible)
                            {
                                if (f.Layer == _nr || (f.Layer == 0 && f.Visible == false))
                                {
                                    f.Visible = _visible;
                                    f.Enabled = _visible;
                                }
                            }
                            else
                            {
                                if (f.Layer == _nr || (f.Layer == 0 && !AnyOtherLayerVisible(_nr)))
                                {
                                    f.Visible = _visible;
                                    f.Enabled = _visible;
                                }
                            }
                        }
                    }
                }
            }

            // Menu check on frmMain
            switch (_nr)
            {
                case 0:
                    {
                        GlobalFile.frmMain0.Layer0ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 1:
                    {
                        GlobalFile.frmMain0.Layer1ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 2:
                    {
                        GlobalFile.frmMain0.Layer2ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 3:
                    {
                        GlobalFile.frmMain0.Layer3ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 4:
                    {
                        GlobalFile.frmMain0.Layer4ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 5:
                    {
                        GlobalFile.frmMain0.Layer5ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 6:
                    {
                        GlobalFile.frmMain0.Layer6ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 7:
                    {
                        GlobalFile.frmMain0.Layer7ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 8:
                    {
                        GlobalFile.frmMain0.Layer8ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 9:
                    {
                        GlobalFile.frmMain0.Layer9ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 10:
                    {
                        GlobalFile.frmMain0.Layer10ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 11:
                    {
                        GlobalFile.frmMain0.Layer11ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 12:
                    {
                        GlobalFile.frmMain0.Layer12ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 13:
                    {
                        GlobalFile.frmMain0.Layer13ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 14:
                    {
                        GlobalFile.frmMain0.Layer14ToolStripMenuItem.Checked = _visible;
                        break;
                    }

                case 15:
                    {
                        GlobalFile.frmMain0.Layer15ToolStripMenuItem.Checked = _visible;
                        break;
                    }
            }

            // The properties window is updated only after loading has finished and only if an
            // instance already exists.
            if (frmLayerProperties.hasInstance && !_loading)
            {
                frmLayerProperties.getInstance().setVisible(_nr, _visible);
            }
        }

        /// <summary>
        /// Checks layers 1 to 15 except currentLayer, and never layer 0. Missing array slots and
        /// null entries count as not visible, and a null Layers array gives false.
        /// </summary>
        public static bool AnyOtherLayerVisible(int currentLayer)
        {
            int i = 1;

            do
            {
                if (GlobalFile.Layers != null)
                {
                    if (GlobalFile.Layers.Length > i)
                    {
                        if (GlobalFile.Layers[i] != null)
                        {
                            if (i != currentLayer)
                            {
                                if (GlobalFile.Layers[i].isVisible)
                                    return true;
                            }
                        }
                    }
                }
                i++;
            }
            while (i <= 15);
            return false;
        }

        /// <summary>
        /// Writes elements Layer0 to Layer15, each with a Name and a Visible child, and overwrites
        /// any existing file. Every entry from 0 to 15 must be non-null, or the exception is logged
        /// and nothing is saved.
        /// </summary>
        public static void SaveAsXML()
        {
            try
            {
                string FilePath = Path.Combine(GlobalFile.glbProject.Path, "LayerSettings.xml");
                XmlDocument doc = new XmlDocument();
                XmlNode root = doc.AppendChild(doc.CreateElement("LayerSettings"));
                if (root != null)
                {
                    int i = 0;
                    do
                    {
                        XmlNode el = root.AppendChild(doc.CreateElement("Layer" + i.ToString()));
                        if (el != null)
                        {
                            XmlNode sub = el.AppendChild(doc.CreateElement("Name"));
                            if (sub != null)
                            {
                                sub.InnerText = GlobalFile.Layers[i].LayerName;
                            }


                            sub = el.AppendChild(doc.CreateElement("Visible"));
                            if (sub != null)
                            {
                                // Negating 1 and casting unchecked to byte gives 255 for visible,
                                // and 0 gives 0 for hidden.
                                sub.InnerText = unchecked((byte)-(GlobalFile.Layers[i].isVisible ? 1 : 0)).ToString();
                            }
                        }
                        i++;
                    }
                    while (i <= 15);
                }
                doc.Save(FilePath);

            }
            catch (UnauthorizedAccessException ex)
            {
                // Both catch branches only write to the error log, so a failed save is not shown
                // to the user.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            catch (Exception ex1)
            {
                GlobalFile.WriteToErrorLog(ex1.ToString());
            }
        }

        /// <summary>
        /// Rebuilds all 16 entries of GlobalFile.Layers, which must already have at least 16 slots.
        /// If the file is missing, each layer gets the default name "Layer n", layer 0 gets the
        /// "*Layer_0" language string, and all stay visible.
        /// </summary>
        public static void LoadFromXML()
        {
            try
            {
                string FilePath = Path.Combine(GlobalFile.glbProject.Path, "LayerSettings.xml");
                if (File.Exists(FilePath))
                {
                    XmlReaderSettings settings = new XmlReaderSettings();
                    // A file that contains a DTD fails to load and ends in the message box below.
                    settings.ProhibitDtd = true;
                    settings.ValidationType = ValidationType.None;
                    XmlDocument doc = new XmlDocument();
                    using (XmlReader reader = XmlReader.Create(FilePath, settings))
                    {
                        doc.Load(reader);
                    }
                    // Takes the document element as the root, so a leading XML declaration or
                    // comment is not taken for it.
                    XmlNode root = doc.DocumentElement;
                    if (root != null)
                    {

                        int i = 0;
                        do
                        {
                            // Each load replaces the layer object. Setting isVisible on the new
                            // object then runs visibleChanged, which applies the stored visibility
                            // to fields and menus.
                            GlobalFile.Layers[i] = new Layer(i);

                            XmlNode node = root["Layer" + i.ToString()];
                            if (node != null)
                            {
                                XmlNode sub = node["Name"];
                                if (sub != null)
                                {
                                    GlobalFile.Layers[i].LayerName = sub.InnerText;
                                }

                                sub = node["Visible"];
                                if (sub != null)
                                {
                                    // Conversions.ToBoolean reads a numeric string as true when it
                                    // is nonzero, so the saved "255" gives true and "0" gives
                                    // false.
                                    GlobalFile.Layers[i].isVisible = Conversions.ToBoolean(sub.InnerText);
                                }
                            }
                            else
                            {
                                // If a layer has no element in the file, it keeps the default
                                // visibility and gets a default name. isVisible is never assigned
                                // for it, so its fields are left untouched.
                                GlobalFile.Layers[i] = new Layer(i);
                                if (i == 0)
                                    GlobalFile.Layers[0].LayerName = GlobalFile.Language.GetString("*Layer_0");
                                else
                                    GlobalFile.Layers[i].LayerName = "Layer " + i.ToString();
                            }
                            i++;
                        }
                        while (i <= 15);
                    }
                    else
                    {
                        for (int i = 0; i <= 15; i++)
                        {
                            GlobalFile.Layers[i] = new Layer(i);
                            GlobalFile.Layers[i].LayerName = "Layer " + i.ToString();
                        }
                        GlobalFile.Layers[0].LayerName = GlobalFile.Language.GetString("*Layer_0");
                    }
                }
                else
                {
                    for (int i = 0; i <= 15; i++)
                    {
                        GlobalFile.Layers[i] = new Layer(i);
                        GlobalFile.Layers[i].LayerName = "Layer " + i.ToString();
                    }
                    GlobalFile.Layers[0].LayerName = GlobalFile.Language.GetString("*Layer_0");
                }
            }
            catch (Exception ex)
            {
                // A failure partway through leaves the layers before it rebuilt and the rest as
                // they were.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            // Runs after success or failure alike, so later visibility changes always reach the
            // properties window.
            _loading = false;
        }
    }
}
