' Copies a run of INT values from consecutive VDF group/PV addresses into an array variable, as a
' function block behind the Visam.IFB interface. The host sets VDF and the other service
' properties, passes parameter descriptors through FB_Init, and then calls the parameterless
' FB_Execute, which does all the work. FB_Execute resolves six inputs from m_IN (constant text or
' a VDF read), validates them and caps the count to the target array. It then walks the source
' addresses across group boundaries and reports either the copied count or a negative error code
' through m_Out. The remaining properties describe the block and its parameters to the host.
Imports System.Threading
Imports FB_Interfaces

Public Class cFB : Implements Visam.IFB
    Private m_VDF As Visam.IVDF
    Private m_DEBUG As Visam.IDEBUG
    Private m_CALROZO As Visam.IVOK
    Private m_VISAMVB As Visam.IVISAMVB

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
    ''' Fixed 256-slot descriptor tables filled by FB_Init. FB_Execute reads only m_IN(1) to m_IN(6)
    ''' and m_Out(1) to m_Out(3), so slot 0 is never read there.
    ''' </summary>
    Private m_IN(255) As Visam.IFB.PV_Struct
    Private m_Out(255) As Visam.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB VDF_to_ArrayINT"
    ''' <summary>
    ''' These two counts are returned by IN_Parameter_Length and Out_Parameter_Length and match the
    ''' six input slots and three output slots that FB_Execute uses.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 6
    Private m_Out_Parameter_Length As Integer = 3

    Private strMessageboxtext As String = ""


    Public Property FB_ErrorText As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Private p_FB_Paused As Integer
    ''' <summary>
    ''' A value of -1 makes FB_Execute return at once without writing any output. FB_Reset sets it
    ''' back to 0.
    ''' </summary>
    Property FB_Paused() As Integer Implements Visam.IFB.FB_Paused
        Get
            Return p_FB_Paused
        End Get
        Set(ByVal value As Integer)
            p_FB_Paused = value
        End Set
    End Property
    ReadOnly Property FB_Threaded As Integer Implements Visam.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property
    Private p_ErrorString As String = ""

    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1                     'Ausführung entsprechend Zyklus 
        FB_VDF_BEDINGUNG = 2 ' Bedingte Aufruf für den Zyklus der SPS (DB35.DBX2.0)
        FB_Sekuendlich = 3 ' Ausführung im Sekundentakt (wenn wir in DB15.DBB20 eine Änderung der Sekunde erkennen) 
        FB_Sekuendlich_10 = 4
        FB_Minütlich = 5    'Ausführung im Minutentakt (wenn wir in DB15.DBB20 eine Änderung der Minuten erkennen) 
        FB_Minütlich_5 = 6
        FB_Minütlich_10 = 7
        FB_Minütlich_15 = 8
        FB_Stündlich = 9
        FB_Tageswechsel = 10                'Ausführung einmal am Tag 
        FB_TagesAbschluss = 11
        FB_Wochenwechsel = 12
        FB_Monatswechsel = 13
        FB_Jahreswechsel = 14
        FB_Bildwechsel = 30                  'aufruf bei Bildwechsel?
        FB_Startabgeschlossen = 31          'Ausfürhung nach Start der sps
        FB_Beenden = 32                     'Ausfürhung nach entfernen cfb 
        FB_FehlerCALROZO = 33                   ''Ausfürhung  bei fehler der sps
        FB_Feldeingabe = 34                 ' Ausführung durch Initiierung eines Bedienvorgangs (DB35.DBX2.1) 
        FB_LayerÄnderung = 35               'Ausführung nach einer Layerabwahl (DB35.DBX2.2)
        FB_LAST = 36
    End Enum

    Private Enum CategorieType
        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        control = 8
        handling_input_ass = 9

    End Enum
    ''' <summary>
    ''' Kept in the same order as CategorieType, so indexing with an enum member yields its name;
    ''' IN_Parameter_Description uses this for index -1.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    ''' <summary>
    ''' Stores each descriptor into m_IN and m_Out at the same index, so FB_Execute sees IN_P(1) as
    ''' m_IN(1). Arrays longer than 256 entries would overrun the fixed tables. Bedingung is not
    ''' stored.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Visam.IFB.FB_Init
        Dim Cnt As Integer
        For Cnt = 0 To IN_P.Length - 1
            m_IN(Cnt) = IN_P(Cnt)
        Next
        For Cnt = 0 To Out_P.Length - 1
            m_Out(Cnt) = Out_P(Cnt)
        Next
    End Sub
    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, vbInformation Or vbOKOnly)
    End Sub
    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, vbCritical Or vbOKOnly)
    End Sub

    Public Sub FB_Close() Implements Visam.IFB.FB_Close

    End Sub

    ''' <summary>
    ''' Only clears the pause flag; with no Return statement the function yields 0.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements Visam.IFB.FB_Reset
        p_FB_Paused = 0

    End Function


    ''' <summary>
    ''' Returns 0 on every path because it has no Return statement; results travel only through the
    ''' VDF writes to the m_Out targets and through FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute
        Try

            'Hier wird die Verarbeitungseinheit aufgerufen. Dies erfolgt normal im Zyklus der SPS.
            If FB_Paused = -1 Then
                ' A paused block leaves the outputs exactly as the previous call left them.
                Exit Function
            End If


            Dim nVQuellGR As Integer = 0
            Dim nVQuellPV As Integer = 0

            Dim nVZielGR As Integer = 0
            Dim nVZielPV As Integer = 0

            Dim nCount As Integer = 0
            Dim nWert As Integer = 0
            Dim nOpIndex As Integer = 0

            Dim Error_code As Integer = 0


            Dim i As Object
            Dim j As Integer
            Dim step1 As Integer

            Dim rest As Integer

            Dim ervalue As Integer

            Dim i2 As Integer
            Dim anzahl_max_e_p As Integer

            ' Each input follows the same pattern: non-empty Konstante text is converted with
            ' CInt; otherwise a VDF read is used when Anzahl exceeds 7; otherwise a negative code
            ' is set.
            i = 1
            If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                nVQuellGR = CInt(m_IN(i).Konstante)
            ElseIf m_IN(i).Anzahl > 7 Then
                nVQuellGR = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            Else
                ' Error_code is simply overwritten by later checks, so when several inputs fail,
                ' the last failing check decides the reported code.
                Error_code = -1
            End If

            i = 2
            If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                nVQuellPV = CInt(m_IN(i).Konstante)
            ElseIf m_IN(i).Anzahl > 7 Then
                nVQuellPV = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            Else
                Error_code = -2
            End If

            i = 3

            '2 byte größe
            If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                ' The count and the op index accept a VDF source only when Anzahl exceeds 15, and
                ' they set no error code when neither source applies, so nCount then stays 0.
                nCount = CInt(m_IN(i).Konstante)
            ElseIf m_IN(i).Anzahl > 15 Then
                nCount = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            End If

            ' With a count of 0 or less the entire body is skipped, including the error outputs,
            ' so codes -1 and -2 set above are never reported in that case.
            If nCount > 0 Then
                i = 4
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    nVZielGR = CInt(m_IN(i).Konstante)
                ElseIf m_IN(i).Anzahl > 7 Then
                    nVZielGR = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                Else


                    Error_code = -3

                End If
                i = 5

                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    nVZielPV = CInt(m_IN(i).Konstante)
                ElseIf m_IN(i).Anzahl > 7 Then
                    nVZielPV = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                Else
                    Error_code = -4
                End If


                ' Group and PV numbers must each lie in 0..255, matching the 256-entry address
                ' layout the copy loops below walk through.
                If nVQuellGR > 255 Or nVQuellGR < 0 Then
                    Error_code = -5
                End If
                If nVQuellPV > 255 Or nVQuellPV < 0 Then
                    Error_code = -6
                End If

                If nVZielGR > 255 Or nVZielGR < 0 Then
                    Error_code = -7
                End If

                If nVZielPV > 255 Or nVZielPV < 0 Then
                    Error_code = -8
                End If
                ' The limit counts the addresses from (GR, PV) up to group 255, PV 255. For
                ' example, GR 254 and PV 10 give 2*256-10 = 502, which is 246 values left in group
                ' 254 plus 256 in group 255.
                If nCount > ((256 - nVQuellGR) * 256 - nVQuellPV) Or nCount < 1 Then
                    Error_code = -9
                End If
                i = 6
                '2byte größe


                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    nOpIndex = CInt(m_IN(i).Konstante)
                ElseIf m_IN(i).Anzahl > 15 Then
                    nOpIndex = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If


                ' A negative op index is clamped to 0, not rejected, so writing always starts at
                ' or after the first array element.
                If nOpIndex < 0 Then
                    'nOpindex in jedem fall >=0!!
                    nOpIndex = 0
                End If

                ' The target's array length limits how many values may be written; a length of 0
                ' or less is treated as error -10.
                ervalue = VDF.Array_Length(nVZielGR, nVZielPV)

                If ervalue > 0 Then

                    'es darf kein überschreiben der bestehenden werte erfolgen!!

                    If (ervalue - nOpIndex) < nCount Then

                        ' Capping keeps the last write inside the array. For example, a length of
                        ' 100, op index 90 and count 20 reduce the count to 10; an op index of 100
                        ' or more drives it to 0 or below and triggers -11.
                        nCount = ervalue - nOpIndex

                    End If

                Else
                    'error -2 werte in zielvdf!
                    Error_code = -10

                End If

                If nCount < 1 Then
                    Error_code = -11
                End If

                ' Error path: the count output gets the error code, the out-2 bit is cleared and
                ' the out-3 bit is set.
                If Error_code < 0 Then
                    'Fehlerfall!!
                    If m_Out(1).Anzahl > 15 Then
                        ' Fehler out
                        VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, Error_code, 0)
                    End If

                    ' Status bits are written only when the descriptor's Anzahl is exactly 1, and
                    ' the count output only when Anzahl exceeds 15; other widths leave those
                    ' targets untouched.
                    If m_Out(2).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 0, 0)
                    End If

                    If m_Out(3).Anzahl = 1 Then

                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, CInt(m_Out(3).Offset), 1, 1, 0)


                    End If

                    ' Jumps past the copy and the success outputs, so on error nothing is written
                    ' to the target array.
                    GoTo ende_fb

                Else
                    'daten aus quell vdf nach ziel vdf kopieren 

                    anzahl_max_e_p = 0


                    ' The source runs across groups of 256 PVs. rest marks the last offset in the
                    ' first group, anzahl_max_e_p counts the full groups that follow, and step1
                    ' counts the leading PVs taken from the group after those.
                    If (nVQuellPV + nCount > 255) Then

                        rest = 255 - nVQuellPV

                        If (nCount - rest - 1) > 255 Then

                            ' For example, PV 200 and count 600 give rest 55 (56 values), a
                            ' remainder of 544, two full groups (512 values) and step1 32, which
                            ' adds up to 600. A remainder of exactly 256 gives one full group and
                            ' step1 0.
                            anzahl_max_e_p = Fix((nCount - rest - 1) / 256)


                            'restanzahl

                            step1 = nCount - rest - 1 - (anzahl_max_e_p) * 256
                        Else

                            anzahl_max_e_p = 0

                            step1 = nCount - rest - 1

                        End If


                    Else
                        anzahl_max_e_p = 0
                        step1 = 0
                        ' When everything fits in the first group, only the first loop runs,
                        ' covering nVQuellPV to nVQuellPV+nCount-1.
                        rest = nCount - 1
                    End If

                    ' ervalue no longer holds the array length; from here on it is the running
                    ' write position added to nOpIndex, so the three loops fill consecutive array
                    ' elements.
                    ervalue = 0
                    For j = nVQuellPV To nVQuellPV + rest
                        nWert = VDF.ReadInt(nVQuellGR, j)

                        'Schreiben
                        VDF.WriteArrayItem(nVZielGR, nVZielPV, nOpIndex + ervalue, nWert)
                        ervalue = ervalue + 1

                    Next
                    If anzahl_max_e_p >= 1 Then
                        ' Copies every PV 0..255 of each full group directly after the source
                        ' group.
                        For i2 = nVQuellGR + 1 To nVQuellGR + anzahl_max_e_p

                            For j = 0 To 255

                                nWert = VDF.ReadInt(i2, j)

                                'Schreiben
                                VDF.WriteArrayItem(nVZielGR, nVZielPV, nOpIndex + ervalue, nWert)
                                ervalue = ervalue + 1

                            Next
                        Next
                    End If

                    If step1 > 0 Then


                        'Schreiben
                        For j = 0 To step1 - 1
                            ' The tail comes from the group right after the full groups, starting
                            ' at PV 0.
                            nWert = VDF.ReadInt(nVQuellGR + anzahl_max_e_p + 1, j)


                            VDF.WriteArrayItem(nVZielGR, nVZielPV, nOpIndex + ervalue, nWert)
                            ervalue = ervalue + 1


                        Next


                    End If

                    ' On success the count output receives the count after capping, which can be
                    ' smaller than the requested count.
                    If m_Out(1).Anzahl > 15 Then
                        '  bits out
                        VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, nCount, 0)
                    End If
                    'fehler aus
                    If m_Out(2).Anzahl = 1 Then
                        ' bit out
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 1, 0)
                    End If
                    If m_Out(3).Anzahl = 1 Then
                        'We write the return value in the VDF. In this example this allways 0
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, CInt(m_Out(3).Offset), 1, 0, 0)


                    End If

                End If

            Else
                'Anzahl = 0 oder <0 nichts zu tun!
            End If

