''' <summary>
''' The program started as mono starts it, through its entry point (My.Application), with what a user does
''' to it: the real pointer, the keys of the X server, its modal dialogs.
''' </summary>
Friend NotInheritable Class Program
    Implements IDisposable

    Public ReadOnly Form As Global.SelriVio.SelriVio
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "selrivio-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly finished As New ManualResetEventSlim()
    Private failure As Exception

    ' Every start runs on this one thread: Mono's X11 driver sends some messages to the thread that first
    ' opened the display.
    Private Shared ReadOnly starts As New Concurrent.BlockingCollection(Of Action)()
    Private Shared ReadOnly ui As Thread = UiThread()

    Private Shared Function UiThread() As Thread
        Dim t As New Thread(Sub()
                                For Each start In starts.GetConsumingEnumerable()
                                    start()
                                Next
                            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim before = Application.OpenForms.Cast(Of Form).ToList()
        starts.Add(Sub()
                       Try
                           GetType(Global.SelriVio.SelriVio).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
                       Catch e As Exception
                           failure = e
                       Finally
                           finished.Set()
                       End Try
                   End Sub)
        Form = WaitFor(Function()
                           If failure IsNot Nothing Then Throw New InvalidOperationException("The program stopped", failure)
                           Return Application.OpenForms.OfType(Of Global.SelriVio.SelriVio).FirstOrDefault(Function(f) f.scrute.Enabled AndAlso Not before.Contains(f))
                       End Function)
    End Sub

    Public Shared Function WaitFor(Of T)(find As Func(Of T)) As T
        Dim limit = DateTime.Now.AddSeconds(10)
        Do
            Dim found = find()
            If found IsNot Nothing AndAlso Not found.Equals(False) Then Return found
            If DateTime.Now > limit Then Throw New TimeoutException()
            Thread.Sleep(50)
        Loop
    End Function

    Public Function Run(Of T)(action As Func(Of T)) As T
        Return DirectCast(Form.Invoke(action), T)
    End Function

    Public Sub Run(action As Action)
        Form.Invoke(action)
    End Sub

    ''' <summary>Does it the way a click does, without waiting, for it may open a modal dialog.</summary>
    Public Sub Click(action As Action)
        Form.BeginInvoke(action)
    End Sub

    ''' <summary>Moves the real pointer, then lets the timer see it.</summary>
    Public Sub Pointer(x As Integer, y As Integer)
        Xdotool("mousemove " & x & " " & y)
        Thread.Sleep(300)
    End Sub

    Public Sub PointerInside()
        Dim bounds = Run(Function() Form.Bounds)
        Pointer(bounds.Left + bounds.Width \ 2, bounds.Top + bounds.Height \ 2)
    End Sub

    Public Shared Sub Xdotool(args As String)
        Process.Start("xdotool", args).WaitForExit()
    End Sub

    ''' <summary>The modal dialog that is open now, of the given type.</summary>
    Public Shared Function Dialog(Of T As Form)() As T
        Return WaitFor(Function() Application.OpenForms.OfType(Of T).LastOrDefault(Function(f) f.Modal AndAlso f.Visible))
    End Function

    ''' <summary>Types a path as the open save dialog's file name and presses Save; gives the file once written.</summary>
    Public Function SaveAs(name As String) As String
        Dim file = Path.Combine(Folder, name)
        Dim dlg = Dialog(Of Form)()
        dlg.BeginInvoke(New Action(Sub()
                                       dlg.ActiveControl.Text = file
                                       Press(dlg, "Save")
                                   End Sub))
        WaitFor(Function() IO.File.Exists(file) AndAlso New FileInfo(file).Length > 0)
        Thread.Sleep(300)
        Return file
    End Function

    ''' <summary>Presses a button of a dialog, found by its text.</summary>
    Public Shared Sub Press(dlg As Form, text As String)
        Controls(dlg).OfType(Of Button).First(Function(b) b.Text = text).PerformClick()
    End Sub

    Private Shared Function Controls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    ''' <summary>Whether the program has ended, as mono would end it.</summary>
    Public Function Ended() As Boolean
        Return finished.Wait(10000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not finished.IsSet AndAlso Not Form.IsDisposed Then Form.BeginInvoke(New Action(AddressOf Application.ExitThread))
        finished.Wait(10000)
        Directory.Delete(Folder, True)
    End Sub
End Class
