' Form1 as the program runs it, Application.Run on a thread of its own, driven as a user drives it,
' with the stand-in device of stubs/ (started by stubs/run.sh) on the serial port.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports WindowsApplication1
Imports Xunit

Public Class Session
    Implements IDisposable

    Public Shared ReadOnly Port As String = Environment.GetEnvironmentVariable("PDU_PORT")
    Public Shared ReadOnly Folder As String = Environment.GetEnvironmentVariable("PDU_DIR")
    Public Form As Form1
    Private ReadOnly UiThread As Thread
    Private ReadOnly Mark As Integer = File.ReadAllLines(Path.Combine(Folder, "out")).Length

    Public Sub New()
        Dim shown As New ManualResetEventSlim
        UiThread = New Thread(Sub()
                                  Form = New Form1
                                  AddHandler Form.Shown, Sub() shown.Set()
                                  Application.Run(Form)
                              End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.Start()
        shown.Wait()
    End Sub

    Public Function Ui(Of T)(work As Func(Of T)) As T
        Return Form.Invoke(work)
    End Function

    Public Sub Ui(work As Action)
        Form.Invoke(work)
    End Sub

    ' A click on an enabled control, not waiting for what it starts (a dialog, a transfer).
    Public Sub Click(target As Control)
        Assert.True(Ui(Function() target.Enabled))
        Form.BeginInvoke(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {EventArgs.Empty}))
    End Sub

    Public Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10)
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until Ui(condition)
            Assert.True(Now < deadline, "Timed out waiting for the form.")
            Thread.Sleep(50)
        Loop
    End Sub

    ' Answers the dialog that Form1 shows, as a person would: types the file name, where one is
    ' given, and clicks the button. Returns the dialog's text.
    Public Function Answer(button As String, Optional fileName As String = Nothing) As String
        Dim dialog As Form = Nothing
        WaitFor(Function()
                    dialog = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(open) open IsNot Form AndAlso open.Visible)
                    Return dialog IsNot Nothing
                End Function)
        Return Ui(Function()
                      Dim controls As Control() = Descendants(dialog).ToArray()
                      If fileName IsNot Nothing Then controls.OfType(Of ComboBox).First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                      Dim text As String = String.Join(vbLf, From field In dialog.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                                                             Where field.FieldType Is GetType(String) Select CStr(field.GetValue(dialog)))
                      controls.OfType(Of Button).First(Function(choice) choice.Text.Replace("&", "") = button).PerformClick()
                      Return text
                  End Function)
    End Function

    Public Shared Function Descendants(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(child) {child}.Concat(Descendants(child)))
    End Function

    ' Picks the device's port and opens it, then waits for the device's identity.
    Public Sub Open()
        Ui(Sub() Form.ComboBox3.SelectedItem = Port)
        Click(Form.Button28)
        WaitFor(Function() Form.ToolStripStatusLabel1.Text.Contains("| Serial"))
    End Sub

    ' The lines the stand-in device received since the session started.
    Public Function Received() As String()
        Return File.ReadAllLines(Path.Combine(Folder, "out")).Skip(Mark).ToArray()
    End Function

    ' Readings typed to the stand-in device, which sends them in its next line.
    Public Shared Sub Type(readings As String)
        Using fifo As New StreamWriter(New FileStream(Path.Combine(Folder, "in"), FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
            fifo.Write(readings & vbLf)
        End Using
    End Sub

    Public Shared Sub Run(command As String, arguments As String)
        Process.Start(command, arguments).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A close taken inside a dialog's own message loop leaves Mono's Application.Run waiting for
        ' ever, so the form is closed once no dialog is shown.
        WaitFor(Function() Application.OpenForms.OfType(Of Form).All(Function(open) open Is Form OrElse Not open.Visible))
        Ui(Sub() Form.Close())
        UiThread.Join()
    End Sub
End Class
