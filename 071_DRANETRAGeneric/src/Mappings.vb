' Turns the driver number that DRANETRA_INIT reads from iVDF(0) into a ProgID string and a
' readable driver name. GetProgID is one Select Case. Each listed number appends its name fragment
' to strDRANETRABez and returns either a "library.class" ProgID or an empty string. DRANETRA_INIT
' calls GetProgID once on a new Mappings instance and reads strDRANETRABez for DRANETRA_Version.
' It then passes the ProgID to TypVonProgID, which loads the library named by the text before the
' first dot and looks for a type whose full name or ProgId attribute equals the whole string.
' Nothing is kept beyond the instance, so the order of calls matters only within one instance.
Option Strict Off
Option Explicit On

''' <summary>
''' Maps a driver number to its COM ProgID and builds a readable driver name. Use a fresh instance
''' per lookup, because strDRANETRABez is appended to and never reset.
''' </summary>
Class Mappings

    ''' <summary>
    ''' Prefix for every name. Calling GetProgID twice on one instance gives two names run together,
    ''' e.g. 1 then 2 gives "DRANETRA Win32-x86 MELSEC AJ71C24MELSEC FX PG-Schnittstelle".
    ''' </summary>
    Public strDRANETRABez As String = "DRANETRA Win32-x86 "

    ''' <summary>
    ''' Returns an empty string for numbers not listed (such as 0, 3, 10, 27 or above 72) and for
    ''' listed drivers without a component. DRANETRA_INIT treats an empty result as "no driver". Several
    ''' numbers share one ProgID: 8/40, 11/39, 14/21, 41/50, 57/60 and 61/70.
    ''' </summary>
    Public Function GetProgID(ByVal DRANETRA_ID As Integer) As String
        ' Numbers 1 to 72 are listed, with gaps. Each number matches exactly one branch, so the
        ' order of the cases has no effect. Each branch sets both the name and the return value,
        ' so a new driver number needs both lines to keep DRANETRA_Version consistent with the
        ' class that is created.
        Select Case DRANETRA_ID

            ' Treiber, die bis jetzt zu 32 bit umgesetzt sind.
            '
            Case 1 'DRANETRA_MMAJ
                ' The fragment is joined with no separator and relies on the trailing space of the
                ' prefix, which gives "DRANETRA Win32-x86 MELSEC AJ71C24".
                strDRANETRABez = strDRANETRABez & "MELSEC AJ71C24" '6SW10 also ME und andere Protokolle

                ' For this value TypVonProgID looks for "DRANETRA1MMAJ.dll" next to this assembly.
                ' It then returns the exported type whose full name or ProgId attribute is exactly
                ' "DRANETRA1MMAJ.VKMxMMAJ". If no type matches, tDRANETRA is Nothing and
                ' Activator.CreateInstance throws.
                GetProgID = "DRANETRA1MMAJ.VKMxMMAJ"
            Case 2 'DRANETRA_MFXP
                strDRANETRABez = strDRANETRABez & "MELSEC FX PG-Schnittstelle"
                GetProgID = "DRANETRA1MFXP.VKMxMFXP"

            Case 4 'DRANETRA_MATS
                strDRANETRABez = strDRANETRABez & "MATSUSHITA MC, FP1-10" '5Q50
                GetProgID = "DRANETRA1MATS.VKMxMATS"

            Case 5 'DRANETRA_S5PG
                strDRANETRABez = strDRANETRABez & "SIMATIC S5 AS511 (PG)"
                GetProgID = "DRANETRA1S5PG.VKMxS5PG"

            Case 6 'DRANETRA_S7EX'       6-In das Buch aufgenommen
                strDRANETRABez = strDRANETRABez & "SIMATIC S7 ext. MPI"
                GetProgID = "DRANETRA1S7EX.VKMxS7EX"

            Case 7 'DRANETRA_NETZ
                strDRANETRABez = strDRANETRABez & "IBH Soft SPS, früher Netzwerk"
                ' Only the ProgID decides which library is loaded, and the name fragment plays no
                ' part in it. Here the file searched for is "DRANETRA1PL45.dll".
                GetProgID = "DRANETRA1PL45.VKMxPL45" '(falscher Name, muß heißen DRANETRA_PL45.dranetra)

            Case 8 'DRANETRA_ARCO
                strDRANETRABez = strDRANETRABez & "S5(ARCOM(Arcnet))"
                GetProgID = "DRANETRA1ARCO.VKMxARCO"

            Case 9 'DRANETRA_BK5D
                strDRANETRABez = strDRANETRABez & "BERTHEL(K5(DPR))"
                GetProgID = "DRANETRA1BK5D.VKMxBK5D"

            Case 11
                strDRANETRABez = strDRANETRABez & "3964 (R)"
                ' Numbers 11 and 39 create the same class and differ here only in their name.
                ' DRANETRA_Auftrag still writes the chosen number into element 0 of every job it
                ' sends, so the shared class receives which of the two was selected.
                GetProgID = "DRANETRA13964.VKMx3964"

            Case 12
                strDRANETRABez = strDRANETRABez & "OPC-Client"
                GetProgID = "DRANETRA1OPC.VKMxOPC"

            Case 13
                strDRANETRABez = strDRANETRABez & "SAIA(S - Bus)"
                GetProgID = "DRANETRA1SASB.VKMxSASB"

            Case 14
                strDRANETRABez = strDRANETRABez & "Digitec PCM 100"
                GetProgID = "DRANETRA1DPCM.VKMxDPCM"

            Case 15 'DRANETRA_TWIN
                strDRANETRABez = strDRANETRABez & "Beckhoff(TWINCAT)"
                GetProgID = "DRANETRA1TWIN.VKMxTWIN"

            Case 16 'DRANETRA_PHWX
                strDRANETRABez = strDRANETRABez & "Phoenix PC WORX"
                GetProgID = "DRANETRA1PHWX.VKMxPHWX" '(komischer Name, muß heißen DRANETRA_PHWX.dranetra)

            Case 17 'DRANETRA_MVMC
                strDRANETRABez = strDRANETRABez & "Micro(Design)"
                GetProgID = "DRANETRA1MVMC.VKMxMVMC" '(falscher Name, muß heißen DRANETRA_MVMC.dranetra)

            Case 18 'DRANETRA_DK80
                strDRANETRABez = strDRANETRABez & "Mesomatic DK 800"
                GetProgID = "DRANETRA1DK80.VKMxDK80"

            Case 19 'DRANETRA_ODBC
                strDRANETRABez = strDRANETRABez & "Odbc(-DB)"
                GetProgID = "DRANETRA1ODBC.VKMxODBC"

            Case 20
                strDRANETRABez = strDRANETRABez & "COSMOS(Plueth)"
                GetProgID = "DRANETRA1PCOS.VKMxPCOS" '(falscher Name, muß heißen DRANETRA_PCOS.OCX)

            Case 21
                strDRANETRABez = strDRANETRABez & "Digitec PCM 200"
                GetProgID = "DRANETRA1DPCM.VKMxDPCM"

            Case 22 ' DRANETRA_SFMS
                strDRANETRABez = strDRANETRABez & "Softing Profiboard FMS"
                GetProgID = "DRANETRA1SFMS.VKMxSFMS"

            Case 23 'DRANETRA_FTP1	
                strDRANETRABez = strDRANETRABez & "FTP"
                GetProgID = "DRANETRA1FTP1.VKMxFTP1"

            Case 24
                strDRANETRABez = strDRANETRABez & "Kodak Ektapro P-COM"
                GetProgID = "DRANETRA1KoPj.VKMxKoPj"

            Case 25
                strDRANETRABez = strDRANETRABez & "S5/S7 Ethernet (Inat/Helmholz)"
                ' ProgIDs begin with either "DRANETRA1" or "DRANETRA_". The library file name
                ' copies that prefix literally, here "DRANETRA_HTCP.dll", so the two forms are not
                ' interchangeable.
                GetProgID = "DRANETRA_HTCP.VKMxHTCP"

            Case 26 'DRANETRA_MTCP
                strDRANETRABez = strDRANETRABez & "Melsec(TCP / IP)"
                GetProgID = "DRANETRA1MTCP.VKMxMTCP"

            Case 28 'DRANETRA_HAED
                strDRANETRABez = strDRANETRABez & "HBM AED"
                GetProgID = "DRANETRA1HAED.VKMxHAED"

            Case 29 'VKMxPiPx
                strDRANETRABez = strDRANETRABez & "Pilz Px 30/120"
                GetProgID = "DRANETRA1PiPx.VKMxPiPx"

            Case 30 'S7IP
                strDRANETRABez = strDRANETRABez & "Simatic S7 Ethernet"
                GetProgID = "DRANETRA_S7IP.VKMxS7IP"

            Case 31 'DRANETRA_W61x	
                strDRANETRABez = strDRANETRABez & "West 61 XX"
                GetProgID = "DRANETRA1W61x.VKMxW61x"

            Case 32
                strDRANETRABez = strDRANETRABez & "W&T E/A-Server (TCP/IP)"
                GetProgID = "DRANETRA_WTEA.VKMxWTEA"

            Case 33 'DRANETRA1EntS.VKMxEntS	EntreleScheil
                strDRANETRABez = strDRANETRABez & "Entrelec Schiele"
                GetProgID = "DRANETRA1EntS.VKMxEntS"

            Case 34 'DRANETRA1PCIO
                strDRANETRABez = strDRANETRABez & "PC I/O-Karte"
                ' This value has no dot, so Split returns the whole string. The library looked for
                ' is "DRANETRA1PCIO.dll", and a type matches only if its full name or ProgId
                ' attribute is exactly "DRANETRA1PCIO".
                GetProgID = "DRANETRA1PCIO"

            Case 35
                strDRANETRABez = strDRANETRABez & "H.S.S.E."
                GetProgID = "DRANETRA1HSSE.VKMxHSSE"

            Case 36 'DRANETRA1WA13.VKMxWA13	Hersteller: Wöhrle
                strDRANETRABez = strDRANETRABez & "Woehrle Soft-SPS A135"
                ' The name is still appended although the ProgID is empty. DRANETRA_INIT reads
                ' strDRANETRABez before its empty check, so DRANETRA_Version reports "DRANETRA
                ' Win32-x86 Woehrle Soft-SPS A135" while no driver object is created.
                GetProgID = String.Empty

            Case 37 'DRANETRA_S7DS.VKMxS7DS	Datasnake MPI
                strDRANETRABez = strDRANETRABez & "SIMATIC S7 Datasnake MPI"
                GetProgID = "DRANETRA_S7DS.VKMxS7DS"

            Case 38
                strDRANETRABez = strDRANETRABez & "Canbus-Novotron"
                GetProgID = "DRANETRA1CANB.VKMxCANB"

            Case 39 '3964 (R) MPI
                strDRANETRABez = strDRANETRABez & "6SM1 (3964 R)"
                GetProgID = "DRANETRA13964.VKMx3964"

            Case 40
                strDRANETRABez = strDRANETRABez & "S7 ARCOM (Arcnet)"
                GetProgID = "DRANETRA1ARCO.VKMxARCO"

            Case 41 'DRANETRA_MODB.OCX
                strDRANETRABez = strDRANETRABez & "Modbus over TCP/IP"
                GetProgID = "DRANETRA1MODB.VKMxMODB"

            Case 42 'DRANETRA_OTCP.OCX
                strDRANETRABez = strDRANETRABez & "OEM TCP/IP"
                GetProgID = "DRANETRA_OTCP.VKMxOTCP"

            Case 43 'DRANETRA_IDMR.OCX
                strDRANETRABez = strDRANETRABez & "Indramat"
                GetProgID = "DRANETRA1IDMR.VKMxIDMR"

            Case 44
                strDRANETRABez = strDRANETRABez & "Hitachi H-Series"
                GetProgID = "DRANETRA1HITA.VKMxHITA"

            Case 45
                strDRANETRABez = strDRANETRABez & "MPI-CARD"
                ' Same pattern as 36. The caller gets a readable name but no component, and
                ' DRANETRA_INIT exits early, leaving oDRANETRA Nothing.
                GetProgID = String.Empty

            Case 46
                strDRANETRABez = strDRANETRABez & "Maguire MLAN"
                GetProgID = String.Empty

            Case 47 'Soehnle S20
                strDRANETRABez = strDRANETRABez & "Soehnle S20"
                GetProgID = "DRANETRA1SW20.VKMxSW20"
            Case 48 'Reinhardt MWS5
                strDRANETRABez = strDRANETRABez & "Reinhardt MWS5"
                GetProgID = "DRANETRA1MWS5.VKMxMWS5"
            Case 49
                strDRANETRABez = strDRANETRABez & "Meßstation ALMO3"
                GetProgID = "DRANETRA1ALMO.VKMxALMO"
            Case 50
                strDRANETRABez = strDRANETRABez & "MODBUS"
                GetProgID = "DRANETRA1MODB.VKMxMODB"
            Case 51
                strDRANETRABez = strDRANETRABez & "Siemens SIMATIC S7 PRODAVE"
                GetProgID = "DRANETRA1S7PD.VKMxS7PD"
            Case 52
                strDRANETRABez = strDRANETRABez & "NOVOTRON RS 232"
                GetProgID = "DRANETRA1NOVS.VKMxNOVS"
            Case 53
                strDRANETRABez = strDRANETRABez & "ABS-SMG"
                GetProgID = "DRANETRA1ABSP.VKMxABSP"
            Case 54
                strDRANETRABez = strDRANETRABez & "GHH"
                GetProgID = "DRANETRA_GHH.VKMxGHH"
            Case 55
                strDRANETRABez = strDRANETRABez & "KEB DIN 66019"
                GetProgID = ""
            Case 56
                strDRANETRABez = strDRANETRABez & "S7 IBH-Net (IBH-Link)"
                GetProgID = "DRANETRA1KEB.VKMxKEB"
            Case 57
                strDRANETRABez = strDRANETRABez & "Wago Ethernet"
                GetProgID = "DRANETRA_WAGO.VKMxWAGO"
            Case 58
                strDRANETRABez = strDRANETRABez & "Colortronic CDS"
                GetProgID = "DRANETRA1COLC.VKMxCOLC"
            Case 59
                strDRANETRABez = strDRANETRABez & "ADAM 8000 Ethernet"
                GetProgID = "DRANETRA_AD80.VKMxAD80"
            Case 60
                strDRANETRABez = strDRANETRABez & "ADAM 6000 Ethernet"
                GetProgID = "DRANETRA_WAGO.VKMxWAGO"
            Case 61
                strDRANETRABez = strDRANETRABez & "ASCII seriell"
                GetProgID = "DRANETRA_SASC.VKMxSASC"
            Case 62
                strDRANETRABez = strDRANETRABez & "ADAM 4000"
                ' Like 34, this value has no dot. The library searched for is "DRANETRA1AD40.dll",
                ' and the type must be found by the exact string "DRANETRA1AD40".
                GetProgID = "DRANETRA1AD40"
            Case 63
                strDRANETRABez = strDRANETRABez & "MODBUS Plus"
                GetProgID = ""
            Case 64
                strDRANETRABez = strDRANETRABez & "Siemens S7 Ethernet Fetch/Write"
                GetProgID = ""
            Case 65
                strDRANETRABez = strDRANETRABez & "Siemens S7 Ethernet ISO on TCP (RFC 1006)"
                GetProgID = "DRANETRA_S7IS.VKMxS7IS"
            Case 66
                strDRANETRABez = strDRANETRABez & "Duerr"
                ' The library name is the whole text before the dot, however long, so this
                ' resolves to "DRANETRA_DUERR.dll".
                GetProgID = "DRANETRA_DUERR.VKMxDUERR"
            Case 67
                strDRANETRABez = strDRANETRABez & "S7 Interbus Slave"
                GetProgID = ""
            Case 68
                strDRANETRABez = strDRANETRABez & "AEG(A120 / A250)"
                GetProgID = "DRANETRA_AEGA.VKMxAEGA"
            Case 69
                strDRANETRABez = strDRANETRABez & "BRAN(-LUEBBE - PP1)"
                GetProgID = ""
            Case 70
                strDRANETRABez = strDRANETRABez & "ASCII(TCP / IP)"
                GetProgID = "DRANETRA_SASC.VKMxSASC"
            Case 71
                strDRANETRABez = strDRANETRABez & "Siemens Simatic S7 HMI-Adapter"
                ' TypVonProgID searches every loaded non-dynamic assembly, not only
                ' "DRANETRA_S7HMI.dll". A type elsewhere with the same full name or ProgId
                ' attribute is found even when that file is absent.
                GetProgID = "DRANETRA_S7HMI.VKMxS7HMI"
            Case 72
                strDRANETRABez = strDRANETRABez & "Siemens Simatic S7-200 PPI-Adapter Serial"
                GetProgID = String.Empty

            ' Unknown numbers leave strDRANETRABez as the bare prefix.
            Case Else
                ' Negative numbers also reach this branch, because iVDF(0) is a Short and every
                ' value outside the listed cases ends here. DRANETRA_INIT then exits before
                ' creating any object, and DRANETRA_Version returns the prefix alone, trailing
                ' space included.
                GetProgID = String.Empty
        End Select
    End Function
End Class
