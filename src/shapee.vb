''' <summary>
''' Lists eight shape kinds, from block and endblock to ui and import.
''' </summary>
Public Enum shapee
	block
	endblock
	rect
	start
	funct
	tempfunct
	ui
	import
End Enum
