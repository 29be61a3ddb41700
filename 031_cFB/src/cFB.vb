Imports FB_Interfaces.Lannetec.IFB.PV_Struct


Partial Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

#Region "Interface Functions"

    ' This Methode will be called ONCE during .Net component initialization in VB Panorama.
    ' Parameters:    IN_P, Array of IFB.PV_struct             - Information about all Input Process Values attached to this FB computing unit
    '                Out_P, Array of IFB.PV_struct            - Information about all Output Process Values attached to this FB computing unit
    '                Bedingung, Integer                       - Conditional value given to any service. Could be 0 or a VDF register that holds a cyclic counter
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim VERSb As Integer
        Dim VERSc As Integer
        Dim VERSd As Integer
        Dim VERSe As Integer
        Dim VERSf As Integer
        Dim VERSg As Integer
        Dim InxIN As Integer
        Dim InxOut As Integer

        ' Entry i of the runtime arrays lands in slot i. FB_Execute reads input slots 1 to 11 and
        ' output slots 1 to 4, and more than 256 entries would throw here.
        For InxIN = 0 To IN_P.Length - 1
            m_IN(InxIN) = IN_P(InxIN)
        Next

        For InxOut = 0 To Out_P.Length - 1
            m_Out(InxOut) = Out_P(InxOut)
        Next

        VERSb = VDF.ReadInt(999, 991)
        VERSc = VDF.ReadInt(999, 992)
        VERSd = VDF.ReadInt(999, 993)
        VERSe = VDF.ReadInt(999, 994)
        VERSf = VDF.ReadInt(999, 995)
        VERSg = VDF.ReadInt(999, 996)

        ' Any one of these three checks is enough to enable the start-up wait in FB_Execute. The
        ' flag is never reset to False.
        If VERSb >= 11 And VERSe > 4 Then
            VOKVERS_OK = True
        End If

        If VERSb >= 11 And VERSc > 0 Then
            VOKVERS_OK = True
        End If

        If VERSb >= 11 And VERSd > 0 Then
            VOKVERS_OK = True
        End If

        ' Seconds since midnight, for example 01:02:03 gives 3723.
        StartZeit = (Hour(Now) * 3600) + (Minute(Now) * 60) + Second(Now)

    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

#End Region


