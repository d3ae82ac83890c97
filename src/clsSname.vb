' その他名（名称マスター）
Imports Oracle.DataAccess.Client

''' <summary>
''' Reads one row of SNAME. The key goes into mudtSNAME(0), and the fetched values come back in that
''' same element. mcnnMate and mobjcommDB must be set before fncその他名_get runs.
''' </summary>
Public Class clsSname
    Public mcnnMate As OracleConnection              ' コネクト
    Public mobjcommDB As clsCommDB                   ' 動的生成（ＤＢ処理）

    Public Structure SNAME
        Public mintKAISYA As Integer                 ' 会社
        Public mintMAIN As Integer                   ' 主
        Public mlngSUB As Long                       ' 副
        Public mdecVALUE1 As Decimal                 ' 値１
        Public mstrNM2 As String                     ' 名称２
    End Structure
    Public mudtSNAME(0) As SNAME

    Public Sub subその他名_Clear_All()
        ' ReDim without Preserve zeroes the key fields and VALUE1, and NM2 is then set to ""
        ' rather than Nothing.
        ReDim mudtSNAME(0)
        mudtSNAME(0).mstrNM2 = ""
    End Sub

    '*******************************************************************************
    '*  処理概要   : mudtSNAME(0) の会社・主・副で取得
    '*  戻   り    : True=有り,False=無し
    '*******************************************************************************
    Public Function fncその他名_get() As Boolean
        ' NVL turns a NULL NM2 into one space and a NULL VALUE1 into 0, so the CStr and CDec below
        ' never receive DBNull.
        Dim dtbWORK As DataTable = mobjcommDB.pfcSQL_Read_Table(mcnnMate,
            "SELECT NVL(NM2,' ') AS NM2, NVL(VALUE1,0) AS VALUE1 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB",
            New OracleParameter("KAISYA", mudtSNAME(0).mintKAISYA), New OracleParameter("MAIN", mudtSNAME(0).mintMAIN),
            New OracleParameter("SUB", mudtSNAME(0).mlngSUB))
        If dtbWORK.Rows.Count = 0 Then
            ' When no row is found, the earlier NM2 and VALUE1 stay as they were.
            Return False
        End If
        mudtSNAME(0).mstrNM2 = CStr(dtbWORK.Rows(0).Item("NM2"))
        mudtSNAME(0).mdecVALUE1 = CDec(dtbWORK.Rows(0).Item("VALUE1"))
        Return True
    End Function
End Class
