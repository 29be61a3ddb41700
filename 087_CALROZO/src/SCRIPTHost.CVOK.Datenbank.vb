' Gives scripts access to the project's named database connections through the DB_ members of both
' IVOK interfaces, plus a query for the last completed gesture. Every DB_ method first resolves
' the connection name with GetDBConnection, which searches Projekt.DB_Connections, and most of
' them refuse to work while the connection reports DBBusy. Results are integer codes: 0 for
' success and distinct negative values for each failure. Cell reads and writes go through the
' connection's DataTable, and a successful write sets HasChanges. The exports save the current
' select string, optionally replace it, start DB_Load, poll DB_IsActive for up to about 30
' seconds, copy the DataTable into a two-dimensional string array and then put the old select
' string back; the CSV and XLSX writers consume that array.
Imports System.Reflection.Assembly
Imports System.Runtime.InteropServices
Imports System
Imports System.Activator
Imports System.AppDomain
Imports System.ApplicationException
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports FirebirdSql.Data.FirebirdClient

Partial Public Class SCRIPTHost
    Partial Public Class CVOK
        Implements FB_Interfaces.Lannetec.IVOK
        Implements ScriptingInterfaces.Lannetec.IVOK

        ''' <summary>
        ''' Writes one cell addressed by row and column position. The codes are -1 for an unknown
        ''' connection, -2 while busy, -3 without a DataTable, -4 for a bad column, -5 for a bad
        ''' row, -6 if the assignment throws and -7 for any other exception.
        ''' </summary>
        Public Function DB_SetValue(ByVal dbConnection As String, ByVal recordIndex As Integer, ByVal fieldIndex As Integer, ByVal value As Object) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetValue, FB_Interfaces.Lannetec.IVOK.DB_SetValue
            Dim myDBConn As DBConnection = Nothing
            Dim myDataTable As DataTable = Nothing
            Dim ret As Integer = 0
            Try
                myDBConn = GetDBConnection(dbConnection)
                ' In a single-line If, both colon-joined statements belong to the Then branch, so
                ' Return only runs when the condition is true; the same pattern is used throughout
                ' this class.
                If myDBConn Is Nothing Then ret = -1 : Return ret
                If myDBConn.DBBusy Then ret = -2 : Return ret
                myDataTable = myDBConn.DataTable
                If myDataTable Is Nothing Then ret = -3 : Return ret
                Dim anzFields As Integer = myDataTable.Columns.Count
                Dim anzRows As Integer = myDataTable.Rows.Count
                ' Both indexes are zero-based and checked against the live table. With 3 columns
                ' and 10 rows, fieldIndex 3 returns -4 and recordIndex 10 returns -5, while 2 and
                ' 9 are the last valid values.
                If fieldIndex < 0 OrElse fieldIndex >= anzFields Then ret = -4 : Return ret
                If recordIndex < 0 OrElse recordIndex >= anzRows Then ret = -5 : Return ret
                Try
                    ' An assignment the column cannot accept, such as an incompatible type, throws
                    ' here and is reported as -6 rather than -7. HasChanges is only set after the
                    ' assignment succeeds.
                    myDataTable.Rows(recordIndex).Item(fieldIndex) = value
                    myDBConn.HasChanges = True
                Catch
                    ret = -6 : Return ret
                End Try
            Catch
                ' Catches anything thrown outside the inner assignment block, such as a failure
                ' while resolving the connection or reading the table.
                ret = -7
            Finally
                ' Finally also runs after each early Return above, so the locals are cleared on
                ' every path.
                myDBConn = Nothing
                myDataTable = Nothing
            End Try
            Return ret
        End Function


        ''' <summary>
        ''' Same as the positional overload, but the column is chosen by name and the codes are
        ''' ordered differently: here -4 means a bad row index and -5 means an unknown column name.
        ''' </summary>
        Public Function DB_SetValue(ByVal dbConnection As String, ByVal recordIndex As Integer, ByVal fieldName As String, ByVal value As Object) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetValue, FB_Interfaces.Lannetec.IVOK.DB_SetValue
            Dim myDBConn As DBConnection = Nothing
            Dim myDataTable As DataTable = Nothing
            Dim myDataColumn As DataColumn = Nothing
            Dim ret As Integer = 0
            Try
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn Is Nothing Then ret = -1 : Return ret
                If myDBConn.DBBusy Then ret = -2 : Return ret
                myDataTable = myDBConn.DataTable
                If myDataTable Is Nothing Then ret = -3 : Return ret
                Dim anzRows As Integer = myDataTable.Rows.Count
                If recordIndex < 0 OrElse recordIndex >= anzRows Then ret = -4 : Return ret
                ' The DataColumnCollection string indexer returns Nothing for a name it does not
                ' know, which is what the next check relies on.
                myDataColumn = myDataTable.Columns(fieldName)
                If myDataColumn Is Nothing Then ret = -5 : Return ret
                Try
                    myDataTable.Rows(recordIndex).Item(myDataColumn) = value
                    myDBConn.HasChanges = True
                Catch
                    ret = -6
                End Try
            Catch
                ret = -7
            Finally
                myDBConn = Nothing
                myDataTable = Nothing
                myDataColumn = Nothing
            End Try
            Return ret
        End Function


        ''' <summary>
        ''' Returns -1 or -2 for an unknown or busy connection, otherwise whatever GetRecordCount
        ''' reports for the connection.
        ''' </summary>
        Public Function DB_GetRecordCount(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetRecordCount, FB_Interfaces.Lannetec.IVOK.DB_GetRecordCount
            Dim ret As Integer = 0
            Dim myDBConn As DBConnection
            myDBConn = GetDBConnection(dbConnection)
            If myDBConn Is Nothing Then ret = -1 : Return ret
            If myDBConn.DBBusy Then ret = -2 : Return ret
            ret = myDBConn.GetRecordCount()
            myDBConn = Nothing
            Return ret
        End Function

        ''' <summary>
        ''' Follows the same -1/-2 pattern as DB_GetRecordCount, then passes through the
        ''' connection's own field count.
        ''' </summary>
        Public Function DB_GetFieldCount(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetFieldCount, FB_Interfaces.Lannetec.IVOK.DB_GetFieldCount
            Dim ret As Integer = 0
            Dim mydbconn As DBConnection
            mydbconn = GetDBConnection(dbConnection)
            If mydbconn Is Nothing Then ret = -1 : Return ret
            If mydbconn.DBBusy Then ret = -2 : Return ret
            ret = mydbconn.GetFieldCount()
            mydbconn = Nothing
            Return ret
        End Function

        Public Function DB_GetCurrentRecordIndex(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetCurrentRecordIndex, FB_Interfaces.Lannetec.IVOK.DB_GetCurrentRecordIndex
            Dim ret As Integer = 0
            Dim myDBConn As DBConnection
            myDBConn = GetDBConnection(dbConnection)
            If myDBConn Is Nothing Then ret = -1 : Return ret
            If myDBConn.DBBusy Then ret = -2 : Return ret
            ' A negative index from the connection is clamped to 0. For example, -1 becomes 0,
            ' while the -1 and -2 error codes above are still returned unchanged because they exit
            ' before this line.
            ret = Math.Max(0, myDBConn.GetCurrentRecordIndex())
            myDBConn = Nothing
            Return ret
        End Function

        ''' <summary>
        ''' After the -1/-2 checks, the return value is whatever SetCurrentRecordindex reports for
        ''' the new position.
        ''' </summary>
        Public Function DB_SetCurrentRecordIndex(ByVal dbConnection As String, ByVal NewIndexPointer As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetCurrentRecordIndex, FB_Interfaces.Lannetec.IVOK.DB_SetCurrentRecordIndex
            Dim ret As Integer = 0
            Dim myDBConn As DBConnection
            myDBConn = GetDBConnection(dbConnection)
            If myDBConn Is Nothing Then ret = -1 : Return ret
            If myDBConn.DBBusy Then ret = -2 : Return ret
            ret = myDBConn.SetCurrentRecordindex(NewIndexPointer)
            myDBConn = Nothing
            Return ret
        End Function

        ''' <summary>
        ''' Returns Nothing when the connection is unknown or busy, so callers must check for
        ''' Nothing before indexing the array.
        ''' </summary>
        Public Function DB_GetFieldNames(ByVal dbConnection As String) As String() Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetFieldNames, FB_Interfaces.Lannetec.IVOK.DB_GetFieldNames
            Dim ret() As String = Nothing
            Dim myDBConn As DBConnection
            myDBConn = GetDBConnection(dbConnection)
            If myDBConn Is Nothing Then Return ret
            If myDBConn.DBBusy Then Return ret
            ret = myDBConn.GetFieldNames()
            myDBConn = Nothing
            Return ret
        End Function

        Public Function DB_ClearTable(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_ClearTable, FB_Interfaces.Lannetec.IVOK.DB_ClearTable
            Dim ret As Integer = 0
            Dim myDBConn As DBConnection
            myDBConn = GetDBConnection(dbConnection)
            If myDBConn Is Nothing Then ret = -1 : Return ret
            If myDBConn.DBBusy Then ret = -2 : Return ret
            ' A False result from ClearTable is reported as -3; otherwise the result stays 0.
            If Not myDBConn.ClearTable() Then ret = -3
            myDBConn = Nothing
            Return ret

        End Function

        ''' <summary>
        ''' Forwards all arguments, including the optional defaults, to DG_DB_ShowTable through
        ''' Invoke with a DG_TYPE_DB_ShowTable delegate. The Object returned by Invoke is converted
        ''' back to Integer, so the error codes of DG_DB_ShowTable reach the caller unchanged.
        ''' </summary>
        Public Function DB_ShowTable(ByVal dbConnection As String, ByVal fieldNr As Integer, Optional ByVal rowHeight As Integer = 20, Optional ByVal rowHeaderWidth As Integer = 30, Optional ByVal columnWidth As Integer = 50, Optional ByVal fontName As String = "", Optional ByVal fontSize As Integer = 0, Optional ByVal alignment As Integer = 0, Optional ByVal fontStyle As Integer = 0) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_ShowTable, FB_Interfaces.Lannetec.IVOK.DB_ShowTable
            Return CType(fr.Invoke(New DG_TYPE_DB_ShowTable(AddressOf DG_DB_ShowTable), _
            dbConnection, fieldNr, rowHeight, rowHeaderWidth, columnWidth, fontName, fontSize, alignment, fontStyle), Integer)
        End Function


        ''' <summary>
        ''' Shows the connection's DataTable in the tab chosen by fieldNr. The codes are -1 for an
        ''' unknown connection, -2 while busy, -3 if loading was canceled, -4 if no tab matches
        ''' fieldNr, -5 without a DataTable and -6 on any exception.
        ''' </summary>
        Public Function DG_DB_ShowTable(ByVal dbConnection As String, ByVal fieldNr As Integer, Optional ByVal rowHeight As Integer = 20, Optional ByVal rowHeaderWidth As Integer = 30, Optional ByVal columnWidth As Integer = 50, Optional ByVal fontName As String = "", Optional ByVal fontSize As Integer = 0, Optional ByVal alignment As Integer = 0, Optional ByVal fontStyle As Integer = 0) As Integer
            Dim myTab As CTabelle = Nothing
            Dim myDBConn As DBConnection = Nothing
            Dim myDataTable As DataTable = Nothing
            Dim ret As Integer = 0
            Try
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn Is Nothing Then ret = -1 : Return ret
                If myDBConn.DBBusy Then ret = -2 : Return ret
                ' A canceled load is rejected before the tab lookup, so nothing is displayed for a
                ' partially loaded table.
                If myDBConn.LoadingCanceled Then ret = -3 : Return ret
                myTab = GetTabByFieldNr(fieldNr)
                If myTab Is Nothing Then ret = -4 : Return ret
                myDataTable = myDBConn.DataTable
                If myDataTable Is Nothing Then ret = -5 : Return ret
                myTab.TabShowDataTable(myDataTable, rowHeight, rowHeaderWidth, columnWidth, fontName, fontSize, alignment, fontStyle)
            Catch
                ret = -6
            Finally
                If Not (myDBConn Is Nothing) Then myDBConn = Nothing
                If Not (myDataTable Is Nothing) Then myDataTable.Dispose() : myDataTable = Nothing
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Rejects a Nothing or empty command with -3. Once the checks pass, the return value is 0
        ''' no matter what Execute does with the command.
        ''' </summary>
        Public Function DB_Execute(ByVal dbConnection As String, ByVal command As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Execute, FB_Interfaces.Lannetec.IVOK.DB_Execute
            Dim myDBConn As DBConnection
            Dim ret As Integer = 0
            myDBConn = GetDBConnection(dbConnection)
            If myDBConn Is Nothing Then ret = -1 : Return ret
            If myDBConn.DBBusy Then ret = -2 : Return ret
            If command Is Nothing OrElse command = String.Empty Then ret = -3 : Return ret
            myDBConn.Execute(command)
            myDBConn = Nothing
            Return ret
        End Function

        ''' <summary>
        ''' Unlike most members, this one has no busy check, so the table name can be read while a
        ''' load is running; an unknown connection gives an empty string.
        ''' </summary>
        Public Function DB_GetTable(ByVal dbConnection As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetTable, FB_Interfaces.Lannetec.IVOK.DB_GetTable
            Dim myDBConn As DBConnection
            Dim ret As String
            ret = ""
            myDBConn = GetDBConnection(dbConnection)
            If myDBConn IsNot Nothing Then
                ret = myDBConn.Table
            End If
            myDBConn = Nothing
            Return ret
        End Function

        ''' <summary>
        ''' Any exception is swallowed, and the empty default is returned both for an unknown
        ''' connection and for a failure while reading Database.
        ''' </summary>
        Public Function DB_GetDatabase(ByVal dbConnection As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetDatabase, FB_Interfaces.Lannetec.IVOK.DB_GetDatabase
            Dim ret As String = ""
            Try
                Dim myDBConn As DBConnection
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn IsNot Nothing Then
                    ret = myDBConn.Database
                End If
                myDBConn = Nothing
            Catch ex As Exception

            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Returns Nothing for an unknown or busy connection and also when an exception is
        ''' swallowed.
        ''' </summary>
        Public Function DB_GetFieldTypes(ByVal dbConnection As String) As String() Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetFieldTypes, FB_Interfaces.Lannetec.IVOK.DB_GetFieldTypes
            Dim ret() As String = Nothing
            Try
                Dim myDBConn As DBConnection
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn IsNot Nothing Then
                    If myDBConn.DBBusy() Then Return ret
                    ret = myDBConn.GetFieldTypes()
                End If
                myDBConn = Nothing
            Catch ex As Exception

            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Collects the names of all non-Nothing entries in list order. If the collection is
        ''' missing or empty, an empty array is returned. An exception partway through returns the
        ''' names gathered up to that point.
        ''' </summary>
        Public Function DB_GetDBConnections() As String() Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetDBConnections, FB_Interfaces.Lannetec.IVOK.DB_GetDBConnections
            Dim myList As New List(Of String)
            Try
                If Not (Projekt.DB_Connections Is Nothing) Then
                    If Projekt.DB_Connections.Count > 0 Then
                        Dim loopVar As Integer
                        For loopVar = 0 To Projekt.DB_Connections.Count - 1
                            If Not (Projekt.DB_Connections.Item(loopVar) Is Nothing) Then
                                myList.Add(Projekt.DB_Connections.Item(loopVar).Name)
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try
            Return myList.ToArray()
        End Function

        ''' <summary>
        ''' Returns an empty string for an unknown connection or when reading the select string
        ''' throws.
        ''' </summary>
        Public Function DB_GetSelectString(ByVal dbConnection As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetSelectString, FB_Interfaces.Lannetec.IVOK.DB_GetSelectString
            Dim ret As String = ""
            Try
                Dim myDBConn As DBConnection
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn IsNot Nothing Then
                    ret = myDBConn.SelectString()
                Else
                    ret = ""
                End If
                myDBConn = Nothing
            Catch ex As Exception

            End Try
            Return ret
        End Function

        ''' <summary>
        ''' The codes are -1 for an unknown connection, -2 while busy, -3 for a Nothing or empty
        ''' string and -4 when SetSelectString returns False. An exception is swallowed and returns
        ''' whatever code was set before it.
        ''' </summary>
        Public Function DB_SetSelectString(ByVal dbConnection As String, ByVal selectString As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetSelectString, FB_Interfaces.Lannetec.IVOK.DB_SetSelectString
            Dim ret As Integer = 0
            Try
                Dim myDBConn As DBConnection
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn IsNot Nothing Then
                    If myDBConn.DBBusy Then ret = -2 : Return ret
                    If selectString Is Nothing OrElse selectString = String.Empty Then ret = -3 : Return ret
                    If Not myDBConn.SetSelectString(selectString) Then ret = -4
                Else
                    ret = -1
                End If
                myDBConn = Nothing
            Catch ex As Exception

            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Uses the same code scheme as DB_SetSelectString: -1 unknown, -2 busy, -3 empty name and
        ''' -4 when setTable returns False.
        ''' </summary>
        Public Function DB_SetTable(ByVal dbConnection As String, ByVal tableName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetTable, FB_Interfaces.Lannetec.IVOK.DB_SetTable
            Dim ret As Integer = 0
            Try
                Dim myDBConn As DBConnection
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn IsNot Nothing Then
                    If myDBConn.DBBusy Then ret = -2 : Return ret
                    If tableName Is Nothing OrElse tableName = String.Empty Then ret = -3 : Return ret
                    If Not myDBConn.setTable(tableName) Then ret = -4
                Else
                    ret = -1
                End If
                myDBConn = Nothing
            Catch ex As Exception

            End Try
            Return ret
        End Function

        ' 1 ... BUSY
        ' 0 ... READY
        ' <0 ... error
        Public Function DB_IsActive(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_IsActive, FB_Interfaces.Lannetec.IVOK.DB_IsActive
            Dim ret As Integer = 0
            Try
                Dim myDBConn As DBConnection
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn IsNot Nothing Then
                    If myDBConn.DBBusy() Then ret = 1
                    ' The one-millisecond pause after each check keeps callers that poll in a
                    ' tight loop, such as DB_Export_StringArray_H, from spinning at full speed.
                    Threading.Thread.Sleep(1)
                Else
                    ret = -1
                End If
            Catch ex As Exception

            End Try
            Return ret
        End Function
        ''' <summary>
        ''' Resolves a script-supplied name to a DBConnection, or to Nothing when the name is
        ''' Nothing or empty, the collection is missing or empty, or no entry matches.
        ''' </summary>
        Private Function GetDBConnection(ByVal dbconnection As String) As DBConnection
            ' Get Connection
            If dbconnection Is Nothing OrElse dbconnection = String.Empty Then Return Nothing
            Dim val As String
            If Not (Projekt.DB_Connections Is Nothing) Then
                If Projekt.DB_Connections.Count > 0 Then
                    val = dbconnection.Trim
                    Dim loopVar As Integer
                    For loopVar = 0 To Projekt.DB_Connections.Count - 1
                        If Not (Projekt.DB_Connections.Item(loopVar) Is Nothing) Then
                            ' Only the argument is trimmed, not the stored names, and the
                            ' comparison ignores case. For example, " Orders " matches a
                            ' connection named "orders". The first match in list order wins.
                            If String.Compare(Projekt.DB_Connections(loopVar).Name, val, True) = 0 Then
                                Return Projekt.DB_Connections.Item(loopVar)
                            End If
                        End If
                    Next
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Passes the number and text to SetStatus after the -1/-2 checks; the result is 0 once
        ''' those checks pass.
        ''' </summary>
        Public Function DB_SetStatus(ByVal dbConnection As String, ByVal statusNr As Integer, ByVal statusText As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetStatus, FB_Interfaces.Lannetec.IVOK.DB_SetStatus

            Dim myDBConn As DBConnection
            Dim ret As Integer = 0
            myDBConn = GetDBConnection(dbConnection)
            If myDBConn Is Nothing Then ret = -1 : Return ret
            If myDBConn.DBBusy Then ret = -2 : Return ret
            myDBConn.SetStatus(statusNr, statusText)
            myDBConn = Nothing
            Return ret
        End Function

        Public Function DB_GetStatus(ByVal dbConnection As String, ByRef statusNr As Integer, ByRef statusText As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetStatus, FB_Interfaces.Lannetec.IVOK.DB_GetStatus

            Dim myDBConn As DBConnection
            Dim ret As Integer = 0
            myDBConn = GetDBConnection(dbConnection)
            ' On failure the error code is also written into statusNr, so a caller reading only
            ' the ByRef value still sees -1 or -2. In those cases statusText is left as the caller
            ' passed it.
            If myDBConn Is Nothing Then ret = -1 : statusNr = ret : Return ret
            If myDBConn.DBBusy Then ret = -2 : statusNr = ret : Return ret
            myDBConn.GetStatus(statusNr, statusText)
            myDBConn = Nothing
            Return ret
        End Function

        ''' <summary>
        ''' Implements the interface export by always including a header row.
        ''' </summary>
        Private Function DB_Export_StringArray(ByVal dbConnection As String, Optional ByVal SQL As String = "") As String(,) Implements ScriptingInterfaces.Lannetec.IVOK.DB_Export_StringArray, FB_Interfaces.Lannetec.IVOK.DB_Export_StringArray
            Return DB_Export_StringArray_H(dbConnection, SQL, True)
        End Function

        ''' <summary>
        ''' Runs an optional query and copies the resulting DataTable into a string array, with or
        ''' without field names in row 0. Returns Nothing if the connection is unknown or busy, if
        ''' loading was canceled, if the connection is still busy after the wait, or if there is no
        ''' DataTable.
        ''' </summary>
        Private Function DB_Export_StringArray_H(ByVal dbConnection As String, Optional ByVal SQL As String = "", Optional ByVal WithHeaders As Boolean = False) As String(,)

            ' --- DBConnection
            Dim myDBConn As DBConnection = Nothing
            ' --- DataTable
            Dim myDataTable As DataTable = Nothing
            Dim ac_SelectString As String = ""
            Dim result As String(,) = Nothing
            Try

                ' --- Get Connection
                myDBConn = GetDBConnection(dbConnection)
                If myDBConn Is Nothing Then Exit Try
                ' The current select string is saved so that a temporary SQL query does not
                ' permanently replace it. If reading it throws, the empty default is kept, and the
                ' later restore is then rejected by DB_SetSelectString as an empty string.
                Try
                    ' Save Actual Select String
                    ac_SelectString = myDBConn.SelectString()
                Catch ex As Exception

                End Try
                ' --- If NOT MyBusy
                If Not myDBConn.DBBusy Then
                    '------------------------------------
                    ' Set Select String, if neccessary
                    If Not (SQL Is Nothing OrElse SQL.Length <= 0) Then
                        Try
                            ' The return code is not checked. If the new query is rejected,
                            ' DB_Load runs with the select string that was already set.
                            DB_SetSelectString(dbConnection, SQL)
                        Catch ex As Exception

                        End Try
                    End If
                    Try
                        ' Starts loading, then polls DB_IsActive until it reports 0 (ready). An
                        ' unknown connection makes it return -1, which never equals 0, so in that
                        ' case only the timeout ends the loop.
                        DB_Load(dbConnection)
                        ' --- Wait until finished
                        Dim ready As Boolean
                        ' The timeout counts changes of the wall-clock second rather than elapsed
                        ' time. LastSek starts at 0, so the first pass already counts once unless
                        ' the current second is 0.
                        Dim LastSek As Integer
                        Dim ANZSek As Integer
                        ready = False
                        While Not (ready)
                            If DB_IsActive(dbConnection) = 0 Then
                                ready = True
                            End If
                            If Not (LastSek = Microsoft.VisualBasic.DateAndTime.Second(Now)) Then
                                LastSek = Microsoft.VisualBasic.DateAndTime.Second(Now)
                                ANZSek = ANZSek + 1
                                ' The loop ends after the 31st observed second change. For
                                ' example, starting at second 10, the count passes 30 around
                                ' second 40, giving roughly 30 to 31 seconds of waiting.
                                If ANZSek > 30 Then ready = True
                            End If
                        End While

                    Catch ex As Exception
                        Dim mystr As String = ex.ToString
                        mystr = mystr
                    End Try
                    '------------------------------------
                    ' --- If end request the loading process is canceled
                    If Not myDBConn.LoadingCanceled AndAlso Not myDBConn.DBBusy Then
                        '------------------------------------
                        ' --- datatable
                        myDataTable = myDBConn.DataTable()

                        ' The table is only read when loading finished without cancellation and
                        ' the connection is no longer busy; a timeout that leaves it busy
                        ' therefore yields Nothing.
                        If Not (myDataTable Is Nothing) Then
                            If WithHeaders Then
                                Dim myFIELDS() As String = Nothing
                                myFIELDS = DB_GetFieldNames(dbConnection)
                                ' VB array bounds are upper indexes, so Rows.Count as the first
                                ' bound gives one extra row for the header. For example, 5 rows
                                ' and 3 columns produce a 6 by 3 array, with data in rows 1 to 5.
                                Dim myReturnFields(myDataTable.Rows.Count, myDataTable.Columns.Count - 1) As String
                                Dim loopVar As Integer
                                Try
                                    ' Header Fields
                                    For loopVar = 0 To myDataTable.Columns.Count - 1
                                        ' If DB_GetFieldNames returns Nothing or fewer names than
                                        ' there are columns, the exception ends header filling
                                        ' early and the remaining header cells stay Nothing.
                                        myReturnFields(0, loopVar) = myFIELDS(loopVar)
                                    Next
                                Catch ex As Exception

                                End Try
                                Dim loopVar1 As Integer
                                Dim loopVar2 As Integer
                                For loopVar1 = 0 To myDataTable.Rows.Count - 1
                                    For loopVar2 = 0 To myDataTable.Columns.Count - 1
                                        Try
                                            ' next Data Fields
                                            myReturnFields(loopVar1 + 1, loopVar2) = myDataTable.Rows(loopVar1)(loopVar2).ToString
                                        Catch ex As Exception

                                        End Try

                                    Next
                                Next

                                result = myReturnFields
                            Else
                                ' Without headers the data starts at row 0. A table with no rows
                                ' gives an upper bound of -1, which creates an empty first
                                ' dimension instead of failing.
                                Dim myReturnFields(myDataTable.Rows.Count - 1, myDataTable.Columns.Count - 1) As String
                                Dim loopVar1 As Integer
                                Dim loopVar2 As Integer
                                For loopVar1 = 0 To myDataTable.Rows.Count - 1
                                    For loopVar2 = 0 To myDataTable.Columns.Count - 1
                                        Try
                                            ' next Data Fields
                                            myReturnFields(loopVar1, loopVar2) = myDataTable.Rows(loopVar1)(loopVar2).ToString
                                        Catch ex As Exception

                                        End Try

                                    Next
                                Next
                                result = myReturnFields
                            End If
                        End If
                    End If
                Else
                    ' myBusy
                End If
                ' The saved select string is restored on both the loaded and the busy path, but an
                ' exception that reaches the outer Catch skips this restore.
                If Not (ac_SelectString Is Nothing) Then
                    Try
                        ' Restore Select String
                        DB_SetSelectString(dbConnection, ac_SelectString)
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                ' Only exceptions outside the inner Try blocks reach this point. They are shown to
                ' the user, and the result stays Nothing unless it was already assigned.
                eMsgbox("Error export DB " & vbCrLf & ex.ToString)
            Finally
                myDBConn = Nothing
                myDataTable = Nothing
            End Try
            ' Callers have to treat Nothing as a failure of any of the cases listed for this
            ' method.
            Return result
        End Function

        ''' <summary>
        ''' Exports with the header row and writes the array using a semicolon separator. The result
        ''' is the default 0 on every path, whether or not a file was written.
        ''' </summary>
        Public Function DB_Export_CSV(ByVal dbConnection As String, ByVal Filename As String, Optional ByVal SQL As String = "") As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Export_CSV, FB_Interfaces.Lannetec.IVOK.DB_Export_CSV
            Dim myTable As String(,) = DB_Export_StringArray(dbConnection, SQL)
            Dim ret As Integer
            If Not (myTable Is Nothing) Then
                WriteCSV(Filename, myTable, ";", 0, 0)
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Checks the extension case-insensitively. A name without an extension, such as "report",
        ''' becomes "report.XLSX", while any other extension ends the call before the query runs.
        ''' </summary>
        Public Function DB_Export_XLSX(ByVal dbConnection As String, ByVal Filename As String, Optional ByVal SQL As String = "", Optional ByVal TableName As String = "") As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Export_XLSX, FB_Interfaces.Lannetec.IVOK.DB_Export_XLSX
            Dim myTable As String(,)
            Dim myExtension As String = System.IO.Path.GetExtension(Filename).ToUpper()
            If myExtension = ".XLSX" OrElse myExtension = ".XLS" Then
            Else
                If myExtension = "" Then
                    Filename = Filename & ".XLSX"
                Else
                    ' In an Integer function, Nothing converts to 0, so this path returns the same
                    ' value as a completed export.
                    Return Nothing
                End If
            End If
            myTable = DB_Export_StringArray_H(dbConnection, SQL, True)
            If Not (myTable Is Nothing) Then
                Write_XLSX(Filename, myTable, TableName, 0)
            End If
            Return 0
        End Function

        Public Function GetLDAPUsers(ByVal domain As String) As String() Implements ScriptingInterfaces.Lannetec.IVOK.GetLDAPUsers, FB_Interfaces.Lannetec.IVOK.GetLDAPUsers
            Return Nothing
        End Function

        Public Function VerifyLDAPUser(ByVal domain As String, ByVal user As String, ByVal pwd As String) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.VerifyLDAPUser, FB_Interfaces.Lannetec.IVOK.VerifyLDAPUser
            Return False
        End Function

        Public Function GetLDAPGroups(ByVal domain As String, ByVal user As String, ByVal pwd As String) As String() Implements ScriptingInterfaces.Lannetec.IVOK.GetLDAPGroups, FB_Interfaces.Lannetec.IVOK.GetLDAPGroups
            Return Nothing
        End Function

        Public Function GetLDAP_UserAttr(ByVal domain As String, ByVal user As String, ByVal pwd As String, ByVal attr As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetLDAP_UserAttr, FB_Interfaces.Lannetec.IVOK.GetLDAP_UserAttr
            Return Nothing
        End Function

        Public Function GetLDAPFullUserName(ByVal domain As String, ByVal user As String, ByVal pwd As String) As String
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies the stored gesture into the ByRef arguments and returns True only when
        ''' glb_lastGestureComplete is set. Otherwise the arguments keep the caller's values and the
        ''' result is False.
        ''' </summary>
        Public Function GetLastGestureInformation(ByRef id As Integer, ByRef startX As Integer, ByRef startY As Integer, ByRef endX As Integer, ByRef endY As Integer) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.GetLastGestureInformation, FB_Interfaces.Lannetec.IVOK.GetLastGestureInformation
            Dim result As Boolean = False
            Try
                ' The completion flag is read but not cleared, so repeated calls keep returning
                ' the same gesture until other code changes the globals.
                If glb_lastGestureComplete = True Then
                    id = glb_lastGestureID
                    startX = glb_lastGestureStartX
                    startY = glb_lastGestureStartY
                    endX = glb_lastGestureEndX
                    endY = glb_lastGestureEndY
                    result = True
                End If
            Catch ex As Exception

            End Try
            Return result
        End Function
    End Class
End Class
