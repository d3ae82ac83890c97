' Test harness: a test database on the MariaDB that .ci/run starts, the settings file where the
' form looks for it, a UI thread per test, and replies to modal windows.
Imports System.IO
Imports System.Threading
Imports Oracle.DataAccess.Client

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Harness
    Public ReadOnly Property DbPort As String = If(Environment.GetEnvironmentVariable("H8412MT_DB_PORT"), "3307")
    Public ReadOnly Property Connect As String =
        "Data Source=127.0.0.1;Port=" & DbPort & ";User Id=h8412mt;Password=h8412mt;Database=h8412mt_test"
    Public ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "h8412mt_tests")
    Public ReadOnly IMAGE_URL As String = Path.Combine(WorkDir, "img") & "/"

    ' Company 1, stores 11-13, name and system masters, messages.
    Public ReadOnly BaseData As String() = {
        "INSERT INTO TENPO VALUES (1, 11, 'A店'), (1, 12, 'B店'), (1, 13, 'C店')",
        "INSERT INTO SNAME VALUES (1, 999, 329, '" & IMAGE_URL & "', 0), (1, 999, 330, ' ', 0)",
        "INSERT INTO SYSTM VALUES (1, 4, 31, 0)",
        "INSERT INTO MSG VALUES (1, 20, '選択されませんでした。'), (1, 21, 'ファイル名を入力してください。'), " &
        "(1, 23, 'ファイルは既に存在します。'), (1, 26, '準備中です。'), (1, 27, '書き出しました。')"}

    Public Sub Exec(ByVal cnn As OracleConnection, ByVal ParamArray sqls() As String)
        For Each strSQL In sqls
            Dim cmd As New OracleCommand With {.CommandText = strSQL, .Connection = cnn}
            cmd.ExecuteNonQuery()
        Next
    End Sub

    ' Recreates the test database from db/schema.sql and loads the base data and the test's rows.
    Public Sub LoadDb(ByVal ParamArray rows() As String)
        Dim cnn As New OracleConnection(Connect.Replace("Database=h8412mt_test", ""))
        cnn.Open()
        Exec(cnn, "DROP DATABASE IF EXISTS h8412mt_test", "CREATE DATABASE h8412mt_test CHARACTER SET utf8mb4", "USE h8412mt_test")
        Dim schema = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql"))
        Dim ddl = String.Join(vbLf, schema.Split(ControlChars.Lf).Where(Function(l) Not l.StartsWith("--")))
        Exec(cnn, ddl.Split(";"c).Where(Function(s) s.Trim() <> "").ToArray())
        Exec(cnn, BaseData)
        Exec(cnn, rows)
        cnn.Close()
    End Sub

    ' Renews the globals that the form sets to Nothing at close, as the module creates them.
    Public Sub Renew()
        gobjCommDB = New clsCommDB : gobjTenpo = New clsTenpo : gobjSname = New clsSname
        gobjSystm = New clsSystm : gobjTanto = New clsTanto : gobjSyohn = New clsSyohn
        gFrmH8410MT = New FrmH8410MT : gFrmMs_Get = New FrmMs_Get
        gdtbMain = New DataTable : gdtbARARI = New DataTable : gdtbKOSU = New DataTable
        gdtbURKEI = New DataTable : gdtbCSV = New DataTable : gdtbTenpo = New DataTable
    End Sub

    ' Writes the settings file beside the runner, where the form reads it.
    Public Sub WriteIni()
        Directory.CreateDirectory(WorkDir)
        Dim ini As New clsCommDB With {.mstrPATH = Application.StartupPath}
        Dim boxed As Object = ini.Xml初期設定
        For Each fld In GetType(clsCommDB.XmlIni).GetFields()
            fld.SetValue(boxed, "0")
        Next
        ini.Xml初期設定 = CType(boxed, clsCommDB.XmlIni)
        ini.Xml初期設定.Xml会社 = "1"
        ini.Xml初期設定.Xml店舗 = "11"
        ini.Xml初期設定.Xml担当者 = "42"
        ini.Xml初期設定.Xml担当Level = "3"
        ini.Xml初期設定.Xml実行チェック = "False"
        ini.Xml初期設定.Xmlオラクル = Connect
        ini.Xml初期設定.XmlLOG_PATH = WorkDir
        ini.Xml初期設定.XmlCSV_WRITE_PATH = WorkDir
        ini.psb共通終了()
    End Sub

    ' Opens the ranking screen as Main does (Load and Shown run inside Show).
    Public Function Open(Optional ByVal cnn As OracleConnection = Nothing) As mFrmH8412MT
        Renew()
        WriteIni()
        Dim frm As New mFrmH8412MT
        If cnn IsNot Nothing Then frm.mcnnMate = cnn
        frm.Show()
        Pump(Function() False, 100)
        Return frm
    End Function

    ' One UI thread for the whole run: Mono posts async completions to the first one.
    Private uiControl As Control

    ' Runs a test body on the UI thread; a body that hangs fails after a minute.
    Public Sub RunUI(ByVal body As Action)
        If uiControl Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim th As New Thread(Sub()
                                     uiControl = New Control
                                     uiControl.CreateControl()
                                     ready.Set()
                                     Application.Run()
                                 End Sub) With {.IsBackground = True}
            th.SetApartmentState(ApartmentState.STA)
            th.Start()
            ready.WaitOne()
        End If
        Dim err As Exception = Nothing
        Dim done = uiControl.BeginInvoke(
            Sub()
                Try
                    body()
                Catch ex As Exception
                    err = ex
                End Try
                For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                    f.Dispose()
                Next
            End Sub)
        If Not done.AsyncWaitHandle.WaitOne(60000) Then Throw New TimeoutException("UI thread did not finish")
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    Public Function Pump(ByVal done As Func(Of Boolean), Optional ByVal ms As Integer = 10000) As Boolean
        Dim until = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            If done() Then Return True
            Thread.Sleep(10)
        Loop While Now < until
        Return False
    End Function

    ' Presses a key on the form as the keyboard does (KeyDown reaches the form through KeyPreview).
    Public Sub Press(ByVal frm As Form, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(frm, {New KeyEventArgs(key)})
    End Sub

    ' Answers modal windows in turn as they open; Texts keeps what each message box said.
    Public Class Modals
        Public ReadOnly Texts As New List(Of String)
        Private ReadOnly tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        Private ReadOnly answered As New HashSet(Of Form)

        Public Sub New(ByVal ParamArray replies() As Action(Of Form))
            Dim queue As New Queue(Of Action(Of Form))(replies)
            AddHandler tmr.Tick,
                Sub()
                    For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                        If f.Modal AndAlso f.Visible AndAlso queue.Count > 0 AndAlso answered.Add(f) Then
                            Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                            If fld IsNot Nothing Then Texts.Add(CStr(fld.GetValue(f)))
                            queue.Dequeue()(f)
                        End If
                    Next
                End Sub
            tmr.Start()
        End Sub
    End Class

    Public ReadOnly Yes As Action(Of Form) = Sub(f) CType(f.AcceptButton, Button).PerformClick()
    Public ReadOnly No As Action(Of Form) = Sub(f) CType(f.CancelButton, Button).PerformClick()
    Public Function SaveAs(ByVal strFile As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                   Yes(f)
               End Sub
    End Function

    ' One product row of IDX005_M2 for company 1.
    Public Function Row(ByVal maker As Integer, ByVal hinban As String, ByVal tenpo As Integer, ByVal arari As Long, ByVal kosu As Long, ByVal urkei As Long) As String
        Return String.Format("INSERT INTO IDX005_M2 VALUES (1, {0}, '{1}', {2}, {3}, {4}, {5})", maker, hinban, tenpo, arari, kosu, urkei)
    End Function

    ' n products P001..Pn in store 11, product i with gross profit i thousand yen.
    Public Function Products(ByVal n As Integer) As String
        Return "INSERT INTO IDX005_M2 SELECT 1, 1, 'P' || LPAD(seq, 3, '0'), 11, seq * 1000, seq, seq * 2000 FROM seq_1_to_" & n
    End Function

    Public Function Lines(ByVal strFile As String) As String()
        Return File.ReadAllLines(strFile, Text.Encoding.GetEncoding("Shift_JIS"))
    End Function
End Module
