' The rules that the ranking rests on, in each of the three views.
Imports System.IO

''' <summary>
''' Each test loads its own IDX005_M2 rows and checks the three tables that Open fills. LINE is the
''' rank, and SUB is 0 for detail rows and 1 for subtotal rows.
''' </summary>
Public Class RankingRuleTests
    ''' <summary>
    ''' ToDictionary throws on a repeated LINE, so each rank may appear only once per SUB.
    ''' </summary>
    Private Shared Function Totals(ByVal dtb As DataTable, ByVal intSub As Integer) As Dictionary(Of Integer, Integer)
        Return dtb.Rows.Cast(Of DataRow)().Where(Function(r) CInt(r("SUB")) = intSub).
            ToDictionary(Function(r) CInt(r("LINE")), Function(r) CInt(r("TOTAL")))
    End Function

    <Fact>
    Public Sub Ranking_OrdersByTotal_CutsAt150_SubtotalsEveryTenButNotInTheLastTwoRows_888And999()
        ' Product i has i thousand gross profit, i pieces and 2i thousand sales: rank r holds 156 - r.
        LoadDb(Products(155))
        RunUI(Sub()
                  Open()
                  ' k scales the expected figures: gross profit and pieces both show i, while
                  ' sales show 2i thousand.
                  For Each view In {Tuple.Create(gdtbARARI, 1), Tuple.Create(gdtbKOSU, 1), Tuple.Create(gdtbURKEI, 2)}
                      Dim dtb = view.Item1, k = view.Item2
                      Dim details = Totals(dtb, 0)
                      ' Only ranks 1 to 150 of the 155 products remain.
                      Assert.Equal(Enumerable.Range(1, 150), details.Keys)
                      Assert.Equal(Enumerable.Range(1, 150).Select(Function(r) k * (156 - r)), details.Values)
                      Assert.Equal("P155", dtb.Rows(0)("HINBAN"))
                      Dim subtotals = Totals(dtb, 1)
                      ' The last group of ten is subtotalled as 888 instead of 150, and 999 is the
                      ' grand total.
                      Assert.Equal(Enumerable.Range(1, 14).Select(Function(i) i * 10).Concat({888, 999}), subtotals.Keys)
                      ' Ranks 1 to 10 hold 155 down to 146, so (155+146)×10/2 = 1505.
                      Assert.Equal(k * 1505, subtotals(10))
                      ' Ranks 141 to 150 hold 15 down to 6, which sum to 105.
                      Assert.Equal(k * 105, subtotals(888))
                      ' The values 6 through 155 sum to 161×75 = 12075.
                      Assert.Equal(k * 12075, subtotals(999))
                      ' Rank 10 is followed by its SUB 1 and SUB 2 rows before rank 11 begins.
                      Assert.Equal({"10:0", "10:1", "10:2", "11:0"}, dtb.Rows.Cast(Of DataRow)().Skip(9).Take(4).Select(Function(r) r("LINE") & ":" & r("SUB")))
                  Next
              End Sub)
    End Sub

    <Fact>
    Public Sub Figures_ThousandsRoundAsCInt_SharesTruncate_AndAreZeroForNonPositiveValueOrTotal()
        ' Product Q alone yields three rows: the detail row, the last-group subtotal and the share
        ' row.
        LoadDb(Row(1, "Q", 11, 257000, 5, 2500), Row(1, "Q", 12, 743000, -5, 3500), Row(1, "Q", 13, -100000, 0, 1000))
        RunUI(Sub()
                  Open()
                  Dim figures As Func(Of DataTable, String) =
                      Function(dtb) String.Join("|", dtb.Rows.Cast(Of DataRow)().Take(3).Select(Function(r) r("TOTAL") & ":" & r("DATA01") & "," & r("DATA02") & "," & r("DATA03")))
                  ' Shares are taken from the rounded thousands and truncated: 257/900 gives 28
                  ' and 743/900 gives 82. A negative value gives 0, and the share row's total is
                  ' 0.
                  Assert.Equal("900:257,743,-100|900:257,743,-100|0:28,82,0", figures(gdtbARARI))
                  ' Pieces total 0, so every share is 0.
                  Assert.Equal("0:5,-5,0|0:5,-5,0|0:0,0,0", figures(gdtbKOSU))
                  ' Sales of 2.5 and 3.5 thousand round half to even, to 2 and 4. With a total of
                  ' 7, the shares are 28, 57 and 14.
                  Assert.Equal("7:2,4,1|7:2,4,1|0:28,57,14", figures(gdtbURKEI))
              End Sub)
    End Sub

    <Fact>
    Public Sub SourceRows_StoreMissingFromMasterIsDropped_AndASecondRowOfProductAndStoreOverwrites()
        ' Store 99 is not in TENPO, so its rows are dropped and P2 disappears. The second P1 row
        ' for store 11 replaces the first, which leaves 9 thousand.
        LoadDb(Row(1, "P1", 11, 5000, 5, 5000), Row(1, "P1", 99, 7000, 7, 7000), Row(1, "P1", 11, 9000, 9, 9000),
               Row(1, "P2", 99, 8000, 8, 8000))
        RunUI(Sub()
                  Open()
                  Assert.Equal(1, gdtbMain.Rows.Count)
                  Assert.Equal({"P1", "9", "9", "0"}, {"HINBAN", "TOTAL", "DATA01", "DATA02"}.Select(Function(c) CStr(gdtbARARI.Rows(0)(c))))
              End Sub)
    End Sub

    <Fact>
    Public Sub MakerSupplierSwitch_NamesTheColumnAndTheCsvTitle()
        ' Setting SNAME entry 330 to 1 switches the maker column and the CSV heading to supplier.
        LoadDb(Row(1, "P1", 11, 5000, 5, 5000), "UPDATE SNAME SET VALUE1 = 1 WHERE SUB = 330")
        Dim strFile = Path.Combine(WorkDir, "supplier.csv")
        File.Delete(strFile)
        RunUI(Sub()
                  Dim frm = Open()
                  Assert.Equal("仕入先", frm.dgvDisp.Columns(9).HeaderText)
                  Dim answers As New Modals(SaveAs(strFile))
                  Press(frm, Keys.F8)
                  Assert.StartsWith("順位,仕入先,品番,粗利,", Lines(strFile)(1))
              End Sub)
    End Sub
End Class
