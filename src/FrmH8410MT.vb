' 商品詳細: 指定のメーカー・品番の店別 粗利・数量・売上
Imports Oracle.DataAccess.Client

''' <summary>
''' mintMAKER and mstrHINBAN are read on every show, so set them before the form becomes visible;
''' changing them while it is visible has no effect until it is hidden and shown again.
''' </summary>
Public Class FrmH8410MT
    Public mintMAKER As Integer                      ' メーカー
    Public mstrHINBAN As String                      ' 品番

    Private Sub FrmH8410MT_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Hiding also raises VisibleChanged, so returning here means no query runs when the window
        ' is closed or hidden.
        If Me.Visible = False Then
            Exit Sub
        End If

        ' 表示の都度、その商品の店別データーを読む
        lblHINBAN.Text = "メーカー:" & mintMAKER & "  品番:" & mstrHINBAN
        ' gobjCommDB.mcnnMate must already be open; a query error is not caught here and reaches
        ' the caller of Show.
        dgvTenpo.DataSource = gobjCommDB.pfcSQL_Read_Table(gobjCommDB.mcnnMate,
            "SELECT A.TENPO AS 店舗, A.ARARI AS 粗利, A.KOSU AS 数量, A.URKEI AS 売上 FROM IDX005_M2 A" &
            " WHERE A.KAISYA = :KAISYA AND A.MAKER = :MAKER AND A.HINBAN = :HINBAN ORDER BY A.TENPO",
            New OracleParameter("KAISYA", gintIni会社), New OracleParameter("MAKER", mintMAKER),
            New OracleParameter("HINBAN", mstrHINBAN))
    End Sub
End Class
