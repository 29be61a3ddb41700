' Declares the XmlSerializer shapes for the panel's FleXML traffic: the FLEXML header written
' ahead of an XML body, the FLEXML_REPLY document with one optional reply per status query, the
' per-item status records those replies carry, and the EVENT record. Every scalar maps to an XML
' attribute and every list to repeated child elements, so deserializing a reply fills a tree of
' these objects for the event-argument classes to pass on. Integer fields take 0 when their
' attribute is absent and string fields stay Nothing. A non-numeric value in an Integer attribute
' makes deserialization fail.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Mirrors the attributes GetXMLByteBuffer writes into the outgoing header, and the attribute order
''' in the XML need not match the field order here. XMLCRC and BINCRC are strings because the header
''' carries the checksum as the decimal text of a UInt32.
''' </summary>
<XmlRoot("FLEXML")>
Public Class FLEXML_Header
    <XmlAttribute("XML_COMPRESS")>
    Public XMLCOMPRESS As String
    ''' <summary>
    ''' XML_CLEN and XML_LEN are byte counts, and the sender shown writes the same value into both
    ''' because XML_COMPRESS is 0.
    ''' </summary>
    <XmlAttribute("XML_CLEN")>
    Public XMLCLEN As Integer
    <XmlAttribute("XML_LEN")>
    Public XMLLEN As Integer
    <XmlAttribute("BIN_LEN")>
    Public BINLEN As Integer
    <XmlAttribute("XML_CRC")>
    Public XMLCRC As String
    <XmlAttribute("BIN_CRC")>
    Public BINCRC As String
End Class

''' <summary>
''' Root of a reply document. Each REPLY_GET_* element is optional and its field stays Nothing when
''' the element is absent, so readers must check which of the four is set.
''' </summary>
<XmlRoot("FLEXML_REPLY")>
Public Class FLEXMLREPLY
    <XmlElement("REPLY_GET_AREA_STATUS")>
    Public REPLY_GET_AREA_STATUS As REPLYGETAREASTATUS
    <XmlElement("REPLY_GET_ZONE_STATUS")>
    Public REPLY_GET_ZONE_STATUS As REPLYGETZONESTATUS
    <XmlElement("REPLY_GET_DOOR_STATUS")>
    Public REPLY_GET_DOOR_STATUS As REPLYGETDOORSTATUS
    <XmlElement("REPLY_GET_MG_STATUS")>
    Public REPLY_GET_MG_STATUS As REPLYGETMGSTATUS
    <XmlAttribute("VER")>
    Public VER As String
End Class

''' <summary>
''' The XmlRoot name applies only when this type is serialized on its own. When it is nested under
''' FLEXMLREPLY, the element name comes from the XmlElement on the parent field.
''' </summary>
<XmlRoot("REPLY_GET_AREA_STATUS")>
Public Class REPLYGETAREASTATUS
    ''' <summary>
    ''' XmlElement on a List makes each AREA_STATUS child an item with no wrapper element. There is
    ''' no constructor here, so a newly built instance starts with Nothing rather than an empty
    ''' list, unlike the door and MG replies.
    ''' </summary>
    <XmlElement("AREA_STATUS")>
    Public AREASTATUS As List(Of AREASTATUS)
    ''' <summary>
    ''' RESULT is parsed as an integer, while CMD_RESULT keeps the text as sent.
    ''' </summary>
    <XmlAttribute("RESULT")>
    Public RESULT As Integer
    <XmlAttribute("CMD_RESULT")>
    Public CMDRESULT As String
End Class

<XmlRoot("AREA_STATUS")>
Public Class AREASTATUS
    <XmlAttribute("AREA_ID")>
    Public AREAID As Integer
    <XmlAttribute("AREA_NAME")>
    Public AREANAME As String
    <XmlAttribute("MODE")>
    Public MODE As Integer
    <XmlAttribute("PARTSETA_ENABLE")>
    Public PARTSETAENABLE As Integer
    <XmlAttribute("PARTSETB_ENABLE")>
    Public PARTSETBENABLE As Integer
    <XmlAttribute("INTERNAL_BELLS")>
    Public INTERNALBELLS As Integer
    <XmlAttribute("EXTERNAL_BELLS")>
    Public EXTERNALBELLS As Integer
End Class

<XmlRoot("REPLY_GET_ZONE_STATUS")>
Public Class REPLYGETZONESTATUS
    <XmlElement("ZONE_STATUS")>
    Public ZONE_STATUS As List(Of ZONESTATUS)
    <XmlAttribute("RESULT")>
    Public RESULT As Integer
    <XmlAttribute("CMD_RESULT")>
    Public CMDRESULT As String
End Class

<XmlRoot("ZONE_STATUS")>
Public Class ZONESTATUS
    <XmlAttribute("ZONE_ID")>
    Public ZONEID As Integer
    ''' <summary>
    ''' Brackets escape TYPE, a Visual Basic keyword, so it can be used as a field name, and the XML
    ''' attribute is still TYPE.
    ''' </summary>
    <XmlAttribute("TYPE")>
    Public [TYPE] As Integer
    <XmlAttribute("ZONE_NAME")>
    Public ZONENAME As String
    <XmlAttribute("AREA_ID")>
    Public AREAID As Integer
    <XmlAttribute("AREA_NAME")>
    Public AREANAME As String
    <XmlAttribute("INPUT")>
    Public INPUT As Integer
    <XmlAttribute("LOGIC_INPUT")>
    Public LOGICINPUT As Integer
    <XmlAttribute("STATUS")>
    Public STATUS As Integer
    <XmlAttribute("PROC_STATE")>
    Public PROCSTATE As Integer
    <XmlAttribute("ALARM_STATE")>
    Public ALARMSTATE As Integer
    <XmlAttribute("INHIBIT_ALLOWED")>
    Public INHIBITALLOWED As Integer
    <XmlAttribute("ISOLATE_ALLOWED")>
    Public ISOLATEALLOWED As Integer
    <XmlAttribute("DEISOLATE_ALLOWED")>
    Public DEISOLATEALLOWED As Integer
    <XmlAttribute("ACTUATIONS_SINCE_LAST_READ")>
    Public ACTUATIONSSINCELASTREAD As Integer
End Class

<XmlRoot("REPLY_GET_DOOR_STATUS")>
Public Class REPLYGETDOORSTATUS
    <XmlElement("DOOR_STATUS")>
    Public DOOR_STATUS As List(Of DOORSTATUS)
    <XmlAttribute("RESULT")>
    Public RESULT As Integer
    <XmlAttribute("CMD_RESULT")>
    Public CMDRESULT As String

    ''' <summary>
    ''' Starting with an empty list means code reading DOOR_STATUS on a newly built object gets zero
    ''' items instead of Nothing.
    ''' </summary>
    Sub New()
        DOOR_STATUS = New List(Of DOORSTATUS)
    End Sub
End Class

<XmlRoot("DOOR_STATUS")>
Public Class DOORSTATUS
    <XmlAttribute("DOOR_ID")>
    Public DOORID As Integer
    <XmlAttribute("DPS_INPUT")>
    Public DPSINPUT As Integer
    <XmlAttribute("DRS_INPUT")>
    Public DRSINPUT As Integer
    <XmlAttribute("STATUS")>
    Public STATUS As Integer
    <XmlAttribute("MODE")>
    Public MODE As Integer
    <XmlAttribute("READER1_FORMAT")>
    Public READER1FORMAT As Integer
    <XmlAttribute("READER2_FORMAT")>
    Public READER2FORMAT As Integer
    <XmlAttribute("ZONE_ID")>
    Public ZONEID As Integer
    <XmlAttribute("ZONE_NAME")>
    Public ZONENAME As String
    <XmlAttribute("AREA_ID")>
    Public AREAID As Integer
    <XmlAttribute("AREA_NAME")>
    Public AREANAME As String
    <XmlAttribute("ENTRY_EXIT")>
    Public ENTRYEXIT As Integer
    <XmlAttribute("LOCK_ALLOWED")>
    Public LOCKALLOWED As Integer
    <XmlAttribute("UNLOCK_ALLOWED")>
    Public UNLOCKALLOWED As Integer
    <XmlAttribute("MOMENTARY_ALLOWED")>
    Public MOMENTARYALLOWED As Integer
End Class

<XmlRoot("MG_STATUS")>
Public Class MGSTATUS
    <XmlAttribute("MG_ID")>
    Public MGID As Integer
    <XmlAttribute("MG_NAME")>
    Public MGNAME As String
    <XmlAttribute("STATE")>
    Public STATE As Integer
End Class

<XmlRoot("REPLY_GET_MG_STATUS")>
Public Class REPLYGETMGSTATUS
    <XmlElement("MG_STATUS")>
    Public MG_STATUS As List(Of MGSTATUS)
    <XmlAttribute("RESULT")>
    Public RESULT As Integer
    <XmlAttribute("CMD_RESULT")>
    Public CMDRESULT As String

    ''' <summary>
    ''' Uses the same empty-list start as REPLYGETDOORSTATUS, so MG_STATUS is not Nothing right
    ''' after construction.
    ''' </summary>
    Sub New()
        MG_STATUS = New List(Of MGSTATUS)
    End Sub
End Class

' EVENT CLASSES
<XmlRoot("EVENT")>
Public Class EVENT_XML
    ''' <summary>
    ''' Only the sequence, group and ID are integers. Every other attribute, including
    ''' numeric-looking ones such as ZONE_ID or CARD_NUM, is kept as text, so an absent attribute
    ''' leaves Nothing rather than 0 and no numeric parse can fail on it.
    ''' </summary>
    <XmlAttribute("EV_SEQ")>
    Public EV_SEQ As Integer
    <XmlAttribute("EV_GRP")>
    Public EV_GRP As Integer
    <XmlAttribute("EV_ID")>
    Public EV_ID As Integer
    <XmlAttribute("EV_DESC")>
    Public EV_DESC As String
    ''' <summary>
    ''' TIMESTAMP is stored as the raw attribute text with no date parsing, so its format is
    ''' whatever the sender wrote.
    ''' </summary>
    <XmlAttribute("TIMESTAMP")>
    Public TIMESTAMP As String
    <XmlAttribute("SIA_CODE")>
    Public SIA_CODE As String
    <XmlAttribute("SIA_ADDRESS")>
    Public SIA_ADDRESS As String
    <XmlAttribute("CID_CODE")>
    Public CID_CODE As String
    <XmlAttribute("CID_QUAL")>
    Public CID_QUAL As String
    <XmlAttribute("USER_ID")>
    Public USER_ID As String
    <XmlAttribute("USER_NAME")>
    Public USER_NAME As String
    <XmlAttribute("ZONE_ID")>
    Public ZONE_ID As String
    <XmlAttribute("ZONE_NAME")>
    Public ZONE_NAME As String
    <XmlAttribute("AREA_ID")>
    Public AREA_ID As String
    <XmlAttribute("AREA_NAME")>
    Public AREA_NAME As String
    <XmlAttribute("DOOR_ID")>
    Public DOOR_ID As String
    <XmlAttribute("DOOR_NAME")>
    Public DOOR_NAME As String
    <XmlAttribute("VZONE_ID")>
    Public VZONE_ID As String
    <XmlAttribute("VZONE_NAME")>
    Public VZONE_NAME As String
    <XmlAttribute("KEYPAD_ID")>
    Public KEYPAD_ID As String
    <XmlAttribute("KEYPAD_NAME")>
    Public KEYPAD_NAME As String
    <XmlAttribute("EXPANDER_ID")>
    Public EXPANDER_ID As String
    <XmlAttribute("EXPANDER_NAME")>
    Public EXPANDER_NAME As String
    <XmlAttribute("DOOR_CONTROLLER_ID")>
    Public DOOR_CONTROLLER_ID As String
    <XmlAttribute("DOOR_CONTROLLER_NAME")>
    Public DOOR_CONTROLLER_NAME As String
    <XmlAttribute("RPA_ID")>
    Public RPA_ID As String
    <XmlAttribute("RPA_NAME")>
    Public RPA_NAME As String
    <XmlAttribute("RFFOB_ID")>
    Public RFFOB_ID As String
    <XmlAttribute("CAMERA_ID")>
    Public CAMERA_ID As String
    <XmlAttribute("CAMERA_NAME")>
    Public CAMERA_NAME As String
    <XmlAttribute("MODEM_ID")>
    Public MODEM_ID As String
    <XmlAttribute("BATTERY_ID")>
    Public BATTERY_ID As String
    <XmlAttribute("PSU_OUTPUT_ID")>
    Public PSU_OUTPUT_ID As String
    <XmlAttribute("AUX_TAMPER_ID")>
    Public AUX_TAMPER_ID As String
    <XmlAttribute("ATS_ID")>
    Public ATS_ID As String
    <XmlAttribute("ATS_NAME")>
    Public ATS_NAME As String
    <XmlAttribute("ATP_ID")>
    Public ATP_ID As String
    <XmlAttribute("ATP_SEQ_ID")>
    Public ATP_SEQ_ID As String
    <XmlAttribute("ATP_NAME")>
    Public ATP_NAME As String
    <XmlAttribute("LOCATION")>
    Public LOCATION As String
    <XmlAttribute("ALERT_ID")>
    Public ALERT_ID As String
    <XmlAttribute("ALERT_DESC")>
    Public ALERT_DESC As String
    <XmlAttribute("CARD_NUM")>
    Public CARD_NUM As String
    <XmlAttribute("SITE_CODE")>
    Public SITE_CODE As String
    <XmlAttribute("CARD_FORMAT")>
    Public CARD_FORMAT As String
    <XmlAttribute("CARD_BIT_COUNT")>
    Public CARD_BIT_COUNT As String
    <XmlAttribute("ACC_DENIED_REASON")>
    Public ACC_DENIED_REASON As String
    <XmlAttribute("FAIL_SET_REASON")>
    Public FAIL_SET_REASON As String
End Class
