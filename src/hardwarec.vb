' Describes one hardware device that is loaded from a device.xml file. Each instance is cached in
' hardwareD under a "Platform.Device" name. createPlatform2Device must run first, because it fills
' platform2device, the map from each platform to its device keys and hardware folder names. The
' constructor resolves the folder through getdir, and read then parses the XML into vars, cons,
' custom blocks, template lines, include folders and import folders. doimport and filesChanged
' share filedated, which holds the timestamps used to detect edits to imported files.
Imports System.Text.RegularExpressions
Imports System.IO
Imports vpwidget.Extensions
Public Class hardwarec

  ''' <summary>
  ''' Orders files by name with the culture-sensitive String.Compare, for use when sorting FileInfo
  ''' lists.
  ''' </summary>
  Public Class MyCompare
    Implements System.Collections.Generic.IComparer(Of System.IO.FileInfo)
    Public Function Compare(ByVal x As FileInfo, ByVal y As FileInfo) As Integer _
     Implements IComparer(Of FileInfo).Compare
      Dim s As Integer = String.Compare(x.Name, y.Name)
      Return s
    End Function
  End Class

  ''' <summary>
  ''' These three flags are set only by read, based on d.name; read never sets them back to False.
  ''' </summary>
  Public stringify As Boolean
  Public typearg As Boolean
  Public arrayify As Boolean
  Public runtype As runE

  ''' <summary>
  ''' Builds the output path in folder d from pre, the current tab's file name (or "new" for an
  ''' unnamed tab) and extens. For example, pre "x_", an unnamed tab and extens ".spin" give
  ''' d\x_new.spin.
  ''' </summary>
  Public Function fname(ByVal d As String, Optional ByVal pre As String = "") As String
    Return pcmb(d, pre & If(curTab.named, Path.GetFileNameWithoutExtension(curTab.name), "new") & extens)
  End Function

  ''' <summary>
  ''' Produces "name:runtype", such as "Propeller.DemoBoard:2", which is the same form that
  ''' gethw(String) parses back.
  ''' </summary>
  Public Function cfg() As String
    Return String.Format("{0}:{1}", name, CType(runtype, Integer))
  End Function

  Public Shared Function gethw(ByVal p As String, ByVal t As String, Optional ByVal m As Integer = 0) As hardwarec
    Return gethw(p & "." & t, m)
  End Function
  ''' <summary>
  ''' A blank string falls back to Propeller.DemoBoard. The text after ":" is read through vali as
  ''' the run type, and 0 is used when there is no colon.
  ''' </summary>
  Public Shared Function gethw(ByVal s As String) As hardwarec
    If s.Trim = "" Then s = "Propeller.DemoBoard"
    Dim vv = s.Split(CChar(":"))
    Return gethw(vv(0), If(vv.Length > 1, vali(vv(1)), 0))
  End Function
  Public Shared Sub clearhw(ByVal s As String)
    hardwareD.Remove(s)
  End Sub
  ''' <summary>
  ''' Resolves and caches a device, then sets its run type on every call, including calls that hit
  ''' the cache. If any step throws, such as getdir on an unknown name, it retries once with
  ''' "DemoBoard" and rethrows if that retry also fails.
  ''' </summary>
  Public Shared Function gethw(ByVal s As String, ByVal m As Integer) As hardwarec
    'if there isn't a period with platform, find default platform from device
    Dim fellBack As Boolean = False
    Do
      Try
        ' A bare device name gets the first platform whose device map contains it as a prefix, so
        ' "DemoBoard" becomes "Propeller.DemoBoard".
        If s.IndexOf(".") = -1 Then
          For Each kvp In platform2device
            If kvp.Value.ContainsKey(s) Then s = kvp.Key & "." & s : Exit For
          Next
        End If
        Dim t As hardwarec = Nothing
        If Not hardwareD.TryGetValue(s, t) Then
          t = New hardwarec(s)
          ' The instance is cached before read runs, so a failure inside read still leaves the
          ' entry in hardwareD.
          hardwareD(s) = t
          t.read()
        End If
        t.runtype = CType(m, runE)
        Return t
      Catch ex As Exception
        If fellBack Then Throw
        fellBack = True
        s = "DemoBoard"
      End Try
    Loop
  End Function

  ''' <summary>
  ''' Builds platform2device by scanning each hardware subfolder that contains a device.xml, or adds
  ''' a single Propeller/DemoBoard entry when extd.idem is off.
  ''' </summary>
  Public Shared Sub createPlatform2Device()
    'for propeller, the platforms are stored as fields in the xml
    If extd.idem Then
      Dim customL As New Dictionary(Of String, String)
      For Each d2 As DirectoryInfo In (New DirectoryInfo(pcmb(extd.appdir, "hardware"))).GetDirectories
        Dim f = Path.Combine(d2.FullName, "device.xml")
        If (Not File.Exists(f)) Then Continue For

        Try
          ' A device var with the name "device" overrides this default platform.
          Dim platform As String = "Propeller"
          Dim sdev = d2.Name
          dom.Load(f)
          Dim hardwareNode = dom.GetElementsByTagName("hardware")(0)

          customL.Clear()
          Dim n As Xml.XmlElement
          For Each nn As Xml.XmlNode In hardwareNode.ChildNodes
            Dim nt = nn.Name
            If nt = "var" Then
              n = CType(nn, Xml.XmlElement)
              Dim tt = n.GetAttribute("name")
              If tt = "device" Then 'special case is device field for platform
                platform = n.GetAttribute("value")
              End If
              n = Nothing

            ElseIf nt = "custom" Then
              n = CType(nn, Xml.XmlElement)
              If n.HasAttribute("name") Then
                Dim ns = n.GetAttribute("name").Split(CChar(","))
                For Each v In ns
                  ' Each comma-separated custom name maps to this folder and becomes a device key
                  ' below, but only when the folder name has no period.
                  customL(v) = sdev
                Next
              End If
              n = Nothing
            End If
          Next

          Dim d2d As Dictionary(Of String, String) = Nothing
          If (Not platform2device.TryGetValue(platform, d2d)) Then
            d2d = New Dictionary(Of String, String)
            platform2device(platform) = d2d
          End If

          Dim sp = split(sdev, ".")
          ' For a folder named "A.B", the key is "B". A folder name with no period is its own key,
          ' unless custom names were given. Custom names never replace a key that already exists.
          If (sp.Length > 1) Then
            d2d(sp(1)) = sdev
          ElseIf customL.Count = 0 Then 'no periods prblm with seriallites
            d2d(sdev) = sdev
          Else
            For Each kvp In customL.Keys
              If Not d2d.ContainsKey(kvp) Then d2d(kvp) = sdev
            Next
          End If
        Catch ex As Exception
          ' Any parse error aborts the whole scan and is rethrown with the file path included.
          Throw New System.Exception("Problem loading hardware file:" & vbCrLf & f & vbCrLf & _
                                     "Please choose a valid xml file.  Error:" & ex.Message)
        End Try
      Next
    Else
      Dim d2d = New Dictionary(Of String, String)
      d2d("DemoBoard") = "DemoBoard"
      platform2device("Propeller") = d2d
    End If
  End Sub

  Public Shared Function getdir(ByVal platform As String, ByVal type As String) As String
    ' Throws KeyNotFoundException for an unknown platform or type, which is what triggers the
    ' fallback in gethw.
    Return platform2device(platform)(type)
  End Function

  ''' <summary>
  ''' Returns a sorted copy, so callers can change it without affecting the map.
  ''' </summary>
  Public Shared Function getdevices(ByVal platform As String) As String()
    Dim l As New List(Of String)
    l.AddRange(platform2device(platform).Keys)
    l.Sort()
    Return l.ToArray
  End Function

  Public Shared Function getplatforms() As String()
    Dim l As New List(Of String)
    l.AddRange(platform2device.Keys)
    l.Sort()
    Return l.ToArray
  End Function

  Public extens As String
  Public name As String
  Public platform As String
  Public typ As String
  Public fulldir As String
  Public dirname As String
  Public devicexml As String
  Public web As String
  Public vars As New Dictionary(Of String, String)
  Public cons As New Dictionary(Of String, String)
  Public templateL() As String
  Public includeDirL As New List(Of String)
  Public importDL As New List(Of String)
  Public customblks As Xml.XmlElement
  Public hwImportL As New importedC
  Public custom As customC.nodeC
  ''' <summary>
  ''' The greedy pattern splits at the last period, so "A.B.C" gives platform "A.B" and typ "C".
  ''' devicexml comes from the device folder only when extd.idem is on.
  ''' </summary>
  Public Sub New(ByVal s As String)
    Dim m = Regex.Match(s, "(.+)\.(.+)")
    platform = m.Groups(1).Value
    typ = m.Groups(2).Value
    dirname = getdir(platform, typ)
    fulldir = pcmb(extd.appdir, "hardware", dirname)
    custom = customL.getnode(s, False)
    name = s
    devicexml = If(extd.idem, pcmb(fulldir, "device.xml"), pcmb(extd.appdir, "device.xml"))
  End Sub

  ''' <summary>
  ''' Registers every file in each import folder with hwImportL and records timestamps for
  ''' filesChanged. A "*" prefix marks a folder entry. Images, device.xml, help.html and _control*
  ''' files are skipped.
  ''' </summary>
  Sub doimport(ByVal idir As String)
    Dim f As importedFileC
    'get import directory
    For Each dt In importDL
      Dim dir = pcmb(pcmb(extd.appdir, "hardware"), dt)
      filedated("*" & dir) = Directory.GetLastWriteTime(dir)
      vpwidget.globals.trace("---looking for import files in:" & dir & "---")
      Dim d As New System.IO.DirectoryInfo(dir)
      For Each fi In d.GetFiles("*")
        Dim n = fi.Name
        If n.EndsWith(".jpg") Or n.EndsWith(".png") Or n.EndsWith(".gif") Then Continue For
        If n = "device.xml" Or n = "help.html" Then Continue For
        If n.StartsWith("_control") Then Continue For
        filedated(fi.FullName) = fi.LastWriteTime
        f = New importedFileC
        f.init(True, dir, fi.FullName, "red", "custom", "")
        hwImportL.add(f)
      Next
    Next

    ' The update runs once, after all folders have been added.
    hwImportL.update(True, idir)
  End Sub

  ''' <summary>
  ''' Returns True at the first recorded file or folder whose current write time differs from the
  ''' stored one.
  ''' </summary>
  Public Function filesChanged() As Boolean
    For Each k In filedated
      If k.Key(0) = "*"c Then
        If Directory.GetLastWriteTime(k.Key.Substring(1)) = k.Value Then Continue For
        Return True
      Else
        If File.GetLastWriteTime(k.Key) = k.Value Then Continue For
        Return True
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' The default property returns the expanded value of a var, or "" when the name is unknown.
  ''' expand uses it for each $word token, passing the key with its "$" included.
  ''' </summary>
  Default Public ReadOnly Property expandVar(ByVal s As String) As String
    Get
      Return If(vars.ContainsKey(s), expand(vars(s)), "")
    End Get
  End Property

  Public filedated As New Dictionary(Of String, DateTime)

  ''' <summary>
  ''' A whole-string var name or "$" custom key is replaced first. After that, each $word is
  ''' replaced from left to right until none remain. An exception stops the expansion and returns
  ''' the text expanded so far.
  ''' </summary>
  Public Function expand(ByVal s As String) As String
    'if s is a constant name then replace directly
    If vars.ContainsKey(s) Then
      s = vars(s)
      'if s is a program variable then use it!!
    ElseIf s.StartsWith("$") AndAlso custom.contains(s.Substring(1)) Then
      s = custom.getdict(s.Substring(1), True)
    End If

    Try
      While True
        Dim m = Regex.Match(s, "(\$\w+)")
        If Not m.Success Then Exit While
        Dim g = m.Groups(1)
        Dim s0 = s.Substring(0, g.Index)
        Dim s1 = s.Substring(g.Index + g.Length)
        Dim v = g.Value
        Dim sm = Me(v)
        s = s0 & sm & s1
      End While
    Catch ex As Exception
    End Try
    Return s
  End Function

  Public Function getvar(ByVal s As String) As String
    Return If(vars.ContainsKey(s), vars(s), "")
  End Function

  Public smpdir As String
  ''' <summary>
  ''' Requires a "samples" var, because the indexer throws without one. smpdir ends up as the first
  ''' samples folder that holds at least one .12b file.
  ''' </summary>
  Public Function getsmp() As List(Of String)
    Dim ss = vars("samples").Split(CChar(","))
    Dim smp As New List(Of String)
    smpdir = ""
    For Each ssi In ss
      ssi = pcmb(extd.docsdir, "samples", ssi)
      If Not Directory.Exists(ssi) Then Continue For
      Dim d As New System.IO.DirectoryInfo(ssi)
      For Each fi In d.GetFiles("*.12b")
        smp.Add(fi.FullName)
        If smpdir = "" Then smpdir = ssi
      Next
    Next
    Return smp
  End Function

  Public Function getimg() As String
    Dim s = pcmb(fulldir, "img.jpg")
    If File.Exists(s) Then Return s
    Return ""
  End Function

  ''' <summary>
  ''' Switches the device and user level to this platform, then refreshes the UI, the library and
  ''' the run state in that order.
  ''' </summary>
  Public Sub switchhw()
    mm.liblink.Text = curhw.name
    extd.switchdevice(platform, "Default")
    'user may change ulevel in device selection -- this requires update
    mm.sethw()
    mlib.load(True)
    runM.upd()
  End Sub

  ''' <summary>
  ''' Resets all parsed state, then fills it from devicexml. includeDirL always starts with the
  ''' device's own folder.
  ''' </summary>
  Sub read()
    Dim hwldoc As New Xml.XmlDocument
    vars.Clear()
    cons.Clear()
    customblks = Nothing
    templateL = "".Split
    includeDirL.Clear()
    importDL.Clear()
    includeDirL.Add(dirname)

    'device and level may change after load optics
    extd.switchdevice("Propeller", "Default")

    Try
      ' On a load error, the message is shown and the method returns before extens and the flags
      ' are set.
      hwldoc.Load(devicexml)
    Catch ex As Exception
      extd.errmsg(ex, "Problem loading hardware file:" & vbCrLf & devicexml & vbCrLf & _
                "Please choose a valid xml file.  Error:" & ex.Message, "")
      Return
    End Try
    ' These defaults are set before parsing, so vars in the XML can override them.
    vars("encoding") = "unicode"
    vars("export") = "$fullfile.spin"
    customL.reset(name)

    Try
      Dim hardwareNode = hwldoc.GetElementsByTagName("hardware")(0)
      Dim n As Xml.XmlElement
      For Each nn As Xml.XmlNode In hardwareNode.ChildNodes
        Dim nt = nn.Name
        If nt = "custom" Then
          n = CType(nn, Xml.XmlElement)
          customL.upd(name, n.GetAttribute("name"), n.GetAttribute("value"))
          n = Nothing
          'If a default variable it is stored in description.vars
        ElseIf nt = "var" Then
          n = CType(nn, Xml.XmlElement)
          Dim nam = n.GetAttribute("name")
          If nam.IndexOf("."c) > -1 Then
            ' A dotted var name is passed to setETC instead of being stored in vars.
            setETC(nam, n.GetAttribute("value"), True)
          Else
            vars(nam) = n.GetAttribute("value")
            Select Case nam
              Case "connect"
                customL.nodes(name).maxbaud = vali(n.GetAttribute("value"))
              Case "device"
                Try
                  extd.switchdevice(n.GetAttribute("value"), "Default")
                Catch e As Exception
                  Throw New Exception("Could not set device to:" & n.GetAttribute("value"))
                End Try
              Case "level"
                ulevel = vali(n.GetAttribute("value"))
              Case "include"
                includeDirL.AddRange(n.GetAttribute("value").Split(","c))
              Case "import"
                importDL.AddRange(n.GetAttribute("value").Split(","c))
            End Select
            n = Nothing
          End If

          'If a constant it is stored in library.cons
        ElseIf nt = "con" Then
          Dim c = CType(nn, Xml.XmlElement)
          cons(c.GetAttribute("name")) = c.GetAttribute("value")
          c = Nothing
        ElseIf nt = "blocks" Then
          customblks = CType(nn, Xml.XmlElement)
        ElseIf nt = "#cdata-section" Then
          templateL = split(nn.Value, Environment.NewLine)
        End If
      Next
    Catch ex As Exception
      ' A parse error is reported, and whatever was read before it is kept.
      extd.msg(ex.Message, "Error")
    End Try

    'propeller is array of bytes, arduino and nxt have typ argument -- sphero is just strings
    Select Case d.name
      Case PropellerC.text
        arrayify = True : stringify = True
      Case nxtC.text, arduinoC.text
        typearg = True
    End Select
    Try
      ' Takes the second dot-separated part of export, so "$fullfile.spin" gives ".spin". An
      ' export with no period throws here and falls back to ".12b".
      extens = "." & vars("export").Split("."c)(1)
    Catch
      extens = ".12b"
    End Try

    'now resolve includes and imports -- remember that customblks in device.xml is not included!!
    includeDirL.AddRange(importDL)

    ' Adding the device folder after the AddRange above keeps it out of includeDirL but makes
    ' doimport scan it as well.
    importDL.Add(dirname)

  End Sub

End Class
