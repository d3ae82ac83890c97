' Plain stand-in for the price-change program H8221MT, which can't be had: it shows the -maker
' and -hinban values it was started with until its window is closed.
Public Class FrmH8221MT
    Inherits Form

    <STAThread()> _
    Public Shared Sub Main(ByVal args() As String)
        Dim lbl As New Label With {.Dock = DockStyle.Fill, .Text = "売価変更(代替) " & String.Join(" ", args)}
        Dim frm As New FrmH8221MT With {.Text = "H8221MT", .Width = 400, .Height = 120}
        frm.Controls.Add(lbl)
        Application.Run(frm)
    End Sub
End Class
