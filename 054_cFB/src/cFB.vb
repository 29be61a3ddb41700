' Opens a message window on each rising edge of a trigger bit and tracks when that window is
' closed. The host hands in parameter descriptors through FB_Init, assigns the VDF and CALROZO
' objects through their properties, and then calls the parameterless FB_Execute over and over.
' FB_Execute reads the trigger, the close request, the text numbers, the icon and the autoclose
' seconds from the stored input descriptors. It writes the feedback integer and the closed bit
' through the output descriptors. Window state and the last trigger value persist between calls in
' static locals, while the open time lives in a field. The other members report parameter layout
' and fixed metadata to the host.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

    ''' <summary>
    ''' FB_Execute calls methods on VDF and CALROZO, so both must be assigned before its first call.
    ''' If either is Nothing, the NullReferenceException is caught and only ends up in the error
    ''' text.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB

    '' FB-Description ,
    ' muss tlw. angepasst werden:
    '
    '---------------------------------
    ' kann verändert werden:
    '---------------------------------
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer                                ' Fehler
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Holds the ToString of the last exception caught in FB_Execute. Nothing in this class clears
    ''' it, apart from the FB_ErrorText setter.
    ''' </summary>
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Kept as a field rather than a local, so a constant that fails to parse keeps the last good
    ''' value. It also keeps its value when input 9 is unconnected and has no constant.
    ''' </summary>
    Private Autoclose As Integer
    ''' <summary>
    ''' Stamped with Now when the window is opened, and compared against Now for autoclose.
    ''' </summary>
    Private AutocloseTime As Date
    '---------------------------------

    Private m_IN(255) As IFB.PV_Struct
    ''' <summary>
    ''' Both arrays have 256 slots (indexes 0 to 255), so FB_Init can accept at most 256 descriptors
    ''' per direction.
    ''' </summary>
    Private m_Out(255) As IFB.PV_Struct
    '' hier Name aller Parameter festlegen 
    Private m_Name As String = "CALLARO FB_Massage_Box FT"
    '' Anzahl IN/Out_Parameter festlegen:
    Private m_IN_Parameter_Length As Integer = 9
    Private m_Out_Parameter_Length As Integer = 2

    ''' <summary>
    ''' Scratch fields shared by the five text lookups in FB_Execute. EingWert is Int16, so a
    ''' constant above 32767 overflows when it is assigned; the inner Catch swallows that and leaves
    ''' EingWert at -1, which means no text is looked up.
    ''' </summary>
    Private Eingang As Int16
    Private EingWert As Int16

    ''' <summary>
    ''' The array order matches the CategorieType values, so Categories(CategorieType.x) yields the
    ''' matching name. IN_Parameter_Description index -1 relies on this.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3
        FB_Sekuendlich_10 = 4
        FB_Minütlich = 5
        FB_Minütlich_5 = 6
        FB_Minütlich_10 = 7
        FB_Minütlich_15 = 8
        FB_Stündlich = 9
        FB_Tageswechsel = 10
        FB_TagesAbschluss = 11
        FB_Wochenwechsel = 12
        FB_Monatswechsel = 13
        FB_Jahreswechsel = 14

        FB_Bildwechsel = 30
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35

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

    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each passed descriptor into the same slot of m_IN or m_Out. Bedingung is not used.
    ''' </summary>
    Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init

        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset
        '' Rückgabewert = -1: Reset war erfolgreich 
        '' Rückgabewert < -1: Reset-Fehler aufgetreten

    End Function
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        ' VB Static locals in an instance method persist per instance across calls. OldTrigger is
        ' the trigger value from the previous call, used for edge detection.
        Static OldTrigger As Integer = 0
        ' True from the moment Meldefenster is called until a click or a close is detected.
        Static lMeldfensterOpen As Boolean = False

        Try
            If FB_Paused = True Then Exit Try         ' Falls Bild im Hintergrund, FB nicht ausführen

            Dim Trigger As Integer = 0
            Dim NewTrigger As Boolean = False
            Dim MFClose As Integer = 0

            ' With no trigger connected, the call returns at once. Click detection and autoclose
            ' are then skipped as well, even if a window is open.
            If m_IN(1).Anzahl > 0 Then
                Trigger = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1)
            Else
                Exit Try
            End If

            ' The close request is only read while a window is open. It is reset to 0 as soon as
            ' it is seen, so it acts as a one-shot request.
            If lMeldfensterOpen AndAlso m_IN(2).Anzahl > 0 Then
                MFClose = VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1)
                If MFClose = 1 Then VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0)
            End If

            ' Only a change to a nonzero value counts as a new edge. For example, trigger values
            ' 0, 1, 1, 0, 1 over five calls give NewTrigger on the second and fifth calls only.
            If Trigger Then
                If OldTrigger <> Trigger Then
                    NewTrigger = True
                    OldTrigger = Trigger
                End If
            Else
                OldTrigger = Trigger
            End If

            ' A non-empty constant takes priority over a connected variable. The same pattern is
            ' used for inputs 3 to 8 below.
            If Not (m_IN(9).Konstante Is Nothing) AndAlso m_IN(9).Konstante.Length > 0 Then
                Try
                    Autoclose = CInt(m_IN(9).Konstante)
                Catch ex As Exception
                End Try
            ElseIf m_IN(9).Anzahl > 0 Then
                Autoclose = VDF.ReadInt(m_IN(9).GR, m_IN(9).PV)
            End If

            ' DateDiff counts whole second boundaries crossed. With Autoclose = 5, the window is
            ' closed once the difference reaches 6. A value of 0 or less disables autoclose.
            If Autoclose > 0 AndAlso lMeldfensterOpen Then
                Dim iTime As Long = DateDiff(DateInterval.Second, AutocloseTime, Now)
                If iTime > Autoclose Then MFClose = 1
            End If

            If lMeldfensterOpen Then
                ' A nonzero feedback integer marks the window as answered. In that case the closed
                ' bit is set, but MeldefensterClose is not called.
                If m_Out(1).Anzahl > 0 AndAlso VDF.ReadInt(m_Out(1).GR, m_Out(1).PV) <> 0 Then
                    'geklickt
                    If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                    lMeldfensterOpen = False
                    ' If the trigger rose in the same call in which the window was answered,
                    ' OldTrigger is reset to 0. On the next call the still-high trigger then
                    ' counts as a fresh edge and opens a new window.
                    If NewTrigger Then OldTrigger = 0
                    Exit Try

                ElseIf MFClose = 1 Then
                    ' This path is taken for an explicit close request or for autoclose. It clears
                    ' the request bit, closes the window through CALROZO, and sets the closed bit.
                    If m_IN(2).Anzahl > 0 Then VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0)
                    CALROZO.MeldefensterClose()
                    If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                    lMeldfensterOpen = False
                    If NewTrigger Then OldTrigger = 0
                    Exit Try
                End If
            End If

            ' This path is reached only on a rising edge when no window is open, or when one was
            ' just answered or closed in this call.
            If NewTrigger Then

                Dim Titel As String = "??"
                Eingang = 3 : EingWert = -1
                If Not (m_IN(Eingang).Konstante Is Nothing) AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                    Try
                        EingWert = CInt(m_IN(Eingang).Konstante)
                    Catch ex As Exception
                    End Try
                ElseIf m_IN(Eingang).Anzahl > 0 Then
                    EingWert = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
                End If
                ' Only text numbers 1 to 4095 are looked up. Any other value, including the
                ' default -1, keeps the placeholder "??".
                If EingWert > 0 And EingWert < 4096 Then Titel = CALROZO.ReadFText(EingWert)

                Dim Message As String = "Msg ?"
                Eingang = 4 : EingWert = -1
                If Not (m_IN(Eingang).Konstante Is Nothing) AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                    Try
                        EingWert = CInt(m_IN(Eingang).Konstante)
                    Catch ex As Exception
                    End Try
                ElseIf m_IN(Eingang).Anzahl > 0 Then
                    EingWert = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
                End If
                ' The same range check as for the title. Out of range, the placeholder "Msg ?" is
                ' kept.
                If EingWert > 0 And EingWert < 4096 Then Message = CALROZO.ReadFText(EingWert)

                Dim Button1 As String = ""
                Eingang = 5 : EingWert = -1
                If Not (m_IN(Eingang).Konstante Is Nothing) AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                    Try
                        EingWert = CInt(m_IN(Eingang).Konstante)
                    Catch ex As Exception
                    End Try
                ElseIf m_IN(Eingang).Anzahl > 0 Then
                    EingWert = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
                End If
                ' Button texts default to empty. An empty text is what lowers the button count
                ' below.
                If EingWert > 0 And EingWert < 4096 Then Button1 = CALROZO.ReadFText(EingWert)

                Dim Button2 As String = ""
                Eingang = 6 : EingWert = -1
                If Not (m_IN(Eingang).Konstante Is Nothing) AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                    Try
                        EingWert = CInt(m_IN(Eingang).Konstante)
                    Catch ex As Exception
                    End Try
                ElseIf m_IN(Eingang).Anzahl > 0 Then
                    EingWert = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
                End If
                If EingWert > 0 And EingWert < 4096 Then Button2 = CALROZO.ReadFText(EingWert)

                Dim Button3 As String = ""
                Eingang = 7 : EingWert = -1
                If Not (m_IN(Eingang).Konstante Is Nothing) AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                    Try
                        EingWert = CInt(m_IN(Eingang).Konstante)
                    Catch ex As Exception
                    End Try
                ElseIf m_IN(Eingang).Anzahl > 0 Then
                    EingWert = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
                End If
                If EingWert > 0 And EingWert < 4096 Then Button3 = CALROZO.ReadFText(EingWert)

                ' Read Icon
                Eingang = 8 : Dim iIcon As Integer = 0
                If Not (m_IN(Eingang).Konstante Is Nothing) AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                    Try
                        iIcon = CInt(m_IN(Eingang).Konstante)
                    Catch ex As Exception
                    End Try
                ElseIf m_IN(Eingang).Anzahl > 0 Then
                    iIcon = VDF.ReadBitB(m_IN(Eingang).GR, m_IN(Eingang).PV, m_IN(Eingang).Offset, m_IN(Eingang).Anzahl)
                End If

                ' Starts at 3 and subtracts one for each empty button text, whatever its position.
                ' For example, "OK", "Cancel" and "" give 2.
                Dim ButtonAnzahl As Integer = 3
                If Button3.Length < 1 Then ButtonAnzahl -= 1
                If Button2.Length < 1 Then ButtonAnzahl -= 1
                If Button1.Length < 1 Then ButtonAnzahl -= 1
                ' When a feedback output is connected, 10 is added (so the example above becomes
                ' 12) and the feedback integer is zeroed first. Otherwise a stale nonzero value
                ' would be read as a click on the next call.
                If m_Out(1).Anzahl > 0 Then ButtonAnzahl += 10 : VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, 0, 0)

                CALROZO.Meldefenster(Titel, Message, Button1, Button2, Button3, ButtonAnzahl, m_Out(1).GR, m_Out(1).PV, iIcon)
                ' After the window is shown, the closed bit and any pending close request are
                ' cleared. The autoclose timer starts, and the window is marked open.
                If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                If m_IN(2).Anzahl > 0 Then VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0)
                AutocloseTime = Now
                lMeldfensterOpen = True
            End If

        Catch ex As Exception
            ' Any exception ends the call and is only recorded as text. No return value is
            ' assigned anywhere, so the function returns 0.
            p_ErrorString = ex.ToString
        End Try

    End Function

    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function


    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "A.Muster u. B.Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Sample Automation GmbH. www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2016.07.18"
        End Get
    End Property


    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC

        ' Sums the Asc code of every character, then returns the square root rounded by CInt. For
        ' example, "AB" gives 65 + 66 = 131, and the square root of about 11.45 yields "11". An
        ' empty string returns an empty string.
        If t.Length = 0 Then Return ""
        Dim crc As Integer
        For i As Integer = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next
        crc = CInt(Math.Sqrt(crc))
        Return crc.ToString

    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            ' Indexes 0 and 1 report BIT, and every other index reports INT.
            Select Case Index
                Case 0 : Return "BIT"
                Case 1 : Return "BIT"
                Case 2 : Return "INT"
                Case 3 : Return "INT"
                Case 4 : Return "INT"
                Case 5 : Return "INT"
                Case 6 : Return "INT"
                Case 7 : Return "INT"
                Case 8 : Return "INT"
                Case Else : Return "INT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            ' Indexes 0 to 15 return 1, and any other index returns 0.
            Select Case Index
                Case 0 : Return 1
                Case 1 : Return 1
                Case 2 : Return 1
                Case 3 : Return 1
                Case 4 : Return 1
                Case 5 : Return 1
                Case 6 : Return 1
                Case 7 : Return 1
                Case 8 : Return 1
                Case 9 : Return 1
                Case 10 : Return 1
                Case 11 : Return 1
                Case 12 : Return 1
                Case 13 : Return 1
                Case 14 : Return 1
                Case 15 : Return 1
                Case Else : Return 0
            End Select
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            ' Index -1 returns the category name rather than a parameter description. Unknown
            ' indexes return "Value".
            Select Case Index
                Case -1 : Return Categories(CategorieType.handling_input_ass)
                Case 0 : Return "Trigger"
                Case 1 : Return "Close"
                Case 2 : Return "Titel T.no."
                Case 3 : Return "Message T.no."
                Case 4 : Return "Button 1 T.no."
                Case 5 : Return "Button 2 T.no."
                Case 6 : Return "Button 3 T.no."
                Case 7 : Return "Icon"
                Case 8 : Return "Autoclose (s)"
                Case Else : Return "Value"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            ' Returns 9, the initial value of m_IN_Parameter_Length, which nothing in this class
            ' changes.
            Return m_IN_Parameter_Length
        End Get
    End Property


    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            ' Index 0 is reported as INT (Feedback) and index 1 as BIT (Closed). Any other index
            ' also reports BIT.
            Select Case Index
                Case 0 : Return "INT"
                Case 1 : Return "BIT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "Feedback"
                Case 1 : Return "Closed"
                Case Else : Return ""
            End Select
        End Get
    End Property


    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                ' Only index 0 returns 2, and all others return 0.
                Case 0 : Return 2
                Case Else : Return 0
            End Select
        End Get
    End Property


    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            ' Returns 2, matching the two output descriptions above.
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property


    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            ' Always -1, independent of FB_Condition.
            Return -1
        End Get
    End Property


    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property


    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' Language 0 gets the German text, and every other ID gets the English one.
            Select Case m_LanguageID
                Case 0
                    Return "Benachrichtigungs Fenster FT"
                Case 1
                    Return "Notification Box FT"
                Case Else
                    Return "Notification Box FT"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property


    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property


    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property


    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Private m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value

        End Set
    End Property

    Public Property VDF() As IVDF Implements IFB.VDF

        Get
            Return m_VDF
        End Get
        Set(ByVal value As IVDF)
            m_VDF = value
        End Set
    End Property

    Public Property CALROZO() As IVOK Implements IFB.CALROZO

        Get
            Return m_CALROZO
        End Get
        Set(ByVal value As IVOK)
            m_CALROZO = value
        End Set
    End Property

    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG

        Get
            Return m_DEBUG
        End Get
        Set(ByVal value As IDEBUG)
            m_DEBUG = value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB

        Get
            Return m_VISAMVB
        End Get
        Set(ByVal value As IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property
End Class
