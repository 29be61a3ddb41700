' Handles errors by optionally writing an XML log entry, showing a message box and ending the
' process with exit code 1, in that order. FehlerBehandeln and FehlerBehandelnEx both pass through
' LoggeFehler, which reads the shared Logging flag and maximum size. LoggeFehler rotates
' Logfiles\Errorlog.xml under the current directory once it reaches that size, then hands six
' escaped XML fragments to CXmlFile.Schreiben. CFehlerVariablen gathers name/value pairs that are
' logged in the order they were added.
Imports pb = CALROZO
Imports System.Xml
Imports System.IO
Imports CALROZO.R_Ereignisprotokoll

Public Class CLDComparer
    Implements IComparer
    ''' <summary>
    ''' Returns 0 for every pair, so any two objects compare as equal.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return 0
    End Function
End Class
Public Class CFehlerVariablen
    ''' <summary>
    ''' The queue keeps insertion order and allows duplicate names, so LoggeFehler emits one
    ''' Variable element per call of VariableHinzufügen, oldest first.
    ''' </summary>
    Public Variablen As New Queue

    Public Structure Variable
        Dim Name As String
        Dim Wert As String
    End Structure

    Public Sub VariableHinzufügen(ByVal Name As String, ByVal Wert As Object)
        Dim ObjVar As New Variable
        ObjVar.Name = Name
        ' A Wert of Nothing is stored as an empty string.
        ObjVar.Wert = If(Wert Is Nothing, "", Wert.ToString)
        Variablen.Enqueue(ObjVar)
    End Sub
End Class
Public Class CFehlerBehandlung

    Protected Shared m_Logging As Boolean = False
    ''' <summary>
    ''' Default of 51200 bytes. Zero or a negative value turns off logging in both handlers and in
    ''' LoggeFehler, whatever Logging says.
    ''' </summary>
    Protected Shared m_MaxLogLen As Long = 51200
    ''' <summary>
    ''' Bestimmt,ob in einer Logdatei Fehlermeldungen protokolliert werden
    ''' </summary>
    Shared Property Logging() As Boolean
        Get
            Return m_Logging
        End Get
        Set(ByVal value As Boolean)
            m_Logging = value
        End Set
    End Property
    ''' <summary>
    ''' Die Maximale Größe der Logdatei in Bytes
    ''' </summary>
    Shared Property LogdateiGröße() As Long
        Get
            Return m_MaxLogLen
        End Get
        Set(ByVal value As Long)
            m_MaxLogLen = value
        End Set
    End Property

    Public Shared Sub FehlerBehandeln(ByVal Fehler As Exception, ByVal Modul As String, ByVal Variablen As CFehlerVariablen, ByVal MsgBox As Boolean, ByVal AnwendungSchließen As Boolean)
        ' Logging is skipped unless the flag is set and the size limit is positive.
        If Logging And m_MaxLogLen > 0 Then
            LoggeFehler(Fehler.ToString, If(Fehler.InnerException Is Nothing, "", Fehler.InnerException.ToString), Modul, Variablen)
        End If
        If MsgBox Then
            ' The inner exception text is used as the dialog caption, and the call blocks until
            ' the user closes the dialog.
            System.Windows.Forms.MessageBox.Show(Fehler.Message, If(Fehler.InnerException Is Nothing, "", Fehler.InnerException.ToString), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If
        If AnwendungSchließen Then
            ' This runs only after logging and the dialog have finished, so the entry is written
            ' before the process ends with code 1.
            Environment.Exit(1)
        End If
    End Sub

    Public Shared Sub FehlerBehandelnEx(ByVal strInnerEx As String, ByVal Modul As String, ByVal MsgBox As Boolean, ByVal AnwendungSchließen As Boolean)
        If Logging And m_MaxLogLen > 0 Then
            ' Nothing as the inner text gives an empty InnererFehler element.
            LoggeFehler(strInnerEx, Nothing, Modul, Nothing)
        End If
        If MsgBox Then
            System.Windows.Forms.MessageBox.Show(strInnerEx, "", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If
        If AnwendungSchließen Then
            Environment.Exit(1)
        End If
    End Sub

    Protected Shared Sub LoggeFehler(ByVal strBaseEx As String, ByVal strInnerEx As String, ByVal Modul As String, ByVal Vars As CFehlerVariablen)
        If m_MaxLogLen > 0 Then
            If IO.File.Exists(IO.Directory.GetCurrentDirectory & "\Logfiles\Errorlog.xml") Then
                ' The check uses >=, so at the default limit a file of exactly 51200 bytes is
                ' already copied to a timestamped name. Because the parts are not zero-padded,
                ' 9:05:03 gives 9_5_3.
                If FileLen(IO.Directory.GetCurrentDirectory & "\Logfiles\Errorlog.xml") >= m_MaxLogLen Then
                    CRDatei.Kopieren(IO.Directory.GetCurrentDirectory & "\Logfiles\Errorlog.xml",
                                     Now.Year & "_" & Now.Month & "_" & Now.Day & "_" & Now.Hour & "_" &
                                     Now.Minute & "_" & Now.Second & "_" & "Errorlog.xml")
                    CRDatei.Löschen(IO.Directory.GetCurrentDirectory & "\Logfiles\Errorlog.xml")
                End If
            Else
                Dim objXRS As New CXmlFile
            End If
            Dim objXRS1 As New CXmlFile
            ' Indices 0 to 5 hold, in this order, the marker, date, module, exception, inner error
            ' and variables fragments.
            Dim xmlStrArr(0 To 5), xmlString As String
            xmlString = ""
            xmlStrArr(0) = "<CFehlerBehandlung>Eintrag der Loggingfunktion</CFehlerBehandlung>"
            xmlStrArr(1) =
                "<Datum>" & Now.Day & "." & Now.Month & "." & Now.Year & "  " & Now.Hour & ":" & Now.Minute & ":" &
                Now.Second & "</Datum>"
            ' Escape turns characters such as < and & into entities, so module and exception text
            ' cannot break the XML.
            xmlStrArr(2) = "<Modul>" & System.Security.SecurityElement.Escape(Modul) & "</Modul>"
            xmlStrArr(3) = "<Ausnahmefehler>" & System.Security.SecurityElement.Escape(strBaseEx) & "</Ausnahmefehler>"
            xmlStrArr(4) = "<InnererFehler>" & System.Security.SecurityElement.Escape(strInnerEx) & "</InnererFehler>"
            If Vars IsNot Nothing Then
                Dim Enumerator As IEnumerator = Vars.Variablen.GetEnumerator()
                While (Enumerator.MoveNext())
                    ' Escape also encodes the apostrophe, which matters here because the Name
                    ' attribute is quoted with single quotes.
                    xmlString &= "<Variable Name='" & System.Security.SecurityElement.Escape(DirectCast(Enumerator.Current, pb.CFehlerVariablen.Variable).Name) &
                                "'>" & System.Security.SecurityElement.Escape(DirectCast(Enumerator.Current, pb.CFehlerVariablen.Variable).Wert) & "</Variable>"
                End While
            End If
            xmlString = xmlString.TrimEnd(",")
            xmlStrArr(5) = "<Variablen>" & xmlString & "</Variablen>"
            objXRS1.Schreiben(xmlStrArr)
        End If
    End Sub
End Class
