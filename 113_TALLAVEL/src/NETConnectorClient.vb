Imports System.Text

''' <summary>
''' This class represents a SAP NetWeaver client to perform Remote Function Calls to a SAP System
''' Please ignore all exceptions in real live use cause and do proper error handling instadead :) 
''' </summary>
Public Class NETConnectorClient

    ''' <summary>
    ''' Assigned by Connect and used by every call below, so ConnectToSAP must run first; otherwise
    ''' these calls throw NullReferenceException.
    ''' </summary>
    Private RFCDestination As SAP.Middleware.Connector.RfcDestination
    ' use this object to store transaction IDs in an external application server
    Private Store As TIDStore ' maybe you will decide to store it to disc

    ''' <summary>
    ''' CreateFunctionSendIDOC selects on these members; callers pass them to SendIDOC as plain
    ''' integers.
    ''' </summary>
    Public Enum ImplementedIDOCS
        ZWMIDENT = 1
        WMTOCO = 2
        WMCATO = 3
        ZWMHUANL = 4
    End Enum

#Region "IDOC segments"

    ''' <summary>
    ''' Member values are field widths in characters. The builders use literal widths, not these
    ''' members, so changing a value here does not change the record.
    ''' </summary>
    Public Enum ZWMIDENT
        LGNUM = 3 ' Warehouse number/warehouse complex LOAD
        LENUM = 20 ' Handling unit identification LOAD
        LETYP = 3 ' Storage unit type PACK
        Packing_Station = 20 ' Storage bin PACK
        RBG = 1 ' Adjustment flag of goods receipt PACK
        MATNR = 18 ' Material Number at Header LOAD
    End Enum

    ''' <summary>
    ''' Mixes field widths with segment indices: E1LTCOH, E1LTCOI and ZE1LTCOI_MFR (0, 1, 2) are the
    ''' segment argument of buildSDATA_WMTOCO. Duplicate values are allowed in a VB enum.
    ''' </summary>
    Public Enum WMTOCO
        LGNUM = 3 '1 Warehouse number/warehouse complex
        TANUM = 10 '1 Transfer order number
        TAPOS = 4 '2 Item number of transfer order
        SQUIT = 1 '2 Confirmation
        NLPLA = 10 '3 Destination storage bin
        NPPOS = 2 '4 Item number of original in destination TO
        Error_ = 1 'Unused, set to " "
        LETYP = 3
        SPERRGRUND = 1
        E1LTCOH = 0
        E1LTCOI = 1
        ZE1LTCOI_MFR = 2
    End Enum

    ''' <summary>
    ''' E1LTCAH and E1LTCAI (0, 1) are the segment argument of buildSDATA_WMCATO. The other members
    ''' are field widths.
    ''' </summary>
    Public Enum WMCATO
        LGNUM = 3 '1 Warehouse number/warehouse complex
        TANUM = 10 '1 Transfer order number
        CANCL = 1 '1 Confirmation of total cancellation of TO
        TAPOS = 4 '3 Item number of transfer order
        SFEHL = 1 '4 Processing status
        SFTXT = 80 '4 Status text
        E1LTCAH = 0
        E1LTCAI = 1
    End Enum

    ''' <summary>
    ''' Widths add up to 3+20+20+18 = 61, the length of the record that buildSDATA_ZWMHUANL builds.
    ''' </summary>
    Public Enum ZWMHUANL
        LGNUM = 3
        LENUM = 20 'Handling unit identification LOAD
        PACKING_STATION = 20 'Packing station
        MATNR = 18 'Material Number at Header LOAD
    End Enum

#End Region

    ''' <summary>
    ''' Sets the parameters that are used to establish a connection to a SAP System 
    ''' </summary>
    ''' <param name="Name">Name of this connection at the SAP system</param>
    ''' <param name="SYSNR">SYSNR of the SAP system</param>
    ''' <param name="ASHOST">ASHOST of the SAP system</param>
    ''' <param name="ASSERV">ASSERV of the SAP system</param>
    ''' <param name="Client">Client to use at the SAP System</param>
    ''' <param name="User">User Name to use at the SAP System</param>
    ''' <param name="PW">User Password to use at the SAP System</param>
    ''' <param name="Language">Optional Language to use at the SAP System</param>
    ''' <returns>RfcConfigParameters object containing the connection data</returns>
    Private Function setConnectionParamsClient(Name As String, SYSNR As String, ASHOST As String, ASSERV As String, Client As String, User As String, PW As String, Optional Language As String = "DE") As SAP.Middleware.Connector.RfcConfigParameters

        ' Language falls back to "DE" because ConnectToSAP never passes one.
        Dim parameters As New SAP.Middleware.Connector.RfcConfigParameters() From {
                {SAP.Middleware.Connector.RfcConfigParameters.Name, Name},
                {SAP.Middleware.Connector.RfcConfigParameters.Client, Client},
                {SAP.Middleware.Connector.RfcConfigParameters.User, User},
                {SAP.Middleware.Connector.RfcConfigParameters.Password, PW},
                {SAP.Middleware.Connector.RfcConfigParameters.Language, Language},
                {SAP.Middleware.Connector.RfcConfigParameters.AppServerHost, ASHOST},
                {SAP.Middleware.Connector.RfcConfigParameters.AppServerService, ASSERV},
                {SAP.Middleware.Connector.RfcConfigParameters.SystemNumber, SYSNR}
            }
        Return parameters
    End Function

    ''' <summary>
    ''' Establishes a connection to the SAP System and tries to ping it.
    ''' </summary>
    ''' <param name="ConnectionParams">Connection parameters on how to connect to the SAP server</param>
    ''' <returns>True on success, False on error</returns>
    Private Function Connect(ConnectionParams As SAP.Middleware.Connector.RfcConfigParameters) As Boolean
        Try
            ' RFCDestination is assigned before the ping, so it stays set even when Connect
            ' returns False.
            RFCDestination = SAP.Middleware.Connector.RfcDestinationManager.GetDestination(ConnectionParams)
            ' try to ping to SAP system
            Try
                ' RFC_PING only proves the system answers with these logon data; any failure there
                ' becomes False and the exception is dropped.
                RFCDestination.Repository.CreateFunction("RFC_PING").Invoke(RFCDestination)
            Catch ex As Exception
                Return False
            End Try
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' A public function to connect to a SAP system
    ''' </summary>
    ''' <param name="Name">Name of this connection at the SAP system</param>
    ''' <param name="SYSNR">SYSNR of the SAP system</param>
    ''' <param name="ASHOST">ASHOST of the SAP system</param>
    ''' <param name="ASSERV">ASSERV of the SAP system</param>
    ''' <param name="Client">Client to use at the SAP System</param>
    ''' <param name="User">User Name to use at the SAP System</param>
    ''' <param name="PW">User Password to use at the SAP System</param>
    ''' <param name="TIDStoreImplementation">Select the TIDStore Implementation to use</param>
    ''' <returns>True on success, False on error</returns>
    Public Function ConnectToSAP(Name As String, SYSNR As String, ASHOST As String, ASSERV As String, Client As String, User As String, PW As String, TIDStoreImplementation As Integer)
        Dim params = setConnectionParamsClient(Name, SYSNR, ASHOST, ASSERV, Client, User, PW)
        ' The store gets empty path and database values here, unlike the server's store.
        Store = New TIDStore(TIDStoreImplementation, "", "", "", "", "") ' we could store the tid to any external storage, nice to have
        ' There is no As clause, so the Boolean from Connect comes back typed as Object.
        Return Connect(params)
    End Function

    ''' <summary>
    ''' Trigger an RFC Call -> Function STFC_CONNECTION -> will echo the passed text.
    ''' </summary>
    ''' <param name="Text">Text to be echoed</param>
    ''' <returns>Echo text on success or exception string on error</returns>
    Public Function STFC_CONNECTION(Text As String) As Object
        Try
            Dim RFC = RFCDestination.Repository.CreateFunction("STFC_CONNECTION")
            RFC.SetValue("REQUTEXT", Text)
            RFC.Invoke(RFCDestination)
            ' Success and failure both return a String, so a caller can only tell them apart by
            ' content.
            Return CStr(RFC.GetValue("ECHOTEXT"))
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    Public Function SendIDOC(IDOC_Type As Integer, values As List(Of String)) As Boolean
        ' An unknown IDOC_Type throws ArgumentException inside CreateFunctionSendIDOC. That
        ' exception propagates from here; it is not turned into False.
        Dim RFC = CreateFunctionSendIDOC(IDOC_Type, values)

        If RFC Is Nothing Then Return False

        ' A new transaction gets a fresh TID. The receiver uses the TID to process a resent
        ' transaction only once.
        Dim myRFCTransaction = New SAP.Middleware.Connector.RfcTransaction()
        Dim thisTID As String = myRFCTransaction.Tid.TID
        Try
            ' The TID is recorded before Commit, so it is stored even if the commit fails. If
            ' recording fails, nothing is sent.
            Store.CreateEntry(thisTID)
        Catch ex As Exception
            Return False
        End Try
        myRFCTransaction.AddFunction(RFC)

        Try
            myRFCTransaction.Commit(RFCDestination)
            Store.SetStatus(thisTID, TIDStatus.Comitted)
        Catch ex As Exception
            ' A failed commit is recorded as RolledBack under the same TID before returning False.
            Store.SetStatus(thisTID, TIDStatus.RolledBack)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Build the IDOC Data Record of a ZWMIDENT IDOC
    ''' </summary>
    ''' <param name="values">List of values to fill the IDOC with </param>
    ''' <returns>Data record string</returns>
    Function buildSDATA_ZWMIDENT(values As List(Of String)) As String
        ' Needs at least 7 values. LSet pads with spaces or truncates to the exact width. Layout:
        ' 3+20+3+20+1+1 = 48 chars, then 28 "D", then 18, for a total of 94.
        Dim sb As New StringBuilder
        Dim field As String = ""
        field = LSet(values(0), 3)
        sb.Append(field)
        field = LSet(values(1), 20)
        sb.Append(field)
        field = LSet(values(2), 3)
        sb.Append(field)
        field = LSet(values(3), 20)
        sb.Append(field)
        field = LSet(values(4), 1)
        sb.Append(field)
        field = LSet(values(5), 1)
        sb.Append(field)

        ' The loop runs for i = 3 to 30, which is 28 passes, filling positions 49 to 76 with "D".
        For i = 3 To 30
            field = LSet("D", 1)
            sb.Append(field)
        Next

        ' values(6) starts at offset 76 (0-based), right after the "D" block.
        field = LSet(values(6), 18)

        sb.Append(field)

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Build the IDOC Data Record of a ZWMHUANL IDOC
    ''' </summary>
    ''' <param name="values">List of values to fill the IDOC with </param>
    ''' <returns>Data record string</returns>
    Function buildSDATA_ZWMHUANL(values As List(Of String)) As String
        ' Needs 4 values. Layout: 3+20+20+18 = 61 chars.
        Dim sb As New StringBuilder
        Dim field As String = ""
        field = LSet(values(0), 3)
        sb.Append(field)
        field = LSet(values(1), 20)
        sb.Append(field)
        field = LSet(values(2), 20)
        sb.Append(field)
        field = LSet(values(3), 18)
        sb.Append(field)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Build the IDOC Data Record of a WMTOCO IDOC
    ''' </summary>
    ''' <param name="values">List of values to fill the IDOC with </param>
    ''' <returns>Data record string</returns>
    Private Function buildSDATA_WMTOCO(segment As Integer, values As List(Of String)) As String
        ' All three segments are built from the same list, so it needs 9 values (indices 0 to 8).
        ' Segment 0 is 13 chars, segment 1 is 165 and segment 2 is 20. Any other segment number
        ' returns "".
        Dim sb As New StringBuilder
        Dim field As String = ""

        '0 in Constants to define which segment will be build
        Select Case segment
            Case 0
                field = LSet(values(0), 3) '1 Warehouse number/warehouse complex
                sb.Append(field)
                field = LSet(values(1), 10) '1 Transfer order number
                sb.Append(field)
            Case 1
                field = LSet(values(2), 4) '2 Item number of transfer order
                sb.Append(field)
                field = LSet(values(3), 1)  '2 Confirmation
                sb.Append(field)
                field = LSet(" ", 148) 'Item Data Filler
                sb.Append(field)
                ' Offset 153 within the segment: 4 + 1 + 148 filler.
                field = LSet(values(7), 10) '3 Destination storage bin
                sb.Append(field)
                field = LSet(values(8), 2)
                sb.Append(field)
            Case 2
                field = LSet(" ", 2) 'ITEM COMMENT Filler
                sb.Append(field)
                field = LSet(values(4), 1) '4 Error Flag
                sb.Append(field)
                ' Only the first 3 characters of values(5) are kept.
                field = LSet(values(5), 3) '4 Error Text / Information on Item
                sb.Append(field)
                field = LSet(" ", 13) 'COMMENT Filler
                sb.Append(field)
                field = LSet(values(6), 1)
                sb.Append(field)
        End Select

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Build the IDOC Data Record of a WMCATO IDOC
    ''' </summary>
    ''' <param name="values">List of values to fill the IDOC with </param>
    ''' <returns>Data record string</returns>
    Private Function buildSDATA_WMCATO(segment As Integer, values As List(Of String)) As String
        ' Needs 6 values (indices 0 to 5). Segment 0 is 3+10+13+1 = 27 chars and segment 1 is
        ' 4+40+1+80 = 125. Any other segment number returns "".
        Dim sb As New StringBuilder
        Dim field As String = ""

        '0 in Constants to define which segment will be build
        Select Case segment
            Case 0
                field = LSet(values(0), 3) '1 Warehouse number/warehouse complex
                sb.Append(field)
                field = LSet(values(1), 10) '1 Transfer order number
                sb.Append(field)
                field = LSet(" ", 13) 'Header Data Filler
                sb.Append(field)
                field = LSet(values(2), 1) '1 Partial/Complete Cancellation of Transfer Order
                sb.Append(field)
            Case 1
                field = LSet(values(3), 4) '3 Item number of transfer order
                sb.Append(field)
                field = LSet(" ", 40) 'Item Data Filler
                sb.Append(field)
                field = LSet(values(4), 1) '4 Processing status
                sb.Append(field)
                field = LSet(values(5), 80) '4 Status text
                sb.Append(field)
        End Select

        Return sb.ToString
    End Function

    ''' <summary>
    ''' BUILDS the RFC Call to send a specified IDOC type
    ''' </summary>
    ''' <param name="IDOCTyp">Specifies which IDOC will be send</param>
    ''' <param name="values">Specifies the values that will fill the IDOC</param>
    Public Function CreateFunctionSendIDOC(IDOCTyp As Integer, values As List(Of String)) As SAP.Middleware.Connector.IRfcFunction
        ' Reads function metadata from the repository before the type is checked, so a lookup
        ' happens even when the type is then rejected.
        Dim sendFunction As SAP.Middleware.Connector.IRfcFunction = RFCDestination.Repository.CreateFunction("IDOC_INBOUND_ASYNCHRONOUS")

        ' Case numbers follow ImplementedIDOCS.
        Select Case IDOCTyp
            Case ImplementedIDOCS.ZWMIDENT
                Dim IdocDataTable As SAP.Middleware.Connector.IRfcTable = sendFunction.GetTable("IDOC_DATA_REC_40")
                ' Append adds a row and makes it current, so the following SetValue calls fill
                ' that row.
                IdocDataTable.Append()
                IdocDataTable.SetValue("SEGNUM", 1)
                IdocDataTable.SetValue("SEGNAM", "ZWMIDENT")
                IdocDataTable.SetValue("SDATA", buildSDATA_ZWMIDENT(values))

                Dim IdocControlTable As SAP.Middleware.Connector.IRfcTable = sendFunction.GetTable("IDOC_CONTROL_REC_40")
                IdocControlTable.Append()
                IdocControlTable.SetValue("DOCREL", 731)
                IdocControlTable.SetValue("IDOCTYP", "ZWMIDENT01")
                IdocControlTable.SetValue("MESTYP", "ZWMIDENT")
                IdocControlTable.SetValue("SNDPRT", "LS")
                IdocControlTable.SetValue("SNDPOR", "ZMFRWSF")
                IdocControlTable.SetValue("SNDPRN", "ZMFRWSF")
                IdocControlTable.SetValue("RCVPOR", "ZMFRWSF")
            Case ImplementedIDOCS.ZWMHUANL
                Dim IdocDataTable As SAP.Middleware.Connector.IRfcTable = sendFunction.GetTable("IDOC_DATA_REC_40")
                IdocDataTable.Append()
                IdocDataTable.SetValue("SEGNUM", 1)
                IdocDataTable.SetValue("SEGNAM", "ZWMHUAN")
                IdocDataTable.SetValue("SDATA", buildSDATA_ZWMHUANL(values))

                Dim IdocControlTable As SAP.Middleware.Connector.IRfcTable = sendFunction.GetTable("IDOC_CONTROL_REC_40")
                IdocControlTable.Append()
                IdocControlTable.SetValue("DOCREL", 731)
                IdocControlTable.SetValue("IDOCTYP", "ZWMHUANL")
                IdocControlTable.SetValue("MESTYP", "ZWMHUANL")
                IdocControlTable.SetValue("SNDPRT", "LS")
                IdocControlTable.SetValue("SNDPOR", "ZMFRWSF")
                IdocControlTable.SetValue("SNDPRN", "ZMFRWSF")
                IdocControlTable.SetValue("RCVPOR", "ZMFRWSF")
            Case ImplementedIDOCS.WMTOCO
                Dim IdocDataTable As SAP.Middleware.Connector.IRfcTable = sendFunction.GetTable("IDOC_DATA_REC_40")
                IdocDataTable.Append()
                IdocDataTable.SetValue("SEGNUM", 1)
                IdocDataTable.SetValue("SEGNAM", "E1LTCOH")
                ' PSGNUM is the parent's SEGNUM. The three WMTOCO segments form a chain 1 <- 2 <-
                ' 3, with HLEVEL going 2, 3, 4.
                IdocDataTable.SetValue("PSGNUM", 0)
                IdocDataTable.SetValue("HLEVEL", 2)
                IdocDataTable.SetValue("SDATA", buildSDATA_WMTOCO(0, values))

                IdocDataTable.Append()
                IdocDataTable.SetValue("SEGNUM", 2)
                IdocDataTable.SetValue("SEGNAM", "E1LTCOI")
                IdocDataTable.SetValue("PSGNUM", 1)
                IdocDataTable.SetValue("HLEVEL", 3)
                IdocDataTable.SetValue("SDATA", buildSDATA_WMTOCO(1, values))

                IdocDataTable.Append()
                IdocDataTable.SetValue("SEGNUM", 3)
                IdocDataTable.SetValue("SEGNAM", "ZE1LTCOI_MFR")
                IdocDataTable.SetValue("PSGNUM", 2)
                IdocDataTable.SetValue("HLEVEL", 4)
                IdocDataTable.SetValue("SDATA", buildSDATA_WMTOCO(2, values))

                Dim IdocControlTable As SAP.Middleware.Connector.IRfcTable = sendFunction.GetTable("IDOC_CONTROL_REC_40")
                IdocControlTable.Append()
                IdocControlTable.SetValue("DOCREL", 731)
                IdocControlTable.SetValue("IDOCTYP", "WMTCID03")
                IdocControlTable.SetValue("MESTYP", "WMTOCO")
                ' Only WMTOCO sets an extension type. It is also the only message here that
                ' carries the third segment, ZE1LTCOI_MFR.
                IdocControlTable.SetValue("CIMTYP", "ZWMTCID03_MFR")
                IdocControlTable.SetValue("SNDPRT", "LS")
                IdocControlTable.SetValue("SNDPOR", "ZMFRWSF")
                IdocControlTable.SetValue("SNDPRN", "ZMFRWSF")
                IdocControlTable.SetValue("RCVPOR", "ZMFRWSF")
            Case ImplementedIDOCS.WMCATO
                Dim IdocDataTable As SAP.Middleware.Connector.IRfcTable = sendFunction.GetTable("IDOC_DATA_REC_40")
                IdocDataTable.Append()
                IdocDataTable.SetValue("SEGNUM", 1)
                IdocDataTable.SetValue("SEGNAM", "E1LTCAH")
                ' Segment 2 is the child of segment 1, at HLEVEL 1 and 2.
                IdocDataTable.SetValue("PSGNUM", 0)
                IdocDataTable.SetValue("HLEVEL", 1)
                IdocDataTable.SetValue("SDATA", buildSDATA_WMCATO(0, values))

                IdocDataTable.Append()
                IdocDataTable.SetValue("SEGNUM", 2)
                IdocDataTable.SetValue("SEGNAM", "E1LTCAI")
                IdocDataTable.SetValue("PSGNUM", 1)
                IdocDataTable.SetValue("HLEVEL", 2)
                IdocDataTable.SetValue("SDATA", buildSDATA_WMCATO(1, values))

                Dim IdocControlTable As SAP.Middleware.Connector.IRfcTable = sendFunction.GetTable("IDOC_CONTROL_REC_40")
                IdocControlTable.Append()
                IdocControlTable.SetValue("DOCREL", 731)
                IdocControlTable.SetValue("IDOCTYP", "WMCAID01")
                IdocControlTable.SetValue("MESTYP", "WMCATO")
                IdocControlTable.SetValue("SNDPRT", "LS")
                IdocControlTable.SetValue("SNDPOR", "ZMFRWSF")
                IdocControlTable.SetValue("SNDPRN", "ZMFRWSF")
                IdocControlTable.SetValue("RCVPOR", "ZMFRWSF")
            Case Else
                ' This throws instead of returning Nothing, so the Nothing check in SendIDOC never
                ' sees an unknown type.
                Throw New ArgumentException("IDOC type not implemented", "IDOCTYP")
        End Select

        Return sendFunction
    End Function

End Class
