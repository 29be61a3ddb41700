Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Settings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Settings))
        Me.GB_Objects = New System.Windows.Forms.GroupBox()
        Me.CB_Obj_pIntV = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_IntV = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_OctetStr = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_BitStr = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_LAV = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_ChrStr = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_Sched = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_Cal = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_MSV = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_MSO = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_MSI = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_BV = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_BO = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_BI = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_AV = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_AO = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_AI = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_Device = New System.Windows.Forms.CheckBox()
        Me.CB_Obj_ALL = New System.Windows.Forms.CheckBox()
        Me.GB_Properties = New System.Windows.Forms.GroupBox()
        Me.CB_Prop_All = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Out_Of_Service = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Reliability = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Event_State = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Status_Flags = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_High_Limit = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Low_Limit = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Max_Pres_Value = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Min_Pres_Value = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Units = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Description = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Present_Value = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Object_Type = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Object_Name = New System.Windows.Forms.CheckBox()
        Me.CB_Prop_Object_Identifier = New System.Windows.Forms.CheckBox()
        Me.B_OK = New System.Windows.Forms.Button()
        Me.GB_Objects.SuspendLayout()
        Me.GB_Properties.SuspendLayout()
        Me.SuspendLayout()
        '
        'GB_Objects
        '
        Me.GB_Objects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_pIntV)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_IntV)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_OctetStr)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_BitStr)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_LAV)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_ChrStr)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_Sched)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_Cal)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_MSV)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_MSO)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_MSI)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_BV)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_BO)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_BI)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_AV)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_AO)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_AI)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_Device)
        Me.GB_Objects.Controls.Add(Me.CB_Obj_ALL)
        Me.GB_Objects.Location = New System.Drawing.Point(12, 12)
        Me.GB_Objects.Name = "GB_Objects"
        Me.GB_Objects.Size = New System.Drawing.Size(420, 323)
        Me.GB_Objects.TabIndex = 0
        Me.GB_Objects.TabStop = False
        Me.GB_Objects.Text = "BACnet Objects"
        '
        'CB_Obj_pIntV
        '
        Me.CB_Obj_pIntV.AutoSize = True
        Me.CB_Obj_pIntV.Location = New System.Drawing.Point(209, 212)
        Me.CB_Obj_pIntV.Name = "CB_Obj_pIntV"
        Me.CB_Obj_pIntV.Size = New System.Drawing.Size(129, 17)
        Me.CB_Obj_pIntV.TabIndex = 18
        Me.CB_Obj_pIntV.Text = "Positive Integer Value"
        Me.CB_Obj_pIntV.UseVisualStyleBackColor = True
        '
        'CB_Obj_IntV
        '
        Me.CB_Obj_IntV.AutoSize = True
        Me.CB_Obj_IntV.Location = New System.Drawing.Point(209, 189)
        Me.CB_Obj_IntV.Name = "CB_Obj_IntV"
        Me.CB_Obj_IntV.Size = New System.Drawing.Size(89, 17)
        Me.CB_Obj_IntV.TabIndex = 17
        Me.CB_Obj_IntV.Text = "Integer Value"
        Me.CB_Obj_IntV.UseVisualStyleBackColor = True
        '
        'CB_Obj_OctetStr
        '
        Me.CB_Obj_OctetStr.AutoSize = True
        Me.CB_Obj_OctetStr.Location = New System.Drawing.Point(209, 166)
        Me.CB_Obj_OctetStr.Name = "CB_Obj_OctetStr"
        Me.CB_Obj_OctetStr.Size = New System.Drawing.Size(112, 17)
        Me.CB_Obj_OctetStr.TabIndex = 16
        Me.CB_Obj_OctetStr.Text = "OctetString Value "
        Me.CB_Obj_OctetStr.UseVisualStyleBackColor = True
        '
        'CB_Obj_BitStr
        '
        Me.CB_Obj_BitStr.AutoSize = True
        Me.CB_Obj_BitStr.Location = New System.Drawing.Point(209, 143)
        Me.CB_Obj_BitStr.Name = "CB_Obj_BitStr"
        Me.CB_Obj_BitStr.Size = New System.Drawing.Size(95, 17)
        Me.CB_Obj_BitStr.TabIndex = 15
        Me.CB_Obj_BitStr.Text = "BitString Value"
        Me.CB_Obj_BitStr.UseVisualStyleBackColor = True
        '
        'CB_Obj_LAV
        '
        Me.CB_Obj_LAV.AutoSize = True
        Me.CB_Obj_LAV.Location = New System.Drawing.Point(209, 120)
        Me.CB_Obj_LAV.Name = "CB_Obj_LAV"
        Me.CB_Obj_LAV.Size = New System.Drawing.Size(119, 17)
        Me.CB_Obj_LAV.TabIndex = 14
        Me.CB_Obj_LAV.Text = "Large Analog Value"
        Me.CB_Obj_LAV.UseVisualStyleBackColor = True
        '
        'CB_Obj_ChrStr
        '
        Me.CB_Obj_ChrStr.AutoSize = True
        Me.CB_Obj_ChrStr.Location = New System.Drawing.Point(209, 97)
        Me.CB_Obj_ChrStr.Name = "CB_Obj_ChrStr"
        Me.CB_Obj_ChrStr.Size = New System.Drawing.Size(99, 17)
        Me.CB_Obj_ChrStr.TabIndex = 13
        Me.CB_Obj_ChrStr.Text = "CharacterString"
        Me.CB_Obj_ChrStr.UseVisualStyleBackColor = True
        '
        'CB_Obj_Sched
        '
        Me.CB_Obj_Sched.AutoSize = True
        Me.CB_Obj_Sched.Location = New System.Drawing.Point(209, 74)
        Me.CB_Obj_Sched.Name = "CB_Obj_Sched"
        Me.CB_Obj_Sched.Size = New System.Drawing.Size(71, 17)
        Me.CB_Obj_Sched.TabIndex = 12
        Me.CB_Obj_Sched.Text = "Schedule"
        Me.CB_Obj_Sched.UseVisualStyleBackColor = True
        '
        'CB_Obj_Cal
        '
        Me.CB_Obj_Cal.AutoSize = True
        Me.CB_Obj_Cal.Location = New System.Drawing.Point(209, 51)
        Me.CB_Obj_Cal.Name = "CB_Obj_Cal"
        Me.CB_Obj_Cal.Size = New System.Drawing.Size(68, 17)
        Me.CB_Obj_Cal.TabIndex = 11
        Me.CB_Obj_Cal.Text = "Calendar"
        Me.CB_Obj_Cal.UseVisualStyleBackColor = True
        '
        'CB_Obj_MSV
        '
        Me.CB_Obj_MSV.AutoSize = True
        Me.CB_Obj_MSV.Location = New System.Drawing.Point(39, 258)
        Me.CB_Obj_MSV.Name = "CB_Obj_MSV"
        Me.CB_Obj_MSV.Size = New System.Drawing.Size(104, 17)
        Me.CB_Obj_MSV.TabIndex = 10
        Me.CB_Obj_MSV.Text = "Multi-state Value"
        Me.CB_Obj_MSV.UseVisualStyleBackColor = True
        '
        'CB_Obj_MSO
        '
        Me.CB_Obj_MSO.AutoSize = True
        Me.CB_Obj_MSO.Location = New System.Drawing.Point(39, 235)
        Me.CB_Obj_MSO.Name = "CB_Obj_MSO"
        Me.CB_Obj_MSO.Size = New System.Drawing.Size(109, 17)
        Me.CB_Obj_MSO.TabIndex = 9
        Me.CB_Obj_MSO.Text = "Multi-state Output"
        Me.CB_Obj_MSO.UseVisualStyleBackColor = True
        '
        'CB_Obj_MSI
        '
        Me.CB_Obj_MSI.AutoSize = True
        Me.CB_Obj_MSI.Location = New System.Drawing.Point(39, 212)
        Me.CB_Obj_MSI.Name = "CB_Obj_MSI"
        Me.CB_Obj_MSI.Size = New System.Drawing.Size(104, 17)
        Me.CB_Obj_MSI.TabIndex = 8
        Me.CB_Obj_MSI.Text = "Multi-state Input "
        Me.CB_Obj_MSI.UseVisualStyleBackColor = True
        '
        'CB_Obj_BV
        '
        Me.CB_Obj_BV.AutoSize = True
        Me.CB_Obj_BV.Location = New System.Drawing.Point(39, 189)
        Me.CB_Obj_BV.Name = "CB_Obj_BV"
        Me.CB_Obj_BV.Size = New System.Drawing.Size(85, 17)
        Me.CB_Obj_BV.TabIndex = 7
        Me.CB_Obj_BV.Text = "Binary Value"
        Me.CB_Obj_BV.UseVisualStyleBackColor = True
        '
        'CB_Obj_BO
        '
        Me.CB_Obj_BO.AutoSize = True
        Me.CB_Obj_BO.Location = New System.Drawing.Point(39, 166)
        Me.CB_Obj_BO.Name = "CB_Obj_BO"
        Me.CB_Obj_BO.Size = New System.Drawing.Size(90, 17)
        Me.CB_Obj_BO.TabIndex = 6
        Me.CB_Obj_BO.Text = "Binary Output"
        Me.CB_Obj_BO.UseVisualStyleBackColor = True
        '
        'CB_Obj_BI
        '
        Me.CB_Obj_BI.AutoSize = True
        Me.CB_Obj_BI.Location = New System.Drawing.Point(39, 143)
        Me.CB_Obj_BI.Name = "CB_Obj_BI"
        Me.CB_Obj_BI.Size = New System.Drawing.Size(82, 17)
        Me.CB_Obj_BI.TabIndex = 5
        Me.CB_Obj_BI.Text = "Binary Input"
        Me.CB_Obj_BI.UseVisualStyleBackColor = True
        '
        'CB_Obj_AV
        '
        Me.CB_Obj_AV.AutoSize = True
        Me.CB_Obj_AV.Location = New System.Drawing.Point(39, 120)
        Me.CB_Obj_AV.Name = "CB_Obj_AV"
        Me.CB_Obj_AV.Size = New System.Drawing.Size(89, 17)
        Me.CB_Obj_AV.TabIndex = 4
        Me.CB_Obj_AV.Text = "Analog Value"
        Me.CB_Obj_AV.UseVisualStyleBackColor = True
        '
        'CB_Obj_AO
        '
        Me.CB_Obj_AO.AutoSize = True
        Me.CB_Obj_AO.Location = New System.Drawing.Point(39, 97)
        Me.CB_Obj_AO.Name = "CB_Obj_AO"
        Me.CB_Obj_AO.Size = New System.Drawing.Size(94, 17)
        Me.CB_Obj_AO.TabIndex = 3
        Me.CB_Obj_AO.Text = "Analog Output"
        Me.CB_Obj_AO.UseVisualStyleBackColor = True
        '
        'CB_Obj_AI
        '
        Me.CB_Obj_AI.AutoSize = True
        Me.CB_Obj_AI.Location = New System.Drawing.Point(39, 74)
        Me.CB_Obj_AI.Name = "CB_Obj_AI"
        Me.CB_Obj_AI.Size = New System.Drawing.Size(86, 17)
        Me.CB_Obj_AI.TabIndex = 2
        Me.CB_Obj_AI.Text = "Analog Input"
        Me.CB_Obj_AI.UseVisualStyleBackColor = True
        '
        'CB_Obj_Device
        '
        Me.CB_Obj_Device.AutoSize = True
        Me.CB_Obj_Device.Location = New System.Drawing.Point(39, 51)
        Me.CB_Obj_Device.Name = "CB_Obj_Device"
        Me.CB_Obj_Device.Size = New System.Drawing.Size(94, 17)
        Me.CB_Obj_Device.TabIndex = 1
        Me.CB_Obj_Device.Text = "Device Object"
        Me.CB_Obj_Device.UseVisualStyleBackColor = True
        '
        'CB_Obj_ALL
        '
        Me.CB_Obj_ALL.AutoSize = True
        Me.CB_Obj_ALL.Location = New System.Drawing.Point(17, 28)
        Me.CB_Obj_ALL.Name = "CB_Obj_ALL"
        Me.CB_Obj_ALL.Size = New System.Drawing.Size(165, 17)
        Me.CB_Obj_ALL.TabIndex = 0
        Me.CB_Obj_ALL.Text = "All objects available in device"
        Me.CB_Obj_ALL.UseVisualStyleBackColor = True
        '
        'GB_Properties
        '
        Me.GB_Properties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_All)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Out_Of_Service)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Reliability)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Event_State)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Status_Flags)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_High_Limit)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Low_Limit)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Max_Pres_Value)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Min_Pres_Value)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Units)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Description)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Present_Value)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Object_Type)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Object_Name)
        Me.GB_Properties.Controls.Add(Me.CB_Prop_Object_Identifier)
        Me.GB_Properties.Location = New System.Drawing.Point(438, 12)
        Me.GB_Properties.Name = "GB_Properties"
        Me.GB_Properties.Size = New System.Drawing.Size(420, 323)
        Me.GB_Properties.TabIndex = 1
        Me.GB_Properties.TabStop = False
        Me.GB_Properties.Text = "BACnet Object Properties"
        '
        'CB_Prop_All
        '
        Me.CB_Prop_All.AutoSize = True
        Me.CB_Prop_All.Location = New System.Drawing.Point(18, 28)
        Me.CB_Prop_All.Name = "CB_Prop_All"
        Me.CB_Prop_All.Size = New System.Drawing.Size(174, 17)
        Me.CB_Prop_All.TabIndex = 35
        Me.CB_Prop_All.Text = "All properties available in object"
        Me.CB_Prop_All.UseVisualStyleBackColor = True
        '
        'CB_Prop_Out_Of_Service
        '
        Me.CB_Prop_Out_Of_Service.AutoSize = True
        Me.CB_Prop_Out_Of_Service.Location = New System.Drawing.Point(243, 212)
        Me.CB_Prop_Out_Of_Service.Name = "CB_Prop_Out_Of_Service"
        Me.CB_Prop_Out_Of_Service.Size = New System.Drawing.Size(102, 17)
        Me.CB_Prop_Out_Of_Service.TabIndex = 34
        Me.CB_Prop_Out_Of_Service.Text = "Out_Of_Service"
        Me.CB_Prop_Out_Of_Service.UseVisualStyleBackColor = True
        '
        'CB_Prop_Reliability
        '
        Me.CB_Prop_Reliability.AutoSize = True
        Me.CB_Prop_Reliability.Location = New System.Drawing.Point(243, 189)
        Me.CB_Prop_Reliability.Name = "CB_Prop_Reliability"
        Me.CB_Prop_Reliability.Size = New System.Drawing.Size(70, 17)
        Me.CB_Prop_Reliability.TabIndex = 33
        Me.CB_Prop_Reliability.Text = "Reliability"
        Me.CB_Prop_Reliability.UseVisualStyleBackColor = True
        '
        'CB_Prop_Event_State
        '
        Me.CB_Prop_Event_State.AutoSize = True
        Me.CB_Prop_Event_State.Location = New System.Drawing.Point(243, 166)
        Me.CB_Prop_Event_State.Name = "CB_Prop_Event_State"
        Me.CB_Prop_Event_State.Size = New System.Drawing.Size(85, 17)
        Me.CB_Prop_Event_State.TabIndex = 32
        Me.CB_Prop_Event_State.Text = "Event_State"
        Me.CB_Prop_Event_State.UseVisualStyleBackColor = True
        '
        'CB_Prop_Status_Flags
        '
        Me.CB_Prop_Status_Flags.AutoSize = True
        Me.CB_Prop_Status_Flags.Location = New System.Drawing.Point(243, 143)
        Me.CB_Prop_Status_Flags.Name = "CB_Prop_Status_Flags"
        Me.CB_Prop_Status_Flags.Size = New System.Drawing.Size(87, 17)
        Me.CB_Prop_Status_Flags.TabIndex = 31
        Me.CB_Prop_Status_Flags.Text = "Status_Flags"
        Me.CB_Prop_Status_Flags.UseVisualStyleBackColor = True
        '
        'CB_Prop_High_Limit
        '
        Me.CB_Prop_High_Limit.AutoSize = True
        Me.CB_Prop_High_Limit.Location = New System.Drawing.Point(243, 120)
        Me.CB_Prop_High_Limit.Name = "CB_Prop_High_Limit"
        Me.CB_Prop_High_Limit.Size = New System.Drawing.Size(75, 17)
        Me.CB_Prop_High_Limit.TabIndex = 30
        Me.CB_Prop_High_Limit.Text = "High_Limit"
        Me.CB_Prop_High_Limit.UseVisualStyleBackColor = True
        '
        'CB_Prop_Low_Limit
        '
        Me.CB_Prop_Low_Limit.AutoSize = True
        Me.CB_Prop_Low_Limit.Location = New System.Drawing.Point(243, 97)
        Me.CB_Prop_Low_Limit.Name = "CB_Prop_Low_Limit"
        Me.CB_Prop_Low_Limit.Size = New System.Drawing.Size(73, 17)
        Me.CB_Prop_Low_Limit.TabIndex = 29
        Me.CB_Prop_Low_Limit.Text = "Low_Limit"
        Me.CB_Prop_Low_Limit.UseVisualStyleBackColor = True
        '
        'CB_Prop_Max_Pres_Value
        '
        Me.CB_Prop_Max_Pres_Value.AutoSize = True
        Me.CB_Prop_Max_Pres_Value.Location = New System.Drawing.Point(243, 74)
        Me.CB_Prop_Max_Pres_Value.Name = "CB_Prop_Max_Pres_Value"
        Me.CB_Prop_Max_Pres_Value.Size = New System.Drawing.Size(106, 17)
        Me.CB_Prop_Max_Pres_Value.TabIndex = 26
        Me.CB_Prop_Max_Pres_Value.Text = "Max_Pres_Value"
        Me.CB_Prop_Max_Pres_Value.UseVisualStyleBackColor = True
        '
        'CB_Prop_Min_Pres_Value
        '
        Me.CB_Prop_Min_Pres_Value.AutoSize = True
        Me.CB_Prop_Min_Pres_Value.Location = New System.Drawing.Point(243, 51)
        Me.CB_Prop_Min_Pres_Value.Name = "CB_Prop_Min_Pres_Value"
        Me.CB_Prop_Min_Pres_Value.Size = New System.Drawing.Size(103, 17)
        Me.CB_Prop_Min_Pres_Value.TabIndex = 25
        Me.CB_Prop_Min_Pres_Value.Text = "Min_Pres_Value"
        Me.CB_Prop_Min_Pres_Value.UseVisualStyleBackColor = True
        '
        'CB_Prop_Units
        '
        Me.CB_Prop_Units.AutoSize = True
        Me.CB_Prop_Units.Location = New System.Drawing.Point(40, 166)
        Me.CB_Prop_Units.Name = "CB_Prop_Units"
        Me.CB_Prop_Units.Size = New System.Drawing.Size(50, 17)
        Me.CB_Prop_Units.TabIndex = 24
        Me.CB_Prop_Units.Text = "Units"
        Me.CB_Prop_Units.UseVisualStyleBackColor = True
        '
        'CB_Prop_Description
        '
        Me.CB_Prop_Description.AutoSize = True
        Me.CB_Prop_Description.Location = New System.Drawing.Point(40, 143)
        Me.CB_Prop_Description.Name = "CB_Prop_Description"
        Me.CB_Prop_Description.Size = New System.Drawing.Size(79, 17)
        Me.CB_Prop_Description.TabIndex = 23
        Me.CB_Prop_Description.Text = "Description"
        Me.CB_Prop_Description.UseVisualStyleBackColor = True
        '
        'CB_Prop_Present_Value
        '
        Me.CB_Prop_Present_Value.AutoSize = True
        Me.CB_Prop_Present_Value.Location = New System.Drawing.Point(40, 120)
        Me.CB_Prop_Present_Value.Name = "CB_Prop_Present_Value"
        Me.CB_Prop_Present_Value.Size = New System.Drawing.Size(95, 17)
        Me.CB_Prop_Present_Value.TabIndex = 22
        Me.CB_Prop_Present_Value.Text = "Present_Value"
        Me.CB_Prop_Present_Value.UseVisualStyleBackColor = True
        '
        'CB_Prop_Object_Type
        '
        Me.CB_Prop_Object_Type.AutoSize = True
        Me.CB_Prop_Object_Type.Location = New System.Drawing.Point(40, 97)
        Me.CB_Prop_Object_Type.Name = "CB_Prop_Object_Type"
        Me.CB_Prop_Object_Type.Size = New System.Drawing.Size(87, 17)
        Me.CB_Prop_Object_Type.TabIndex = 21
        Me.CB_Prop_Object_Type.Text = "Object_Type"
        Me.CB_Prop_Object_Type.UseVisualStyleBackColor = True
        '
        'CB_Prop_Object_Name
        '
        Me.CB_Prop_Object_Name.AutoSize = True
        Me.CB_Prop_Object_Name.Location = New System.Drawing.Point(40, 74)
        Me.CB_Prop_Object_Name.Name = "CB_Prop_Object_Name"
        Me.CB_Prop_Object_Name.Size = New System.Drawing.Size(91, 17)
        Me.CB_Prop_Object_Name.TabIndex = 20
        Me.CB_Prop_Object_Name.Text = "Object_Name"
        Me.CB_Prop_Object_Name.UseVisualStyleBackColor = True
        '
        'CB_Prop_Object_Identifier
        '
        Me.CB_Prop_Object_Identifier.AutoSize = True
        Me.CB_Prop_Object_Identifier.Checked = True
        Me.CB_Prop_Object_Identifier.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_Prop_Object_Identifier.Enabled = False
        Me.CB_Prop_Object_Identifier.Location = New System.Drawing.Point(40, 51)
        Me.CB_Prop_Object_Identifier.Name = "CB_Prop_Object_Identifier"
        Me.CB_Prop_Object_Identifier.Size = New System.Drawing.Size(103, 17)
        Me.CB_Prop_Object_Identifier.TabIndex = 19
        Me.CB_Prop_Object_Identifier.Text = "Object_Identifier"
        Me.CB_Prop_Object_Identifier.UseVisualStyleBackColor = True
        '
        'B_OK
        '
        Me.B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.B_OK.Location = New System.Drawing.Point(789, 346)
        Me.B_OK.Name = "B_OK"
        Me.B_OK.Size = New System.Drawing.Size(87, 30)
        Me.B_OK.TabIndex = 2
        Me.B_OK.Text = "OK"
        Me.B_OK.UseVisualStyleBackColor = True
        '
        'frm_Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(889, 380)
        Me.Controls.Add(Me.B_OK)
        Me.Controls.Add(Me.GB_Properties)
        Me.Controls.Add(Me.GB_Objects)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frm_Settings"
        Me.Text = "CALLARO BACnet Browser - Settings"
        Me.TopMost = True
        Me.GB_Objects.ResumeLayout(False)
        Me.GB_Objects.PerformLayout()
        Me.GB_Properties.ResumeLayout(False)
        Me.GB_Properties.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GB_Objects As GroupBox
    Friend WithEvents GB_Properties As GroupBox
    Friend WithEvents B_OK As Button
    Friend WithEvents CB_Obj_BO As CheckBox
    Friend WithEvents CB_Obj_BI As CheckBox
    Friend WithEvents CB_Obj_AV As CheckBox
    Friend WithEvents CB_Obj_AO As CheckBox
    Friend WithEvents CB_Obj_AI As CheckBox
    Friend WithEvents CB_Obj_Device As CheckBox
    Friend WithEvents CB_Obj_ALL As CheckBox
    Friend WithEvents CB_Obj_pIntV As CheckBox
    Friend WithEvents CB_Obj_IntV As CheckBox
    Friend WithEvents CB_Obj_OctetStr As CheckBox
    Friend WithEvents CB_Obj_BitStr As CheckBox
    Friend WithEvents CB_Obj_LAV As CheckBox
    Friend WithEvents CB_Obj_ChrStr As CheckBox
    Friend WithEvents CB_Obj_Sched As CheckBox
    Friend WithEvents CB_Obj_Cal As CheckBox
    Friend WithEvents CB_Obj_MSV As CheckBox
    Friend WithEvents CB_Obj_MSO As CheckBox
    Friend WithEvents CB_Obj_MSI As CheckBox
    Friend WithEvents CB_Obj_BV As CheckBox
    Friend WithEvents CB_Prop_All As CheckBox
    Friend WithEvents CB_Prop_Out_Of_Service As CheckBox
    Friend WithEvents CB_Prop_Reliability As CheckBox
    Friend WithEvents CB_Prop_Event_State As CheckBox
    Friend WithEvents CB_Prop_Status_Flags As CheckBox
    Friend WithEvents CB_Prop_High_Limit As CheckBox
    Friend WithEvents CB_Prop_Low_Limit As CheckBox
    Friend WithEvents CB_Prop_Max_Pres_Value As CheckBox
    Friend WithEvents CB_Prop_Min_Pres_Value As CheckBox
    Friend WithEvents CB_Prop_Units As CheckBox
    Friend WithEvents CB_Prop_Description As CheckBox
    Friend WithEvents CB_Prop_Present_Value As CheckBox
    Friend WithEvents CB_Prop_Object_Type As CheckBox
    Friend WithEvents CB_Prop_Object_Name As CheckBox
    Friend WithEvents CB_Prop_Object_Identifier As CheckBox
End Class
