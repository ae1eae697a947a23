Imports System.Diagnostics
Imports System.Net.Sockets
Imports System.Reflection
Imports Ser_PH1202HLSeries

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts the projector stand-in, opens the tool's main window and answers its dialogs.</summary>
Public Module Harness
    Public Const TcpPort As Integer = 43728
    Public ReadOnly ToolDir As String = Path.GetDirectoryName(GetType(formMain).Assembly.Location)
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Button text for a message box, from its text; where the box has no such button, its last (No, Cancel).</summary>
    Public Answer As Func(Of String, String) = Function(m) "OK"
    ''' <summary>The file a file dialog picks.</summary>
    Public PickFile As String = ""
    Private pProjector As Process
    Private pStateFile As String = Path.Combine(Path.GetTempPath(), "projector-vb.state")
    Private WithEvents pTimer As New Timer With {.Interval = 200}

    Public Function RepoRoot() As String
        Dim d As String = ToolDir
        Do Until Directory.Exists(Path.Combine(d, "stubs"))
            d = Path.GetDirectoryName(d)
        Loop
        Return d
    End Function

    Public Sub StartProjector(Optional model As String = "PH1202HL", Optional power As String = "standby")
        StopProjector()
        Dim psi As New ProcessStartInfo("python3", String.Format("""{0}"" --model {1} --power {2} --tcp-port {3} --state ""{4}""",
            Path.Combine(RepoRoot(), "stubs", "projector", "projector.py"), model, power, TcpPort, pStateFile))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        pProjector = Process.Start(psi)
        pProjector.StandardOutput.ReadLine()
    End Sub

    Public Sub StopProjector()
        If pProjector IsNot Nothing AndAlso Not pProjector.HasExited Then pProjector.Kill() : pProjector.WaitForExit()
        pProjector = Nothing
    End Sub

    ''' <summary>The stand-in's state, a key=value line each.</summary>
    Public Function State(key As String) As String
        For Each l In File.ReadAllLines(pStateFile)
            If l.StartsWith(key & "=") Then Return l.Substring(key.Length + 1)
        Next
        Return Nothing
    End Function

    Public Function Eeprom() As Byte()
        Dim h = State("eeprom")
        Return Enumerable.Range(0, h.Length \ 2).Select(Function(i) Convert.ToByte(h.Substring(i * 2, 2), 16)).ToArray()
    End Function

    ''' <summary>Sends one frame (checksum added) to the stand-in over TCP and returns the reply.</summary>
    Public Function SendFrame(ParamArray frame() As Byte) As Byte()
        Using c As New TcpClient("127.0.0.1", TcpPort)
            Dim f = frame.Concat({CByte(frame.Sum(Function(b) CInt(b)) And &HFF)}).ToArray()
            c.GetStream().Write(f, 0, f.Length)
            Dim buf(255) As Byte
            Dim n = c.GetStream().Read(buf, 0, buf.Length)
            Return buf.Take(n).ToArray()
        End Using
    End Function

    ''' <summary>A fresh ini beside the tool and a shown main window, as the tool starts.</summary>
    Public Function OpenMain(Optional ini As String = Nothing) As formMain
        File.Copy(Path.Combine(RepoRoot(), "Ser_PH1202HLSeries", "Ser_PH1202HLSeries.ini"), IniFile, True)
        If ini IsNot Nothing Then File.WriteAllText(IniFile, ini)
        File.Copy(Path.Combine(RepoRoot(), "LD_CALIB", "LD_CALIB.ini"), Path.Combine(ToolDir, "Bin", "LD_CALIB.ini"), True)
        File.Delete(Path.Combine(ToolDir, "Bin", "EEPROM.bin"))
        For Each d In {"File", "Result"}
            If Directory.Exists(Path.Combine(ToolDir, d)) Then Directory.Delete(Path.Combine(ToolDir, d), True)
        Next
        Messages.Clear()
        Answer = Function(m) "OK"
        Global.Ser_PH1202HLSeries.My.MyProject.Forms.formMain = Nothing
        Dim f = Global.Ser_PH1202HLSeries.My.MyProject.Forms.formMain
        f.Show()
        Pump(1)
        pTimer.Start()
        Return f
    End Function

    ''' <summary>Sets the tool to DC mode at the stand-in, as /DC=127.0.0.1 does.</summary>
    Public Sub SetDcMode(f As formMain)
        SetField(f, "pCinemaMode", True)
        pIPAddress = "127.0.0.1"
        pLan_Port = TcpPort
    End Sub

    ''' <summary>The stand-in started with model, the main window open (DC with dc) and START pressed.</summary>
    Public Function Ready(model As String, Optional dc As Boolean = False) As formMain
        StartProjector(model)
        Dim f = OpenMain()
        If dc Then SetDcMode(f)
        f.btSTART.PerformClick()
        Assert.Equal("READY!!", f.lbSTATUS.Text)
        Return f
    End Function

    Public ReadOnly Property IniFile As String
        Get
            Return Path.Combine(ToolDir, "Ser_PH1202HLSeries.ini")
        End Get
    End Property

    Public Function IniText() As String
        Return File.ReadAllText(IniFile)
    End Function

    Public Sub Pump(seconds As Double)
        Dim t = DateTime.Now
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While (DateTime.Now - t).TotalSeconds < seconds
    End Sub

    ''' <summary>Runs action once, from its own timer, when a window of the named form is shown.</summary>
    Public Sub WhenShown(formName As String, action As Action)
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               Dim o = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Name = formName AndAlso x.Visible)
                               If o Is Nothing Then Exit Sub
                               t.Stop()
                               action()
                           End Sub
        t.Start()
    End Sub

    Public Function CallPrivate(obj As Object, name As String, ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    Public Sub SetField(obj As Object, name As String, value As Object)
        obj.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(obj, value)
    End Sub

    ''' <summary>Presses a key in a control, as a user typing there does.</summary>
    Public Sub PressKey(c As Control, key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>Clicks a button of each message box the answer names, and picks PickFile in each file dialog.</summary>
    Private Sub pTimer_Tick(sender As Object, e As EventArgs) Handles pTimer.Tick
        For Each o As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If o.GetType().Name = "MessageBoxForm" Then
                Dim text = CStr(o.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o))
                Messages.Add(text)
                Dim want = Answer(text)
                Dim b = o.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text = want)
                If b Is Nothing Then b = o.Controls.OfType(Of Button)().Last()
                b.PerformClick()
            ElseIf o.GetType().Name = "DialogForm" Then
                AllControls(o).OfType(Of ComboBox)().First(Function(x) x.GetType() Is GetType(ComboBox) AndAlso x.DropDownStyle = ComboBoxStyle.DropDown).Text = PickFile
                AllControls(o).OfType(Of Button)().First(Function(x) x.Text = "Open").PerformClick()
            End If
        Next
    End Sub

    Private Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(AllControls(k)))
    End Function
End Module
