''' <summary>
''' Holds one global model of six legs, each with current, start and target values for angle, hip
''' and knee. setj writes targets for selected legs. adjust then moves the current values from start
''' to target in 50 ms steps, blocking the calling thread, and ui3Dhex draws from those current
''' values.
''' </summary>
Public Module hexm
    Public hexmod As New hexmodC
End Module

Public Class hexmodC
    Public leg(5) As legc
    Sub New()
        Dim i As Integer
        For i = 0 To 5
            leg(i) = New legc
        Next
    End Sub

    Sub reset()
        Dim i As Integer
        For i = 0 To 5
            leg(i).reset()
        Next

    End Sub
    Public Class legc
        Public anglet, hipt, kneet As Double
        Public angle, hip, knee As Double
        Private hips, knees, ankles As Double
        Sub reset()
            angle = 0
            hip = 0
            knee = 0
            adjstart()
        End Sub
        Sub adjstart()
            hips = angle
            knees = hip
            ankles = knee
        End Sub
        Sub adj(ByVal p As Double, ByVal p1 As Double)
            angle = p * hips + p1 * anglet
            hip = p * knees + p1 * hipt
            knee = p * ankles + p1 * kneet
        End Sub

    End Class
    Public Enum modee
        setangle = 0
        sethip = 1
        setknee = 2
        addhip = 7
        addknee = 4
        addankle = 5
        sety = 3
    End Enum

    Sub adjust(ByVal msec As Integer)
        Dim i As Integer
        Dim p, p1 As Double
        For i = 0 To 5
            leg(i).adjstart()
        Next

        ' The step count is msec \ 50 + 1. For example, msec 500 gives p = 0, 0.1 … 1, and p 0.2
        ' eases to 0.2^1.3 ≈ 0.12, so motion starts slowly and, through the mirrored formula, also
        ' ends slowly.
        For i = 0 To msec \ 50
            p = i / (msec / 50)
            Select Case p
                Case Is < 0.5
                    p = p ^ 1.3
                Case Else
                    p = (1 - p) ^ 1.3
                    p = 1 - p
            End Select
            p1 = 1 - p
            Threading.Thread.Sleep(50)
            ' When the emulator stops, the move aborts and leaves the legs between start and
            ' target without the final snap.
            If Not emulator.run Then Exit Sub
            For j = 0 To 5
                leg(j).adj(p1, p)
            Next
        Next
        For j = 0 To 5
            leg(j).adj(0, 1)
        Next
    End Sub

    Sub setj(ByVal which As Integer, ByVal how As Integer, ByVal amt As Integer)
        Dim i As Integer
        For i = 0 To 5
            ' which is a bit mask over legs: 5 (binary 101) selects legs 0 and 2. how follows the
            ' modee values, and any unlisted value changes nothing.
            If (which And (1 << i)) > 0 Then
                With leg(i)
                    Select Case how
                        Case 0
                            .anglet = amt
                        Case 1
                            .hipt = amt
                        Case 2
                            .kneet = amt
                        Case 7
                            .anglet += amt
                        Case 4
                            .hipt += amt
                        Case 5
                            .kneet += amt
                        Case 3
                            .hipt = amt
                            .kneet = amt
                    End Select
                End With
            End If
        Next
    End Sub

End Class
