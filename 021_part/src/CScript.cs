using System;

/// <summary>
/// The host sets the name, timeout, mode, VDF group, PV and offset, plus the interface objects,
/// before it calls ExecuteScript each cycle.
/// </summary>
public class CScript : ScriptingInterfaces.Lannetec.IScript
{
    // Name,Timeout,Modus, VDF_GR, VDF_PV, Offset, die werden von außen gesetzt
    ScriptingInterfaces.Lannetec.IVDF m_VDF;
    ScriptingInterfaces.Lannetec.IDEBUG m_DEBUG;
    // Das ist wichtig für das Einbinden eines Ausnahmeereignisses
    ScriptingInterfaces.Lannetec.IVOK m_CALROZO;
    ScriptingInterfaces.Lannetec.IVISAMVB m_VISAMVB;
	string m_Name;
    int m_Timeout;
    int m_Modus;
    int m_VDF_GR;
    int m_VDF_PV;
    int m_VDF_Offset;
    int m_Error;
    string m_Fehlerstring;
    bool m_BinNochDran;
    bool Helper;
    int m_DebugZeilenNummer;

    public CScript()
    {
        // These are defaults until the host sets the properties. The timeout is 1000.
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
        Nachrichten();

        if (VDF.ReadBitB(0, 1, 0, 1) == 1) // Neues ENS > für Tankauswertung * muss*
        {
            // Bit 8 follows bit 0 of the same word: set while bit 0 is set, cleared below when it
            // is not.
            VDF.WriteBitB(0, 1, 8, 1, 1, 0);
        }

        // Negating the 0/1 comparison gives 0 or -1, and -1 has every bit set, so the AND passes
        // the read bit unchanged only when bit (0,1,0) is 0.
        if (((-(VDF.ReadBitB(0, 1, 0, 1) == 0 ? 1 : 0)) & VDF.ReadBitB(0, 1, 8, 1)) != 0)
        {
            VDF.WriteBitB(0, 1, 8, 1, 0, 0);
        }

        // The fault detection bit mirrors bit (0,0,3) on every cycle.
        VDF.WriteBitB(6, 0, 4, 1, Convert.ToInt32(VDF.ReadBitB(0, 0, 3, 1)), 0); //Fehlererkennung: WAH PV(0,2)

        //Anzahl Wasser in gf-File schreiben
        VDF.WriteInt(1, 3, Convert.ToInt32(VDF.ReadInt(3, 82)), 0);

        //Startup Level        
        if (VDF.ReadBitB(0, 10, 0, 1) == 1) 
        {
            // The startup request is cleared in the same cycle that bit (1,0,0) is set, so this
            // acts as a one-shot.
            VDF.WriteBitB(0, 10, 0, 1, 0, 0);
            VDF.WriteBitB(1, 0, 0, 1, 1, 0);
        }

        //Zufallszahlen-Generator
        int endbefuellung;
        int anteilOS; int befuellung; int anteilAS; int anteilUS; int anteilAbfall; int anzeige;
        int i;
        int k;
        int zeitzaehler;
        int m;
        int n;

        // A new Random is created on every cycle and seeded from the system clock; both values in
        // this cycle come from the same instance, so they usually differ.
        System.Random rand = new System.Random();

        n = VDF.ReadInt(3, 0); //min aus import-file
        m = VDF.ReadInt(3, 1); //max aus import-file

        // Random.Next(n, m) returns n up to m-1, returns n when n equals m, and throws
        // ArgumentOutOfRangeException when the min from the import file is greater than the max.
        k = rand.Next(n, m);
        VDF.WriteInt(3, 3, k, 0);
        VDF.WriteInt(1, 1, k, 0);// WAH PV ?

        k = rand.Next(n, m);
        VDF.WriteInt(3, 24, k, 0);
        VDF.WriteInt(1, 2, k, 0);// WAH PV ?

        //BERECHNUNG NEUE WERTE
        int raumx;
        int raumy;
        int raumz;
        int neuraumx;
        int neuraumy;
        int neuraumz;
        int max;
        int min;
        int speedraum;
        int speedx;
        int speedy;
        int speedz;

        raumx = VDF.ReadInt(3,80); // WAH PV(1,7) + Offset (1,4)
        raumy = VDF.ReadInt(3,81); // WAH PV(1,8) + Offset (1,5)
        raumz = VDF.ReadInt(3,82); // WAH PV(1,9) + Offset (1,6)

        min = VDF.ReadInt(3,69); // WAH min
        max = VDF.ReadInt(3,70); // WAH max
        speedraum = VDF.ReadInt(3,83); // BEW Multiplikator (hat Faktor 10 Unterschied wegen Nachkommastelle)
        speedx = VDF.ReadInt(1,10); // WAN PV (Basis: x WAH PV)(0,5)
        speedy = VDF.ReadInt(1,11); // WAN PV (Basis: y WAH PV)(0,6)
        speedz = VDF.ReadInt(1,12); // WAN PV (Basis: z WAH PV)(0,7)

        // Each axis moves by multiplier times direction, e.g. raumx 100, speedraum 5, speedx -1
        // gives 95. The multiplier is stored with one decimal place folded in.
        neuraumx = (raumx + speedraum * (speedx));
        neuraumy = (raumy + speedraum * (speedy));
        neuraumz = (raumz + speedraum * (speedz));
    
        //x
        if (neuraumx > max)
        {
            neuraumx = max;
            VDF.WriteInt(1,10,(-1),0);
        }
        else if (neuraumx < min)
        {
            neuraumx = min;
            VDF.WriteInt(1,10,1,0);
        }

        //y
        if (neuraumy > max)
        {
            neuraumy = max;
            VDF.WriteInt(1,11,(-1),0);
        }
        else if (neuraumy < min)
        {
            neuraumy = min;
            VDF.WriteInt(1,11,1,0);
        }

        //z
        if (neuraumz > max)
        {
            neuraumz = max;
            VDF.WriteInt(1,12,(-1),0);
        }
        else if (neuraumz < min)
        {
            neuraumz = min;
            VDF.WriteInt(1,12,1,0);
        }

        //UPDATE POSITIONEN    
        VDF.WriteInt(3,80,neuraumx,0);
        VDF.WriteInt(3,81,neuraumy,0);
        VDF.WriteInt(3,82,neuraumz,0);

        //*******************TANKAUSWERTUNG**********************

        i = VDF.ReadInt(7, 6); //Schritt
        befuellung = VDF.ReadInt(7, 9); //Befüllung

        // These are the fixed shares for OS, AS, US and waste. Their sum is 10+20+30+50 = 110.
        anteilOS = 10; //OS
        anteilAS = 20; //AS
        anteilUS = 30; //US
        anteilAbfall = 50; //Abfall

        endbefuellung = VDF.ReadInt(1, 30); //Endbefüllung
        anzeige = VDF.ReadInt(7, 5); // WAN PV(3,2) WAN PV(1,1) GEF Anzeige
        k = VDF.ReadInt(7, 2); // WAN PV(2,0) WAN PV(1,2) GEF
        // neuraumz is reused here for a different value. Its earlier position value has already
        // been written at (3,82).
        neuraumz = VDF.ReadInt(0, 19); // WAN PV(0,15) TAN PV(0,11)
        zeitzaehler = VDF.ReadInt(7, 10); // WAN PV(0,19) WAN PV(1,5) GEF Zeitzähler Wasserausstoß
        n = VDF.ReadInt(7, 11); // WAN PV(0,20) WAN PV(1,6) GEF Zeit für Wasserausstoß          

        raumx = VDF.ReadInt(0, 13); //TAN PV(0,9)
        // The tank sequence runs only when TAN PV(0,9) equals 8. Any other value leaves the step
        // unchanged.
        if (raumx != 8) //Testlauf
        {
            // EXIT_FUNCTION
        }
        else
        {
            // This debug output runs on every cycle in which the tank sequence is active.
            DEBUG.DPrint("DRIN!");

            switch (i)
            {
                case 0:
                    // With the shares above, endbefuellung is 110, and the fill target in case 1 is
                    // endbefuellung*100 = 11000.
                    endbefuellung = anteilOS + anteilAS + anteilUS + anteilAbfall;
                    if (endbefuellung == 0) // RETURN
                    {
                        if (neuraumz != 3)
                        {
                            VDF.WriteInt(0, 19, 3, 0);
                        }
                        return 0;
                    }
                    else
                    {
                        VDF.WriteInt(1, 30, endbefuellung, 0);
                        VDF.WriteInt(7, 6, 1, 0);
                    }
                    break;
                case 1:// TANKBERECHNUNG
                    DEBUG.DPrint("Tank");
                    // The fill level rises by 100 each cycle. Step 2 is reached only on an exact
                    // match with endbefuellung*100, so the fill level must start at a multiple of 100 at
                    // or below the target.
                    befuellung += 100;
                    VDF.WriteInt(7, 9, befuellung, 0);
                    // The display value is refreshed only once the fill level is 1000 above the
                    // last shown value, so it updates every 10 cycles.
                    if (befuellung == anzeige + 1000)
                    {
                        VDF.WriteInt(7, 5, befuellung, 0);
                    }
                    if (befuellung == (endbefuellung * 100))
                    {
                        VDF.WriteInt(7, 6, 2, 0);
                        VDF.WriteInt(7, 1, 0, 0);
                        // The water counter is preset to 60 when filling ends. Step 4 is chosen
                        // only if anteilOS is 0, which skips the OS juice steps.
                        VDF.WriteInt(7, 10, 60, 0);
                        if (anteilOS == 0)
                        {
                            VDF.WriteInt(7, 6, 4, 0);
                        }
                    }
                    break;
                case 2:// SAFTBERECHNUNG OS    
                    DEBUG.DPrint("OSaft");
                    if (anteilOS > 0 & k != 1)
                    {
                        VDF.WriteInt(7, 2, 1, 0);
                        VDF.WriteInt(7, 15, 1, 0);
                        VDF.WriteInt(7, 19, 1, 0);
                    }
                    // n is not reset between juice steps, so the limits add up: 500 for OS, then
                    // 1500, 3000 and 5500 cycles in total.
                    if (n < anteilOS * 50)
                    {
                        n = n + 1;
                        VDF.WriteInt(7, 11, n, 0);
                    }
                    else
                    {
                        VDF.WriteInt(7, 6, 3, 0);
                        VDF.WriteInt(7, 2, 0, 0);
                        VDF.WriteInt(7, 19, 2, 0);
                        // Output 5 is set only if it is not already active, which avoids rewriting
                        // the same value every cycle.
                        if (anteilOS > 0 & k != 5)
                        {
                            VDF.WriteInt(7, 2, 5, 0);
                        }
                    }
                    break;
                case 3:// WASSERBERECHNUNG
                    DEBUG.DPrint("wasser zu o");
                    // The level drops by 1 per cycle. From 11000 down to (110-10)*100 = 10000 this
                    // takes 1000 cycles.
                    befuellung = befuellung - 1;
                    VDF.WriteInt(7, 9, befuellung, 0);
                    // The display follows in steps of 100 while the level falls.
                    if (befuellung == anzeige - 100)
                    {
                        VDF.WriteInt(7, 5, befuellung, 0);
                    }
                    if (befuellung == (endbefuellung - anteilOS) * 100)
                    {
                        VDF.WriteInt(7, 6, 4, 0);
                        VDF.WriteInt(7, 15, 0, 0);
                        VDF.WriteInt(7, 19, 0, 0);
                        VDF.WriteInt(7, 23, 1, 0);
                    }
                    break;
                case 4:// SAFTBERECHNUNG AS    
                    DEBUG.DPrint("A-saft");
                    if (anteilAS > 0 & k != 2)
                    {
                        VDF.WriteInt(7, 2, 2, 0);
                        VDF.WriteInt(7, 16, 1, 0);
                        VDF.WriteInt(7, 20, 1, 0);
                    }
                    // The limit includes anteilOS, because n continues counting from the OS phase.
                    if (n < (anteilOS + anteilAS) * 50)
                    {
                        n = n + 1;
                        VDF.WriteInt(7, 11, n, 0);
                    }
                    else
                    {
                        VDF.WriteInt(7, 6, 5, 0);
                        VDF.WriteInt(7, 2, 0, 0);
                        VDF.WriteInt(7, 20, 2, 0);
                        VDF.WriteInt(7, 23, 2, 0);
                        if (anteilAS > 0 & k != 5)
                        {
                            VDF.WriteInt(7, 2, 5, 0);
                        }
                    }
                    break;
                case 5:// WASSERBERECHNUNG
                    // When the AS share is 0, the flush is skipped and the step jumps to the US
                    // juice step. This returns 0 at once without setting Fehlerstring.
                    if (anteilAS == 0)
                    {
                        VDF.WriteInt(7, 6, 7, 0);
                        return 0;
                    }
                    befuellung = befuellung - 1;
                    VDF.WriteInt(7, 9, befuellung, 0);
                    if (befuellung == anzeige - 100)
                    {
                        VDF.WriteInt(7, 5, befuellung, 0);
                    }
                    // The flush target after AS is (110-10-20)*100 = 8000.
                    if (befuellung == (endbefuellung - anteilOS - anteilAS) * 100)
                    {
                        VDF.WriteInt(7, 6, 6, 0);
                        VDF.WriteInt(7, 16, 0, 0);
                        VDF.WriteInt(7, 20, 0, 0);
                        VDF.WriteInt(7, 23, 3, 0);
                    }
                    break;
                case 6:// SAFTBERECHNUNG US    
                    if (anteilUS > 0 & k != 3)
                    {
                        VDF.WriteInt(7, 2, 3, 0);
                        VDF.WriteInt(7, 17, 1, 0);
                        VDF.WriteInt(7, 21, 1, 0);
                    }
                    if (n < (anteilOS + anteilAS + anteilUS) * 50)
                    {
                        n = n + 1;
                        VDF.WriteInt(7, 11, n, 0);
                    }
                    else
                    {
                        VDF.WriteInt(7, 6, 7, 0);
                        VDF.WriteInt(7, 2, 0, 0);
                        VDF.WriteInt(7, 21, 2, 0);
                        VDF.WriteInt(7, 23, 4, 0);
                        if (anteilUS > 0 & k != 5)
                        {
                            VDF.WriteInt(7, 2, 5, 0);
                        }
                    }
                    break;
                case 7:// WASSERBERECHNUNG
                    // When the US share is 0, the flush is skipped and the step jumps to the waste
                    // flush.
                    if (anteilUS == 0)
                    {
                        VDF.WriteInt(7, 6, 9, 0);
                        return 0;
                    }
                    befuellung = befuellung - 1;
                    VDF.WriteInt(7, 9, befuellung, 0);
                    if (befuellung == anzeige - 100)
                    {
                        VDF.WriteInt(7, 5, befuellung, 0);
                    }
                    // The flush target after US is (110-60)*100 = 5000.
                    if (befuellung == (endbefuellung - anteilOS - anteilAS - anteilUS) * 100)
                    {
                        VDF.WriteInt(7, 6, 8, 0);
                        VDF.WriteInt(7, 17, 0, 0);
                        VDF.WriteInt(7, 21, 0, 0);
                        VDF.WriteInt(7, 23, 5, 0);
                    }
                    break;
                case 8:// SAFTBERECHNUNG ABFALL    
                    if (anteilAbfall > 0 & k != 4)
                    {
                        VDF.WriteInt(7, 2, 4, 0);
                        VDF.WriteInt(7, 18, 1, 0);
                        VDF.WriteInt(7, 22, 1, 0);
                    }
                    if (n < (anteilOS + anteilAS + anteilUS + anteilAbfall) * 50)
                    {
                        n = n + 1;
                        VDF.WriteInt(7, 11, n, 0);
                    }
                    else
                    {
                        VDF.WriteInt(7, 6, 9, 0);
                        VDF.WriteInt(7, 2, 0, 0);
                        VDF.WriteInt(7, 22, 2, 0);
                        VDF.WriteInt(7, 23, 6, 0);
                        if (anteilAbfall > 0 & k != 5)
                        {
                            VDF.WriteInt(7, 2, 5, 0);
                        }
                    }
                    break;
                case 9:// WASSERBERECHNUNG
                    // When the waste share is 0, the step goes straight to the end step.
                    if (anteilAbfall == 0)
                    {
                        VDF.WriteInt(7, 6, 10, 0);
                        return 0;
                    }
                    befuellung = befuellung - 1;
                    VDF.WriteInt(7, 9, befuellung, 0);
                    if (befuellung == anzeige - 100)
                    {
                        VDF.WriteInt(7, 5, befuellung, 0);
                    }
                    // The target is (endbefuellung - all shares)*100, which is 0 with the shares above,
                    // so the tank is fully emptied.
                    if (befuellung == (endbefuellung - anteilOS - anteilAS - anteilUS - anteilAbfall) * 100)
                    {
                        VDF.WriteInt(7, 6, 10, 0);
                        VDF.WriteInt(7, 18, 0, 0);
                        VDF.WriteInt(7, 22, 0, 0);
                        VDF.WriteInt(7, 23, 0, 0);
                    }
                    break;
                case 10:// ENDE
                    // This resets the step, the timer counters and the final fill so that the next
                    // run starts again at step 0.
                    VDF.WriteInt(7, 10, 0, 0);
                    VDF.WriteInt(1, 30, 0, 0);
                    VDF.WriteInt(7, 2, 0, 0);
                    VDF.WriteInt(7, 6, 0, 0);
                    VDF.WriteInt(7, 11, 0, 0);
                    // The PV is copied before the final fill is cleared a second time.
                    VDF.PVCopy(1, 29, 2, 5, 1, 0);
                    VDF.WriteInt(1, 30, 0, 0);
                    break;
            }
            // An error value and text are reported only on the paths that run the tank sequence.
            // Early returns and inactive cycles report 0.
            Fehlerstring = m_Fehlerstring;
            return m_Error;
        }

        return 0;
	}

