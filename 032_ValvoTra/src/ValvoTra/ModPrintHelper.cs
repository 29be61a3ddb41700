using Microsoft.VisualBasic.CompilerServices;
using System;
using System.CodeDom.Compiler;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    [StandardModule]
    internal sealed class ModPrintHelper
    {
        //Zeichnet gepunktete Box, bei Wert ungleich 0 mit Haken
        public static  void DrawCheckBox(Graphics g, int Value, int x, int y, int w, int h)
        {
            // The dotted 1px frame is always drawn. The tick is added only for a non-zero Value.
            var temp_Pen = new Pen(Color.Black);
            temp_Pen.Width = 1f;
            temp_Pen.DashStyle = DashStyle.Dot;
            g.DrawRectangle(temp_Pen, new Rectangle(x, y, w, h));
            if (Value != 0)
            {
                //Wert ungleich 0 also Haken draufmalen
                temp_Pen = new Pen(Color.Black);
                temp_Pen.Width = 2f;
                // Example: x=10, w=15 gives mx = round(17.5) = 18 (Math.Round rounds half to
                // even). The tick starts at the left middle, goes down to the bottom centre, then
                // up to the top-right corner.
                int mx = checked((int)Math.Round(unchecked(x + (w / 2.0d))));
                int my = checked((int)Math.Round(unchecked(y + (h / 2.0d))));
                g.DrawLine(temp_Pen, x, my, mx, checked(y + h));
                g.DrawLine(temp_Pen, mx, checked(y + h), checked(x + w), y);
            }
        }
        //Schreibt Texte und DrawCheckBox
        public static  void DrawBool(Graphics g, string t1, Font f1, int Value, int x, int y, int w, int h)
        {
            rightText(g, t1, f1, Brushes.Black, new Rectangle(x, y, w, h));
            int boxGap = 15;
            // The box is square with side h. It sits 15px to the right of the label rectangle, so
            // it extends beyond x + w.
            DrawCheckBox(g, Value, checked(x + w + boxGap), y, h, h);
        }
        //Schreibt 2 Texte mit Grösseren Abstand
        public static  void Draw2(Graphics g, string t1, Font f1, string T2, Font f2, Brush b, int x, int y, int w, int H)
        {
            // The label takes w/3 and the value starts at x + w/3 with width w/4. For example,
            // w=120 gives a label of 40 and a value of 30 starting at x+40.
            rightText(g, t1 + ":", f1, b, new Rectangle(x, y, checked((int)Math.Round(unchecked(w / 3.0d))), H));
            leftText(g, T2, f2, b, new Rectangle(checked((int)Math.Round(unchecked(x + (w / 3.0d)))), y, checked((int)Math.Round(unchecked(w / 4.0d * 1.0d))), H));
        }
        //Schreibt 2 Texte Standard-Abstand
        public static  void Draw4(Graphics g, string t1, Font f1, string T2, Font f2, Brush b, int x, int y, int w, int H)
        {
            // The label takes the first quarter and the value the remaining three quarters. For
            // example, w=120 gives 30 and 90.
            rightText(g, t1, f1, b, new Rectangle(x, y, checked((int)Math.Round(unchecked(w / 4.0d))), H));
            leftText(g, T2, f2, b, new Rectangle(checked((int)Math.Round(unchecked(x + (w / 4.0d)))), y, checked((int)Math.Round(unchecked(w / 4.0d * 3.0d))), H));
        }
        //Schreibt text rechtsbündig in Rect.
        //mit angegeben Farbe
        public static  void rightText(Graphics g, string t, Font f, Brush b, RectangleF rect)
        {
            var format = new StringFormat();
            format.Alignment = StringAlignment.Far;
            format.LineAlignment = StringAlignment.Center;
            // Mono (libgdiplus) leaves out a line that is taller than the rectangle, as a row is on a printer
            format.FormatFlags = StringFormatFlags.NoClip;
            g.DrawString(t, f, b, rect, format);
        }
        /// <summary>
        /// winkel is in degrees, clockwise, about the point (x, y). The format set here is never
        /// passed to DrawString, so the text is drawn from the rotated origin offset by 1px.
        /// </summary>
        public static  void rotateText(Graphics g, string t, int winkel, Font f, int x, int y)
        {
            var format = new StringFormat();
            // The state is saved and restored so the translate and rotate do not carry over to
            // later drawing on the same Graphics.
            var buffer = g.Save();
            g.TranslateTransform(x, y);
            g.RotateTransform(winkel);
            format.Alignment = StringAlignment.Near;
            format.LineAlignment = StringAlignment.Center;

            g.DrawString(t, f, Brushes.Black, 1f, 1f);
            g.Restore(buffer);
        }
        //Schreibt text linksbündig in Rect.
        //mit angegeben Farbe
        public static  void leftText(Graphics g, string t, Font f, Brush b, RectangleF rect)
        {
            var format = new StringFormat();
            format.Alignment = StringAlignment.Near;
            format.LineAlignment = StringAlignment.Center;
            // Mono (libgdiplus) leaves out a line that is taller than the rectangle, as a row is on a printer
            format.FormatFlags = StringFormatFlags.NoClip;
            g.DrawString(t, f, b, rect, format);
        }
        public static  void centerText(Graphics g, string t, Font f, Brush b, RectangleF rect)
        {
            var format = new StringFormat();
            format.Alignment = StringAlignment.Center;
            format.LineAlignment = StringAlignment.Center;
            // Mono (libgdiplus) leaves out a line that is taller than the rectangle, as a row is on a printer
            format.FormatFlags = StringFormatFlags.NoClip;
            g.DrawString(t, f, b, rect, format);
        }
        /// <summary>
        /// pos is 1-based: pos 1 tests the value 1, and pos 16 tests the sign of val. For pos = 5
        /// the mask is 2^4 = 16.
        /// </summary>
        public static  bool getBit(int val, short pos)
        {
            return pos == 16 ? val < 0 : (val & checked((long)Math.Round(Math.Pow(2.0d, checked(pos - 1))))) != 0L;
        }
    }
}
