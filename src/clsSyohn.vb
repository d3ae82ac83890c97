' 商品（このプログラムは接続を渡すだけ）
Imports Oracle.DataAccess.Client

''' <summary>
''' Holds only a connection and a clsCommDB reference; it runs no query itself.
''' </summary>
Public Class clsSyohn
    Public mcnnMate As OracleConnection              ' コネクト
    Public mobjcommDB As clsCommDB                   ' 動的生成（ＤＢ処理）
End Class
