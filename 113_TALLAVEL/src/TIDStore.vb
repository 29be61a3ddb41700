' Keeps a record of transaction IDs and their status, either in an in-memory dictionary or in a
' SQL Server table named TIDStore, depending on the mode integer given to the constructor. The
' public CreateEntry, GetStatus, SetStatus and DeleteTID methods branch on that mode. The SAP
' connector's ITransactionIDHandler callbacks act through the SQL branch. Every SQL call opens its
' own connection from the four stored DB fields and passes the TID only as the @TID parameter.
' CheckTransactionID creates the row that Commit, Rollback and ConfirmTransactionID later update.
' Commit and Rollback do nothing when that row is missing, while confirming throws.
Imports System
Imports System.Collections.Generic
Imports SAP.Middleware.Connector
Imports System.Data.SqlClient
Imports System.IO.MemoryMappedFiles
Public Class TIDStore
    Implements ITransactionIDHandler
    Public Enum TIDUnderlyingImplementation As Byte
        SQLDB = 0
        TXT = 1
        [internal] = 2
    End Enum

    Private Const Tid_Size As Integer = 24
    ''' <summary>
    ''' Keyed by TID and created only in internal mode, so it stays Nothing in SQL mode.
    ''' </summary>
    Private table As Dictionary(Of String, TIDStoreEntry)

    ''' <summary>
    ''' Running counter; each new in-memory entry takes the current value, starting at 0.
    ''' </summary>
    Private index As Integer = 0

    ''' <summary>
    ''' Held as Integer, so any value can be stored; a value outside the enum matches no branch in
    ''' the CRUD methods and reaches Case Else in the handler methods.
    ''' </summary>
    Dim underlyingImpl As Integer = TIDUnderlyingImplementation.[internal]

    ''' <summary>
    ''' The four DB fields are set only in SQL mode and are concatenated into each connection
    ''' string.
    ''' </summary>
    Dim Server_DB As String
    Dim Database_DB As String
    Dim User_DB As String
    Dim PW_DB As String

    ''' <summary>
    ''' Only the arguments for the chosen mode are kept: mode 2 builds an empty dictionary, and mode
    ''' 0 just stores the connection values, so bad credentials surface on the first SQL call rather
    ''' than here.
    ''' </summary>
    Sub New(underlyingImplementation As Integer, Optional ByVal PathTXT As String = "", Optional ByVal DB_Server As String = "", Optional ByVal DB_Database As String = "", Optional ByVal DB_User As String = "", Optional ByVal DB_PW As String = "")
        underlyingImpl = underlyingImplementation
        Select Case underlyingImplementation
            Case TIDUnderlyingImplementation.[internal]
                table = New Dictionary(Of String, TIDStoreEntry)()
                index = 0
            Case TIDUnderlyingImplementation.SQLDB
                Server_DB = DB_Server
                Database_DB = DB_Database
                User_DB = DB_User
                PW_DB = DB_PW
            Case TIDUnderlyingImplementation.TXT

        End Select
    End Sub

    Private Shared Function TIDParameter(TID As String) As SqlParameter
        Return New SqlParameter("@TID", If(TID, ""))
    End Function

    ''' <summary>
    ''' Any failure, including a failed connect, is passed on to the caller as the SQL exception.
    ''' </summary>
    Private Function GetSQLQuery(SQLQuery As String, ByVal ParamArray parameters As SqlParameter()) As DataTable

        Try
            ' A fresh connection is opened and disposed per call; the returned DataTable stays
            ' usable afterwards because Fill copies the rows into it.
            Using connection As New SqlConnection("Server=" & Server_DB & ";Database=" & Database_DB & ";User Id=" & User_DB & ";Password=" & PW_DB & ";")
                connection.Open()
                Dim dataAdapter As New SqlDataAdapter()
                Dim command As SqlCommand = connection.CreateCommand()
                Dim dSet As New DataSet()
                Dim dTable As DataTable
                command.CommandText = SQLQuery
                command.CommandType = CommandType.Text
                ' A SqlParameter can belong to only one command's collection, which is why every
                ' call site builds a new one through TIDParameter.
                command.Parameters.AddRange(parameters)

                dataAdapter.SelectCommand = command
                ' The result table is named here and read back by that name below; a query
                ' matching nothing still yields a table with zero rows, which callers test through
                ' Rows.Count.
                dataAdapter.Fill(dSet, "Daten")
                dTable = dSet.Tables("Daten")
                Return dTable
            End Using
        Catch e As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when exactly one row is affected; an UPDATE or DELETE for an unknown TID
    ''' affects 0 rows, and any exception, including a failed connect, also yields False, which
    ''' callers turn into "invalid TID".
    ''' </summary>
    Private Function ExecuteSQLNonQuery(SQLCommand As String, ByVal ParamArray parameters As SqlParameter()) As Boolean

        Try
            Using connection As New SqlConnection("Server=" & Server_DB & ";Database=" & Database_DB & ";User Id=" & User_DB & ";Password=" & PW_DB & ";")
                connection.Open()
                Dim dataAdapter As New SqlDataAdapter()
                Dim command As SqlCommand = connection.CreateCommand()
                Dim dSet As New DataSet()

                command.CommandText = SQLCommand
                command.CommandType = CommandType.Text
                command.Parameters.AddRange(parameters)
                If command.ExecuteNonQuery() = 1 Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch e As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns 1 when an entry was added and throws ArgumentException for a TID that already
    ''' exists; in internal mode the third entry created gets index 2.
    ''' </summary>
    Public Function CreateEntry(TID As String) As Integer
        Dim ret As Integer = 0
        Select Case underlyingImpl
            Case TIDUnderlyingImplementation.[internal]
                Dim entry As New TIDStoreEntry
                If table.TryGetValue(TID, entry) Then
                    Throw New ArgumentException("TID already exists", "TID")
                End If
                entry = New TIDStoreEntry()
                entry.index = Convert.ToUInt32(index)
                index += 1
                entry.TID = TID
                entry.Status = TIDStatus.Created
                table.Add(TID, entry)
                ret = 1
            Case TIDUnderlyingImplementation.SQLDB

                ' Any existing row with this TID counts as a duplicate and is rejected before the
                ' insert.
                If GetSQLQuery("SELECT TID, Status FROM TIDStore WHERE TID=@TID;", TIDParameter(TID)).Rows.Count > 0 Then
                    Throw New ArgumentException("TID already exists", "TID")
                End If
                ' Only the time of day is stored, with no date. For example, 14:05:09.123 gives
                ' 140509.123, where "." in the custom format is the culture's decimal separator;
                ' it is quoted as SetStatus quotes its times. A failed insert throws.
                If ExecuteSQLNonQuery("INSERT INTO TIDStore (TID,Status,Created) VALUES (@TID," & CByte(TIDStatus.Created) & ",'" & Date.Now.ToString("HHmmss.fff") & "');", TIDParameter(TID)) = False Then
                    Throw New ArgumentException("invalid TID", "TID")
                End If
                ret = 1
            Case TIDUnderlyingImplementation.TXT
                Throw New NotImplementedException
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' The SQL branch requires exactly one matching row: zero or several rows give "invalid TID",
    ''' and a NULL Status gives "invalid status entry"; the stored number is converted with CByte
    ''' and returned as the enum even if it lies outside 1 to 5.
    ''' </summary>
    Public Function GetStatus(TID As String) As TIDStatus
        Select Case underlyingImpl
            Case TIDUnderlyingImplementation.[internal]
                Dim entry As New TIDStoreEntry
                If table.TryGetValue(TID, entry) Then
                    If entry IsNot Nothing Then
                        Return entry.Status
                    Else
                        Throw New ArgumentException("invalid status entry for TID", "TID")
                    End If
                Else
                    Throw New ArgumentException("invalid TID", "TID")
                End If
            Case TIDUnderlyingImplementation.SQLDB
                Dim dTable As DataTable
                dTable = GetSQLQuery("SELECT Status FROM TIDStore WHERE TID=@TID;", TIDParameter(TID))
                If dTable.Rows.Count = 1 Then
                    If dTable.Rows(0)(0) IsNot DBNull.Value Then
                        Return CByte(dTable.Rows(0)(0))
                    Else
                        Throw New ArgumentException("invalid status entry for TID", "TID")
                    End If
                Else
                    Throw New ArgumentException("invalid TID", "TID")
                End If
            Case TIDUnderlyingImplementation.TXT
                Throw New NotImplementedException
        End Select
        ' Reached only when the mode matches none of the cases above.
        Return 0
    End Function

    ''' <summary>
    ''' Because IsNot Nothing compiles only for reference types, the entry is the dictionary's own
    ''' object, so setting Status updates the stored record directly.
    ''' </summary>
    Public Sub SetStatus(TID As String, status As TIDStatus)
        Select Case underlyingImpl
            Case TIDUnderlyingImplementation.[internal]
                Dim entry As New TIDStoreEntry
                If table.TryGetValue(TID, entry) Then
                    If entry IsNot Nothing Then
                        entry.Status = status
                    End If
                Else
                    Throw New ArgumentException("invalid TID", "TID")
                End If
            Case TIDUnderlyingImplementation.SQLDB
                Dim sql As String = ""
                ' Committed, RolledBack and Confirmed also stamp their own time column in the same
                ' HHmmss.fff form as Created, so a rollback at 09:30:00.500 writes '093000.500' to
                ' rolledback; Created and Executed change only Status.
                Select Case status
                    Case TIDStatus.Comitted
                        sql = "UPDATE TIDStore SET Status =" & CByte(status) & ", commited='" & Date.Now.ToString("HHmmss.fff") & "' WHERE TID=@TID"
                    Case TIDStatus.RolledBack
                        sql = "UPDATE TIDStore SET Status =" & CByte(status) & ", rolledback='" & Date.Now.ToString("HHmmss.fff") & "' WHERE TID=@TID"
                    Case TIDStatus.Confirmed
                        sql = "UPDATE TIDStore SET Status =" & CByte(status) & ", confirmed='" & Date.Now.ToString("HHmmss.fff") & "' WHERE TID=@TID"
                    Case Else
                        sql = "UPDATE TIDStore SET Status =" & CByte(status) & " WHERE TID=@TID"
                End Select

                ' Zero rows updated, meaning an unknown TID, throws just as a database error does.
                If ExecuteSQLNonQuery(sql, TIDParameter(TID)) = False Then
                    Throw New ArgumentException("invalid TID", "TID")
                End If
            Case TIDUnderlyingImplementation.TXT
                Throw New NotImplementedException
        End Select
    End Sub

    ''' <summary>
    ''' In SQL mode, exactly one deleted row counts as success; anything else throws "invalid TID".
    ''' </summary>
    Public Sub DeleteTID(TID As String)
        Select Case underlyingImpl
            Case TIDUnderlyingImplementation.[internal]
                Dim entry As New TIDStoreEntry
                If table.TryGetValue(TID, entry) Then
                    table.Remove(TID)
                Else
                    Throw New ArgumentException("invalid TID", "TID")
                End If
            Case TIDUnderlyingImplementation.SQLDB
                If ExecuteSQLNonQuery("DELETE FROM TIDStore WHERE TID=@TID", TIDParameter(TID)) = False Then
                    Throw New ArgumentException("invalid TID", "TID")
                End If
            Case TIDUnderlyingImplementation.TXT
                Throw New NotImplementedException
        End Select
    End Sub

    ''' <summary>
    ''' True tells the connector to run the transaction, False to skip it: Created gives True,
    ''' RolledBack is reset to Created and gives True so it runs again, Committed gives False, and a
    ''' missing row is inserted as Created and gives True.
    ''' </summary>
    Public Function CheckTransactionID(ctx As RfcServerContextInfo, tid As RfcTID) As Boolean Implements ITransactionIDHandler.CheckTransactionID
        Select Case underlyingImpl

            Case TIDUnderlyingImplementation.[internal]
                Throw New NotImplementedException

            Case TIDUnderlyingImplementation.SQLDB
                Try
                    Dim status As Integer
                    Dim tT As DataTable = GetSQLQuery("SELECT TID, Status FROM TIDStore WHERE TID=@TID;", TIDParameter(tid.TID))

                    If tT.Rows.Count > 0 Then
                        status = tT.Rows(0)(1)
                        Dim statusValue = tT.Rows(0)(1)
                        ' statusValue is the row's raw Object, compared numerically with the enum
                        ' values; Executed (2) or Confirmed (5) match no case and fall through to
                        ' the Exit Function below.
                        Select Case statusValue
                            Case TIDStatus.Created
                                CheckTransactionID = True
                                Exit Function
                            Case TIDStatus.RolledBack
                                SetStatus(tid.TID, TIDStatus.Created)
                                CheckTransactionID = True
                                Exit Function
                            Case TIDStatus.Comitted
                                CheckTransactionID = False
                                Exit Function
                        End Select
                    Else
                        If CreateEntry(tid.TID) = 1 Then
                            CheckTransactionID = True
                            Exit Function
                        End If
                    End If

                    ' Reached for statuses with no case above; the function's return value was
                    ' never set, so the result is False.
                    Exit Function
                Catch ex As Exception
                    ' The exception is passed on to the connector, so the transaction is not run.
                    Throw
                End Try
            Case TIDUnderlyingImplementation.TXT

                Throw New NotImplementedException
            Case Else

                Throw New NotImplementedException
        End Select

        CheckTransactionID = False
    End Function

    ''' <summary>
    ''' Marks the TID Committed only if its row exists; a missing row leaves the table unchanged and
    ''' raises no error.
    ''' </summary>
    Public Sub Commit(ctx As RfcServerContextInfo, tid As RfcTID) Implements ITransactionIDHandler.Commit
        Select Case underlyingImpl
            Case TIDUnderlyingImplementation.[internal]

                Throw New NotImplementedException
            Case TIDUnderlyingImplementation.SQLDB
                If GetSQLQuery("SELECT TID, Status FROM TIDStore WHERE TID=@TID;", TIDParameter(tid.TID)).Rows.Count > 0 Then
                    SetStatus(tid.TID, TIDStatus.Comitted)
                    Exit Sub
                End If
            Case TIDUnderlyingImplementation.TXT
                Throw New NotImplementedException
            Case Else

                Throw New NotImplementedException
        End Select
    End Sub

    ''' <summary>
    ''' After this, a later CheckTransactionID for the same TID resets it to Created and returns
    ''' True, so the transaction can run again.
    ''' </summary>
    Public Sub Rollback(ctx As RfcServerContextInfo, tid As RfcTID) Implements ITransactionIDHandler.Rollback
        Select Case underlyingImpl
            Case TIDUnderlyingImplementation.[internal]

                Throw New NotImplementedException
            Case TIDUnderlyingImplementation.SQLDB
                If GetSQLQuery("SELECT TID, Status FROM TIDStore WHERE TID=@TID;", TIDParameter(tid.TID)).Rows.Count > 0 Then
                    SetStatus(tid.TID, TIDStatus.RolledBack)
                    Exit Sub
                End If
            Case TIDUnderlyingImplementation.TXT
                Throw New NotImplementedException
            Case Else

                Throw New NotImplementedException
        End Select
    End Sub

    Public Sub ConfirmTransactionID(ctx As RfcServerContextInfo, tid As RfcTID) Implements ITransactionIDHandler.ConfirmTransactionID
        Select Case underlyingImpl
            Case TIDStore.TIDUnderlyingImplementation.[internal]

            Case TIDStore.TIDUnderlyingImplementation.SQLDB
                ' Unlike SetStatus with Confirmed, this sets status 5 without writing the
                ' confirmed time column; Exit Select skips the Throw, so only a result other than
                ' exactly one updated row reaches it.
                If ExecuteSQLNonQuery("UPDATE TIDStore SET Status =" & CByte(TIDStatus.Confirmed) & " WHERE TID=@TID", TIDParameter(tid.TID)) = True Then
                    Exit Select
                End If
                Throw New ArgumentException("invalid TID", "TID")
            Case TIDStore.TIDUnderlyingImplementation.TXT

            Case Else
                Throw New NotImplementedException
        End Select
    End Sub
End Class
