' Non-generic IComparer, usable by sorts such as ArrayList.Sort.
Imports System.Collections

Public Class CLDComparer
	Implements IComparer
	
	Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
		Return 0
	End Function
	
End Class
