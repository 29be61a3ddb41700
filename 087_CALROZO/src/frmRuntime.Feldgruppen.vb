''' <summary>
''' Feldgruppen: Felder, die zusammen bedient werden (Systemfeld Feldgruppierung und
''' Gruppenrechteck). Der neue Wert des bedienten Feldes geht an die anderen Felder derselben Art.
''' </summary>
Partial Public Class frmRuntime

    ''' <summary>
    ''' Feldnummern der gewählten Felder (Gruppe in Bearbeitung).
    ''' </summary>
    Public Function GetGroupEditList() As List(Of Integer)
        Dim liste As New List(Of Integer)
        For Each c As Control In Controls
            If TypeOf c Is CSteuerelement AndAlso CType(c, CSteuerelement).GroupMode_Choosen Then liste.Add(CType(c, CSteuerelement).Feldnummer)
        Next
        Return liste
    End Function

    ''' <summary>
    ''' Wählt genau die Felder mit diesen Feldnummern (eine leere Liste hebt die Auswahl auf).
    ''' </summary>
    Public Sub SetGroupEditMode(ByVal Felder As List(Of Integer))
        For Each c As Control In Controls
            If TypeOf c Is CSteuerelement Then
                Dim s As CSteuerelement = CType(c, CSteuerelement)
                s.GroupMode_Choosen = Felder.Contains(s.Feldnummer) AndAlso Not s.FieldgroupableBlocked
                s.Invalidate()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gruppe aktiv: ist das bediente Feld gewählt, bekommen alle gewählten Felder seinen Wert.
    ''' </summary>
    Public Sub SetGroupListValues(ByVal Feld As CSteuerelement, ByVal AlterWert As Object)
        If Not Feld.GroupMode_Choosen Then Exit Sub
        GruppeSchreiben(Feld, Function(s) s.GroupMode_Choosen)
    End Sub

    ''' <summary>
    ''' Gruppenrechteck: alle Felder im Rechteck GLB_GroupFieldsSimpleRect bekommen den Wert.
    ''' </summary>
    Public Sub SetGroupRectList(ByVal Feld As CSteuerelement)
        If Not GLB_GroupFieldsSimpleRect.IntersectsWith(Feld.Bounds) Then Exit Sub
        GruppeSchreiben(Feld, Function(s) GLB_GroupFieldsSimpleRect.IntersectsWith(s.Bounds))
    End Sub

    Private Sub GruppeSchreiben(ByVal Feld As CSteuerelement, ByVal Auswahl As Func(Of CSteuerelement, Boolean))
        If Feld.PVADResse.BitAnzahl = 0 Then Exit Sub
        Dim wert As Long = LesePVA(Feld.PVADResse)
        For Each c As Control In Controls
            If c Is Feld OrElse c.GetType IsNot Feld.GetType Then Continue For
            Dim s As CSteuerelement = CType(c, CSteuerelement)
            If s.FieldgroupableBlocked OrElse s.PVADResse.BitAnzahl = 0 OrElse Not Auswahl(s) Then Continue For
            SchreibePVA(s.PVADResse, wert)
        Next
    End Sub

End Class
