' Reads a binary project file into the shared Projekt settings and starts initialisation or
' database setup in several subsystems: recipes, alarms, protocol, logging and user
' administration. LoadProject loads the whole file into memory and decodes fields at fixed byte
' offsets. Single bytes become flags and numbers, byte pairs go through B2I, fixed-width text goes
' through Encoding.Default, and groups of GR, PV, Offset and BitAnzahl become process-value
' references. Side files in m_ProjectFolder (MeldeBer, DBConnections.xml, Channels256.bin) are
' read along the way and override or extend the main data. Subsystem calls sit between the
' assignments, so the order of the steps decides what each subsystem sees.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Reflection

Imports Schnittstellen




Partial Public Module ModGlobal


	
#Region "Project"


    ''' <summary>
    ''' Returns True only when the end is reached, and False when the file does not exist. Some
    ''' exceptions escape the inner handlers, such as an index past the end of a file too short for
    ''' the fixed offsets (the remote text fields reach offset 3498). In that case a message with
    ''' the file name is shown and the result keeps its default of False. Values already written to
    ''' Projekt stay in place.
    ''' </summary>
    Public Function LoadProject(ByVal Projektname As String) As Boolean
        Try
            If IO.File.Exists(Projektname) Then

                Dim fs As New IO.FileStream(Projektname, IO.FileMode.Open, IO.FileAccess.Read)
                Dim ret(2) As Byte
                ' Every later read uses absolute offsets into this buffer. The layout is therefore
                ' fixed, and a field's position never depends on the content of another field.
                Dim data(fs.Length) As Byte
                fs.Read(data, 0, CInt(fs.Length))
                fs.Close()

                ' Runs before any field is filled, so each value decoded below replaces what
                ' Initialize set.
                Projekt.Initialize()

                ' The start picture is stored one lower, so a stored 0 yields picture 1.
                Projekt.Startbild = data(0) + 1
                ' Each server switch takes the masked bit of byte 1 and keeps it unshifted. For
                ' byte 1 = &H25, the TCP/IP (&H1), MODBUS (&H4) and SC (&H20) results are non-zero
                ' and the rest are zero. BACNET uses &H40, and bit &H80 is not read.
                Projekt.TCPIP_Server = (data(1) And &H1)
                Projekt.ISO_TCP_Server = ((data(1) And &H2))
                Projekt.MODBUS_TCP_Server = ((data(1) And &H4))
                Projekt.SNMP_Server = ((data(1) And &H8))
                Projekt.SNMPTrap_Server = ((data(1) And &H10))
                Projekt.BACNET_Server = ((data(1) And &H40))
                Projekt.SC_Server = ((data(1) And &H20))

                Projekt.SprachUmSchaltung = data(2)
                Projekt.Sprache_PV.GR = data(3)
                Projekt.Sprache_PV.PV = data(4)
                Projekt.Sprache_PV.Offset = data(5)
                ' Every _PV reference has four parts: GR, PV and Offset come from single bytes,
                ' and BitAnzahl comes from a byte pair through B2I. FeldNR_PV further down takes
                ' its BitAnzahl from a single byte instead.
                Projekt.Sprache_PV.BitAnzahl = B2I(data(6), data(7))
                Projekt.PasswortVerwaltung = data(8)

                Projekt.PasswortVerwaltung = data(8)
                ' The nine password fields are 12 bytes each and lie back to back from 159 to 266,
                ' with trailing blanks cut. Depending on the editor version, fields 0 to 7 can
                ' later be replaced by a decrypted password in field 8.
                Projekt.PassWort(0) = Encoding.Default.GetString(data, 159, 12).TrimEnd()
                Projekt.PassWort(1) = Encoding.Default.GetString(data, 171, 12).TrimEnd()
                Projekt.PassWort(2) = Encoding.Default.GetString(data, 183, 12).TrimEnd()
                Projekt.PassWort(3) = Encoding.Default.GetString(data, 195, 12).TrimEnd()
                Projekt.PassWort(4) = Encoding.Default.GetString(data, 207, 12).TrimEnd()
                Projekt.PassWort(5) = Encoding.Default.GetString(data, 219, 12).TrimEnd()
                Projekt.PassWort(6) = Encoding.Default.GetString(data, 231, 12).TrimEnd()
                Projekt.PassWort(7) = Encoding.Default.GetString(data, 243, 12).TrimEnd()
                Projekt.PassWort(8) = Encoding.Default.GetString(data, 255, 12).TrimEnd()

                Projekt.Hardcopy = data(72)
                Projekt.TagMon.GR = data(73)
                Projekt.TagMon.PV = data(74)
                Projekt.TagMon.Offset = data(75)
                Projekt.TagMon.BitAnzahl = B2I(data(76), data(77))
                Projekt.StdMin.GR = data(78)
                Projekt.StdMin.PV = data(79)
                Projekt.StdMin.Offset = data(80)
                Projekt.StdMin.BitAnzahl = B2I(data(81), data(82))

                Projekt.Zeit_VDF_REMOTE = data(520)
                Projekt.BildNr_PV.GR = data(145)
                Projekt.BildNr_PV.PV = data(146)
                Projekt.BildNr_PV.Offset = data(147)
                Projekt.BildNr_PV.BitAnzahl = B2I(data(148), data(149))
                Projekt.RemoteBildNr_PV.GR = data(150)
                Projekt.RemoteBildNr_PV.PV = data(151)
                Projekt.RemoteBildNr_PV.Offset = data(152)
                Projekt.RemoteBildNr_PV.BitAnzahl = B2I(data(153), data(154))
                Projekt.FeldNR_PV.GR = data(155)
                Projekt.FeldNR_PV.PV = data(156)
                Projekt.FeldNR_PV.Offset = data(157)
                Projekt.FeldNR_PV.BitAnzahl = data(158)
                ' The first four info texts are 60-byte fields packed from 267 to 506, directly
                ' after the password block. Info_Datum reads the same 60 bytes at 935 that the
                ' version block below splits into date and editor version.
                Projekt.Info_Bezeichnung = Trim(System.Text.Encoding.Default.GetString(data, 267, 60))
                Projekt.Info_Firma = Trim(System.Text.Encoding.Default.GetString(data, 327, 60))
                Projekt.Info_Sitz = Trim(System.Text.Encoding.Default.GetString(data, 387, 60))
                Projekt.Info_Name = Trim(System.Text.Encoding.Default.GetString(data, 447, 60))
                Projekt.Info_Datum = Trim(System.Text.Encoding.Default.GetString(data, 935, 60))

                Projekt.Systemtakt = B2I(data(507), data(508))
                Projekt.VDFSichern = data(509)
                Projekt.PS = data(510)
                Projekt.PS = 1
                Projekt.PS = 0
                Projekt.SymboleEntladen = B2I(data(511), data(512))

                Projekt.Beginn_MeldestatistikTexte = B2I(data(513), data(514))

                ' The layer control word always has Offset 0. Bit &H1 of byte 759 decides whether
                ' it is active (16 bits) or off (0 bits). Only when it is active is
                ' LayerSteuerwortWert set and written into the VDF entry at this GR and PV, which
                ' is why GR and PV are read first.
                Projekt.LayerSteuerwort.GR = data(757)
                Projekt.LayerSteuerwort.PV = data(758)
                Projekt.LayerSteuerwort.Offset = 0
                If (data(759) And &H1) = 0 Then
                    Projekt.LayerSteuerwort.BitAnzahl = 0
                Else
                    Projekt.LayerSteuerwort.BitAnzahl = 16
                    LayerSteuerwortWert = &H3FF
                    VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert = LayerSteuerwortWert
                End If
                ' The other bits of byte 759 each drive one switch. GlobalSharedMemory is only
                ' ever switched on here, never off. The six switches that follow are set
                ' explicitly to True or False.
                If (data(759) And &H2) <> 0 Then Projekt.GlobalSharedMemory = True
                If (data(759) And &H4) = 0 Then Projekt.Remanent = False Else Projekt.Remanent = True
                If (data(759) And &H8) = 0 Then EingabeRahmenUnsichtbar = False Else EingabeRahmenUnsichtbar = True
                If (data(759) And &H10) = 0 Then MouseUnsichtbar = False Else MouseUnsichtbar = True
                If (data(759) And &H20) = 0 Then Projekt.FensterModus = False Else Projekt.FensterModus = True
                If (data(759) And &H40) = 0 Then glb_Show_Value_is_Valid_in_Field = False Else glb_Show_Value_is_Valid_in_Field = True
                If (data(759) And &H80) = 0 Then glb_UserAbmeldenBeiBildWechselInaktivität = False Else glb_UserAbmeldenBeiBildWechselInaktivität = True

                Projekt.OhneStatusleiste = data(518)
                Projekt.KleineStatusleiste = data(519)
                Projekt.Tastenkombination_StatusLeiste = Trim(System.Text.Encoding.Default.GetString(data, 697, 60))

                Projekt.WinMenüSperren = data(522)
                Projekt.InfoTexte = data(761)

                ' The first three bits of byte 762 are stored as masked values (0 or 1, 0 or 2, 0
                ' or 4), and the next three as Booleans. For byte 762 = &H0A, FB gets 2,
                ' GSM_Empfang is True, and the rest are 0 or False.
                Projekt.MehrfachInstanzen = data(762) And 1
                Projekt.FB = data(762) And 2
                Projekt.Spracherkennung = data(762) And 4
                Projekt.GSM_Empfang = (data(762) And 8) <> 0
                Projekt.Idle_Blocker = (data(762) And 16) <> 0
                Projekt.MenueInActive = (data(762) And 32) <> 0


                Projekt.Scripte = data(524)
                Projekt.Melde = data(71)

                Projekt.AnzahlSprachen = B2I(data(819), data(820))
                Projekt.idlePictureNr = data(821)
                Projekt.idlePictureTime = data(822)

                ' A stored language count of 0 falls back to 3.
                If Projekt.AnzahlSprachen = 0 Then Projekt.AnzahlSprachen = 3

                Projekt.HTML = data(1023)
                Projekt.Aktualisierungszeit_HTML = B2I(data(515), data(516))
                Projekt.Administrationstool = data(1024)
                ' Path.Combine returns a rooted stored path unchanged, joins a relative one to the
                ' project folder, and yields the project folder itself for an empty field. The
                ' next line ensures a trailing separator, so a stored "Meldungen" becomes the
                ' project folder, then "Meldungen", then a separator.
                Projekt.Meldeordner = IO.Path.Combine(m_ProjectFolder, Encoding.Default.GetString(data, 1639, 60).Trim())
                If Not Projekt.Meldeordner.EndsWith(IO.Path.DirectorySeparatorChar) Then Projekt.Meldeordner &= IO.Path.DirectorySeparatorChar
                Projekt.MeldeArchiv = Encoding.Default.GetString(data, 1113, 60).Trim()
                ' A relative picture-alarm prefix lies in the project folder, as the alarm folder does.
                If Projekt.MeldeArchiv <> "" AndAlso Not IO.Path.IsPathRooted(Projekt.MeldeArchiv) Then Projekt.MeldeArchiv = IO.Path.Combine(m_ProjectFolder, Projekt.MeldeArchiv)
                ' The alarm and system references use four parallel 16-entry tables: GR at 1001 to
                ' 1016, PV at 1017 to 1032, Offset at 1033 to 1048, and BitAnzahl pairs from 1049.
                ' Entry k (1 to 16) sits at 1000+k, 1016+k, 1032+k and 1049+2*(k-1).
                ' MeldeFernSammelquittierung is entry 9, hence offsets 1009, 1025, 1041 and 1065.
                Projekt.MeldeBits_PV.GR = data(1001)
                Projekt.MeldeBits_PV.PV = data(1017)
                Projekt.MeldeBits_PV.Offset = data(1033)
                Projekt.MeldeBits_PV.BitAnzahl = B2I(data(1049), data(1050))
                Projekt.MeldeQuittierung_PV.GR = data(1002)
                Projekt.MeldeQuittierung_PV.PV = data(1018)
                Projekt.MeldeQuittierung_PV.Offset = data(1034)
                Projekt.MeldeQuittierung_PV.BitAnzahl = B2I(data(1051), data(1052))
                Projekt.MeldeRückmeldung_PV.GR = data(1003)
                Projekt.MeldeRückmeldung_PV.PV = data(1019)
                Projekt.MeldeRückmeldung_PV.Offset = data(1035)
                Projekt.MeldeRückmeldung_PV.BitAnzahl = B2I(data(1053), data(1054))
                Projekt.MeldeSammelMeldung_PV.GR = data(1004)
                Projekt.MeldeSammelMeldung_PV.PV = data(1020)
                Projekt.MeldeSammelMeldung_PV.Offset = data(1036)
                Projekt.MeldeSammelMeldung_PV.BitAnzahl = B2I(data(1055), data(1056))
                Projekt.MeldeFernSammelquittierung_PV.GR = data(1009)
                Projekt.MeldeFernSammelquittierung_PV.PV = data(1025)
                Projekt.MeldeFernSammelquittierung_PV.Offset = data(1041)
                Projekt.MeldeFernSammelquittierung_PV.BitAnzahl = B2I(data(1065), data(1066))

                Projekt.MeldeSammelVon = B2I(data(1233), data(1234))
                Projekt.MeldeSammelBis = B2I(data(1235), data(1236))

                ' Entries 5 and 6 of the parallel tables, with their BitAnzahl pairs at 1057 and
                ' 1059.
                Projekt.MeldeBildMeldung_PV.GR = data(1005)
                Projekt.MeldeBildMeldung_PV.PV = data(1021)
                Projekt.MeldeBildMeldung_PV.Offset = data(1037)
                Projekt.MeldeBildMeldung_PV.BitAnzahl = B2I(data(1057), data(1058))
                Projekt.MeldeAkustikMeldung_PV.GR = data(1006)
                Projekt.MeldeAkustikMeldung_PV.PV = data(1022)
                Projekt.MeldeAkustikMeldung_PV.Offset = data(1038)
                Projekt.MeldeAkustikMeldung_PV.BitAnzahl = B2I(data(1059), data(1060))


                Projekt.MeldeLanguage = data(1039)
                Projekt.MeldeProtoDatei = data(1237)
                Projekt.MeldeProtoDrucken = data(1238)

                Dim strProjectFile As String = Nothing
                Dim fsProject As IO.FileStream = Nothing
                Dim bytDataProject As Byte() = Nothing

                ' MeldeBer is only read when alarms are enabled, and only used if it is at least
                ' 672 bytes long. Its layout is sixteen start rows (0 to 31), sixteen end rows (32
                ' to 63), sixteen 4-byte foreground colours (64 to 127), sixteen background
                ' colours (128 to 191) and sixteen 30-byte area names (192 to 671). A shorter or
                ' missing file leaves these values untouched, and any error is swallowed without a
                ' message.
                If Projekt.Melde > 0 Then
                    Try
                        strProjectFile = IO.Path.Combine(m_ProjectFolder, "MeldeBer")
                        If IO.File.Exists(strProjectFile) Then
                            fsProject = New IO.FileStream(strProjectFile, IO.FileMode.Open, IO.FileAccess.Read)
                            If fsProject.Length >= 672 Then
                                ReDim bytDataProject(0 To CInt(fsProject.Length - 1))
                                fsProject.Read(bytDataProject, 0, CInt(fsProject.Length))

                                Projekt.MeldeVonZeile(0) = B2I(bytDataProject(0), bytDataProject(1))
                                Projekt.MeldeVonZeile(1) = B2I(bytDataProject(2), bytDataProject(3))
                                Projekt.MeldeVonZeile(2) = B2I(bytDataProject(4), bytDataProject(5))
                                Projekt.MeldeVonZeile(3) = B2I(bytDataProject(6), bytDataProject(7))
                                Projekt.MeldeVonZeile(4) = B2I(bytDataProject(8), bytDataProject(9))
                                Projekt.MeldeVonZeile(5) = B2I(bytDataProject(10), bytDataProject(11))
                                Projekt.MeldeVonZeile(6) = B2I(bytDataProject(12), bytDataProject(13))
                                Projekt.MeldeVonZeile(7) = B2I(bytDataProject(14), bytDataProject(15))
                                Projekt.MeldeVonZeile(8) = B2I(bytDataProject(16), bytDataProject(17))
                                Projekt.MeldeVonZeile(9) = B2I(bytDataProject(18), bytDataProject(19))
                                Projekt.MeldeVonZeile(10) = B2I(bytDataProject(20), bytDataProject(21))
                                Projekt.MeldeVonZeile(11) = B2I(bytDataProject(22), bytDataProject(23))
                                Projekt.MeldeVonZeile(12) = B2I(bytDataProject(24), bytDataProject(25))
                                Projekt.MeldeVonZeile(13) = B2I(bytDataProject(26), bytDataProject(27))
                                Projekt.MeldeVonZeile(14) = B2I(bytDataProject(28), bytDataProject(29))
                                Projekt.MeldeVonZeile(15) = B2I(bytDataProject(30), bytDataProject(31))

                                Projekt.MeldeBisZeile(0) = B2I(bytDataProject(32), bytDataProject(33))
                                Projekt.MeldeBisZeile(1) = B2I(bytDataProject(34), bytDataProject(35))
                                Projekt.MeldeBisZeile(2) = B2I(bytDataProject(36), bytDataProject(37))
                                Projekt.MeldeBisZeile(3) = B2I(bytDataProject(38), bytDataProject(39))
                                Projekt.MeldeBisZeile(4) = B2I(bytDataProject(40), bytDataProject(41))
                                Projekt.MeldeBisZeile(5) = B2I(bytDataProject(42), bytDataProject(43))
                                Projekt.MeldeBisZeile(6) = B2I(bytDataProject(44), bytDataProject(45))
                                Projekt.MeldeBisZeile(7) = B2I(bytDataProject(46), bytDataProject(47))
                                Projekt.MeldeBisZeile(8) = B2I(bytDataProject(48), bytDataProject(49))
                                Projekt.MeldeBisZeile(9) = B2I(bytDataProject(50), bytDataProject(51))
                                Projekt.MeldeBisZeile(10) = B2I(bytDataProject(52), bytDataProject(53))
                                Projekt.MeldeBisZeile(11) = B2I(bytDataProject(54), bytDataProject(55))
                                Projekt.MeldeBisZeile(12) = B2I(bytDataProject(56), bytDataProject(57))
                                Projekt.MeldeBisZeile(13) = B2I(bytDataProject(58), bytDataProject(59))
                                Projekt.MeldeBisZeile(14) = B2I(bytDataProject(60), bytDataProject(61))
                                Projekt.MeldeBisZeile(15) = B2I(bytDataProject(62), bytDataProject(63))

                                Projekt.MeldeVGFarbe(0) = Int2Color(B2L(bytDataProject(64), bytDataProject(65), bytDataProject(66), bytDataProject(67)))
                                Projekt.MeldeVGFarbe(1) = Int2Color(B2L(bytDataProject(68), bytDataProject(69), bytDataProject(70), bytDataProject(71)))
                                Projekt.MeldeVGFarbe(2) = Int2Color(B2L(bytDataProject(72), bytDataProject(73), bytDataProject(74), bytDataProject(75)))
                                Projekt.MeldeVGFarbe(3) = Int2Color(B2L(bytDataProject(76), bytDataProject(77), bytDataProject(78), bytDataProject(79)))
                                Projekt.MeldeVGFarbe(4) = Int2Color(B2L(bytDataProject(80), bytDataProject(81), bytDataProject(82), bytDataProject(83)))
                                Projekt.MeldeVGFarbe(5) = Int2Color(B2L(bytDataProject(84), bytDataProject(85), bytDataProject(86), bytDataProject(87)))
                                Projekt.MeldeVGFarbe(6) = Int2Color(B2L(bytDataProject(88), bytDataProject(89), bytDataProject(90), bytDataProject(91)))
                                Projekt.MeldeVGFarbe(7) = Int2Color(B2L(bytDataProject(92), bytDataProject(93), bytDataProject(94), bytDataProject(95)))
                                Projekt.MeldeVGFarbe(8) = Int2Color(B2L(bytDataProject(96), bytDataProject(97), bytDataProject(98), bytDataProject(99)))
                                Projekt.MeldeVGFarbe(9) = Int2Color(B2L(bytDataProject(100), bytDataProject(101), bytDataProject(102), bytDataProject(103)))
                                Projekt.MeldeVGFarbe(10) = Int2Color(B2L(bytDataProject(104), bytDataProject(105), bytDataProject(106), bytDataProject(107)))
                                Projekt.MeldeVGFarbe(11) = Int2Color(B2L(bytDataProject(108), bytDataProject(109), bytDataProject(110), bytDataProject(111)))
                                Projekt.MeldeVGFarbe(12) = Int2Color(B2L(bytDataProject(112), bytDataProject(113), bytDataProject(114), bytDataProject(115)))
                                Projekt.MeldeVGFarbe(13) = Int2Color(B2L(bytDataProject(116), bytDataProject(117), bytDataProject(118), bytDataProject(119)))
                                Projekt.MeldeVGFarbe(14) = Int2Color(B2L(bytDataProject(120), bytDataProject(121), bytDataProject(122), bytDataProject(123)))
                                Projekt.MeldeVGFarbe(15) = Int2Color(B2L(bytDataProject(124), bytDataProject(125), bytDataProject(126), bytDataProject(127)))

                                Projekt.MeldeHGFarbe(0) = Int2Color(B2L(bytDataProject(128), bytDataProject(129), bytDataProject(130), bytDataProject(131)))
                                Projekt.MeldeHGFarbe(1) = Int2Color(B2L(bytDataProject(132), bytDataProject(133), bytDataProject(134), bytDataProject(135)))
                                Projekt.MeldeHGFarbe(2) = Int2Color(B2L(bytDataProject(136), bytDataProject(137), bytDataProject(138), bytDataProject(139)))
                                Projekt.MeldeHGFarbe(3) = Int2Color(B2L(bytDataProject(140), bytDataProject(141), bytDataProject(142), bytDataProject(143)))
                                Projekt.MeldeHGFarbe(4) = Int2Color(B2L(bytDataProject(144), bytDataProject(145), bytDataProject(146), bytDataProject(147)))
                                Projekt.MeldeHGFarbe(5) = Int2Color(B2L(bytDataProject(148), bytDataProject(149), bytDataProject(150), bytDataProject(151)))
                                Projekt.MeldeHGFarbe(6) = Int2Color(B2L(bytDataProject(152), bytDataProject(153), bytDataProject(154), bytDataProject(155)))
                                Projekt.MeldeHGFarbe(7) = Int2Color(B2L(bytDataProject(156), bytDataProject(157), bytDataProject(158), bytDataProject(159)))
                                Projekt.MeldeHGFarbe(8) = Int2Color(B2L(bytDataProject(160), bytDataProject(161), bytDataProject(162), bytDataProject(163)))
                                Projekt.MeldeHGFarbe(9) = Int2Color(B2L(bytDataProject(164), bytDataProject(165), bytDataProject(166), bytDataProject(167)))
                                Projekt.MeldeHGFarbe(10) = Int2Color(B2L(bytDataProject(168), bytDataProject(169), bytDataProject(170), bytDataProject(171)))
                                Projekt.MeldeHGFarbe(11) = Int2Color(B2L(bytDataProject(172), bytDataProject(173), bytDataProject(174), bytDataProject(175)))
                                Projekt.MeldeHGFarbe(12) = Int2Color(B2L(bytDataProject(176), bytDataProject(177), bytDataProject(178), bytDataProject(179)))
                                Projekt.MeldeHGFarbe(13) = Int2Color(B2L(bytDataProject(180), bytDataProject(181), bytDataProject(182), bytDataProject(183)))
                                Projekt.MeldeHGFarbe(14) = Int2Color(B2L(bytDataProject(184), bytDataProject(185), bytDataProject(186), bytDataProject(187)))
                                Projekt.MeldeHGFarbe(15) = Int2Color(B2L(bytDataProject(188), bytDataProject(189), bytDataProject(190), bytDataProject(191)))

                                For i As Integer = 0 To 15
                                    ' Area i starts at 192 + 30*i, so area 3 spans bytes 282 to
                                    ' 311. NUL characters are removed before trimming, so no
                                    ' padding remains in the name.
                                    Dim fileValue As String = Encoding.Default.GetString(bytDataProject, (192 + (i * 30)), (30))
                                    fileValue = fileValue.Replace(ChrW(0), "").Trim
                                    Projekt.MeldeBereiche(i) = fileValue
                                Next

                            End If
                        End If
                    Catch
                    Finally
                        ' Finally closes the stream whether reading succeeded or failed, including
                        ' the silent error path.
                        strProjectFile = Nothing
                        bytDataProject = Nothing
                        If fsProject IsNot Nothing Then
                            fsProject.Close()
                            fsProject = Nothing
                        End If
                    End Try
                End If

                Projekt.Proto = data(70)

                ' Protok1 receives the 16 bytes at 763 to 778 unchanged. Protok4 and Protok5 below
                ' are byte pairs at 811 to 818 and 843 to 856.
                Array.Copy(data, 763, Projekt.Protok1, 0, 16)

                Projekt.Protok4(0) = B2I(data(811), data(812))
                Projekt.Protok4(1) = B2I(data(813), data(814))
                Projekt.Protok4(2) = B2I(data(815), data(816))
                Projekt.Protok4(3) = B2I(data(817), data(818))
                Projekt.Protok5(0) = B2I(data(843), data(844))
                Projekt.Protok5(1) = B2I(data(845), data(846))
                Projekt.Protok5(2) = B2I(data(847), data(848))
                Projekt.Protok5(3) = B2I(data(849), data(850))
                Projekt.Protok5(4) = B2I(data(851), data(852))
                Projekt.Protok5(5) = B2I(data(853), data(854))
                Projekt.Protok5(6) = B2I(data(855), data(856))
                ' An empty or relative protocol folder lies in the project folder.
                Projekt.Protok6 = IO.Path.Combine(m_ProjectFolder, Encoding.Default.GetString(data, 875, 60).Trim())
                ' As for the alarm folder, a trailing separator is appended.
                If Not Projekt.Protok6.EndsWith(IO.Path.DirectorySeparatorChar) Then Projekt.Protok6 &= IO.Path.DirectorySeparatorChar
                Try
                    ' The 60 bytes at 935 hold the date and the editor version, separated by the
                    ' first "|". For "ab|cd", InStr gives 3, so Right takes 5 - 3 = 2 characters
                    ' ("cd") as the editor version and Left takes 2 ("ab") as the date. Without
                    ' "|", the whole text is the date and the editor version is empty. A failure
                    ' here only shows a message, and loading continues.
                    Dim Version As String = System.Text.Encoding.Default.GetString(data, (935), (60))
                    Version = Version.Trim(ChrW(0), ChrW(32))
                    If InStr(1, Version, "|") > 0 Then
                        Projekt.sProjektEditorVersion = Right(Version, (Version.Length - InStr(1, Version, "|"))) 'Hier den Editor und ggf. weitere Versions-Infos auslesen
                        Projekt.sProjektDatum = Left(Version, (InStr(1, Version, "|") - 1))
                    Else
                        Projekt.sProjektEditorVersion = ""
                        Projekt.sProjektDatum = Version
                    End If
                    Projekt.ProjektEditorVersion = Version_2_INT(Projekt.sProjektEditorVersion)

                Catch ex As Exception
                    MsgBox("ERR V string" & ex.ToString, 0)
                End Try

                'load Projekt password
                If Projekt.ProjektEditorVersion > 185008129 Then
                    ' Reached only when the editor version number exceeds the threshold above.
                    ' Fields 0 to 7, each already end-trimmed, are joined into one text. If that
                    ' text is all blank, no password is stored and nothing changes.
                    Dim str As String = Projekt.PassWort(0) + Projekt.PassWort(1) + Projekt.PassWort(2) + Projekt.PassWort(3) + Projekt.PassWort(4) + Projekt.PassWort(5) + Projekt.PassWort(6) + Projekt.PassWort(7)

                    If str.Trim.Length > 0 Then  'pw present
                        Try
                            ' A fixed marker at the start of the joined text is stripped before
                            ' decrypting.
                            If str.StartsWith("®LANNETEC") Then
                                str = Right(str, str.Length - Len("®LANNETEC"))
                            End If
                            Dim myCrypt As New cCrypt
                            myCrypt.Decrypt(str, pw_GLB)
                            ' On success, the decrypted text replaces field 8 and fields 0 to 7
                            ' are cleared. If the result is the invalid-password text or an
                            ' exception occurs, all nine fields stay as read.
                            If myCrypt.DecryptedString <> "Ungültiges Passwort!" Then
                                Projekt.PassWort(8) = myCrypt.DecryptedString
                                For i As Integer = 0 To 7
                                    Projekt.PassWort(i) = ""
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If

                Projekt.Protok8(0) = data(999)
                ' Aufruf is the 30 bytes at 107 taken untrimmed, so any padding stays in the
                ' string.
                Projekt.Aufruf = Encoding.Default.GetString(data, 107, 30)

                ' The connection list from DBConnections.xml is loaded first. Protocol segments
                ' follow when Proto is 1, and the alarm database connection when Melde is 1; both
                ' flags were read earlier in this method. A failure shows a message, and the rest
                ' of the project still loads.
                If MN2 Then

                    Dim strPath As String = Nothing

                    Try
                        strPath = IO.Path.Combine(m_ProjectFolder, "DBConnections.xml")
                        Projekt.DB_Connections = DBConnection.LoadConnections(strPath)

                        If Projekt.Proto = 1 Then [Global].Protokollierung.LoadDBProtokollsegments()
                        If Projekt.Melde = 1 Then [Global].MeldeSystem.GetDBConnection()

                    Catch ex As Exception
                        MsgBox("DBConnections.xml" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation)
                    Finally
                        strPath = Nothing
                    End Try

                End If

                ' Recipe data consists of three 16-byte tables at 525, 541 and 557, then two
                ' tables of 16 byte pairs at 573 and 605. Entry i of Rezept4 comes from 573 + 2*i,
                ' so entry 15 uses bytes 603 and 604.
                Projekt.Rezept = data(69)
                Array.Copy(data, 525, Projekt.Rezept1, 0, 16)
                Array.Copy(data, 541, Projekt.Rezept2, 0, 16)
                Array.Copy(data, 557, Projekt.Rezept3, 0, 16)
                For i As Integer = 0 To 15
                    Projekt.Rezept4(i) = B2I(data(573 + i * 2), data(573 + i * 2 + 1))
                Next i
                For i As Integer = 0 To 15
                    Projekt.Rezept5(i) = B2I(data(605 + i * 2), data(605 + i * 2 + 1))
                Next i
                ' The last link entry, bytes 635 and 636, also serves as the SNMP trap port.
                Projekt.SNMPTrap_Server_Port = Projekt.Rezept5(15)
                Projekt.Rezept_Aktualisieren = data(521)

                ' All tables and the links are handed to Rezeptur before Initialisieren runs. The
                ' recipe folder is set only after that, but before the database connection is
                ' requested.
                [Global].Rezeptur.Rezept1 = Projekt.Rezept1
                [Global].Rezeptur.Rezept2 = Projekt.Rezept2
                [Global].Rezeptur.Rezept3 = Projekt.Rezept3
                [Global].Rezeptur.Rezept4 = Projekt.Rezept4
                [Global].Rezeptur.Verkettungen = Projekt.Rezept5
                [Global].Rezeptur.Initialisieren()

                ' An empty or relative recipe folder lies in the project folder.
                Projekt.RezeptOrdner = IO.Path.Combine(m_ProjectFolder, Encoding.Default.GetString(data, 637, 60).TrimEnd())
                ' The recipe folder is combined like the other folders but is only end-trimmed and
                ' gets no trailing separator. The recipe database connection is requested only
                ' when Rezept is 1.
                If Projekt.Rezept = 1 Then [Global].Rezeptur.GetDBConnection()

                ' User administration is initialised only after the password fields have their
                ' final values.
                [Global].BenutzerVerwaltung.Initialisieren()

                ' Entries 14 to 16 of the parallel reference tables, with their BitAnzahl pairs at
                ' 1075, 1077 and 1079.
                Projekt.Systemereignisse_PV.GR = data(1014)
                Projekt.Systemereignisse_PV.PV = data(1030)
                Projekt.Systemereignisse_PV.Offset = data(1046)
                Projekt.Systemereignisse_PV.BitAnzahl = B2I(data(1075), data(1076))
                Projekt.VDF_Auffrischen_PV.GR = data(1015)
                Projekt.VDF_Auffrischen_PV.PV = data(1031)
                Projekt.VDF_Auffrischen_PV.Offset = data(1047)
                Projekt.VDF_Auffrischen_PV.BitAnzahl = B2I(data(1077), data(1078))
                Projekt.SystemTimer_PV.GR = data(1016)
                Projekt.SystemTimer_PV.PV = data(1032)
                Projekt.SystemTimer_PV.Offset = data(1048)
                Projekt.SystemTimer_PV.BitAnzahl = B2I(data(1079), data(1080))

                ' The log folder follows the same rule as the alarm folder: an empty or relative
                ' text resolves into the project folder, and a trailing separator is added.
                Projekt.LOG_Kat = IO.Path.Combine(m_ProjectFolder, Encoding.Default.GetString(data, 83, 60).Trim())
                If Not Projekt.LOG_Kat.EndsWith(IO.Path.DirectorySeparatorChar) Then Projekt.LOG_Kat &= IO.Path.DirectorySeparatorChar

                ' Sys_LOG and its backup come from the same byte. When bit 4 is set, the logging
                ' database connection is opened.
                Projekt.Sys_LOG = data(143)
                Projekt.Sys_LOG_Backup = data(143)
                Projekt.Bedien_LOG = data(144)
                If (Projekt.Sys_LOG And 4) <> 0 Then
                    ModLOGGING.GetLogDBConnection()
                End If

                Dim L1 As Short
                Dim L2 As Short
                ' The main channel table holds 20 words for 10 channels, stored word by word, so
                ' word L1 of channel L2 is at 1239 + 2*L2 + 20*L1. Word 3 of channel 4 is at 1307,
                ' and the last pair ends at 1638, just before the alarm folder text at 1639. Kanal
                ' and KanalBackup receive the same value.
                For L1 = 0 To 19
                    For L2 = 0 To 9
                        Dim Zeit As Short = 1239 + (L2 * 2) + (L1 * 20)
                        Dim wert As Integer = B2I(data(Zeit), data(Zeit + 1))
                        Projekt.Kanal(L2, L1) = CShort(wert)
                        Projekt.KanalBackup(L2, L1) = CShort(wert)

                    Next L2
                Next L1

                For L2 = 0 To 9
                    ' Remote data uses ten 60-byte blocks each for names (from 1699), ports (from
                    ' 2299) and extras (from 2899). A name whose first byte is 0 is taken as
                    ' empty, while ports and extras are always read.
                    If data(1699 + (L2 * 60)) = 0 Then Projekt.RemoteName(L2) = "" Else Projekt.RemoteName(L2) = Trim(System.Text.Encoding.Default.GetString(data, 1699 + (L2 * 60), 60))
                    Projekt.RemotePort(L2) = Trim(System.Text.Encoding.Default.GetString(data, 2299 + (L2 * 60), 60))
                    Projekt.RemoteZusatz(L2) = Trim(System.Text.Encoding.Default.GetString(data, 2899 + (L2 * 60), 60))            'braucht wohl kein user? (user&pass von server?)
                Next L2

                'Extended ChannelList
                If Use256Channels Then
                    ' The extended list is read only when Use256Channels is set and
                    ' constMaxChannels is not 10. The path is built by plain concatenation, so
                    ' m_ProjectFolder has to end in a separator for the file to be found.
                    If constMaxChannels = 10 Then

                    Else
                        Try
                            Dim strExtendedChannelList As String = ""
                            strExtendedChannelList = m_ProjectFolder & "Channels256.bin"
                            If IO.File.Exists(strExtendedChannelList) Then
                                Dim FileStreamChannel As New IO.FileStream(strExtendedChannelList, IO.FileMode.Open, IO.FileAccess.Read)

                                Dim bytData As Byte() = New Byte(0 To CInt(FileStreamChannel.Length - 1)) {}
                                FileStreamChannel.Read(bytData, 0, CInt(FileStreamChannel.Length))

                                FileStreamChannel.Close()

                                ' In this file the data is grouped per channel, 40 bytes each, so
                                ' word w of channel c is at 2*w + 40*c; word 5 of channel 2 is at
                                ' 90. An error part-way through stops the overwrite at that point,
                                ' with no message, and leaves the remaining values from the main
                                ' file.
                                For intChannel As Integer = 0 To constMaxChannels - 1
                                    For intWord As Integer = 0 To 19
                                        Dim Zeit As Short = (intWord * 2) + (intChannel * 40)
                                        Projekt.Kanal(intChannel, intWord) = B2I(bytData(Zeit), bytData(Zeit + 1))
                                        Projekt.KanalBackup(intChannel, intWord) = B2I(bytData(Zeit), bytData(Zeit + 1))
                                    Next intWord
                                Next intChannel

                                ' Names start right after the channel words at
                                ' constMaxChannels*40. Ports follow constMaxChannels*60 bytes
                                ' later and extras another constMaxChannels*60 after that, each at
                                ' 60 bytes per channel. Extras also lose trailing NUL characters.
                                Dim Zeit2 As Short = constMaxChannels * 40
                                For intRemote As Integer = 0 To constMaxChannels - 1
                                    Projekt.RemoteName(intRemote) = Trim(System.Text.Encoding.Default.GetString(bytData, Zeit2 + (intRemote * 60), 60))
                                    Projekt.RemotePort(intRemote) = Trim(System.Text.Encoding.Default.GetString(bytData, Zeit2 + (constMaxChannels * 60) + (intRemote * 60), 60))
                                    Projekt.RemoteZusatz(intRemote) = Trim(System.Text.Encoding.Default.GetString(bytData, Zeit2 + (constMaxChannels * 120) + (intRemote * 60), 60).TrimEnd(ChrW(0)))            'braucht wohl kein user? (user&pass von server?)
                                Next intRemote

                            End If
                        Catch ex As Exception
                        End Try

                    End If
                End If
                ' Alias names are loaded after all channel and remote data from both sources.
                load_ChannelAliasName()

                ' Remote port 8 defaults to "1000" when it is empty apart from NUL padding, or
                ' when it is "0". This runs after the extended list, so it applies whichever
                ' source filled the port.
                If Projekt.RemotePort(8).Trim(ChrW(0)) = String.Empty Then
                    Projekt.RemotePort(8) = "1000"
                End If
                If Projekt.RemotePort(8) = "0" Then
                    Projekt.RemotePort(8) = "1000"
                End If

                LoadProject = True
            Else
                LoadProject = False
            End If
        Catch ex As Exception
            ' The message combines a localized text with the project file name and the exception
            ' message. No return value is set, so the caller sees False.
            MsgBox(sLocale(13) & " Project-File ???" & vbNewLine & Projektname + vbNewLine + ex.Message + vbNewLine + "v 11.2.0.2", 0)
        End Try
    End Function ' LoadProject


#End Region


End Module
