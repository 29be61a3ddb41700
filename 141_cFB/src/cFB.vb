''' <summary>
''' Implements a function block that manages up to 128 user records, each holding a chip number,
''' user name, RFID code, password and admin flag. The records live in an integer array behind
''' output slot 1, and the operator edits them through process values that are reached via VDF.
''' FB_Init copies the parameter descriptors, checks version values and, when they pass, loads every
''' record into UserNr and UserTxt; FB_Execute returns at once unless that check passed. Each
''' FB_Execute call handles, in this order: search by RFID, delete, selecting a user, checking edits
''' for uniqueness, storing the previous user's edits when the selection changes or save is pressed,
''' and updating the pending-save bits. Fields prefixed sp hold the values seen on the previous
''' call, and comparing against them is how changes are detected.
''' </summary>
Public Class cFB

#Region "CVBASE - FB - Level"

    Implements FB_Interfaces.Lannetec.IFB

    ''' <summary>
    ''' Backing field of the VDF property. Every process-value read and write goes through it, and
    ''' FB_Init already reads version values through it, so it must be set before FB_Init runs.
    ''' </summary>
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    'Hier die Variablen für die Allgemeinen Funktionen (in Interface Deklariert)


    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean

    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Exposed through FB_ErrorText. The Catch in FB_Execute stores the full exception text here,
    ''' and it stays until it is overwritten.
    ''' </summary>
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Copies of the parameter descriptors made by FB_Init. FB_Execute addresses them by fixed
    ''' slots 1 to 12 and 1 to 9, which are one above the index the description properties use: slot
    ''' 10 is index 9 "search user". An Anzahl of 0, or not above 15, 150 or 300 for the integer and
    ''' text fields, makes the code skip that slot.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    ''' <summary>
    ''' Set by the version check in FB_Init. While false, FB_Execute returns without touching any
    ''' process value.
    ''' </summary>
    Private VOKVERS_OK As Boolean
    ''' <summary>
    ''' Values run 0 to 14 from FB_No_condition to FB_Jahreswechsel. The numbering then jumps to 30
    ''' for FB_Bildwechsel, so the members after it take 31 to 35.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition
        FB_Zyklisch
        FB_VDF_BEDINGUNG
        FB_Sekuendlich
        FB_Sekuendlich_10
        FB_Minütlich
        FB_Minütlich_5
        FB_Minütlich_10
        FB_Minütlich_15
        FB_Stündlich
        FB_Tageswechsel
        FB_TagesAbschluss
        FB_Wochenwechsel
        FB_Monatswechsel
        FB_Jahreswechsel
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum
    ''' <summary>
    ''' The order of these members fixes the position of each name in Categories.
    ''' </summary>
    Private Enum CategorieType
        none
        logic
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        controlling
        handling_input_ass
    End Enum
    Private m_Name As String = "CALLARO FB SYVALOR"
    ''' <summary>
    ''' The 12 inputs match description indices 0 to 11, and the 9 outputs match indices 0 to 8.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 12
    Private m_Out_Parameter_Length As Integer = 9
    ''' <summary>
    ''' Built from the enum names in enum order, so Categories(CategorieType.x) returns the text of
    ''' x. IN_Parameter_Description uses this for index -1.
    ''' </summary>
    Private Categories() As String = { _
            CategorieType.none.ToString, _
            CategorieType.logic.ToString, _
            CategorieType.data_management.ToString, _
            CategorieType.math_functions.ToString, _
            CategorieType.converter.ToString, _
            CategorieType.impulse_signal_gen.ToString, _
            CategorieType.management_ratios.ToString, _
            CategorieType.timer.ToString, _
            CategorieType.controlling.ToString, _
            CategorieType.handling_input_ass.ToString _
    }
    ''' <summary>
    ''' The selected record, 0 to 127 after clamping. It persists between calls, so the delete
    ''' button acts on the value left by the previous call or by a search hit, not on the value read
    ''' later in the same call.
    ''' </summary>
    Private UserNo As Integer
    ''' <summary>
    ''' Scratch slot numbers reused throughout FB_Execute. Inx is also shared: the record loops and
    ''' Einzel_UserDaten_schreiben both assign it.
    ''' </summary>
    Private EingangNr As Integer
    Private AusgangNr As Integer
    Private Inx As Integer
    Private Gleich As Boolean = False
    ''' <summary>
    ''' The sp fields hold what the previous call saw. spUserNo = -1 means no user has been
    ''' published yet. spChipNo, spUName, spEingUPW and spAdmin are the buffered edits that get
    ''' stored into record spUserNo when the selection changes or save is pressed.
    ''' </summary>
    Private spChipNo As Integer
    Private spUName As String = ""
    Private spEingUPW As String = ""
    Private spUserNo As Integer = -1
    Private spAdmin As Integer
    ''' <summary>
    ''' The RFID code last taken from the reader field or loaded from a record. spLetzterRFID is the
    ''' value last checked; setting it to "-" forces the RFID check to run again.
    ''' </summary>
    Private LetzterRFID As String = Space(20)
    Private spLetzterRFID As String = ""

    ''' <summary>
    ''' These results chain: a name only counts as OK when the chip number is OK, and the RFID
    ''' output only clears when the name is OK.
    ''' </summary>
    Private ChipNoOK, UNameoK As Boolean
    ''' <summary>
    ''' SucheUser is true while a search is waiting for a code. UserDataChange is raised by every
    ''' single-record write and cleared by the save button.
    ''' </summary>
    Private SucheUser, UserDataChange As Boolean

    ''' <summary>
    ''' Row 0 holds the name (40 characters), row 1 the RFID code (20) and row 2 the password (20),
    ''' with one column per user 0 to 127. Rows beyond 2 and column 128 are never read.
    ''' </summary>
    Private UserTxt(3, 128) As String
    ''' <summary>
    ''' Row 0 holds the chip number, row 1 the record's own user number or -1 for an empty slot, and
    ''' row 2 the admin flag as 0 or 1.
    ''' </summary>
    Private UserNr(2, 128) As Short

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property


    ''' <summary>
    ''' Sums the character codes, takes the square root and converts the result to an Integer. For
    ''' "AB": 65 + 66 = 131, the square root is about 11.45, so it returns "11". An empty string
    ''' returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim value As Integer
        For loopVar As Integer = 0 To t.Length - 1 Step 1
            value += Asc(t.Substring(loopVar, 1))
        Next
        ' Assigning the Double to an Integer rounds to the nearest whole number, with ties going
        ' to the even number.
        value = Math.Sqrt(value)
        Return value.ToString
    End Function

    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Bedingung is not read. The version check decides whether records are loaded at all, and
    ''' spUserNo is reset so that the next FB_Execute publishes the selected user.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer
        ' Copies element by element into the 256-slot arrays. An input array longer than 256
        ' raises IndexOutOfRangeException; slots beyond the supplied length keep their earlier
        ' contents.
        For i = 0 To IN_P.Length - 1 Step 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1 Step 1
            m_Out(i) = Out_P(i)
        Next
        Me.VOKVERS_OK = False
        'CALROZO-Version überprüfen
        Dim Version_VISAM As Integer = VDF.ReadInt(999, 991)
        Dim Version_MUSTER As Integer = VDF.ReadInt(999, 992)
        Dim Version_KUNDE As Integer = VDF.ReadInt(999, 993)
        Dim Version_PROJEKT As Integer = VDF.ReadInt(999, 994)
        Dim Version_LAYER As Integer = VDF.ReadInt(999, 995)
        Dim Version_PV As Integer = VDF.ReadInt(999, 996)

        ' The three tests are ORed together. For example, VISAM 11 with MUSTER 0 passes, and VISAM
        ' 11 with MUSTER -1 but KUNDE 4 also passes. VISAM 10 fails whatever the other values are.
        If Version_VISAM > 11 Then
            Me.VOKVERS_OK = True
        End If
        If Version_VISAM >= 11 And Version_MUSTER >= 0 Then
            Me.VOKVERS_OK = True
        End If
        If Version_VISAM >= 11 And Version_KUNDE >= 4 Then
            Me.VOKVERS_OK = True
        End If
        ' With -1 here, the first FB_Execute always sees UserNo different from spUserNo. It
        ' therefore skips storing edits, because -1 is out of range, and writes the selected
        ' record's fields to the inputs.
        Me.spUserNo = -1

        ' Without this load, UserNr and UserTxt keep their default values, which is harmless only
        ' because FB_Execute returns early in the same case.
        If VOKVERS_OK Then
            UserDaten_lesen()
        End If
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Every path, including the Catch, returns 0. Any exception thrown part-way leaves the
    ''' process-value writes already made in this call in place.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Dim ChipNo, UCheck, UName, Eingupw, RFID_Code, CheckRFID, Fehlerstr As String
        Dim Test, exc As Integer
        Fehlerstr = ""
        Eingupw = ""
        FB_Execute = 0
        ' Both start at -3, a value no lookup returns. If the chip field is neither a constant nor
        ' wired, Status stays -3, and ChipNummerPruefen(-3) yields -2.
        Dim Ergebnis As Integer = -3
        Dim Status As Integer = -3

        Try
            If FB_Paused = -1 Then
                Exit Function
            End If
            If Not VOKVERS_OK Then
                Exit Function
            End If

            ' Reset on every call, so only a search button still set, with no usable code read
            ' yet, keeps it true.
            Me.SucheUser = False

            ' Search phase. While the search bit is set, each call tries to take a code from the
            ' reader field (slot 7) and find its owner.
            EingangNr = 10 'Mit Button suchen
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    Me.SucheUser = True
                    'If Button neue Suche ist gedrückt dann RFID-Code anmelden
                    'User-Code auslesen
                    EingangNr = 7
                    RFID_Code = Space(20)
                    If m_IN(EingangNr).Anzahl > 150 Then
                        RFID_Code = VDF.ReadASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 20)
                        ' A code only counts when it is longer than 4 characters after trimming,
                        ' the same minimum RFIDChipPruefen uses. The reader field is blanked at
                        ' once so the same scan is not taken again on the next call.
                        If Len(Trim(RFID_Code)) > 4 Then
                            ChipNo = RFID_Code
                            VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(20), 0)
                            ' A hit 0 to 127 is written into the user-number field (slot 1). The
                            ' selection code further down reads that field in this same call, so
                            ' the found user is selected immediately. A miss (-1 or -2) leaves the
                            ' selection unchanged.
                            Test = RFIDChipPruefen(ChipNo)
                            If Test >= 0 And Test < 128 Then
                                UserNo = Test
                                EingangNr = 1
                                If m_IN(EingangNr).Anzahl > 15 Then
                                    VDF.WriteInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV, UserNo, 0)
                                End If
                            End If
                            ' The search ends after any code longer than 4 characters, found or
                            ' not. Both the search and delete buttons are cleared, so a delete
                            ' pressed together with search is dropped.
                            Me.SucheUser = False
                            ChipNo = ""
                            RFID_Code = ""
                            EingangNr = 10
                            VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                            EingangNr = 11
                            VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                        End If
                    End If
                    ' Output slot 6 mirrors the search button as read at the start of this call.
                    ' Each output bit is read first and only written when it differs.
                    AusgangNr = 6
                    If m_Out(AusgangNr).Anzahl > 0 Then
                        If VDF.ReadBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1) = 0 Then
                            VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                        End If
                    End If
                Else
                    Me.SucheUser = False
                    ChipNo = ""
                    AusgangNr = 6
                    If m_Out(AusgangNr).Anzahl > 0 Then
                        If VDF.ReadBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1) = 1 Then
                            VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
                        End If
                    End If
                End If
            End If
            ' While the search waits for a code, the rest is skipped, so no selection change, edit
            ' or save is handled in this call.
            If Me.SucheUser Then
                Exit Function
            End If
            ' Delete phase. It clears record UserNo in memory, writes it out, blanks the chip,
            ' name, password and reader fields and the admin bit, then clears both buttons.
            EingangNr = 11 'Mit Button löschen
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    If UserNo >= 0 And UserNo < 128 Then
                        ' Row 1 keeps the slot's own number, and the write stores it as number +
                        ' 1, so the cleared record reads back as an occupied slot with blank
                        ' fields. Setting spChipNo to 0 means the chip field blanked to 0 is not
                        ' seen as a change on the next call.
                        UserNr(0, UserNo) = 0
                        spChipNo = 0
                        UserNr(1, UserNo) = UserNo
                        UserNr(2, UserNo) = 0
                        Ergebnis = 0
                        spAdmin = 0
                        UserTxt(0, UserNo) = Space(40)
                        UserTxt(1, UserNo) = Space(20)
                        UserTxt(2, UserNo) = Space(20)
                        Einzel_UserDaten_schreiben(UserNo)
                        EingangNr = 4
                        If m_IN(EingangNr).Anzahl > 15 Then
                            VDF.WriteInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 0, 0)
                        End If
                        EingangNr = 5
                        If m_IN(EingangNr).Anzahl > 300 Then
                            VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(40), 0)
                        End If
                        EingangNr = 6
                        If m_IN(EingangNr).Anzahl > 150 Then
                            VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(20), 0)
                        End If
                        EingangNr = 7
                        If m_IN(EingangNr).Anzahl > 150 Then
                            VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(20), 0)
                        End If
                        Me.LetzterRFID = ""
                        EingangNr = 9 'Admin
                        If m_IN(EingangNr).Anzahl > 0 Then
                            VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                        End If
                    End If
                    ' Both buttons are cleared even when UserNo is out of range and nothing was
                    ' deleted.
                    EingangNr = 11
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                    EingangNr = 10
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                End If
            End If
            ' A constant takes precedence over the wired field. A non-numeric constant raises a
            ' conversion exception, which the Catch turns into error text.
            EingangNr = 1 'User-No
            If (m_IN(EingangNr).Konstante IsNot Nothing) AndAlso (m_IN(EingangNr).Konstante.Length > 0) Then
                UserNo = m_IN(EingangNr).Konstante
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                UserNo = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If
            ' The next and previous bits each move the selection one step and are then cleared, so
            ' holding a bit set for several calls still steps only once per set.
            EingangNr = 2
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    UserNo += 1
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                End If
            End If
            EingangNr = 3
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    UserNo -= 1
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                End If
            End If
            ' Clamping means stepping past the ends has no effect: 127 + next gives 128, which is
            ' set back to 127, and 0 - previous gives -1, which is set back to 0.
            If UserNo < 0 Then UserNo = 0
            If UserNo > 127 Then UserNo = 127

            ' Edit phase. It runs only while the selection is unchanged since the previous call,
            ' so the call that switches users publishes the record and the following calls check
            ' the operator's edits.
            If UserNo = spUserNo Then
                'Chip-No
                EingangNr = 4
                If (m_IN(EingangNr).Konstante IsNot Nothing) AndAlso (m_IN(EingangNr).Konstante.Length > 0) Then
                    Status = m_IN(EingangNr).Konstante
                ElseIf m_IN(EingangNr).Anzahl > 15 Then
                    Status = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                End If
                ' Checked only when the value differs from the previous call. It passes when the
                ' chip belongs to this user or to nobody (-1). Another user's number, or -2 for a
                ' chip number of 0 or below, sets the bit to 1. ChipNoOK only changes when output
                ' slot 3 is wired.
                If spChipNo <> Status Then
                    AusgangNr = 3
                    If m_Out(AusgangNr).Anzahl > 0 Then
                        Ergebnis = ChipNummerPruefen(Status)
                        If Ergebnis = UserNo Or Ergebnis = -1 Then
                            VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
                            ChipNoOK = True
                        Else
                            VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                            ChipNoOK = False
                        End If
                    End If
                    spChipNo = Status
                End If

                EingangNr = 5
                UName = Space(40)
                If (m_IN(EingangNr).Konstante IsNot Nothing) AndAlso (m_IN(EingangNr).Konstante.Length > 0) Then
                    UName = m_IN(EingangNr).Konstante
                ElseIf m_IN(EingangNr).Anzahl > 15 Then
                    UName = VDF.ReadASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 40)
                End If
                ' The name passes only if it is unused or this user's own name, and the chip check
                ' also passed. On any failure, spLetzterRFID becomes "-", so the RFID block below
                ' runs again in this call and, with UNameoK false, also reports a conflict.
                If spUName <> UName Then
                    AusgangNr = 4
                    If m_Out(AusgangNr).Anzahl > 0 Then
                        Status = UserNamePruefen(UName)
                        UNameoK = False
                        If Status = UserNo Or Status = -1 Then
                            If ChipNoOK Then
                                VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
                                UNameoK = True
                            Else
                                VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                                Me.spLetzterRFID = "-"
                            End If
                        Else
                            VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                            Me.spLetzterRFID = "-"
                        End If
                    End If
                    spUName = UName
                End If

                EingangNr = 6
                Eingupw = Space(20)
                If (m_IN(EingangNr).Konstante IsNot Nothing) AndAlso (m_IN(EingangNr).Konstante.Length > 0) Then
                    Eingupw = m_IN(EingangNr).Konstante
                ElseIf m_IN(EingangNr).Anzahl > 15 Then
                    Eingupw = VDF.ReadASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 20)
                End If
                ' The password is only buffered here. It is not checked for uniqueness and is
                ' stored only when edits are stored.
                If Eingupw <> spEingUPW Then
                    spEingUPW = Eingupw
                End If

                ' The reader content is taken only when it is longer than 4 characters, and the
                ' field is then blanked. LetzterRFID keeps the code across calls until it is
                ' stored or replaced.
                EingangNr = 7 'RFID-Code
                RFID_Code = Space(20)
                If (m_IN(EingangNr).Konstante IsNot Nothing) AndAlso (m_IN(EingangNr).Konstante.Length > 0) Then
                    RFID_Code = m_IN(EingangNr).Konstante
                ElseIf m_IN(EingangNr).Anzahl > 150 Then
                    RFID_Code = VDF.ReadASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 20)
                    If Len(Trim(RFID_Code)) > 4 Then
                        Me.LetzterRFID = RFID_Code
                        VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(20), 0)
                    End If
                End If
                ' Runs when the code differs from the last checked value. After a stored code
                ' clears LetzterRFID, this checks "": RFIDChipPruefen returns -2 for it, so output
                ' slot 5 goes to 1.
                If Me.LetzterRFID <> Me.spLetzterRFID Then
                    AusgangNr = 5
                    If m_Out(AusgangNr).Anzahl > 0 Then
                        Status = RFIDChipPruefen(Me.LetzterRFID)
                        If Status = UserNo Or Status = -1 Then
                            If Me.UNameoK Then
                                VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
                            Else
                                VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)

                            End If
                        Else
                            VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                        End If
                        ' Only updated when output slot 5 is wired, so with slot 5 unwired the
                        ' comparison above stays unequal and is repeated on every call without
                        ' writing anything.
                        Me.spLetzterRFID = Me.LetzterRFID
                    End If
                End If

                ' The admin bit is buffered in spAdmin only when slot 9 is wired. Otherwise
                ' spAdmin keeps its last value.
                EingangNr = 9 'Admin
                If m_IN(EingangNr).Anzahl > 0 Then
                    If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                        spAdmin = 1
                    Else
                        spAdmin = 0
                    End If
                End If

            End If

            ' "Save" stores the entered values of the current user as a change of user does.
            Dim Speichern As Boolean = m_IN(12).Anzahl > 0 AndAlso VDF.ReadBitB(m_IN(12).GR, m_IN(12).PV, m_IN(12).Offset, 1) = 1
            ' Storing phase. It validates the buffered values of the previous user spUserNo
            ' against all records: the chip number, name and RFID code must each belong to
            ' spUserNo or to nobody. If any check fails, none of the edits are stored, but the new
            ' selection is still published below. On the first call spUserNo is -1, so this part
            ' is skipped.
            If UserNo <> spUserNo Or Speichern Then
                Dim Flag As Boolean = False
                If spUserNo >= 0 And spUserNo < 128 Then
                    Ergebnis = ChipNummerPruefen(spChipNo)
                    If Ergebnis = spUserNo Or Ergebnis = -1 Then
                        Status = UserNamePruefen(spUName)
                        If Status = spUserNo Or Status = -1 Then
                            Test = RFIDChipPruefen(Me.LetzterRFID)
                            If Test = spUserNo Or Test = -1 Then

                                ' Marks the slot as in use even if nothing else changes.
                                UserNr(1, spUserNo) = spUserNo
                                If UserNr(0, spUserNo) <> spChipNo Then
                                    UserNr(0, spUserNo) = spChipNo
                                    Flag = True
                                End If

                                If UserNr(2, spUserNo) <> spAdmin Then
                                    UserNr(2, spUserNo) = spAdmin
                                    Flag = True
                                End If

                                ' Stored only when the name is non-blank and differs from the
                                ' stored one, ignoring surrounding spaces. It is left-trimmed,
                                ' then padded to 40 characters or cut to its last 40: a
                                ' 45-character name loses its first 5 characters.
                                If Not (Trim(spUName) = "") And Not Trim(UserTxt(0, spUserNo)) = Trim(spUName) Then
                                    Dim Buffer As String = LTrim(spUName)
                                    Dim L As Integer = Len(Buffer)
                                    If L < 40 Then Buffer = Buffer & Space(40 - L)
                                    If L > 40 Then Buffer = Right(Buffer, 40)
                                    UserTxt(0, spUserNo) = Buffer
                                    Flag = True
                                End If

                                ' Stored when non-blank and different. Length is measured after a
                                ' left trim only, so trailing padding counts toward the required 4
                                ' or more characters. LetzterRFID is cleared afterwards so the
                                ' same code is not stored again.
                                If Trim(Me.LetzterRFID) <> "" Then
                                    If Not Trim(UserTxt(1, spUserNo)) = Trim(Me.LetzterRFID) Then
                                        Dim Buffer As String = LTrim(Me.LetzterRFID)
                                        Dim L As Integer = Len(Buffer)
                                        If L > 3 Then
                                            If L < 20 Then Buffer = Buffer & Space(20 - L)
                                            If L > 20 Then Buffer = Right(Buffer, 20)
                                            UserTxt(1, spUserNo) = Buffer
                                            Flag = True
                                            Me.LetzterRFID = ""
                                        End If
                                    End If
                                End If

                                ' Padded or cut to 20 characters the same way as the name.
                                ' spEingUPW is cleared after storing, so an unchanged password
                                ' field is not written again.
                                If Trim(Me.spEingUPW) <> "" Then
                                    If Not Trim(UserTxt(2, spUserNo)) = Trim(Me.spEingUPW) Then
                                        Dim Buffer As String = LTrim(Me.spEingUPW)
                                        Dim L As Integer = Len(Buffer)
                                        If L < 20 Then Buffer = Buffer & Space(20 - L)
                                        If L > 20 Then Buffer = Right(Buffer, 20)
                                        UserTxt(2, spUserNo) = Buffer
                                        Flag = True
                                        Me.spEingUPW = ""
                                    End If
                                End If

                                ' The record is written only when at least one value changed. Each
                                ' write raises UserDataChange.
                                If Flag Then
                                    Einzel_UserDaten_schreiben(spUserNo)
                                End If
                            End If
                        End If
                    End If
                End If
                ' Publishing phase. The new selection and its stored values are written back into
                ' the input fields; the password and reader fields are blanked rather than shown.
                ' spChipNo and spUName still hold the previous user's values, so on the next call
                ' any differing published values are treated as edits and checked again.
                EingangNr = 1
                If m_IN(EingangNr).Anzahl > 15 Then
                    VDF.WriteInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV, UserNo, 0)
                End If
                ' A row-1 value of 0 or more means the slot is occupied. -1, set by
                ' UserDaten_lesen for slots whose stored number did not match, gets blank fields
                ' instead.
                If UserNr(1, UserNo) >= 0 Then
                    EingangNr = 4
                    If m_IN(EingangNr).Anzahl > 15 Then
                        VDF.WriteInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV, UserNr(0, UserNo), 0)
                    End If
                    EingangNr = 5
                    If m_IN(EingangNr).Anzahl > 300 Then
                        VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, UserTxt(0, UserNo), 0)
                    End If
                    EingangNr = 6
                    If m_IN(EingangNr).Anzahl > 150 Then
                        VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(20), 0)
                    End If
                    EingangNr = 7
                    If m_IN(EingangNr).Anzahl > 150 Then
                        VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(20), 0)
                        ' LetzterRFID takes the user's own stored code, so the RFID check on the
                        ' next call finds this user and passes.
                        Me.LetzterRFID = UserTxt(1, UserNo)
                    End If
                    ' A chip number below 1 counts as no chip. The RFID code and admin flag are
                    ' then dropped in memory, but this is not written to the record array here.
                    If UserNr(0, UserNo) < 1 Then
                        Me.LetzterRFID = ""
                        UserNr(2, UserNo) = 0
                    End If
                    EingangNr = 9 'Admin
                    If m_IN(EingangNr).Anzahl > 0 Then
                        If UserNr(2, UserNo) > 0 Then
                            VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 1, 0)
                        Else
                            VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                        End If
                    End If
                Else
                    EingangNr = 4
                    If m_IN(EingangNr).Anzahl > 15 Then
                        VDF.WriteInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 0, 0)
                    End If
                    EingangNr = 5
                    If m_IN(EingangNr).Anzahl > 300 Then
                        VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(40), 0)
                    End If
                    EingangNr = 6
                    If m_IN(EingangNr).Anzahl > 150 Then
                        VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(20), 0)
                    End If
                    EingangNr = 7
                    If m_IN(EingangNr).Anzahl > 150 Then
                        VDF.WriteASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, Space(20), 0)
                    End If
                    Me.LetzterRFID = ""
                    EingangNr = 9 'Admin
                    If m_IN(EingangNr).Anzahl > 0 Then
                        VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                    End If
                End If
                ' Output slot 2 reports the selected user number.
                AusgangNr = 2
                If m_Out(AusgangNr).Anzahl > 0 Then
                    VDF.WriteInt(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, UserNo, 0)
                End If
                ' Updated last, so the next call enters the edit phase for this user.
                spUserNo = UserNo
            End If

            ' The save button writes record spUserNo, which by now equals the current selection,
            ' and raises output slot 9. UserDataChange is cleared after the write because the
            ' write itself sets it.
            EingangNr = 12 'Speichern
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                    Einzel_UserDaten_schreiben(spUserNo)
                    UserDataChange = False
                    AusgangNr = 9 'Save to
                    If m_Out(AusgangNr).Anzahl > 0 Then
                        If VDF.ReadBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1) = 0 Then
                            VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                        End If
                    End If
                End If
            End If
            ' While a change is pending, output slot 7 is raised and slot 8 lowered; after a save,
            ' the reverse. Each bit is read first and only written when it differs.
            If UserDataChange Then
                AusgangNr = 7 ' Save ?
                If m_Out(AusgangNr).Anzahl > 0 Then
                    If VDF.ReadBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1) = 0 Then
                        VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                    End If
                End If

                AusgangNr = 8
                If m_Out(AusgangNr).Anzahl > 0 Then
                    If VDF.ReadBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1) = 1 Then
                        VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
                    End If
                End If
            Else
                AusgangNr = 7 ' Save ?
                If m_Out(AusgangNr).Anzahl > 0 Then
                    If VDF.ReadBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1) = 1 Then
                        VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
                    End If
                End If

                AusgangNr = 8
                If m_Out(AusgangNr).Anzahl > 0 Then
                    If VDF.ReadBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1) = 0 Then
                        VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                    End If
                End If
            End If

        Catch ex As Exception
            ' The exception text replaces the previous error text, and the call still returns 0.
            p_ErrorString = ex.ToString
        End Try
    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    ''' <summary>
    ''' Ist Chip-No, bereits einem UserNo zugeordnet
    ''' </summary>
    ''' <param name="ChipNo"></param>
    ''' <returns>UserNo, wenn ChipNo bereits einem Benutzer zugeordnet wurde, sonst -1, Fehler=-2</returns>
    ''' <remarks></remarks>
    Private Function ChipNummerPruefen(ChipNo As Integer) As Integer
        ' Linear scan of rows 0 to 127, returning the first slot with this chip number. Because
        ' only numbers above 0 are searched, empty slots with chip 0 never match; a chip number of
        ' 0 returns -2.
        Dim Inx2 As Integer
        Dim Ergebnis As Integer = -1

        If ChipNo > 0 Then
            For Inx2 = 0 To 127
                If Me.UserNr(0, Inx2) = ChipNo Then
                    Ergebnis = Inx2
                    Exit For
                End If
            Next
        Else
            Ergebnis = -2
        End If
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Gibt es die Username bereits, wenn ja wie heißt die zugeordnete Nummer
    ''' </summary>
    ''' <param name="UName">Userbenutzernamen bzw. Sicherheitscode</param>
    ''' <returns>UserNo, wenn Username bereits verwendet wurde, sonst -1, Fehler=-2</returns>
    ''' <remarks></remarks>
    Private Function UserNamePruefen(UName As String) As Integer
        Dim Inx2 As Integer
        Dim Buffer As String = ""
        Dim Ergebnis As Integer = -1

        ' Comparison trims and lowercases both sides, so padding and case are ignored. " Bob "
        ' becomes "bob" and is searched; "Al" has fewer than 3 characters and returns -2. The
        ' first matching slot wins.
        Buffer = LCase(Trim(UName))
        If Len(Buffer) > 2 Then
            For Inx2 = 0 To 127
                If LCase(Trim(Me.UserTxt(0, Inx2))) = Buffer Then
                    Ergebnis = Inx2
                    Exit For
                End If
            Next
        Else
            Ergebnis = -2
        End If
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Gibt es den RFID-Code bereits, wenn ja wie heißt die zugeordnete Nummer
    ''' </summary>
    ''' <param name="RFID_Code">RFID-Code</param>
    ''' <returns>UserNo, wenn RFID_Code bereits verwendet wurde, sonst -1, Fehler=-2</returns>
    ''' <remarks></remarks>
    Private Function RFIDChipPruefen(RFID_Code As String) As Integer
        Dim Inx2 As Integer
        Dim Buffer As String = ""
        Dim Ergebnis As Integer = -1

        ' Same rules as the name lookup but against row 1 of UserTxt, with a minimum of 5
        ' characters: "1234" returns -2.
        Buffer = LCase(Trim(RFID_Code))
        If Len(Buffer) > 4 Then
            For Inx2 = 0 To 127
                If LCase(Trim(Me.UserTxt(1, Inx2))) = Buffer Then
                    Ergebnis = Inx2
                    Exit For
                End If
            Next
        Else
            Ergebnis = -2
        End If
        Return Ergebnis
    End Function


    ''' <summary>
    ''' Each user occupies 70 items at base 70 × number: chip number at offset 0, number + 1 at
    ''' offset 1, the name from offset 4, the RFID code at offsets 27 to 46, admin at 49 and the
    ''' password at 50 to 69. The array must be longer than 256 × 35 = 8960 = 128 × 70 items;
    ''' otherwise nothing is loaded.
    ''' </summary>
    Private Sub UserDaten_lesen()
        Dim Mycode As String = String.Empty
        Dim Buffer As Short
        Dim i, ret1, ret2 As Short
        Dim Buffer2, Buffer3 As String
        Dim k As Object

        AusgangNr = 1 'User Data
        If Me.VDF.Array_Length(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV) > 256 * 35 Then

            For Inx = 0 To 127
                UserNr(0, Inx) = Me.VDF.ReadArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 70 * Inx) 'Chipno
                ' Stored as number + 1, so a 0 item reads back as -1 and fails the test below,
                ' which marks the slot empty. For slot 3, a stored 4 gives 3, so the slot is
                ' valid.
                UserNr(1, Inx) = Me.VDF.ReadArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 1 + 70 * Inx) - 1 ' UserNo
                UserTxt(0, Inx) = Space(40) 'Username
                UserTxt(1, Inx) = Space(20) 'RFID-Code
                UserTxt(2, Inx) = Space(20) 'Eingegebenes Passwort
                UserNr(2, Inx) = 0 'Admin

                If UserNr(1, Inx) = Inx Then
                    ' Written as number + 1 for an admin and as minus the number otherwise, so any
                    ' value above the slot number means admin. For slot 5: 6 means admin, -5 does
                    ' not.
                    Buffer = Me.VDF.ReadArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 49 + 70 * Inx)
                    If Buffer > Inx Then
                        UserNr(2, Inx) = 1
                    Else
                        UserNr(2, Inx) = 0
                    End If

                    UserTxt(0, Inx) = Me.VDF.ReadArrayItemASCII(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 4 + 70 * Inx, 40) 'Username

                    Buffer3 = ""
                    ' Each password item is XORed with its position k from 1 to 20 to get the
                    ' character code. Codes outside 1 to 255 become a space. A stored 64 at k = 1
                    ' gives 64 Xor 1 = 65, which is "A".
                    For k = 1 To 20 Step 1
                        Buffer = Me.VDF.ReadArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 70 * Inx + 49 + k)
                        ret2 = Buffer Xor k
                        If ret2 > 0 And ret2 < 256 Then
                            Buffer3 = Buffer3 & Chr(ret2)
                        Else
                            Buffer3 = Buffer3 & Space(1)
                        End If
                    Next
                    UserTxt(2, Inx) = Buffer3

                    Buffer3 = ""
                    For k = 1 To 20 Step 1
                        ' RFID items were written as (code Xor k) - k, so adding k back before the
                        ' XOR restores the code. "A" at k = 2: 65 Xor 2 = 67, and 67 - 2 = 65 is
                        ' stored; reading gives 65 + 2 = 67, and 67 Xor 2 = 65.
                        Buffer = Me.VDF.ReadArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 70 * Inx + 26 + k) + k
                        ret2 = Buffer Xor k
                        If ret2 > 0 And ret2 < 256 Then
                            Buffer3 = Buffer3 & Chr(ret2)
                        Else
                            Buffer3 = Buffer3 & Space(1)
                        End If
                    Next
                    UserTxt(1, Inx) = Buffer3

                Else
                    ' Marks the slot empty. It keeps blank texts and admin 0, but the chip number
                    ' read above stays in row 0.
                    UserNr(1, Inx) = -1
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Writes all 128 records in the same layout as Einzel_UserDaten_schreiben but leaves
    ''' UserDataChange unchanged.
    ''' </summary>
    Private Sub UserDaten_schreiben()
        Dim Mysum As Integer = Hour(Now()) + Second(Now())
        Dim j As Integer
        Dim text As String = ""
        AusgangNr = 1 'User Data
        If Me.VDF.Array_Length(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV) > 256 * 35 Then
            For Inx = 0 To 127
                Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 70 * Inx, UserNr(0, Inx)) 'Chipno
                ' Always stores number + 1 whatever row 1 holds, so every written slot reads back
                ' as occupied.
                Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 1 + 70 * Inx, Inx + 1) ' UserNo

                Dim c2, c3, buffer As Integer
                If UserNr(2, Inx) > 0 Then
                    buffer = Inx + 1
                Else
                    buffer = 0 - Inx
                End If
                Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 49 + 70 * Inx, buffer) 'Admin

                ' The name is padded to 40 characters, but a longer one is not cut here, before
                ' being passed to the ASCII write at offset 4.
                text = UserTxt(0, Inx) 'username
                j = Len(text)
                If j < 40 Then
                    text = text & Space(40 - j)
                End If
                Me.VDF.WriteArrayItemASCII(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 4 + 70 * Inx, text, 0)

                text = UserTxt(1, Inx) 'text
                j = Len(text)
                If j < 20 Then
                    text = text & Space(20 - j)
                End If
                ' One character per item, stored as (code Xor position) - position, which is the
                ' form UserDaten_lesen undoes.
                For c2 = 1 To 20 Step 1
                    c3 = Asc(Mid(text, c2, 1))
                    buffer = c3 Xor c2
                    Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 26 + c2 + 70 * Inx, buffer - c2)
                Next
                If c2 = 1 Then Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 25 + 70 * Inx, Mysum + c3)
                If c2 = 2 Then Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 26 + 70 * Inx, Mysum - c3)
                If c2 = 3 Then Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 48 + 70 * Inx, Mysum - c2)

                text = UserTxt(2, Inx) 'text pw
                j = Len(text)
                If j < 20 Then
                    text = text & Space(20 - j)
                End If
                ' One character per item, stored as code Xor position.
                For c2 = 1 To 20 Step 1
                    c3 = Asc(Mid(text, c2, 1))
                    buffer = c3 Xor c2
                    Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 49 + c2 + 70 * Inx, buffer)
                Next
            Next
        End If
    End Sub

    Private Sub Einzel_UserDaten_schreiben(Nummer As Integer)
        Dim Mysum As Integer = Hour(Now()) + Second(Now())
        Dim j As Integer
        Dim text As String = ""

        ' An out-of-range number or a too-short array writes nothing and leaves UserDataChange
        ' unchanged.
        If Nummer >= 0 And Nummer < 128 Then
            AusgangNr = 1 'User Data
            If Me.VDF.Array_Length(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV) > 256 * 35 Then
                Dim c2, c3, buffer As Integer
                ' Raised before writing, which is why the save path clears it only after calling
                ' this method.
                Me.UserDataChange = True
                ' Inx is the shared class field, so after this call it holds the record just
                ' written.
                Inx = Nummer
                Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 70 * Inx, UserNr(0, Inx)) 'Chipno
                Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 1 + 70 * Inx, Inx + 1) ' UserNo

                If UserNr(2, Inx) > 0 Then
                    buffer = Inx + 1
                Else
                    buffer = 0 - Inx
                End If
                Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 49 + 70 * Inx, buffer) 'Admin

                text = UserTxt(0, Inx) 'username
                j = Len(text)
                If j < 40 Then
                    text = text & Space(40 - j)
                End If
                Me.VDF.WriteArrayItemASCII(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 4 + 70 * Inx, text, 0)

                text = UserTxt(1, Inx) 'text
                j = Len(text)
                If j < 20 Then
                    text = text & Space(20 - j)
                End If
                For c2 = 1 To 20 Step 1
                    c3 = Asc(Mid(text, c2, 1))
                    buffer = c3 Xor c2
                    Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 26 + c2 + 70 * Inx, buffer - c2)
                Next
                If c2 = 1 Then Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 25 + 70 * Inx, Mysum + c3)
                If c2 = 2 Then Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 26 + 70 * Inx, Mysum - c3)
                If c2 = 3 Then Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 48 + 70 * Inx, Mysum - c2)

                text = UserTxt(2, Inx) 'text pw
                j = Len(text)
                If j < 20 Then
                    text = text & Space(20 - j)
                End If
                For c2 = 1 To 20 Step 1
                    c3 = Asc(Mid(text, c2, 1))
                    buffer = c3 Xor c2
                    Me.VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, 49 + c2 + 70 * Inx, buffer)
                Next
            End If
        End If
    End Sub
