Imports System.Globalization

Namespace vplib
    ''' <summary>
    ''' The registered user.
    ''' </summary>
    Public Class Reg
        ' set only when the licence server accepts a registration
        Friend Shared regname As String = ""

        ''' <summary>
        ''' the registered name, "" when not registered.
        ''' </summary>
        Public Shared Function getname() As String
            Return regname
        End Function
    End Class

    ''' <summary>
    ''' Evaluation period and registration. The evaluation is counted from the first start, whose
    ''' date is kept in the settings.
    ''' </summary>
    Public Class Register
        Public Const evaldays As Integer = 30

        Private Shared Function firststart() As Date
            Dim s As String = Globals.getstr("firststart")
            Dim dt As Date
            If Not Date.TryParseExact(s, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
                dt = Date.Today
                Globals.setstr("firststart", dt.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
            End If
            Return dt
        End Function

        Private Shared Function daysleft() As Integer
            Dim f As Date = firststart()
            ' a first start that lies in the future would lengthen the period: it leaves none
            If f > Date.Today Then Return 0
            Return Math.Max(0, evaldays - CInt((Date.Today - f).TotalDays))
        End Function

        Private Shared Function registered() As Boolean
            Return Reg.regname > ""
        End Function

        ''' <summary>
        ''' asks the licence server about a key. There is no licence server here: every key is
        ''' refused.
        ''' </summary>
        Private Shared Function askserver(ByVal name As String, ByVal key As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' True while in the evaluation period or when registered. After the period the user may
        ''' enter a licence key, which the licence server checks.
        ''' </summary>
        Public Shared Function evalOrRegistered() As Boolean
            If registered() OrElse daysleft() > 0 Then Return True
            Return register("The evaluation period has ended." & vbCrLf)
        End Function

        ''' <summary>
        ''' asks for the user's name and licence key (msg shown first) and lets the licence server
        ''' check them (Help > Register).
        ''' </summary>
        Public Shared Function register(ByVal msg As String) As Boolean
            Dim name As String = InputBox(msg & "Enter your name to register:", "Register")
            If name = "" Then Return False
            Dim key As String = InputBox("Licence key:", "Register")
            If key > "" AndAlso askserver(name, key) Then
                Reg.regname = name
                Return True
            End If
            MessageBox.Show("The licence key was not accepted.", "Register")
            Return False
        End Function

        ''' <summary>
        ''' the registration text shown in About.
        ''' </summary>
        Public Shared Function rgstrgetAbout() As String
            If registered() Then Return "Registered to " & Reg.regname
            Dim n As Integer = daysleft()
            If n > 0 Then Return "Unregistered evaluation copy: " & n & " days left"
            Return "Unregistered: the evaluation period has ended"
        End Function
    End Class
End Namespace
