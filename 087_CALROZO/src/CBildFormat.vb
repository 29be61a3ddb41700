' A CSteuerelement-derived control that hides itself whenever a paint reaches it: both paint
' overrides set Visible to False instead of drawing, and Aktualisieren does nothing.
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms

Public Class CBildFormat
    Inherits CSteuerelement

    Public Overrides Sub Aktualisieren()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Visible = True Then
            Visible = False
        End If
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        If Visible = True Then
            Visible = False
        End If
    End Sub
End Class
