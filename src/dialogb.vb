''' <summary>
''' An empty class, visible only within its assembly, with no members.
''' </summary>
Friend Class dialogb

End Class
