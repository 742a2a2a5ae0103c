' Holds one requirement record and maps it to and from a "req" XML element through a default
' property indexed by the owning XmlDocument. Reading the property builds a new element through
' createxmlnode without adding it to the document, and assigning it copies the element's
' attributes into the fields. fullfile and inlinetxt are not part of this mapping.
Imports System.Xml
Imports vpwidget.globals
Public Class objC

    Public fullfile As String
    Public file As String
    Public pubinit As String
    Public inline As String
    Public inlinetxt() As String
    Public name As String
    Public main As String
    Public req As String
    Public must As String
    Public categ As String

#Region "storage block requirements"
    Public cogs As Integer
    Public stack As Integer
#End Region

    Default Public Property xml(ByVal dom As XmlDocument) As XmlElement
        Get
            Return createxmlnode(dom)
        End Get
        Set(ByVal value As XmlElement)
            Dim tstr As String
            name = value.GetAttribute("name")
            tstr = value.GetAttribute("file")
            ' A missing or empty file attribute keeps the current file value instead of blanking
            ' it. Every other string field is overwritten and becomes empty when its attribute is
            ' absent.
            If tstr > "" Then
                file = tstr
            End If
            pubinit = value.GetAttribute("pub")
            cogs = pvali(value.GetAttribute("cogs"))
            stack = pvali(value.GetAttribute("stack"))
            main = value.GetAttribute("main")
            must = value.GetAttribute("must")
            categ = value.GetAttribute("category")
            inline = value.GetAttribute("inline")
            req = value.GetAttribute("req")
        End Set
    End Property

    Public Function createxmlnode(ByVal xdoc As XmlDocument) As XmlElement
        Dim r As XmlElement
        r = xdoc.CreateElement("req")
        r.SetAttribute("name", name)
        r.SetAttribute("file", file)
        r.SetAttribute("category", categ)
        ' name, file and category are always written. The other attributes are written only when
        ' non-empty or non-zero, so a record with cogs 0 produces no cogs attribute.
        If pubinit > "" Then r.SetAttribute("pub", pubinit)
        If cogs <> 0 Then r.SetAttribute("cogs", cogs.ToString())
        If stack <> 0 Then r.SetAttribute("stack", stack.ToString())
        If main > "" Then r.SetAttribute("main", main)
        If must > "" Then r.SetAttribute("must", must)
        If inline > "" Then r.SetAttribute("inline", inline)
        If req > "" Then r.SetAttribute("req", req)
        Return r
    End Function

End Class
