''' <summary>
''' Implements Schnittstellen.iDRANETRA_Status, so an instance can be registered as that interface's
''' status callback. None of the three handlers touches its arguments, so the ByRef arrays go back
''' to the caller unchanged.
''' </summary>
Public Class CCallBack
    Implements Schnittstellen.iDRANETRA_Status

    ''' <summary>
    ''' Wird aufgerufen, wenn ein Fehler auftritt.
    ''' Mapping interface method: Schnittstellen.iDRANETRA_Status.DRANETRA_Fehler
    ''' </summary>
Public Sub DRANETRA_Fehler(ByVal KanalNR As Short, ByVal sFehler As String, ByVal iFehlerNR As Short, ByRef iVKKDat() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_Fehler

End Sub

    ''' <summary>
    ''' Wird aufgerufen, wenn ein Auftrag fertig bearbeitet worden ist.
    ''' Mapping interface method: Schnittstellen.iDRANETRA_Status.DRANETRA_AuftragFertig
    ''' </summary>
Public Sub DRANETRA_AuftragFertig(ByVal KanalNR As Short, ByVal AuftragNR As Short, ByRef iVKKDat() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_AuftragFertig

End Sub

    ''' <summary>
    ''' Wird bei einem Ereignis aufgerufen.
    ''' Mapping interface method: Schnittstellen.iDRANETRA_Status.DRANETRA_Ereignis
    ''' </summary>
Public Sub DRANETRA_Ereignis(ByVal KanalNR As Short, ByRef iVDF() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_Ereignis

End Sub


End Class
