' システム
Imports Oracle.DataAccess.Client

''' <summary>
''' Reads one company's SYSTM row. Set mudtSYSTM(0).mintKAISYA, mcnnMate and mobjcommDB, call
''' fncシステム_get, then read HAJIME, SIME and IDDENGYO back from the same element.
''' </summary>
Public Class clsSystm
    Public mcnnMate As OracleConnection              ' コネクト
    Public mobjcommDB As clsCommDB                   ' 動的生成（ＤＢ処理）

    Public Structure SYSTM
        Public mintKAISYA As Integer                 ' 会社
        Public mintHAJIME As Integer                 ' 期首
        Public mintSIME As Integer                   ' 締日
        Public mintIDDENGYO As Integer
    End Structure
    Public mudtSYSTM(0) As SYSTM

    Public Sub subシステム_Clear_All()
        ' ReDim without Preserve zeroes every field, including the company key, so set the key
        ' again before the next fetch.
        ReDim mudtSYSTM(0)
    End Sub

    '*******************************************************************************
    '*  処理概要   : mudtSYSTM(0) の会社で取得
    '*  戻   り    : True=有り,False=無し
    '*******************************************************************************
    Public Function fncシステム_get() As Boolean
        ' NVL maps NULL columns to 0 so CInt never receives DBNull. When no row is found, False is
        ' returned and the previous values are left in place.
        Dim dtbWORK As DataTable = mobjcommDB.pfcSQL_Read_Table(mcnnMate,
            "SELECT NVL(HAJIME,0) AS HAJIME, NVL(SIME,0) AS SIME, NVL(IDDENGYO,0) AS IDDENGYO FROM SYSTM WHERE KAISYA = :KAISYA",
            New OracleParameter("KAISYA", mudtSYSTM(0).mintKAISYA))
        If dtbWORK.Rows.Count = 0 Then
            Return False
        End If
        mudtSYSTM(0).mintHAJIME = CInt(dtbWORK.Rows(0).Item("HAJIME"))
        mudtSYSTM(0).mintSIME = CInt(dtbWORK.Rows(0).Item("SIME"))
        mudtSYSTM(0).mintIDDENGYO = CInt(dtbWORK.Rows(0).Item("IDDENGYO"))
        Return True
    End Function
End Class
