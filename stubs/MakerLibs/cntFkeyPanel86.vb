' Stand-in for the maker's function-key panel (cntFkeyPanel86): a message line, a progress bar and
' 24 key buttons (1..12 plain, 13..24 shifted). The message label is lblMsg (Name "lblMsg").
Namespace cntFkeyPanel86

    Public Class cntFkeyPanel86
        Inherits UserControl

        ''' <summary>0 = panel in use; 1..24 = key in use.</summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ''' <summary>0 = maximum (0 hides the bar), 1 = value.</summary>
        Public mcntFPintPbar(1) As Integer

        Public Event cntFkey_Down(ByVal e As Integer)

        Public ReadOnly btnF(24) As Button
        Public ReadOnly lblMsg As New Label With {.Name = "lblMsg", .AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
        Public ReadOnly pbrBar As New ProgressBar With {.Name = "pbrBar", .Minimum = 0, .Visible = False}

        Public Sub New()
            Controls.Add(lblMsg)
            Controls.Add(pbrBar)
            For i = 1 To 24
                btnF(i) = New Button With {.Name = "btnF" & i, .Tag = i, .TabStop = False, .Enabled = False}
                AddHandler btnF(i).Click, AddressOf subBtn_Click
                Controls.Add(btnF(i))
            Next
            Size = New Size(1024, 100)
            mcntFP_Init()
            subLayout()
        End Sub

        ''' <summary>Clears every key, the message and the progress bar.</summary>
        Public Sub mcntFP_Init()
            For i = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = Color.Empty
                mcntFPcolFColor(i) = Color.Empty
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
            cntsubFP_Disp(6)
        End Sub

        ''' <summary>1 = draw the keys, 5 = show mcntFPstrMsg, 6 = progress bar from mcntFPintPbar.</summary>
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
            Select Case intNo
                Case 1
                    For i = 1 To 24
                        With btnF(i)
                            .Text = If(Trim(mcntFPstrL_NAME(i) & mcntFPstrB_NAME(i)) = "", "", Trim(mcntFPstrL_NAME(i)) & vbCrLf & Trim(mcntFPstrB_NAME(i)))
                            .BackColor = mcntFPcolBColor(i)
                            .ForeColor = mcntFPcolFColor(i)
                            .Enabled = mcntFPintF_FUNC(0) AndAlso mcntFPintF_FUNC(i)
                        End With
                    Next
                Case 5
                    lblMsg.Text = If(mcntFPstrMsg, "")
                Case 6
                    Dim intMax As Integer = mcntFPintPbar(0)
                    pbrBar.Value = 0
                    If intMax <= 0 Then
                        pbrBar.Visible = False
                    Else
                        pbrBar.Maximum = intMax
                        pbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), intMax)
                        pbrBar.Visible = True
                    End If
            End Select
        End Sub

        ''' <summary>Raises cntFkey_Down(n) when the panel and key n are in use.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey < 1 OrElse intKey > 24 Then Exit Sub
            If mcntFPintF_FUNC(0) AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Sub subBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(DirectCast(sender, Button).Tag))
        End Sub

        ' Placed when the control lays itself out, after a form's font scaling has scaled the children too.
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            subLayout()
        End Sub

        ' Message line and bar on top, then two rows of 12 keys in groups of 4.
        Private Sub subLayout()
            If btnF Is Nothing OrElse btnF(24) Is Nothing Then Exit Sub
            Dim intW As Integer = Math.Max(ClientSize.Width, 400)
            Dim intBW As Integer = (intW - 8 - 12 - 33) \ 12
            Dim intBH As Integer = Math.Max((ClientSize.Height - 30) \ 2, 20)
            lblMsg.SetBounds(4, 2, intW - 320, 20)
            pbrBar.SetBounds(intW - 310, 4, 300, 16)
            For i = 1 To 24
                Dim c As Integer = (i - 1) Mod 12
                btnF(i).SetBounds(4 + c * (intBW + 3) + (c \ 4) * 6, 24 + ((i - 1) \ 12) * (intBH + 3), intBW, intBH)
            Next
        End Sub

    End Class

End Namespace
