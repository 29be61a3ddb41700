' Holds display settings for one piece of text: fore and back colors, font size, font style,
' padding and a shadow flag, with the text itself kept in Tag as an Object.
Imports CALROZO
Namespace Global.App.Styling

    Friend Class TextStyle

        Public Tag As Object
        Public FontSize As Integer
        Public ForeColor As System.Drawing.Color
        Public BackColor As System.Drawing.Color
        Public Padding As Integer
        Public Emphasis As System.Drawing.FontStyle
        Public UseShadow As Boolean

        ''' <summary>
        ''' Fills every field except UseShadow, which keeps its default False; size defaults to 8,
        ''' style to Regular, and spacing (stored as Padding) to 0.
        ''' </summary>
        Public Sub New(ByVal text As String, ByVal textColor As System.Drawing.Color, ByVal backgroundColor As System.Drawing.Color, Optional ByVal size As Integer = 8, _
                       Optional ByVal style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular, Optional ByVal spacing As Integer = 0)
            Me.Tag = text

            Me.ForeColor = textColor
            Me.BackColor = backgroundColor
            Me.FontSize = size
            Me.Emphasis = style
            Me.Padding = spacing
        End Sub


    End Class
End Namespace