    /// <summary>
    /// Nachrichten (Bild 60, GR 2) über den Nachrichtenserver des Laufzeitsystems: PV 100 = 1 schickt
    /// eine Mail, PV 103 = 1 eine SMS über das GSM-Modem; die Nummer der Nachricht steht in PV 101/104,
    /// ihr Zustand (MSGState) in PV 102/105. PV 106 = 1 fragt das Modem ab: Empfang PV 107, Guthaben
    /// in Cent PV 108, SMS im Speicher PV 109. PV 111 = 1 holt die empfangenen SMS ab und löscht sie
    /// (Anzahl PV 112), PV 113 = 1 schaltet den SMS-Empfang (gsm_receive.txt) ein.
    /// </summary>
    void Nachrichten()
    {
        if (VDF.ReadInt(2, 100) == 1)
        {
            VDF.WriteInt(2, 100, 0, 0);
            VDF.WriteInt(2, 101, CALROZO.MSGSend("EMAIL", "", "haustechnik@example.com", "Tanksimulation|Tank x steht auf " + VDF.ReadInt(3, 80)), 0);
        }
        if (VDF.ReadInt(2, 103) == 1)
        {
            VDF.WriteInt(2, 103, 0, 0);
            VDF.WriteInt(2, 104, CALROZO.MSGSend("GSMSMS", "", "+491701234567", "Tank x steht auf " + VDF.ReadInt(3, 80)), 0);
        }
        if (VDF.ReadInt(2, 106) == 1)
        {
            VDF.WriteInt(2, 106, 0, 0);
            VDF.WriteInt(2, 107, (int)CALROZO.MSG_GetQuality(), 0);
            VDF.WriteInt(2, 108, (int)Math.Round(CALROZO.MSG_GetCredit() * 100), 0);
            VDF.WriteInt(2, 109, CALROZO.MSG_Count(), 0);
        }
        if (VDF.ReadInt(2, 111) == 1)
        {
            VDF.WriteInt(2, 111, 0, 0);
            string sms = CALROZO.MSG_Fetch(true);
            VDF.WriteInt(2, 112, string.IsNullOrEmpty(sms) ? 0 : sms.Split('\n').Length, 0);
        }
        if (VDF.ReadInt(2, 113) == 1)
        {
            VDF.WriteInt(2, 113, 0, 0);
            CALROZO.ServerStart(14); // GSM_Receive
        }
        if (VDF.ReadInt(2, 101) > 0) VDF.WriteInt(2, 102, CALROZO.MSGState(VDF.ReadInt(2, 101)), 0);
        if (VDF.ReadInt(2, 104) > 0) VDF.WriteInt(2, 105, CALROZO.MSGState(VDF.ReadInt(2, 104)), 0);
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

    /// <summary>
    /// All reads and writes in ExecuteScript use this object, so it must be set before the first
    /// cycle.
    /// </summary>
    public ScriptingInterfaces.Lannetec.IVDF VDF
    {
        get
        {
            ScriptingInterfaces.Lannetec.IVDF functionReturnValue = default(ScriptingInterfaces.Lannetec.IVDF);
            functionReturnValue = m_VDF;
            return functionReturnValue;
        }
        set
        {
            m_VDF = value;
        }
    }

    public ScriptingInterfaces.Lannetec.IVOK CALROZO
    {
        get
        {
            ScriptingInterfaces.Lannetec.IVOK functionReturnValue = default(ScriptingInterfaces.Lannetec.IVOK);
            functionReturnValue = m_CALROZO;
            return functionReturnValue;
        }
        set
        {
            m_CALROZO = value;
        }
    }

    /// <summary>
    /// DEBUG must be set before the tank sequence becomes active, because that sequence prints
    /// through it.
    /// </summary>
    public ScriptingInterfaces.Lannetec.IDEBUG DEBUG
    {
        get
        {
            ScriptingInterfaces.Lannetec.IDEBUG functionReturnValue = default(ScriptingInterfaces.Lannetec.IDEBUG);
            functionReturnValue = m_DEBUG;
            return functionReturnValue;
        }
        set
        {
            m_DEBUG = value;
        }
    }

    public ScriptingInterfaces.Lannetec.IVISAMVB VISAMVB
    {
        get
        {
            ScriptingInterfaces.Lannetec.IVISAMVB functionReturnValue = default(ScriptingInterfaces.Lannetec.IVISAMVB);
            functionReturnValue = m_VISAMVB;
            return functionReturnValue;
        }
        set
        {
            m_VISAMVB = value;
        }
    }
}
