Imports System.Reflection
Imports Dorribex

''' <summary>
''' Set-up shared by the tests: a fresh copy of the program's database beside the program, the
''' shared connection opened as the program's start opens it, and ways to act as a user does:
''' keys typed through a control's own message handling, and answers to the modal dialogs the
''' code opens.
''' </summary>
Public Module TestSupport
    Public ReadOnly AppDir As String = Path.GetDirectoryName(GetType(frmroutsim).Assembly.Location)

    Public Sub FreshDatabase()
        If modsim.con IsNot Nothing Then modsim.con.Close()
        File.Copy(Path.Combine(AppDir, "junos_cmds.pristine"), Path.Combine(AppDir, "junos_cmds.mdb"), True)
        modsim.procto_accdatabase()
    End Sub

    ''' <summary>Registers the viewer stand-in where an installed reader registers itself.</summary>
    Public Sub RegisterViewer()
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Adobe\Acrobat Reader\stand-in\InstallPath")
            k.SetValue("", AppDir)
        End Using
    End Sub

    ''' <summary>
    ''' Gives f's window the X input focus, as a window manager does when it activates a window:
    ''' Mono's SendKeys sends its keys to the window that holds it (plain Xvfb gives it none).
    ''' </summary>
    Public Sub GiveInputFocus(ByVal f As Form)
        Dim x11 As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        Dim setFocus As MethodInfo = x11.GetMethod("XSetInputFocus", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim display As Object = x11.GetField("DisplayHandle", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        setFocus.Invoke(Nothing, {display, f.Handle, [Enum].ToObject(setFocus.GetParameters()(2).ParameterType, 2), IntPtr.Zero})
        Application.DoEvents()
    End Sub

    Private ReadOnly wndproc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private Sub Send(ByVal c As Control, ByVal msg As Integer, ByVal wparam As Integer)
        wndproc.Invoke(c, New Object() {Message.Create(c.Handle, msg, New IntPtr(wparam), IntPtr.Zero)})
    End Sub

    ''' <summary>Types text into c key by key (KeyDown, KeyPress, KeyUp); vbCr is Enter, vbTab is Tab.</summary>
    Public Sub TypeKeys(ByVal c As Control, ByVal text As String)
        For Each ch As Char In text
            Dim vk As Integer = AscW(Char.ToUpperInvariant(ch))
            If ch = "?"c Then vk = Keys.OemQuestion
            Send(c, &H100, vk)
            Send(c, &H102, AscW(ch))
            Send(c, &H101, vk)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>Presses a key that types no character (Up, Down, Back, ...).</summary>
    Public Sub PressKey(ByVal c As Control, ByVal key As Keys)
        Send(c, &H100, key)
        Send(c, &H101, key)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs action while answering the modal dialogs it opens, in order: a DialogResult answers a
    ''' message box (a Func(Of DialogResult) gives it, called while the box is open), a String fills
    ''' an input box and accepts it, an Action(Of Form) handles any other modal form (it must close
    ''' it). Dialogs past the given answers are accepted as they are. Returns the texts of the
    ''' message and input boxes seen.
    ''' </summary>
    Public Function WithDialogs(ByVal action As Action, ByVal ParamArray answers() As Object) As List(Of String)
        Dim seen As New List(Of String)
        Dim pending As New Queue(Of Object)(answers)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 30}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If handled.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
                                       handled.Add(f)
                                       Dim answer As Object = If(pending.Count > 0, pending.Dequeue(), Nothing)
                                       If f.GetType().Name = "MessageBoxForm" Then
                                           seen.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                           If TypeOf answer Is Func(Of DialogResult) Then answer = CType(answer, Func(Of DialogResult))()
                                           f.DialogResult = If(TypeOf answer Is DialogResult, CType(answer, DialogResult), DialogResult.OK)
                                       ElseIf f.GetType() Is GetType(Form) Then
                                           ' Interaction.InputBox: a plain form with a prompt, a text box and OK.
                                           seen.Add(AllControls(f).OfType(Of Label)().First().Text)
                                           If TypeOf answer Is String Then AllControls(f).OfType(Of TextBox)().First().Text = CStr(answer)
                                           AllControls(f).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                       ElseIf TypeOf answer Is Action(Of Form) Then
                                           CType(answer, Action(Of Form))(f)
                                       Else
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>Rows of a query on a connection of the programs, values joined by "," and rows by ";".</summary>
    Public Function QueryRows(ByVal con As Object, ByVal sql As String) As String
        Dim dt As New Data.DataTable
        Activator.CreateInstance(con.GetType().Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), sql, con).Fill(dt)
        Return String.Join(";", dt.Rows.Cast(Of Data.DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
    End Function

    Public Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) New Control() {c}.Concat(AllControls(c)))
    End Function
End Module
