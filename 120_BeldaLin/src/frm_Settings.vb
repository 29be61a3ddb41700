' Lets the user pick a set of BACnet properties and object types with check boxes, and hands the
' choice back through two public lists. A caller can fill the lists before the form loads: Load
' ticks the matching boxes, or falls back to a default tick set when a list is empty. The two All
' boxes enable or disable their group's single boxes through their CheckedChanged handlers.
' Clicking OK throws away the old list contents and rebuilds both lists from whatever is ticked.
' The same lists therefore carry the starting choice in and the user's choice out.
Imports System.IO.BACnet

Public Class frm_Settings

    ''' <summary>
    ''' Both input and output: read by Load to pre-tick boxes and rebuilt by B_OK_Click. An empty
    ''' list at load time means the default property boxes are ticked.
    ''' </summary>
    Public Prop_Result As New List(Of BacnetPropertyReference)
    ''' <summary>
    ''' Both input and output, like Prop_Result. After an OK with All ticked, it holds every value
    ''' of BacnetObjectTypes, and Load relies on that to tick the All box again.
    ''' </summary>
    Public Obj_Result As New List(Of BacnetObjectTypes)

    ''' <summary>
    ''' Restores the tick state from the two lists. Boxes are only ever set to Checked here, never
    ''' cleared, so whatever the designer ticks stays ticked as well.
    ''' </summary>
    Private Sub frm_Settings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Prop_Result.Count > 0 Then
            For Each Prop In Prop_Result
                ' Matches on raw numeric identifiers, not BacnetPropertyIds names. Each number
                ' must equal the value that B_OK_Click writes for the same box, or that box comes
                ' back unticked on the next open.
                Select Case Prop.propertyIdentifier
                    Case 75
                        CB_Prop_Object_Identifier.Checked = True
                    Case 77
                        CB_Prop_Object_Name.Checked = True
                    Case 79
                        CB_Prop_Object_Type.Checked = True
                    Case 85
                        CB_Prop_Present_Value.Checked = True
                    Case 28
                        CB_Prop_Description.Checked = True
                    Case 117
                        CB_Prop_Units.Checked = True
                    Case 136
                        CB_Prop_Min_Pres_Value.Checked = True
                    Case 135
                        CB_Prop_Max_Pres_Value.Checked = True
                    Case 59
                        CB_Prop_Low_Limit.Checked = True
                    Case 45
                        CB_Prop_High_Limit.Checked = True
                    Case 111
                        CB_Prop_Status_Flags.Checked = True
                    Case 36
                        CB_Prop_Event_State.Checked = True
                    Case 103
                        CB_Prop_Reliability.Checked = True
                    Case 81
                        CB_Prop_Out_Of_Service.Checked = True
                    ' Ticking All here raises CB_Prop_All_CheckedChanged, which disables the
                    ' single property boxes. Any boxes ticked earlier in this loop stay ticked but
                    ' greyed out.
                    Case 8
                        CB_Prop_All.Checked = True

                End Select
            Next
        Else
            ' With nothing passed in, four properties are ticked by default.
            CB_Prop_Object_Identifier.Checked = True
            CB_Prop_Object_Name.Checked = True
            CB_Prop_Present_Value.Checked = True
            CB_Prop_Description.Checked = True
        End If

        If Obj_Result.Count > 0 Then
            For Each Obj In Obj_Result
                ' Compares against enum members, so this match does not depend on numeric values
                ' the way the property match does.
                Select Case Obj
                    Case BacnetObjectTypes.OBJECT_ANALOG_INPUT
                        CB_Obj_AI.Checked = True
                    Case BacnetObjectTypes.OBJECT_ANALOG_OUTPUT
                        CB_Obj_AO.Checked = True
                    Case BacnetObjectTypes.OBJECT_ANALOG_VALUE
                        CB_Obj_AV.Checked = True
                    Case BacnetObjectTypes.OBJECT_BINARY_INPUT
                        CB_Obj_BI.Checked = True
                    Case BacnetObjectTypes.OBJECT_BINARY_OUTPUT
                        CB_Obj_BO.Checked = True
                    Case BacnetObjectTypes.OBJECT_BINARY_VALUE
                        CB_Obj_BV.Checked = True
                    Case BacnetObjectTypes.OBJECT_MULTI_STATE_INPUT
                        CB_Obj_MSI.Checked = True
                    Case BacnetObjectTypes.OBJECT_MULTI_STATE_OUTPUT
                        CB_Obj_MSO.Checked = True
                    Case BacnetObjectTypes.OBJECT_MULTI_STATE_VALUE
                        CB_Obj_MSV.Checked = True
                    Case BacnetObjectTypes.OBJECT_CALENDAR
                        CB_Obj_Cal.Checked = True
                    Case BacnetObjectTypes.OBJECT_SCHEDULE
                        CB_Obj_Sched.Checked = True
                    Case BacnetObjectTypes.OBJECT_CHARACTERSTRING_VALUE
                        CB_Obj_ChrStr.Checked = True
                    Case BacnetObjectTypes.OBJECT_LARGE_ANALOG_VALUE
                        CB_Obj_LAV.Checked = True
                    Case BacnetObjectTypes.OBJECT_BITSTRING_VALUE
                        CB_Obj_BitStr.Checked = True
                    Case BacnetObjectTypes.OBJECT_OCTETSTRING_VALUE
                        CB_Obj_OctetStr.Checked = True
                    Case BacnetObjectTypes.OBJECT_INTEGER_VALUE
                        CB_Obj_IntV.Checked = True
                    Case BacnetObjectTypes.OBJECT_POSITIVE_INTEGER_VALUE
                        CB_Obj_pIntV.Checked = True
                    Case BacnetObjectTypes.OBJECT_DEVICE
                        CB_Obj_Device.Checked = True
                    ' These types have no check box on the form, so matching them does nothing.
                    ' They only count toward the all-types test below.
                    Case BacnetObjectTypes.OBJECT_COMMAND
                    Case BacnetObjectTypes.OBJECT_EVENT_ENROLLMENT
                    Case BacnetObjectTypes.OBJECT_FILE
                    Case BacnetObjectTypes.OBJECT_GROUP
                    Case BacnetObjectTypes.OBJECT_LOOP
                    Case BacnetObjectTypes.OBJECT_NOTIFICATION_CLASS
                    Case BacnetObjectTypes.OBJECT_PROGRAM
                    Case BacnetObjectTypes.OBJECT_AVERAGING
                    Case BacnetObjectTypes.OBJECT_DATE_PATTERN_VALUE
                    Case BacnetObjectTypes.OBJECT_DATE_VALUE
                    Case BacnetObjectTypes.OBJECT_DATETIME_PATTERN_VALUE
                    Case BacnetObjectTypes.OBJECT_DATETIME_VALUE
                End Select
            Next
            ' A list holding every defined type can only come from an earlier OK with All ticked.
            If Array.TrueForAll(DirectCast(System.Enum.GetValues(GetType(BacnetObjectTypes)), BacnetObjectTypes()), Function(t) Obj_Result.Contains(t)) Then
                CB_Obj_ALL.Checked = True
            End If
        Else
            ' With no object types passed in, four types are ticked by default.
            CB_Obj_AI.Checked = True
            CB_Obj_AV.Checked = True
            CB_Obj_BI.Checked = True
            CB_Obj_BV.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both result lists from the check boxes. It changes only the lists, so the caller
    ''' sees the new choice through Prop_Result and Obj_Result.
    ''' </summary>
    Private Sub B_OK_Click(sender As Object, e As EventArgs) Handles B_OK.Click

        ' Clearing first means that unticking a box removes its property. Without this step,
        ' repeated OKs would pile up duplicates.
        Prop_Result.Clear()
        ' When All is ticked, only the single PROP_ALL reference is stored and the single boxes
        ' are ignored, even if some of them are still ticked.
        If CB_Prop_All.Checked = True Then
            Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_ALL, UInteger.MaxValue))
        Else
            ' Only direct children of GB_Properties are visited, and the list order follows the
            ' Controls collection, not the order of the Case branches. A box placed inside a
            ' nested container would be skipped.
            For Each CB_Prop As Control In GB_Properties.Controls

                ' This is an exact type comparison, so a control derived from CheckBox would not
                ' match and would be left out.
                If CB_Prop.GetType = GetType(System.Windows.Forms.CheckBox) Then


                    If DirectCast(CB_Prop, CheckBox).Checked = True Then
                        ' Dispatch is by the control's Name string. Renaming a box in the designer
                        ' without changing its Case text here silently drops that property from
                        ' the result.
                        Select Case CB_Prop.Name

                            Case "CB_Prop_Object_Identifier"
                                ' Every reference passes UInteger.MaxValue as its array index, so
                                ' no property is tied to a particular array element.
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_OBJECT_IDENTIFIER, UInteger.MaxValue))
                            Case "CB_Prop_Object_Name"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_OBJECT_NAME, UInteger.MaxValue))
                            Case "CB_Prop_Object_Type"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_OBJECT_TYPE, UInteger.MaxValue))
                            Case "CB_Prop_Present_Value"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_PRESENT_VALUE, UInteger.MaxValue))

                            Case "CB_Prop_Description"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_DESCRIPTION, UInteger.MaxValue))
                            Case "CB_Prop_Units"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_UNITS, UInteger.MaxValue))

                            Case "CB_Prop_Min_Pres_Value"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_MINIMUM_VALUE, UInteger.MaxValue))

                            Case "CB_Prop_Max_Pres_Value"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_MAXIMUM_VALUE, UInteger.MaxValue))

                            Case "CB_Prop_Low_Limit"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_LOW_LIMIT, UInteger.MaxValue))

                            Case "CB_Prop_High_Limit"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_HIGH_LIMIT, UInteger.MaxValue))

                            Case "CB_Prop_Status_Flags"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_STATUS_FLAGS, UInteger.MaxValue))

                            Case "CB_Prop_Event_State"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_EVENT_STATE, UInteger.MaxValue))

                            Case "CB_Prop_Reliability"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_RELIABILITY, UInteger.MaxValue))
                            Case "CB_Prop_Out_Of_Service"
                                Prop_Result.Add(New BacnetPropertyReference(BacnetPropertyIds.PROP_OUT_OF_SERVICE, UInteger.MaxValue))

                        End Select
                    End If
                End If
            Next
        End If
        ' Cleared for the same reason as Prop_Result: the list must reflect only the current
        ' ticks.
        Obj_Result.Clear()
        If CB_Obj_ALL.Checked = True Then
            ' Adds every member of BacnetObjectTypes, including types that have no check box. Load
            ' depends on this full set to recognise an earlier All choice.
            Obj_Result.AddRange(DirectCast(System.Enum.GetValues(GetType(BacnetObjectTypes)), IEnumerable(Of BacnetObjectTypes)))
        Else
            ' Follows the same rules as the property loop: direct children of GB_Objects only,
            ' exact CheckBox type, and matching by control name.
            For Each CB_Obj As Control In GB_Objects.Controls

                If CB_Obj.GetType = GetType(System.Windows.Forms.CheckBox) Then

                    If DirectCast(CB_Obj, CheckBox).Checked = True Then
                        ' The All box also sits in this group but has no Case of its own, so in
                        ' this branch it adds nothing.
                        Select Case CB_Obj.Name

                            Case "CB_Obj_AI"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_ANALOG_INPUT)
                            Case "CB_Obj_AO"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_ANALOG_OUTPUT)
                            Case "CB_Obj_AV"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_ANALOG_VALUE)
                            Case "CB_Obj_BI"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_BINARY_INPUT)
                            Case "CB_Obj_BO"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_BINARY_OUTPUT)
                            Case "CB_Obj_BV"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_BINARY_VALUE)
                            Case "CB_Obj_MSI"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_MULTI_STATE_INPUT)
                            Case "CB_Obj_MSO"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_MULTI_STATE_OUTPUT)
                            Case "CB_Obj_MSV"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_MULTI_STATE_VALUE)
                            Case "CB_Obj_Cal"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_CALENDAR)
                            Case "CB_Obj_Sched"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_SCHEDULE)
                            Case "CB_Obj_ChrStr"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_CHARACTERSTRING_VALUE)
                            Case "CB_Obj_LAV"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_LARGE_ANALOG_VALUE)
                            Case "CB_Obj_BitStr"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_BITSTRING_VALUE)
                            Case "CB_Obj_OctetStr"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_OCTETSTRING_VALUE)
                            Case "CB_Obj_IntV"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_INTEGER_VALUE)
                            Case "CB_Obj_pIntV"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_POSITIVE_INTEGER_VALUE)
                            Case "CB_Obj_Device"
                                Obj_Result.Add(BacnetObjectTypes.OBJECT_DEVICE)
                        End Select
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Greys out the single property boxes while All is ticked and enables them again when All is
    ''' unticked. Their Checked state is left as it is, so the earlier single choices come back when
    ''' All is cleared.
    ''' </summary>
    Private Sub CB_Prop_All_CheckedChanged(sender As Object, e As EventArgs) Handles CB_Prop_All.CheckedChanged
        If CB_Prop_All.Checked = True Then
            CB_Prop_Object_Identifier.Enabled = False
            CB_Prop_Object_Name.Enabled = False
            CB_Prop_Object_Type.Enabled = False
            CB_Prop_Present_Value.Enabled = False
            CB_Prop_Description.Enabled = False
            CB_Prop_Units.Enabled = False
            CB_Prop_Min_Pres_Value.Enabled = False
            CB_Prop_Max_Pres_Value.Enabled = False
            CB_Prop_Low_Limit.Enabled = False
            CB_Prop_High_Limit.Enabled = False
            CB_Prop_Status_Flags.Enabled = False
            CB_Prop_Event_State.Enabled = False
            CB_Prop_Reliability.Enabled = False
            CB_Prop_Out_Of_Service.Enabled = False
        Else
            CB_Prop_Object_Identifier.Enabled = True
            CB_Prop_Object_Name.Enabled = True
            CB_Prop_Object_Type.Enabled = True
            CB_Prop_Present_Value.Enabled = True
            CB_Prop_Description.Enabled = True
            CB_Prop_Units.Enabled = True
            CB_Prop_Min_Pres_Value.Enabled = True
            CB_Prop_Max_Pres_Value.Enabled = True
            CB_Prop_Low_Limit.Enabled = True
            CB_Prop_High_Limit.Enabled = True
            CB_Prop_Status_Flags.Enabled = True
            CB_Prop_Event_State.Enabled = True
            CB_Prop_Reliability.Enabled = True
            CB_Prop_Out_Of_Service.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Does the same for the object-type boxes. It covers exactly the boxes that B_OK_Click maps by
    ''' name, and leaves their Checked state unchanged.
    ''' </summary>
    Private Sub CB_Obj_ALL_CheckedChanged(sender As Object, e As EventArgs) Handles CB_Obj_ALL.CheckedChanged
        If CB_Obj_ALL.Checked = True Then
            CB_Obj_Device.Enabled = False
            CB_Obj_AI.Enabled = False
            CB_Obj_AO.Enabled = False
            CB_Obj_AV.Enabled = False
            CB_Obj_BI.Enabled = False
            CB_Obj_BO.Enabled = False
            CB_Obj_BV.Enabled = False
            CB_Obj_MSI.Enabled = False
            CB_Obj_MSO.Enabled = False
            CB_Obj_MSV.Enabled = False
            CB_Obj_Cal.Enabled = False
            CB_Obj_Sched.Enabled = False
            CB_Obj_ChrStr.Enabled = False
            CB_Obj_LAV.Enabled = False
            CB_Obj_BitStr.Enabled = False
            CB_Obj_OctetStr.Enabled = False
            CB_Obj_IntV.Enabled = False
            CB_Obj_pIntV.Enabled = False
        Else
            CB_Obj_Device.Enabled = True
            CB_Obj_AI.Enabled = True
            CB_Obj_AO.Enabled = True
            CB_Obj_AV.Enabled = True
            CB_Obj_BI.Enabled = True
            CB_Obj_BO.Enabled = True
            CB_Obj_BV.Enabled = True
            CB_Obj_MSI.Enabled = True
            CB_Obj_MSO.Enabled = True
            CB_Obj_MSV.Enabled = True
            CB_Obj_Cal.Enabled = True
            CB_Obj_Sched.Enabled = True
            CB_Obj_ChrStr.Enabled = True
            CB_Obj_LAV.Enabled = True
            CB_Obj_BitStr.Enabled = True
            CB_Obj_OctetStr.Enabled = True
            CB_Obj_IntV.Enabled = True
            CB_Obj_pIntV.Enabled = True
        End If
    End Sub

End Class
