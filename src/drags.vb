''' <summary>
''' Groups one drag's segment, mode, flag, state, down and now points.
''' </summary>
Public Structure drags
	Dim segm As segmentC
	Dim mode As Integer
	Dim inv As Boolean
	Dim state As statec
	Dim down As Point
	Dim now As Point
	Dim starttrn As Double
End Structure
