' resultDropC pairs a param with an integer index, and compileex is an exception that can carry
' the blockC and param it refers to.
Imports vpwidget
Imports OpenTK
Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Windows.Forms.Keys
Imports OpenTK.Graphics.OpenGL
Imports Microsoft.Win32.registry


Public Class resultDropC
    Public param As param
    Public idx As Integer
    Public Sub New(ByVal p As param, ByVal i As Integer)
        Me.param = p
        Me.idx = i
    End Sub
End Class


Public Class compileex : Inherits Exception
    Public blk As blockC
    Public prm As param
    ''' <summary>
    ''' With only a message, blk and prm stay Nothing.
    ''' </summary>
    Public Sub New(ByVal n As String)
        MyBase.new(n)
    End Sub
    Public Sub New(ByVal n As String, ByVal b As blockC, ByVal p As param)
        MyBase.new(n)
        Me.blk = b
        Me.prm = p
    End Sub
End Class
