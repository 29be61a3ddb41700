' Declares shared protocol values for a service: a constant, an enumeration of command codes and
' an address-and-value structure.
Option Explicit On

Public Module Service_Helper
   'Service-Helper
   '---------------
   Public Const Anzahl_Offset As Integer = 169


   ''' <summary>
   ''' Explicit values keep each code fixed if members are reordered. The commands use even numbers
   ''' with gaps, such as 34, 36 and 60 to 78.
   ''' </summary>
   Enum Service_Aktion As Integer
#Region " Commands "
      Anmeldung = 0
      LiveCounterClient = 2 'Realtime
      CALROZO_STATUS = 4 'Realtime
      VKK_STATUS = 6
      Service_Time = 8
      Benutzerverwaltung_Update = 10
      Text_Update = 12
      WhiteList_Update = 14
      FB_Update = 16
      VDF_Update = 18
      Project_End = 20
      Project_Restart = 22
      Project_Info = 24
      Project_Name = 26
      Project_Directories = 28
      Script_Update = 30
      Script_Debug = 32
      DB_Debug = 38
      VDF_WATCH_Add = 40
      VDF_WATCH_Start = 42
      VDF_WATCH_End = 44
      VDF_WATCH_GetGroup = 46
      VDF_WATCH_GetArray = 48
      VDF_WATCH_GetPV = 50
      VDF_GetPV = 52
      VDF_GetGroup = 54
      VDF_GetArray = 56
      VDF_SetPV = 58
      Channel_Info = 80
      Channel_Info_Debug = 82
      Get_File = 90
      Put_File = 92
#End Region

      ''' <summary>
      ''' These values sit outside the command region, well above the highest command value, 92.
      ''' </summary>
      Token = 250
      Fehler = 252
   End Enum

   ''' <summary>
   ''' Value type: assignment copies the scalar fields, but copies share the one aWert array unless
   ''' it is replaced.
   ''' </summary>
   Public Structure l_struct
      'Addr_typ
      Public GR As Integer
      Public PV As Integer
      Public Datenbereich As Integer

      Public Offset As Integer
      Public Anzahl As Integer

      Public Wert As Short
      Public aWert() As Short

      Public From_GR As Integer
      Public From_PV As Integer

   End Structure

End Module
