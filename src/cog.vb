' Runs a block on its own thread with a fresh local frame pushed onto its context, then calls
' emu.drawend. ctxC keeps a stack of local frames paired with integer states, index 0 being
' innermost, and resolves names through that frame, d.dat, constants, then definedArrays.
Option Explicit On
Option Strict On

Imports System.Threading
Imports vpwidget

Public Class cogC
    Private b As blockC
    Private c As ctxC
    Public t As New Thread(AddressOf bstart)
    Public Sub New(_b As blockC, _c As ctxC)
        b = _b
        c = _c
    End Sub
    Public Sub start()
        t.Start()
    End Sub
    Private Sub bstart()
        ' The frame goes in before dob so the block's locals sit at index 0.
        c.push(New blockC.localC())
        emu.dob(b, c)
        ' t is Nothing once dob has returned.
        t = Nothing
        emu.drawend()
    End Sub
End Class
Module emulatorglob

Public emu As New emulator()
Public cogs As New List(Of cogC)

End Module

Public Class ctxC
    Public constants As New Dictionary(Of String, String)
    Private localV As New List(Of blockC.localC)
    Public stateV As New List(Of Integer)
    Public state As breakE
    Public resstr As String
    Enum breakE
        noneE
        breakE
        nextE
        returnE
        stopE
    End Enum
    ''' <summary>
    ''' Frame and state are inserted together so locals() and stateV(0) describe the same level; pop
    ''' removes both.
    ''' </summary>
    Public Sub push(ff As blockC.localC)
        localV.Insert(0, ff)
        stateV.Insert(0, 0)
    End Sub
    Public Sub pop()
        localV.RemoveAt(0)
        stateV.RemoveAt(0)
    End Sub
    Public Function locals() As blockC.localC
        Return localV.Item(0)
    End Function
    Public Default Property vr(ByVal name As String) As String
        Get
            Dim print As String = ""
            Dim ex As extch
            ' The first source that knows the name wins, and an unknown name reads as "".
            If localV.Count > 0 AndAlso localV(0).getV(name, print) Then Return print
            ex = d.dat.lookup(name, False)
            If ex IsNot Nothing Then Return ex.strval
            If constants.ContainsKey(name) Then Return constants(name)
            If definedArrays.ContainsKey(name) Then Return definedArrays(name).str
            Return ""
        End Get
        Set(value As String)
            Dim ex As extch
            ' Constants are skipped, and a name found nowhere is not created.
            If localV.Count > 0 AndAlso localV(0).setV(name, value, False) Then Return
            ex = d.dat.lookup(name, False)
            If ex IsNot Nothing Then
                ex.strval = value
                Return
            End If
            If definedArrays.ContainsKey(name) Then
                definedArrays(name).str = value
                Return
            End If
        End Set
    End Property

    Public WriteOnly Property result() As Integer
        Set(ByVal value As Integer)
            ' The value is kept as text, so 42 becomes "42".
            resstr = value.ToString()
        End Set
    End Property
End Class
