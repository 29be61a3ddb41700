Imports System.Security.Cryptography.X509Certificates
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.DirectoryServices

Partial Public Class SCRIPTHost
    Public Class VisamScriptAdapter
        Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK

        REM ===============================================================
        REM Addend:
        REM ===============================================================
        Public Function SNMP_SendNotification(ByVal DestinationIP As String, ByVal DestinationPort As String, ByVal sID As String, ByVal OID As String, ByVal Content As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_SendNotification, FB_Interfaces.Lannetec.IVOK.SNMP_SendNotification
            ' Returns Nothing for any destination, port, ID, OID and content, so a caller must
            ' test for Nothing before using string members on the result.
            Return Nothing
        End Function

        Public Function KW() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.KW, FB_Interfaces.Lannetec.IVOK.KW
            ' Yields 0 on every call; it takes no arguments and reads no state.
            Return 0
        End Function

        ''' <summary>
        ''' Reports True without reading Filename or sF. When a script omits the optional arguments,
        ''' Header is "", Fontsize is 10 and AutoIntervall is 5.
        ''' </summary>
        Public Function WriteHTMLTableFromCSV(ByVal Filename As String, ByVal sF As String, Optional ByVal Header As String = "", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.WriteHTMLTableFromCSV, FB_Interfaces.Lannetec.IVOK.WriteHTMLTableFromCSV
            Return True
        End Function

        ''' <summary>
        ''' Gives the same result as the CSV variant: True for any input string, including Nothing.
        ''' </summary>
        Public Function WriteHTMLTableFromString(ByVal Filename As String, ByVal sF As String, Optional ByVal Header As String = "", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.WriteHTMLTableFromString, FB_Interfaces.Lannetec.IVOK.WriteHTMLTableFromString
            Return True
        End Function

        ''' <summary>
        ''' The two-dimensional array F is never inspected, so an empty or Nothing array also yields
        ''' True.
        ''' </summary>
        Public Function WriteHTMLTableFromStringArray(ByVal Filename As String, ByVal F(,) As String, Optional ByVal Header As String = "", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.WriteHTMLTableFromStringArray, FB_Interfaces.Lannetec.IVOK.WriteHTMLTableFromStringArray
            Return True
        End Function

        Public Function GetStringWithoutUmlauts(ByVal Instring As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetStringWithoutUmlauts, FB_Interfaces.Lannetec.IVOK.GetStringWithoutUmlauts
            ' Returns Nothing rather than the input, so even a string with no umlauts comes back
            ' as Nothing.
            Return Nothing
        End Function

        REM DATABASE FUNCTIONS:
        Public Function DB_Load(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Load, FB_Interfaces.Lannetec.IVOK.DB_Load
            ' None of the DB_ members that take dbConnection look at the name. An unknown, empty
            ' or Nothing connection name therefore gets the same result as any other, here 0.
            Return 0
        End Function


        ''' <summary>
        ''' Returns 0 and moves no cursor, because the class keeps no record position.
        ''' </summary>
        Public Function DB_Next(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Next, FB_Interfaces.Lannetec.IVOK.DB_Next
            Return 0
        End Function


        Public Function DB_Previous(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Previous, FB_Interfaces.Lannetec.IVOK.DB_Previous
            Return 0
        End Function


        Public Function DB_First(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_First, FB_Interfaces.Lannetec.IVOK.DB_First
            Return 0
        End Function


        Public Function DB_Last(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Last, FB_Interfaces.Lannetec.IVOK.DB_Last
            Return 0
        End Function


        ''' <summary>
        ''' Returns 0 without adding a record, so DB_GetRecordCount still reports 0 afterwards.
        ''' </summary>
        Public Function DB_New(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_New, FB_Interfaces.Lannetec.IVOK.DB_New
            Return 0
        End Function


        Public Function DB_Delete(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Delete, FB_Interfaces.Lannetec.IVOK.DB_Delete
            Return 0
        End Function


        ''' <summary>
        ''' DB_Save and DB_Discard both return 0, so their results do not show whether changes were
        ''' stored or dropped.
        ''' </summary>
        Public Function DB_Save(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Save, FB_Interfaces.Lannetec.IVOK.DB_Save
            Return 0
        End Function


        Public Function DB_Discard(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Discard, FB_Interfaces.Lannetec.IVOK.DB_Discard
            Return 0
        End Function


        ''' <summary>
        ''' Overload resolution picks this version when the third argument is an Integer, e.g.
        ''' DB_GetValue("c", 0, 2). Both DB_GetValue overloads give Nothing.
        ''' </summary>
        Public Function DB_GetValue(ByVal dbConnection As String, ByVal recordIndex As Integer, ByVal fieldIndex As Integer) As Object Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetValue, FB_Interfaces.Lannetec.IVOK.DB_GetValue
            Return Nothing
        End Function


        ''' <summary>
        ''' Picked when the field is named by a String, e.g. DB_GetValue("c", 0, "Name"); each
        ''' overload maps to the matching overload of both interfaces.
        ''' </summary>
        Public Function DB_GetValue(ByVal dbConnection As String, ByVal recordIndex As Integer, ByVal fieldName As String) As Object Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetValue, FB_Interfaces.Lannetec.IVOK.DB_GetValue
            Return Nothing
        End Function


        ''' <summary>
        ''' The DB_SetValue overloads split the same way, by fieldIndex versus fieldName. Both
        ''' return 0 without keeping value, so a following DB_GetValue still gives Nothing.
        ''' </summary>
        Public Function DB_SetValue(ByVal dbConnection As String, ByVal recordIndex As Integer, ByVal fieldIndex As Integer, ByVal value As Object) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetValue, FB_Interfaces.Lannetec.IVOK.DB_SetValue
            Return 0
        End Function


        Public Function DB_SetValue(ByVal dbConnection As String, ByVal recordIndex As Integer, ByVal fieldName As String, ByVal value As Object) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetValue, FB_Interfaces.Lannetec.IVOK.DB_SetValue
            Return 0
        End Function


        ''' <summary>
        ''' Since this reports 0 records, a script loop For i = 0 To count - 1 becomes For i = 0 To
        ''' -1 and runs zero times.
        ''' </summary>
        Public Function DB_GetRecordCount(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetRecordCount, FB_Interfaces.Lannetec.IVOK.DB_GetRecordCount
            Return 0
        End Function


        ''' <summary>
        ''' Returns a field count of 0 for every connection, so loops over fields likewise run zero
        ''' times.
        ''' </summary>
        Public Function DB_GetFieldCount(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetFieldCount, FB_Interfaces.Lannetec.IVOK.DB_GetFieldCount
            Return 0
        End Function


        Public Function DB_GetCurrentRecordIndex(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetCurrentRecordIndex, FB_Interfaces.Lannetec.IVOK.DB_GetCurrentRecordIndex
            Return 0
        End Function


        ''' <summary>
        ''' Returns 0 for any NewIndexPointer, whether negative or past the end, and
        ''' DB_GetCurrentRecordIndex still returns 0 afterwards.
        ''' </summary>
        Public Function DB_SetCurrentRecordIndex(ByVal dbConnection As String, ByVal NewIndexPointer As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetCurrentRecordIndex, FB_Interfaces.Lannetec.IVOK.DB_SetCurrentRecordIndex
            Return 0
        End Function


        ''' <summary>
        ''' Returns Nothing, not an empty array, so callers must check for Nothing before reading
        ''' Length or iterating. DB_GetFieldTypes and DB_GetDBConnections behave the same way.
        ''' </summary>
        Public Function DB_GetFieldNames(ByVal dbConnection As String) As String() Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetFieldNames, FB_Interfaces.Lannetec.IVOK.DB_GetFieldNames
            Return Nothing
        End Function

        Public Function DB_ClearTable(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_ClearTable, FB_Interfaces.Lannetec.IVOK.DB_ClearTable
            Return 0
        End Function


        ''' <summary>
        ''' Omitted optional arguments default to rowHeight 20, rowHeaderWidth 30, columnWidth 50,
        ''' fontName "", and fontSize, alignment and fontStyle 0. The result is 0 in every case.
        ''' </summary>
        Public Function DB_ShowTable(ByVal dbConnection As String, ByVal fieldNr As Integer, Optional ByVal rowHeight As Integer = 20, Optional ByVal rowHeaderWidth As Integer = 30, Optional ByVal columnWidth As Integer = 50, Optional ByVal fontName As String = "", Optional ByVal fontSize As Integer = 0, Optional ByVal alignment As Integer = 0, Optional ByVal fontStyle As Integer = 0) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_ShowTable, FB_Interfaces.Lannetec.IVOK.DB_ShowTable
            Return 0
        End Function

        ''' <summary>
        ''' Has the same signature and result as DB_ShowTable but no Implements clause. It is
        ''' therefore reachable only through the class type, not through either IVOK interface.
        ''' </summary>
        Public Function DG_DB_ShowTable(ByVal dbConnection As String, ByVal fieldNr As Integer, Optional ByVal rowHeight As Integer = 20, Optional ByVal rowHeaderWidth As Integer = 30, Optional ByVal columnWidth As Integer = 50, Optional ByVal fontName As String = "", Optional ByVal fontSize As Integer = 0, Optional ByVal alignment As Integer = 0, Optional ByVal fontStyle As Integer = 0) As Integer
            Return 0
        End Function

        ''' <summary>
        ''' The command text is neither parsed nor run, and the result is 0 for any SQL string.
        ''' </summary>
        Public Function DB_Execute(ByVal dbConnection As String, ByVal command As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Execute, FB_Interfaces.Lannetec.IVOK.DB_Execute
            Return 0
        End Function


        Public Function DB_GetTable(ByVal dbConnection As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetTable, FB_Interfaces.Lannetec.IVOK.DB_GetTable
            Return Nothing
        End Function


        Public Function DB_GetDatabase(ByVal dbConnection As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetDatabase, FB_Interfaces.Lannetec.IVOK.DB_GetDatabase
            Return Nothing
        End Function


        Public Function DB_GetFieldTypes(ByVal dbConnection As String) As String() Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetFieldTypes, FB_Interfaces.Lannetec.IVOK.DB_GetFieldTypes
            Return Nothing
        End Function

        Public Function DB_GetDBConnections() As String() Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetDBConnections, FB_Interfaces.Lannetec.IVOK.DB_GetDBConnections
            Return Nothing
        End Function


        Public Function DB_GetSelectString(ByVal dbConnection As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.DB_GetSelectString, FB_Interfaces.Lannetec.IVOK.DB_GetSelectString
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns 0 and keeps nothing, so DB_GetSelectString still returns Nothing afterwards.
        ''' </summary>
        Public Function DB_SetSelectString(ByVal dbConnection As String, ByVal selectString As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetSelectString, FB_Interfaces.Lannetec.IVOK.DB_SetSelectString
            Return 0
        End Function

        ''' <summary>
        ''' Returns 0 for any tableName, and DB_GetTable continues to return Nothing.
        ''' </summary>
        Public Function DB_SetTable(ByVal dbConnection As String, ByVal tableName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetTable, FB_Interfaces.Lannetec.IVOK.DB_SetTable
            Return 0
        End Function


        Public Function DB_IsActive(ByVal dbConnection As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_IsActive, FB_Interfaces.Lannetec.IVOK.DB_IsActive
            Return 0
        End Function

        ''' <summary>
        ''' Private, so scripts cannot reach it; it returns Nothing for any connectionName.
        ''' </summary>
        Private Function GetConnection(ByVal connectionName As String) As DBConnection
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns 0 and keeps neither statusNr nor statusText.
        ''' </summary>
        Public Function DB_SetStatus(ByVal dbConnection As String, ByVal statusNr As Integer, ByVal statusText As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_SetStatus, FB_Interfaces.Lannetec.IVOK.DB_SetStatus
            Return 0
        End Function

        ''' <summary>
        ''' Has no Implements clause. statusNr and statusText are ByRef but never assigned, so they
        ''' keep whatever the caller passed in while 0 is returned.
        ''' </summary>
        Public Function DB_GetStatus(ByVal dbConnection As String, ByRef statusNr As Integer, ByRef statusText As String) As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Private; returns Nothing whether or not an SQL string is supplied.
        ''' </summary>
        Private Function DB_Export_StringArray(ByVal dbConnection As String, Optional ByVal SQL As String = "") As String(,)
            Return Nothing
        End Function

        ''' <summary>
        ''' Private; returns Nothing for any combination of SQL and flag.
        ''' </summary>
        Private Function QueryStringArray(ByVal dbConnection As String, Optional ByVal SQL As String = "", Optional ByVal flag As Boolean = False) As String(,)
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns 0 without touching Filename; when SQL is omitted it defaults to an empty string.
        ''' </summary>
        Public Function DB_Export_CSV(ByVal dbConnection As String, ByVal Filename As String, Optional ByVal SQL As String = "") As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Export_CSV, FB_Interfaces.Lannetec.IVOK.DB_Export_CSV
            Return 0
        End Function


        ''' <summary>
        ''' Both SQL and TableName default to empty strings when omitted, and the result is 0.
        ''' </summary>
        Public Function DB_Export_XLSX(ByVal dbConnection As String, ByVal Filename As String, Optional ByVal SQL As String = "", Optional ByVal TableName As String = "") As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DB_Export_XLSX, FB_Interfaces.Lannetec.IVOK.DB_Export_XLSX
            Return 0
        End Function

        REM LDAP Functions:
        Public Function GetLDAPUsers(ByVal domain As String) As String() Implements ScriptingInterfaces.Lannetec.IVOK.GetLDAPUsers, FB_Interfaces.Lannetec.IVOK.GetLDAPUsers
            Return Nothing
        End Function

        Public Function VerifyLDAPUser(ByVal domain As String, ByVal user As String, ByVal pwd As String) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.VerifyLDAPUser, FB_Interfaces.Lannetec.IVOK.VerifyLDAPUser
            ' An empty or Nothing user or password returns False before any directory contact, so
            ' blank credentials are never passed to DirectoryEntry as the proof of identity.
            If String.IsNullOrEmpty(user) OrElse String.IsNullOrEmpty(pwd) Then Return False
            Try
                ' AuthenticationTypes.Secure makes the bind use Windows negotiated authentication
                ' instead of a plain simple bind. Using disposes the entry on both the success
                ' path and the exception path.
                Using entry As New DirectoryEntry("LDAP://" & domain, user, pwd, AuthenticationTypes.Secure)
                    ' DirectoryEntry connects lazily, so reading NativeObject is what forces the
                    ' bind; the value itself is discarded. A rejected password or an unreachable
                    ' server throws here.
                    Dim native As Object = entry.NativeObject
                End Using
                ' Reached only when reading NativeObject above did not throw.
                Return True
            Catch ex As Exception
                ' Every exception collapses to False: bad credentials, an unknown domain and a
                ' network fault alike. The caller cannot tell these causes apart.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing for any domain, user and password; no directory contact is made.
        ''' </summary>
        Public Function GetLDAPGroups(ByVal domain As String, ByVal user As String, ByVal pwd As String) As String() Implements ScriptingInterfaces.Lannetec.IVOK.GetLDAPGroups, FB_Interfaces.Lannetec.IVOK.GetLDAPGroups
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing whatever attribute name is asked for.
        ''' </summary>
        Public Function GetLDAP_UserAttr(ByVal domain As String, ByVal user As String, ByVal pwd As String, ByVal attr As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetLDAP_UserAttr, FB_Interfaces.Lannetec.IVOK.GetLDAP_UserAttr
            Return Nothing
        End Function

        ''' <summary>
        ''' Has no Implements clause, so only code holding the class type can call it; it returns
        ''' Nothing.
        ''' </summary>
        Public Function GetLDAPFullUserName(ByVal domain As String, ByVal user As String, ByVal pwd As String) As String
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns True but never assigns the five ByRef values. id, startX, startY, endX and endY
        ''' therefore keep the values the caller passed in.
        ''' </summary>
        Public Function GetLastGestureInformation(ByRef id As Integer, ByRef startX As Integer, ByRef startY As Integer, ByRef endX As Integer, ByRef endY As Integer) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Named with ARRAY in capitals, which still binds to the interfaces'
        ''' Write_Offset_GR_PV_Array because Visual Basic names are case-insensitive. The body
        ''' stores none of the three values.
        ''' </summary>
        Public Sub Write_Offset_GR_PV_ARRAY(ByVal Value_GR As Integer, ByVal Value_pv As Integer, ByVal Value_Array As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.Write_Offset_GR_PV_Array, FB_Interfaces.Lannetec.IVOK.Write_Offset_GR_PV_Array
        End Sub

        ''' <summary>
        ''' Discards Value; Remote2 and Remote3 below behave the same way.
        ''' </summary>
        Public Sub Write_Offset_Remote1(ByVal Value As String) Implements ScriptingInterfaces.Lannetec.IVOK.Write_Offset_Remote1, FB_Interfaces.Lannetec.IVOK.Write_Offset_Remote1
        End Sub

        Public Sub Write_Offset_Remote2(ByVal Value As String) Implements ScriptingInterfaces.Lannetec.IVOK.Write_Offset_Remote2, FB_Interfaces.Lannetec.IVOK.Write_Offset_Remote2
        End Sub

        Public Sub Write_Offset_Remote3(ByVal Value As String) Implements ScriptingInterfaces.Lannetec.IVOK.Write_Offset_Remote3, FB_Interfaces.Lannetec.IVOK.Write_Offset_Remote3
        End Sub

        ''' <summary>
        ''' Returns 0 whatever was last passed to Write_Offset_GR_PV_ARRAY, since that Sub keeps
        ''' nothing. Read_Offset_PV and Read_Offset_Array also return 0.
        ''' </summary>
        Public Function Read_Offset_GR() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.Read_Offset_GR, FB_Interfaces.Lannetec.IVOK.Read_Offset_GR
            Return 0
        End Function

        Public Function Read_Offset_PV() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.Read_Offset_PV, FB_Interfaces.Lannetec.IVOK.Read_Offset_PV
            Return 0
        End Function

        Public Function Read_Offset_Array() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.Read_Offset_Array, FB_Interfaces.Lannetec.IVOK.Read_Offset_Array
            Return 0
        End Function

        ''' <summary>
        ''' Returns Nothing even after Write_Offset_Remote1 has been given a value.
        ''' Read_Offset_Remote2 and Read_Offset_Remote3 behave the same way.
        ''' </summary>
        Public Function Read_Offset_Remote1() As String Implements ScriptingInterfaces.Lannetec.IVOK.Read_Offset_Remote1, FB_Interfaces.Lannetec.IVOK.Read_Offset_Remote1
            Return Nothing
        End Function

        Public Function Read_Offset_Remote2() As String Implements ScriptingInterfaces.Lannetec.IVOK.Read_Offset_Remote2, FB_Interfaces.Lannetec.IVOK.Read_Offset_Remote2
            Return Nothing
        End Function

        Public Function Read_Offset_Remote3() As String Implements ScriptingInterfaces.Lannetec.IVOK.Read_Offset_Remote3, FB_Interfaces.Lannetec.IVOK.Read_Offset_Remote3
            Return Nothing
        End Function
    End Class
End Class
