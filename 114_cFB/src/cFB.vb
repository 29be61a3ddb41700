' Drives a text request/reply exchange over host data points: it loads a table of commands from a
' semicolon-separated file, sends commands on request or on a timed cycle, and checks each reply
' against the command's expected positive and negative answers. FB_Init copies the host's
' parameter descriptors and fills the table through readCSV. Each FB_Execute call reads the inputs
' through VDF, evaluates a new reply, handles timeouts and retries, picks the next command and
' writes the flags, texts and error number back. CommandList, lastSendCommand, ReceiveBufferLast
' and the latched answer flags and texts carry state from one call to the next. VDF must be set
' before FB_Execute can do anything, because every channel access goes through it.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
Imports System.IO


Public Class cFB
    Implements IFB

    ''' <summary>
    ''' Every read and write in FB_Execute goes through this interface, which the host supplies
    ''' through the VDF property.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    ''' <summary>
    ''' Only reported and stored through FB_Timeout; the reply timeout that FB_Execute applies comes
    ''' from its timeout input instead.
    ''' </summary>
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean

    'Verfügare Kategorien
    'Kategorien mit weniger als 5 Eingabeparametern sollten mit
    'der spez. Kategorie [none = 0] belegt werden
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
    Private Categories() As String = {"none",
                                       "logic",
                                       "data_management",
                                       "math_functions",
                                       "converter",
                                       "impulse_signal_gen",
                                       "management_ratios",
                                       "timer",
                                       "controlling",
                                       "handling_input_ass"}


    'Standard Interface Deklarationen
    Private m_LanguageID As Integer
    Private m_Condition As Integer

    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer

    ''' <summary>
    ''' FB_Init copies the descriptors into these fixed 256-slot arrays, so a host list longer than
    ''' 256 entries would throw there. FB_Execute addresses slot k+1 for description index k: for
    ''' example, "Reload CSV" (index 1) is m_IN(2) and "error number" (index 6) is m_Out(7).
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB ASCII COMM"
    ''' <summary>
    ''' These counts match the input descriptions 0 to 10 and the output descriptions 0 to 8
    ''' reported further down.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 11
    Private m_Out_Parameter_Length As Integer = 9

    ''' <summary>
    ''' FB_Init sets this to 1 when the period is the decimal separator and to 0 otherwise;
    ''' DezFormat reads it.
    ''' </summary>
    Private DezTrenZ As Int16 = 0

    Private outOfRange As Boolean
    ''' <summary>
    ''' Only readCSV sets this, and only to True. Once any row uses the hex marker, every response
    ''' and variable output is written as hex until the instance is recreated.
    ''' </summary>
    Private commandsInHex As Boolean = False
    ''' <summary>
    ''' 400 and 404 come from readCSV, 405 means an unmatched reply, 406 a negative reply and 407 a
    ''' timeout. Each evaluating pass and each reload reset it to 0.
    ''' </summary>
    Private ErrorNumber As Integer
    ''' <summary>
    ''' Holds one entry per CSV row. Lookups scan it in order, so with duplicate numbers the first
    ''' row wins.
    ''' </summary>
    Private CommandList As New List(Of Commands)
    ''' <summary>
    ''' Keeps the default Date until the first cycle send, which is why the first cycle command goes
    ''' out at once.
    ''' </summary>
    Private LastCommandCycleTime As DateTime
    ''' <summary>
    ''' Describes the command that is waiting for a reply. CommandNo -1 means nothing is
    ''' outstanding, and TimeStamp drives both the 200 ms gate and the reply timeout.
    ''' </summary>
    Private lastSendCommand As lastCommand
    ''' <summary>
    ''' These flags are latched. Each pass reads them back from their outputs first, so clearing an
    ''' output from outside resets them. A reply sets them and a send clears them.
    ''' </summary>
    Private newAnswer As Boolean = False
    Private positiveAnswer As Boolean = False
    ''' <summary>
    ''' The raw reply is stored under the single-shot or the cycle names according to
    ''' lastSendCommand.CommandBit; the receiveVar fields hold the text cut out at the "%%"
    ''' placeholder.
    ''' </summary>
    Private receiveStringBit As String = ""
    Private receiveStringZyk As String = ""
    Private receiveVarBit As String = ""
    Private receiveVarZyk As String = ""

    ''' <summary>
    ''' Remembers the last receive-channel text seen. An identical text on a later pass is ignored,
    ''' so one reply is never evaluated twice.
    ''' </summary>
    Private ReceiveBufferLast As String = ""
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    ''' <summary>
    ''' positiveNumber and negativeNumber are numbers of other command rows whose text is the
    ''' expected positive or negative answer.
    ''' </summary>
    Private Structure lastCommand
        Dim CommandNo As Integer
        Dim CommandBit As Boolean
        Dim TimeStamp As DateTime
        Dim errorCount As Integer
        Dim positiveNumber As Integer
        Dim negativeNumber As Integer
        Dim lengthPositive As Integer
        Dim lengthNegative As Integer
        ''' <summary>
        ''' Resets errorCount and stamps the current time, so every new send starts with a fresh
        ''' timeout and a fresh retry budget.
        ''' </summary>
        Public Sub setLastCommand(number As Integer, bit As Boolean, positiveNO As Integer, negativeNo As Integer, positiveLength As Integer, negativeLength As Integer)
            CommandNo = number
            CommandBit = bit
            TimeStamp = DateTime.Now
            errorCount = 0
            positiveNumber = positiveNO
            negativeNumber = negativeNo
            lengthPositive = positiveLength
            lengthNegative = negativeLength
        End Sub
        Public Sub increaseErrorCount()
            errorCount += 1
        End Sub
    End Structure

    ''' <summary>
    ''' Mirrors one CSV row: command number, text to send, the numbers of the expected positive and
    ''' negative answer rows, and the follow-up rows for each outcome. A value of 0 means none,
    ''' because getCommandAscii returns "" for numbers of 0 or less.
    ''' </summary>
    Private Structure Commands
        Dim CommandNo As Integer
        Dim Command As String
        Dim CommandNoPositive As Integer
        Dim CommandNoNegative As Integer
        Dim followUpCommandNoPositive As Integer
        Dim followUpCommandNoNegative As Integer
        Public Sub setCommand(Number As Integer, ASCII As String, Positive As Integer, Negative As Integer, followUpPositive As Integer, followUpNegative As Integer)
            CommandNo = Number
            Command = ASCII
            CommandNoPositive = Positive
            CommandNoNegative = Negative
            followUpCommandNoPositive = followUpPositive
            followUpCommandNoNegative = followUpNegative
        End Sub
    End Structure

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
        FB_Uhrzeit = 15
        Schichtwechsel_6_Uhr = 14
        Schichtwechsel_8_Uhr = 15
        Schichtwechsel_12_Uhr = 16
        Schichtwechsel_14_Uhr = 17
        Schichtwechsel_16_Uhr = 18
        Schichtwechsel_20_Uhr = 19
        Schichtwechsel_22_Uhr = 20
        Schichtwechsel_4_Uhr = 21
        FB_Bildwechsel = 30
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum '0 = Kein Interval Ausführung erfolgt ausschließlich über Trigger


