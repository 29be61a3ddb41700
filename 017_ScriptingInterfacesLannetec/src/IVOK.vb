''' <summary>
''' Reached through IScript.CALROZO. Its single member acts on one PV selected by group and PV number.
''' </summary>
Public Partial Interface IVOK
    Sub ABSCHALTEN(ByVal vaGruppe As Int32, ByVal vaPVNR As Int32)
End Interface
