''' <summary>
''' Parses text made of line-feed-separated records with semicolon-delimited fields into in-memory
''' tables of areas, area types, area states, area groups, inputs and alarms. Each list class has
''' one Deserialize method that builds a fresh collection from the whole text. It skips lines with
''' too few fields, converts fields with CInt or CBool, turns second counts into DateTime values
''' from a base date set in the code, and finally sets its Refreshed flag. AreaList and InputList
''' are keyed by ID and can also take one record that replaces or adds a single entry. That
''' single-record mode only works after a full load has created the dictionary.
''' </summary>
Public Class AreaList
    Public NumberOfElementsPerArea As Integer = 12
    ''' <summary>
    ''' Keyed by area ID. It stays Nothing until the first full Deserialize, which replaces it with
    ''' a new dictionary rather than clearing the old one.
    ''' </summary>
    Public Areas As Dictionary(Of Integer, AreaListElement)
    ''' <summary>
    ''' Set to True at the end of every Deserialize call that finishes, even when no line produced a
    ''' record; nothing in this class sets it back to False.
    ''' </summary>
    Public Refreshed As Boolean = False
    Public refreshTime As DateTime

    ''' <summary> Deserialisierung der Areas-Elemente </summary>
    Public Sub Deserialize(ByVal Text As String, Optional ByVal SingleID As Boolean = False)
        ' When SingleID is False, Text holds many records separated by line feeds; when True, Text
        ' is one record and is not split into lines.
        If Not SingleID Then
            Areas = New Dictionary(Of Integer, AreaListElement)
            ' Splits on line feed only; a trailing newline leaves an empty last entry, which the
            ' field-count check below skips.
            Dim TextAreas() As String = Text.Split(vbLf)
            For i = 0 To TextAreas.Length - 1
                Dim TempAreaElement As New AreaListElement
                Dim TextAreaElements() As String = TextAreas(i).Split(";")
                ' A record needs at least eight fields. Shorter lines, including blank ones, are
                ' dropped without error, and any fields after the eighth are ignored.
                If TextAreaElements.Length > 7 Then
                    TempAreaElement.ID = CInt(TextAreaElements(0))
                    TempAreaElement.Name = TextAreaElements(1)
                    TempAreaElement.CurrentState = TextAreaElements(2)
                    ' Field 3 is a count of seconds after the base date, so "3600" gives one hour
                    ' past its midnight. CInt throws on non-numeric text, which leaves Areas
                    ' holding only the records parsed so far and leaves Refreshed unchanged.
                    TempAreaElement.TimeOfLastChange = New Date(2000, 1, 1, 0, 0, 0).AddSeconds(CInt(TextAreaElements(3)))
                    ' CBool accepts "True"/"False" or numeric text, where "0" gives False and any
                    ' other number gives True.
                    TempAreaElement.AreaInAccessTIme = CBool(TextAreaElements(4))
                    TempAreaElement.TimeProfileID = CInt(TextAreaElements(5))
                    TempAreaElement.AreaType = CInt(TextAreaElements(6))
                    TempAreaElement.InputListInArea = TextAreaElements(7)
                    ' Add throws ArgumentException when two lines share an ID, which aborts the
                    ' rest of the load.
                    Areas.Add(TempAreaElement.ID, TempAreaElement)
                    ' Appends one line per parsed area to Command_Debug, built from its ID, name
                    ' and state text.
                    Command_Debug &= vbCrLf & "Area(" & TempAreaElement.ID & ") " & TempAreaElement.Name & " = " & TempAreaElement.CurrentState
                End If
            Next
            ' Stamped only here, so a later single-record update leaves the time of the last full
            ' load in place.
            refreshTime = Date.Now
        Else
            Dim TempAreaElement As New AreaListElement
            ' Text is a single record here, so it is split on semicolons only.
            Dim TextAreaElements() As String = Text.Split(";")
            If TextAreaElements.Length > 7 Then
                TempAreaElement.ID = CInt(TextAreaElements(0))
                TempAreaElement.Name = TextAreaElements(1)
                TempAreaElement.CurrentState = TextAreaElements(2)
                TempAreaElement.TimeOfLastChange = New Date(2000, 1, 1, 0, 0, 0).AddSeconds(CInt(TextAreaElements(3)))
                TempAreaElement.AreaInAccessTIme = CBool(TextAreaElements(4))
                TempAreaElement.TimeProfileID = CInt(TextAreaElements(5))
                TempAreaElement.AreaType = CInt(TextAreaElements(6))
                TempAreaElement.InputListInArea = TextAreaElements(7)
                ' Indexer assignment overwrites the entry with this ID or adds a new one. Areas
                ' must already exist from an earlier full load, otherwise this throws
                ' NullReferenceException.
                Areas(TempAreaElement.ID) = TempAreaElement
                Command_Debug &= vbCrLf & "Area(" & TempAreaElement.ID & ") " & TempAreaElement.Name & " = " & TempAreaElement.CurrentState
            End If
        End If
        Refreshed = True
    End Sub