#Region "Properties"

    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ' Main entry point called by the Panorama Runtime to execute your FB logic
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        ' An exception ends the call with the text kept in FB_ErrorText, and outputs after the
        ' failing step are not written. The function itself always returns 0.
        Try

            ' A paused block writes no outputs and keeps all run state.
            If FB_Paused = -1 Then
                Exit Function
            End If

            Dim VR_Zeit As Integer = 0
            Dim VR_Maximum As Integer = 0
            Dim VW_Minimum As Integer = 0
            Dim VR_Soll As Integer = 0
            Dim VR_Ist As Integer = 0
            Dim VR_Hysteres As Integer = 0
            Dim VR_Max As Integer = 0
            Dim VR_Aktuell As Integer = 0
            Dim VW_Berechnet As Single
            Dim VW_Status As Integer = 0
            Dim Vr_Intervall As Integer = 0
            Dim VR_Diff As Integer = 0
            Dim VR_Klappe_Min As Integer = 0
            Dim VR_Klappe_Max As Integer = 0
            Dim Zeit As Integer = 0

            ' The start-up wait applies only when FB_Init found a suitable runtime version;
            ' otherwise the logic runs from the first call.
            If VOKVERS_OK = True Then
                If CALROZOHochlaufFertig = False Then

                    ' While waiting for the runtime start-up, every call reads this register and
                    ' returns without running the logic. The call that sees it set still returns
                    ' here, so the control logic first runs on the following call.
                    Dim CALROZODaten = CType(VDF.ReadInt(999, 988), Object)

                    If CALROZODaten And True Then
                        CALROZOHochlaufFertig = True
                    End If

                    Exit Function
                End If
            End If

            EingangNr = 1 'Ini_Schaltkontakt
            ' A non-empty constant always takes precedence over the linked register. Text that
            ' CInt cannot convert throws, and the rest of the call is skipped through the Catch.
            If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                VR_Zeit = CInt(m_IN(EingangNr).Konstante)
            Else
                ' Input 1 is read as a single bit. The other inputs are read from a register only
                ' when Anzahl exceeds 7, and stay 0 otherwise.
                If m_IN(EingangNr).Anzahl > 0 Then
                    VR_Zeit = VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1)
                End If
            End If

            If VR_Zeit = 0 Then
                Betriebsstatus = False
            End If

            EingangNr = 2 'Ini_Betriebsart
            If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                VR_Maximum = CInt(m_IN(EingangNr).Konstante)
            Else
                If m_IN(EingangNr).Anzahl > 7 Then
                    VR_Maximum = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                End If
            End If

            ' Inputs 3 to 11 are read only when switched on (or while a run is active) and the
            ' mode is 1, 2 or 3. Otherwise they stay 0 for the rest of this call.
            If (VR_Zeit = 1 Or FB_dA_Status = 1) AndAlso (VR_Maximum > 0 And VR_Maximum < 4) Then

                EingangNr = 3 'Ini_Temp_Soll
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VR_Soll = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VR_Soll = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If

                EingangNr = 4 'Ini_Temp_Hysteres
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VR_Hysteres = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VR_Hysteres = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If

                EingangNr = 5 'Ini_Temp_Hysteres_Luftspülung
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VR_Diff = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VR_Diff = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If

                EingangNr = 6 'Ini_Temp_Soll_Luftkühlung
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VW_Minimum = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VW_Minimum = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If

                EingangNr = 7 'Ini_Temp_Hysteres_Luftkühlung
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VW_Status = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VW_Status = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If

                EingangNr = 8 'Eing_Raumluft_Ist
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VR_Ist = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VR_Ist = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If

                EingangNr = 9 'Ini_Luftspüldauer
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VR_Aktuell = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VR_Aktuell = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If
                ' Clamps the flushing time to 1..1440 minutes, so the end time lies at most one
                ' day after the start.
                If VR_Aktuell < 1 Then
                    VR_Aktuell = 1
                End If
                If VR_Aktuell > 1440 Then
                    VR_Aktuell = 1440
                End If

                EingangNr = 10 'Ini_AB_Luftklappe
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VR_Klappe_Min = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VR_Klappe_Min = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If

                EingangNr = 11 'Ini_OA_Luftklappe
                If m_IN(EingangNr).Konstante IsNot Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VR_Klappe_Max = CInt(m_IN(EingangNr).Konstante)
                Else
                    If m_IN(EingangNr).Anzahl > 7 Then
                        VR_Klappe_Max = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                    End If
                End If

                ' Keeps the flap range non-negative, so DiffFaktorA cannot turn negative.
                If VR_Klappe_Min > VR_Klappe_Max Then
                    VR_Klappe_Min = VR_Klappe_Max
                End If

            End If

            ' Switching off, or a mode below 1, clears all run state and the status. Outputs are
            ' still written below in the same call.
            If VR_Zeit = 0 Or VR_Maximum < 1 Then

                FB_dA_Status = 0
                Luftspuelung_aktiv = 0
                Luftspuelung_fertig = 0
                Aussenluftkuehlung_aktiv = 0
                Betriebsstatus = 0

            End If

            'Start Luftspülung
            If VR_Zeit = 1 And (VR_Maximum = 1 Or VR_Maximum = 3) Then

                If VR_Hysteres >= VR_Soll And VR_Ist > VW_Minimum - VW_Status And Luftspuelung_aktiv = 0 And Luftspuelung_fertig = 0 Then

                    FB_dA_Status = 1
                    Luftspuelung_aktiv = 1
                    Betriebsstatus = 11
                    LuSp_StartZeit = Int(Now.TimeOfDay.TotalSeconds)
                    ' End time is in seconds since midnight and may exceed 86400. The clamp to
                    ' 1440 minutes keeps it within one day of the start.
                    LuSp_EndeZeit = LuSp_StartZeit + (VR_Aktuell * 60)

                End If
                'Ende Luftspülung
                If FB_dA_Status = 1 And Luftspuelung_fertig = 0 And VR_Ist < VR_Soll Then

                    FB_dA_Status = 0
                    Betriebsstatus = 16

                    If VR_Maximum = 3 Then

                        Luftspuelung_fertig = 1

                    End If

                End If

            End If

            If FB_dA_Status = 1 And Luftspuelung_fertig = 0 And (VR_Maximum = 1 Or VR_Maximum = 3) Then

                Zeit = Int(Now.TimeOfDay.TotalSeconds)
                ' Handles a run that crosses midnight. Example: start 23:50:00 (85800) with 30
                ' minutes gives an end of 87600. At 00:05:00 Zeit becomes 300 + 86400 = 86700,
                ' which is not yet past the end.
                If Zeit < LuSp_StartZeit Then
                    If LuSp_EndeZeit > 86400 Then
                        Zeit = Zeit + 86400
                    End If
                End If
                ' Time expired: status 18. Marking it done also hands mode 3 over to cooling.
                If Zeit > LuSp_EndeZeit Then

                    FB_dA_Status = 0
                    Luftspuelung_fertig = 1
                    Betriebsstatus = 18

                End If

            End If

            'Start Luftkühlung
            If VR_Zeit = 1 And (VR_Maximum = 2 Or VR_Maximum = 3 And Luftspuelung_fertig = 1) Then

                ' This block runs in mode 2, or in mode 3 only after flushing is done. And binds
                ' tighter than Or in the condition above.
                If VR_Hysteres >= VR_Soll And VR_Ist > VW_Minimum + VW_Status And VR_Ist > VR_Hysteres + VR_Diff Then
                    If Aussenluftkuehlung_aktiv = 0 Then

                        RaumIst_Temp_Start = VR_Ist
                        RaumSoll_Temp_Start = VW_Minimum
                        TempDiff_Start = VW_Minimum - VR_Ist
                        DiffFaktorT = TempDiff_Start / 1000
                        DiffFaktorA = (VR_Klappe_Max - VR_Klappe_Min) / 1000
                        FB_dA_Status = 1
                        Aussenluftkuehlung_aktiv = 1
                        Betriebsstatus = 21

                    End If
                End If

            End If
            'Ende Luftkühlung
            If Aussenluftkuehlung_aktiv = 1 Then

                ' When both end conditions hold, status 26 wins over 28.
                If VR_Ist <= VW_Minimum Or VR_Hysteres >= VR_Ist Then

                    Aussenluftkuehlung_aktiv = 0
                    FB_dA_Status = 0

                    If VR_Hysteres >= VR_Ist Then

                        Betriebsstatus = 26

                    Else

                        Aussenluftkuehlung_aktiv = 0
                        Betriebsstatus = 28

                    End If

                End If
            End If

            AusgangNr = 1 'Abt_Ventilation_aktiv
            ' Each output is written only when it is linked; writes happen on every call,
            ' including right after a reset.
            If m_Out(AusgangNr).Anzahl > 0 Then
                VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, FB_dA_Status, 0)
            End If

            AusgangNr = 2 'Abt_Ventilation_Wert
            If m_Out(AusgangNr).Anzahl > 15 Then
                ' Flushing (mode 1, or mode 3 before flushing is done) always uses the full open
                ' limit.
                If VR_Maximum = 1 Then
                    VR_Max = VR_Klappe_Max
                Else
                    If VR_Maximum = 3 And Luftspuelung_fertig = 0 Then
                        VR_Max = VR_Klappe_Max
                    Else
                        ' Sets the flap in proportion to how much of the starting temperature gap
                        ' is left, from VR_Klappe_Min up to VR_Klappe_Max. The /1000 in both
                        ' factors cancels out. Example: cooling starts at VR_Ist 260 with
                        ' VW_Minimum 220 (DiffFaktorT -0.04) and flap limits 20..100 (DiffFaktorA
                        ' 0.08). At VR_Ist 240 this gives -20 / -0.04 * 0.08 = 40, so VR_Max = 60.
                        If DiffFaktorT <> 0 Then
                            VW_Berechnet = ((VW_Minimum - VR_Ist) / DiffFaktorT) * DiffFaktorA
                        End If
                        VR_Max = CInt(VW_Berechnet) + VR_Klappe_Min
                        ' Only the upper limit is enforced; as the room nears VW_Minimum the value
                        ' falls toward VR_Klappe_Min.
                        If VR_Max > VR_Klappe_Max Then
                            VR_Max = VR_Klappe_Max
                        End If
                    End If
                End If
                ' An inactive block always reports 0, whatever was computed above.
                If FB_dA_Status = 0 Then
                    VR_Max = 0
                End If
                VDF.WriteInt(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, VR_Max, 0)
            End If

            AusgangNr = 3 'Abt_Resturheit
            If m_Out(AusgangNr).Anzahl > 15 Then
                If VR_Maximum = 1 Or VR_Maximum = 3 Then

                    If LuSp_EndeZeit > Zeit Then

                        Vr_Intervall = LuSp_EndeZeit - Zeit

                    Else

                        Vr_Intervall = 0

                    End If

                End If
                If Vr_Intervall > 6 Then
                    ' Integer / yields a Double that is rounded back to Integer on assignment.
                    ' Example: 900 s left gives 150, so the value counts tenths of a minute. Six
                    ' seconds or less reports 0.
                    Vr_Intervall = Vr_Intervall / 6
                Else
                    Vr_Intervall = 0
                End If
                If FB_dA_Status = 0 Then
                    Vr_Intervall = 0
                End If
                If Luftspuelung_fertig = 1 Then
                    Vr_Intervall = 0
                End If
                ' Mode 2 only cools, so there is never a remaining time.
                If VR_Maximum = 2 Then
                    Vr_Intervall = 0
                End If
                VDF.WriteInt(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, Vr_Intervall, 0)
            End If

            AusgangNr = 4 'Abt_Status
            If m_Out(AusgangNr).Anzahl > 15 Then
                VDF.WriteInt(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, Betriebsstatus, 0)
            End If

        Catch ex As Exception
            p_ErrorString = ex.ToString


        End Try
    End Function

    ' Deprecated - this Methode is deprecated and will not be used any longer - you should not make uses of it, keep the implementation as it is currently
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function
#End Region

