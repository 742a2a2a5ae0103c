''' <summary>
''' Pairs a type string with a dir string as one value.
''' </summary>
Public Structure platformtype
	Dim type As String
	Dim dir As String
End Structure
