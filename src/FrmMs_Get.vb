' 名称マスター照会（このプログラムは接続を渡すだけで、表示しない）
Imports Oracle.DataAccess.Client

Public Class FrmMs_Get
    Inherits Form
    ''' <summary>
    ''' Holds a connection assigned from outside; nothing in this class reads it.
    ''' </summary>
    Public mcnnMate As OracleConnection              ' コネクト
End Class
