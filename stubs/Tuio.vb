' Replacement for the outside TUIO listener (namespace TUIO, class TuioLib), written from the program's callers.
' It listens for UDP on the given port of this machine (127.0.0.1), decodes OSC 1.0 packets (plain messages and
' #bundle) and keeps the latest position of each TUIO item:
'   /tuio/2Dobj set s_id id x y a ...  -> kept under the fiducial id (x, y, angle)
'   /tuio/2Dcur set s_id x y ...       -> kept under the session id (x, y, angle 0)
' update(id, x, y, a) gives x and y scaled from 0..1 to 0..1000 and the angle in whole degrees; for an id that has
' not been seen it leaves the three values as they are. stop() closes the socket.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace TUIO

    Public Class TuioLib
        Private udp As UdpClient
        Private rx As Thread
        Private running As Boolean
        Private items As New Dictionary(Of Integer, Single())

        Public Sub New(port As Integer)
            udp = New UdpClient(New IPEndPoint(IPAddress.Loopback, port))
            running = True
            rx = New Thread(AddressOf receive)
            rx.IsBackground = True
            rx.Start()
        End Sub

        Public Sub update(id As Integer, ByRef x As Integer, ByRef y As Integer, ByRef a As Integer)
            SyncLock items
                Dim p As Single() = Nothing
                If Not items.TryGetValue(id, p) Then Exit Sub
                x = CInt(p(0) * 1000)
                y = CInt(p(1) * 1000)
                a = CInt(p(2) * 180 / Math.PI)
            End SyncLock
        End Sub

        Public Sub [stop]()
            running = False
            udp.Close()
            rx.Join(1000)
        End Sub

        Private Sub receive()
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            While running
                Try
                    Dim b = udp.Receive(from)
                    packet(b, 0, b.Length)
                Catch ex As SocketException
                    Exit While
                Catch ex As ObjectDisposedException
                    Exit While
                Catch ex As Exception
                    ' a packet that does not decode is dropped
                End Try
            End While
        End Sub

        ' one OSC packet: a bundle of elements or a single message
        Private Sub packet(b As Byte(), st As Integer, len As Integer)
            Dim p = st
            If len >= 16 AndAlso ostr(b, p) = "#bundle" Then
                p += 8 ' time tag
                While p + 4 <= st + len
                    Dim n = oint(b, p)
                    packet(b, p, n)
                    p += n
                End While
            Else
                message(b, st, len)
            End If
        End Sub

        Private Sub message(b As Byte(), st As Integer, len As Integer)
            Dim p = st
            Dim addr = ostr(b, p)
            If addr <> "/tuio/2Dobj" And addr <> "/tuio/2Dcur" Then Exit Sub
            Dim tags = ostr(b, p)
            Dim args As New List(Of Object)
            For Each t In tags.TrimStart(","c)
                Select Case t
                    Case "i"c : args.Add(oint(b, p))
                    Case "f"c : args.Add(BitConverter.ToSingle(be(b, p), 0))
                    Case "s"c : args.Add(ostr(b, p))
                    Case Else : Exit For
                End Select
            Next
            If args.Count = 0 OrElse Not "set".Equals(args(0)) Then Exit Sub
            SyncLock items
                If addr = "/tuio/2Dobj" AndAlso args.Count >= 6 Then
                    items(CInt(args(2))) = New Single() {CSng(args(3)), CSng(args(4)), CSng(args(5))}
                ElseIf addr = "/tuio/2Dcur" AndAlso args.Count >= 4 Then
                    items(CInt(args(1))) = New Single() {CSng(args(2)), CSng(args(3)), 0}
                End If
            End SyncLock
        End Sub

        ' OSC string: ASCII, ended by 0 and padded to 4 bytes
        Private Function ostr(b As Byte(), ByRef p As Integer) As String
            Dim e = Array.IndexOf(b, CByte(0), p)
            If e < 0 Then e = b.Length
            Dim s = Encoding.ASCII.GetString(b, p, e - p)
            p = (e + 4) And Not 3
            Return s
        End Function

        ' 4 bytes, big-endian on the wire, turned to the machine's order
        Private Function be(b As Byte(), ByRef p As Integer) As Byte()
            Dim r = New Byte() {b(p), b(p + 1), b(p + 2), b(p + 3)}
            p += 4
            If BitConverter.IsLittleEndian Then Array.Reverse(r)
            Return r
        End Function

        Private Function oint(b As Byte(), ByRef p As Integer) As Integer
            Return BitConverter.ToInt32(be(b, p), 0)
        End Function
    End Class

End Namespace
