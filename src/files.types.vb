Imports System.Reflection

Partial Module files
    ''' <summary>The types of a plug-in assembly; when some cannot be loaded, the ones that can.</summary>
    Public Function GetTypesHack(ByVal a As Assembly) As Type()
        Try
            Return a.GetTypes()
        Catch ex As ReflectionTypeLoadException
            Return ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
    End Function
End Module