#End Region

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Sample Automation GmbH. www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.2"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.04.03"
        End Get
    End Property

    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index n describes input slot n + 1 as FB_Execute addresses it. Index -1 returns the category
    ''' name, and any other index returns "Value".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.handling_input_ass)
                Case 0
                    Return "user no."
                Case 1
                    Return "next user"
                Case 2
                    Return "previous user"
                Case 3
                    Return "chip no."
                Case 4
                    Return "user name"
                Case 5
                    Return "password"
                Case 6
                    Return "reader"
                Case 7
                    Return "read RFID"
                Case 8
                    Return "admin"
                Case 9
                    Return "search user"
                Case 10
                    Return "delete user"
                Case 11
                    Return "save"
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case 1, 2
                    Return "BIT"
                Case 3
                    Return "INT"
                Case 4, 5, 6
                    Return "STRING"
                Case 7, 8, 9, 10, 11
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 9 may be given as constants, which FB_Execute reads through Konstante where it
    ''' checks for one. Delete (index 10) and save (index 11) must be wired bits.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 9
                    Return FB_Interfaces.Lannetec.IFB.E_Optional.ConstAllowed
                Case Else
                    Return FB_Interfaces.Lannetec.IFB.E_Optional.NO
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Index n describes output slot n + 1. Index 0 is the record array that UserDaten_lesen and
    ''' the write methods use.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "user list"
                Case 1
                    Return "user no."
                Case 2
                    Return "chip no ?"
                Case 3
                    Return "user name ?"
                Case 4
                    Return "RFID ?"
                Case 5
                    Return "search"
                Case 6
                    Return "UD change"
                Case 7
                    Return "save ?"
                Case 8
                    Return "save to"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    ' Record array of 70 items per user, 128 users.
                    Return "ARRAY of INT"
                Case 1
                    Return "INT"
                Case 2 To 8
                    Return "BIT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return FB_Interfaces.Lannetec.IFB.E_Optional.ConstAllowed
                Case Else
                    Return FB_Interfaces.Lannetec.IFB.E_Optional.NO
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(value As Integer)
            m_LanguageID = value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 gives the German text; every other value gives the English text.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Benutzer Administration RFID"
                Case 1
                    Return "user administaration RFID"
                Case Else
                    Return "user administaration RFID"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property


    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False   '64-Bit-Version
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False   'Mit Benutzeroberfläche
        End Get
    End Property

    Private m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before FB_Init, which reads version values through it; every FB_Execute
    ''' access also goes through it.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
