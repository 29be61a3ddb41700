''' <summary>
''' Variablentypen beim SNMP-Treiber (SCC_Manager_V2), verglichen mit dem VariablenTyp der VDF.
''' </summary>
Public Module VKenum
    Public Enum VkVariablenTypen
        VKBOOL = 1
        VKBYTE = 2
        VKDWORD = 4
        VKREAL = 5
        VKSTRING = 6
        VKCHARACTER = 7
        VKDATE = 10
        VKTIME = 11
    End Enum
End Module
