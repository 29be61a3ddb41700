''' <summary>
''' Ausführung eines Skripts (IScript.Modus): 0 bei jedem Durchlauf, sonst nur bei gesetztem
''' Trigger-Bit (VDF_GR, VDF_PV, VDF_Offset).
''' </summary>
Public Enum CSC_EXECUTION_MODE
    exec_always = 0
End Enum
