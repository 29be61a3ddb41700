/*
 * VTP describes one target device and is built once through its constructor, which stores the text
 * fields as given, turns the memory and RAM text into whole numbers and casts the integer edition
 * code to CALROZO_Version. Afterwards the values are only read through getter-only properties, and
 * ToString builds the display label from name and description.
 */
using System;
using System.Windows.Forms;
using VB = Microsoft.VisualBasic;

namespace ValvoTra
{
    class VTP
    {
        // Editionen der Zielgeräte (VTP-Dateien) unter ihren CALROZO_Version-Werten.
        public static class CALROZOTyp
        {
            public const CALROZO_Version VC_COMPACT = CALROZO_Version.CALROZO_DotNetCompact;
            public const CALROZO_Version VC_COMPACT_PLUS = CALROZO_Version.CALROZO_DotNetCompactPlus;
            public const CALROZO_Version VC_PRO = CALROZO_Version.CALROZO_DotNetPro;
            public const CALROZO_Version VC_SERVER = CALROZO_Version.CALROZO_DotNet_Server;
            public const CALROZO_Version VC_EMBEDDED_C = CALROZO_Version.CALROZO_DotNet_Embedded_C;
        }


        private string _Name;
        private string _DotNetFrameWork;
        private string _Beschreibung;
        private string _Auflösung;
        private string _Platform;
        private int _Speicher;
        private int _RAM;
        private string _OS;
        private CALROZO_Version _CALROZO;

        public VTP(string name, string framework, int calrozo, string resolution, string Platform, string memory, string ram, string os, string description)
        {
            _Name = name;
            _DotNetFrameWork = framework;
            _Beschreibung = description;
            _Auflösung = resolution;
            _Platform = Platform;
            // Val reads only the leading number, so "512 MB" gives 512 and text without digits
            // gives 0. Math.Round rounds halves to even, so "2.5" gives 2. checked makes values
            // beyond the int range throw OverflowException instead of wrapping.
            _Speicher = checked((int)Math.Round(VB.Conversion.Val(memory)));
            _RAM = checked((int)Math.Round(VB.Conversion.Val(ram)));
            _OS = os;
            // The cast accepts any int, even one with no named CALROZO_Version member.
            _CALROZO = (CALROZO_Version)calrozo;
        }

        public override string ToString()
        {
            // A null or empty description leaves just the name, so name "A" with description "B"
            // shows as "A - B" and with "" as "A".
            if (_Beschreibung != null && _Beschreibung != string.Empty)
            {
                return _Name + " - " + _Beschreibung;
            }
            else
            {
                return _Name;
            }
        }

        /// <summary>
        /// Browsable(false) keeps Name out of property grids.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public string Name
        {
            get
            {
                return _Name;
            }
        }

        public string DotNetFrameWork
        {
            get
            {
                return _DotNetFrameWork;
            }
        }

        public string Beschreibung
        {
            get
            {
                return _Beschreibung;
            }
        }

        public string Auflösung
        {
            get { return _Auflösung; }
        }

        public string Platform
        {
            get { return _Platform; }
        }

        public int Speicher
        {
            get { return _Speicher; }
        }

        public int RAM
        {
            get { return _RAM; }
        }

        public string OS
        {
            get { return _OS; }
        }

        /// <summary>
        /// Property grids use CALROZOVersionConverter for this value instead of the enum's default
        /// converter.
        /// </summary>
        [System.ComponentModel.TypeConverter(typeof(CALROZOVersionConverter))]
        public CALROZO_Version CALROZO
        {
            get { return _CALROZO; }
        }
    }
}