#Region "Funktionen mit zwingend notwendigem Code"


    ''' <summary>
    ''' The descriptors are copied one by one into the class arrays, then the separator is detected
    ''' and the command table is loaded.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, Bedingung As Integer) Implements IFB.FB_Init
        Dim K As Integer
        For K = 0 To IN_P.Length - 1
            m_IN(K) = IN_P(K)
        Next
        For K = 0 To Out_P.Length - 1
            m_Out(K) = Out_P(K)
        Next

        ' The string is converted to Double with the current culture, so it equals 3.14 only when
        ' the period is the decimal separator. Under a comma culture the comparison fails and
        ' DezTrenZ stays 0.
        Dim decimalseparator As Double = 3.14
        If "3.14" = decimalseparator Then
            DezTrenZ = 1
        Else
            DezTrenZ = 0
        End If

        ' readCSV appends to CommandList. Apart from this call it runs again only after the reload
        ' input has cleared the list.
        readCSV()

    End Sub
    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub
    Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    Public Overloads Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    ''' <summary>
    ''' Performs one pass: handles a reload, reports file errors, then (at most every 200 ms after a
    ''' send) evaluates a reply, applies the timeout and retry rules, chooses the next command and
    ''' writes all outputs. Any exception ends the pass early.
    ''' </summary>
    Public Overloads Function FB_Execute() As Integer Implements IFB.FB_Execute


        Dim index As Integer = 0

        Dim i As Integer
        Dim i2 As Integer
        Dim reloadBit As Boolean

        Dim Temp As Object
        Dim iBitArray As Integer

        Dim Time1 As Date = DateTime.Now
        Dim Dtime_vor As Integer = Time1.Second * 1000 + DateTime.Now.Millisecond

        Try

            If FB_Paused = -1 Then Exit Function

            ' When the reload bit is set, the table is rebuilt and the bit is written back to 0,
            ' so one set bit triggers a single reload. The default TimeStamp opens the 200 ms gate
            ' on the very next pass.
            i = 2 'reload DB
            If m_IN(i).Anzahl = 1 Then
                reloadBit = VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1)
                If reloadBit = True Then
                    index = -1
                    ' m_IN(3) is the receive length. Writing 0 marks the current reply as
                    ' consumed, so later passes read a length of 0 until new data arrives.
                    VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0) 'StringReceiveCounter auf 0 setzen
                    CommandList.Clear()
                    lastSendCommand.CommandNo = -1
                    lastSendCommand.TimeStamp = New Date
                    lastSendCommand.errorCount = 0
                    ErrorNumber = 0
                    readCSV()


                    'reload Bit rücksetzen
                    VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                End If
            End If

            ' Reading the flags back lets an external reset of the output bits take effect before
            ' this pass decides anything.
            i2 = 1 'newAnswerReset
            If m_Out(i2).Anzahl > 0 Then
                newAnswer = VDF.ReadBitB(m_Out(i2).GR, m_Out(i2).PV, m_Out(i2).Offset, 1)
            End If
            i2 = 2 'positiveAnswerReset
            If m_Out(i2).Anzahl > 0 Then
                positiveAnswer = VDF.ReadBitB(m_Out(i2).GR, m_Out(i2).PV, m_Out(i2).Offset, 1)
            End If

            ' 400 and 404 come from readCSV. While either is set, the code is written to the error
            ' output and nothing is sent or evaluated. The reload above clears it before readCSV.
            If ErrorNumber = 400 Or ErrorNumber = 404 Then ' CSV reading
                index = 1

                If m_Out(7).Anzahl = 16 Then
                    VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, ErrorNumber, 0)
                End If
                index = 2
                Exit Function
            End If

            ' A default TimeStamp equals Nothing, so an idle or freshly reloaded block evaluates
            ' at once. After a send at time t, calls at t+100 ms skip the whole block and a call
            ' at t+250 ms evaluates.
            If lastSendCommand.TimeStamp = Nothing Or (DateTime.Now - lastSendCommand.TimeStamp).TotalMilliseconds > 200 Then
                ' Only the internal code is cleared here; the error output keeps its old value
                ' until a send writes 0 or a new error is written.
                ErrorNumber = 0 ' delete uppertimeout Error
                index = 3
                Dim sendCommand As String = ""

                i = 3
                Dim lengthNew As Integer = 0
                ' Anzahl is compared with 1 for bit inputs, 16 for integers and more than 16 for
                ' strings, so each read happens only when the parameter has the expected width.
                If m_IN(i).Anzahl = 16 Then
                    lengthNew = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If

                i = 4
                Dim receiveStringNew As String = ""
                If lengthNew > 0 Then
                    If m_IN(i).Anzahl > 0 Then
                        receiveStringNew = VDF.ReadASCIIRAW(m_IN(i).GR, m_IN(i).PV, lengthNew)
                    End If
                    ' A buffer made only of zero bytes counts as no reply, so a zero-filled
                    ' channel with a nonzero length is ignored.
                    Dim byteArray() As Byte = System.Text.Encoding.Default.GetBytes(receiveStringNew)
                    Dim setBackNull As Boolean = True
                    For Each item In byteArray
                        If item <> 0 Then
                            setBackNull = False
                            Exit For
                        End If
                    Next
                    If setBackNull Then
                        lengthNew = 0
                        receiveStringNew = ""
                    End If
                    ' An identical text is dropped as already evaluated. This also catches the
                    ' snapshot taken right after a send.
                    If ReceiveBufferLast = receiveStringNew Then
                        lengthNew = 0
                        receiveStringNew = ""
                    Else
                        ReceiveBufferLast = receiveStringNew
                    End If

                End If


                index = 4
                i = 5
                Dim uppertimeout As Integer = 1
                ' A constant takes priority over a data point, and without either the timeout is 1
                ' second. CInt throws on non-numeric text, which ends the pass through the outer
                ' Catch.
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    uppertimeout = CInt(m_IN(i).Konstante)
                ElseIf m_IN(i).Anzahl = 16 Then
                    uppertimeout = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If
                index = 5
                i = 6
                ' This is the number of counted failures still followed by a resend; it defaults
                ' to 1.
                Dim errortolerance As Integer = 1
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    errortolerance = CInt(m_IN(i).Konstante)
                ElseIf m_IN(i).Anzahl = 16 Then
                    errortolerance = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If
                index = 6
                ' A constant is treated as word 0 of the request bit array, so a constant of 4
                ' selects command 2 (log2 of 4). The data point form reads the whole array in one
                ' call.
                Dim commandNo() As Integer
                ReDim commandNo(0)
                i = 7
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    commandNo(0) = CInt(m_IN(i).Konstante)
                ElseIf m_IN(i).Anzahl >= 16 Then
                    index = 7
                    ReDim commandNo((m_IN(i).Anzahl / 16))
                    commandNo = VDF.ReadArray(m_IN(i).GR, m_IN(i).PV, 0, -1)
                    index = 8
                End If


                i = 8
                ' A numeric constant above 0 turns this on; a non-numeric constant leaves it
                ' False.
                Dim singleExecute As Boolean = False
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    If IsNumeric(m_IN(i).Konstante) Then
                        If CDbl(m_IN(i).Konstante) > 0 Then
                            singleExecute = True
                        Else
                            singleExecute = False
                        End If
                    End If
                ElseIf m_IN(i).Anzahl = 1 Then
                    index = 7
                    singleExecute = VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1)
                    index = 8
                End If

                index = 9
                i = 9 'run cycle
                Dim cycleExecute As Boolean = False
                If m_IN(i).Anzahl = 1 Then
                    cycleExecute = VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1)
                End If


                index = 10
                i = 10 'cycle com no
                ' -1 and 0 both leave cycling off, because the send step requires a number above
                ' 0.
                Dim cycleCommandNo As Integer = -1
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    cycleCommandNo = CInt(m_IN(i).Konstante)
                ElseIf m_IN(i).Anzahl = 16 Then
                    cycleCommandNo = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If

                index = 11
                i = 11 'cycle number
                ' The interval is in whole seconds between cycle sends and defaults to 1.
                Dim cycletime As Integer = 1
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    cycletime = CInt(m_IN(i).Konstante)
                ElseIf m_IN(i).Anzahl = 16 Then
                    cycletime = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If


                index = 12
                ' Any new data sets the new-response flag, but it is only stored and matched while
                ' a command is outstanding (CommandNo above 0).
                If lengthNew > 0 Then
                    index = 13
                    newAnswer = True
                    If lastSendCommand.CommandNo > 0 Then
                        ' CommandBit routes the reply to the single-shot outputs or to the cycle
                        ' outputs.
                        If lastSendCommand.CommandBit Then
                            receiveStringBit = receiveStringNew
                        Else
                            receiveStringZyk = receiveStringNew
                        End If
                        index = 14
                        ' The expected answers are the texts of other rows. A number of 0 or an
                        ' unknown number gives "", which skips that check.
                        Dim positiveAsciiCommand As String = getCommandAscii(lastSendCommand.positiveNumber)
                        Dim negativeAsciiCommand As String = getCommandAscii(lastSendCommand.negativeNumber)

                        ' "%%" marks the variable part of an expected answer; the text around it
                        ' must be present in the reply.
                        Dim findExpressionPos As Integer = positiveAsciiCommand.IndexOf("%%")
                        Dim findExpressionNeg As Integer = negativeAsciiCommand.IndexOf("%%")
                        index = 15
                        If receiveStringNew.Length > 0 Then
                            Dim positiveStringLeft As String = ""
                            Dim positiveStringRight As String = ""
                            Dim contains_positive As Boolean = False

                            Dim positiveTokenleft As Boolean = False
                            Dim positiveTokenRight As Boolean = False

                            Dim positiveTokenleftPosition As Integer
                            Dim positiveTokenRightPosition As Integer


                            Dim contains_negative As Boolean = False

                            Dim negativetokenleft As Boolean = False
                            Dim negativetokenRight As Boolean = False

                            Dim negativeTokenleftPosition As Integer
                            Dim negativeTokenRightPosition As Integer
                            If positiveAsciiCommand.Length > 0 Then
                                If findExpressionPos >= 0 Then
                                    ' Example: an expected answer of "OK%%" followed by CR, with
                                    ' the reply "OK42" followed by CR. The left text "OK" is found
                                    ' at 0 and the right text CR at 4, so the cut is Substring(2,
                                    ' 4-0-2) and gives "42".
                                    positiveStringLeft = positiveAsciiCommand.Substring(0, findExpressionPos)
                                    positiveStringRight = positiveAsciiCommand.Substring(findExpressionPos + 2, positiveAsciiCommand.Length - findExpressionPos - 2)

                                    positiveTokenleft = False
                                    positiveTokenRight = False
                                    positiveTokenleftPosition = receiveStringNew.IndexOf(positiveStringLeft)
                                    positiveTokenRightPosition = If(positiveStringRight.Length > 0, receiveStringNew.IndexOf(positiveStringRight), receiveStringNew.Length)


                                    ' An empty left half counts as found; its IndexOf result is 0,
                                    ' so the cut starts at the beginning of the reply.
                                    If positiveStringLeft.Length > 0 Then
                                        If positiveTokenleftPosition >= 0 Then
                                            positiveTokenleft = True
                                        Else
                                            positiveTokenleft = False
                                        End If
                                    Else
                                        positiveTokenleft = True
                                    End If

                                    If positiveStringRight.Length > 0 Then
                                        If positiveTokenRightPosition >= 0 Then
                                            positiveTokenRight = True
                                        Else
                                            positiveTokenRight = False
                                        End If
                                    Else
                                        positiveTokenRight = True
                                    End If
                                    If positiveTokenleft And positiveTokenRight Then
                                        contains_positive = True
                                        If lastSendCommand.CommandBit Then
                                            ' Both halves are searched with IndexOf from the start
                                            ' of the reply, so the right text must first occur
                                            ' after the left text. Otherwise the Substring length
                                            ' is negative, the call throws and the outer Catch
                                            ' ends the pass. An empty right half takes the end of
                                            ' the reply as its position.
                                            receiveVarBit = receiveStringNew.Substring(positiveTokenleftPosition + positiveStringLeft.Length, positiveTokenRightPosition - positiveTokenleftPosition - positiveStringLeft.Length)
                                        Else
                                            receiveVarZyk = receiveStringNew.Substring(positiveTokenleftPosition + positiveStringLeft.Length, positiveTokenRightPosition - positiveTokenleftPosition - positiveStringLeft.Length)
                                        End If
                                    End If
                                ElseIf receiveStringNew.IndexOf(positiveAsciiCommand) >= 0 Then
                                    contains_positive = True
                                End If
                                ' On a positive match, the row's positive follow-up becomes the
                                ' next command at once, otherwise the block goes idle.
                                If contains_positive Then
                                    positiveAnswer = True


                                    ' getCommandIndexFromList returns -1 for an unknown number,
                                    ' and indexing CommandList with -1 throws, which ends the pass
                                    ' through the outer Catch.
                                    Dim followCommandpos As Integer = CommandList(getCommandIndexFromList(lastSendCommand.CommandNo)).followUpCommandNoPositive
                                    If followCommandpos > 0 Then
                                        Dim followCommand As String = getCommandAscii(followCommandpos)
                                        sendCommand = followCommand
                                        ' Follow-ups are always recorded with CommandBit True, so
                                        ' their replies go to the single-shot outputs even when
                                        ' the chain began with a cycle command.
                                        lastSendCommand.setLastCommand(followCommandpos, True, CommandList(getCommandIndexFromList(followCommandpos)).CommandNoPositive, CommandList(getCommandIndexFromList(followCommandpos)).CommandNoNegative, getCommandAscii(CommandList(getCommandIndexFromList(followCommandpos)).CommandNoPositive).Length, getCommandAscii(CommandList(getCommandIndexFromList(followCommandpos)).CommandNoNegative).Length)

                                    Else
                                        lastSendCommand.CommandNo = -1
                                    End If

                                    VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0) 'StringReceiveCounter auf 0 setzen

                                End If
                            End If

                            ' The negative check runs after the positive one on the same reply.
                            ' When both patterns match, positiveAnswer ends False and the error is
                            ' 406. The variables named positive are reused here for the negative
                            ' halves.
                            If negativeAsciiCommand.Length > 0 Then
                                If findExpressionNeg >= 0 Then
                                    positiveStringLeft = negativeAsciiCommand.Substring(0, findExpressionNeg)
                                    positiveStringRight = negativeAsciiCommand.Substring(findExpressionNeg + 2, negativeAsciiCommand.Length - findExpressionNeg - 2)

                                    negativetokenleft = False
                                    negativetokenRight = False
                                    negativeTokenleftPosition = receiveStringNew.IndexOf(positiveStringLeft)
                                    negativeTokenRightPosition = If(positiveStringRight.Length > 0, receiveStringNew.IndexOf(positiveStringRight), receiveStringNew.Length)


                                    ' These presence tests repeat the IndexOf calls above, so they
                                    ' agree with the stored positions.
                                    If positiveStringLeft.Length > 0 Then
                                        If receiveStringNew.IndexOf(positiveStringLeft) >= 0 Then
                                            negativetokenleft = True
                                        Else
                                            negativetokenleft = False
                                        End If
                                    Else
                                        negativetokenleft = True
                                    End If

                                    If positiveStringRight.Length > 0 Then
                                        If receiveStringNew.IndexOf(positiveStringRight) >= 0 Then
                                            negativetokenRight = True
                                        Else
                                            negativetokenRight = False
                                        End If
                                    Else
                                        negativetokenRight = True
                                    End If
                                    If negativetokenleft And negativetokenRight Then
                                        contains_negative = True
                                        If lastSendCommand.CommandBit Then
                                            receiveVarBit = receiveStringNew.Substring(negativeTokenleftPosition + positiveStringLeft.Length, negativeTokenRightPosition - negativeTokenleftPosition - positiveStringLeft.Length)
                                        Else
                                            receiveVarZyk = receiveStringNew.Substring(negativeTokenleftPosition + positiveStringLeft.Length, negativeTokenRightPosition - negativeTokenleftPosition - positiveStringLeft.Length)

                                        End If
                                    End If
                                ElseIf receiveStringNew.IndexOf(negativeAsciiCommand) >= 0 Then
                                    contains_negative = True
                                End If

                                ' 406 also enters the retry step below. With a follow-up,
                                ' lastSendCommand already names it with errorCount 0, so that step
                                ' resends the follow-up text. Without one, CommandNo is -1 and
                                ' getCommandAscii(-1) yields "", so nothing is resent.
                                If contains_negative Then
                                    positiveAnswer = False
                                    ErrorNumber = 406 'negative Answe

                                    Dim followCommandneg As Integer = CommandList(getCommandIndexFromList(lastSendCommand.CommandNo)).followUpCommandNoNegative
                                    If followCommandneg > 0 Then
                                        Dim followCommand As String = getCommandAscii(followCommandneg)
                                        sendCommand = followCommand
                                        lastSendCommand.setLastCommand(followCommandneg, True, CommandList(getCommandIndexFromList(followCommandneg)).CommandNoPositive, CommandList(getCommandIndexFromList(followCommandneg)).CommandNoNegative, getCommandAscii(CommandList(getCommandIndexFromList(followCommandneg)).CommandNoPositive).Length, getCommandAscii(CommandList(getCommandIndexFromList(followCommandneg)).CommandNoNegative).Length)
                                    Else
                                        lastSendCommand.CommandNo = -1
                                    End If

                                    VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0) 'StringReceiveCounter auf 0 setzen
                                End If

                            End If



                            ' This branch is also reached when both expected texts are empty, so
                            ' such a command gets 405 for every reply it receives.
                            If contains_positive = False And contains_negative = False Then
                                ErrorNumber = 405 'can't find Command-Buffer
                                lastSendCommand.increaseErrorCount()
                                VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0) 'StringReceiveCounter auf 0 setzen
                            End If

                        End If


                    End If

                    ' The receive counter is cleared after every nonempty reply, whether or not it
                    ' matched.
                    VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0)
                End If

                ' Example: with a timeout of 1 and a send at t, the first evaluating pass at
                ' t+1.05 s raises 407 and counts one failure.
                If lastSendCommand.CommandNo <> -1 Then
                    If (DateTime.Now - lastSendCommand.TimeStamp).TotalSeconds >= uppertimeout Then
                        ErrorNumber = 407
                        lastSendCommand.increaseErrorCount()
                        VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0) 'StringReceiveCounter auf 0 setzen
                    End If
                End If
                index = 19
                ' Example with a tolerance of 1: the first counted failure makes errorCount 1,
                ' which is within the tolerance, so the command is resent. The second makes it 2,
                ' so the command is dropped and the block goes idle.
                If ErrorNumber <> 0 Then
                    If lastSendCommand.errorCount <= errortolerance Then
                        sendCommand = getCommandAscii(lastSendCommand.CommandNo)
                        lastSendCommand.TimeStamp = DateTime.Now
                        VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0)
                        index = 20
                        positiveAnswer = False
                    Else
                        lastSendCommand.CommandNo = -1
                        VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0)
                        index = 21
                        positiveAnswer = False

                    End If

                End If
                index = 22
                Temp = Now
                ' A new single command is taken when idle, or at once when immediate execution is
                ' on and a request bit is set, which replaces a command still waiting. ErrorNumber
                ' must be 0, so a pass that has just scheduled a retry does not replace it.
                If lastSendCommand.CommandNo = -1 Or (singleExecute = True And getCommandNrBitArray(commandNo) > 0) Then
                    iBitArray = getCommandNrBitArray(commandNo)
                    If iBitArray > 0 AndAlso ErrorNumber = 0 Then
                        sendCommand = getCommandAscii(iBitArray)
                        lastSendCommand.setLastCommand(iBitArray, True, CommandList(getCommandIndexFromList(iBitArray)).CommandNoPositive, CommandList(getCommandIndexFromList(iBitArray)).CommandNoNegative, getCommandAscii(CommandList(getCommandIndexFromList(iBitArray)).CommandNoPositive).Length, getCommandAscii(CommandList(getCommandIndexFromList(iBitArray)).CommandNoNegative).Length)
                        ' The whole request array is zeroed and written back, so the request is
                        ' consumed and any other bits set in the same array are cleared with it.
                        For i = 0 To commandNo.Length - 1
                            commandNo(i) = 0
                        Next

                        VDF.WriteArray(m_IN(7).GR, m_IN(7).PV, commandNo, 0)
                    End If

                    index = 23
                    ' A cycle command is sent only when nothing else was chosen in this pass. With
                    ' a cycle time of 5 and a send at t, the next one goes out at the first idle,
                    ' gated pass from t+5 s on.
                    If sendCommand.Length = 0 And cycleExecute Then
                        index = 231
                        If cycleCommandNo <> -1 AndAlso cycleCommandNo > 0 And cycletime > 0 Then
                            If LastCommandCycleTime = Nothing Then
                                index = 232
                                sendCommand = getCommandAscii(cycleCommandNo)
                                index = 233
                                LastCommandCycleTime = DateTime.Now
                                index = 234
                                ' CommandBit False routes the replies to the cycle response and
                                ' variable outputs.
                                lastSendCommand.setLastCommand(cycleCommandNo, False, CommandList(getCommandIndexFromList(cycleCommandNo)).CommandNoPositive, CommandList(getCommandIndexFromList(cycleCommandNo)).CommandNoNegative, getCommandAscii(CommandList(getCommandIndexFromList(cycleCommandNo)).CommandNoPositive).Length, getCommandAscii(CommandList(getCommandIndexFromList(cycleCommandNo)).CommandNoNegative).Length)

                                index = 235
                            ElseIf (DateTime.Now - LastCommandCycleTime).TotalSeconds >= cycletime Then
                                index = 236
                                sendCommand = getCommandAscii(cycleCommandNo)
                                index = 237
                                LastCommandCycleTime = DateTime.Now
                                index = 238
                                lastSendCommand.setLastCommand(cycleCommandNo, False, CommandList(getCommandIndexFromList(cycleCommandNo)).CommandNoPositive, CommandList(getCommandIndexFromList(cycleCommandNo)).CommandNoNegative, getCommandAscii(CommandList(getCommandIndexFromList(cycleCommandNo)).CommandNoPositive).Length, getCommandAscii(CommandList(getCommandIndexFromList(cycleCommandNo)).CommandNoNegative).Length)
                                index = 239
                            End If
                        End If
                    End If
                End If


                index = 24
                i = 8 'send length
                ' The send length is written on every evaluating pass and is 0 when nothing is
                ' sent.
                If m_Out(i).Anzahl = 16 Then
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, sendCommand.Length, 0)
                End If

                i = 9
                ' Before sending, the error output and the receive counter are cleared, and the
                ' current channel text is stored in ReceiveBufferLast so that leftover data is not
                ' mistaken for the new reply.
                If sendCommand.Length > 0 Then


                    VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, 0, 0) 'Error write 0
                    VDF.WriteInt(m_IN(3).GR, m_IN(3).PV, 0, 0) 'StringReceiveCounter auf 0 setzen
                    ReceiveBufferLast = VDF.ReadASCII(m_IN(4).GR, m_IN(4).PV, lengthNew)

                    If m_Out(i).Anzahl > 16 Then
                        ' Clearing the flags and the raw reply texts means the outputs describe
                        ' only the command just sent.
                        VDF.WriteASCII(m_Out(i).GR, m_Out(i).PV, sendCommand, 1)
                        newAnswer = False
                        receiveStringBit = ""
                        receiveStringZyk = ""
                        positiveAnswer = False
                    End If

                End If
                index = 25
                i = 1 'newAnswer
                ' Both flags are written on every evaluating pass, so the outputs always mirror
                ' the latched values.
                If m_Out(i).Anzahl > 0 Then
                    If newAnswer Then
                        VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 0, 0)
                    End If

                End If
                index = 26
                i = 2 'positiveAnswer
                If m_Out(i).Anzahl > 0 Then
                    If positiveAnswer Then
                        VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 0, 0)
                    End If

                End If
                index = 27
                i = 3
                Dim newstring As String

                'CMD Notiz
                If receiveStringBit.Length > 0 Then
                    If m_Out(i).Anzahl > 16 Then
                        newstring = ""
                        If commandsInHex Then
                            newstring = getHexValues(receiveStringBit)
                        Else
                            newstring = receiveStringBit
                        End If

                        If newstring.Length < (m_Out(i).Anzahl / 8) Then
                            For Counter = 1 To (m_Out(i).Anzahl / 8) - newstring.Length
                                newstring = newstring + " "
                            Next
                        End If

                        VDF.WriteASCII(m_Out(i).GR, m_Out(i).PV, newstring, 0)

                    End If

                End If

                index = 28
                i = 4
                'variablen Zyklisch
                If receiveStringZyk.Length > 0 Then
                    If m_Out(i).Anzahl > 16 Then
                        newstring = ""
                        If commandsInHex Then
                            newstring = getHexValues(receiveStringZyk)
                        Else
                            newstring = receiveStringZyk
                        End If

                        If newstring.Length < (m_Out(i).Anzahl / 8) Then
                            For Counter = 1 To (m_Out(i).Anzahl / 8) - newstring.Length
                                newstring = newstring + " "
                            Next
                        End If

                        VDF.WriteASCII(m_Out(i).GR, m_Out(i).PV, newstring, 0)
                    End If
                End If

                index = 29
                i = 5
                'Variable Cmd
                If m_Out(i).Anzahl >= 16 Then
                    newstring = ""
                    If commandsInHex Then
                        newstring = getHexValues(receiveVarBit)
                    Else
                        newstring = receiveVarBit
                    End If

                    If newstring.Length < (m_Out(i).Anzahl / 8) Then
                        For Counter = 1 To (m_Out(i).Anzahl / 8) - newstring.Length
                            newstring = newstring + " "
                        Next
                    End If

                    VDF.WriteASCII(m_Out(i).GR, m_Out(i).PV, newstring, 0)
                End If

                'cycle variable
                i = 6
                If m_Out(i).Anzahl >= 16 Then
                    newstring = ""
                    If commandsInHex Then
                        newstring = getHexValues(receiveVarZyk)
                    Else
                        newstring = receiveVarZyk
                    End If

                    If newstring.Length < (m_Out(i).Anzahl / 8) Then
                        For Counter = 1 To (m_Out(i).Anzahl / 8) - newstring.Length
                            newstring = newstring + " "
                        Next
                    End If

                    VDF.WriteASCII(m_Out(i).GR, m_Out(i).PV, newstring, 0)
                End If

                i = 7 'error number
                ' A nonzero code is written here, and the output returns to 0 only when a command
                ' is sent.
                If ErrorNumber <> 0 Then
                    If m_Out(i).Anzahl = 16 Then
                        VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, ErrorNumber, 0)
                    End If

                End If
                index = 30
            End If

            'Ausgabefehler
        Catch ex As Exception
            ' Changes made earlier in the pass stay in place, and outputs after the failing step
            ' are not written in this pass. The text can be read through FB_ErrorText.
            p_ErrorString = ex.ToString()

        End Try

    End Function

    ''' <summary>
    ''' Returns the position of the first row with that number, or -1 when there is none.
    ''' </summary>
    Private Function getCommandIndexFromList(commandNo As Integer)
        For i = 0 To CommandList.Count - 1
            If CommandList(i).CommandNo = commandNo Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Uses the system default encoding and Hex without zero padding, so "A" followed by CR becomes
    ''' "41 D ".
    ''' </summary>
    Private Function getHexValues(answer As String) As String
        Dim retstring As String = ""
        Try
            Dim byteString As Byte() = System.Text.Encoding.Default.GetBytes(answer)

            For i = 0 To byteString.Length - 1
                retstring += Hex(byteString(i)) & " "
            Next
        Catch ex As Exception

        End Try
        Return retstring
    End Function

    ''' <summary>
    ''' Turns a request bit array of 16-bit words into a command number: the first nonzero word
    ''' gives log2 of its value plus 16 times its index. For example, the value 8 in word 1 gives 3
    ''' + 16 = 19.
    ''' </summary>
    Private Function getCommandNrBitArray(CommandNr() As Integer) As Integer
        Dim returncommand As Integer = -1
        Try
            For index = 0 To CommandNr.Length - 1
                Dim actcommnadnr As Integer = CommandNr(index)
                If actcommnadnr > 0 Then
                    ' The Double is converted to Integer with rounding. The lowest bit of word 0
                    ' maps to 0, which callers never send.
                    Return (Math.Log(actcommnadnr) / Math.Log(2)) + (16 * index)
                End If
            Next
            ' Returns -1 when every word is zero.
            Return returncommand
        Catch ex As Exception

        End Try

        Return returncommand

    End Function

    ''' <summary>
    ''' Returns the text of the first row with that number, and "" for numbers of 0 or less or
    ''' numbers not in the table.
    ''' </summary>
    Private Function getCommandAscii(CommandNr As Integer) As String
        Dim returnString As String = ""
        Try

            If CommandNr > 0 Then
                For i = 0 To CommandList.Count - 1
                    If CommandNr = CommandList(i).CommandNo Then
                        Return CommandList(i).Command
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return returnString
    End Function

    ''' <summary>
    ''' Appends the rows of the CSV file named by the path constant to CommandList. A missing file
    ''' sets 404 and any other failure outside a row sets 400.
    ''' </summary>
    Private Sub readCSV()
        Try
            ' Going idle first means no reply is matched against a table that is being replaced.
            lastSendCommand.CommandNo = -1
            Dim path As String = "-"

            ' The path comes only from the m_IN(1) constant. An empty constant loads nothing and
            ' sets no error.
            If Not m_IN(1).Konstante Is Nothing AndAlso m_IN(1).Konstante.Length > 0 Then
                path = m_IN(1).Konstante
                If IO.File.Exists(path) Then

                    Dim line As String = ""


                    Dim sr As StreamReader = New StreamReader(path)
                    ' The first line is read and discarded as a header.
                    line = sr.ReadLine()


                    While Not sr.EndOfStream
                        Try
                            line = sr.ReadLine()
                            ' Empty lines are skipped.
                            If line.Length > 0 Then


                                ' Field 0 is the number, field 2 the command text, fields 3 and 4
                                ' the positive and negative answer rows, and fields 5 and 6 the
                                ' follow-ups; field 1 is not read.
                                Dim parts() As String = line.Split(";")
                                Dim tempcommand As New Commands
                                ' "[&H]" marks a command given as space-separated hex bytes.
                                If parts(2).IndexOf("[&H]") > -1 Then
                                    commandsInHex = True
                                    parts(2) = parts(2).Replace("[&H]", "").Trim


                                    Dim hexparts() As String = parts(2).Split(" ")
                                    'cleaning command
                                    parts(2) = ""
                                    For Each hexpart As String In hexparts
                                        ' Two-character tokens become one character and "%%" stays
                                        ' a placeholder. One-character tokens get a leading zero,
                                        ' and other lengths, such as the empty tokens from doubled
                                        ' spaces, are dropped. For example, "41 %% 0D" becomes
                                        ' "A", the placeholder, then CR.
                                        If hexpart.Length = 2 Then
                                            If hexpart = "%%" Then
                                                parts(2) += "%%"
                                            Else
                                                parts(2) += Chr(CInt("&H" & hexpart))
                                            End If

                                        ElseIf hexpart.Length = 1 Then
                                            parts(2) += Chr(CInt("&H0" & hexpart))
                                        End If
                                    Next


                                End If

                                ' [Cr] and [Lf] are expanded after hex decoding. The numeric
                                ' fields are converted to Integer, so a non-numeric value or a
                                ' line with fewer than seven fields throws, and the inner Catch
                                ' skips only that line.
                                tempcommand.setCommand(parts(0), parts(2).Replace("[Cr]", vbCr).Replace("[Lf]", vbLf), parts(3), parts(4), parts(5), parts(6))
                                CommandList.Add(tempcommand)
                            End If

                        Catch ex As Exception

                        End Try
                    End While
                    sr.Close()
                Else
                    ' Execute keeps reporting 404 and sends nothing until a reload succeeds.
                    ErrorNumber = 404
                End If
            End If
        Catch ex As Exception
            ' Execute keeps reporting 400 and sends nothing until a reload succeeds.
            ErrorNumber = 400
        End Try

    End Sub


    ''' <summary>
    ''' Replaces every period or comma with the separator chosen by DezTrenZ. With DezTrenZ 0, "1.5"
    ''' becomes "1,5", and "1.000,5" becomes "1,000,5" because both marks are replaced.
    ''' </summary>
    Function DezFormat(ByVal strEingang As String) As String 'Gibt Strings mit richtigem Dezimalseparator aus
        If InStr(1, strEingang, ".") > 0 Or InStr(1, strEingang, ",") > 0 Then
            If DezTrenZ = 1 Then
                DezFormat = strEingang.Replace(",", ".")
            Else
                DezFormat = strEingang.Replace(".", ",")
            End If
        Else
            DezFormat = strEingang
        End If
    End Function


