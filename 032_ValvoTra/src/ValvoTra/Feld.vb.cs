/*
 * Painting helpers for a PictureBox-based control: color palettes for eight pure colors, linear
 * gradient fills, brightness scaling, a two-tone 3D border with rounded corners, and the rounded
 * outline used as the control's Region. The rounding level is read from pr_RoundCorners by
 * DrawBorder_3D and GetRegion, and from RoundCorners by DrawBorder_3D_old and
 * RectangleIntersectsRegion. Levels 1, 2 and 3 map to radii 8, 16 and 30, and level 4 to half the
 * shorter side. CalcRegionpoints fills RoundedRadius and RegionPoints with those same radii, so it
 * must run before anything reads those arrays.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Windows.Forms;

namespace ValvoTra;

public abstract partial class Feld : PictureBox
{
  /// <summary>
  /// Palettes exist only for black, white, red, green, blue, yellow, cyan and magenta, matched on
  /// R, G and B while alpha is ignored, so a slightly off shade such as (254,0,0) returns null.
  /// Callers must handle null or test first with IsSpecialColor.
  /// </summary>
  public Color[] GetColors(Color c, FieldEffect e)
  {
    // The switch value is the effect minus one: case 1 handles the effect whose underlying value
    // is 2, up to case 4 for value 5. Value 1 and every other value reach default and return null.
    switch ((int)e - 1)
    {
      case 1:
        if (c.R == 0 && c.G == 0 && c.B == 0)
        {
          // This effect returns four colors per base color; the other three effects return a
          // single color.
          return new Color[]
          {
            Color.FromArgb(255, 25, 25, 25),
            Color.FromArgb(255, 65, 65, 65),
            Color.FromArgb(255, 70, 70, 70),
            Color.FromArgb(255, 0, 0, 0)
          };
        }
        if (c.R == 255 && c.G == 255 && c.B == 255)
        {
          return new Color[]
          {
            Color.FromArgb(255, 235, 235, 235),
            Color.FromArgb(255, 255, 255, 255),
            Color.FromArgb(255, 235, 225, 225),
            Color.FromArgb(255, 255, 255, 255)
          };
        }
        if (c.R == 255 && c.G == 0 && c.B == 0)
        {
          return new Color[]
          {
            Color.FromArgb(255, 255, 70, 70),
            Color.FromArgb(255, 255, 50, 50),
            Color.FromArgb(255, 255, 120, 120),
            Color.FromArgb(255, 255, 0, 0)
          };
        }
        if (c.R == 0 && c.G == 255 && c.B == 0)
        {
          return new Color[]
          {
            Color.FromArgb(255, 70, 255, 70),
            Color.FromArgb(255, 110, 255, 110),
            Color.FromArgb(255, 120, 255, 120),
            Color.FromArgb(255, 0, 255, 0)
          };
        }
        if (c.R == 0 && c.G == 0 && c.B == 255)
        {
          return new Color[]
          {
            Color.FromArgb(255, 70, 70, 255),
            Color.FromArgb(255, 110, 110, 255),
            Color.FromArgb(255, 85, 85, 255),
            Color.FromArgb(255, 0, 0, 255)
          };
        }
        if (c.R == 255 && c.G == 255 && c.B == 0)
        {
          return new Color[]
          {
            Color.FromArgb(255, 255, 255, 180),
            Color.FromArgb(255, 255, 255, 150),
            Color.FromArgb(255, 255, 255, 85),
            Color.FromArgb(255, 255, 255, 0)
          };
        }
        if (c.R == 0 && c.G == 255 && c.B == 255)
        {
          return new Color[]
          {
            Color.FromArgb(255, 110, 255, 255),
            Color.FromArgb(255, 150, 255, 255),
            Color.FromArgb(255, 85, 255, 255),
            Color.FromArgb(255, 0, 255, 255)
          };
        }
        if (c.R == 255 && c.G == 0 && c.B == 255)
        {
          return new Color[]
          {
            Color.FromArgb(255, 255, 75, 255),
            Color.FromArgb(255, 255, 175, 255),
            Color.FromArgb(255, 255, 125, 255),
            Color.FromArgb(255, 255, 0, 255)
          };
        }
        // Any color outside the eight pure colors has no palette for this effect.
        return null;
      // Here and in the next two cases the array holds one color. Yellow and cyan both give plain
      // white in this case.
      case 2:
        if (c.R == 0 && c.G == 0 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 110, 110, 110) };
        }
        if (c.R == 255 && c.G == 255 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 150, 150, 150) };
        }
        if (c.R == 255 && c.G == 0 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 255, 150, 150) };
        }
        if (c.R == 0 && c.G == 255 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 150, 255, 150) };
        }
        if (c.R == 0 && c.G == 0 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 150, 150, 255) };
        }
        if (c.R == 255 && c.G == 255 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 255, 255, 255) };
        }
        if (c.R == 0 && c.G == 255 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 255, 255, 255) };
        }
        if (c.R == 255 && c.G == 0 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 255, 150, 255) };
        }
        return null;
      case 3:
        if (c.R == 0 && c.G == 0 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 125, 125, 125) };
        }
        if (c.R == 255 && c.G == 255 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 200, 200, 200) };
        }
        if (c.R == 255 && c.G == 0 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 255, 150, 150) };
        }
        if (c.R == 0 && c.G == 255 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 150, 255, 150) };
        }
        if (c.R == 0 && c.G == 0 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 150, 150, 255) };
        }
        if (c.R == 255 && c.G == 255 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 255, 255, 180) };
        }
        if (c.R == 0 && c.G == 255 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 180, 255, 255) };
        }
        if (c.R == 255 && c.G == 0 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 255, 150, 255) };
        }
        return null;
      // Green, yellow and cyan all give plain white in this case.
      case 4:
        if (c.R == 0 && c.G == 0 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 125, 125, 125) };
        }
        if (c.R == 255 && c.G == 255 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 200, 200, 200) };
        }
        if (c.R == 255 && c.G == 0 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 255, 200, 200) };
        }
        if (c.R == 0 && c.G == 255 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 255, 255, 255) };
        }
        if (c.R == 0 && c.G == 0 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 150, 150, 255) };
        }
        if (c.R == 255 && c.G == 255 && c.B == 0)
        {
          return new Color[] { Color.FromArgb(255, 255, 255, 255) };
        }
        if (c.R == 0 && c.G == 255 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 255, 255, 255) };
        }
        if (c.R == 255 && c.G == 0 && c.B == 255)
        {
          return new Color[] { Color.FromArgb(255, 255, 150, 255) };
        }
        return null;
      default:
        return null;
    }
  }

  /// <summary>
  /// True for exactly the eight RGB combinations that GetColors recognises, so a true result means
  /// GetColors returns a palette for effects 2 to 5. Alpha is not compared. The non-short-circuit
  /// &amp; evaluates all three comparisons and gives the same result as &amp;&amp;.
  /// </summary>
  public bool IsSpecialColor(Color c)
  {
    if (c.R == 0 & c.G == 0 & c.B == 0)
    {
      return true;
    }
    if (c.R == 255 & c.G == 255 & c.B == 255)
    {
      return true;
    }
    if (c.R == 255 & c.G == 0 & c.B == 0)
    {
      return true;
    }
    if (c.R == 0 & c.G == 255 & c.B == 0)
    {
      return true;
    }
    if (c.R == 0 & c.G == 0 & c.B == 255)
    {
      return true;
    }
    if (c.R == 255 & c.G == 255 & c.B == 0)
    {
      return true;
    }
    if (c.R == 0 & c.G == 255 & c.B == 255)
    {
      return true;
    }
    if (c.R == 255 & c.G == 0 & c.B == 255)
    {
      return true;
    }
    return false;
  }

  /// <summary>
  /// Fills the rectangle by drawing one-pixel lines whose color moves linearly from C2 at the top
  /// or left edge to C1 at the bottom or right edge. Richtung 0 or 2 draws horizontal lines down
  /// the height, 1 or 3 draws vertical lines across the width, and any other value draws nothing. A
  /// null Graphics returns at once.
  /// </summary>
  public void Gradient(Graphics goff, int X0, int Y0, int w0, int h0, Color C1, Color C2, int Richtung = 0)
  {
    if (goff == null)
    {
      return;
    }
    // With equal colors the gradient collapses to one solid fill, which is done only for a
    // positive width and height.
    if (C1.A == C2.A && C1.R == C2.R && C1.G == C2.G && C1.B == C2.B)
    {
      if (w0 > 0 && h0 > 0)
      {
        SolidBrush brush = new SolidBrush(C1);
        goff.FillRectangle(brush, X0, Y0, w0, h0);
        brush.Dispose();
        brush = null;
      }
      return;
    }
    // Index 0 holds C2, index 1 holds C1, index 3 holds the difference C2 minus C1, which can
    // range from -255 to 255, and index 2 holds the color of the current line.
    int[] alpha = new int[4];
    int[] red = new int[4];
    int[] green = new int[4];
    int[] blue = new int[4];
    alpha[1] = C1.A;
    red[1] = C1.R;
    green[1] = C1.G;
    blue[1] = C1.B;
    alpha[0] = C2.A;
    red[0] = C2.R;
    green[0] = C2.G;
    blue[0] = C2.B;
    alpha[3] = checked(alpha[0] - alpha[1]);
    red[3] = checked(red[0] - red[1]);
    green[3] = checked(green[0] - green[1]);
    blue[3] = checked(blue[0] - blue[1]);
    switch (Richtung)
    {
      case 0:
      case 2:
        if (h0 > 0)
        {
          int last = h0;
          int step = 0;
          // The loop runs from 0 to h0 inclusive, so it draws h0 + 1 lines and the last one lies
          // on Y0 + h0.
          while (step <= last)
          {
            // For example, C2 = white and C1 = black with h0 = 4: at step 2 the factor is 0.5, so
            // red = 255 - 255 * 0.5 = 127.5, which Math.Round turns into 128 under its default
            // round-half-to-even rule. The result always lies between the two input channels, so
            // FromArgb gets a valid byte.
            double factor = (double)step / (double)h0;
            alpha[2] = checked((int)Math.Round((double)alpha[0] - (double)alpha[3] * factor));
            red[2] = checked((int)Math.Round((double)red[0] - (double)red[3] * factor));
            green[2] = checked((int)Math.Round((double)green[0] - (double)green[3] * factor));
            blue[2] = checked((int)Math.Round((double)blue[0] - (double)blue[3] * factor));
            Color color = Color.FromArgb(alpha[2], red[2], green[2], blue[2]);
            Pen pen = new Pen(color);
            checked
            {
              goff.DrawLine(pen, X0, Y0 + step, X0 + w0, Y0 + step);
            }
            pen.Dispose();
            pen = null;
            color = default(Color);
            checked
            {
              step++;
            }
          }
        }

        break;
      case 1:
      case 3:
        // Same interpolation as the horizontal case, using the width as the divisor and drawing w0
        // + 1 vertical lines.
        if (w0 > 0)
        {
          int last = w0;
          int step = 0;
          while (step <= last)
          {
            double factor = (double)step / (double)w0;
            alpha[2] = checked((int)Math.Round((double)alpha[0] - (double)alpha[3] * factor));
            red[2] = checked((int)Math.Round((double)red[0] - (double)red[3] * factor));
            green[2] = checked((int)Math.Round((double)green[0] - (double)green[3] * factor));
            blue[2] = checked((int)Math.Round((double)blue[0] - (double)blue[3] * factor));
            Color color = Color.FromArgb(alpha[2], red[2], green[2], blue[2]);
            Pen pen = new Pen(color);
            checked
            {
              goff.DrawLine(pen, X0 + step, Y0, X0 + step, Y0 + h0);
            }
            pen.Dispose();
            pen = null;
            color = default(Color);
            checked
            {
              step++;
            }
          }
        }

        break;
    }
    alpha = null;
    red = null;
    green = null;
    blue = null;
  }

  /// <summary>
  /// Scales R, G and B by Brightness percent, so 100 leaves the color unchanged. For example,
  /// (200,100,0) at 150 gives 300, 150 and 0, and 300 is clamped to 255. A Brightness large enough
  /// to push a channel beyond the int range makes the checked conversion throw OverflowException.
  /// </summary>
  public Color BrightnessColor(Color Col, int Brightness)
  {
    int red = Col.R;
    int green = Col.G;
    int blue = Col.B;
    float factor = (float)((double)Brightness / 100.0);
    red = checked((int)Math.Round((double)((float)red * factor)));
    green = checked((int)Math.Round((double)((float)green * factor)));
    blue = checked((int)Math.Round((double)((float)blue * factor)));
    if (red > 255)
    {
      red = 255;
    }
    if (green > 255)
    {
      green = 255;
    }
    if (blue > 255)
    {
      blue = 255;
    }
    // A negative Brightness makes every channel negative, and these checks turn the result into
    // black.
    if (red < 0)
    {
      red = 0;
    }
    if (green < 0)
    {
      green = 0;
    }
    if (blue < 0)
    {
      blue = 0;
    }
    // The three-argument FromArgb returns a fully opaque color, so the alpha of Col is not carried
    // over.
    return Color.FromArgb(red, green, blue);
  }

  /// <summary>
  /// Draws a two-row border with rounded corners. p1 is the outer row and p3 the inner row of the
  /// top and left edges, while p2 and p4 do the same for the bottom and right edges. Each corner is
  /// drawn as a full ellipse clipped to a radius-sized square, so only one quarter arc shows.
  /// </summary>
  protected virtual void DrawBorder_3D(Graphics g, int rounding, Pen p1, Pen p2, Pen p3, Pen p4, int w, int h)
  {
    // The widths of the caller's pens are overwritten to one pixel before any drawing.
    p1.Width = 1f;
    p2.Width = 1f;
    p3.Width = 1f;
    p4.Width = 1f;

    // With a rounding level of 0 nothing is drawn, and the pens are left undisposed.
    if (pr_RoundCorners != 0)
    {
      int size = 0;
      size = ((h <= w) ? h : w);
      int radius = 0;
      // The radius is capped by level: 8, 16 or 30 for levels 1 to 3, or half the shorter side if
      // that is smaller, and half the shorter side for level 4 or any other value. For example, w
      // = 100 and h = 40 at level 2 gives size 40, which exceeds 32, so the radius is 16 and the
      // diameter is 32.
      switch (pr_RoundCorners - 1)
      {
        case 0:
          radius = ((size <= 16) ? (size / 2) : 8);
          break;
        case 1:
          radius = ((size <= 32) ? (size / 2) : 16);
          break;
        case 2:
          radius = ((size <= 60) ? (size / 2) : 30);
          break;
        case 3:
          radius = size / 2;
          break;
        default:
          radius = size / 2;
          break;
      }
      int diameter = checked(radius * 2);
      // In the top-left corner, three slightly shifted p1 ellipses thicken the outer arc, and the
      // p3 ellipse one pixel lower forms the inner arc.
      Rectangle r = new Rectangle(0, 0, radius, radius);
      Region region = new Region(r);
      g.Clip = region;
      g.DrawEllipse(p1, 0, -1, diameter, diameter);
      g.DrawEllipse(p1, -1, 0, diameter, diameter);
      g.DrawEllipse(p1, 0, 0, diameter, diameter);
      g.DrawEllipse(p3, 0, 1, diameter, diameter);
      region.Dispose();
      region = null;
      r = default(Rectangle);
      // The bottom-right corner mirrors the top-left corner with p2 as the outer arc and p4
      // shifted one pixel up and left as the inner arc.
      r = checked(new Rectangle(w - radius, h - radius, radius, radius));
      region = new Region(r);
      g.Clip = region;
      checked
      {
        g.DrawEllipse(p2, w - diameter, h - diameter, diameter, diameter);
      }
      checked
      {
        g.DrawEllipse(p2, w - diameter, h - diameter - 1, diameter, diameter);
      }
      checked
      {
        g.DrawEllipse(p2, w - diameter - 1, h - diameter, diameter, diameter);
      }
      checked
      {
        g.DrawEllipse(p4, w - diameter - 1, h - diameter - 1, diameter, diameter);
      }
      region.Dispose();
      region = null;
      r = default(Rectangle);
      // The top-right corner is split at half the radius. The upper half uses the top-edge pens p1
      // and p3, and the lower half uses p2 and p4, so the colors change partway round the arc. In
      // the 100 by 40 example the upper clip is (84,0,16,8).
      r = checked(new Rectangle(w - radius, 0, radius, (int)Math.Round((double)radius / 2.0)));
      region = new Region(r);
      g.Clip = region;
      g.DrawEllipse(p3, checked(w - diameter - 1), 0, diameter, diameter);
      g.DrawEllipse(p3, checked(w - diameter - 1), 1, diameter, diameter);
      g.DrawEllipse(p1, checked(w - diameter), 0, diameter, diameter);
      g.DrawEllipse(p3, checked(w - diameter), 1, diameter, diameter);
      region.Dispose();
      region = null;
      r = default(Rectangle);
      r = checked(new Rectangle(w - radius, (int)Math.Round((double)radius / 2.0), radius, (int)Math.Round((double)radius / 2.0)));
      region = new Region(r);
      g.Clip = region;
      g.DrawEllipse(p4, checked(w - diameter - 1), 0, diameter, diameter);
      g.DrawEllipse(p4, checked(w - diameter - 1), 1, diameter, diameter);
      g.DrawEllipse(p4, checked(w - diameter), 0, diameter, diameter);
      g.DrawEllipse(p2, checked(w - diameter), 1, diameter, diameter);
      region.Dispose();
      region = null;
      r = default(Rectangle);
      // The bottom-left corner is split the same way: p1 and p3 above the midpoint of the arc, and
      // p2 and p4 below it.
      r = checked(new Rectangle(0, h - radius, radius, (int)Math.Round((double)radius / 2.0)));
      region = new Region(r);
      g.Clip = region;
      g.DrawEllipse(p1, -1, checked(h - diameter - 1), diameter, diameter);
      g.DrawEllipse(p3, 0, checked(h - diameter - 1), diameter, diameter);
      g.DrawEllipse(p1, -1, checked(h - diameter), diameter, diameter);
      g.DrawEllipse(p3, 0, checked(h - diameter), diameter, diameter);
      region.Dispose();
      region = null;
      r = default(Rectangle);
      r = checked(new Rectangle(0, (int)Math.Round((double)h - (double)radius / 2.0), radius, (int)Math.Round((double)radius / 2.0)));
      region = new Region(r);
      g.Clip = region;
      g.DrawEllipse(p4, -1, checked(h - diameter - 1), diameter, diameter);
      g.DrawEllipse(p4, 0, checked(h - diameter - 1), diameter, diameter);
      g.DrawEllipse(p2, -1, checked(h - diameter), diameter, diameter);
      g.DrawEllipse(p2, 0, checked(h - diameter), diameter, diameter);
      region.Dispose();
      region = null;
      r = default(Rectangle);
      // The clip must be cleared before the straight edges are drawn, or they would be confined to
      // the last corner square.
      g.ResetClip();
      // For levels up to 3 the straight edges start and end a few pixels inside the radius so that
      // they meet the arcs. Level 4 and above use wider overlaps of 6 to 9 pixels.
      if (pr_RoundCorners <= 3)
      {
        checked
        {
          g.DrawLine(p1, radius - 1, 0, w - radius + 1, 0);
        }
        checked
        {
          g.DrawLine(p3, radius - 1, 1, w - radius + 1, 1);
        }
        checked
        {
          g.DrawLine(p1, 0, radius - 3, 0, h - radius + 4);
        }
        checked
        {
          g.DrawLine(p3, 1, radius - 3, 1, h - radius + 3);
        }
        checked
        {
          g.DrawLine(p2, radius - 4, h - 1, w - radius + 3, h - 1);
        }
        checked
        {
          g.DrawLine(p4, radius - 4, h - 2, w - radius + 3, h - 2);
        }
        checked
        {
          g.DrawLine(p2, w - 1, radius - 3, w - 1, h - radius + 3);
        }
        checked
        {
          g.DrawLine(p4, w - 2, radius - 3, w - 2, h - radius + 3);
        }
      }
      else
      {
        checked
        {
          g.DrawLine(p1, radius - 6, 0, w - radius + 8, 0);
        }
        checked
        {
          g.DrawLine(p3, radius - 6, 1, w - radius + 8, 1);
        }
        checked
        {
          g.DrawLine(p1, 0, radius - 8, 0, h - radius + 9);
        }
        checked
        {
          g.DrawLine(p3, 1, radius - 8, 1, h - radius + 8);
        }
        checked
        {
          g.DrawLine(p2, radius - 9, h - 1, w - radius + 8, h - 1);
        }
        checked
        {
          g.DrawLine(p4, radius - 9, h - 2, w - radius + 8, h - 2);
        }
        checked
        {
          g.DrawLine(p2, w - 1, radius - 8, w - 1, h - radius + 8);
        }
        checked
        {
          g.DrawLine(p4, w - 2, radius - 8, w - 2, h - radius + 8);
        }
      }

      // The four pens are disposed here, so after a rounded border the caller must not use them
      // again.
      p1.Dispose();
      p2.Dispose();
      p3.Dispose();
      p4.Dispose();
    }
  }

  /// <summary>
  /// Simpler border with one ellipse per corner quarter and a single line per edge, inset by one
  /// pixel. It reads RoundCorners instead of pr_RoundCorners, has no zero-level exit, does not
  /// change pen widths and does not dispose the pens. A level of 0 falls to the default and uses
  /// half the shorter side.
  /// </summary>
  protected virtual void DrawBorder_3D_old(Graphics g, int rounding, Pen p1, Pen p2, Pen p3, Pen p4, int w, int h)
  {
    int size = 0;
    size = ((h <= w) ? h : w);
    int radius = 0;
    switch (RoundCorners - 1)
    {
      case 0:
        radius = ((size <= 16) ? (size / 2) : 8);
        break;
      case 1:
        radius = ((size <= 32) ? (size / 2) : 16);
        break;
      case 2:
        radius = ((size <= 60) ? (size / 2) : 30);
        break;
      case 3:
        radius = size / 2;
        break;
      default:
        radius = size / 2;
        break;
    }

    Rectangle r = new Rectangle(0, 0, radius, radius);
    Region region = new Region(r);
    g.Clip = region;
    checked
    {
      g.DrawEllipse(p1, 1, 1, 2 * radius, 2 * radius);
    }
    region.Dispose();
    region = null;
    r = default(Rectangle);
    r = checked(new Rectangle(w - radius, h - radius, radius, radius));
    region = new Region(r);
    g.Clip = region;
    checked
    {
      g.DrawEllipse(p2, w - 2 * radius - 1, h - 2 * radius - 1, 2 * radius, 2 * radius);
    }
    region.Dispose();
    region = null;
    r = default(Rectangle);
    r = checked(new Rectangle(w - radius, 0, radius, (int)Math.Round((double)radius / 2.0)));
    region = new Region(r);
    g.Clip = region;
    checked
    {
      g.DrawEllipse(p1, w - 2 * radius - 1, 1, 2 * radius, 2 * radius);
    }
    region.Dispose();
    region = null;
    r = default(Rectangle);
    r = checked(new Rectangle(w - radius, (int)Math.Round((double)radius / 2.0), radius, (int)Math.Round((double)radius / 2.0)));
    region = new Region(r);
    g.Clip = region;
    checked
    {
      g.DrawEllipse(p2, w - 2 * radius - 1, 1, 2 * radius, 2 * radius);
    }
    region.Dispose();
    region = null;
    r = default(Rectangle);
    r = checked(new Rectangle(0, h - radius, radius, (int)Math.Round((double)radius / 2.0)));
    region = new Region(r);
    g.Clip = region;
    checked
    {
      g.DrawEllipse(p1, 1, h - 2 * radius - 1, 2 * radius, 2 * radius);
    }
    region.Dispose();
    region = null;
    r = default(Rectangle);
    r = checked(new Rectangle(0, (int)Math.Round((double)h - (double)radius / 2.0), radius, (int)Math.Round((double)radius / 2.0)));
    region = new Region(r);
    g.Clip = region;
    checked
    {
      g.DrawEllipse(p2, 1, h - 2 * radius - 1, 2 * radius, 2 * radius);
    }
    region.Dispose();
    region = null;
    r = default(Rectangle);
    g.ResetClip();
    checked
    {
      g.DrawLine(p1, radius, 1, w - radius, 1);
    }
    checked
    {
      g.DrawLine(p1, 1, radius, 1, h - radius);
    }
    checked
    {
      g.DrawLine(p2, radius, h - 1, w - radius, h - 1);
    }
    checked
    {
      g.DrawLine(p2, w - 1, radius, w - 1, h - radius);
    }
  }

  /// <summary>
  /// For indices 1 to 3, stores radii 8, 16 and 30 in RoundedRadius and, in RegionPoints, one point
  /// per row of a quarter circle. Both arrays must already exist with at least four slots, and each
  /// call replaces the lists.
  /// </summary>
  public void CalcRegionpoints()
  {
    int index = 1;
    do
    {
      // The index is shifted down by one and then replaced by a fixed radius, so index 1 gets 8,
      // index 2 gets 16 and index 3 gets 30.
      int radius = index - 1;
      switch (radius)
      {
        case 0:
          radius = 8;
          break;
        case 1:
          radius = 16;
          break;
        case 2:
          radius = 30;
          break;
      }

      RoundedRadius[index] = radius;
      RegionPoints[index] = new ArrayList();
      int y = 0;
      // Each row y from 0 to radius is scanned left to right against a circle centred at (radius,
      // radius). The point recorded is the last x that lies still outside the circle.
      while (y <= radius)
      {
        int lastOutside = 0;
        int x = 0;
        while (x <= radius)
        {
          // Every row contains at least one inside point, because (radius, y) is never farther
          // than radius from the centre, so each row adds exactly one point and the list ends with
          // radius + 1 entries.
          if (!PunktImKreis(x, y, radius, radius, radius))
          {
            lastOutside = x;
          }
          else
          {
            // For example, with radius 8 and y = 0, only x = 8 is inside the circle, so the point
            // stored is (7, 0). On the row y = radius, x = 0 is already inside, so the initial 0
            // is stored.
            Point point = default(Point);
            point.X = lastOutside;
            point.Y = y;
            RegionPoints[index].Add(point);
            break;
          }

          checked
          {
            x++;
          }
        }

        checked
        {
          y++;
        }
      }

      checked
      {
        index++;
      }
    }
    while (index <= 3);
  }

  /// <summary>
  /// Points on the circle count as inside, because the squared distance is compared with &lt;=
  /// against the squared radius.
  /// </summary>
  public bool PunktImKreis(int x, int y, int xm, int ym, int Radius)
  {
    if (checked(Math.Pow(x - xm, 2.0) + Math.Pow(y - ym, 2.0)) <= Math.Pow(Radius, 2.0))
    {
      return true;
    }

    bool result = default(bool);
    return result;
  }

  /// <summary>
  /// Builds the rounded outline of the control as a Region, with straight edges joined by four
  /// quarter arcs. It returns null when pr_RoundCorners is outside 1 to 4, or when the shorter side
  /// is below twice the fixed radius of levels 1 to 3. The caller owns the returned Region.
  /// </summary>
  public Region GetRegion()
  {
    bool tooSmall = false;
    int radius = default(int);
    if (pr_RoundCorners > 0 && pr_RoundCorners <= 4)
    {
      int left = 0;
      int top = 0;
      switch (pr_RoundCorners - 1)
      {
        case 0:
          // Comparing Height with Width picks the shorter side. For example, a 100 by 40 control
          // at level 2 has a shorter side of 40, which is at least 32, so the radius is 16.
          if (base.Height > base.Width)
          {
            if (base.Width >= 16)
            {
              radius = 8;
            }
            else
            {
              tooSmall = true;
            }
          }
          else if (base.Height >= 16)
          {
            radius = 8;
          }
          else
          {
            tooSmall = true;
          }

          break;
        case 1:
          if (base.Height > base.Width)
          {
            if (base.Width >= 32)
            {
              radius = 16;
            }
            else
            {
              tooSmall = true;
            }
          }
          else if (base.Height >= 32)
          {
            radius = 16;
          }
          else
          {
            tooSmall = true;
          }

          break;
        case 2:
          if (base.Height > base.Width)
          {
            if (base.Width >= 60)
            {
              radius = 30;
            }
            else
            {
              tooSmall = true;
            }
          }
          else if (base.Height >= 60)
          {
            radius = 30;
          }
          else
          {
            tooSmall = true;
          }

          break;
        // Level 4 has no minimum size: the radius is half the shorter side, so the shorter ends
        // become semicircles. For example, 30 by 50 gives a radius of 15 and arcs as wide as the
        // control.
        case 3:
          if (base.Height > base.Width)
          {
            radius = base.Width / 2;
          }
          else
          {
            radius = base.Height / 2;
          }

          break;
        default:
          if (base.Height > base.Width)
          {
            if (base.Width >= 16)
            {
              radius = 8;
            }
            else
            {
              tooSmall = true;
            }
          }
          else if (base.Height >= 16)
          {
            radius = 8;
          }
          else
          {
            tooSmall = true;
          }

          break;
      }

      if (!tooSmall)
      {
        // The arcs are traced clockwise from the top-right corner, starting at 270 degrees and
        // sweeping 90 degrees each time. GraphicsPath joins each segment to the previous one, and
        // CloseFigure closes the gap back to the first line.
        GraphicsPath graphicsPath = new GraphicsPath();
        GraphicsPath path = graphicsPath;
        checked
        {
          path.AddLine(left + radius, top, left + base.Width - radius * 2, top);
        }

        checked
        {
          path.AddArc(left + base.Width - radius * 2, top, radius * 2, radius * 2, 270f, 90f);
        }

        checked
        {
          path.AddLine(left + base.Width, top + radius, left + base.Width, top + base.Height - radius * 2);
        }

        checked
        {
          path.AddArc(left + base.Width - radius * 2, top + base.Height - radius * 2, radius * 2, radius * 2, 0f, 90f);
        }

        checked
        {
          path.AddLine(left + base.Width - radius * 2, top + base.Height, left + radius, top + base.Height);
        }

        checked
        {
          path.AddArc(left, top + base.Height - radius * 2, radius * 2, radius * 2, 90f, 90f);
        }

        checked
        {
          path.AddLine(left, top + base.Height - radius * 2, left, top + radius);
        }

        checked
        {
          path.AddArc(left, top, radius * 2, radius * 2, 180f, 90f);
        }

        path.CloseFigure();
        path = null;
        // The Region is built before the path is disposed, which is why the path can be released
        // immediately afterwards.
        Region region = new Region(graphicsPath);
        graphicsPath.Dispose();
        graphicsPath = null;
        return region;
      }
    }

    return null;
  }

  /// <summary>
  /// Only when RoundCorners is 0 does this test anything: it reports whether rc overlaps Position.
  /// Every other rounding level returns false.
  /// </summary>
  public bool RectangleIntersectsRegion(Rectangle rc)
  {
    switch (RoundCorners)
    {
      case 0:
        return Rectangle.Intersect(rc, Position) != Rectangle.Empty;
    }

    bool intersects = default(bool);
    return intersects;
  }
}