#Region "Runtime Information Methods, Properties and Attributes"

    ''' <summary>
    ''' Property - Vendor of this FB. This information will be displayed to the Designer/User during FB installation/setup
    ''' </summary>  <remarks></remarks>
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel" 'HERE INSERT YOUR NAME OR ANOTHER STRING AS VENDOR NAME
        End Get
    End Property

    ''' <summary>
    ''' Property - Copyright of this FB. You can here add a Copyright string if required or if you want to identify yourself as copyright holder
    ''' </summary>  <remarks></remarks>
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2020 Sample Controls GmbH. www.samplecontrols.example"
        End Get
    End Property

    ''' <summary>
    ''' Property - Version of this FB. This information will be displayed to the Designer/User during FB installation/setup
    ''' </summary>  <remarks></remarks>
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.3.3"
        End Get
    End Property

    ''' <summary>
    ''' Property - Date when this FB was created. This information will be displayed to the Designer/User during FB installation/setup
    ''' </summary>  <remarks></remarks>
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2020.07.19"
        End Get
    End Property

    ''' <summary>
    ''' Property - Shall returns an information if this FB can be used on the current runtime or not (signed assemblies, IO driver support, number of attached IO signals, ...)
    ''' </summary>  <remarks></remarks>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1 'our FB is allowed to run on any kind of runtime
        End Get
    End Property

    ''' <summary>
    ''' Methode that will be called to create a CheckSum of parametrized values
    ''' </summary>  <remarks>If you don't care about possible security issues you can return the value Text without any modification</remarks>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC

        Dim s As Integer
        Dim x As Integer

        ' Sums the character codes and returns the rounded square root, for example "AB" gives 65
        ' + 66 = 131 and then 11. Empty text returns an empty string.
        If t.Length = 0 Then Return ""
        For x = 0 To t.Length - 1
            s += Asc(t.Substring(x, 1))
        Next
        s = CInt(Math.Sqrt(s))
        Return s.ToString

    End Function

