' 店舗マスター
Imports Oracle.DataAccess.Client

Public Class clsTenpo
    Public mcnnMate As OracleConnection              ' コネクト
    Public mobjcommDB As clsCommDB                   ' 動的生成（ＤＢ処理）
    Public mintKAISYA As Integer                     ' 会社

    '*******************************************************************************
    '*  処理概要   : 会社の店舗（コード範囲）をコード順に dtbTable へ（TENPOCD, TENPONM）
    '*  戻   り    : True=有り,False=無し
    '*******************************************************************************
    Public Function Fnc店舗をDataTableへ(ByVal dtbTable As DataTable, ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        ' BETWEEN includes both ends: intFrom 10 and intTo 20 return stores 10 through 20. If
        ' intFrom is greater than intTo, no rows are returned.
        Dim dtbWORK As DataTable = mobjcommDB.pfcSQL_Read_Table(mcnnMate,
            "SELECT TENPOCD, TENPONM FROM TENPO WHERE KAISYA = :KAISYA AND TENPOCD BETWEEN :FROMCD AND :TOCD ORDER BY TENPOCD",
            New OracleParameter("KAISYA", mintKAISYA), New OracleParameter("FROMCD", intFrom), New OracleParameter("TOCD", intTo))
        ' Reset clears the caller's rows and columns, so after Merge the table holds exactly
        ' TENPOCD and TENPONM in code order, whatever it held before.
        dtbTable.Reset()
        dtbTable.Merge(dtbWORK)
        Return dtbTable.Rows.Count > 0
    End Function
End Class
