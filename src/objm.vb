''' <summary>
''' Holds one shared planar two-link arm model whose target point is built from accumulated integer
''' move counts and then turned into shoulder and elbow angles. Callers can call move for relative
''' steps, target for absolute ones, and zero to set a new origin. move walks x, y and z toward the
''' new point in timed steps and calls rev after each step, so shoulderRad and elbowRad follow the
''' point. fwd maps the current angles back to a tip position in x1 and y1.
''' </summary>
Public Module objm
Public obj3mod As New obj3dc
End Module

Public Class obj3dc
	Public x As Double
	Public y As Double
	Public z As Double

    Public l1 As Double
    Public l2 As Double
    Public x1 As Double
	Public y1 As Double

	''' <summary>
	''' xm, ym and zm sum the steps since the last zero, while x0, y0 and z0 keep the sums that zero
	''' saved.
	''' </summary>
	Private xm As Integer
	Private ym As Integer
	Private zm As Integer
	Private x0 As Integer
	Private y0 As Integer
	Private z0 As Integer
	Public spd As Integer

	'current joint angles
	Public shoulderRad As Double
    Public elbowRad As Double

	Public Sub reset()
		l1 = 4
		l2 = 5
		spd = 500
		xm = 0
		ym = 0
		zm = 0
		zero()
    End Sub
    Public Sub New()
        reset()
	End Sub
	Sub speed(_x As Integer)
		spd = _x
	End Sub
	Sub zero()
		x0 = xm
		y0 = ym
		z0 = zm
		xm = 0
		ym = 0
		zm = 0
	End Sub
	''' <summary>
	''' For example, xm=100 gives tx=9, and zm=0 gives tz=-8, while zm=100 gives tz=0.
	''' </summary>
	Public Sub move(_x As Integer, _y As Integer, _z As Integer)
        xm += _x
        ym += _y
        zm += _z

		Dim a, b As Double
		Dim cos_prime As Double = 0.09
		Dim tx = xm * cos_prime
		Dim ty = ym * cos_prime
		Dim tz = -((100 - zm) * 8 / 100.0)

		' With spd=500, i runs 0,50,…,500, so there are 11 blends with b from 0 to 1, each
		' followed by a 50 ms sleep. The later assignment reaches the exact target even when spd
		' is not a multiple of 50.
		If (spd > 50) Then
			Dim tx0 = x
			Dim ty0 = y
			Dim tz0 = z
			For i = 0 To spd Step 50
				b = i / spd
				a = 1 - b
                x = a * tx0 + b * tx
                y = a * ty0 + b * ty
                z = a * tz0 + b * tz
                rev()
				Threading.Thread.Sleep(50)
			Next
		Else
			Threading.Thread.Sleep(Math.Max(10, spd))
		End If
        x = tx
        y = ty
        z = tz
        rev()
	End Sub
	Public Sub target(_x As Integer, _y As Integer, _z As Integer)
		' After move, xm equals _x+x0. For example, with x0=20, target(50,…) leaves xm at 70.
		move(_x - xm + x0, _y - ym + y0, _z - zm + z0)
	End Sub
	Public Sub fwd()
		x1 = l1 * Math.Cos(shoulderRad) + l2 * Math.Cos(shoulderRad + elbowRad)
		y1 = l1 * Math.Sin(shoulderRad) + l2 * Math.Sin(shoulderRad + elbowRad)
	End Sub
	''' <summary>
	''' Only x and y are used, so z never changes the angles.
	''' </summary>
	Public Sub rev()
		Dim alphaRad As Double
		' Law of cosines; a point beyond reach gives 0, one too close π. With l1=4 and l2=5, the point (9,0) yields
		' both angles 0.
		Dim cos_alpha As Double = (x ^ 2 + y ^ 2 - l1 ^ 2 - l2 ^ 2) / (2 * l1 * l2)
		elbowRad = If(cos_alpha > 1, 0, If(cos_alpha < -1, Math.PI, Math.Acos(cos_alpha)))

		cos_alpha = (x ^ 2 + y ^ 2 + l1 ^ 2 - l2 ^ 2) / (2 * l1 * Math.Sqrt(x ^ 2 + y ^ 2))
		alphaRad = If(cos_alpha > 1, 0, If(cos_alpha < -1, Math.PI, Math.Acos(cos_alpha)))

		shoulderRad = Math.Atan2(y, x) - alphaRad
    End Sub

End Class
