// Die Ressourcendatei von My.Resources fehlt: Bilder und Symbole sind leere Platzhalter
// (16 x 16, transparent), Texte leer.
using System;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Resources;

namespace ValvoTra.My.Resources
{
    internal class PlatzhalterResourceManager : ResourceManager
    {
        private readonly Type m_Typ;

        public PlatzhalterResourceManager(Type typ)
        {
            m_Typ = typ;
        }

        public override object GetObject(string name, CultureInfo culture)
        {
            PropertyInfo p = m_Typ.GetProperty(name, BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
            if (p != null && p.PropertyType == typeof(Icon))
                return Icon.FromHandle(new Bitmap(16, 16).GetHicon());
            return new Bitmap(16, 16);
        }

        public override string GetString(string name, CultureInfo culture)
        {
            return string.Empty;
        }
    }
}