End Class
Public Class AreaListElement
    Public ID As Integer
    Public Name As String
    Public CurrentState As String
    Public TimeOfLastChange As DateTime
    Public TimeProfileID As Integer
    Public AreaInAccessTIme As Boolean
    Public AreaType As Integer
    ''' <summary>
    ''' Field 7 is kept as raw text and is not split any further.
    ''' </summary>
    Public InputListInArea As String
End Class

Public Class AreaTypesList
    Public NumberOfElementsPerAreaTypes As Integer = 4
    ''' <summary>
    ''' Kept in input order; duplicate IDs are allowed because a list is used instead of a
    ''' dictionary.
    ''' </summary>
    Public AreaTypes As List(Of AreaTypeElement)
    Public Refreshed As Boolean = False

    ''' <summary> Deserialisierung der AreaTypes-Elemente </summary>
    Public Sub Deserialize(ByVal Text As String)
        AreaTypes = New List(Of AreaTypeElement)
        Dim TextAreaTypes() As String = Text.Split(vbLf)
        For i = 0 To TextAreaTypes.Length - 1
            Dim TempAreaTypeElement As New AreaTypeElement
            Dim TextAreaTypeElements() As String = TextAreaTypes(i).Split(";")
            ' Needs at least four fields; field 3 becomes DefaultState through CInt.
            If TextAreaTypeElements.Length > 3 Then
                TempAreaTypeElement.ID = CInt(TextAreaTypeElements(0))
                TempAreaTypeElement.Name = TextAreaTypeElements(1)
                TempAreaTypeElement.AllowedStates = TextAreaTypeElements(2)
                TempAreaTypeElement.DefaultState = CInt(TextAreaTypeElements(3))
                AreaTypes.Add(TempAreaTypeElement)
            End If
        Next
        Refreshed = True
    End Sub
End Class
Public Class AreaTypeElement
    Public ID As Integer
    Public Name As String
    Public AllowedStates As String
    Public DefaultState As Integer
End Class

Public Class AreaStatesList
    Public NumberOfElementsPerAreaStates As Integer = 5
    Public AreaStates As List(Of AreaStatesElement)
    Public Refreshed As Boolean = False

    ''' <summary> Deserialisierung der AreaStates-Elemente </summary>
    Public Sub Deserialize(ByVal Text As String)
        AreaStates = New List(Of AreaStatesElement)
        Dim TextAreaStates() As String = Text.Split(vbLf)
        For i = 0 To TextAreaStates.Length - 1
            Dim TempAreaStateElement As New AreaStatesElement
            Dim TextAreaStatesElements() As String = TextAreaStates(i).Split(";")
            ' Needs at least five fields; fields 3 and 4 both go through CBool.
            If TextAreaStatesElements.Length > 4 Then
                TempAreaStateElement.ID = CInt(TextAreaStatesElements(0))
                TempAreaStateElement.Name = TextAreaStatesElements(1)
                TempAreaStateElement.AllowedStates = TextAreaStatesElements(2)
                TempAreaStateElement.IsUnsetState = CBool(TextAreaStatesElements(3))
                TempAreaStateElement.TempStateTime = CBool(TextAreaStatesElements(4))
                AreaStates.Add(TempAreaStateElement)
            End If
        Next
        Refreshed = True
    End Sub
End Class
Public Class AreaStatesElement
    Public ID As Integer
    Public Name As String
    Public AllowedStates As String
    Public IsUnsetState As Boolean
    Public TempStateTime As Boolean
End Class

Public Class AreaGroupsList
    Public AreaGroupes As List(Of AreaGroupElement)
    Public Refreshed As Boolean = False

    ''' <summary>
    ''' Uses the same line and field scheme as the other lists. It needs three fields and stores the
    ''' member areas as raw text.
    ''' </summary>
    Public Sub Deserialize(ByVal Text As String)
        AreaGroupes = New List(Of AreaGroupElement)
        Dim TextAreaGoroups() As String = Text.Split(vbLf)
        For i = 0 To TextAreaGoroups.Length - 1
            Dim TempAreaGroupeElement As New AreaGroupElement
            Dim TextAreaGroupElements() As String = TextAreaGoroups(i).Split(";")
            If TextAreaGroupElements.Length > 2 Then
                TempAreaGroupeElement.ID = CInt(TextAreaGroupElements(0))
                TempAreaGroupeElement.Name = TextAreaGroupElements(1)
                TempAreaGroupeElement.AreaList = TextAreaGroupElements(2)
                AreaGroupes.Add(TempAreaGroupeElement)
            End If
        Next
        Refreshed = True
    End Sub
End Class
Public Class AreaGroupElement
    Public ID As Integer
    Public Name As String
    Public AreaList As String
End Class

Public Class SpecialDaysList

End Class

Public Class TimeProfileList

End Class

Public Class InputList
    Public NumberOfElementsPerInput As Integer = 16
    Public InputsList As Dictionary(Of Integer, InputElement)
    Public Refreshed As Boolean = False
    Public refreshTime As DateTime

    ''' <summary> Deserialisierung der Input-Elemente </summary>
    Public Sub Deserialize(ByVal Text As String, Optional SingleID As Boolean = False)
        If Not SingleID Then
            ' A new dictionary on every full load; a duplicate ID in the text makes Add below
            ' throw.
            InputsList = New Dictionary(Of Integer, InputElement)
            Dim TextInputs() As String = Text.Split(vbLf)
            For i = 0 To TextInputs.Length - 1
                Dim TempInputElement As New InputElement
                Dim TextInputElements() As String = TextInputs(i).Split(";")
                ' Needs eight fields like AreaList, but CurrentState is converted to Integer here
                ' instead of being kept as text.
                If TextInputElements.Length > 7 Then
                    TempInputElement.ID = CInt(TextInputElements(0))
                    TempInputElement.Name = TextInputElements(1)
                    TempInputElement.InputIDNr = TextInputElements(2)
                    TempInputElement.InputProfilID = CInt(TextInputElements(3))
                    TempInputElement.CurrentState = CInt(TextInputElements(4))
                    ' Field 5 is seconds after the same base date used for areas and alarms.
                    TempInputElement.TimeLastChange = New Date(2000, 1, 1, 0, 0, 0).AddSeconds(CInt(TextInputElements(5)))
                    TempInputElement.IsStateDeactivated = CBool(TextInputElements(6))
                    TempInputElement.ListOfAreas = TextInputElements(7)
                    InputsList.Add(TempInputElement.ID, TempInputElement)
                End If
            Next
            ' Set only on a full load, just as in AreaList.
            refreshTime = Date.Now
        Else
            Dim TempInputElement As New InputElement
            Dim TextInputElements() As String = Text.Split(";")
            If TextInputElements.Length > 7 Then
                TempInputElement.ID = CInt(TextInputElements(0))
                TempInputElement.Name = TextInputElements(1)
                TempInputElement.InputIDNr = TextInputElements(2)
                TempInputElement.InputProfilID = CInt(TextInputElements(3))
                TempInputElement.CurrentState = CInt(TextInputElements(4))
                TempInputElement.TimeLastChange = New Date(2000, 1, 1, 0, 0, 0).AddSeconds(CInt(TextInputElements(5)))
                TempInputElement.IsStateDeactivated = CBool(TextInputElements(6))
                TempInputElement.ListOfAreas = TextInputElements(7)
                ' Replaces or adds one input. InputsList must exist from a prior full load,
                ' otherwise this throws NullReferenceException.
                InputsList(TempInputElement.ID) = TempInputElement
            End If
        End If
        Refreshed = True
    End Sub
