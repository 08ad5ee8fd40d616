Public Class StartTests
  <Fact>
  Public Sub StartRunsFirstTickAndGoesToTray()
    Dim f As New prendario_st.Form1
    Dim stateAfterLoad As FormWindowState
    ' Added after Form1's own handler, so it reads what Form1_Load left; Mono may map the window normal later.
    AddHandler f.Load, Sub() stateAfterLoad = f.WindowState
    Using f
      f.Show()
      Assert.True(Lines(f).Count >= 2, "the first tick runs at Load, before the 60 s interval")
      Assert.Equal(FormWindowState.Minimized, stateAfterLoad)
      Assert.False(f.ShowInTaskbar)
      Assert.True(f.stIcono.Visible)
    End Using
  End Sub
End Class
