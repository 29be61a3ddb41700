''' <summary>
''' Holds a name/value structure and a public Queue, passed to error handlers as context.
''' </summary>
Public Class CFehlerVariablen
	
	Public Structure Variable
		Public Name As String
		Public Wert As String
	End Structure
	
	Public Variablen As Queue
	
	Public Sub VariableHinzufügen(ByVal Name As String, ByVal Wert As Object)
	End Sub
	
End Class
