' 共通ＤＢ処理: 初期設定ファイル、接続、システム日付、ログ、メッセージ、ＣＳＶ書出し
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

''' <summary>
''' Shared helper holding the Ini.xml settings, the database connection and the CSV save-dialog
''' state, all as public fields read and written between calls. The calls must come in order: set
''' mstrPATH, then pfc共通開始 loads the ini, then pfcDBOpen uses its connection string, and only then
''' can any query method run.
''' </summary>
Public Class clsCommDB
    Public Const INI_FILE As String = "Ini.xml"       ' 初期設定ファイル名

    Public mstrPATH As String                        ' 実行開始パス
    ''' <summary>
    ''' Created unopened so the field is never Nothing; pfcDBOpen replaces it with a connection
    ''' built from the ini string.
    ''' </summary>
    Public mcnnMate As New OracleConnection          ' コネクト
    ''' <summary>
    ''' pfcGetSysdate fills this and the time field below from the database clock, not the local
    ''' clock.
    ''' </summary>
    Public mintSYSDATE As Integer                    ' システム日付 yyyymmdd
    Public mintSYSDATE_Time As Integer               ' システム時刻 hhmmss
    Public mstrMsg_1 As String                       ' メッセージ

    'ＣＳＶ書出し===============================================================================
    Public mstrCSV_Write_Title As String             ' ダイアログタイトル
    Public mstrCSV_Write_Path As String              ' フォルダー
    Public mstrCSV_Write_Name As String              ' ファイル名
    Public mstrCSV_Write_Filter As String            ' フィルター
    Public mstrCSV_Write_Filter_Chk As String        ' 拡張子
    Public mstrCSV_Write_File_Name As String         ' 選択されたファイル
    ''' <summary>
    ''' Only 0 means mstrCSV_Write_File_Name names a file ready to write. On 1 and 3 that field is
    ''' empty, and on 2 it holds the path the user declined to overwrite.
    ''' </summary>
    Public mintCSV_Write_Status As Integer           ' 0=書出し 1=名前無し 2=既存 他=未選択

    ''' <summary>
    ''' pfc共通開始 replaces this whole and psb共通終了 writes it back. Because it is a Structure, assigning
    ''' it elsewhere copies its values.
    ''' </summary>
    Public Xml初期設定 As XmlIni = New XmlIni

    ''' <summary>
    ''' 初期設定ファイルの項目。
    ''' </summary>
    Public Structure XmlIni
        ''' <summary>
        ''' Every item is kept as the String found in the XML, and callers convert it. For example,
        ''' FncGET_MSG applies CInt to Xml会社, which throws if the text is not a number.
        ''' </summary>
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public XmlTotalPage As String
    End Structure

    ''' <summary>
    ''' One serializer is built for XmlIni and used for both reading and writing. XML element names
    ''' follow the field names, so after a field is renamed its value in an existing file is no
    ''' longer read.
    ''' </summary>
    Private ReadOnly mserializer As New XmlSerializer(GetType(XmlIni))

    '*******************************************************************************
    '*  処理概要   : 共通開始（初期設定ファイル読込）
    '*  戻   り    : True=OK,False=NG
    '*******************************************************************************
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        ' Any failure, such as a missing Ini.xml or malformed XML, returns False without logging,
        ' and Xml初期設定 keeps its previous values.
        Try
            ' The file is found under mstrPATH, so that field must be set first; if it is Nothing,
            ' Path.Combine throws and the function returns False.
            Using stm As New FileStream(Path.Combine(mstrPATH, INI_FILE), FileMode.Open, FileAccess.Read)
                Xml初期設定 = CType(mserializer.Deserialize(stm), XmlIni)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '*******************************************************************************
    '*  処理概要   : 共通終了（初期設定ファイル書込）
    '*******************************************************************************
    Public Sub psb共通終了()
        ' FileMode.Create truncates Ini.xml, so the whole structure, including values changed at
        ' run time, replaces the file. There is no Try, so an I/O error reaches the caller.
        Using stm As New FileStream(Path.Combine(mstrPATH, INI_FILE), FileMode.Create, FileAccess.Write)
            mserializer.Serialize(stm, Xml初期設定)
        End Using
    End Sub

    '*******************************************************************************
    '*  処理概要   : ＤＢ接続
    '*  戻   り    : True=OK,False=NG
    '*******************************************************************************
    Public Function pfcDBOpen() As Boolean
        Try
            ' The connection string comes from Xmlオラクル, so pfc共通開始 must have succeeded first.
            mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            ' Failures are logged under gstrPGMID. Logging itself needs XmlLOG_PATH, and an
            ' exception raised while writing the log is not caught here.
            psbログ出力ERR(gstrPGMID, ex.Message, Nothing)
            Return False
        End Try
    End Function

    '*******************************************************************************
    '*  処理概要   : ＳＱＬ読込（パラメーター付き）をDataTableへ
    '*******************************************************************************
    Public Function pfcSQL_Read_Table(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray prms() As OracleParameter) As DataTable
        ' Runs strSQL on the given connection, which must already be open, and returns all rows in
        ' a new DataTable with columns named by the select list. Query errors are not caught, so
        ' they reach the caller.
        Dim dtbWORK As New DataTable
        Dim cmd As New OracleCommand With {.CommandText = strSQL, .Connection = cnn}
        ' An empty ParamArray, as in pfcGetSysdate, leaves the command with no parameters.
        For Each prm As OracleParameter In prms
            cmd.Parameters.Add(prm)
        Next
        Dim rdr As OracleDataReader = cmd.ExecuteReader()
        ' Load reads every row into memory, so callers and grids work on a copy rather than an
        ' open cursor.
        dtbWORK.Load(rdr)
        rdr.Close()
        Return dtbWORK
    End Function

    '*******************************************************************************
    '*  処理概要   : ＤＢより日付・時刻取得
    '*******************************************************************************
    Public Sub pfcGetSysdate()
        ' TO_CHAR produces digit strings that CInt turns into integers. Leading zeros are lost:
        ' 09:05:07 becomes "090507" and then 90507.
        Dim dtbWORK As DataTable = pfcSQL_Read_Table(mcnnMate,
            "SELECT TO_CHAR(SYSDATE,'YYYYMMDD') AS YMD, TO_CHAR(SYSDATE,'HH24MISS') AS HMS FROM DUAL")
        ' DUAL yields one row, so Rows(0) is present.
        mintSYSDATE = CInt(dtbWORK.Rows(0).Item("YMD"))
        mintSYSDATE_Time = CInt(dtbWORK.Rows(0).Item("HMS"))
    End Sub

    '*******************************************************************************
    '*  処理概要   : エラーログ出力（XmlLOG_PATHのプログラムＩＤ.logへ追記）
    '*******************************************************************************
    Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strText As String, ByVal objErr As Object)
        ' Concatenating with "" turns a Nothing XmlLOG_PATH into "", which Path.Combine skips, so
        ' the log lands directly under mstrPATH. An absolute XmlLOG_PATH replaces mstrPATH
        ' entirely.
        Dim strFile As String = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH & "", strPGMID & ".log")
        ' AppendAllText creates the file but not its folder; if the folder is missing, it throws
        ' to the caller. Each entry is one line holding the timestamp, the program id and the
        ' text.
        File.AppendAllText(strFile, Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strPGMID & " " & strText & vbCrLf)
    End Sub

    '*******************************************************************************
    '*  処理概要   : メッセージ取得（intNo のメッセージを mstrMsg_1 へ）
    '*  戻   り    : True=有り,False=無し
    '*******************************************************************************
    Public Function FncGET_MSG(ByVal intNo As Integer, ByVal intNo2 As Integer) As Boolean
        ' The company comes from the ini item Xml会社. Without an ORDER BY, if several rows match,
        ' the first one returned is used.
        Dim dtbWORK As DataTable = pfcSQL_Read_Table(mcnnMate,
            "SELECT MSG FROM MSG WHERE KAISYA = :KAISYA AND MSGNO = :MSGNO",
            New OracleParameter("KAISYA", CInt(Xml初期設定.Xml会社)), New OracleParameter("MSGNO", intNo))
        ' When no row is found, mstrMsg_1 keeps whatever an earlier call left there, so check the
        ' return value before reading it.
        If dtbWORK.Rows.Count = 0 Then
            Return False
        End If
        ' A NULL MSG makes CStr throw, since DBNull cannot be converted to String.
        mstrMsg_1 = CStr(dtbWORK.Rows(0).Item("MSG"))
        Return True
    End Function

    '*******************************************************************************
    '*  処理概要   : ＣＳＶ書出しファイル選択
    '*  処理説明   : mintCSV_Write_Status 0=書出し 1=名前無し 2=既存で上書きしない 3=未選択
    '*******************************************************************************
    Public Sub pfcCSV_Write_Main()
        ' The mstrCSV_Write_* fields are set beforehand. Overwrite prompting and automatic
        ' extensions are turned off here because the code below adds the extension and asks about
        ' overwriting itself.
        Dim dlg As New SaveFileDialog With {
            .Title = mstrCSV_Write_Title, .InitialDirectory = mstrCSV_Write_Path, .FileName = mstrCSV_Write_Name,
            .Filter = mstrCSV_Write_Filter, .OverwritePrompt = False, .AddExtension = False}

        mstrCSV_Write_File_Name = ""
        If dlg.ShowDialog() <> DialogResult.OK Then
            mintCSV_Write_Status = 3
            Return
        End If
        ' A name such as ".csv" has an empty base name and gives status 1.
        If Path.GetFileNameWithoutExtension(dlg.FileName) = "" Then
            mintCSV_Write_Status = 1
            Return
        End If
        mstrCSV_Write_File_Name = dlg.FileName
        ' The extension is compared without regard to case. With ".csv", "sales" becomes
        ' "sales.csv", while "SALES.CSV" is left as is.
        If Not mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
            mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk
        End If
        ' The folder is remembered for the next dialog even if the user then declines to
        ' overwrite.
        mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
        ' The check uses the name after the extension is added, so the question concerns the file
        ' that would really be written; AndAlso asks only when that file exists.
        If File.Exists(mstrCSV_Write_File_Name) AndAlso
           MsgBox("ファイルは既に存在します。上書きしますか？", MsgBoxStyle.YesNo, mstrCSV_Write_Title) <> MsgBoxResult.Yes Then
            mintCSV_Write_Status = 2
            Return
        End If
        mintCSV_Write_Status = 0
    End Sub

    '*******************************************************************************
    '*  処理概要   : ＣＳＶ１行書出し（Shift_JIS）
    '*  引          数 : blnAppend=False で新規ファイル
    '*  戻   り    : True=OK,False=NG
    '*******************************************************************************
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
        Try
            ' With blnAppend False the file is created or truncated; with True the line is
            ' appended. The file is opened and closed for each line, so an export passes False for
            ' its first line and True after that. Characters with no Shift_JIS form are not kept.
            Using wrt As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Encoding.GetEncoding("Shift_JIS"))
                ' Trailing CR and LF are removed before WriteLine adds its own line end, so text
                ' ending in vbCrLf leaves no blank line. A Nothing strText throws and is logged.
                wrt.WriteLine(strText.TrimEnd(ControlChars.Cr, ControlChars.Lf))
            End Using
            Return True
        Catch ex As Exception
            ' Errors are logged under the caller's program id and returned as False; the file then
            ' holds only the lines written before the failure.
            psbログ出力ERR(strPGMID, ex.Message, Nothing)
            Return False
        End Try
    End Function

End Class
