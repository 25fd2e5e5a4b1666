' Drives the forms as the message loop would: pumps messages, answers message boxes and calls
' the forms' own event handlers.
Imports System.Reflection

Friend Module Driver
    ' Pumps messages until the condition holds (or the time is out), then asserts it.
    Friend Sub Pump(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(condition())
    End Sub

    ' The texts of the message boxes closed since the last call of WatchMessageBoxes or MessagesShownBy.
    Friend ReadOnly Shown As New List(Of String)

    ' Closes each message box shown on this thread from now on (until the timer is disposed).
    Friend Function WatchMessageBoxes() As IDisposable
        Shown.Clear()
        Dim closer As New Timer() With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                        Shown.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Return closer
    End Function

    ' Runs the action; answers the texts of the message boxes it showed.
    Friend Function MessagesShownBy(action As Action) As List(Of String)
        Shown.Clear()
        action()
        Dim result As New List(Of String)(Shown)
        Shown.Clear()
        Return result
    End Function

    ' Calls one of the form's event handlers, as the control it handles would.
    Friend Sub Raise(form As Form, handler As String, ParamArray args As Object())
        form.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Sub
End Module
