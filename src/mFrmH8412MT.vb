' Shows up to 150 products ranked by gross profit, quantity or sales, with one column per store, a
' subtotal after each block of ten ranks, a grand total and per-store percentage rows, and can
' export the table on screen as CSV. Load opens or shares the database connection, copies the
' settings into globals and reads three lookup values. Shown builds the header and function-key
' bar, adds the store columns, creates the tables and calls FncData_Get_Main. That method queries
' IDX005_M2 and pivots the rows into gdtbMain, keyed by maker and item number. It then copies each
' gdtbMain row into gdtbARARI, gdtbKOSU and gdtbURKEI and runs each table's rank, cut, subtotal,
' total and percentage steps. F4, F5 and F6 bind the grid to one of the three tables and record
' the choice in gintDispType, which the CSV export and later reloads also read.
Imports System.Text
Imports System.Xml.Serialization

Imports Oracle.DataAccess.Client

Public Class mFrmH8412MT
    ''' <summary>
    ''' True only when Load opened the connection itself through gobjCommDB.pfcDBOpen. FormClosed
    ''' closes the connection only in that case, so a connection handed in by a caller stays open.
    ''' </summary>
    Private mblnDBOpen As Boolean
    Private mstr画面定義_File As String = ""
    Private mstrXml画面定義_File As String
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Screen-definition values. This form reads only Xmlプリンター, which Shown puts into header slot
    ''' 11 when it is not blank.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData
    Private serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))


    ''' <summary>
    ''' Plain public string fields, one per screen setting, in a shape the XmlSerializer declared
    ''' above can map. No field is required, and each defaults to Nothing until it is assigned.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String          ' 名称
        Public Xmlタイトル As String      ' タイトル
        Public Xml店舗 As String          ' 店舗
        Public Xml年月 As String          ' 年月
        Public Xml日付 As String          ' 日付
        Public Xml大分類 As String        ' 大分類
        Public Xml分類 As String          ' 分類
        Public Xml部門 As String          ' 部門
        Public Xml仕入先 As String        ' 仕入先
        Public Xmlメーカー As String      ' メーカー
        Public Xml商品 As String          ' 商品
        Public Xml得意先 As String        ' 得意先
        Public Xml担当者 As String        ' 担当者
        Public Xmlクラス As String        ' クラス
        Public Xml委託 As String          ' 委託
        Public Xmlレポート As String      ' レポート
        Public Xmlレジ As String          ' レジ
        Public Xmlチェック1 As String      ' チェック1
        Public Xmlチェック2 As String      ' チェック2
        Public Xmlラジオ1 As String       ' ラジオ1
        Public Xmlラジオ2 As String       ' ラジオ2
        Public Xml帳票ヘッダーA As String   ' 帳票ヘッダーA
        Public Xml帳票ヘッダーB As String   ' 帳票ヘッダーB
        Public Xml帳票ヘッダーC As String   ' 帳票ヘッダーC
        Public Xml帳票ヘッダーD As String   ' 帳票ヘッダーD
        Public Xmlプリンター As String     ' プリンター
    End Structure

    '共通「DB」==============================================================================
    Public mcnnMate As New OracleConnection         ' コネクト
    ''' <summary>
    ''' FncSQL_write_Exec attaches this transaction to every write command. A caller that wants
    ''' several writes grouped must begin it on mcnnMate before calling.
    ''' </summary>
    Public mtrnOracle As OracleTransaction          ' トランザクション
    Public mcmdMate As New OracleCommand            ' コマンド
    ''' <summary>
    ''' Reader shared by both read helpers, and each call replaces it. FncSQL_Read_Exec_Table closes
    ''' it before returning, while fncSQL_Read_EXEC leaves it open for its caller.
    ''' </summary>
    Public mdrdMate As OracleDataReader             ' リーダー
    Private mdecRec_Cnt As Decimal = 0               ' 処理件数(ALL)
    Private mdecRec_Cnt_M As Decimal = 0             ' 処理件数(明細 )
    Private mdecRec_Cnt_T As Decimal = 0             ' 処理件数(取引先)
    '帳票設定変数====================================================================

    '帳票出力条件に使用する変数======================================================
    Private mTxtBox As NnsTextBox.NnsTextBox        'テキストボックス                  黒
    Private mintTag As Integer                      'テキストボックス種類
    Private mstrCommand As String                   'コマンドプロンプト
    '================================================================================
    <STAThread()> _
    Public Shared Sub Main()
        ' アプリケーションのメイン フォームのインスタンスを作成し、実行します。
        Application.Run(New mFrmH8412MT())
    End Sub

    ''' <summary>
    ''' Copies the operator number, operator level and last CSV write folder back into
    ''' gobjCommDB.Xml初期設定 before psb共通終了 runs. The operator number is padded to five digits, so 42
    ''' becomes "00042".
    ''' </summary>
    Private Sub mFrmH8412MT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()     ' 終了処理

        ' Only a connection this form opened is closed here. A connection received in the
        ' child-start branch of Load belongs to whoever passed it in.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        'DBCLOSE処理============================================================
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing          ' システム
        gobjSyohn = Nothing          ' 商品
        gobjSname = Nothing          ' 汎用名
        gFrmMs_Get = Nothing   ' 名称マスター照会
    End Sub

    ''' <summary>
    ''' Runs before Shown. Every global that Shown and the data methods read (company, store count
    ''' source, image path, maker/supplier switch) must be set up here first.
    ''' </summary>
    Private Sub mFrmH8412MT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath       ' 実行開始パス

        gobjCommDB.mstrPATH = gstrAPL_PATH      ' 実行開始パス(共通)

        ' If common startup or the database open fails, End stops the whole process at once and
        ' the form is never shown.
        If gobjCommDB.pfc共通開始(Nothing) = False Then                   '---> 96/05/09 Change Start
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' A freshly built form holds a new, closed OracleConnection, so a normal start opens one
        ' through gobjCommDB. A caller that assigned an already open connection to mcnnMate gets
        ' that connection reused instead.
        If mcnnMate.State = ConnectionState.Closed Then        ' 通常起動
            If gobjCommDB.pfcDBOpen() = False Then                 '---> 96/05/09 Change Start
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            ' From here on, mcnnMate and gobjCommDB.mcnnMate are the same object, which the form's
            ' own SQL helpers use.
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else                                          '　子起動
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' All helper objects get the same connection object, so their lookups and this form's
        ' queries run on one connection.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate          ' コネクト
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate          ' コネクト
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate          ' コネクト
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate          ' コネクト
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate         ' コネクト
        gobjSname.mcnnMate = gobjCommDB.mcnnMate          ' コネクト

        gobjTenpo.mobjcommDB = gobjCommDB              '動的生成（ＤＢ処理）
        gobjTanto.mobjcommDB = gobjCommDB              '動的生成（ＤＢ処理）
        gobjSystm.mobjcommDB = gobjCommDB              '動的生成（ＤＢ処理）
        gobjSyohn.mobjcommDB = gobjCommDB              '動的生成（ＤＢ処理）
        gobjSname.mobjcommDB = gobjCommDB              '動的生成（ＤＢ処理）

        ' Start date and time come from the database clock, not the local machine clock.
        gobjCommDB.pfcGetSysdate()    ' ＤＢより起動日付取得
        gintSTART_Date = gobjCommDB.mintSYSDATE         ' 起動日付
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time    ' 起動時刻

        ' Numeric settings pass through CInt, CLng or CBool. A setting text that cannot be
        ' converted raises an exception and aborts the load.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)              ' IniファイルＸＭＬより
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)

        ' JANコード頭文字
        gintJanHead = 0
        ' Each of the three lookups reuses slot 0 of mudtSNAME and overwrites company, MAIN and
        ' SUB before fncその他名_get. When a lookup returns False, the default set just before it (0
        ' or String.Empty) remains.
        With gobjSname
            .subその他名_Clear_All()
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 48
            If .fncその他名_get() = True Then
                ' VALUE1 is stored as a number, so CInt rounds it to an integer.
                gintJanHead = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        ' 画像URLを取得する
        gstrImageUrl = String.Empty
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 329
            If .fncその他名_get() = True Then
                ' NM2 is trimmed because it is later used as the first part of each image path in
                ' dgvDisp_SelectionChanged.
                gstrImageUrl = gobjSname.mudtSNAME(0).mstrNM2.Trim()
            End If
        End With
        ' メーカー・仕入先の切替を取得する
        gintSwitchMakerSiire = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 330
            If .fncその他名_get() = True Then
                ' 0 labels the maker column and the CSV title "メーカー". Any other value labels them
                ' "仕入先".
                gintSwitchMakerSiire = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

        mstrCommand = Command() 'ｺﾏﾝﾄﾞプロンプト

        ' Company system settings are read once per run into globals. This form does not use them
        ' further.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        gintIDDENGYO = gobjSystm.mudtSYSTM(0).mintIDDENGYO

        ' With no control box and a fixed border, the F1 key on the function bar is the closing
        ' path offered on screen.
        Me.ControlBox = False              ' コントロールボックスを表示
        Me.Text = " "                       ' キャプション設定
        Me.SizeGripStyle = SizeGripStyle.Hide                    ' サイズグリップの表示
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D
    End Sub

    ''' <summary>
    ''' Runs after Load has set the globals. It draws the bars, builds the grid columns and tables,
    ''' then loads the data once.
    ''' </summary>
    Private Sub FrmH8412MT_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        gHeaderTitle = "商品店別ﾍﾞｽﾄ150"
        CntHP.mcntHP_Init()

        CntHP.mcntHP_NAME(0) = gHeaderTitle
        CntHP.mcntHP_NAME(1) = gstrPGMID
        CntHP.mcntHP_NAME(2) = gstrVER
        CntHP.mcntHP_NAME(3) = "店舗番号:"
        ' "####0" prints the number without padding, so store 7 shows as "7".
        CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        CntHP.mcntHP_NAME(7) = "担当者:"
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        ' Slot 11 keeps whatever mcntHP_Init left there when no printer is defined.
        If Len(Trim(mXml画面定義.Xmlプリンター)) > 0 Then
            CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
        End If

        CntHP.mcntHP_Disp()

        CntFP.mcntFP_Init()

        ' Each key slot takes an enable flag, a key label, a caption and two colours.
        ' cntsubFP_Disp(1) then draws them all.
        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(1) = True
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "終了"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black

        ' F3, F7, F11, F12 and the shifted keys stay disabled. F8 and F9 start disabled and are
        ' enabled by FncData_Get_Main once data exists.
        CntFP.mcntFPintF_FUNC(3) = False
        CntFP.mcntFPstrL_NAME(3) = "F3"
        CntFP.mcntFPstrB_NAME(3) = "中止"
        CntFP.mcntFPcolBColor(3) = Color.LightPink
        CntFP.mcntFPcolFColor(3) = Color.Red
        CntFP.mcntFPintF_FUNC(4) = True
        CntFP.mcntFPstrL_NAME(4) = "F4"
        CntFP.mcntFPstrB_NAME(4) = "粗利表示"
        CntFP.mcntFPcolBColor(4) = Color.LightBlue
        CntFP.mcntFPcolFColor(4) = Color.Blue
        CntFP.mcntFPintF_FUNC(5) = True
        CntFP.mcntFPstrL_NAME(5) = "F5"
        CntFP.mcntFPstrB_NAME(5) = "数量表示"
        CntFP.mcntFPcolBColor(5) = gcolB表示
        CntFP.mcntFPcolFColor(5) = gcolF表示

        CntFP.mcntFPintF_FUNC(6) = True
        CntFP.mcntFPstrL_NAME(6) = "F6"
        CntFP.mcntFPstrB_NAME(6) = "売上表示"
        CntFP.mcntFPcolBColor(6) = gcolB即印字
        CntFP.mcntFPcolFColor(6) = gcolF即印字

        CntFP.mcntFPintF_FUNC(7) = False
        CntFP.mcntFPstrL_NAME(7) = "F7"
        CntFP.mcntFPstrB_NAME(7) = "全削除"
        CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
        CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

        CntFP.mcntFPintF_FUNC(8) = False
        CntFP.mcntFPstrL_NAME(8) = "F8"
        CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
        CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
        CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ
        CntFP.mcntFPintF_FUNC(9) = False
        CntFP.mcntFPstrL_NAME(9) = "F9"
        CntFP.mcntFPstrB_NAME(9) = "売価変更"
        CntFP.mcntFPcolBColor(9) = Color.LightBlue
        CntFP.mcntFPcolFColor(9) = Color.Blue

        CntFP.mcntFPintF_FUNC(11) = False
        CntFP.mcntFPstrL_NAME(11) = "F11"
        CntFP.mcntFPstrB_NAME(11) = "抽出"
        CntFP.mcntFPcolBColor(11) = Color.Black
        CntFP.mcntFPcolFColor(11) = Color.White

        CntFP.mcntFPintF_FUNC(12) = False
        CntFP.mcntFPstrL_NAME(12) = "F12"
        CntFP.mcntFPstrB_NAME(12) = "登録"
        CntFP.mcntFPcolBColor(12) = Color.White
        CntFP.mcntFPcolFColor(12) = Color.Black

        CntFP.mcntFPintF_FUNC(13) = False
        CntFP.mcntFPstrL_NAME(13) = "F1 "
        CntFP.mcntFPstrB_NAME(13) = "担当者"
        CntFP.mcntFPcolBColor(13) = Color.LightGray
        CntFP.mcntFPcolFColor(13) = Color.Black

        CntFP.mcntFPintF_FUNC(17) = False
        CntFP.mcntFPstrL_NAME(17) = "F5 "
        CntFP.mcntFPstrB_NAME(17) = "設定"
        CntFP.mcntFPcolBColor(17) = Color.LightGray
        CntFP.mcntFPcolFColor(17) = Color.Black

        CntFP.cntsubFP_Disp(1)
        ' After the first draw, the operator number is shown again padded to five digits, so 42
        ' becomes "00042" instead of "42".
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
        CntHP.mcntHP_Disp()

        ' 初期設定
        Call subCommand_処理()
        PictureBox1.BackColor = CntHP.PBx1.BackColor

        ' Must run before the tables are created, because it sets gintTenpo_Max, which decides how
        ' many per-store columns subMainDataTable_Set and subArariTable_Set add.
        Call Sub初期設定()

        ' データーテーブルを作成する
        Call subMainDataTable_Set()
        Call subArariTable_Set()
        ' Clone copies only the schema. The quantity, sales and CSV tables therefore start empty
        ' with exactly the columns of the gross-profit table: LINE, SUB, LINED, MAKER, HINBAN,
        ' TOTAL and DATA01 onward.
        gdtbKOSU = gdtbARARI.Clone
        gdtbURKEI = gdtbARARI.Clone
        gdtbCSV = gdtbARARI.Clone


        ' フォームを再表示する
        Me.Refresh()

        ' If loading fails the screen closes; an empty result is closed inside FncData_Get_Main.
        If FncData_Get_Main() = False Then                 '---> 96/05/09 Change Start
            MsgBox("データー取得に失敗しました。")
            Me.Close()
        End If

    End Sub


    Private Sub subCommand_処理()  '--- 14/05/15 追加
    End Sub


    ''' <summary>
    ''' Keys.F1 is 112, so subtracting 111 gives 1 for F1 and 12 for F12. F13 to F24 map to 13 to
    ''' 24.
    ''' </summary>
    Private Sub mFrmH8412MT_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode >= System.Windows.Forms.Keys.F1 And e.KeyCode <= System.Windows.Forms.Keys.F24 Then

            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Also called directly by FncData_Get_Main with 4, 5 or 6 to rebind the grid after a reload.
    ''' Key numbers not listed here do nothing.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        ' ＣＮＴＦことん プレビュー
        Select Case e
            Case 1
                Me.Close()

            Case 4
                CntHP.mcntHP_NAME(0) = gHeaderTitle + " 粗利(千)"
                CntHP.mcntHP_Disp()
                ' PP is the grid column whose header names the measure on screen. Only its header
                ' text changes between views.
                dgvDisp.Columns("PP").HeaderText = "粗利"
                ' The grid is hidden while DataSource changes. Rebinding recreates the rows, so
                ' subdgvDisp_Syori must reapply the subtotal alignment every time.
                dgvDisp.Visible = False
                dgvDisp.DataSource = gdtbARARI
                Call subdgvDisp_Syori()
                dgvDisp.Visible = True
                ' gintDispType records the bound table (1 gross profit, 2 quantity, 3 sales). The
                ' CSV export and FncData_Get_Main read it.
                gintDispType = 1
            Case 5
                CntHP.mcntHP_NAME(0) = gHeaderTitle + " 数量"
                CntHP.mcntHP_Disp()
                dgvDisp.Columns("PP").HeaderText = "数量"
                dgvDisp.Visible = False
                dgvDisp.DataSource = gdtbKOSU
                Call subdgvDisp_Syori()
                dgvDisp.Visible = True
                gintDispType = 2
            Case 6
                CntHP.mcntHP_NAME(0) = gHeaderTitle + " 売上(千)"
                CntHP.mcntHP_Disp()
                dgvDisp.Columns("PP").HeaderText = "売上"
                dgvDisp.Visible = False
                dgvDisp.DataSource = gdtbURKEI
                Call subdgvDisp_Syori()
                dgvDisp.Visible = True
                gintDispType = 3
            Case 8
                ' Exports whichever of the three tables the last F4, F5 or F6 bound.
                Call subＣＳＶ書出処理()
            Case 9
                Call BaikaStart()

        End Select

    End Sub

    ''' <summary>
    ''' Starts H8221MT.exe for the product on the current row, passing its maker and item number.
    ''' The form is disabled until that program exits.
    ''' </summary>
    Private Sub BaikaStart()
        Dim intSUB As Integer
        Dim dgvRow = dgvDisp.CurrentRow
        If dgvRow Is Nothing Then
            Return
        End If

        ' A nonzero SUBL marks a subtotal, total or percentage row, which has no product, so
        ' nothing is started.
        intSUB = dgvRow.Cells("SUBL").Value

        If intSUB <> 0 Then
            Return
        End If

        ' If the program is not in the startup folder, the method returns without a message.
        Dim filepath = Application.StartupPath & "\H8221MT.exe"
        If My.Computer.FileSystem.FileExists(filepath) = False Then
            Return
        End If

        Dim Maker As Integer
        Dim HINBAN As String
        Dim args As String
        Dim ret As Boolean

        ' Enabling also activates the form, so focus comes back here after the external program
        ' exits.
        Dim setEnabled As Action(Of Boolean) =
            Sub(flg As Boolean)
                Me.Enabled = flg
                If flg Then
                    Me.Activate()
                End If
        End Sub

        Dim prc As Process
        Maker = dgvRow.Cells("MAKER").Value
        HINBAN = dgvRow.Cells("HINBAN").Value

        args = String.Empty

        ' For maker 123 and item " AB-1 ", the arguments are -maker 123 -hinban "AB-1". A blank or
        ' empty item number leaves only the -maker part.
        args = args & String.Format("-maker {0} ", Maker)
        If Not String.IsNullOrWhiteSpace(HINBAN) Then
            args = args & String.Format("-hinban ""{0}"" ", HINBAN.Trim())
        End If


        prc = New Process()
        prc.StartInfo.FileName = filepath
        prc.StartInfo.Arguments = args
        ' Without EnableRaisingEvents, the Exited event would never be raised.
        prc.EnableRaisingEvents = True    ' プロセスの終了を検知する

        '終了時
        Dim exited = Sub(senderB As Object, eB As EventArgs)
                         Me.Invoke(Sub() setEnabled(True))
                     End Sub

        Try

            ' Start failures are caught and shown. ret then stays False, so the form is not
            ' disabled.
            ret = prc.Start()
        Catch ex As Exception
            MessageBox.Show("売価変更が実行できません。実行をキャンセルします。", "確認")
        End Try

        If ret Then
            ' The form is disabled only after a successful start, and the Exited handler
            ' re-enables it.
            setEnabled.Invoke(False)
            AddHandler prc.Exited, exited
        End If

    End Sub

    ''' <summary>
    ''' Right-aligns the HINBAN cell on each subtotal, total and percentage row, so their 小計/合計
    ''' labels stand apart from item numbers.
    ''' </summary>
    Private Sub subdgvDisp_Syori()

        Dim indRowM As Integer
        For indRowM = 0 To dgvDisp.RowCount - 1
            If CInt(dgvDisp.Rows(indRowM).Cells("SUBL").Value) <> 0 Then
                dgvDisp.Rows(indRowM).Cells("HINBAN").Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
            End If
        Next

    End Sub


    ''' <summary>
    ''' Reloads all three tables. Unlike Shown, a failed load only shows a message and keeps the
    ''' form open, but an empty result still closes it inside FncData_Get_Main.
    ''' </summary>
    Private Sub txtDateE_Validated(ByVal sender As Object, ByVal e As System.EventArgs)


        If FncData_Get_Main() = False Then                 '---> 96/05/09 Change Start
            MsgBox("データー取得に失敗しました。")

        End If

    End Sub

    Private Sub dgvdisp_CellMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvDisp.CellMouseDoubleClick
        ' RowIndex is -1 for the column header, which is ignored.
        If e.RowIndex >= 0 Then

            Dim intSUB As Integer = dgvDisp.Rows(e.RowIndex).Cells("SUBL").Value

            ' Only product rows (SUBL 0) open the detail form, which receives their maker and item
            ' number.
            If intSUB = 0 Then
                Dim intMAKER As Integer
                Dim strHINBAN As String
                intMAKER = dgvDisp.Rows(e.RowIndex).Cells("MAKER").Value
                strHINBAN = dgvDisp.Rows(e.RowIndex).Cells("HINBAN").Value

                ' ShowDialog blocks here until gFrmH8410MT closes.
                With gFrmH8410MT
                    .mintMAKER = intMAKER
                    .mstrHINBAN = strHINBAN
                    .ShowDialog()
                End With
            End If
        End If

    End Sub

    '*******************************************************************************
    '*  処理概要   : SQL読込実行処理                                               *
    '*  引          数 : なし  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*　　　　　:         mdrdMate Close
    '*　　　　　:         mdrdMate = mcmdMate.ExecuteReader
    '　　　　　　　　　　　　　　strSQL = "略語検索"
    '*******************************************************************************

    Private Sub dgvDisp_SelectionChanged(sender As Object, e As EventArgs) Handles dgvDisp.SelectionChanged
        'イメージ表示
        If dgvDisp.CurrentRow Is Nothing Then
            ' With no current row, for example while the grid is being rebound, the picture is
            ' cleared.
            PictureBox1.Image = Nothing
        Else
            If CInt(dgvDisp.CurrentRow.Cells("SUBL").Value) = 0 Then
                ' Builds the image path as image base, maker, backslash, item number, ".jpg". Base
                ' "C:\img\", maker 123 and item A1 give C:\img\123\A1.jpg.
                Dim strUrl As String = String.Format("{0}{1}\{2}.jpg", gstrImageUrl,
                                                     dgvDisp.CurrentRow.Cells("MAKER").Value,
                                                     dgvDisp.CurrentRow.Cells("HINBAN").Value)
                ' Mono's grid raises this event twice for one selection, and its PictureBox cancels
                ' a running load and throws when another starts: a load under way is left alone.
                If PictureBox1.ImageLocation <> strUrl OrElse PictureBox1.Image Is Nothing Then
                    ' A NotSupportedException from setting ImageLocation is swallowed, so a failed
                    ' load never interrupts moving through the grid.
                    Try
                        PictureBox1.ImageLocation = strUrl
                    Catch ex As NotSupportedException
                    End Try
                End If
            Else
                ' Rows without a product show no picture.
                PictureBox1.Image = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the query returns rows, and leaves the reader open in mdrdMate for
    ''' the caller to read and close. On any exception, the SQL text is logged through psbログ出力ERR
    ''' and the result is False.
    ''' </summary>
    Private Function fncSQL_Read_EXEC(ByVal strSQL As String) As Boolean
        Try
            With mcmdMate
                .CommandText = strSQL           ' ＳＱＬ文セット
                .Connection = mcnnMate              '
            End With
            ' ＳＱＬ文実行
            mdrdMate = mcmdMate.ExecuteReader

            If mdrdMate.HasRows() = True Then   ' データ有り ?
                Return True                     ' データ有り
            Else
                Return False                    ' データ無し
            End If

        Catch excpt As Exception
            Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)    ' ログエラー出力
            Return False
        End Try

    End Function

    '*******************************************************************************
    '*  処理概要   : SQL読込実行処理                                               *
    '*  引          数 : なし  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*　　　　　:         mdrdMate Close
    '*　　　　　:         mdrdMate = mcmdMate.ExecuteReader
    '　　　　　　　　　　　　　　strSQL = "略語検索"
    '*******************************************************************************

    Private Function FncSQL_Read_Exec_Table(ByVal strSQL As String, ByRef dtbTable As DataTable) As Boolean
        ' This returns False only when the query throws. An empty result still returns True with
        ' an empty table, and FncData_Get_Main then treats it as no data.
        FncSQL_Read_Exec_Table = True

        ' Runs strSQL on the form's connection and loads the whole result into dtbTable. The
        ' table's columns come from the query's column names.
        Try
            With mcmdMate
                .CommandText = strSQL           ' ＳＱＬ文セット
                .Connection = mcnnMate              '
            End With
            ' ＳＱＬ文実行
            mdrdMate = mcmdMate.ExecuteReader

            ' The caller's table is emptied first, so rows from an earlier call never mix with
            ' this result.
            dtbTable.Clear()                                                 '---> 96/05/09
            dtbTable.Load(mdrdMate, LoadOption.OverwriteChanges)             '---> 96/05/09

            FncSQL_Read_Exec_Table = True

        Catch excpt As Exception
            Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)    ' ログエラー出力
            FncSQL_Read_Exec_Table = False
        End Try

        ' Runs after both success and failure, so the reader is closed before the next command
        ' uses the connection.
        If mdrdMate IsNot Nothing Then mdrdMate.Close()                      '---> 96/05/09

    End Function

    '*******************************************************************************
    '*  処理概要   : SQL書込実行処理                                               *
    '*  引          数 :   なし
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 1.排他制御（ロック、レコード名）
    '*             : 処理＝mcmdMate.CommandText Set 
    '*             :  Set mcmdMate.Transaction = mtrnOracle   (個別) 
    '*******************************************************************************
    Private Function FncSQL_write_Exec(ByVal strSQL As String) As Integer

        ' Returns the row count from ExecuteNonQuery, or -1 after logging the SQL when the command
        ' throws.
        FncSQL_write_Exec = 0

        Try
            With mcmdMate
                ' CommandType is reset to Text each time because mcmdMate is shared by all
                ' helpers.
                .CommandType = CommandType.Text
                .CommandText = strSQL           ' ＳＱＬ文セット
                .Connection = mcnnMate              '
            End With
            ' ＳＱＬ文実行
            mcmdMate.Transaction = mtrnOracle
            FncSQL_write_Exec = mcmdMate.ExecuteNonQuery
        Catch excpt As Exception
            Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)    ' ログエラー出力
            FncSQL_write_Exec = -1
        End Try

    End Function
    '*******************************************************************************
    '*  処理概要   : 粗利取得①
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*******************************************************************************
    Private Sub SubgdtbARARI_Syori()
        ' Turns the gross-profit rows into display order. It ranks by TOTAL descending, keeps the
        ' top 150 and inserts subtotal/percentage pairs after each tenth rank. It then appends the
        ' 888 and 999 pairs, re-sorts by LINE then SUB and fills the percentages. The order
        ' matters: the cut numbers ranks, the subtotal step fills the shared gintSKosu/gintTKosu
        ' arrays that the LAST step reads, and percentages need the final order.
        Dim dtbW1 As DataTable
        Dim dtbW2 As DataTable

        ' データーテーブルを取得数量の降順へソートする。
        Dim dviW1 As DataView = gdtbARARI.DefaultView
        ' Clone copies only columns and constraints. ImportRow then copies each row in the view's
        ' sorted order, so dtbW1 holds the rows physically ordered by TOTAL.
        dtbW1 = gdtbARARI.Clone

        ' Totals 50, 80 and 20 come out as 80, 50, 20, and the line-cut step then numbers them 1,
        ' 2 and 3.
        dviW1.Sort = " TOTAL DESC "
        For Each drvW1 As DataRowView In dviW1
            dtbW1.ImportRow(drvW1.Row)
        Next

        ' SORT終了時
        gdtbARARI.Clear()
        ' gdtbARARI now refers to a new table, so anything bound to the old one must be rebound.
        ' FncData_Get_Main does this through CntFP_cntFkey_Down.
        gdtbARARI = dtbW1

        ' X00〜X150までに絞る
        Call subgdtbARARI_LineCut_Syori()
        ' 小計を作成する手順
        Call subgdtbARARI_ITEM_Syori()
        ' LAST行を作成する。
        Call subgdtbARARI_LAST_Syori()

        ' データーテーブルをLine順へSortする
        Dim dviW2 As DataView = gdtbARARI.DefaultView
        dtbW2 = gdtbARARI.Clone
        dviW2.Sort = " LINE , SUB "
        For Each drvW2 As DataRowView In dviW2
            dtbW2.ImportRow(drvW2.Row)
        Next
        ' SORT終了
        gdtbARARI.Clear()
        ' After this swap the percentage step works on rows in final display order.
        gdtbARARI = dtbW2

        ' 構成％を作成する
        Call subgdtbARARI_Kousei_Syori()

    End Sub


    '*******************************************************************************
    '*  処理概要   : 粗利取得②（LINE１切）
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbARARI_LineCut_Syori()

        ' Gives each row its rank: LINE is its 1-based position in the TOTAL order, LINED the same
        ' number as text for the 順位 column, and SUB 0 marks a product row.
        Dim indRow As Integer
        Dim rowM As DataRow

        For indRow = 0 To gdtbARARI.Rows.Count - 1
            rowM = gdtbARARI.Rows(indRow)
            rowM.Item("LINE") = indRow + 1
            rowM.Item("SUB") = 0
            rowM.Item("LINED") = Format(indRow + 1, "0")
        Next

        ' X00行目以降を切る
        For indRow = gdtbARARI.Rows.Count - 1 To 0 Step -1
            rowM = gdtbARARI.Rows(indRow)
            If CInt(rowM.Item("LINE")) > 150 Then
                gdtbARARI.Rows.Remove(rowM)
            End If
        Next

    End Sub


    '*******************************************************************************
    '*  処理概要   : 粗利取得③
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbARARI_ITEM_Syori()

        ' Inserts a subtotal row (SUB 1) and an empty percentage row (SUB 2) after each tenth
        ' rank. gintSKosu holds the running block sum and gintTKosu the running grand sum. Index 0
        ' of both arrays holds TOTAL, and index n holds store column DATAnn.
        Dim indRow As Integer
        Dim indTen As Integer
        Dim intRowCount As Integer = gdtbARARI.Rows.Count
        Dim rowM As DataRow
        Dim rowNEW As DataRow
        Dim strARARI As String

        ' ReDim creates zeroed arrays of gintTenpo_Max + 1 elements, so leftovers from another
        ' table never carry over.
        ReDim gintSKosu(gintTenpo_Max)
        ReDim gintTKosu(gintTenpo_Max)

        ' The loop limit is evaluated once, so the rows added inside the loop are not visited and
        ' do not add to the sums.
        For indRow = 0 To gdtbARARI.Rows.Count - 1
            rowM = gdtbARARI.Rows(indRow)
            gintSKosu(0) += CInt(rowM.Item("TOTAL"))
            gintTKosu(0) += CInt(rowM.Item("TOTAL"))
            For indTen = 1 To gintTenpo_Max
                strARARI = "DATA" & Format(indTen, "00")
                gintSKosu(indTen) += CInt(rowM.Item(strARARI))
                gintTKosu(indTen) += CInt(rowM.Item(strARARI))
            Next


            ' With N rows, the subtotal at rank 10k is made only when its index 10k-1 is below
            ' N-2. For N = 12, rank 10 gets one and ranks 11 and 12 go to the 888 row. For N = 11
            ' there is no block subtotal and all 11 ranks fall to 888. For N = 150, rank 150 is
            ' skipped, so ranks 141 to 150 form the 888 block.
            If indRow > 0 And indRow < intRowCount - 2 Then

                If (CInt(rowM.Item("LINE")) Mod 10) = 0 Then
                    '当データ行を取得する。　小計
                    rowNEW = gdtbARARI.NewRow
                    rowNEW("LINE") = CInt(rowM.Item("LINE"))
                    rowNEW("SUB") = 1
                    rowNEW("LINED") = ""
                    rowNEW("HINBAN") = "小計"
                    rowNEW("TOTAL") = gintSKosu(0)
                    For indTen = 1 To gintTenpo_Max
                        strARARI = "DATA" & Format(indTen, "00")
                        rowNEW.Item(strARARI) = gintSKosu(indTen)
                    Next
                    gdtbARARI.Rows.Add(rowNEW)

                    '当データ行を取得する。構成％
                    rowNEW = gdtbARARI.NewRow
                    rowNEW("LINE") = CInt(rowM.Item("LINE"))
                    rowNEW("SUB") = 2
                    rowNEW("LINED") = ""
                    rowNEW("HINBAN") = "小計構成%"
                    gdtbARARI.Rows.Add(rowNEW)

                    ' Restarts the block sums. gintTKosu keeps counting for the grand total.
                    ReDim gintSKosu(gintTenpo_Max)

                End If

            End If
        Next
    End Sub


    '*******************************************************************************
    '*  処理概要   :  粗利取得④
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbARARI_LAST_Syori()

        Dim indTen As Integer
        Dim rowNEW As DataRow
        Dim strARARI As String

        rowNEW = gdtbARARI.NewRow
        rowNEW("LINE") = 888
        rowNEW("SUB") = 1
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "小計"
        ' For 35 products, the block subtotals fall after ranks 10, 20 and 30, and this row sums
        ' ranks 31 to 35.
        rowNEW("TOTAL") = gintSKosu(0)
        For indTen = 1 To gintTenpo_Max
            strARARI = "DATA" & Format(indTen, "00")
            rowNEW.Item(strARARI) = gintSKosu(indTen)
        Next
        gdtbARARI.Rows.Add(rowNEW)

        '当データ行を取得する。構成％
        rowNEW = gdtbARARI.NewRow
        rowNEW("LINE") = 888
        rowNEW("SUB") = 2
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "小計構成%"
        gdtbARARI.Rows.Add(rowNEW)


        '当データ行を取得する。　合計
        rowNEW = gdtbARARI.NewRow
        ' The grand total covers all kept ranks, at most 150, not the products cut off in the
        ' line-cut step.
        rowNEW("LINE") = 999
        rowNEW("SUB") = 1
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "合計"
        rowNEW("TOTAL") = gintTKosu(0)
        For indTen = 1 To gintTenpo_Max
            strARARI = "DATA" & Format(indTen, "00")
            rowNEW.Item(strARARI) = gintTKosu(indTen)
        Next
        gdtbARARI.Rows.Add(rowNEW)

        '当データ行を取得する。構成％
        rowNEW = gdtbARARI.NewRow
        rowNEW("LINE") = 999
        rowNEW("SUB") = 2
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "合計構成%"
        gdtbARARI.Rows.Add(rowNEW)

    End Sub

    '*******************************************************************************
    '*  処理概要   :  粗利取得⑤
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbARARI_Kousei_Syori()

        ' Fills each SUB 2 row from the row directly above it, which after the LINE/SUB sort is
        ' always its SUB 1 subtotal or total row.
        Dim indRow As Integer
        Dim indTen As Integer
        Dim rowM As DataRow
        Dim rowM1 As DataRow
        Dim strARARI As String

        '%を再計算する
        For indRow = 0 To gdtbARARI.Rows.Count - 1
            rowM = gdtbARARI.Rows(indRow)
            If CInt(rowM.Item("SUB")) = 2 Then
                ' Product rows are skipped, and only percentage rows are written.
                rowM1 = gdtbARARI.Rows(indRow - 1)
                For indTen = 1 To gintTenpo_Max
                    strARARI = "DATA" & Format(indTen, "00")
                    ' Each store value is divided by that row's own TOTAL and truncated by Int.
                    ' Store 130 of a total of 500 gives 26. A zero or negative value or total
                    ' gives 0, which covers negative gross profit.
                    If CDec(rowM1.Item(strARARI)) <= 0 Or CDec(rowM1.Item("TOTAL")) <= 0 Then
                        rowM.Item(strARARI) = 0
                    Else
                        rowM.Item(strARARI) = Int(CDec(rowM1.Item(strARARI)) / CDec(rowM1.Item("TOTAL")) * 100)
                    End If
                Next
            End If
        Next

    End Sub
    '*******************************************************************************
    '*  処理概要   : 数量取得①
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*******************************************************************************
    Private Sub SubgdtbKOSU_Syori()
        ' Same pipeline as the gross-profit table, applied to quantities: rank by TOTAL, cut at
        ' 150, add subtotals and totals, re-sort and fill percentages.
        Dim dtbW1 As DataTable
        Dim dtbW2 As DataTable

        ' データーテーブルを取得数量の降順へソートする。
        Dim dviW1 As DataView = gdtbKOSU.DefaultView
        dtbW1 = gdtbKOSU.Clone

        dviW1.Sort = " TOTAL DESC "
        For Each drvW1 As DataRowView In dviW1
            dtbW1.ImportRow(drvW1.Row)
        Next

        ' SORT終了時
        gdtbKOSU.Clear()
        ' gdtbKOSU now refers to the sorted copy. A grid still bound to the old table shows it
        ' empty until the F5 rebind.
        gdtbKOSU = dtbW1

        ' X00〜X150までに絞る
        Call subgdtbKosu_LineCut_Syori()
        ' 小計を作成する手順
        Call subgdtbKosu_ITEM_Syori()
        ' LAST行を作成する。
        Call subgdtbKosu_LAST_Syori()

        ' データーテーブルをLine順へSortする
        Dim dviW2 As DataView = gdtbKOSU.DefaultView
        dtbW2 = gdtbKOSU.Clone
        ' Puts each subtotal pair right after its tenth-rank product and the 888/999 pairs at the
        ' end.
        dviW2.Sort = " LINE , SUB "
        For Each drvW2 As DataRowView In dviW2
            dtbW2.ImportRow(drvW2.Row)
        Next
        ' SORT終了
        gdtbKOSU.Clear()
        gdtbKOSU = dtbW2

        ' 構成％を作成する
        Call subgdtbKosu_Kousei_Syori()

    End Sub

    '*******************************************************************************
    '*  処理概要   : 数量取得②（LINE１切）
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbKosu_LineCut_Syori()

        ' Ranks by the quantity order just built. Ties keep whatever order the view produced.
        Dim indRow As Integer
        Dim rowM As DataRow

        For indRow = 0 To gdtbKOSU.Rows.Count - 1
            rowM = gdtbKOSU.Rows(indRow)
            rowM.Item("LINE") = indRow + 1
            rowM.Item("SUB") = 0
            rowM.Item("LINED") = Format(indRow + 1, "0")
        Next

        ' X00行目以降を切る
        For indRow = gdtbKOSU.Rows.Count - 1 To 0 Step -1
            ' Backward removal keeps indices stable while ranks above 150 are dropped.
            rowM = gdtbKOSU.Rows(indRow)
            If CInt(rowM.Item("LINE")) > 150 Then
                gdtbKOSU.Rows.Remove(rowM)
            End If
        Next

    End Sub


    '*******************************************************************************
    '*  処理概要   : 数量取得③
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbKosu_ITEM_Syori()

        ' Same subtotal rule as the gross-profit table. It rewrites the shared gintSKosu/gintTKosu
        ' arrays, so any earlier gross-profit sums are lost here.
        Dim indRow As Integer
        Dim indTen As Integer

        Dim intRowCount As Integer = gdtbKOSU.Rows.Count
        Dim rowM As DataRow
        Dim rowNEW As DataRow
        Dim strKOSU As String

        ReDim gintSKosu(gintTenpo_Max)
        ReDim gintTKosu(gintTenpo_Max)

        ' Rows added inside the loop are never reached, because the loop limit was fixed when the
        ' loop started.
        For indRow = 0 To gdtbKOSU.Rows.Count - 1

            rowM = gdtbKOSU.Rows(indRow)
            gintSKosu(0) += CInt(rowM.Item("TOTAL"))
            gintTKosu(0) += CInt(rowM.Item("TOTAL"))
            For indTen = 1 To gintTenpo_Max
                strKOSU = "DATA" & Format(indTen, "00")
                gintSKosu(indTen) += CInt(rowM.Item(strKOSU))
                gintTKosu(indTen) += CInt(rowM.Item(strKOSU))
            Next


            ' Skips the last block subtotal when fewer than three ranks would follow it. Those
            ' ranks are folded into the 888 row instead.
            If indRow > 0 And indRow < intRowCount - 2 Then

                If (CInt(rowM.Item("LINE")) Mod 10) = 0 Then
                    '当データ行を取得する。　小計
                    rowNEW = gdtbKOSU.NewRow
                    rowNEW("LINE") = CInt(rowM.Item("LINE"))
                    rowNEW("SUB") = 1
                    rowNEW("LINED") = ""
                    rowNEW("HINBAN") = "小計"
                    rowNEW("TOTAL") = gintSKosu(0)
                    For indTen = 1 To gintTenpo_Max
                        strKOSU = "DATA" & Format(indTen, "00")
                        rowNEW.Item(strKOSU) = gintSKosu(indTen)
                    Next
                    gdtbKOSU.Rows.Add(rowNEW)

                    '当データ行を取得する。構成％
                    rowNEW = gdtbKOSU.NewRow
                    rowNEW("LINE") = CInt(rowM.Item("LINE"))
                    rowNEW("SUB") = 2
                    rowNEW("LINED") = ""
                    rowNEW("HINBAN") = "小計構成%"
                    gdtbKOSU.Rows.Add(rowNEW)

                    ' Starts a fresh block after each inserted subtotal.
                    ReDim gintSKosu(gintTenpo_Max)

                End If

            End If

        Next

    End Sub


    '*******************************************************************************
    '*  処理概要   : 数量取得④
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbKosu_LAST_Syori()

        Dim indTen As Integer
        Dim rowNEW As DataRow
        Dim strKOSU As String

        rowNEW = gdtbKOSU.NewRow
        rowNEW("LINE") = 888
        rowNEW("SUB") = 1
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "小計"
        ' Holds the quantities since the last block subtotal, or every rank when no block subtotal
        ' was made.
        rowNEW("TOTAL") = gintSKosu(0)
        For indTen = 1 To gintTenpo_Max
            strKOSU = "DATA" & Format(indTen, "00")
            rowNEW.Item(strKOSU) = gintSKosu(indTen)
        Next
        gdtbKOSU.Rows.Add(rowNEW)

        '当データ行を取得する。構成％
        rowNEW = gdtbKOSU.NewRow
        rowNEW("LINE") = 888
        rowNEW("SUB") = 2
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "小計構成%"
        gdtbKOSU.Rows.Add(rowNEW)


        '当データ行を取得する。　合計
        rowNEW = gdtbKOSU.NewRow
        ' The grand quantity total over all kept ranks.
        rowNEW("LINE") = 999
        rowNEW("SUB") = 1
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "合計"
        rowNEW("TOTAL") = gintTKosu(0)
        For indTen = 1 To gintTenpo_Max
            strKOSU = "DATA" & Format(indTen, "00")
            rowNEW.Item(strKOSU) = gintTKosu(indTen)
        Next
        gdtbKOSU.Rows.Add(rowNEW)

        '当データ行を取得する。構成％
        rowNEW = gdtbKOSU.NewRow
        rowNEW("LINE") = 999
        rowNEW("SUB") = 2
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "合計構成%"
        gdtbKOSU.Rows.Add(rowNEW)

    End Sub

    '*******************************************************************************
    '*  処理概要   :  数量取得⑤
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbKosu_Kousei_Syori()

        ' Percent per store of each subtotal or total row's TOTAL, truncated. For example, 7 of 40
        ' gives 17.
        Dim indRow As Integer
        Dim indTen As Integer
        Dim rowM As DataRow
        Dim rowM1 As DataRow
        Dim strKOSU As String

        '%を再計算する
        For indRow = 0 To gdtbKOSU.Rows.Count - 1
            rowM = gdtbKOSU.Rows(indRow)
            If CInt(rowM.Item("SUB")) = 2 Then
                rowM1 = gdtbKOSU.Rows(indRow - 1)
                For indTen = 1 To gintTenpo_Max
                    strKOSU = "DATA" & Format(indTen, "00")
                    ' Guards against division by zero and against negative quantities; both give
                    ' 0.
                    If CDec(rowM1.Item(strKOSU)) <= 0 Or CDec(rowM1.Item("TOTAL")) <= 0 Then
                        rowM.Item(strKOSU) = 0
                    Else
                        rowM.Item(strKOSU) = Int(CDec(rowM1.Item(strKOSU)) / CDec(rowM1.Item("TOTAL")) * 100)
                    End If
                Next
            End If
        Next

    End Sub

    '*******************************************************************************
    '*  処理概要   : 売上取得①
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*******************************************************************************
    Private Sub SubgdtbURKEI_Syori()
        ' Same pipeline for sales in thousands: rank, cut at 150, subtotals and totals, re-sort
        ' and percentages.
        Dim dtbW1 As DataTable
        Dim dtbW2 As DataTable

        ' データーテーブルを取得数量の降順へソートする。
        Dim dviW1 As DataView = gdtbURKEI.DefaultView
        dtbW1 = gdtbURKEI.Clone

        dviW1.Sort = " TOTAL DESC "
        For Each drvW1 As DataRowView In dviW1
            dtbW1.ImportRow(drvW1.Row)
        Next

        ' SORT終了時
        gdtbURKEI.Clear()
        ' From here gdtbURKEI is the sorted copy, which F6 binds to the grid.
        gdtbURKEI = dtbW1

        ' X00〜X150までに絞る
        Call subgdtbURKEI_LineCut_Syori()
        ' 小計を作成する手順
        Call subgdtbURKEI_ITEM_Syori()
        ' LAST行を作成する。
        Call subgdtbURKEI_LAST_Syori()

        ' データーテーブルをLine順へSortする
        Dim dviW2 As DataView = gdtbURKEI.DefaultView
        dtbW2 = gdtbURKEI.Clone
        ' The subtotal rows inserted after rank 10k share its LINE and sort after it by SUB.
        dviW2.Sort = " LINE , SUB "
        For Each drvW2 As DataRowView In dviW2
            dtbW2.ImportRow(drvW2.Row)
        Next
        ' SORT終了
        gdtbURKEI.Clear()
        gdtbURKEI = dtbW2

        ' 構成％を作成する
        Call subgdtbURKEI_Kousei_Syori()

    End Sub


    '*******************************************************************************
    '*  処理概要   : 売上取得②（LINE１切）
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbURKEI_LineCut_Syori()

        ' LINE and LINED become the sales rank, so the rank shown in each view comes from that
        ' view's own table.
        Dim indRow As Integer
        Dim rowM As DataRow

        For indRow = 0 To gdtbURKEI.Rows.Count - 1
            rowM = gdtbURKEI.Rows(indRow)
            rowM.Item("LINE") = indRow + 1
            rowM.Item("SUB") = 0
            rowM.Item("LINED") = Format(indRow + 1, "0")
        Next

        ' X00行目以降を切る
        For indRow = gdtbURKEI.Rows.Count - 1 To 0 Step -1
            rowM = gdtbURKEI.Rows(indRow)
            ' Only ranks 1 to 150 are kept.
            If CInt(rowM.Item("LINE")) > 150 Then
                gdtbURKEI.Rows.Remove(rowM)
            End If
        Next

    End Sub

    '*******************************************************************************
    '*  処理概要   : 売上取得③
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbURKEI_ITEM_Syori()

        ' Same subtotal logic as the other two tables. It again resets the shared arrays that
        ' subgdtbURKEI_LAST_Syori reads next.
        Dim indRow As Integer
        Dim indTen As Integer
        Dim intRowCount As Integer = gdtbURKEI.Rows.Count
        Dim rowM As DataRow
        Dim rowNEW As DataRow
        Dim strURKEI As String

        ' Fresh zeroed sums for the sales table.
        ReDim gintSKosu(gintTenpo_Max)
        ReDim gintTKosu(gintTenpo_Max)

        For indRow = 0 To gdtbURKEI.Rows.Count - 1

            rowM = gdtbURKEI.Rows(indRow)
            gintSKosu(0) += CInt(rowM.Item("TOTAL"))
            gintTKosu(0) += CInt(rowM.Item("TOTAL"))
            For indTen = 1 To gintTenpo_Max
                strURKEI = "DATA" & Format(indTen, "00")
                gintSKosu(indTen) += CInt(rowM.Item(strURKEI))
                gintTKosu(indTen) += CInt(rowM.Item(strURKEI))
            Next


            ' Rank 10k gets a subtotal only while at least three ranks follow it. Otherwise the
            ' remaining ranks go to the 888 row.
            If indRow > 0 And indRow < intRowCount - 2 Then

                If (CInt(rowM.Item("LINE")) Mod 10) = 0 Then
                    '当データ行を取得する。　小計
                    rowNEW = gdtbURKEI.NewRow
                    rowNEW("LINE") = CInt(rowM.Item("LINE"))
                    rowNEW("SUB") = 1
                    rowNEW("LINED") = ""
                    rowNEW("HINBAN") = "小計"
                    rowNEW("TOTAL") = gintSKosu(0)
                    For indTen = 1 To gintTenpo_Max
                        strURKEI = "DATA" & Format(indTen, "00")
                        rowNEW.Item(strURKEI) = gintSKosu(indTen)
                    Next
                    gdtbURKEI.Rows.Add(rowNEW)

                    '当データ行を取得する。構成％
                    rowNEW = gdtbURKEI.NewRow
                    rowNEW("LINE") = CInt(rowM.Item("LINE"))
                    rowNEW("SUB") = 2
                    rowNEW("LINED") = ""
                    rowNEW("HINBAN") = "小計構成%"
                    gdtbURKEI.Rows.Add(rowNEW)

                    ' Block sums start again after the subtotal just written.
                    ReDim gintSKosu(gintTenpo_Max)

                End If

            End If

        Next

    End Sub


    '*******************************************************************************
    '*  処理概要   : 売上取得④
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbURKEI_LAST_Syori()

        ' Appends the 888 tail subtotal pair and the 999 grand-total pair for sales.
        Dim indTen As Integer
        Dim rowNEW As DataRow
        Dim strURKEI As String

        rowNEW = gdtbURKEI.NewRow
        rowNEW("LINE") = 888
        rowNEW("SUB") = 1
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "小計"
        ' Leftover block sums since the last block subtotal.
        rowNEW("TOTAL") = gintSKosu(0)
        For indTen = 1 To gintTenpo_Max
            strURKEI = "DATA" & Format(indTen, "00")
            rowNEW.Item(strURKEI) = gintSKosu(indTen)
        Next
        gdtbURKEI.Rows.Add(rowNEW)

        '当データ行を取得する。構成％
        rowNEW = gdtbURKEI.NewRow
        rowNEW("LINE") = 888
        rowNEW("SUB") = 2
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "小計構成%"
        gdtbURKEI.Rows.Add(rowNEW)


        '当データ行を取得する。　合計
        rowNEW = gdtbURKEI.NewRow
        rowNEW("LINE") = 999
        rowNEW("SUB") = 1
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "合計"
        ' The grand sales total over all kept ranks.
        rowNEW("TOTAL") = gintTKosu(0)
        For indTen = 1 To gintTenpo_Max
            strURKEI = "DATA" & Format(indTen, "00")
            rowNEW.Item(strURKEI) = gintTKosu(indTen)
        Next
        gdtbURKEI.Rows.Add(rowNEW)

        '当データ行を取得する。構成％
        rowNEW = gdtbURKEI.NewRow
        rowNEW("LINE") = 999
        rowNEW("SUB") = 2
        rowNEW("LINED") = ""
        rowNEW("HINBAN") = "合計構成%"
        gdtbURKEI.Rows.Add(rowNEW)

    End Sub

    '*******************************************************************************
    '*  処理概要   : 売上取得⑤
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub subgdtbURKEI_Kousei_Syori()

        ' Same percentage rule: store value over the row's own TOTAL times 100, truncated.
        Dim indRow As Integer
        Dim indTen As Integer
        Dim rowM As DataRow
        Dim rowM1 As DataRow
        Dim strURKEI As String

        '%を再計算する
        For indRow = 0 To gdtbURKEI.Rows.Count - 1
            rowM = gdtbURKEI.Rows(indRow)
            If CInt(rowM.Item("SUB")) = 2 Then
                rowM1 = gdtbURKEI.Rows(indRow - 1)
                For indTen = 1 To gintTenpo_Max
                    strURKEI = "DATA" & Format(indTen, "00")
                    ' A sales total of 0 or below, or a store at 0 or below, gives 0 rather than
                    ' dividing.
                    If CDec(rowM1.Item(strURKEI)) <= 0 Or CDec(rowM1.Item("TOTAL")) <= 0 Then
                        rowM.Item(strURKEI) = 0
                    Else
                        rowM.Item(strURKEI) = Int(CDec(rowM1.Item(strURKEI)) / CDec(rowM1.Item("TOTAL")) * 100)
                    End If
                Next
            End If
        Next

    End Sub
    '*******************************************************************************
    '*  処理概要   : データー取得
    '*  引          数 ;  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : データー取得
    '*　　　　　:                       
    '*******************************************************************************
    Private Function FncData_Get_Main() As Boolean
        ' Returns False only when the query fails. An empty result shows a message, closes the
        ' form and still returns True, so callers do not show a second message.
        FncData_Get_Main = True


        'システム名セット
        CntFP.mcntFPstrMsg = "データー取得中です。"
        ' Shows the in-progress message and refreshes the bar so it paints before the query blocks
        ' the UI thread.
        CntFP.cntsubFP_Disp(5)
        Me.CntFP.Refresh()

        ' 初期化
        gdtbMain.Clear()
        ' The three display tables are emptied before their replacements are built, so a failed
        ' query leaves the grid showing no rows.
        gdtbARARI.Clear()
        gdtbKOSU.Clear()
        gdtbURKEI.Clear()
        CntHP.mcntHP_NAME(0) = gHeaderTitle & "(粗利 千)"                  '20140108 INSERT
        CntHP.mcntHP_Disp()

        ' Order of the data flow: query into gdtbMain, copy each product into the three tables,
        ' then build each table's ranked layout.
        If FncIDX005_Data_Get() = True Then
            If gdtbMain.Rows.Count > 0 Then
                Call subgdtbMain_To_gdtbARARIKOSU()
                Call SubgdtbARARI_Syori()
                Call SubgdtbKOSU_Syori()
                Call SubgdtbURKEI_Syori()
                ' Rebinds the grid to the table chosen last, because each table-building step
                ' replaced the table objects. gintDispType is 1 on the first load, so gross profit
                ' is shown first.
                Select Case gintDispType
                    Case Is = 1
                        Call CntFP_cntFkey_Down(4)
                    Case Is = 2
                        Call CntFP_cntFkey_Down(5)
                    Case Is = 3
                        Call CntFP_cntFkey_Down(6)
                End Select
                ' CSV export and price change become available only once data is present.
                CntFP.mcntFPintF_FUNC(8) = True
                CntFP.mcntFPintF_FUNC(9) = True

                CntFP.cntsubFP_Disp(1)
            Else
                MsgBox("データーはありませんでした。")
                Me.Close()
            End If
        Else
            FncData_Get_Main = False
        End If

        ' Clears the in-progress message on every path that keeps the form open.
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        Me.CntFP.Refresh()
    End Function


    '*******************************************************************************
    '*  処理概要   : IDX005ﾃﾞｰﾀ-取得
    '*  引          数 : なし         
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : なし
    '*******************************************************************************
    Private Function FncIDX005_Data_Get() As Boolean
        ' Returns False only when the query throws. Zero rows still count as success and leave
        ' gdtbMain empty.
        FncIDX005_Data_Get = True

        Dim dtbWORK As New DataTable
        Dim strSQL As String

        strSQL = ""
        strSQL = strSQL & " SELECT "
        ' NVL turns nulls into 0 or a single space, so the CInt and CStr conversions in
        ' subdtbTable_To_gdtbMain never meet DBNull.
        strSQL = strSQL & "  NVL(A.MAKER    ,0  ) AS MAKER "
        strSQL = strSQL & " ,NVL(A.HINBAN   ,' ') AS HINBAN "
        strSQL = strSQL & " ,NVL(A.TENPO    ,0  ) AS TENPO "
        strSQL = strSQL & " ,NVL(A.ARARI    ,0  ) AS ARARI "
        strSQL = strSQL & " ,NVL(A.KOSU     ,0  ) AS KOSU "
        strSQL = strSQL & " ,NVL(A.URKEI    ,0  ) AS URKEI "
        strSQL = strSQL & "  FROM IDX005_M2 A "

        ' Only the configured company's rows are read. The company number is inserted into the SQL
        ' as a number.
        strSQL = strSQL & " WHERE A.KAISYA   = " & gintIni会社

        dtbWORK.Clear()
        ' gdtbMain is filled only when the query succeeds; on failure it stays as FncData_Get_Main
        ' cleared it.
        If FncSQL_Read_Exec_Table(strSQL, dtbWORK) = True Then
            Call subdtbTable_To_gdtbMain(dtbWORK)
        Else
            FncIDX005_Data_Get = False
        End If

    End Function


    '*******************************************************************************
    '*  処理概要   : gdtbMainへデーターセット
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*******************************************************************************
    Private Sub subdtbTable_To_gdtbMain(ByVal dtbtable As DataTable)
        '                   明細データー作成
        Dim indRow2 As Integer
        ' Pivots the query rows into one gdtbMain row per maker and item number, with a
        ' gross-profit, quantity and sales column for each store.
        Dim intARARI As Integer
        Dim intKOSU As Integer
        Dim intURKEI As Integer
        Dim intTENPO As Integer
        Dim intTENPO2 As Integer
        Dim intMAKER As Integer
        Dim strARARI As String
        Dim strKOSU As String
        Dim strURKEI As String
        Dim strHINBAN As String
        Dim rowM As DataRow
        Dim rowM2 As DataRow
        Dim keys(1) As Object

        gdtbMain.Clear()

        For indRow2 = 0 To dtbtable.Rows.Count - 1
            rowM = dtbtable.Rows(indRow2)
            intMAKER = CInt(rowM.Item("MAKER"))
            strHINBAN = CStr(rowM.Item("HINBAN"))
            intTENPO = CInt(rowM.Item("TENPO"))
            ' Gross profit and sales are divided by 1000 and rounded by CInt to the nearest even
            ' at .5. 12,500 becomes 12 and 13,500 becomes 14.
            intARARI = CInt(CInt(rowM.Item("ARARI")) / 1000)
            intKOSU = CInt(rowM.Item("KOSU"))
            intURKEI = CInt(CInt(rowM.Item("URKEI")) / 1000)

            ' The result is used as the store column number. A result of 0 drops the query row
            ' entirely.
            intTENPO2 = gFncTENPO_NO_Get(intTENPO)   ' 店番取得
            If intTENPO2 <> 0 Then
                ' Store number 3 writes to ARARI03, KOSU03 and URKEI03.
                strARARI = "ARARI" & Format(intTENPO2, "00")
                strKOSU = "KOSU" & Format(intTENPO2, "00")
                strURKEI = "URKEI" & Format(intTENPO2, "00")

                keys(0) = intMAKER
                keys(1) = strHINBAN
                ' Find uses the MAKER+HINBAN primary key set in subMainDataTable_Set, so each
                ' product gets exactly one row.
                rowM2 = gdtbMain.Rows.Find(keys)
                If rowM2 Is Nothing Then
                    rowM2 = gdtbMain.NewRow
                    rowM2("MAKER") = intMAKER
                    rowM2("HINBAN") = strHINBAN
                    rowM2.Item(strARARI) = intARARI
                    rowM2.Item(strKOSU) = intKOSU
                    rowM2.Item(strURKEI) = intURKEI
                    gdtbMain.Rows.Add(rowM2)
                Else
                    ' A second query row for the same product and store overwrites that store's
                    ' values instead of adding to them.
                    rowM2.Item(strARARI) = intARARI
                    rowM2.Item(strKOSU) = intKOSU
                    rowM2.Item(strURKEI) = intURKEI
                End If
            End If

        Next
    End Sub

    '*******************************************************************************
    '*  処理概要   : gdtbMainからgdtbARARIKOSUへ転送
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*******************************************************************************
    Private Sub subgdtbMain_To_gdtbARARIKOSU()
        '   gdtbMainからgdtbARARIKOSUへ転送
        Dim indRow As Integer
        ' Every gdtbMain row becomes one row in each of the three display tables, in the same
        ' order.
        Dim rowM As DataRow

        '   粗利・数量・売上
        For indRow = 0 To gdtbMain.Rows.Count - 1
            rowM = gdtbMain.Rows(indRow)
            Call SubgdtbARARI_Insert(rowM)
            Call SubgdtbKOSU_Insert(rowM)
            Call SubgdtbURKEI_Insert(rowM)
        Next

    End Sub


    '*******************************************************************************
    '*  処理概要   : gdtbMain粗利数量売上から、gdtbARARIへ転送
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*******************************************************************************
    Private Sub SubgdtbARARI_Insert(ByVal RowM As DataRow)

        ' Copies one product's per-store gross profit into DATA01 onward of gdtbARARI and sets
        ' TOTAL to their sum.
        Dim indTen As Integer
        Dim rowARARI As DataRow
        Dim strARARI As String
        Dim strDATA As String
        ' VB resets this local to 0 on each call, so totals never carry over between products.
        Dim Total_Ararikei As Int32

        rowARARI = gdtbARARI.NewRow
        rowARARI("MAKER") = RowM("MAKER")
        rowARARI("HINBAN") = RowM("HINBAN")
        For indTen = 1 To gintTenpo_Max
            strARARI = "ARARI" & Format(indTen, "00")
            strDATA = "DATA" & Format(indTen, "00")
            rowARARI(strDATA) = RowM(strARARI)
            ' Stores with 5, 0 and 7 give a TOTAL of 12. Stores the product never appeared in hold
            ' the column default 0.
            Total_Ararikei += CInt(RowM(strARARI))
        Next
        rowARARI("TOTAL") = Total_Ararikei

        gdtbARARI.Rows.Add(rowARARI)

    End Sub


    '*******************************************************************************
    '*  処理概要   : gdtbMain粗利数量売上から、gdtbKOSUへ転送 
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub SubgdtbKOSU_Insert(ByVal RowM As DataRow)

        ' Copies one product's per-store quantities into gdtbKOSU, with TOTAL as their sum.
        Dim indTen As Integer
        Dim rowKOSU As DataRow
        Dim strKOSU As String
        Dim strDATA As String
        Dim Total_Kosu As Int32

        rowKOSU = gdtbKOSU.NewRow
        rowKOSU("MAKER") = RowM("MAKER")
        rowKOSU("HINBAN") = RowM("HINBAN")
        Total_Kosu = 0
        For indTen = 1 To gintTenpo_Max
            strKOSU = "KOSU" & Format(indTen, "00")
            strDATA = "DATA" & Format(indTen, "00")
            rowKOSU(strDATA) = RowM(strKOSU)
            ' Sums in Int32, so a total beyond Int32 raises an OverflowException.
            Total_Kosu = Total_Kosu + CInt(RowM(strKOSU))
        Next
        rowKOSU("TOTAL") = Total_Kosu

        gdtbKOSU.Rows.Add(rowKOSU)

    End Sub


    '*******************************************************************************
    '*  処理概要   : gdtbMain粗利数量売上から、gdtbURKEIへ転送
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝
    '*******************************************************************************
    Private Sub SubgdtbURKEI_Insert(ByVal RowM As DataRow)

        ' Copies one product's per-store sales, in thousands, into gdtbURKEI, with TOTAL as their
        ' sum.
        Dim indTen As Integer
        Dim rowURKEI As DataRow
        Dim strURKEI As String
        Dim strDATA As String
        Dim Total_Urkei As Int32

        rowURKEI = gdtbURKEI.NewRow
        rowURKEI("MAKER") = RowM("MAKER")
        rowURKEI("HINBAN") = RowM("HINBAN")
        Total_Urkei = 0
        For indTen = 1 To gintTenpo_Max
            strURKEI = "URKEI" & Format(indTen, "00")
            strDATA = "DATA" & Format(indTen, "00")
            rowURKEI(strDATA) = RowM(strURKEI)
            ' Sums the same rounded thousands that are shown, so TOTAL equals the sum of the
            ' visible store cells.
            Total_Urkei = Total_Urkei + CInt(RowM(strURKEI))
        Next
        rowURKEI("TOTAL") = Total_Urkei

        gdtbURKEI.Rows.Add(rowURKEI)

    End Sub

 
    '*******************************************************************************
    '*  処理概要   : 初期設定
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*******************************************************************************
    Private Sub Sub初期設定()

        ' Loads the store list, sets the store count and default view, and inserts one grid column
        ' per store plus the maker column.
        Dim indTen As Integer
        Dim Column_TENPO As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        Dim strDATA As String
        
        With gobjTenpo
            .mintKAISYA = gintIni会社
            .Fnc店舗をDataTableへ(gdtbTenpo, 0, Int32.MaxValue)
        End With


        ' The number of stores fixes how many DATA, ARARI, KOSU and URKEI columns exist for the
        ' rest of the run.
        gintTenpo_Max = gdtbTenpo.Rows.Count
        ' Gross profit is the first view, and FncData_Get_Main binds it after the first load.
        gintDispType = 1

        For indTen = 1 To gintTenpo_Max
            strDATA = "DATA" & Format(indTen, "00")

            Column_TENPO = Nothing
            Column_TENPO = New DataGridViewTextBoxColumn
            Column_TENPO.Name = strDATA
            Column_TENPO.DataPropertyName = strDATA
            Column_TENPO.SortMode = DataGridViewColumnSortMode.NotSortable
            Column_TENPO.Visible = True
            Column_TENPO.Width = 50
            ' "#,### " shows 1234 as "1,234 " and shows 0 as blank plus the trailing space.
            Column_TENPO.DefaultCellStyle.Format = "#,### "
            ' Column DATAnn takes its header from row nn-1 of gdtbTenpo, so the grid columns and
            ' the CSV title follow gdtbTenpo's row order.
            Column_TENPO.HeaderText = gdtbTenpo.Rows(indTen - 1).Item("TENPOCD")
            Column_TENPO.DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
            ' Store columns go in at grid index 6 onward, so the grid must already hold at least
            ' six columns. With 3 stores, DATA01 to DATA03 sit at 6 to 8.
            dgvDisp.Columns.Insert(indTen + 5, Column_TENPO)
        Next

        Column_TENPO = Nothing
        Column_TENPO = New DataGridViewTextBoxColumn
        Column_TENPO.Name = "MAKER"
        Column_TENPO.DataPropertyName = "MAKER"
        Column_TENPO.SortMode = DataGridViewColumnSortMode.NotSortable
        Column_TENPO.Visible = True
        Column_TENPO.Width = 80
        Column_TENPO.DefaultCellStyle.Format = "0 "
        ' Same switch read in Load, so this header and the CSV title always match.
        If gintSwitchMakerSiire = 0 Then
            Column_TENPO.HeaderText = "メーカー"
        Else
            Column_TENPO.HeaderText = "仕入先"
        End If
        Column_TENPO.DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight

        ' The maker column follows the store columns. With 3 stores it goes in at index 9.
        dgvDisp.Columns.Insert(5 + gintTenpo_Max + 1, Column_TENPO)

    End Sub
    '*******************************************************************************
    '*  処理概要   : ＣＳＶ書出処理
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 処理＝mcmdMate.CommandText Set
    '*******************************************************************************
    Private Sub subＣＳＶ書出処理()
        ' Asks gobjCommDB for a file through pfcCSV_Write_Main, then writes the header line, the
        ' title line and one line per row of the bound table. The status code picks which message
        ' the bar shows.
        Dim strFile_Name As String
        Dim intFile_Status As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                CntFP.mcntFPstrMsg = .mstrMsg_1          ' 準備中です。
            End If
        End With
        CntFP.cntsubFP_Disp(5)

        ' Full-width and half-width spaces are stripped from the title, so "商品店別ﾍﾞｽﾄ150" is used
        ' as is.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' Setting value 1 starts the dialog in the folder used last, and anything else starts it
        ' in the default write folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' The file name ends in _粗利, _数量 or _売上 to match the table on screen, giving for example
        ' 商品店別ﾍﾞｽﾄ150_<program id>_粗利.csv. Any other gintDispType leaves the previous name.
        Select Case gintDispType
            Case Is = 1
                gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & "_粗利.csv"
            Case Is = 2
                gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & "_数量.csv"
            Case Is = 3
                gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & "_売上.csv"
        End Select
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()
        strFile_Name = gobjCommDB.mstrCSV_Write_File_Name
        intFile_Status = gobjCommDB.mintCSV_Write_Status


        ' 0 means a file was chosen and writing starts. 1 means no name was entered, 2 means the
        ' file already exists, and any other value means nothing was chosen.
        Select Case intFile_Status
            Case Is = 0    ' 書き出し開始
                If fncCSV_Write_Head() = True Then
                    If FncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) Then
                                CntFP.mcntFPstrMsg = ""
                            End If
                        End With
                        CntFP.cntsubFP_Disp(5)

                        CntFP.mcntFPintPbar(0) = 0
                        CntFP.cntsubFP_Disp(6)
                        Me.CntFP.Refresh()
                        ' The folder is remembered only after a complete write, and FormClosed
                        ' stores it back into the settings.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case Is = 1    ' ファイル名が入力されなかったため、キャンセル
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1          ' ファイル名を入力してください。
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            Case Is = 2    ' 既にファイルが存在するため、キャンセル
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1          'ファイルは既に存在します。
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1          '選択されませんでした。
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

        End Select
    End Sub

    ''' <summary>
    ''' Writes the first CSV line, the title and program id such as 商品店別ﾍﾞｽﾄ150(&lt;program id&gt;),
    ''' then the column title line. It returns False as soon as either write fails.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strWork_Buff As String

        ' The buffer carries its own CRLF. This first write passes False to pfcCSV_Write_Item, and
        ' every later write passes True.
        strWork_Buff = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWork_Buff) = True Then
            If fncCSV_Write_Title() = True Then
                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the column title line: rank, maker or supplier, item number, the measure on screen,
    ''' then one "店&lt;code&gt;(&lt;name&gt;)" per store in gdtbTenpo order. Every field, the last
    ''' included, is followed by a comma.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim indTen As Int32
        Dim strWork_Buff As String

        strWork_Buff = ""
        strWork_Buff = strWork_Buff & "順位,"
        If gintSwitchMakerSiire = 0 Then
            strWork_Buff = strWork_Buff & "メーカー,"
        Else
            strWork_Buff = strWork_Buff & "仕入先,"
        End If
        strWork_Buff = strWork_Buff & "品番,"

        Select Case gintDispType
            Case Is = 1
                strWork_Buff = strWork_Buff & "粗利,"
            Case Is = 2
                strWork_Buff = strWork_Buff & "数量,"
            Case Is = 3
                strWork_Buff = strWork_Buff & "売上,"
        End Select

        For indTen = 1 To gintTenpo_Max
            strWork_Buff = strWork_Buff & "店" & CStr(gdtbTenpo.Rows(indTen - 1).Item("TENPOCD")) & "(" &
                CStr(gdtbTenpo.Rows(indTen - 1).Item("TENPONM")) & "),"
        Next

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork_Buff) = True Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False

        End If
    End Function

    ''' <summary>
    ''' Writes one CSV line per row of the bound table, including subtotal, total and percentage
    ''' rows, and updates the progress bar after each row. It stops at the first failed write and
    ''' returns False, and otherwise keeps the True set at the start.
    ''' </summary>
    Private Function FncCSV_Write_Item() As Boolean
        ' ===============================================
        ' 明細データを書き出す。
        ' ===============================================
        Dim intWork_Buff_Counter As Int32
        Dim indTen As Int32
        Dim rowM As DataRow
        Dim strWork_Buff As String
        Dim strDATA As String

        FncCSV_Write_Item = True
        intWork_Buff_Counter = 0

        ' gdtbCSV is pointed at the displayed table itself, not a copy, so the file matches the
        ' screen row for row.
        Select Case gintDispType
            Case Is = 1
                gdtbCSV = gdtbARARI
            Case Is = 2
                gdtbCSV = gdtbKOSU
            Case Is = 3
                gdtbCSV = gdtbURKEI
        End Select

        ' Slot 0 of the progress bar takes the row count and slot 1 the current row. The bar is
        ' reset to 0 after a successful export.
        CntFP.mcntFPintPbar(0) = gdtbCSV.Rows.Count
        CntFP.cntsubFP_Disp(6)
        Me.CntFP.Refresh()

        For intWork_Buff_Counter = 0 To gdtbCSV.Rows.Count - 1
            CntFP.mcntFPintPbar(1) = intWork_Buff_Counter + 1
            CntFP.cntsubFP_Disp(6)
            Me.CntFP.Refresh()

            rowM = gdtbCSV.Rows(intWork_Buff_Counter)
            strWork_Buff = ""

            strWork_Buff = strWork_Buff & CStr(rowM("LINED")) & ","
            ' Format with "#" turns 0 into an empty string, so subtotal and total rows (MAKER 0)
            ' and percentage rows (TOTAL 0) get blank fields there.
            strWork_Buff = strWork_Buff & Format(CInt(rowM("MAKER")), "#") & ","
            strWork_Buff = strWork_Buff & CStr(rowM("HINBAN")) & ","
            strWork_Buff = strWork_Buff & Format(CInt(rowM("TOTAL")), "#") & ","

            For indTen = 1 To gintTenpo_Max
                strDATA = "DATA" & Format(indTen, "00")
                ' Store values use "0", so zeros are written as 0, unlike the blank cells on
                ' screen.
                strWork_Buff = strWork_Buff & Format(CInt(rowM(strDATA)), "0") & ","
            Next

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork_Buff) = False Then
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Return False
            End If

        Next

    End Function


    '*******************************************************************************
    '*  処理概要   : Mainデーターテーブル
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 
    '*******************************************************************************
    Private Sub subMainDataTable_Set()

        ' Sets up gdtbMain with a MAKER+HINBAN primary key and three Int32 columns per store. It
        ' must run after Sub初期設定 has set gintTenpo_Max.
        Dim indTen As Integer
        Dim strDATA As String
        Dim keys(1) As DataColumn

        gdtbMain.Clear()
        keys(0) = gdtbMain.Columns.Add("MAKER", GetType(Int32))
        gdtbMain.Columns("MAKER").DefaultValue = 0
        keys(1) = gdtbMain.Columns.Add("HINBAN", GetType(String))
        gdtbMain.Columns("HINBAN").DefaultValue = ""
        ' The composite key lets subdtbTable_To_gdtbMain find an existing product row with
        ' Rows.Find.
        gdtbMain.PrimaryKey = keys

        ' Columns are named ARARI01, KOSU01, URKEI01, ARARI02 and so on. The default 0 means a
        ' store a product was never sold in reads as 0, never DBNull.
        For indTen = 1 To gintTenpo_Max
            strDATA = "ARARI" & Format(indTen, "00")
            gdtbMain.Columns.Add(strDATA, GetType(Int32))
            gdtbMain.Columns(strDATA).DefaultValue = 0
            strDATA = "KOSU" & Format(indTen, "00")
            gdtbMain.Columns.Add(strDATA, GetType(Int32))
            gdtbMain.Columns(strDATA).DefaultValue = 0
            strDATA = "URKEI" & Format(indTen, "00")
            gdtbMain.Columns.Add(strDATA, GetType(Int32))
            gdtbMain.Columns(strDATA).DefaultValue = 0

        Next
    End Sub


    '*******************************************************************************
    '*  処理概要   : 数量、売上テーブルカラム設定
    '*  引          数 :  
    '*  戻   り    : True=OK,False=NG
    '*  処理説明   : 
    '*******************************************************************************
    Private Sub subArariTable_Set()
        ' Sets up the display schema shared by all three measure tables and the CSV table through
        ' Clone. It must run after Sub初期設定, because the number of DATA columns comes from
        ' gintTenpo_Max.
        Dim indTen As Integer
        Dim strDATA As String

        ' Defaults of 0 and empty text matter, because subtotal and percentage rows set only some
        ' columns and later code converts every column with CInt or CDec.
        gdtbARARI.Clear()
        gdtbARARI.Columns.Add("LINE", GetType(Int32))
        gdtbARARI.Columns("LINE").DefaultValue = 0
        gdtbARARI.Columns.Add("SUB", GetType(Int32))
        gdtbARARI.Columns("SUB").DefaultValue = 0
        gdtbARARI.Columns.Add("LINED", GetType(String))
        gdtbARARI.Columns("LINED").DefaultValue = ""
        gdtbARARI.Columns.Add("MAKER", GetType(Int32))
        gdtbARARI.Columns("MAKER").DefaultValue = 0
        gdtbARARI.Columns.Add("HINBAN", GetType(String))
        gdtbARARI.Columns("HINBAN").DefaultValue = ""
        gdtbARARI.Columns.Add("TOTAL", GetType(Int32))
        gdtbARARI.Columns("TOTAL").DefaultValue = 0

        For indTen = 1 To gintTenpo_Max
            strDATA = "DATA" & Format(indTen, "00")
            gdtbARARI.Columns.Add(strDATA, GetType(Int32))
            gdtbARARI.Columns(strDATA).DefaultValue = 0
        Next

    End Sub

End Class
