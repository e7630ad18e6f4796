''' <summary>
''' Extension methods that run code on a control's UI thread: UIThread queues it without waiting,
''' UIThreadInvoke blocks until done; both run inline when already there.
''' </summary>
Module ControlExtensions
  <System.Runtime.CompilerServices.Extension()> _
  Public Sub UIThread(ByVal control As Control, ByVal code As Action)
    If control.InvokeRequired Then
      control.BeginInvoke(code)
    Else
      code.Invoke()
    End If
  End Sub


  <Runtime.CompilerServices.Extension()>
  Public Function UIThreadInvoke(control As Control, code As Action) As Integer
    If control.InvokeRequired Then
      UIThreadInvoke = control.Invoke(code)
    Else
      code.Invoke()
    End If
  End Function

End Module
