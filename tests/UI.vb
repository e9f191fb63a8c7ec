Imports System.Threading

''' <summary>
''' Runs a test body on an STA thread of its own, as the program runs, and answers the forms and
''' message boxes that open there, step by step, from a timer on that thread.
''' </summary>
Friend Class UI

    Private ReadOnly Steps As New Queue(Of Func(Of Form, Boolean))
    Private ReadOnly Busy As New HashSet(Of Form)
    Private ReadOnly Always As New List(Of Func(Of Form, Boolean))
    Private Failure As Exception
    ''' <summary>The texts of the message boxes answered, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>A step gets the newest visible form and returns True when it has handled it.</summary>
    Public Sub Answer(ByVal oStep As Func(Of Form, Boolean))
        Steps.Enqueue(oStep)
    End Sub

    ''' <summary>A handler tried on every form that the next step does not take.</summary>
    Public Sub AnswerAlways(ByVal oStep As Func(Of Form, Boolean))
        Always.Add(oStep)
    End Sub

    ''' <summary>Answers the next message box with the button whose text starts with sButton.</summary>
    Public Sub AnswerMessage(ByVal sButton As String)
        Answer(Function(f) PressMessage(f, sButton))
    End Sub

    ''' <summary>Closes the first-start version form whenever it opens.</summary>
    Public Sub CloseVersionForm()
        AnswerAlways(Function(f) TypeOf f Is Syreza.FormVersion AndAlso Press(f, CType(f, Syreza.FormVersion).btnClose))
    End Sub

    Public Function PressMessage(ByVal f As Form, ByVal sButton As String) As Boolean
        If f.GetType.Name <> "MessageBoxForm" Then Return False
        Messages.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
        For Each oButton As Button In f.Controls.OfType(Of Button)()
            If oButton.Text.StartsWith(sButton) Then Return Press(f, oButton)
        Next
        Throw New Exception("no button " & sButton & " in message " & Messages.Last)
    End Function

    ''' <summary>Clicks a button once the timer tick has returned; the form waits till then.</summary>
    Public Function Press(ByVal f As Form, ByVal oButton As Button) As Boolean
        Return Later(f, Sub() oButton.PerformClick())
    End Function

    Public Function Later(ByVal f As Form, ByVal oAction As Action) As Boolean
        Busy.Add(f)
        f.BeginInvoke(Sub()
                          Try
                              oAction()
                          Catch ex As Exception
                              Failure = ex
                          Finally
                              Busy.Remove(f)
                          End Try
                      End Sub)
        Return True
    End Function

    Private Sub Tick()
        Try
            ' Only the newest form is answered, and not while an answer to it is still running.
            Dim oForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
            If oForm Is Nothing OrElse Busy.Contains(oForm) Then Exit Sub
            If Steps.Count > 0 AndAlso Steps.Peek()(oForm) Then
                Steps.Dequeue()
            Else
                For Each oStep In Always
                    If oStep(oForm) Then Exit For
                Next
            End If
        Catch ex As Exception
            Failure = ex
        End Try
    End Sub

    ''' <summary>Sends a window message (a key going down, a typed character) to a control, as the keyboard does.</summary>
    Public Shared Sub Send(ByVal oControl As Control, ByVal iMsg As Integer, ByVal iParam As Integer)
        GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControl, {Message.Create(oControl.Handle, iMsg, New IntPtr(iParam), IntPtr.Zero)})
    End Sub

    ''' <summary>Types the text into the control, a WM_CHAR a character.</summary>
    Public Shared Sub Type(ByVal oControl As Control, ByVal sText As String)
        For Each c As Char In sText
            Send(oControl, &H102, AscW(c))
        Next
    End Sub

    ''' <summary>Raises a button's Click as the mouse does, also on a form that a modal dialog covers.</summary>
    Public Shared Sub Click(ByVal oButton As Button)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oButton, {EventArgs.Empty})
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal pName As IntPtr) As IntPtr
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (ByVal pDisplay As IntPtr, ByVal pKeysym As IntPtr) As Byte
    Private Declare Function XSetInputFocus Lib "libX11.so.6" (ByVal pDisplay As IntPtr, ByVal pWindow As IntPtr, ByVal iRevertTo As Integer, ByVal pTime As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal pDisplay As IntPtr) As Integer
    Private Declare Function XTestFakeKeyEvent Lib "libXtst.so.6" (ByVal pDisplay As IntPtr, ByVal iKeycode As Integer, ByVal iPress As Integer, ByVal pDelay As IntPtr) As Integer

    ''' <summary>
    ''' Presses the keys (X keysyms: held in order, let go in reverse) on the X server's keyboard into
    ''' the control's window, as a user does, and lets the program take them in for a second.
    ''' </summary>
    Public Shared Sub PressKeys(ByVal oControl As Control, ByVal ParamArray aKeysyms() As Integer)
        oControl.Focus()
        Application.DoEvents()
        Dim pDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        XSetInputFocus(pDisplay, oControl.FindForm.Handle, 1, IntPtr.Zero)
        For Each iKeysym As Integer In aKeysyms
            XTestFakeKeyEvent(pDisplay, XKeysymToKeycode(pDisplay, New IntPtr(iKeysym)), 1, IntPtr.Zero)
        Next
        For Each iKeysym As Integer In aKeysyms.Reverse
            XTestFakeKeyEvent(pDisplay, XKeysymToKeycode(pDisplay, New IntPtr(iKeysym)), 0, IntPtr.Zero)
        Next
        XCloseDisplay(pDisplay)
        Dim dEnd As Date = Now.AddSeconds(1)
        Do While Now < dEnd
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Raises a control's KeyDown as a key with modifiers (Ctrl+A) would.</summary>
    Public Shared Sub KeyDown(ByVal oControl As Control, ByVal eKeys As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControl, {New KeyEventArgs(eKeys)})
    End Sub

    ''' <summary>
    ''' The one thread that the forms of every test run on, as the program's forms run on its one
    ''' thread; each Run hands its body to it.
    ''' </summary>
    Private Shared ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private Shared ReadOnly UIThread As Thread = Start_UIThread()

    Private Shared Function Start_UIThread() As Thread
        Dim oThread As New Thread(Sub()
                                      SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
                                      For Each oWork As Action In Work.GetConsumingEnumerable()
                                          oWork()
                                      Next
                                  End Sub)
        oThread.IsBackground = True
        oThread.SetApartmentState(ApartmentState.STA)
        oThread.Start()
        Return oThread
    End Function

    ''' <summary>Runs the body and fails when it throws, when a step throws or when it hangs.</summary>
    Public Sub Run(ByVal oBody As Action, Optional ByVal iSeconds As Integer = 60)
        Dim oDone As New ManualResetEventSlim
        Work.Add(Sub()
                     Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 150}
                     AddHandler oTimer.Tick, AddressOf Tick
                     oTimer.Start()
                     Try
                         oBody()
                     Catch ex As Exception
                         Failure = ex
                     End Try
                     oTimer.Dispose()
                     oDone.Set()
                 End Sub)
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        Do Until oDone.Wait(100)
            If Failure IsNot Nothing OrElse Now > dEnd Then Exit Do
        Loop
        If Not oDone.IsSet Then
            ' The forms left open are closed, so that the next test finds the thread free.
            Dim sOpen As String = String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType.Name & " " & f.Text))
            For Each oForm As Form In Application.OpenForms.Cast(Of Form).Reverse.ToList
                oForm.BeginInvoke(Sub() oForm.Close())
            Next
            oDone.Wait(10000)
            If Failure Is Nothing Then Failure = New TimeoutException("UI still waiting; steps left: " & Steps.Count & "; open: " & sOpen & "; messages: " & String.Join(" / ", Messages))
        End If
        If Failure IsNot Nothing Then Throw New Exception("UI failed: " & Failure.ToString, Failure)
        If Steps.Count > 0 Then Throw New Exception(Steps.Count & " steps were not reached")
    End Sub

End Class
