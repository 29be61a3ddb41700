''' <summary>
''' Rest of IVOK: the field attribute write that the runtime's CVOK offers the scripts as
''' DG1_WriteFattr (087 SCRIPTHost.CVOK.FattrSchreiben.vb).
''' </summary>
Public Partial Interface IVOK
    Sub DG1_WriteFattr(FeldNR As Integer, AttribNR As Integer, Wert As Integer)
End Interface
