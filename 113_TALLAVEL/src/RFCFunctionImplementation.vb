' Holds the server-side handlers that RfcServer picks through RfcServerFunctionAttribute.
' IDOC_INBOUND_ASYNCHRONOUS calls are turned into IDOC values, one for each control row, each with
' its data segments. These are queued in the shared Lesepuffer under LesepufferLock for other code
' to read. Any other function name goes to GenericHandler.
Imports SAP.Middleware.Connector

Class RFCFunctionImplementation
    Public Shared records As String = ""

    ''' <summary>
    ''' Default is False, so only calls to this exact function name are routed here.
    ''' </summary>
    <RfcServerFunctionAttribute(Name:="IDOC_INBOUND_ASYNCHRONOUS", [Default]:=False)>
    Public Shared Sub IDOCInboundAsynch(serverContext As RfcServerContext, rfcFunction As IRfcFunction)
        ' Counts calls from 1 to 32000 and then wraps: 31999 becomes 32000, and 32000 goes back to
        ' 1.
        If ServerInboundCount < 32000 Then
            ServerInboundCount += 1
        Else
            ServerInboundCount = 1
        End If
        ' One value is reused for every control row of the call, so all IDOCs from one call share
        ' its timestamp and counter.
        Dim idoc_Value As Mod_DRANETRA.IDOC
        idoc_Value = Nothing
        idoc_Value.Timestamp = DateTime.Now
        'Hole Datensatz für die Kontrolle
        Dim myDataTableControl As SAP.Middleware.Connector.IRfcTable = rfcFunction.GetTable("IDOC_CONTROL_REC_40")

        ' Each control row is queued as its own IDOC with the data rows that carry its DOCNUM.
        For Each ctrlEntry As IRfcStructure In myDataTableControl
            Dim myIDOCTYP As String = ctrlEntry.GetString("IDOCTYP")
            Dim myMESTYP As String = ctrlEntry.GetString("MESTYP")
            Dim myDOCNUM As Long = ctrlEntry.GetString("DOCNUM")
            idoc_Value.Typ = Mod_DRANETRA.IDOC.IDOCTypen.ControlRecord
            idoc_Value.IDOCTYP = myIDOCTYP
            idoc_Value.MESTYP = myMESTYP
            idoc_Value.DOCNUM = myDOCNUM
            idoc_Value.counter = ServerInboundCount
        Dim myDataTableData As SAP.Middleware.Connector.IRfcTable = rfcFunction.GetTable("IDOC_DATA_REC_40")

        Dim myValueList As New List(Of Mod_DRANETRA.IDOCVALUES)
        For Each entry As IRfcStructure In myDataTableData
            ' With a single control row, every data row is taken whatever its DOCNUM; only when
            ' there are several control rows are rows kept that match this control row's DOCNUM.
            If myDataTableControl.Count > 1 AndAlso entry.GetString("DOCNUM") <> ctrlEntry.GetString("DOCNUM") Then Continue For
            Dim mySegValues As New List(Of String)
            Dim mySEGNUM As String = entry.GetString("SEGNUM")
            Dim mySEGNAM As String = entry.GetString("SEGNAM")
            Dim myPSGNUM As String = entry.GetString("PSGNUM")
            Dim myHLEVEL As String = entry.GetString("HLEVEL")
            Dim mySDATA As String = entry.GetString("SDATA")
            ' The positions are fixed: 0 SEGNUM, 1 SEGNAM, 2 PSGNUM, 3 HLEVEL, 4 SDATA.
            mySegValues.AddRange({mySEGNUM, mySEGNAM, myPSGNUM, myHLEVEL, mySDATA})
            Dim TMPIDOCValues As Mod_DRANETRA.IDOCVALUES
            TMPIDOCValues.Typ = Mod_DRANETRA.IDOCVALUES.IDOCValues.SEGMENT
            TMPIDOCValues.values = mySegValues
            myValueList.Add(TMPIDOCValues)
        Next
        idoc_Value.Values = myValueList

        ' The lock keeps this enqueue from overlapping other code that uses the same queue under
        ' LesepufferLock.
        SyncLock LesepufferLock
            Lesepuffer.Enqueue(idoc_Value)
        End SyncLock
        Next


    End Sub

    ''' <summary>
    ''' Default is True, so this receives every function that no named handler matches.
    ''' </summary>
    <RfcServerFunctionAttribute([Default]:=True)>
    Public Shared Sub GenericHandler(serverContext As RfcServerContext, rfcFunction As IRfcFunction)
        For i As Integer = 0 To rfcFunction.Metadata.ParameterCount - 1
            If (CDbl(CStr(rfcFunction.Metadata(i).Direction) + CStr(1)) <> 0.0#) Then
                Dim myRfcDataType As RfcDataType = CType(rfcFunction.Metadata(i), RfcElementMetadata).DataType
                If myRfcDataType <> RfcDataType.STRUCTURE Then
                End If
            End If
        Next

    End Sub

End Class
