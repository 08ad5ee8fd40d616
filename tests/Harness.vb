Imports prendario_st

' Form1's tests share the settings, AU.conf and the central table: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Harness
  Public ReadOnly AuConf As String = IO.Path.Combine(Application.StartupPath, "AU.conf")

  ' Creates Form1 and shows it as My.MyApplication does, which raises Load and its first tick.
  Function Started(Optional oldEntries As Integer = 0) As Form1
    Dim f As New Form1
    For i = 1 To oldEntries
      f.ListBox1.Items.Add("old " & i)
    Next
    f.Show()
    Return f
  End Function

  ' Runs the form's messages until the condition holds or 10 s pass.
  Function Pump(condition As Func(Of Boolean)) As Boolean
    Dim limit = Now.AddSeconds(10)
    Do Until condition() OrElse Now > limit
      Application.DoEvents()
      Threading.Thread.Sleep(20)
    Loop
    Return condition()
  End Function

  Function Lines(f As Form1) As List(Of String)
    Return f.ListBox1.Items.Cast(Of Object).Select(Function(x) x.ToString).ToList
  End Function
End Module
