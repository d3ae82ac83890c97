' cntHeadPanel: ヘッダーパネル (title, program id, version, store/terminal/operator and printer).
Namespace cntHaedPanel
    ''' <summary>
    ''' Callers set mcntHP_NAME entries and call mcntHP_Disp to copy them into the labels.
    ''' mcntHP_Init blanks the texts but does not redraw them.
    ''' </summary>
    Public Class cntHeadPanel
        Inherits UserControl

        ' 0 タイトル, 1 プログラムID, 2 バージョン, 3-8 店舗・端末・担当者の見出しと値, 11 プリンター
        Public mcntHP_NAME(11) As String
        Public PBx1 As PictureBox

        ''' <summary>
        ''' Only indexes 0 to 8 and 11 get a label. Indexes 9 and 10 stay Nothing, which is why
        ''' mcntHP_Disp checks each label for Nothing.
        ''' </summary>
        Private mlblName(11) As Label

        Public Sub New()
            Me.BackColor = Color.LightSteelBlue
            Me.Size = New Size(1012, 102)

            ' The form lays its own picture box over this place and copies PBx1.BackColor onto it.
            PBx1 = New PictureBox()
            PBx1.BackColor = Color.LightSteelBlue
            PBx1.Location = New Point(147, 23)
            PBx1.Size = New Size(103, 62)
            PBx1.TabStop = False
            Me.Controls.Add(PBx1)

            Call subLabel_Add(1, 8, 24, 135, 20, 11.25!, FontStyle.Bold, ContentAlignment.MiddleLeft)
            Call subLabel_Add(2, 8, 48, 135, 20, 9.0!, FontStyle.Regular, ContentAlignment.MiddleLeft)
            Call subLabel_Add(0, 265, 14, 520, 44, 21.75!, FontStyle.Bold, ContentAlignment.MiddleLeft)
            Call subLabel_Add(11, 265, 66, 330, 20, 9.0!, FontStyle.Regular, ContentAlignment.MiddleLeft)
            For i As Integer = 0 To 2
                ' Each row places a right-aligned caption at x 800 and its value at x 902, 26
                ' pixels lower per row; i = 2 puts indexes 7 and 8 at y 66.
                Call subLabel_Add(3 + i * 2, 800, 14 + i * 26, 100, 22, 11.25!, FontStyle.Regular, ContentAlignment.MiddleRight)
                Call subLabel_Add(4 + i * 2, 902, 14 + i * 26, 100, 22, 11.25!, FontStyle.Bold, ContentAlignment.MiddleLeft)
            Next
        End Sub

        Private Sub subLabel_Add(ByVal intIdx As Integer, ByVal intX As Integer, ByVal intY As Integer, ByVal intW As Integer, ByVal intH As Integer, ByVal sngSize As Single, ByVal fstStyle As FontStyle, ByVal calAlign As ContentAlignment)
            Dim lbl As New Label()
            lbl.Location = New Point(intX, intY)
            lbl.Size = New Size(intW, intH)
            lbl.Font = New Font("MS UI Gothic", sngSize, fstStyle)
            lbl.TextAlign = calAlign
            ' Stored by index so that mcntHP_Disp can pair each label with the matching
            ' mcntHP_NAME entry.
            mlblName(intIdx) = lbl
            Me.Controls.Add(lbl)
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 11
                mcntHP_NAME(i) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 11
                If mlblName(i) IsNot Nothing Then
                    mlblName(i).Text = mcntHP_NAME(i)
                End If
            Next
        End Sub
    End Class
End Namespace
