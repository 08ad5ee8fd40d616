Imports Npgsql
Imports System.Data.SQLite

''' <summary>
''' Tests that the form's tick copies the current user's rows from a local SQLite file into the
''' central PostgreSQL table tmp_caja, and that nothing is copied when that file is absent. Before
''' each test, the constructor points the settings at the local host and a fresh temporary home
''' folder. It then empties tmp_caja and leaves one STALE row for the user. Each test starts Form1
''' through Started, whose Load runs the first tick. It then checks the form's log and reads
''' tmp_caja back through CentralQuery.
''' </summary>
Public Class CashTests
  ''' <summary>
  ''' A new random folder per test instance means the local cash file exists only when a test
  ''' creates it.
  ''' </summary>
  Private ReadOnly Home As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName)).FullName
  Private ReadOnly Central As String = "Host=127.0.0.1;Database=dorronor;Username=postgres;Password=YOUR_DB_PASSWORD"
  Private ReadOnly User As String = Environment.UserName.ToUpper

  ' Points the settings at this machine and leaves one stale central row for the login.
  Public Sub New()
    SaveSetting("prendario", "keys", "server", "127.0.0.1")
    SaveSetting("Prendario", "keys", "home", Home)
    CentralQuery("delete from tmp_caja")
    CentralQuery("insert into tmp_caja (usuario, concepto) values (@u, 'STALE')")
  End Sub

  Private Function CentralQuery(sql As String) As Object
    Using cnn As New NpgsqlConnection(Central), cmd As New NpgsqlCommand(sql, cnn)
      cmd.Parameters.AddWithValue("@u", User)
      cnn.Open()
      Return cmd.ExecuteScalar()
    End Using
  End Function

  <Fact>
  Public Sub TickCopiesTheLocalRowsToTheCentralTable()
    ' The folder uses the user name as the environment gives it, not the upper-cased User.
    Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(Home, Environment.UserName)).FullName
    Using cnn As New SQLiteConnection("Data Source=" & IO.Path.Combine(folder, "caja.s3db"))
      cnn.Open()
      Using cmd As New SQLiteCommand(IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "tmp_dinero.sql")), cnn)
        cmd.ExecuteNonQuery()
      End Using
      For Each row In {({"E", "EMPENO", 1500.5D, "2026-12-15", "10:30:00", "C-1001"}), ({"D", "DESEMPENO", 99.99D, "2026-12-14", "18:05:00", "C-1002"})}
        Using cmd As New SQLiteCommand("insert into tmp_dinero values (@op, @conc, @cap, 120, 30, 0, 0, 0, 10, 25.6, @u, @fecha, @hora, @cont, 'ANILLO ORO 14K', 'R1', 'E', 'N')", cnn)
          ' Zip pairs names and values by position, so both arrays must keep the same order.
          For Each p In {"@op", "@conc", "@cap", "@fecha", "@hora", "@cont"}.Zip(row, Function(n, v) New SQLiteParameter(n, v))
            cmd.Parameters.Add(p)
          Next
          cmd.Parameters.AddWithValue("@u", User)
          cmd.ExecuteNonQuery()
        End Using
      Next
    End Using
    Using f = Started()
      Assert.Contains("Caja OK", Lines(f))
    End Using
    ' Two rows, not three: the STALE row for this user no longer exists after the copy.
    Assert.Equal(2L, CentralQuery("select count(*) from tmp_caja"))
    Assert.Equal("E|EMPENO|1500.5|120|30|0|0|0|10|25.6|" & User & "|2026-12-15|10:30:00|C-1001|ANILLO ORO 14K|R1|E|N;" &
                 "D|DESEMPENO|99.99|120|30|0|0|0|10|25.6|" & User & "|2026-12-14|18:05:00|C-1002|ANILLO ORO 14K|R1|E|N",
                 CentralQuery("select string_agg(concat_ws('|', operacion, concepto, capital, interes, almacenaje, int_mor, alm_mor, penalizacion, " &
                          "comision, iva, usuario, fecha, hora, contrato, prenda, referencia, tipo, red), ';' order by contrato) from tmp_caja"))
  End Sub

  <Fact>
  Public Sub NoLocalFileKeepsTheCentralRows()
    Using f = Started()
      Dim l = Lines(f)
      Assert.DoesNotContain("Caja OK", l)
      Assert.Contains(l, Function(x) Not x.Contains(" ORO "))
    End Using
    ' Without the local file the stale central row survives the tick.
    Assert.Equal(1L, CentralQuery("select count(*) from tmp_caja where concepto = 'STALE'"))
  End Sub
End Class
