using System;
using ScriptingInterfaces;
using ScriptingInterfaces.Lannetec;

/// <summary>
/// Cyclic script run by the host through IScript. The host sets VDF, CALROZO and VISAMVB before
/// ExecuteScript is called, because they are used without a null check.
/// </summary>
public  class CScript: IScript
{
    private IVDF m_VDF;
    private IDEBUG m_DEBUG;
    private IVOK m_CALROZO;


    private IVISAMVB m_VISAMVB;

    private string m_Name;
    private int m_Timeout;
    private int m_Modus;
    private int m_VDF_GR;
    private int m_VDF_PV;
    private int m_VDF_Offset;
    private int m_Error;
    private string m_Fehlerstring;
    private bool m_BinNochDran;
    private bool Helper;
    private int m_DebugZeilenNummer;

    public CScript()
    {
        m_Name = "0";
        m_Timeout = 1000;
        m_Modus = 0;
        m_VDF_GR = 0;
        m_VDF_PV = 0;
        m_VDF_Offset = 0;
        m_Error = 0;
        m_Fehlerstring = "";
    }

    public int ExecuteScript(int Parameter, ref string Fehlerstring)
    {
        int ExecuteScriptRet = 0;
        // --- BEGIN USER CODE ---
        string AKTUELL;
        int IZAEHLER;

        int NUR1X = 0;

        //================================ Manuelle Haendwaesche ==========================================
        if (VDF.ReadBitB(0, 10, 0, 1) == 1)
        {

            // The request bit is reset first, so the manual program is started only once per set
            // bit and not again on every cycle.
            VDF.WriteBitB(0, 10, 0, 1, 0, 0);
            

            // Pruefe Zeit und Datum
            if (DateTime.Now.Day != VDF.ReadInt(0, 1))
            {
                VDF.WriteInt(0, 2, DateTime.Now.Day, 0); // aktueller Tag
                VDF.WriteInt(0, 3, DateTime.Now.Month, 0); // aktueller Monat
                VDF.WriteInt(0, 4, DateTime.Now.Year, 0); // aktuelles Jahr
                // The old day is written last, after day, month and year are stored, so the next
                // cycle no longer sees a change and the log file name is rebuilt only once per new
                // day.
                VDF.WriteInt(0, 1, DateTime.Now.Day, 0); // alter Tag
                // Marks that the log file name must be rebuilt further down in this cycle.
                NUR1X = 1;
            }

            VDF.WriteBitB(0, 5, 0, 1, 1 , 0);

            // Bit 19 selects the tank source: 0 reads the program number from register 7 and takes
            // the text from array 50, 1 reads it from register 14 and takes the text from array
            // 48. Both branches must be kept in step when a program is changed.
            if (VDF.ReadBitB(0, 19, 0, 1) == 0)
            {

                switch (VDF.ReadInt(0, 7))

                {
                    
                    case 1: // Hauptwasch (Speiseresten entsorgen und heisswasserueberbrausen)
                        VDF.WriteInt(0, 8, 100, 0);
                        VDF.WriteInt(0, 49, 4, 0);
                        VDF.WriteInt(0, 42, 1, 0);
                        break;


                    case 2: // Spuelen (30 sec)
                        VDF.WriteInt(0, 8, 101, 0);
                        VDF.WriteInt(0, 49, 0, 0);
                        VDF.WriteInt(0, 42, 2, 0);
                        CALROZO.WriteFattr(13,0,0x02AA); // Modus 2
                        // The text is copied from array 50 into array 100, up to 80 characters.
                        VDF.WriteArrayItemASCII(0, 100, 0, VDF.ReadArrayItemASCII(0, 50, 0, 80), 0);
                        break;

                    case 4: // Umwaelzung (30 sec)
                        VDF.WriteInt(0, 8, 102, 0);
                        VDF.WriteInt(0, 49, 0, 0);
                        CALROZO.WriteFattr(13,0,4);// ModusSKZ Umwalzung
                        VDF.WriteInt(0,42,4,0);
                       
                        break;

                    // An unknown program number only sets register 49 to 4 and starts no program.
                    default:
                        VDF.WriteInt(0, 49, 4, 0);
                        break;

                }

            }

            else if (VDF.ReadBitB(0, 19, 0, 1 )== 1)
            {
                switch (VDF.ReadInt(0, 14))
                {

                    case 1: // Hauptwasch (Speiseresten entsorgen und heisswasserueberbrausen)
                        VDF.WriteInt(0, 8, 100, 0);
                        VDF.WriteInt(0, 49, 4, 0);
                        VDF.WriteInt(0, 42, 1, 0);
                        break;


                    case 2: // Spuelen (30 sec)
                        VDF.WriteInt(0, 8, 101, 0);
                        VDF.WriteInt(0, 49, 0, 0);
                        VDF.WriteInt(0, 42, 2, 0);
                        CALROZO.WriteFattr(13,0,0x02AA); // Modus 2
                        // Same copy as in the other branch, but taken from array 48.
                        VDF.WriteArrayItemASCII(0, 100, 0, VDF.ReadArrayItemASCII(0, 48, 0, 80), 0);
                        break;

                    case 4: // Umwaelzung (30 sec)
                        VDF.WriteInt(0, 8, 102, 0);
                        VDF.WriteInt(0, 49, 0, 0);
                        VDF.WriteInt(0, 42, 4, 0);
                        CALROZO.WriteFattr(13,0,4);// Modus auf Umwalzung schalten
                        break;

                    default:
                        VDF.WriteInt(0, 49, 4, 0);
                        break;


                }

            }
        }
        //=================================================================================================

       

        //================================Prüfung Datum ======================================================
        if (VDF.ReadBitB(0, 9, 1, 1) == 1)
        {

            // The request bit is reset so that the file name is rebuilt only once for each
            // request.
            VDF.WriteBitB(0, 9, 1, 1, 0, 0);
            NUR1X = 1;
        }


        //=====================================Protokolldateinamen setzen=============================================================
        if (NUR1X == 1)
        {

            // The counter is fixed at 1, so the same day always gives the same file name.
            AKTUELL = "";
            IZAEHLER = 1;
            // Each date part is zero-padded and cut to its last two digits, then the counter is
            // appended. Example: day 5, month 3, year 2024 gives "05" + "03" + "24" + "1" + ".csv"
            // = "0503241.csv". A year below 10 still yields two digits through the "00" prefix.
            AKTUELL = VISAMVB.VBRight("0" + VDF.ReadInt(0, 2), 2) + VISAMVB.VBRight("0" + VDF.ReadInt(0, 3), 2) + VISAMVB.VBRight("00" + VDF.ReadInt(0, 4), 2) + IZAEHLER + ".csv";

            // The bare file name goes to arrays 16 and 15, and the name with the folder from
            // GetFolder(5) goes to arrays 12 and 11.
            VDF.WriteArrayItemASCII(0, 16, 0, AKTUELL, 0);
            VDF.WriteArrayItemASCII(0, 15, 0, AKTUELL, 0);
            AKTUELL = CALROZO.GetFolder(5) + AKTUELL;
            VDF.WriteArrayItemASCII(0, 12, 0, AKTUELL, 0);
            VDF.WriteArrayItemASCII(0, 11, 0, AKTUELL, 0);
        }
        //=============================================== Prüfung ob WTA oder WTI ==========================================================

        if (VDF.ReadBitB(0, 17, 0, 1) == 1)
        {
            // The request bit is reset first, so the indicators are switched only once for each
            // request.
            VDF.WriteBitB(0, 17, 0, 1, 0, 0);
            // Register 18 together with bit 19 selects which indicator to set. Bit 19 = 1 acts on
            // the internal indicator (bit 13.1), bit 19 = 0 acts on the external indicator (bit
            // 6.1). If register 18 holds any value other than 0 or 1, no branch runs.
            if (VDF.ReadInt(0, 18) == 1 && VDF.ReadBitB(0, 19, 0, 1) == 1)//EasyMaster aktiv
            {

                VDF.WriteBitB(0, 13, 1, 1, 1, 0); // Interne Reservetankanzeige aktiv

            }

            else if (VDF.ReadInt(0, 18) == 1 && VDF.ReadBitB(0, 19, 0, 1) == 0)//WTA aktiv
            {
                VDF.WriteBitB(0, 6, 1, 1, 1, 0); // Externe Reservetankanzeige aktiv

            }

            else if (VDF.ReadInt(0, 18) == 0 && VDF.ReadBitB(0, 19, 0,1) == 1)
            {
                VDF.WriteBitB(0, 13, 1, 1, 0, 0); // Interne Reservetankanzeige nicht

            }

            else if (VDF.ReadInt(0, 18) == 0 && VDF.ReadBitB(0, 19, 0, 1) == 0)//WTA aktiv
            {

                VDF.WriteBitB(0, 6, 1, 1, 0, 0); // Externe Reservetankanzeige nicht aktiv

            }
        }


        // --- END USER CODE ---
        Fehlerstring = m_Fehlerstring;
        // m_Error and m_Fehlerstring are set only in the constructor, so this always returns 0 and
        // an empty error text.
        ExecuteScriptRet = m_Error;
        return ExecuteScriptRet;
    }
    public string Name
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_Name;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_Name = value;
            // --- END USER CODE ---
        }

    }

    public int Timeout
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_Timeout;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_Timeout = value;
            // --- END USER CODE ---
        }

    }

    public int Modus
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_Modus;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_Modus = value;
            // --- END USER CODE ---
        }

    }

    public int VDF_GR
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_VDF_GR;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_VDF_GR = value;
            // --- END USER CODE ---
        }

    }

    public int VDF_PV
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_VDF_PV;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_VDF_PV = value;
            // --- END USER CODE ---
        }

    }

    public int VDF_Offset
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_VDF_Offset;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_VDF_Offset = value;
            // --- END USER CODE ---
        }

    }

    public IVDF VDF
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_VDF;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_VDF = value;
            // --- END USER CODE ---
        }

    }

    public IVOK CALROZO
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_CALROZO;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_CALROZO = value;
            // --- END USER CODE ---
        }

    }

    public IDEBUG DEBUG
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_DEBUG;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_DEBUG = value;
            // --- END USER CODE ---
        }

    }

    public IVISAMVB VISAMVB
    {
        get
        {
            // --- BEGIN USER CODE ---
            return m_VISAMVB;
            // --- END USER CODE ---
        }

        set
        {
            // --- BEGIN USER CODE ---
            m_VISAMVB = value;
            // --- END USER CODE ---
        }

    }
   
}
