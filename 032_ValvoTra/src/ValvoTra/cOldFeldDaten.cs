/*
 * Holds one field's data as a flat record of properties over private fields, plus fixed-size
 * arrays for colours, three font slots, text heights, text parameters and votes. getFont turns a
 * font slot into a Font: it resolves the stored name against GlobalFile.InstalledFonts or
 * GlobalFile.FontReplacementTable, and records unresolved names in GlobalFile's lists and flags.
 * init fills the name, formula, call and hot-key strings and the font slots with space-padded
 * defaults. Both constructors allocate the arrays, but the strings stay null until init or a
 * setter runs, and getFont needs the font slot it reads to be set.
 */
using System;
using System.Linq;
using System.Drawing;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class cOldFeldDaten
    {
        int myFeldNum;

        string myFeldNam;
        int myFeldTyp;
        int myPosition1;
        int myPosition2;
        int myPosition3;
        int myPosition4;
        byte myAdresse1;
        byte myAdresse2;
        byte myAdresse3;
        int myAdresse4;
        string myFormel;
        byte myNachkomma;
        byte myMinAdr1;
        byte myMinAdr2;
        byte myMinAdr3;
        int myMinAdr4;
        byte myMaxAdr1;
        byte myMaxAdr2;
        byte myMaxAdr3;
        int myMaxAdr4;
        byte myEinFeld;
        byte myPassWort;
        byte myWinkel;
        byte myD3Darst;
        byte myMinGrenz1;
        byte myMinGrenz2;
        byte myMinGrenz3;
        int myMinGrenz4;
        byte myMaxGrenz1;
        byte myMaxGrenz2;
        byte myMaxGrenz3;
        int myMaxGrenz4;
        byte myFüNull;
        long myOffset;
        string myAufruf;
        string myHotKey;
        /// <summary>
        /// Array lengths are fixed by the constructors: 16 colours, 3 fonts, 3 text heights, 6 text
        /// parameters and 8 votes. An index outside these throws IndexOutOfRangeException.
        /// </summary>
        long[] myFarbWahl;
        string[] mySchrift;
        byte[] myTextHöhe;
        byte[] myTextPara;
        int[] myTextVote;
        int myBildNr;
        int myLayer;
        bool myFixed;
        int myRoundCorners;
        FieldEffect myEffect;
        bool myFieldgroupableBlocked;
        int myBild_Offset_verwenden;
        int myOffset_GR;
        int myOffset_PV;
        int myOffset_Array;
        int myContainerNR;
        bool myAuto_Size;
        int myMinAdr_ArrayINDEX;
        int myMaxAdr_ArrayINDEX;
        int myMinGrenz_ArrayINDEX;
        int myMaxGrenz_ArrayINDEX;

        public int FeldNum
        {
            get
            {
                return myFeldNum;
            }
            set
            {
                myFeldNum = value;
            }
        }
        public string FeldNam
        {
            get
            {
                return myFeldNam;
            }
            set
            {
                myFeldNam = value;
            }
        }
        public int FeldTyp
        {
            get
            {
                return myFeldTyp;
            }
            set
            {
                myFeldTyp = value;
            }
        }
        public int Position1
        {
            get
            {
                return myPosition1;
            }
            set
            {
                myPosition1 = value;
            }
        }
        public int Position2
        {
            get
            {
                return myPosition2;
            }
            set
            {
                myPosition2 = value;
            }
        }
        public int Position3
        {
            get
            {
                return myPosition3;
            }
            set
            {
                myPosition3 = value;
            }
        }
        public int Position4
        {
            get
            {
                return myPosition4;
            }
            set
            {
                myPosition4 = value;
            }
        }
        public byte Adresse1
        {
            get
            {
                return myAdresse1;
            }
            set
            {
                myAdresse1 = value;
            }
        }
        public byte Adresse2
        {
            get
            {
                return myAdresse2;
            }
            set
            {
                myAdresse2 = value;
            }
        }
        public byte Adresse3
        {
            get
            {
                return myAdresse3;
            }
            set
            {
                myAdresse3 = value;
            }
        }
        public int Adresse4
        {
            get
            {
                return myAdresse4;
            }
            set
            {
                myAdresse4 = value;
            }
        }
        public string Formel
        {
            get
            {
                return myFormel;
            }
            set
            {
                myFormel = value;
            }
        }
        public byte Nachkomma
        {
            get
            {
                return myNachkomma;
            }
            set
            {
                myNachkomma = value;
            }
        }
        public byte MinAdr1
        {
            get
            {
                return myMinAdr1;
            }
            set
            {
                myMinAdr1 = value;
            }
        }
        public byte MinAdr2
        {
            get
            {
                return myMinAdr2;
            }
            set
            {
                myMinAdr2 = value;
            }
        }
        public byte MinAdr3
        {
            get
            {
                return myMinAdr3;
            }
            set
            {
                myMinAdr3 = value;
            }
        }
        public int MinAdr4
        {
            get
            {
                return myMinAdr4;
            }
            set
            {
                myMinAdr4 = value;
            }
        }
        public byte MaxAdr1
        {
            get
            {
                return myMaxAdr1;
            }
            set
            {
                myMaxAdr1 = value;
            }
        }
        public byte MaxAdr2
        {
            get
            {
                return myMaxAdr2;
            }
            set
            {
                myMaxAdr2 = value;
            }
        }
        public byte MaxAdr3
        {
            get
            {
                return myMaxAdr3;
            }
            set
            {
                myMaxAdr3 = value;
            }
        }
        public int MaxAdr4
        {
            get
            {
                return myMaxAdr4;
            }
            set
            {
                myMaxAdr4 = value;
            }
        }
        public byte EinFeld
        {
            get
            {
                return myEinFeld;
            }
            set
            {
                myEinFeld = value;
            }
        }
        public byte PassWort
        {
            get
            {
                return myPassWort;
            }
            set
            {
                myPassWort = value;
            }
        }
        public byte Winkel
        {
            get
            {
                return myWinkel;
            }
            set
            {
                myWinkel = value;
            }
        }
        public byte D3Darst
        {
            get
            {
                return myD3Darst;
            }
            set
            {
                myD3Darst = value;
            }
        }
        public byte MinGrenz1
        {
            get
            {
                return myMinGrenz1;
            }
            set
            {
                myMinGrenz1 = value;
            }
        }
        public byte MinGrenz2
        {
            get
            {
                return myMinGrenz2;
            }
            set
            {
                myMinGrenz2 = value;
            }
        }
        public byte MinGrenz3
        {
            get
            {
                return myMinGrenz3;
            }
            set
            {
                myMinGrenz3 = value;
            }
        }
        public int MinGrenz4
        {
            get
            {
                return myMinGrenz4;
            }
            set
            {
                myMinGrenz4 = value;
            }
        }
        public byte MaxGrenz1
        {
            get
            {
                return myMaxGrenz1;
            }
            set
            {
                myMaxGrenz1 = value;
            }
        }
        public byte MaxGrenz2
        {
            get
            {
                return myMaxGrenz2;
            }
            set
            {
                myMaxGrenz2 = value;
            }
        }
        public byte MaxGrenz3
        {
            get
            {
                return myMaxGrenz3;
            }
            set
            {
                myMaxGrenz3 = value;
            }
        }
        public int MaxGrenz4
        {
            get
            {
                return myMaxGrenz4;
            }
            set
            {
                myMaxGrenz4 = value;
            }
        }
        public int MinAdr_ArrayIndex
        {
            get { return myMinAdr_ArrayINDEX; }
            set { myMinAdr_ArrayINDEX = value; }
        }
        public int MaxAdr_ArrayIndex
        {
            get { return myMaxAdr_ArrayINDEX; }
            set { myMaxAdr_ArrayINDEX = value; }
        }
        public int MinGrenz_ArrayIndex
        {
            get { return myMinGrenz_ArrayINDEX; }
            set { myMinGrenz_ArrayINDEX = value; }
        }
        public int MaxGrenz_ArrayIndex
        {
            get { return myMaxGrenz_ArrayINDEX; }
            set { myMaxGrenz_ArrayINDEX = value; }
        }
        public byte FüNull
        {
            get
            {
                return myFüNull;
            }
            set
            {
                myFüNull = value;
            }
        }
        public long Offset
        {
            get
            {
                return myOffset;
            }
            set
            {
                myOffset = value;
            }
        }
        public string Aufruf
        {
            get
            {
                return myAufruf;
            }
            set
            {
                myAufruf = value;
            }
        }
        public string HotKey
        {
            get
            {
                return myHotKey;
            }
            set
            {
                myHotKey = value;
            }
        }
        /// <summary>
        /// IndexerName exposes this indexer as FarbWahl to Visual Basic callers. C# uses it as
        /// this[position], with positions 0–15.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("FarbWahl")]
        public long this[int position]
        {
            get
            {
                return myFarbWahl[position];
            }
            set
            {
                myFarbWahl[position] = value;
            }
        }
        /// <summary>
        /// These get_/set_ pairs act as indexed properties over the arrays. Schrift and TextHöhe
        /// take positions 0–2, TextPara 0–5 and TextVote 0–7.
        /// </summary>
        public string get_Schrift(int position)
        {
            return mySchrift[position];
        }

        public void set_Schrift(int position, string value)
        {
            mySchrift[position] = value;
        }
        public byte get_TextHöhe(int position)
        {
            return myTextHöhe[position];
        }

        public void set_TextHöhe(int position, byte value)
        {
            myTextHöhe[position] = value;
        }
        public byte get_TextPara(int position)
        {
            return myTextPara[position];
        }

        public void set_TextPara(int position, byte value)
        {
            myTextPara[position] = value;
        }
        public int get_TextVote(int position)
        {
            return myTextVote[position];
        }

        public void set_TextVote(int position, int value)
        {
            myTextVote[position] = value;
        }
        public int BildNr
        {
            get
            {
                return myBildNr;
            }
            set
            {
                myBildNr = value;
            }
        }
        public int Layer
        {
            get
            {
                return myLayer;
            }
            set
            {
                myLayer = value;
            }
        }
        public bool Fixed
        {
            get
            {
                return myFixed;
            }
            set
            {
                myFixed = value;
            }
        }
        public bool FieldGroupableBlocked
        {
            get
            {
                return myFieldgroupableBlocked;
            }
            set
            {
                myFieldgroupableBlocked = value;
            }
        }
        public int RoundCorners
        {
            get
            {
                return myRoundCorners;
            }
            set
            {
                myRoundCorners = value;
            }
        }
        public FieldEffect Effect
        {
            get
            {
                return myEffect;
            }
            set
            {
                myEffect = value;
            }
        }
        public int Bild_Offset_verwenden
        {
            get
            {
                return myBild_Offset_verwenden;
            }
            set
            {
                myBild_Offset_verwenden = value;
            }
        }
        public int Offset_GR
        {
            get
            {
                return myOffset_GR;
            }
            set
            {
                myOffset_GR = value;
            }
        }
        public int Offset_PV
        {
            get
            {
                return myOffset_PV;
            }
            set
            {
                myOffset_PV = value;
            }
        }
        public int Offset_Array
        {
            get
            {
                return myOffset_Array;
            }
            set
            {
                myOffset_Array = value;
            }
        }
        public int ContainerNR
        {
            get
            {
                return myContainerNR;
            }
            set
            {
                myContainerNR = value;
            }
        }
        /// <summary>
        /// ArrayItem and Offset_Array share myOffset_Array, so setting either one changes both.
        /// </summary>
        public int ArrayItem
        {
            get
            {
                return myOffset_Array;
            }
            set
            {
                myOffset_Array = value;
            }
        }
        public bool Auto_Size
        {
            get
            {
                return myAuto_Size;
            }
            set
            {
                myAuto_Size = value;
            }
        }

        /// <summary>
        /// Allocates the arrays with every element 0 or null. The strings need init or set_Schrift
        /// before getFont reads them.
        /// </summary>
        public cOldFeldDaten()
        {
            myFarbWahl = new long[16];
            mySchrift = new string[3];
            myTextHöhe = new byte[3];
            myTextPara = new byte[6];
            myTextVote = new int[8];
        }

        /// <summary>
        /// Same allocation as the parameterless constructor, and it also stores the enum value of
        /// feldTyp as FeldTyp.
        /// </summary>
        public cOldFeldDaten(Feldtypen feldTyp)
        {
            myFarbWahl = new long[16];
            mySchrift = new string[3];
            myTextHöhe = new byte[3];
            myTextPara = new byte[6];
            myTextVote = new int[8];

            myFeldTyp = (int)feldTyp;
        }

        /// <summary>
        /// Only slots 0–2 build a font from the stored data; any other index returns a 10-point
        /// generic sans-serif font without touching GlobalFile. The name resolution can overwrite
        /// mySchrift[i] and update GlobalFile's font lists and flags as a side effect.
        /// </summary>
        public Font getFont(int i)
        {
            if (i >= 0 && i <= 2)
            {
                FontStyle Style = 0;
                // The low four bits of TextPara select the style: 1 bold, 2 italic, 4 strikeout, 8
                // underline. For example, 5 gives Bold | Strikeout.
                if ((get_TextPara(i) & 1) == 1)
                {
                    Style = Style | FontStyle.Bold;
                }
                if ((get_TextPara(i) & 2) == 2)
                {
                    Style = Style | FontStyle.Italic;
                }
                if ((get_TextPara(i) & 4) == 4)
                {
                    Style = Style | FontStyle.Strikeout;
                }
                if ((get_TextPara(i) & 8) == 8)
                {
                    Style = Style | FontStyle.Underline;
                }

                // A name 20 or more characters long is taken as padded, so it is matched by
                // prefix; shorter names must match exactly in the branch below.
                if (mySchrift[i].Length >= 20)
                {
                    bool foundFont = false;

                    // The StartsWith match only works if InstalledFonts holds lower-case names.
                    // Trailing padding spaces are ignored when matching; a blank name matches none.
                    foreach (string fontname in GlobalFile.InstalledFonts)
                    {
                        // The first installed name in list order that starts with the trimmed,
                        // lower-cased stored name wins. For example, "arial" padded to 20 could
                        // resolve to "arial black" if that comes first. The match replaces the
                        // stored name, so later calls with a shorter name use the exact-match
                        // branch.
                        if (mySchrift[i].Trim().Length > 0 && fontname.StartsWith(mySchrift[i].TrimEnd().ToLower()))
                        {
                            foundFont = true;
                            mySchrift[i] = fontname;
                            break;
                        }
                    }

                    if (foundFont == false)
                    {
                        // The replacement table is looked up with the untrimmed, padded name as
                        // key.
                        if (GlobalFile.FontReplacementTable.ContainsKey(mySchrift[i]))
                        {
                            mySchrift[i] = GlobalFile.FontReplacementTable[mySchrift[i]].ToString();
                            GlobalFile.FontsReplaced = true;
                        }
                        else
                        {
                            // Each unresolved name is added to UnavailableFonts only once, but
                            // InvalidFontsUsed is set on every miss.
                            if (GlobalFile.UnavailableFonts.Contains(mySchrift[i]) == false)
                                GlobalFile.UnavailableFonts.Add(mySchrift[i]);
                            GlobalFile.InvalidFontsUsed = true;
                        }
                    }
                }
                else if (Array.IndexOf(GlobalFile.InstalledFonts, mySchrift[i].ToLower()) == -1 && string.Compare(mySchrift[i].ToLower(), "ms sans serif") != 0 && string.Compare(mySchrift[i].ToLower(), "ms serif") != 0)
                {
                    // Records picture, field, 1-based slot and name separated by semicolons; slot
                    // 0 of field 12 on picture 3 with "Foo" gives "3;12;1;Foo". The entry is added
                    // on every call without a duplicate check.
                    GlobalFile.InvalidFieldsFonts.Add(BildNr + ";" + FeldNum + ";" + (i + 1) + ";" + mySchrift[i]);
                    if (GlobalFile.FontReplacementTable.ContainsKey(mySchrift[i]))
                    {
                        mySchrift[i] = GlobalFile.FontReplacementTable[mySchrift[i]].ToString();
                        GlobalFile.FontsReplaced = true;
                    }
                    else
                    {
                        if (GlobalFile.UnavailableFonts.Contains(mySchrift[i]) == false)
                            GlobalFile.UnavailableFonts.Add(mySchrift[i]);
                        GlobalFile.InvalidFontsUsed = true;
                    }
                }

                byte fontSize = get_TextHöhe(i);

                // TextHöhe is a byte, so only 0 reaches this branch, and it becomes a 10-point
                // size.
                if (fontSize <= 0)
                    fontSize = 10;

                // The Font is built from get_Schrift(i), so it uses any name replaced above,
                // padding included when no replacement happened.
                return new Font(get_Schrift(i), fontSize, Style);
            }
            else
            {
                return new Font(FontFamily.GenericSansSerif, 10);
            }
        }

        /// <summary>
        /// Sets text defaults only. FarbWahl, TextPara, TextVote and the numeric fields are left
        /// untouched.
        /// </summary>
        public void init()
        {
            int i;
            // Each of these three strings becomes 30 spaces; converting to a char array and back
            // gives the same text as the padded string.
            myFeldNam = new string(Conversions.ToCharArrayRankOne(String.Empty.PadRight(30)));
            myFormel = new string(Conversions.ToCharArrayRankOne(String.Empty.PadRight(30)));
            myAufruf = new string(Conversions.ToCharArrayRankOne(String.Empty.PadRight(30)));
            // The hot key becomes "ohne" followed by 26 spaces, 30 characters in all.
            myHotKey = new string(Conversions.ToCharArrayRankOne("ohne")).PadRight(30);
            i = 0;
            do
            {
                // "Microsoft Sans Serif" is exactly 20 characters, so PadRight(20) adds nothing.
                // The default length of 20 sends getFont down the prefix-match branch.
                mySchrift[i] = new string(Conversions.ToCharArrayRankOne("Microsoft Sans Serif")).PadRight(20);
                myTextHöhe[i] = 10;
                i = i + 1;
            }
            while (!(i > 2));
        }
    }
}