#End Region

#Region "Properties and Methods for diagnostic and runtime status information"

    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Categories must stay in the same order as CategorieType for this lookup to
                    ' return the right name.
                    Return Categories(CategorieType.control)
                Case 0
                    Return "on"
                Case 1
                    Return "mode"
                Case 2
                    Return "ST"
                Case 3
                    Return "OT"
                Case 4
                    Return "DT"
                Case 5
                    Return "RS"
                Case 6
                    Return "DS"
                Case 7
                    Return "RI"
                Case 8
                    Return "TI (min.)"
                Case 9
                    Return "OA"
                Case 10
                    Return "GA"
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "INT"
                Case 2
                    Return "INT"
                Case 3
                    Return "INT"
                Case 4
                    Return "INT"
                Case 5
                    Return "INT"
                Case 6
                    Return "INT"
                Case 7
                    Return "INT"
                Case 8
                    Return "INT"
                Case 9
                    Return "INT"
                Case 10
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 'Concern to IN-Value 1 on=1
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 1 'Concern to IN-Value 2 mode=1
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 2 'Concern to IN-Value 3 ST=2
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 3 'Concern to IN-Value 4 OT=3
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 4 'Concern to IN-Value 5 DT=4
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 5 'Concern to IN-Value 6 RS=5
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 6 'Concern to IN-Value 7 DS=6
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 7 'Concern to IN-Value 8 RI=7
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 8 'Concern to IN-Value 9 MN=8
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE
                Case 9 'Concern to IN-Value 10 OA=9
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE
                Case 10
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE
                Case Else
                    Return 0 'Default
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            ' Must match the number of cases 0 to 10 in IN_Parameter_Description and
            ' IN_Parameter_Type.
            Return m_IN_Parameter_Length 'THIS REPRESENTS THE COUNT OF YOU IN PARAMETER LIST.  SO WHENEVER YOU ADD OR MODIFY IN PARAMETER - ADJUST THE COUNT
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "active"
                Case 1
                    Return "range"
                Case 2
                    Return "min.left"
                Case 3
                    Return "state"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "INT"
                Case 2
                    Return "INT"
                Case 3
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE_OR_ANLAGE
                Case 1
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE
                Case 2
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE
                Case 3
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE
                Case 4
                    Return FB_Interfaces.Lannetec.IFB.OPTIONAL_VALUES.OPTIONAL__KONSTANTE
                Case Else
                    Return 0 'Default
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Length
        Get
            ' Must match the output cases 0 to 3 and the slots 1 to 4 written in FB_Execute.
            Return m_Out_Parameter_Length 'THIS REPRESENTS THE COUNT OF YOU OUT PARAMETER LIST.  SO WHENEVER YOU ADD OR MODIFY OUT PARAMETER - ADJUST THE COUNT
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


    '''<summary>Condition - defines if this condition value forces your FB to be recalculated by the Runtimerecalculated. The default value should represent the recommended standard Condition for your FB
    ''' </summary> <remarks></remarks>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            ' Timed checks such as the flushing end are only as fine as the call rate.
            Return Conditions.FB_Sekuendlich_10
        End Get
    End Property

    ''' <summary>
    ''' Property - Identifies the Language that we should be used to present visible parameters of our FB to a user in dialog screens.  This is set by the runtime/designer and typically based on a Language Switch inside Designer (like German/English, Spanish, Chinese, ...)
    ''' </summary>  <remarks></remarks>
    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' CODEONLY Property - Returns the Description of this FB. You can return here any information that you want to provide to a user like a short introduction text about your FB and for what it can currently be used or any other relavant assistance information.  THIS PROPERTY CAN ONLY BE CHANGED BY EDITING THE CODE.
    ''' </summary>  <remarks></remarks>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case (FB_Interfaces.Lannetec.IVISAMVB.LngCodes.Deutsch)
                    Return "Luftkühlung / Luftspülung" 'write your the description of your FB for German language here
                Case (FB_Interfaces.Lannetec.IVISAMVB.LngCodes.English)
                    Return "air cooling / air flushing" 'write your the description of your FB for English language here
                Case Else
                    Return "air cooling / air flushing"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Property - Returns the Name of this FB instance. This information i.e. represents the FB name when it was used within a Project and the FB was declared/managed on the Project Frame level.
    ''' </summary> <remarks></remarks>
    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Property - Returns the internal Number that was provided during the declaration of this FB by the scripting process using code or during configuration
    ''' </summary>  <remarks></remarks>
    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    ''' <summary>
    ''' Property - Timeout value in ms that a single Call of FB_Execute shall have, so if the function FB_Execute runs longer then this value,  the runtime can asume an error in execution
    ''' </summary>  <remarks></remarks>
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
            Return True ' E.g. onlx min. Win7
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return 0
        End Get
    End Property

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


    Private m_MainForm As Object

#End Region


#Region "Connections to Runtime Panorama - Do not change any of the code in this region"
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

#End Region

End Class
