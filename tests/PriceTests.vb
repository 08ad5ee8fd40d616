Public Class PriceTests
  Private Shared Function PriceLines(f As prendario_st.Form1) As List(Of String)
    Return Lines(f).Where(Function(x) x.Contains(" ORO ")).ToList
  End Function

  <Fact>
  Public Sub TickLogsThePriceAndClearsTheSavedOne()
    IO.File.WriteAllText(AuConf, "1234.5")
    SaveSetting("prendario", "save", "precio", "999")
    Using f = Started()
      Assert.EndsWith(" ORO " & 1234.5.ToString("C2"), PriceLines(f).Last)
      Assert.Equal("", GetSetting("prendario", "save", "precio", "unset"))
    End Using
  End Sub

  <Fact>
  Public Sub MissingFileIsLoggedAndTheCashCopyStillRuns()
    IO.File.Delete(AuConf)
    Using f = Started()
      Dim l = Lines(f)
      Assert.Contains("AU.conf", l(0))
      Assert.Empty(PriceLines(f))
      Assert.DoesNotContain("AU.conf", l(1))
    End Using
  End Sub

  <Fact>
  Public Sub ListPast100DropsTheOldest51()
    IO.File.WriteAllText(AuConf, "10")
    Using f = Started(100)
      Dim l = Lines(f)
      ' 101 entries drop to 50: old 52 to old 100, then the new price line, then the cash copy's line.
      Assert.Equal("old 52", l(0))
      Assert.Contains(" ORO ", l(49))
      Assert.DoesNotContain(" ORO ", l(50))
    End Using
  End Sub

  <Fact>
  Public Sub TimerRunsTheTick()
    IO.File.WriteAllText(AuConf, "10")
    Dim ticked As Boolean
    ' On a thread of its own: Mono holds timers back while the thread's queue keeps paints of closed forms.
    Dim t As New Threading.Thread(
      Sub()
        Using f = Started()
          Dim before = PriceLines(f).Count
          ' Mono keeps the due time set at start when only the interval changes: restart it.
          f.Timer1.Stop()
          f.Timer1.Interval = 100
          f.Timer1.Start()
          ticked = Pump(Function() PriceLines(f).Count > before)
        End Using
      End Sub)
    t.Start()
    t.Join()
    Assert.True(ticked)
  End Sub
End Class
