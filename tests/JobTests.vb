' One test per job of the ranking screen, through the form as Main starts it.
Imports System.IO
Imports Oracle.DataAccess.Client

''' <summary>
''' Each test rebuilds the database with LoadDb outside the UI thread, then opens the form inside
''' RunUI through Open, so the globals and the settings file are renewed for every test. A Modals
''' object must exist before the key press or Show that raises the window it answers.
''' </summary>
Public Class JobTests
    ' Three products in three stores, in yen: P1 60 thousand, P2 5 thousand, P3 3 thousand.
    Private ReadOnly Small As String() = {
        Row(1, "P1", 11, 30000, 3, 90000), Row(1, "P1", 12, 20000, 2, 60000), Row(1, "P1", 13, 10000, 1, 30000),
        Row(2, "P2", 11, 5000, 9, 1000), Row(3, "P3", 11, 1000, 1, 5000), Row(3, "P3", 12, 1000, 1, 5000),
        Row(3, "P3", 13, 1000, 1, 5000)}

    <Fact>
    Public Sub Start_ShowsGrossProfitRankingInThousands()
        LoadDb(Small)
        RunUI(Sub()
                  Dim frm = Open()
                  ' Index 8 holds the staff code 42 from WriteIni, padded to five digits.
                  Assert.Equal("商品店別ﾍﾞｽﾄ150 粗利(千)", frm.CntHP.mcntHP_NAME(0))
                  Assert.Equal("00042", frm.CntHP.mcntHP_NAME(8))
                  Assert.Same(gdtbARARI, frm.dgvDisp.DataSource)
                  ' Columns 6 to 8 are headed by the TENPO store codes, in code order.
                  Assert.Equal({"11", "12", "13"}, {6, 7, 8}.Select(Function(i) frm.dgvDisp.Columns(i).HeaderText))
                  Dim grid = frm.dgvDisp.Rows.Cast(Of DataGridViewRow)().
                      Select(Function(r) r.Cells("HINBAN").Value & ":" & r.Cells("PP").Value).ToArray()
                  ' Gross profit in thousands is P1 30+20+10=60, P2 5 and P3 3, so the subtotal
                  ' and the total are both 68. PP reads 0 on the share rows.
                  Assert.Equal({"P1:60", "P2:5", "P3:3", "小計:68", "小計構成%:0", "合計:68", "合計構成%:0"}, grid)
                  ' After start, F8 (CSV) and F9 (price change) must both report enabled.
                  Assert.True(frm.CntFP.mcntFPintF_FUNC(8) And frm.CntFP.mcntFPintF_FUNC(9))
              End Sub)
    End Sub

    <Fact>
    Public Sub ViewSwitch_FollowsF4F5F6FromKeyAndButton()
        LoadDb(Small)
        RunUI(Sub()
                  Dim frm = Open()
                  Press(frm, Keys.F5)
                  Assert.Same(gdtbKOSU, frm.dgvDisp.DataSource)
                  Assert.Equal("商品店別ﾍﾞｽﾄ150 数量", frm.CntHP.mcntHP_NAME(0))
                  Assert.Equal("数量", frm.dgvDisp.Columns("PP").HeaderText)
                  ' By pieces, P2 leads with 9, ahead of P1 with 3+2+1=6 and P3 with 3.
                  Assert.Equal("P2", frm.dgvDisp.Rows(0).Cells("HINBAN").Value)
                  ' F6 is raised by clicking the function-key button rather than by a key press.
                  frm.CntFP.Controls.OfType(Of Button)().First(Function(b) b.Text.StartsWith("F6")).PerformClick()
                  Assert.Same(gdtbURKEI, frm.dgvDisp.DataSource)
                  Assert.Equal("売上", frm.dgvDisp.Columns("PP").HeaderText)
                  Press(frm, Keys.F4)
                  Assert.Same(gdtbARARI, frm.dgvDisp.DataSource)
                  Assert.Equal("粗利", frm.dgvDisp.Columns("PP").HeaderText)
              End Sub)
    End Sub

    <Fact>
    Public Sub F8_WritesTheViewOnScreenAsCsv_AndReportsCancelledCases()
        LoadDb(Small)
        Dim strFile = Path.Combine(WorkDir, "best.csv")
        File.Delete(strFile)
        RunUI(Sub()
                  Dim frm = Open()
                  Dim answers As New Modals(SaveAs(strFile))
                  Press(frm, Keys.F8)
                  ' Each store column holds that store's thousands, and P2 reads 0 in stores 12
                  ' and 13 because it has no rows there. Shares truncate: 36/68 gives 52, 21/68
                  ' gives 30 and 11/68 gives 16.
                  Assert.Equal({"商品店別ﾍﾞｽﾄ150(H8412MT)",
                                "順位,メーカー,品番,粗利,店11(A店),店12(B店),店13(C店),",
                                "1,1,P1,60,30,20,10,", "2,2,P2,5,5,0,0,", "3,3,P3,3,1,1,1,",
                                ",,小計,68,36,21,11,", ",,小計構成%,,52,30,16,",
                                ",,合計,68,36,21,11,", ",,合計構成%,,52,30,16,"}, Lines(strFile))
                  ' A successful write records its folder as the last CSV path.
                  Assert.Equal(WorkDir, gstrIniCSV_WRITE_PATHLast)

                  ' The file now exists, so the second reply refuses the overwrite question.
                  answers = New Modals(SaveAs(strFile), No)
                  Press(frm, Keys.F8)
                  Assert.Equal("ファイルは既に存在します。", frm.CntFP.mcntFPstrMsg)
                  ' A name that is only the extension counts as no file name.
                  answers = New Modals(SaveAs(Path.Combine(WorkDir, ".csv")))
                  Press(frm, Keys.F8)
                  Assert.Equal("ファイル名を入力してください。", frm.CntFP.mcntFPstrMsg)
                  ' Cancelling the save dialog reports that nothing was chosen.
                  answers = New Modals(No)
                  Press(frm, Keys.F8)
                  Assert.Equal("選択されませんでした。", frm.CntFP.mcntFPstrMsg)
              End Sub)
    End Sub

    <Fact>
    Public Sub F9_StartsPriceChangeForTheDetailRow_AndDisablesTheScreenUntilItExits()
        LoadDb(Small)
        RunUI(Sub()
                  Dim frm = Open()
                  ' Row 3 is the subtotal row, so F9 starts nothing and the form stays enabled.
                  frm.dgvDisp.CurrentCell = frm.dgvDisp.Rows(3).Cells("HINBAN")
                  Press(frm, Keys.F9)
                  Assert.True(frm.Enabled)
                  ' Row 1 is P2 of maker 2, so F9 starts the price-change program and the form is
                  ' disabled while it runs.
                  frm.dgvDisp.CurrentCell = frm.dgvDisp.Rows(1).Cells("HINBAN")
                  Press(frm, Keys.F9)
                  Assert.False(frm.Enabled)
                  Dim pid As Integer = 0
                  ' The child process starts asynchronously, so /proc is polled until its command
                  ' line appears.
                  Pump(Function() PriceChange(pid) IsNot Nothing)
                  Dim args = PriceChange(pid)
                  ' The process is killed before the asserts, so a failing assert leaves no child
                  ' running. Its exit is what the last assert waits on to find the form enabled
                  ' again.
                  If pid <> 0 Then Process.GetProcessById(pid).Kill()
                  ' Skip(1) drops the program path and leaves the arguments the form passed.
                  Assert.Equal({"-maker", "2", "-hinban", "P2"}, args.Skip(1))
                  Assert.True(Pump(Function() frm.Enabled))
              End Sub)
    End Sub

    ' The arguments after H8221MT.exe of a running price-change process, from /proc.
    Private Function PriceChange(ByRef pid As Integer) As String()
        ' Only the numeric directory names in /proc are process ids.
        For Each strDir In Directory.GetDirectories("/proc").Where(Function(d) IsNumeric(Path.GetFileName(d)))
            ' A process can exit between the listing and the read, which raises IOException, and
            ' that entry is then skipped.
            Try
                ' cmdline separates the arguments with NUL characters and ends with one, so the
                ' last element is empty and is filtered out below.
                Dim args = File.ReadAllText(Path.Combine(strDir, "cmdline")).Split(ChrW(0))
                ' The program is searched for at any position in the argument list rather than
                ' assumed to be first.
                Dim at = Array.FindIndex(args, Function(a) a.EndsWith("H8221MT.exe"))
                If at >= 0 Then
                    ' pid is set only on a match, so with no match the caller's value stays as it
                    ' was.
                    pid = CInt(Path.GetFileName(strDir))
                    Return args.Skip(at).Where(Function(a) a <> "").ToArray()
                End If
            Catch ex As IOException
            End Try
        Next
        ' Nothing means no such process is running yet.
        Return Nothing
    End Function

    <Fact>
    Public Sub DoubleClick_OpensProductDetailForThatRow()
        LoadDb(Small)
        RunUI(Sub()
                  Dim frm = Open()
                  Dim shown As String = Nothing
                  Dim answers As New Modals(Sub(f)
                                                ' The reply reads the detail window while it is
                                                ' still open, then closes it so the double click can
                                                ' return.
                                                shown = gFrmH8410MT.lblHINBAN.Text & "|" & String.Join(",",
                                                    gFrmH8410MT.dgvTenpo.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value & "=" & r.Cells(1).Value))
                                                f.Close()
                                            End Sub)
                  ' The grid's protected handler is called by reflection to raise a double click
                  ' without a mouse.
                  Dim dbl = GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                  ' Column 4 of row 3 is in the subtotal row, which opens no detail.
                  dbl.Invoke(frm.dgvDisp, {New DataGridViewCellMouseEventArgs(4, 3, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))})
                  Assert.Null(shown)
                  dbl.Invoke(frm.dgvDisp, {New DataGridViewCellMouseEventArgs(4, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))})
                  ' The detail window lists each store's gross profit in yen, not in thousands.
                  Assert.Equal("メーカー:1  品番:P1|11=30000,12=20000,13=10000", shown)
              End Sub)
    End Sub

    <Fact>
    Public Sub RowSelection_ShowsTheProductPicture_ErrorImageWhenMissing_AndSubtotalClearsIt()
        LoadDb(Small)
        ' SNAME entry 329 holds IMAGE_URL, so the form looks for pictures under it by maker folder
        ' and product code.
        Directory.CreateDirectory(IMAGE_URL & "1")
        ' The 4-pixel width tells the real picture apart from the error image.
        Using bmp As New Drawing.Bitmap(4, 4)
            bmp.Save(IMAGE_URL & "1/P1.jpg", Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        RunUI(Sub()
                  Dim frm = Open()
                  Dim pic = frm.PictureBox1
                  Dim loaded As Func(Of Boolean) = Function() pic.Image IsNot Nothing AndAlso pic.Image.Width = 4
                  ' The location is set at once, but the picture loads asynchronously, hence the
                  ' Pump.
                  Assert.Equal(IMAGE_URL & "1\P1.jpg", pic.ImageLocation)
                  Assert.True(Pump(loaded))
                  frm.dgvDisp.CurrentCell = frm.dgvDisp.Rows(1).Cells("HINBAN")
                  ' P2 has no picture file, so its load ends in the error image.
                  Assert.True(Pump(Function() pic.Image Is pic.ErrorImage))
                  frm.dgvDisp.CurrentCell = frm.dgvDisp.Rows(3).Cells("HINBAN")
                  ' Selecting a subtotal row clears the picture immediately, with no load to wait
                  ' for.
                  Assert.Null(pic.Image)
                  frm.dgvDisp.CurrentCell = frm.dgvDisp.Rows(0).Cells("HINBAN")
                  Assert.True(Pump(loaded))
              End Sub)
    End Sub

    <Fact>
    Public Sub F1_ClosesAndWritesSettingsBack_AndClosesItsConnection()
        LoadDb(Small)
        RunUI(Sub()
                  Dim frm = Open()
                  ' The connection is captured before F1 because the form sets its globals to
                  ' Nothing when it closes.
                  Dim cnn = gobjCommDB.mcnnMate
                  ' The value is set just before closing to show that this value is the one
                  ' written back.
                  gstrIniCSV_WRITE_PATHLast = "csvlast"
                  Press(frm, Keys.F1)
                  Assert.True(frm.IsDisposed)
                  Assert.Equal(ConnectionState.Closed, cnn.State)
                  Dim ini = XDocument.Load(Path.Combine(Application.StartupPath, clsCommDB.INI_FILE)).Root
                  Assert.Equal({"00042", "3", "csvlast"}, {ini.Element("Xml担当者").Value, ini.Element("Xml担当Level").Value, ini.Element("XmlCSV_WRITE_PATHLast").Value})
              End Sub)
    End Sub

    <Fact>
    Public Sub ChildStart_UsesAndKeepsTheCallersConnection()
        LoadDb(Small)
        RunUI(Sub()
                  Dim cnn As New OracleConnection(Connect)
                  cnn.Open()
                  ' A connection passed by the caller is the one the form uses.
                  Dim frm = Open(cnn)
                  Assert.Same(cnn, gobjCommDB.mcnnMate)
                  ' gdtbMain holds one row per product, which is three for Small.
                  Assert.Equal(3, gdtbMain.Rows.Count)
                  Press(frm, Keys.F1)
                  ' The caller's connection stays open after F1, so the test closes it itself.
                  Assert.Equal(ConnectionState.Open, cnn.State)
                  cnn.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub NoData_AndFailingQuery_AreReportedAndClose()
        ' With no product rows, the form reports that there is no data and closes after the Yes
        ' reply.
        LoadDb()
        RunUI(Sub()
                  ' Modals is created before Open because the message box appears inside Show,
                  ' during Load or Shown.
                  Dim answers As New Modals(Yes)
                  Dim frm = Open()
                  Assert.Equal({"データーはありませんでした。"}, answers.Texts)
                  Assert.True(frm.IsDisposed)
              End Sub)
        ' Dropping the source table makes the ranking query fail.
        LoadDb("DROP TABLE IDX005_M2")
        Dim strLog = Path.Combine(WorkDir, "H8412MT.log")
        ' The log is deleted first so that the log checked below comes from this run only.
        File.Delete(strLog)
        RunUI(Sub()
                  Dim answers As New Modals(Yes)
                  Dim frm = Open()
                  Assert.Equal({"データー取得に失敗しました。"}, answers.Texts)
                  Assert.True(frm.IsDisposed)
                  ' The failing SQL text goes to the log in WorkDir, the log path that WriteIni
                  ' sets.
                  Assert.Contains("FROM IDX005_M2", File.ReadAllText(strLog))
              End Sub)
    End Sub
End Class
