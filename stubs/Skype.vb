' Stand-in for the outside chat COM library (namespace SKYPE4COMLib). The desktop chat service it talked to no
' longer exists, so this is a plain local stand-in with the members the program calls: Attach connects to nothing,
' the current user is the local account, deliver() hands an incoming message to it (raising MessageStatus with
' status received, so the program's own handler runs), and SendMessage raises MessageStatus with status sent.
Namespace SKYPE4COMLib

    Public Enum TChatMessageStatus
        unknown
        sending
        sent
        received
        read
    End Enum

    ' a chat user; only the handle is read
    Public Class User
        Public Property Handle As String
        Public Sub New(handle As String)
            Me.Handle = handle
        End Sub
    End Class

    Public Class ChatMessage
        Public Property Body As String
        Public Property FromHandle As String
        Public Property Sender As User
        Public Sub New(fromHandle As String, body As String)
            Me.Body = body
            Me.FromHandle = fromHandle
            Sender = New User(fromHandle)
        End Sub
    End Class

    Public Delegate Sub ISkypeEvents_MessageStatusEventHandler(msg As ChatMessage, status As TChatMessageStatus)

    Public Class Skype
        Public Event MessageStatus As ISkypeEvents_MessageStatusEventHandler

        Private attached As Boolean

        Public ReadOnly Property CurrentUserHandle As String
            Get
                Return Environment.UserName
            End Get
        End Property

        ' there is no service left to attach to: the stand-in only notes that it is in use
        Public Sub Attach(protocol As Integer, wait As Boolean)
            attached = True
        End Sub

        ' no service to carry the text: the message is reported to the handlers as sent
        Public Function SendMessage(username As String, text As String) As ChatMessage
            Dim m As New ChatMessage(CurrentUserHandle, text)
            RaiseEvent MessageStatus(m, TChatMessageStatus.sent)
            Return m
        End Function

        ' hands a message from another user to the handlers, as the service did on a received message
        Public Sub deliver(fromHandle As String, body As String)
            If Not attached Then Exit Sub
            RaiseEvent MessageStatus(New ChatMessage(fromHandle, body), TChatMessageStatus.received)
        End Sub
    End Class

End Namespace
