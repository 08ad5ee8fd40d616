''' <summary>
''' Tests Form1's tray handling: restoring from the tray menu, returning to the tray on a minimize
''' system command, and closing with Button1. Each test starts the form through Started, which
''' leaves it in the tray.
''' </summary>
Public Class TrayTests
  <Fact>
  Public Sub RestaurarRestoresTheWindow()
    Using f = Started()
      Assert.Same(f.ContextMenuStrip1, f.stIcono.ContextMenuStrip)
      f.mnuRestaurar.PerformClick()
      Assert.True(Pump(Function() f.WindowState = FormWindowState.Normal))
      Assert.True(f.ShowInTaskbar)
      Assert.False(f.stIcono.Visible)
    End Using
  End Sub

  <Fact>
  Public Sub MinimizeMessageGoesToTray()
    Using f = Started()
      ' Restoring first hides the icon, so it showing again proves the minimize.
      f.mnuRestaurar.PerformClick()
      ' WndProc is not public, so reflection calls it with built messages.
      Dim wndProc = GetType(prendario_st.Form1).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
      ' A menu command whose id is the minimize code is not a minimize.
      wndProc.Invoke(f, {Message.Create(f.Handle, &H111, New IntPtr(&HF020), IntPtr.Zero)})
      Assert.False(f.stIcono.Visible)
      ' &H112 is WM_SYSCOMMAND with SC_MINIMIZE, the real minimize.
      wndProc.Invoke(f, {Message.Create(f.Handle, &H112, New IntPtr(&HF020), IntPtr.Zero)})
      Assert.True(f.stIcono.Visible)
      Assert.False(f.ShowInTaskbar)
    End Using
  End Sub

  <Fact>
  Public Sub Button1ClosesTheForm()
    Using f = Started()
      f.Button1.PerformClick()
      Assert.True(f.IsDisposed)
    End Using
  End Sub
End Class
