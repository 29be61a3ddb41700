// Bilder der Mal- und Kopierwerkzeuge. Die Bilddateien fehlen; jedes ist ein leerer Platzhalter (16 x 16, transparent).
using System.Drawing;

namespace ValvoTra.Properties
{
    /// <summary>
    /// Every property builds a new bitmap on each read and nothing is cached, so two reads of the
    /// same property give two separate objects.
    /// </summary>
    internal static class Resources
    {
        private static Bitmap Leer()
        {
            // Uses the default 32-bit ARGB format, whose zeroed pixels are what makes the image
            // transparent.
            return new Bitmap(16, 16);
        }

        /// <summary>
        /// All bitmap properties below share this body. Only the name differs.
        /// </summary>
        internal static Bitmap Bild_Editieren_16_16 { get { return Leer(); } }
        internal static Bitmap Bucket { get { return Leer(); } }
        internal static Bitmap Container_16_16 { get { return Leer(); } }
        internal static Bitmap Copy { get { return Leer(); } }
        internal static Bitmap Cut { get { return Leer(); } }
        internal static Bitmap Delete { get { return Leer(); } }
        internal static Bitmap Discard { get { return Leer(); } }
        internal static Bitmap Ellipse { get { return Leer(); } }
        internal static Bitmap FlipH { get { return Leer(); } }
        internal static Bitmap FlipV { get { return Leer(); } }
        internal static Bitmap FreeHandSelect { get { return Leer(); } }
        internal static Bitmap Image1X { get { return Leer(); } }
        internal static Bitmap Image2X { get { return Leer(); } }
        internal static Bitmap Image4X { get { return Leer(); } }
        internal static Bitmap Import { get { return Leer(); } }
        internal static Bitmap Line { get { return Leer(); } }
        internal static Bitmap Paste { get { return Leer(); } }
        internal static Bitmap Pen { get { return Leer(); } }
        internal static Bitmap Pipette { get { return Leer(); } }
        internal static Bitmap Polygon { get { return Leer(); } }
        internal static Bitmap Rectangle { get { return Leer(); } }
        internal static Bitmap RectangleSelect { get { return Leer(); } }
        internal static Bitmap Redo { get { return Leer(); } }
        internal static Bitmap ReplaceColor { get { return Leer(); } }
        internal static Bitmap Rubber { get { return Leer(); } }
        /// <summary>
        /// The only Icon. On each read, GetHicon makes a new icon handle from a fresh blank bitmap,
        /// and Icon.FromHandle wraps that handle.
        /// </summary>
        internal static Icon Sonne { get { return Icon.FromHandle(Leer().GetHicon()); } }
        internal static Bitmap Text { get { return Leer(); } }
        internal static Bitmap Undo { get { return Leer(); } }
        internal static Bitmap button_rechts { get { return Leer(); } }
        internal static Bitmap button_rechts1 { get { return Leer(); } }
    }
}
