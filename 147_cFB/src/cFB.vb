' Implements a logic function block for the host's IFB interface that watches one input bit
' through the VDF data interface and reports its edges. The host passes parameter slots with
' FB_Init, sets VDF, and then calls the parameterless FB_Execute repeatedly. Each call compares
' the input with the levels remembered in m_Flank_high and m_Flank_low, signals a rising edge on
' output slot 1 and a falling edge on slot 2, and counts rising edges into the DINT in slot 3. An
' optional reset input in slot 2 clears the count and the edge state. The other members answer the
' host's metadata queries about names, parameter types, descriptions and platform flags.
Imports System
Imports System.Threading
Imports FB_Interfaces.Lannetec
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

''' <summary>
''' Each instance keeps its own edge levels and counter between FB_Execute calls, so every
''' configured block needs a separate instance.
''' </summary>
Public Class cFB
        Implements FB_Interfaces.Lannetec.IFB


#Region "section - Declarations..."
        Private m_VDF As FB_Interfaces.Lannetec.IVDF
        Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
        Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
        Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
        Private m_Timeout As Integer = 1000 'ms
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
        ''' Slot arrays of 256 entries filled by FB_Init. FB_Execute uses input slots 1 and 2 and
        ''' output slots 1 to 3, and it skips the reset slot and each output slot whose Anzahl is
        ''' zero or less.
        ''' </summary>
        Private m_IN(255) As IFB.PV_Struct
        Private m_Out(255) As IFB.PV_Struct
        Private m_Name As String = "CALLARO FB Flank"
        ''' <summary>
        ''' Reported to the host through IN_Parameter_Length; metadata indexes 0 and 1 describe
        ''' flank and reset.
        ''' </summary>
        Private m_IN_Parameter_Length As Integer = 2
        Private m_Out_Parameter_Length As Integer = 3
        ''' <summary>
        ''' Rising-edge count written to output slot 3; FB_Execute keeps it between 0 and
        ''' 2147483645.
        ''' </summary>
        Private m_Counter As Integer
        ''' <summary>
        ''' Last level seen by the rising-edge check. It is 0 until the input is read high, and a
        ''' reset sets it to 1 so that an input still high after the reset is not counted.
        ''' </summary>
        Private m_Flank_high As Integer
        ''' <summary>
        ''' Last level seen by the falling-edge check; starting at 0 means a falling edge is
        ''' reported only after the input has first been read high.
        ''' </summary>
        Private m_Flank_low As Integer
        Private strMessageboxtext As String = ""
        Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
            Set(ByVal value As String)
                p_ErrorString = value
            End Set
            Get
                Return p_ErrorString
            End Get
        End Property
        Private p_ErrorString As String = ""

        ''' <summary>
        ''' Values 15 to 29 are not assigned, and FB_LAST sits one above the highest value.
        ''' </summary>
        Private Enum Conditions
            FB_No_condition = 0 'Analog PCL Command "Conditions" -> "Immediately"
            FB_Zyklisch = 1 'In jedem InterruptZyklus durchlaufen  
            FB_VDF_BEDINGUNG = 2 '0, 1 über _IN2 fliegt der FB in der VDFBedingung (Conditionen) Liste oben an
            FB_Sekuendlich = 3
            FB_Sekuendlich_10 = 4
            FB_Minütlich = 5
            FB_Minütlich_5 = 6
            FB_Minütlich_10 = 7
            FB_Minütlich_15 = 8
            FB_Stündlich = 9
            FB_Tageswechsel = 10
            FB_TagesAbschluss = 11 '115-> um 23:59:00
            FB_Wochenwechsel = 12 '116 -> um 23:59:00 Sonntag
            FB_Monatswechsel = 13 '117 -> um 23:59:00 letzter Tag des Monats
            FB_Jahreswechsel = 14 '118 -> um 23:59:00 '31.12 des Jahres
            FB_Bildwechsel = 30
            FB_Startabgeschlossen = 31
            FB_Beenden = 32
            FB_FehlerCALROZO = 33
            FB_Feldeingabe = 34
            FB_LayerÄnderung = 35
            FB_LAST = 36 'Hier immer den letzten Eintrag bei Änderungen nachführen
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
            controlling = 8
            handling_input_ass = 9
        End Enum
        ''' <summary>
        ''' Built from the enum names in enum order, so indexing with a CategorieType value yields
        ''' that value's name; Categories(CategorieType.logic) is "logic".
        ''' </summary>
        Private Categories() As String = New String() {CategorieType.none.ToString, CategorieType.logic.ToString, CategorieType.data_management.ToString, CategorieType.math_functions.ToString, CategorieType.converter.ToString, CategorieType.impulse_signal_gen.ToString, CategorieType.management_ratios.ToString, CategorieType.timer.ToString, CategorieType.controlling.ToString, CategorieType.handling_input_ass.ToString}
        Private m_MainForm As Object
#End Region

        ''' <summary>
        ''' The getter always returns 0 (Nothing for Integer) and the setter discards its value, so
        ''' the pause test in FB_Execute never skips the body.
        ''' </summary>
        Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
            Get
                Return Nothing
            End Get
            Set(ByVal value As Integer)

            End Set
        End Property

        Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Copies the host's slot descriptors into m_IN and m_Out at the same indexes. An array
        ''' longer than 256 entries raises IndexOutOfRangeException, and slots beyond the passed
        ''' length keep their previous contents.
        ''' </summary>
        Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
            For i = 0 To IN_P.Length - 1
                m_IN(i) = IN_P(i)
            Next
            For i = 0 To Out_P.Length - 1
                m_Out(i) = Out_P(i)
            Next
        End Sub
        Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

        End Sub

        Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

        End Function
        ''' <summary>
        ''' Must run after FB_Init and after VDF is set, because every path reads through VDF; each
        ''' call handles the reset first and then the edge checks within the same call.
        ''' </summary>
        Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
            If Not FB_Paused = -1 Then

                ' The reset input is optional: when Anzahl is zero or less, its slot is not read
                ' at all.
                If Not m_IN(2).Anzahl <= 0 Then
                    Dim Reset As Integer = VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, m_IN(2).Anzahl) ' Reset

                    ' A reset zeroes the counter and sets m_Flank_high to 1 and m_Flank_low to 0.
                    ' An input that is still high right after the reset therefore gives no rising
                    ' edge until it has gone low and then high again.
                    If Reset = 1 Then
                        m_Counter = 0
                        m_Flank_high = 1
                        m_Flank_low = 0
                        ' The reset input is written back with the same 1,0,0 pattern that the
                        ' reset applies to the output bits.
                        VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0) 'Reset

                        ' Each output is written only when its slot is connected; the bit outputs
                        ' use the 1,0,0 pattern and the counter uses a DINT write.
                        If Not m_Out(1).Anzahl <= 0 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        End If
                        If Not m_Out(2).Anzahl <= 0 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                        End If
                        If Not m_Out(3).Anzahl <= 0 Then
                            ' The counter output gets the zeroed value at once, whereas the edge
                            ' section below writes it only on a rising edge.
                            VDF.WriteDint(m_Out(3).GR, m_Out(3).PV, m_Counter)
                        End If
                    End If
                End If
                ' The edge input is read on every call without an Anzahl check. Example from a
                ' fresh instance with inputs 0,1,1,0,1: the first 0 changes nothing, the 1 is a
                ' rising edge (count 1), the second 1 does nothing, the 0 is a falling edge, and
                ' the last 1 is a rising edge (count 2).
                Dim Flank = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, m_IN(1).Anzahl)

                ' Rising edge: the input is 1 while the last level seen by the high check was 0.
                If Flank = 1 And Flank <> m_Flank_high Then

                    m_Flank_high = Flank
                    If Not m_Out(1).Anzahl <= 0 Then
                        ' Signals the rising edge on output slot 1 with the 1,1,0 pattern, the
                        ' counterpart of the 1,0,0 written on reset.
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    End If

                    If Not m_Out(3).Anzahl <= 0 Then
                        ' The count advances only when the counter output is connected. At
                        ' 2147483645 the increment gives 2147483646, which exceeds the limit and
                        ' becomes 0, so the addition never reaches Int32 overflow.
                        m_Counter += 1
                        If m_Counter > 2147483645 Then m_Counter = 0
                        ' Reads the stored DINT back and writes only when it differs from
                        ' m_Counter, so an unchanged value causes no write.
                        Dim Counter = VDF.ReadDint(m_Out(3).GR, m_Out(3).PV)
                        If Not Counter = m_Counter Then
                            VDF.WriteDint(m_Out(3).GR, m_Out(3).PV, m_Counter)
                        End If
                    End If


                End If
                ' Re-arms the rising-edge check once the input is low, whether or not any output
                ' was written.
                If Flank = 0 And Flank <> m_Flank_high Then
                    m_Flank_high = 0
                End If

                ' Falling edge: the input is 0 while the last level seen by the low check was 1.
                ' m_Flank_low becomes 1 only in the branch below, so a falling edge needs an
                ' earlier high reading.
                If Flank = 0 And Flank <> m_Flank_low Then
                    m_Flank_low = Flank
                    If Not m_Out(2).Anzahl <= 0 Then
                        ' Signals the falling edge on output slot 2 with the same 1,1,0 pattern
                        ' used for the rising edge.
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                    End If

                End If
                ' Re-arms the falling-edge check while the input is high.
                If Flank = 1 And Flank <> m_Flank_low Then
                    m_Flank_low = 1
                End If

            End If
        End Function
        Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        End Function

        Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
            Get
                Return "M.Muster"
            End Get
        End Property
        Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
            Get
                Return ("(c) 2017 Sample Controls GmbH, www.samplecontrols.example")
            End Get
        End Property

        Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
            Get
                Return ("1.0.0." & "6")
            End Get
        End Property

        Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
            Get
                Return ("2019.01.17")
            End Get
        End Property

        Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
            Get
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' Sums the Asc codes of all characters, takes the square root and stores it in an Integer,
        ''' which rounds to the nearest whole number with halves going to even. For "AB" the sum
        ''' 65+66=131 gives about 11.45 and the result "11"; an empty string returns an empty
        ''' string.
        ''' </summary>
        Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC

            If t.Length = 0 Then
                Return ""
            End If

            Dim i As Integer
            Dim b As Integer
            For i = 0 To t.Length - 1
                b += Asc(t.Substring(i, 1))
            Next
            b = Math.Sqrt(b)
            Return b.ToString
        End Function

        Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime

            Get
                Return m_FB_RunningTime
            End Get

        End Property
        ''' <summary>
        ''' Every index, including out-of-range ones, reports BIT.
        ''' </summary>
        Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
            Get
                Select Case Index
                    Case 0
                        Return "BIT"
                    Case 1
                        Return "BIT"
                    Case Else
                        Return "BIT"
                End Select
            End Get

        End Property
        ''' <summary>
        ''' Index 0 reports 2 and every other index reports 0.
        ''' </summary>
        Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
            Get
                Select Case Index
                    Case 0
                        Return 2
                    Case Else
                        Return 0
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Index -1 returns the category name, here "logic", instead of a parameter description;
        ''' indexes other than -1, 0 and 1 return an empty string.
        ''' </summary>
        Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
            Get
                Select Case Index

                    Case -1
                        Return Categories(CategorieType.logic)
                    Case 0
                        Return "flank"
                    Case 1
                        Return "Reset"
                    Case Else
                        Return ("")
                End Select
            End Get

        End Property

        Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length

            Get
                Return m_IN_Parameter_Length
            End Get
        End Property

        ''' <summary>
        ''' Index 2, the counter, is the only DINT; out-of-range indexes fall back to BIT.
        ''' </summary>
        Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
            Get
                Select Case Index
                    Case 0
                        Return "BIT"
                    Case 1
                        Return "BIT"
                    Case 2
                        Return "DINT"
                    Case Else
                        Return "BIT"
                End Select
            End Get

        End Property
        Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
            Get
                Select Case Index
                    Case 0
                        Return "flank high"
                    Case 1
                        Return "flank low"
                    Case 2
                        Return "flank counter"
                    Case Else
                        Return ("")
                End Select
            End Get
        End Property
        ''' <summary>
        ''' The two edge bits report 1, while the counter and any other index report 0.
        ''' </summary>
        Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
            Get
                Select Case Index
                    Case 0
                        Return 1
                    Case 1
                        Return 1
                    Case 2
                        Return 0
                    Case Else
                        Return 0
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
            Set(ByVal Value As Integer)
                m_LanguageID = Value
            End Set
        End Property
        ''' <summary>
        ''' Language ID 0 selects German; any other value, not only 1, gives the English text.
        ''' </summary>
        Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
            Get
                Select Case m_LanguageID
                    Case 0 'German
                        Return ("Flanke überwachen")
                    Case 1 'English
                        Return ("flank check")
                    Case Else 'English
                        Return ("flank check")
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
                Return False
            End Get
        End Property
        Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
            Get
                Return False 'True givesGui thrue; close=false;
            End Get
        End Property

        ''' <summary>
        ''' The Form argument is ignored; get and set both use the single m_MainForm field.
        ''' </summary>
        Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
            Get
                Return m_MainForm
            End Get
            Set(ByVal Value As Object)
                m_MainForm = Value
            End Set
        End Property
        ''' <summary>
        ''' Assigning to the property name inside the getter sets its return value. FB_Execute calls
        ''' through this property, so it must be set before the first execution.
        ''' </summary>
        Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
            Get
                VDF = m_VDF
            End Get
            Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
                m_VDF = Value
            End Set
        End Property
        Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
            Get
                CALROZO = m_CALROZO
            End Get
            Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
                m_CALROZO = Value
            End Set
        End Property

        Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
            Get
                DEBUG = m_DEBUG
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
