Imports System.Net
Imports System.Reflection
Imports System.Security

Namespace vpwidget
    ''' <summary>
    ''' A small XML-RPC server: answers methodCall posts to uri with the public methods of svc
    ''' that carry an XmlRpcMethod attribute (its first argument is the method name). Parameters
    ''' are passed as strings; results are answered as int, boolean, double or string.
    ''' </summary>
    Public Class xmlrpcServer
        ''' <summary>
        ''' The listener is started in the constructor and stopped by dostop; serve runs only while
        ''' it is listening.
        ''' </summary>
        Private lis As HttpListener
        Private svc As ListenerService
        Private th As Threading.Thread

        ''' <summary>
        ''' callm looks up callable methods on the runtime type of the instance passed in, so a
        ''' subclass supplies them.
        ''' </summary>
        Public Class ListenerService
        End Class

        Public Sub New(ByVal svc As ListenerService, ByVal uri As String)
            Me.svc = svc
            lis = New HttpListener
            ' HttpListener requires each prefix to end with "/", so one is appended when the uri
            ' lacks it.
            lis.Prefixes.Add(If(uri.EndsWith("/"), uri, uri & "/"))
            lis.Start()
            th = New Threading.Thread(AddressOf serve)
            ' A background thread does not keep the process alive once the program exits.
            th.IsBackground = True
            th.Start()
        End Sub

        Public Sub dostop()
            Try
                lis.Stop()
                lis.Close()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Requests are handled one at a time: the next GetContext waits until the current answer
        ''' is written.
        ''' </summary>
        Private Sub serve()
            While lis.IsListening
                Dim c As HttpListenerContext
                Try
                    c = lis.GetContext
                Catch
                    ' GetContext throws once dostop has stopped the listener, which ends this
                    ' thread.
                    Exit While
                End Try
                Dim ans As String
                Try
                    Dim x As New Xml.XmlDocument
                    x.Load(c.Request.InputStream)
                    ' A body without methodName gives Nothing here, and the exception this raises
                    ' is answered as a fault below.
                    Dim mn As String = x.SelectSingleNode("/methodCall/methodName").InnerText.Trim
                    Dim ps As New List(Of String)
                    For Each v As Xml.XmlNode In x.SelectNodes("/methodCall/params/param/value")
                        ' InnerText drops the type tags, so <int>5</int> and <string>5</string>
                        ' both arrive as "5".
                        ps.Add(v.InnerText)
                    Next
                    Dim r As Object = callm(mn, ps)
                    ' Any other result, Nothing included, is answered as a string; a Boolean True
                    ' goes out as <boolean>1</boolean>.
                    Dim t As String = If(TypeOf r Is Integer, "int", If(TypeOf r Is Boolean, "boolean", If(TypeOf r Is Double, "double", "string")))
                    If TypeOf r Is Boolean Then r = If(r, 1, 0)
                    ans = "<?xml version=""1.0""?><methodResponse><params><param><value><" & t & ">" & SecurityElement.Escape(If(r Is Nothing, "", r.ToString)) & "</" & t & "></value></param></params></methodResponse>"
                Catch ex As Exception
                    ' Reflection wraps what the called method throws in a
                    ' TargetInvocationException, so the inner message is sent to show the method's
                    ' own error.
                    Dim m As String = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message)
                    ans = "<?xml version=""1.0""?><methodResponse><fault><value><struct><member><name>faultCode</name><value><int>1</int></value></member><member><name>faultString</name><value><string>" & SecurityElement.Escape(m) & "</string></value></member></struct></value></fault></methodResponse>"
                End Try
                ' A failed write, such as a client that hung up, is ignored so the loop keeps
                ' serving.
                Try
                    Dim b = Text.Encoding.UTF8.GetBytes(ans)
                    c.Response.ContentType = "text/xml"
                    c.Response.ContentLength64 = b.Length
                    c.Response.OutputStream.Write(b, 0, b.Length)
                    c.Response.Close()
                Catch
                End Try
            End While
        End Sub

        Private Function callm(ByVal name As String, ByVal ps As List(Of String)) As Object
            For Each m As MethodInfo In svc.GetType.GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                For Each a As CustomAttributeData In m.GetCustomAttributesData
                    ' The attribute is matched by its type name alone, and its first constructor
                    ' argument is the remote method name.
                    If a.AttributeType.Name <> "XmlRpcMethodAttribute" OrElse a.ConstructorArguments.Count = 0 Then Continue For
                    If CStr(a.ConstructorArguments(0).Value) <> name Then Continue For
                    Dim pl = m.GetParameters
                    Dim args(pl.Length - 1) As Object
                    For i As Integer = 0 To pl.Length - 1
                        ' Arguments go by position: a three-parameter method called with one value
                        ' gets (v, "", ""), and extra values are dropped.
                        args(i) = If(i < ps.Count, ps(i), "")
                    Next
                    ' the service reads and sets the program's variables: that runs on the program's UI thread
                    Dim f As Control = TryCast(extd.mainform, Control)
                    ' Invoke blocks this thread until the UI thread has run the call and passes
                    ' back its result.
                    If f IsNot Nothing AndAlso f.IsHandleCreated AndAlso f.InvokeRequired Then Return f.Invoke(New Func(Of Object)(Function() m.Invoke(svc, args)))
                    Return m.Invoke(svc, args)
                Next
            Next
            ' The serve loop turns this into a fault answer.
            Throw New Exception("no such method:" & name)
        End Function
    End Class
End Namespace
