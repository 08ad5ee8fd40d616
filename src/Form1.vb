' Runs as a tray background job that logs a gold price and pushes the current user's local cash
' records to a central PostgreSQL table. On load it hides and minimizes itself, then runs the
' timer handler once so the first sync does not wait for the first interval. Each later tick
' repeats that work. Minimizing shows the tray icon, and the icon or the restore menu brings the
' window back. Each half of a tick writes its errors to the list box, so one failing step does not
' stop the other.
Imports System.IO
Imports System.Environment
Imports Npgsql
Imports NpgsqlTypes
Imports System.Data.SQLite

Public Class Form1
  Private Const SC_MINIMIZE As Long = &HF020&
  Private Const WM_SYSCOMMAND As Integer = &H112
  ''' <summary>
  ''' Calls the tick handler directly so logging and syncing happen at startup too.
  ''' </summary>
  Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.ShowInTaskbar = False
    Me.WindowState = FormWindowState.Minimized
    Call Timer1_Tick(Me, e)
  End Sub
  Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
    MyBase.WndProc(m)
    ' The base call runs first, so the normal minimize still happens. The low four bits of WParam
    ' are masked off before comparing with SC_MINIMIZE.
    If m.Msg = WM_SYSCOMMAND AndAlso (m.WParam.ToInt64 And &HFFF0) = SC_MINIMIZE Then
      stIcono.Visible = True
      Me.ShowInTaskbar = False
    End If
  End Sub
  ''' <summary>
  ''' The tray icon's double-click and the restore menu item share this handler.
  ''' </summary>
  Private Sub stIcono_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stIcono.DoubleClick, mnuRestaurar.Click
    Me.ShowInTaskbar = True
    Me.WindowState = FormWindowState.Normal
    stIcono.Visible = False
  End Sub
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    Me.Close()
  End Sub

  Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    Dim _path As String = Application.StartupPath
    _path = My.Computer.FileSystem.CombinePath(_path, "AU.conf")
    Try
      Dim _precio As String = System.IO.File.ReadAllText(_path)
      SaveSetting("prendario", "save", "precio", "")
      ' Val reads only the leading numeric part and gives 0 when there is none. "C2" formats it as
      ' currency with two decimals in the current culture.
      ListBox1.Items.Add(Now.ToString & " ORO " & Val(_precio).ToString("C2"))
      Dim z As Integer
      ' Past 100 entries, the loop removes the oldest item 51 times (0 to 50), so 101 items drop
      ' to 50.
      If Me.ListBox1.Items.Count > 100 Then
        For z = 0 To 50
          Me.ListBox1.Items.RemoveAt(0)
        Next
      End If
    Catch ex As Exception
      ListBox1.Items.Add(ex.Message)
    End Try
    Try
      Call tmpCaja()
      ListBox1.Items.Add("Caja OK")
    Catch ex As Exception
      ListBox1.Items.Add(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Loads every tmp_dinero row from the user's local SQLite file, then replaces that user's rows
  ''' in tmp_caja with them.
  ''' </summary>
  Private Sub tmpCaja ()

    Dim _csb As New NpgsqlConnectionStringBuilder
    _csb.Host = GetSetting("prendario","keys","server","")
    _csb.Database = "dorronor"
    _csb.UserName = "postgres"
    _csb.Password = "YOUR_DB_PASSWORD"

    Dim _ruta As String = GetSetting ("Prendario","keys","home","")
    ' Each Windows user has their own subfolder and database file under the configured home path.
    _ruta = My.Computer.FileSystem.CombinePath(_ruta,System.Environment.UserName )
    _ruta = My.Computer.FileSystem.CombinePath (_ruta,"caja.s3db")
    _ruta = "Data Source=" & _ruta & ";"
    Dim _tbl As New DataTable
    Using _cnnL As New SQLiteConnection (_ruta)
      Using _adap As New SQLiteDataAdapter ("select * from tmp_dinero", _cnnL)
        _cnnL.Open ()
        _adap.Fill (_tbl)
        _cnnL.Close ()
      End Using
    End Using
    ' The delete and the inserts commit together, so a failed insert leaves the central rows as they were.
    Using _ts As New Transactions.TransactionScope (Transactions.TransactionScopeOption.Required,
                                                    New Transactions.TransactionOptions With {.IsolationLevel = Transactions.IsolationLevel.ReadCommitted}),
          _cnn As New NpgsqlConnection (_csb.ConnectionString)
      Using _cmm As New NpgsqlCommand ("delete from tmp_caja where usuario =@user",_cnn)
        ' The delete matches the upper-cased Windows user name, while the inserts below copy each
        ' row's own usuario value unchanged.
        _cmm.Parameters.AddWithValue ("@user",UserName.ToUpper)
        _cnn.Open ()
        _cmm.ExecuteNonQuery ()
        _cnn.Close ()
      End Using

      Using _cmm As New NpgsqlCommand ("insert into tmp_caja (operacion,concepto,capital,interes,almacenaje,"&
                                       "int_mor,alm_mor,penalizacion,comision,iva,usuario,fecha,hora,"&
                                       "contrato,prenda,referencia,tipo,red) values(@op,@conc,@cap,@int,@alm,"&
                                       "@int_m,@alm_m,@pena,@comi,@iva,@usuario,@fecha,@hora,@cont,@pren,@ref,@tipo,@red)",_cnn)
        ' Runs one insert per local row. Parameters are cleared and re-added for each row. An
        ' empty local table leaves only the delete.
        For Each _fila As DataRow In _tbl.Rows
          With _cmm.Parameters
            .Clear
            .AddWithValue ("@op",_fila("operacion"))
            .AddWithValue ("@conc",_fila("concepto"))
            .AddWithValue ("@cap",_fila("capital"))
            .AddWithValue ("@int",_fila("interes"))
            .AddWithValue ("@alm",_fila("almacenaje"))
            .AddWithValue ("@int_m",_fila("int_mor"))
            .AddWithValue ("@alm_m",_fila("alm_mor"))
            .AddWithValue ("@pena",_fila("penalizacion"))
            .AddWithValue ("@comi",_fila("comision"))
            .AddWithValue ("@iva",_fila("iva"))
            .AddWithValue ("@usuario",_fila("usuario"))
            .AddWithValue ("@fecha",_fila("fecha"))
            .AddWithValue ("@hora",_fila("hora"))
            .AddWithValue ("@cont",_fila("contrato"))
            .AddWithValue ("@pren",_fila("prenda"))
            .AddWithValue ("@ref",_fila("referencia"))
            .AddWithValue ("@tipo",_fila("tipo"))
            .AddWithValue ("@red",_fila("red"))
          End With
          _cnn.Open ()
          _cmm.ExecuteNonQuery ()
          _cnn.Close ()
        Next
      End Using
      ' Without Complete, disposing the scope rolls back the delete and the inserts.
      _ts.Complete ()
    End Using
  End Sub


End Class
