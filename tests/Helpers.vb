<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows that a program opens (message boxes and dialogs) from a WinForms
''' timer on the test's thread, one answer each in order. An answer is a button's text, or an
''' Action that handles the window. Message box texts are kept in Messages.
''' </summary>
Public Class Answerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_Answers As New Queue(Of Object)
    Private ReadOnly m_Timer As New Timer With {.Interval = 50}
    Private ReadOnly m_Seen As New List(Of Form)
    Private ReadOnly m_Answered As New List(Of Form)

    Public Sub New(ParamArray answers() As Object)
        For Each a As Object In answers
            m_Answers.Enqueue(a)
        Next
        AddHandler m_Timer.Tick, AddressOf Tick
        m_Timer.Start()
    End Sub

    Public ReadOnly Property Pending As Integer
        Get
            Return m_Answers.Count
        End Get
    End Property

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            ' A window is answered from the tick after it is first seen, once it is laid out.
            If Not f.Modal Or Not f.Visible Or m_Answered.Contains(f) Then Continue For
            If Not m_Seen.Contains(f) Then
                ' A dialog shown again at once (Hide, then ShowDialog) is answered again.
                m_Seen.Add(f)
                AddHandler f.VisibleChanged, AddressOf Hidden
                Continue For
            End If
            Dim answer As Object = If(m_Answers.Count > 0, m_Answers.Peek, "unexpected")
            Dim button As Button = Nothing
            If Not TypeOf answer Is Action(Of Form) Then
                button = Find(Of Button)(f).FirstOrDefault(Function(b) b.Text.Replace("&", "") = CStr(answer))
                If button IsNot Nothing AndAlso Not button.CanSelect Then Continue For
            End If
            If m_Answers.Count > 0 Then m_Answers.Dequeue()
            m_Answered.Add(f)
            Dim field As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Messages.Add(If(field Is Nothing, f.Name, CStr(field.GetValue(f))))
            If TypeOf answer Is Action(Of Form) Then
                CType(answer, Action(Of Form))(f)
            ElseIf button Is Nothing Then
                Messages.Add("no button " & CStr(answer))
                f.Close()
            Else
                button.PerformClick()
            End If
        Next
    End Sub

    Private Sub Hidden(ByVal sender As Object, ByVal e As EventArgs)
        Dim f As Form = CType(sender, Form)
        If f.Visible Then Return
        RemoveHandler f.VisibleChanged, AddressOf Hidden
        m_Seen.Remove(f)
        m_Answered.Remove(f)
    End Sub

    ''' <summary>
    ''' Closes the test's windows and lets them go from the screen.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            f.Close()
            f.Dispose()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' An answer for Mono's file dialog: types each text into its file name box and presses Open.
    ''' </summary>
    Public Shared Function PickFile(ParamArray texts() As String) As Action(Of Form)
        Return Sub(f)
                   Dim name As ComboBox = Find(Of ComboBox)(f).First(Function(c) c.GetType Is GetType(ComboBox) And c.DropDownStyle = ComboBoxStyle.DropDown)
                   Dim open As Button = Find(Of Button)(f).First(Function(b) b.Text.Replace("&", "") = "Open")
                   For Each t As String In texts
                       name.Text = t
                       open.PerformClick()
                   Next
               End Sub
    End Function

    Public Shared Function Find(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(CType(c, T))
            found.AddRange(Find(Of T)(c))
        Next
        Return found
    End Function
End Class

''' <summary>
''' What the tests share: user actions on controls, temporary folders, registry keys and child
''' processes.
''' </summary>
Public Module Helpers
    ''' <summary>
    ''' Clicks a control as the user does: check boxes toggle and raise Click.
    ''' </summary>
    Public Sub ClickOn(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Types a text into a box and leaves it.
    ''' </summary>
    Public Sub TypeInto(ByVal c As Control, ByVal text As String)
        c.Focus()
        Application.DoEvents()
        c.Text = text
        c.FindForm.SelectNextControl(c, True, True, True, True)
        Application.DoEvents()
    End Sub

    Public Function CallPrivate(ByVal o As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function

    Public Function NewFolder() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath, "bralavel-tests", Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(path)
        Return path
    End Function

    Public Sub WriteFile(ByVal path As String, ByVal text As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllText(path, text)
    End Sub

    ''' <summary>
    ''' Sets a value under HKLM, as a program's setup does.
    ''' </summary>
    Public Sub SetMachineValue(ByVal key As String, ByVal name As String, ByVal value As String)
        Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(key)
        rk.SetValue(name, value)
        rk.Close()
    End Sub

    Public Const HTAIKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\HTAI Models Cessna Single-Engine Props"

    ''' <summary>
    ''' Runs a stand-in script of stubs/ on a folder.
    ''' </summary>
    Public Sub RunStub(ByVal name As String, ByVal folder As String)
        Run("sh", """" & RepoRoot & "/stubs/" & name & """ """ & folder & """")
    End Sub

    ''' <summary>
    ''' Lays out the stand-in FS9, FSX and HTAI package under a new folder, and registers them
    ''' through this process's registry too, so that no key it read before stays stale.
    ''' </summary>
    Public Function MakeSimulators() As String
        Dim root As String = NewFolder()
        RunStub("make-sims", root)
        SetMachineValue("SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\9.0", "EXE Path", root & "/FS9")
        SetMachineValue("SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\10.0", "SetupPath", root & "/FSX")
        SetMachineValue(HTAIKey, "UninstallString", root & "/HTAI Models Cessna Single-Engine Props\unins000.exe")
        Return root
    End Function

    Public ReadOnly Property RepoRoot As String
        Get
            Return IO.Path.GetFullPath(IO.Path.Combine(Application.StartupPath, "..", "..", "..", ".."))
        End Get
    End Property

    ''' <summary>
    ''' Runs a command to its end and returns what it printed.
    ''' </summary>
    Public Function Run(ByVal file As String, ByVal args As String) As String
        Dim psi As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim p As Process = Process.Start(psi)
        Dim output As String = p.StandardOutput.ReadToEnd
        p.WaitForExit()
        Return output
    End Function

    ''' <summary>
    ''' Starts a built program with mono in a working folder, for the jobs that end the process.
    ''' </summary>
    Public Function StartProgram(ByVal exe As String, ByVal folder As String) As Process
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(Application.StartupPath, exe) & """") With {.UseShellExecute = False, .WorkingDirectory = folder}
        psi.EnvironmentVariables("HOME") = NewFolder()
        Return Process.Start(psi)
    End Function

    ''' <summary>
    ''' Waits for a program's window by its title, then clicks at a point of it, or with no point
    ''' presses Return in it (a message box's default button).
    ''' </summary>
    Public Sub ClickWindow(ByVal title As String, Optional ByVal x As Integer = -1, Optional ByVal y As Integer = 0)
        Dim id As String = Run("timeout", "20 xdotool search --sync --onlyvisible --maxdepth 1 --name """ & title & """").Split(ControlChars.Lf)(0)
        Threading.Thread.Sleep(1500)
        If x < 0 Then
            Run("xdotool", "windowfocus --sync " & id & " key Return")
        Else
            Run("xdotool", "mousemove --window " & id & " " & x & " " & y & " click 1")
        End If
    End Sub

    ''' <summary>
    ''' Whether a child process ends within 20 seconds; one that doesn't is stopped.
    ''' </summary>
    Public Function Ends(ByVal p As Process) As Boolean
        If p.WaitForExit(20000) Then Return True
        p.Kill()
        Return False
    End Function
End Module