End Class
Public Class InputElement
    Public ID As Integer
    Public Name As String
    Public InputIDNr As String
    Public InputProfilID As Integer
    Public CurrentState As Integer
    Public TimeLastChange As DateTime
    Public IsStateDeactivated As Boolean
    Public ListOfAreas As String
End Class

Public Class AlarmList
    Public AlarmsList As List(Of AlarmElement)
    Public Refreshed As Boolean = False

    ''' <summary> Deserialisierung der Alarm-Elemente </summary>
    Public Sub Deserialize(ByVal Text As String)
        ' Rebuilt on every call; unlike areas and inputs, alarms have no single-record update.
        AlarmsList = New List(Of AlarmElement)
        Dim TextAlarms() As String = Text.Split(vbLf)
        For i = 0 To TextAlarms.Length - 1
            Dim TempAlarmElement As New AlarmElement
            Dim TextAlarmElements() As String = TextAlarms(i).Split(";")
            ' Needs ten fields, indices 0 to 9; any extra fields are ignored.
            If TextAlarmElements.Length > 9 Then
                TempAlarmElement.ID = CInt(TextAlarmElements(0))
                TempAlarmElement.InputID = CInt(TextAlarmElements(1))
                TempAlarmElement.AreasID = TextAlarmElements(2)
                TempAlarmElement.AlarmType = TextAlarmElements(3)
                ' Field 4 is seconds after the base date, so "60" gives one minute past its
                ' midnight.
                TempAlarmElement.AlarmTime = New Date(2000, 1, 1, 0, 0, 0).AddSeconds(CInt(TextAlarmElements(4)))
                TempAlarmElement.UniqueID = TextAlarmElements(5)
                TempAlarmElement.AlarmText = TextAlarmElements(6)
                TempAlarmElement.AlarmtypeName = TextAlarmElements(7)
                TempAlarmElement.AreaName = TextAlarmElements(8)
                TempAlarmElement.InputName = TextAlarmElements(9)
                ' Alarms are appended in text order with no check for repeated IDs.
                AlarmsList.Add(TempAlarmElement)
            End If
        Next
        Refreshed = True
    End Sub
End Class
Public Class AlarmElement
    Public ID As Integer
    Public InputID As Integer
    Public AreasID As String
    Public AlarmType As String
    Public AlarmTime As DateTime
    Public UniqueID As String
    Public AlarmText As String
    Public AlarmtypeName As String
    Public AreaName As String
    Public InputName As String
End Class
