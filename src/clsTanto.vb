' 担当者（このプログラムは接続を渡すだけ）
Imports Oracle.DataAccess.Client

Public Class clsTanto
    ''' <summary>
    ''' Stays Nothing until a caller assigns it; this class never opens or closes it.
    ''' </summary>
    Public mcnnMate As OracleConnection              ' コネクト
    Public mobjcommDB As clsCommDB                   ' 動的生成（ＤＢ処理）
End Class
