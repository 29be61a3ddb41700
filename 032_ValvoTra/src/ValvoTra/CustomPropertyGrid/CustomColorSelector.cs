/*
 * Property-grid editor for CustomColor values: PaintValue draws a swatch of the colour in the
 * grid, and EditValue shows a CustomColorEditor in the editor service's drop-down. When that
 * editor reports OK, EditValue returns a new CustomColor built from its SelectedColor. The editor
 * offers an alpha channel only when every wrapped Feld is a DBReportPro or a Skala. A value that
 * is not a CustomColor is replaced by a default CustomColor, which is also what comes back if no
 * editor service is available.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Collections;
using Microsoft.VisualBasic;

namespace ValvoTra.CustomPropertyGrid
{
    public class CustomColorSelector : UITypeEditor
    {


        public CustomColorSelector() : base()
        {
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override bool GetPaintValueSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override void PaintValue(PaintValueEventArgs e)
        {
            SolidBrush solidBrush = null;
            TextureBrush textureBrush = null;
            Bitmap bmp = null;
            Graphics bmpg = null;

            try
            {

                if (e.Value != null && e.Value is CustomColor)
                {
                    // ToColor(false) supplies the colour to paint; any exception while painting is
                    // caught here and nothing further is drawn.
                    Color drawColor = ((CustomColor)e.Value).ToColor(false);
                    solidBrush = new SolidBrush(drawColor);
                    // For a partly transparent colour a black-and-white checkerboard is painted
                    // first so the translucent fill shows over it; the 4x4 bitmap holds four 2x2
                    // cells and is tiled across the swatch.
                    if (drawColor.A < 255)
                    {
                        bmp = new Bitmap(4, 4);
                        bmpg = Graphics.FromImage(bmp);
                        bmpg.FillRectangle(Brushes.White, 0, 0, 2, 2);
                        bmpg.FillRectangle(Brushes.Black, 0, 2, 2, 2);
                        bmpg.FillRectangle(Brushes.Black, 2, 0, 2, 2);
                        bmpg.FillRectangle(Brushes.White, 2, 2, 2, 2);
                        textureBrush = new TextureBrush(bmp, WrapMode.Tile);
                        e.Graphics.FillRectangle(textureBrush, e.Bounds);
                    }
                    e.Graphics.FillRectangle(solidBrush, e.Bounds);
                    drawColor = new Color();
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                // Every GDI object created above is disposed here, whether painting finished or
                // threw.
                if (solidBrush != null) { solidBrush.Dispose(); solidBrush = null; }
                if (textureBrush != null) { textureBrush.Dispose(); textureBrush = null; }
                if (bmp != null) { bmp.Dispose(); bmp = null; }
                if (bmpg != null) { bmpg.Dispose(); bmpg = null; }
            }
        }

        public override object EditValue(ITypeDescriptorContext context, System.IServiceProvider provider, object value)
        {
            CustomColor newValue;

            if (value != null && value is CustomColor)
                newValue = (CustomColor)value;
            else
                newValue = new CustomColor();

            // uses the IWindowsFormsEditorService to display a 
            // drop-down UI in the Properties window
            if (provider != null)
            {
                IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
                if (edSvc != null)
                {
                    // Alpha stays allowed unless a selected object turns out to be neither
                    // DBReportPro nor Skala; an exception during this check leaves the flag as it
                    // was at that point.
                    bool hasAlpha = true;
                    try
                    {
                        // With several objects selected, context.Instance is an array of
                        // cPropertyDescriptorWrapper, and the first object of another kind ends
                        // the scan.
                        if (Information.IsArray(context.Instance))
                        {
                            foreach (cPropertyDescriptorWrapper f in (IEnumerable)context.Instance)
                            {
                                Feld feat = (Feld)f.Unwrap;
                                if (!(feat is DBReportPro) && !(feat is Skala))
                                {
                                    hasAlpha = false;
                                    break;
                                }
                                feat = null;
                            }
                        }
                        else
                        {
                            Feld feat = (Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap;
                            if (!(feat is DBReportPro) && !(feat is Skala)) hasAlpha = false;
                            feat = null;
                        }
                    }
                    catch (Exception)
                    {
                    }

                    CustomColorEditor myEd = new CustomColorEditor(newValue, edSvc, hasAlpha);

                    // Show this as a drop down
                    edSvc.DropDownControl(myEd);

                    // Only an OK result replaces the value; otherwise the incoming CustomColor, or
                    // the new default one, is returned.
                    if (myEd.DialogResult == System.Windows.Forms.DialogResult.OK)
                    {
                        newValue = new CustomColor(myEd.SelectedColor);
                    }

                    myEd.Dispose();
                    myEd = null;
                }
                edSvc = null;
            }

            return newValue;
        }
    }

}
