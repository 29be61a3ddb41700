Imports System.IO
''' <summary>
''' Holds name-value pairs that are written with one error log entry. LoggeFehler dequeues them, so
''' each pair is written only once.
''' </summary>
Public Class CFehlerVariablen
    'This structure enables you to make name-value pairs.
    Public Structure Variable
        Public Name As String
        Public Wert As String
    End Structure

    'Create a new version of the Queue class and name it Variablen
    Public Variablen As New Queue

    Public Sub VariableHinzufügen(ByVal Name As String, ByVal Wert As Object)
        ' Nothing gives a Variable with empty fields. Wert stays Nothing if both the conversion
        ' and the type lookup fail.
        Dim tmpVar As CFehlerVariablen.Variable = Nothing
        tmpVar.Name = Name
        Try
            ' Values with no string conversion are stored by their type name instead.
            tmpVar.Wert = CStr(Wert)
        Catch
            If Not Wert Is Nothing Then
                tmpVar.Wert = "Object: " + Wert.GetType().ToString()
            End If
        End Try

        ' This is the same lock LoggeFehler takes while it empties the queue.
        SyncLock Variablen
            Variablen.Enqueue(tmpVar)
        End SyncLock
    End Sub

End Class

Public Class CFehlerBehandlung
    ''' <summary>
    ''' No log file is written until Logging is set to True.
    ''' </summary>
    Protected Shared m_Logging As Boolean = False
    ''' <summary>
    ''' 51200 = 50 × 1024 bytes.
    ''' </summary>
    Protected Shared m_MaxLogLen As Long = 51200 ' 50Kbytes

    Public Shared Property Logging() As Boolean
        Get
            Return m_Logging
        End Get
        Set(ByVal Value As Boolean)
            m_Logging = Value
        End Set
    End Property

    ''' <summary>
    ''' The limit is in bytes. It is checked against the file length after each entry is written.
    ''' </summary>
    Public Shared Property LogdateiGröße() As Long
        Get
            Logdateigröße = m_MaxLogLen
        End Get
        Set(ByVal Value As Long)
            m_MaxLogLen = Value
        End Set
    End Property


    ''' <summary>
    ''' Logs the error if Logging is on, then optionally shows a localized message box.
    ''' </summary>
    Public Shared Sub FehlerBehandeln(ByVal Fehler As Exception, ByVal Modul As String, ByVal Variablen As CFehlerVariablen, ByVal MsgBox As Boolean, ByVal AnwendungSchließen As Boolean)
        Dim strBaseEx, strInnerEx As String

        'get error messages
        strBaseEx = ""
        strInnerEx = ""
        Try
            If Fehler.InnerException IsNot Nothing Then
                strInnerEx = Fehler.InnerException.Message
            End If
            ' This is the innermost message. strInnerEx holds only the direct inner message.
            strBaseEx = Fehler.GetBaseException.Message

            'log 
            If m_Logging = True Then
                Call LoggeFehler(strBaseEx, strInnerEx, Modul, Variablen)
            End If

            'If we have a box to display to the end user then display it
            If MsgBox = True Then
                ' Benutzermeldung ausgeben
                System.Windows.Forms.MessageBox.Show( _
                    sLocale(13) + ": " + Fehler.Message, _
                    sLocale(13), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Catch
            ' Benutzermeldung ausgeben
            System.Windows.Forms.MessageBox.Show( _
                sLocale(14), _
                sLocale(13), _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally
            'Check if we need to close out the app
            If AnwendungSchließen = True Then
            End If
        End Try
    End Sub

    ''' <summary>
    ''' strBaseEx is always empty here. Variablen is never assigned, so no variables are logged.
    ''' </summary>
    Public Shared Sub FehlerBehandelnEx(ByVal strInnerEx As String, ByVal Modul As String, ByVal MsgBox As Boolean, ByVal AnwendungSchließen As Boolean)
        Dim strBaseEx As String
        Dim Variablen As CFehlerVariablen

        'get error messages
        strBaseEx = ""
        Try
            'log 
            If m_Logging = True Then
                Call LoggeFehler(strBaseEx, strInnerEx, Modul, Variablen)
            End If

            'If we have a box to display to the end user then display it
            If MsgBox = True Then
                ' Benutzermeldung ausgeben
                System.Windows.Forms.MessageBox.Show( _
                    sLocale(13) + ": " + strInnerEx, _
                    sLocale(13), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Catch
            ' Benutzermeldung ausgeben
            System.Windows.Forms.MessageBox.Show( _
                sLocale(14), _
                sLocale(13), _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally
            'Check if we need to close out the app
            If AnwendungSchließen = True Then
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Appends one entry to ErrLog.txt beside the executing module. Every error is swallowed, so
    ''' logging never raises.
    ''' </summary>
    Protected Shared Sub LoggeFehler(ByVal strBaseEx As String, ByVal strInnerEx As String, ByVal Modul As String, ByVal Vars As CFehlerVariablen)
        Dim strAssemblyPath As String
        Dim strDirName As String = ""
        Dim strFileName As String = ""
        Dim fsLogfile As FileStream = Nothing
        Dim tw As TextWriter = Nothing
        Dim i As Integer
        Dim aVar As CFehlerVariablen.Variable
        Dim fiError As FileInfo

        Try

            strAssemblyPath = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName
            strDirName = System.IO.Path.GetDirectoryName(strAssemblyPath)
            ' GetDirectoryName usually returns no trailing backslash, so one is added before
            ' joining the name.
            If Not strDirName.EndsWith("\") Then strDirName = strDirName & "\"

            strFileName = strDirName & "ErrLog.txt"

            'check if the file exists so we know to create it or not
            If File.Exists(strFileName) = False Then

                'create the file 
                tw = File.CreateText(strFileName)
            Else
                'If the file exists then open it
                tw = File.AppendText(strFileName)
            End If

            'log the cause of the exception and any variables
            tw.WriteLine("*** " + DateTime.Now.ToString + " ***")
            tw.WriteLine("Modul: " + Modul)
            tw.WriteLine("Basis: " + strBaseEx)
            tw.WriteLine("Inner: " + strInnerEx)

            If Vars IsNot Nothing Then
                SyncLock Vars.Variablen
                    For i = 0 To Vars.Variablen.Count - 1
                        ' The count is read once when the loop starts. Each entry is consumed as
                        ' it is written.
                        aVar = CType(Vars.Variablen.Dequeue(), CFehlerVariablen.Variable)
                        Try
                            ' Entries without a name are skipped.
                            If (aVar.Name IsNot Nothing) Then
                                If (aVar.Wert Is Nothing) Then
                                    tw.WriteLine("Variable: " + aVar.Name + ", NULL")
                                Else
                                    tw.WriteLine("Variable: " + aVar.Name + ", " + aVar.Wert)
                                End If
                            End If
                        Catch
                            tw.WriteLine("Variable: " + aVar.Name + ", Wert: Fehler bei Typumwandlung")
                        End Try
                    Next
                End SyncLock
            End If

            tw.WriteLine()

            'close the stream
            tw.Close()

            'Now that we are done check for the size of the new file and see if it
            'is larger than the maximum.  If it is, we will truncate it
            Try
                fiError = New FileInfo(strFileName)

                ' Past the limit the file is cut to zero length. This drops every entry, including
                ' the one just written.
                If fiError.Length > m_MaxLogLen Then
                    fsLogfile = New FileStream(fiError.FullName, FileMode.Truncate)
                End If
            Catch ex As Exception
                ' Ok
            End Try


        Catch ex As Exception
            ' Ok
        Finally
            'clean up
            If (tw IsNot Nothing) Then tw.Close()
            If (fsLogfile IsNot Nothing) Then fsLogfile.Close()
        End Try
    End Sub
End Class
