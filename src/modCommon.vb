' 共通モジュール: プログラム全体で使うグローバル変数と共通関数
Module modCommon

    '共通「プログラム」=======================================================================
    Public gstrPGMID As String = "H8412MT"          ' プログラムＩＤ
    Public gstrVER As String                         ' バージョン
    Public gstrAPL_PATH As String                    ' 実行開始パス
    Public gHeaderTitle As String                    ' ヘッダータイトル
    Public gintSTART_Date As Integer                 ' 起動日付 yyyymmdd
    Public gintSTART_Time As Integer                 ' 起動時刻 hhmmss

    '初期設定「XML」==========================================================================
    Public gintIni会社 As Integer
    ''' <summary>
    ''' Typed counterparts of the String items in clsCommDB.XmlIni. gintIni会社 above is the company
    ''' key that FrmH8410MT passes to its query.
    ''' </summary>
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer

    '名称・システム「マスター」=================================================================
    Public gintJanHead As Integer                    ' JANコード頭文字
    Public gstrImageUrl As String                    ' 画像URL
    Public gintSwitchMakerSiire As Integer           ' 0=メーカー 1=仕入先
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintIDDENGYO As Integer

    'Ｆキー色==================================================================================
    Public gcolB表示 As Color = Color.LightGreen
    Public gcolF表示 As Color = Color.DarkGreen
    Public gcolB即印字 As Color = Color.LightYellow
    Public gcolF即印字 As Color = Color.DarkOrange
    Public gcolBＰＤＦ As Color = Color.MistyRose
    Public gcolFＰＤＦ As Color = Color.DarkRed
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.DarkBlue

    'データーテーブル===========================================================================
    Public gdtbMain As New DataTable
    Public gdtbARARI As New DataTable
    Public gdtbKOSU As New DataTable
    Public gdtbURKEI As New DataTable
    Public gdtbCSV As New DataTable
    ''' <summary>
    ''' gFncTENPO_NO_Get searches this table by its TENPOCD column; clsTenpo.Fnc店舗をDataTableへ fills
    ''' a table of that shape in code order.
    ''' </summary>
    Public gdtbTenpo As New DataTable
    ''' <summary>
    ''' The column aliases in FrmH8410MT pair ARARI with 粗利, KOSU with 数量 and URKEI with 売上, so
    ''' codes 1 to 3 correspond to gdtbARARI, gdtbKOSU and gdtbURKEI.
    ''' </summary>
    Public gintDispType As Integer                   ' 1=粗利 2=数量 3=売上
    Public gintTenpo_Max As Integer                  ' 店舗数
    ''' <summary>
    ''' Declared without a size, so these are Nothing until they are ReDim'd, and indexing them
    ''' before then throws.
    ''' </summary>
    Public gintSKosu() As Integer                    ' 小計
    Public gintTKosu() As Integer                    ' 合計

    '動的生成==================================================================================
    Public gobjCommDB As New clsCommDB               ' ＤＢ処理
    ''' <summary>
    ''' These instances start with mcnnMate and mobjcommDB set to Nothing, so both must be assigned
    ''' before any of their query methods run.
    ''' </summary>
    Public gobjTenpo As New clsTenpo                 ' 店舗
    Public gobjSname As New clsSname                 ' その他名
    Public gobjSystm As New clsSystm                 ' システム
    Public gobjTanto As New clsTanto                 ' 担当者
    Public gobjSyohn As New clsSyohn                 ' 商品
    ''' <summary>
    ''' One shared instance of each form. FrmH8410MT reloads its data on every show, so this single
    ''' instance can be shown again after its maker and product fields change.
    ''' </summary>
    Public gFrmH8410MT As New FrmH8410MT             ' 商品詳細
    Public gFrmMs_Get As New FrmMs_Get               ' 名称マスター照会

    '*******************************************************************************
    '*  処理概要   : 店番取得
    '*  引          数 : intTENPO=店舗コード
    '*  戻   り    : gdtbTenpoの行番号(1～)、無し=0
    '*******************************************************************************
    Public Function gFncTENPO_NO_Get(ByVal intTENPO As Integer) As Integer
        ' Linear search that returns a 1-based row position, so 0 can mean not found. With codes
        ' 3, 7 and 9, code 7 gives 2 and code 5 gives 0; if a code repeats, the first match wins.
        ' A NULL TENPOCD makes CInt throw.
        For indRow As Integer = 0 To gdtbTenpo.Rows.Count - 1
            If CInt(gdtbTenpo.Rows(indRow).Item("TENPOCD")) = intTENPO Then
                Return indRow + 1
            End If
        Next
        Return 0
    End Function

End Module