ende_fb:

        Catch ex As Exception
            ' Any exception, for example from CInt on non-numeric constant text or from a VDF
            ' call, ends the run silently; only the exception text is kept for FB_ErrorText, and
            ' outputs keep whatever had already been written.
            p_ErrorString = ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' This overload does no work and returns 0; all processing goes through the parameterless
    ''' FB_Execute and the tables filled by FB_Init.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute
    End Function
    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        Get
            Return "Max Beispiel"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH, www.automation.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        Get

            Return 1

        End Get
    End Property
    ''' <summary>
    ''' Sums the character codes and returns the square root rounded by CInt. For example, "AB"
    ''' gives 65+66 = 131, and √131 ≈ 11.45 becomes "11". An empty string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        Dim Ret As Integer
        If t.Length = 0 Then Return ""
        For Cnt As Integer = 0 To t.Length - 1
            Ret += Asc(t.Substring(Cnt, 1))
        Next
        Ret = CInt(Math.Sqrt(Ret))
        Return Ret.ToString
    End Function

    ReadOnly Property FB_RunningTime As Long Implements Visam.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Every index, including out-of-range ones, reports "INT", matching the integer conversion
    ''' FB_Execute applies to each input.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 To 3
                    Return "INT"
                Case 4 To 5
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Indexes 0 to 4 report 2 and every other index reports 0.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 4
                    Return 2
                Case 5
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Index -1 is answered with the block's category name instead of a parameter
                    ' description.
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "from Group"
                Case 1
                    Return "from PV"
                Case 2
                    Return "count"
                Case 3
                    Return "to Group (Ay)"
                Case 4
                    Return "to PV (Ay)"
                Case 5
                    Return "op. Index (Ay)"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Length() As Integer Implements Visam.IFB.IN_Parameter_Length
        Get
            'Die Anzahl der notwendigen Eingangsparameter 
            Return m_IN_Parameter_Length
        End Get
    End Property
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case 1, 2
                    Return "BIT"

                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index 0 describes m_Out(1), which gets the count or error code; indexes 1 and 2 describe the
    ''' bits in m_Out(2) and m_Out(3), which always receive opposite values.
    ''' </summary>
    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "done count"
                Case 1
                    Return "done"
                Case 2
                    Return "done neg."

                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 2
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ReadOnly Property Out_Parameter_Length() As Integer Implements Visam.IFB.Out_Parameter_Length
        Get
            'Die Anzahl der notwendigen Ausgangsparameter 
            Return m_Out_Parameter_Length
        End Get
    End Property
    Property FB_Condition() As Integer Implements Visam.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    ''' <summary>
    ''' Constant -1 whatever FB_Condition has been set to.
    ''' </summary>
    ReadOnly Property FB_ConditionMust() As Integer Implements Visam.IFB.FB_ConditionMust
        Get
            Return -1
        End Get

    End Property
    Property FB_LanguageID() As Integer Implements Visam.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            ' Language 0 selects the German text; every other ID falls back to English.
            Select Case m_LanguageID

                Case 0
                    Return "Kopiere VDF nach Array (INT)"
                Case 1
                    Return "copy VDF to Array (INT)"


                Case Else
                    Return "copy VDF to Array (INT)"


            End Select

        End Get
    End Property
    Property FB_Name() As String Implements Visam.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Property FB_NR() As Integer Implements Visam.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property
    Property FB_Timeout() As Integer Implements Visam.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property
    ReadOnly Property FB_Available_in_CE() As Boolean Implements Visam.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property
    ReadOnly Property FB_Available_in_Win32() As Boolean Implements Visam.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    ReadOnly Property FB_64BitNeeded As Boolean Implements Visam.IFB.FB_64BitNeeded
        Get
            'True wird benötigt, wenn der Baustein nur unter Win64 läuft
            Return False
        End Get
    End Property
    ReadOnly Property FB_GUI() As Boolean Implements Visam.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' The Form argument is ignored; the getter and setter share the single m_MainForm field.
    ''' </summary>
    Property FB_MainForm(ByVal Form As Object) As Object Implements Visam.IFB.FB_MainForm
        Get
            Return m_MainForm

        End Get
        Set(ByVal Value As Object)


            m_MainForm = Value

        End Set
    End Property
    Private m_MainForm As Object
    ''' <summary>
    ''' Every read and write in FB_Execute goes through this object, so the host must set it before
    ''' the first execution; while it is Nothing, the exception is caught and reported through
    ''' FB_ErrorText.
    ''' </summary>
    Property VDF() As Visam.IVDF Implements Visam.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As Visam.IVDF)
            m_VDF = Value
        End Set
    End Property
    Property CALROZO() As Visam.IVOK Implements Visam.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As Visam.IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Property DEBUG() As Visam.IDEBUG Implements Visam.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As Visam.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Property VISAMVB() As Visam.IVISAMVB Implements Visam.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Visam.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
