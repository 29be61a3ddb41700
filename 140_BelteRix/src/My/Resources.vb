Namespace My.Resources

    ''' <summary>
    ''' The form's button images; the pictures are missing, so each is a blank placeholder of
    ''' 32x32 pixels.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Friend ReadOnly Property Rezept_Laden As System.Drawing.Bitmap = New System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property Rezept_Speichern As System.Drawing.Bitmap = New System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property Kreis_2_einfach_grün_32px As System.Drawing.Bitmap = New System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property Style_4_Grau_32px As System.Drawing.Bitmap = New System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property Style_4_Grün_32px As System.Drawing.Bitmap = New System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property Style_4_Rot_32px As System.Drawing.Bitmap = New System.Drawing.Bitmap(32, 32)
    End Module

End Namespace
