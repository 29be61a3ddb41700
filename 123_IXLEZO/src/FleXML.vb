' Builds command frames for the panel. Each public Get_* method picks a command number,
' Get_XML_CMD_String writes a FLEXML_CMD element carrying the stored username and password with
' one command child, and GetXMLByteBuffer prefixes that body with a FLEXML header holding its
' UTF-8 length and CRC. The result is a UTF-8 byte array of header, NUL, body, NUL. The
' credentials are read at build time, so a change to Panel_Username or Panel_Password affects only
' frames built afterwards. Build failures are caught rather than thrown: a failed body yields an
' empty string and a failed frame yields Nothing.
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class FleXML
    Private User As String
    Private PW As String

    Public Property Panel_Username() As String
        Get
            Return User
        End Get
        Set(value As String)
            User = value
        End Set
    End Property

    Public Property Panel_Password() As String
        Get
            Return PW
        End Get
        Set(value As String)
            PW = value
        End Set
    End Property

    Public Sub New(ByVal PUser As String, ByVal PPW As String)
        Me.Panel_Username = PUser
        Me.Panel_Password = PPW
    End Sub

    Private Function GetXMLByteBuffer(ByVal XMLData As String) As Byte()
        Try
            ' Length is counted in UTF-8 encoded bytes of the body.
            Dim XMLLEN As Integer = System.Text.Encoding.UTF8.GetByteCount(XMLData)
            ' The CRC covers only the body's UTF-8 bytes, not the header or the NUL terminators,
            ' which matches the byte count used for XML_LEN.
            Dim CRC As String = CalculateCRC(XMLData)
            ' Example: a body of 118 ASCII characters plus one é is 120 bytes, so XML_CLEN and
            ' XML_LEN are both 120. XML_COMPRESS, BIN_LEN and BIN_CRC are fixed at 0, so the frame
            ' declares an uncompressed body with no binary part.
            Dim XMLHEADER As String = "<FLEXML XML_COMPRESS=" & ControlChars.Quote & (0) & ControlChars.Quote & " XML_CLEN=" & ControlChars.Quote & (XMLLEN) & ControlChars.Quote & " XML_LEN=" & ControlChars.Quote & (XMLLEN) & ControlChars.Quote & " XML_CRC=" & ControlChars.Quote & (CRC) & ControlChars.Quote & " BIN_LEN=" & ControlChars.Quote & (0) & ControlChars.Quote & " BIN_CRC=" & ControlChars.Quote & (0) & ControlChars.Quote & "/>"
            ' Convert the DATA To a byte array.            
            Dim Complete As String = XMLHEADER & ControlChars.NullChar & XMLData & ControlChars.NullChar
            ' The two NULs delimit header and body. They are encoded along with everything else,
            ' so each adds one byte to the array, but neither is counted in XML_LEN.
            Return System.Text.Encoding.UTF8.GetBytes(Complete)
        Catch ex As Exception
        End Try
        ' Reached only when building the frame threw, and the Get_* methods pass this Nothing
        ' straight to their callers.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the checksum as decimal text, so a CRC value of 255 becomes "255", the form the
    ''' header's XML_CRC attribute carries.
    ''' </summary>
    Private Function CalculateCRC(ByVal xmlData As String) As String
        Dim xdars As Byte() = System.Text.Encoding.UTF8.GetBytes(xmlData)
        Return Crc32.ComputeChecksum(xdars).ToString()
    End Function

    ''' <summary>
    ''' Creates and returns an XML Buffer for the FleXML CMD (Get Panel Summary)
    ''' </summary>
    ''' <returns>Byte Array ready for network transmission to the panel</returns>
    Public Function Get_Panel_Summary() As Byte()
        Try
            ' Command 0 takes no ID, so its element is written without attributes.
            Dim CMD As String = Get_XML_CMD_String(0)
            Return GetXMLByteBuffer(CMD)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an XML Command>
    ''' </summary>
    ''' <param name="ID">The Area ID/Index where 0 = All. The value of ID is directly related to the area index on the panel. EG: ID 1 = Area 1 Etc. </param>
    ''' <returns>Byte Array Ready for network transmission to the panel</returns>
    Public Function Get_Area_Status(Optional ByVal ID As Integer = 0) As Byte()
        Try
            ' ID is boxed as Integer, so Get_XML_CMD_String takes its typed branch and writes the
            ' value unchanged. Negative or out-of-range IDs are not checked here.
            Dim CMD As String = Get_XML_CMD_String(1, ID)
            Return GetXMLByteBuffer(CMD)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same pattern as Get_Area_Status using command 2, which writes ZONE_ID.
    ''' Get_Door_Status uses 3 with DOOR_ID and Get_MG_Status uses 4 with MG_ID.
    ''' </summary>
    Public Function Get_Zone_Status(Optional ByVal ID As Integer = 0) As Byte()
        Try
            Dim CMD As String = Get_XML_CMD_String(2, ID)
            Return GetXMLByteBuffer(CMD)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Function Get_Door_Status(Optional ByVal ID As Integer = 0) As Byte()
        Try
            Dim CMD As String = Get_XML_CMD_String(3, ID)
            Return GetXMLByteBuffer(CMD)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Function Get_MG_Status(Optional ByVal ID As Integer = 0) As Byte()
        Try
            Dim CMD As String = Get_XML_CMD_String(4, ID)
            Return GetXMLByteBuffer(CMD)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the command body as a string by writing elements directly with an XmlWriter rather
    ''' than serializing an object. Command_No selects the child element (0 summary, 1 area, 2 zone,
    ''' 3 door, 4 MG), and any other number leaves FLEXML_CMD with no child. Example for ID 2 on
    ''' command 1 with user u and password p: &lt;FLEXML_CMD VER="1.0" PANEL_USERNAME="u"
    ''' PANEL_PASSWORD="p"&gt;&lt;CMD_GET_AREA_STATUS AREA_ID="2" /&gt;&lt;/FLEXML_CMD&gt;.
    ''' </summary>
    Private Function Get_XML_CMD_String(ByVal Command_No As Integer, Optional ByVal commandVar As Object = 0) As String
        Try
            Dim xmlOutput As String = ""
            ' Configure the Namespace
            Dim xns As XmlSerializerNamespaces = New XmlSerializerNamespaces()
            xns.Add("", "")

            Dim xset As XmlWriterSettings = New XmlWriterSettings()

            ' Without this the body would start with an XML declaration, which would then be
            ' counted in XML_LEN and the CRC.
            xset.OmitXmlDeclaration = True

            ' Do the actual serialization
            Using sw As StringWriter = New StringWriter()

                Using writer As XmlWriter = XmlWriter.Create(sw, xset)
                    writer.WriteStartElement("FLEXML_CMD")
                    writer.WriteAttributeString("VER", "1.0")
                    writer.WriteAttributeString("PANEL_USERNAME", User)
                    writer.WriteAttributeString("PANEL_PASSWORD", PW)

                    Select Case Command_No
                        Case 0
                            writer.WriteElementString("CMD_GET_PANEL_SUMMARY", "")
                        Case 1
                            ' A boxed Integer is written as given, and any other type falls back
                            ' to ID 0.
                            If commandVar.GetType Is GetType(Integer) = True = True Then
                                writer.WriteStartElement("CMD_GET_AREA_STATUS")
                                writer.WriteAttributeString("AREA_ID", CInt(commandVar))
                                writer.WriteEndElement()
                            Else
                                writer.WriteStartElement("CMD_GET_AREA_STATUS", "")
                                writer.WriteAttributeString("AREA_ID", 0)
                                writer.WriteEndElement()
                            End If
                        Case 2
                            If commandVar.GetType Is GetType(Integer) = True = True Then
                                writer.WriteStartElement("CMD_GET_ZONE_STATUS")
                                writer.WriteAttributeString("ZONE_ID", CInt(commandVar))
                                writer.WriteEndElement()
                            Else
                                writer.WriteStartElement("CMD_GET_ZONE_STATUS", "")
                                writer.WriteAttributeString("ZONE_ID", 0)
                                writer.WriteEndElement()
                            End If
                        Case 3
                            If commandVar.GetType Is GetType(Integer) = True = True Then
                                writer.WriteStartElement("CMD_GET_DOOR_STATUS")
                                writer.WriteAttributeString("DOOR_ID", CInt(commandVar))
                                writer.WriteEndElement()
                            Else
                                writer.WriteStartElement("CMD_GET_DOOR_STATUS")
                                writer.WriteAttributeString("DOOR_ID", 0)
                                writer.WriteEndElement()
                            End If
                        Case 4
                            If commandVar.GetType Is GetType(Integer) = True = True Then
                                writer.WriteStartElement("CMD_GET_MG_STATUS")
                                writer.WriteAttributeString("MG_ID", CInt(commandVar))
                                writer.WriteEndElement()
                            Else
                                writer.WriteStartElement("CMD_GET_MG_STATUS")
                                writer.WriteAttributeString("MG_ID", 0)
                                writer.WriteEndElement()
                            End If
                    End Select
                    ' Closes FLEXML_CMD; each command branch has already closed its own child
                    ' element.
                    writer.WriteEndElement()
                    ' The writer is still open inside its Using block, so its buffered output must
                    ' be flushed before the StringWriter is read, or the string could be cut
                    ' short.
                    writer.Flush()
                    xmlOutput = sw.ToString()
                End Using
            End Using
            Return xmlOutput
        Catch ex As Exception
        End Try
        ' Returned if writing threw. GetXMLByteBuffer still wraps it, giving a frame whose body is
        ' empty and whose XML_LEN is 0.
        Return ""
    End Function
End Class