#End Region

#Region "Funktionen mit opzionalem Code"

    ''' <summary>
    ''' Holds the exception text of the last failed pass; the host can also overwrite it.
    ''' </summary>
    Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "Jane Doe"
        End Get
    End Property

    ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2019 Example Automation GmbH, www.vendor.example"
        End Get
    End Property

    ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.7"
        End Get
    End Property

    ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2019.12.02"
        End Get
    End Property

    ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds up the character codes, takes the square root and rounds it to an Integer. For example,
    ''' "AB" gives 65 + 66 = 131, whose root 11.45 becomes 11. An empty string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim i As Integer
        Dim crc As Integer
        For i = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next
        crc = System.Math.Sqrt(crc)
        Return crc.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property


    ''' <summary>
    ''' The types follow the same index order as IN_Parameter_Description; index 6, the single
    ''' command request, is the only array.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "CONST"
                Case 1
                    Return "BIT"
                Case 2
                    Return "INT"
                Case 3
                    Return "STRING"
                Case 4
                    Return "INT"
                Case 5
                    Return "INT"
                Case 6
                    Return "ARRAY [Bit]"
                Case 7
                    Return "BIT"
                Case 8
                    Return "BIT"
                Case 9
                    Return "INT"
                Case 10
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Indexes 0, 2 and 3 (CSV path, receive length, receive channel) report 2; indexes 6 and 9
    ''' (single command no, cycle command no) report 1.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 2, 3 : Return 2
                Case 6, 9 : Return 1
                Case Else : Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name taken from Categories through the enum value.
    ''' </summary>
    ReadOnly Property IN_Parameter_Description(Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1 : Return Categories(CategorieType.converter)
                Case 0 : Return "CSV-Path"
                Case 1 : Return "Reload CSV"
                Case 2 : Return "receive length"
                Case 3 : Return "receive channel"
                Case 4 : Return "timeout [s]"
                Case 5 : Return "fault tolerance"
                Case 6 : Return "single command no"
                Case 7 : Return "run single immidiately"
                Case 8 : Return "run cycle"
                Case 9 : Return "cycle command no"
                Case 10 : Return "cycle time [s]"
                Case Else : Return ""
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' The types follow the same index order as Out_Parameter_Description.
    ''' </summary>
    ReadOnly Property Out_Parameter_Type(Index As Integer) As [String] Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "BIT"
                Case 1 : Return "BIT"
                Case 2 : Return "STRING"
                Case 3 : Return "STRING"
                Case 4 : Return "STRING"
                Case 5 : Return "STRING"
                Case 6 : Return "INT"
                Case 7 : Return "INT"
                Case 8 : Return "STRING"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property
    ReadOnly Property Out_Parameter_Description(Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "new response"
                Case 1 : Return "positive response"
                Case 2 : Return "response [single]"
                Case 3 : Return "response [cycle]"
                Case 4 : Return "variable [single]"
                Case 5 : Return "variable [cycle]"
                Case 6 : Return "error number"
                Case 7 : Return "send length"
                Case 8 : Return "transmit channel"
                Case Else : Return ""
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Indexes 7 and 8 (send length, transmit channel) report 2; all other outputs report 0.
    ''' </summary>
    ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional

        Get
            Select Case Index
                Case 7, 8 : Return 2
                Case Else : Return 0
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' The value is stored for the host; FB_Execute does not read it.
    ''' </summary>
    Property FB_Condition As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ReadOnly Property FB_ConditionMust As Integer Implements IFB.FB_ConditionMust
        Get
            Return 1
        End Get
    End Property

    Property FB_LanguageID As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every language ID returns the same text.
    ''' </summary>
    ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0 : Return "ASCII Command"
                Case 1 : Return "ASCII Command"
                Case Else : Return "ASCII Command"

            End Select
        End Get
    End Property

    Property FB_Name As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Property FB_NR As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Property FB_Timeout As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ReadOnly Property FB_Available_in_CE As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32 As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Private m_MainForm As Object
    Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute reaches every data point through this reference, so it must be set before the
    ''' first call.
    ''' </summary>
    Property VDF As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Property CALROZO As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Property [DEBUG] As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

#End Region

End Class
