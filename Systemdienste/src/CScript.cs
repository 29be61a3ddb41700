using System;
using ScriptingInterfaces.Lannetec;

/// <summary>
/// Projektskript des Beispiels (Bild 65): zeigt, was ein Skript vom Laufzeitsystem erfährt, und
/// ändert, was der Bediener sieht: Zeit, Bild, Benutzer, Meldungen, Texte, Felder und Variablen
/// über ihren Globalnamen. Es schreibt nur GR 2 PV 150 bis 191, 214 bis 229 und den Text 2201, und es füllt die
/// Tabelle auf Bild 12 (Feld 31), die sich erst zeigt, wenn ein Skript sie anlegt.
/// </summary>
public class CScript : IScript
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
    private bool m_Gestartet;
    private bool m_TabelleAngelegt;

    public CScript()
    {
        m_Name = "0";
        m_Timeout = 1000;
        m_Modus = 0;
        m_VDF_GR = 0;
        m_VDF_PV = 0;
        m_VDF_Offset = 0;
    }

    public int ExecuteScript(int Parameter, ref string Fehlerstring)
    {
        if (!m_Gestartet)
        {
            m_Gestartet = true;
            DEBUG.DPrint("Systemdienste gestartet");
        }

        //================================ Zeit ===========================================================
        int jahr = 0, monat = 0, tag = 0, stunde = 0, minute = 0, sekunde = 0, wochentag = 0;
        CALROZO.GetLocalTime(ref jahr, ref monat, ref tag, ref stunde, ref minute, ref sekunde, ref wochentag);
        VDF.WriteInt(2, 150, stunde, 0);
        VDF.WriteInt(2, 151, minute, 0);
        VDF.WriteInt(2, 152, sekunde, 0);

        //================================ Bild, Benutzer, Meldungen =====================================
        VDF.WriteInt(2, 153, CALROZO.GetPictureNumber(), 0);
        VDF.WriteASCII(2, 160, CALROZO.GetPictureName(-1), 0, 32);
        VDF.WriteASCII(2, 176, CALROZO.ReadUserName(0), 0, 32);
        VDF.WriteInt(2, 154, CALROZO.GetAlarmStatus(), 0);

        //================================ Variablen über ihren Globalnamen ===============================
        // Läufe des Skripts (GR 2 PV 155, VDF_Globalnamen.txt); die Zeit, zu der der Wert des
        // Modbus-Kanals sich zuletzt änderte (GR 0 PV 20)
        VDF.WriteInt("Dienste_Laeufe", (VDF.ReadInt("Dienste_Laeufe") + 1) % 30000, 0);
        VDF.WriteASCII(2, 214, VDF.GetLastChangeDateString(0, 20), 0, 32);

        //================================ Texte und Felder auf Bild 65 (Schalter auf GR 2 PV 156) =========
        if (CALROZO.GetPictureNumber() == 65)
        {
            if (VDF.ReadBitB(2, 156, 0, 1) == 1)
            {
                // Schalter "Text schreiben": der Text 2201 nimmt die Uhrzeit auf
                VDF.WriteBitB(2, 156, 0, 1, 0, 0);
                CALROZO.WriteFText(2201, "Text vom Skript: " + stunde.ToString("00") + ":" + minute.ToString("00") + ":" + sekunde.ToString("00"));
                DEBUG.DPrint("Systemdienste: Text 2201 geschrieben");
            }
            // Schalter "Feld 31 ausblenden" (Bit 1)
            int sichtbar = VDF.ReadBitB(2, 156, 1, 1) == 1 ? 0 : 1;
            if (CALROZO.ReadFattr(31, 99) != sichtbar)
            {
                CALROZO.WriteFattr(31, 99, sichtbar);
            }
        }

        //================================ Tabelle auf Bild 12 (Feld 31), bei jedem Aufbau des Bildes ======
        if (CALROZO.GetPictureNumber() == 12)
        {
            if (!m_TabelleAngelegt)
            {
                m_TabelleAngelegt = true;
                CALROZO.TabInit(31, 3, 0, 4, 0, "Arial", 10);
                for (int zeile = 1; zeile <= 3; zeile++)
                {
                    CALROZO.TabWriteCel(31, 1, zeile, "Kessel " + zeile);
                }
            }
        }
        else
        {
            m_TabelleAngelegt = false;
        }

        Fehlerstring = "";
        return 0;
    }

    public string Name
    {
        get { return m_Name; }
        set { m_Name = value; }
    }

    public int Timeout
    {
        get { return m_Timeout; }
        set { m_Timeout = value; }
    }

    public int Modus
    {
        get { return m_Modus; }
        set { m_Modus = value; }
    }

    public int VDF_GR
    {
        get { return m_VDF_GR; }
        set { m_VDF_GR = value; }
    }

    public int VDF_PV
    {
        get { return m_VDF_PV; }
        set { m_VDF_PV = value; }
    }

    public int VDF_Offset
    {
        get { return m_VDF_Offset; }
        set { m_VDF_Offset = value; }
    }

    public IVDF VDF
    {
        get { return m_VDF; }
        set { m_VDF = value; }
    }

    public IVOK CALROZO
    {
        get { return m_CALROZO; }
        set { m_CALROZO = value; }
    }

    public IDEBUG DEBUG
    {
        get { return m_DEBUG; }
        set { m_DEBUG = value; }
    }

    public IVISAMVB VISAMVB
    {
        get { return m_VISAMVB; }
        set { m_VISAMVB = value; }
    }
}
