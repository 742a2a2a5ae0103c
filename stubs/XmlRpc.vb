' Stand-in for the outside XML-RPC library (namespace CookComputing.XmlRpc), written from the program's callers.
' It holds only the attribute that marks a service method with the XML-RPC name it answers to. The server that
' reads it (vpwidget.xmlrpcServer) finds the attribute by its type name and reads its Method property, so it
' needs no reference to this assembly.
Namespace CookComputing.XmlRpc

    <AttributeUsage(AttributeTargets.Method)>
    Public Class XmlRpcMethodAttribute
        Inherits Attribute

        ' the XML-RPC method name, e.g. "list", "get", "set"
        Public ReadOnly Property Method As String

        Public Sub New(method As String)
            Me.Method = method
        End Sub
    End Class

End Namespace
