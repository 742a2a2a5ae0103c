''' <summary>
''' Turns value and type into file references: setxml writes a curTab.dir path, using the say
''' extension for speech, while getcode and getdat give the bare value.type name.
''' </summary>
Public MustInherit Class gpPick
    Inherits visualParam
    Overrides Sub setxml(ByVal v As System.Xml.XmlElement)
        Dim f As String = String.Format("{0}\{1}.{2}", curTab.dir, value, If(type = "speech", "say", CStr(type)))
        v.SetAttribute("file", f)
    End Sub
    Overrides Sub getcode( ByRef c2 As String,ByRef rval As String)
        Dim f As String = (value & "." & (CStr(type)))
        rval = "@" & objfy(f)

    End Sub

    Overrides Function getdat() As String
        Return value & "." & (CStr(type))
    End Function

End Class
