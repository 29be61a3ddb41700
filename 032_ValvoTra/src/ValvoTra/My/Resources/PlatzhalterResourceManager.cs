// Die Ressourcendatei von My.Resources fehlt: Bilder und Symbole sind leere Platzhalter
// (16 x 16, transparent), Texte leer; was der Build als ValvoTra.HTML.<Name> einbettet (die Seiten
// und Bibliotheken der Web-Fernbedienung, HTML/), kommt von dort.
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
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
            Stream s = m_Typ.Assembly.GetManifestResourceStream("ValvoTra.HTML." + name);
            if (s != null)
                return new Bitmap(s);
            PropertyInfo p = m_Typ.GetProperty(name, BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
            if (p != null && p.PropertyType == typeof(Icon))
                return Icon.FromHandle(new Bitmap(16, 16).GetHicon());
            return new Bitmap(16, 16);
        }

        public override string GetString(string name, CultureInfo culture)
        {
            Stream s = m_Typ.Assembly.GetManifestResourceStream("ValvoTra.HTML." + name);
            if (s == null)
                return string.Empty;
            using (StreamReader r = new StreamReader(s))
                return r.ReadToEnd();
        }
    }
}
