' cntFkeyPanel: ファンクションキーパネル (F1-F12 buttons, message line and progress bar).
Namespace cntFkeyPanel
    ''' <summary>
    ''' Callers fill the mcntFP arrays and call cntsubFP_Disp to push them onto the controls. A
    ''' button click, or a key number passed to cntFkey_Down_Chk, raises cntFkey_Down only when both
    ''' the panel flag at index 0 and that key's own flag are True.
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        ' 0 パネル全体の有効, 1-12 F1-F12, 13-24 シフト付き (ボタンなし)
        Public mcntFPintF_FUNC(24) As Boolean
        ''' <summary>
        ''' mcntFPstrL_NAME(i) becomes the first line and mcntFPstrB_NAME(i) the second line of
        ''' button i's text; entries 13 to 24 are never shown.
        ''' </summary>
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ' 0 最大値, 1 現在値
        Public mcntFPintPbar(1) As Integer

        ''' <summary>
        ''' Carries the key number, 1 to 24, and is raised only after cntFkey_Down_Chk has checked
        ''' the flags.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)

        ''' <summary>
        ''' Element 0 stays empty so that each button's index equals its key number.
        ''' </summary>
        Private mbtnKey(12) As Button
        Private mlblMsg As Label
        Private mpbrBar As ProgressBar

        Public Sub New()
            Me.Size = New Size(1014, 98)

            mlblMsg = New Label()
            mlblMsg.Location = New Point(6, 4)
            mlblMsg.Size = New Size(700, 22)
            mlblMsg.Font = New Font("MS UI Gothic", 11.25!, FontStyle.Bold)
            mlblMsg.ForeColor = Color.Red
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            Me.Controls.Add(mlblMsg)

            mpbrBar = New ProgressBar()
            mpbrBar.Location = New Point(712, 6)
            mpbrBar.Size = New Size(294, 18)
            mpbrBar.Visible = False
            Me.Controls.Add(mpbrBar)

            For i As Integer = 1 To 12
                Dim btn As New Button()
                ' Buttons are 80 wide and placed 84 apart. F1 is at x 6 and F12 at x 6 + 11 * 84 =
                ' 930, ending at 1010 inside the 1014-wide panel.
                btn.Location = New Point(6 + (i - 1) * 84, 30)
                btn.Size = New Size(80, 62)
                btn.Font = New Font("MS UI Gothic", 11.25!, FontStyle.Bold)
                btn.TabStop = False
                ' The key number stored here is read back in subBtn_Click.
                btn.Tag = i
                AddHandler btn.Click, AddressOf subBtn_Click
                mbtnKey(i) = btn
                Me.Controls.Add(btn)
            Next

            ' All flags start False, so the panel starts with blank, disabled buttons.
            Call mcntFP_Init()
            Call cntsubFP_Disp(1)
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        ' 1 ボタン再表示, 5 メッセージ表示, 6 プログレスバー表示 (最大値 0 で非表示)
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For i As Integer = 1 To 12
                        mbtnKey(i).Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                        mbtnKey(i).BackColor = mcntFPcolBColor(i)
                        mbtnKey(i).ForeColor = mcntFPcolFColor(i)
                        mbtnKey(i).Enabled = mcntFPintF_FUNC(i) And mcntFPintF_FUNC(0)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    ' A maximum of 0 or less hides the bar. Otherwise the current value is clamped
                    ' to the range 0 to maximum: with maximum 50, a current value of 70 shows 50
                    ' and -3 shows 0. Maximum is set before Value because ProgressBar throws when
                    ' Value is outside its range.
                    If mcntFPintPbar(0) <= 0 Then
                        mpbrBar.Value = 0
                        mpbrBar.Visible = False
                    Else
                        mpbrBar.Maximum = mcntFPintPbar(0)
                        mpbrBar.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mcntFPintPbar(0)))
                        mpbrBar.Visible = True
                    End If
            End Select
        End Sub

        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' Numbers outside 1 to 24 are ignored. Keys 13 to 24 have no button and can arrive
            ' only through a direct call to this method.
            If intKey >= 1 And intKey <= 24 Then
                If mcntFPintF_FUNC(0) And mcntFPintF_FUNC(intKey) Then
                    RaiseEvent cntFkey_Down(intKey)
                End If
            End If
        End Sub

        Private Sub subBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Tag holds a boxed Integer, and CInt turns it back into the key number.
            Call cntFkey_Down_Chk(CInt(DirectCast(sender, Button).Tag))
        End Sub
    End Class
End Namespace
