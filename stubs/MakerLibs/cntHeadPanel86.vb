' Stand-in for the maker's header panel (cntHeadPanel86): one label per slot of mcntHP_NAME,
' named "lblHP0" .. "lblHP11" and also reachable through lblHP(n).
Namespace cntHaedPanel86

    Public Class cntHeadPanel86
        Inherits UserControl

        ''' <summary>0 title, 1 name, 2 version, 3..8 store/terminal/operator captions and values, 11 printer.</summary>
        Public mcntHP_NAME(11) As String
        Public ReadOnly lblHP(11) As Label

        Public Sub New()
            For i = 0 To 11
                mcntHP_NAME(i) = ""
                lblHP(i) = New Label With {.Name = "lblHP" & i, .AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
                Controls.Add(lblHP(i))
            Next
            lblHP(0).Font = New Font(Font.FontFamily, 16.0F, FontStyle.Bold)
            lblHP(0).TextAlign = ContentAlignment.MiddleCenter
            Size = New Size(1024, 80)
            subLayout()
        End Sub

        ''' <summary>Clears every slot and its label.</summary>
        Public Sub mcntHP_Init()
            For i = 0 To 11
                mcntHP_NAME(i) = ""
            Next
            mcntHP_Disp()
        End Sub

        ''' <summary>Shows every slot in its label.</summary>
        Public Sub mcntHP_Disp()
            For i = 0 To 11
                lblHP(i).Text = If(mcntHP_NAME(i), "")
            Next
        End Sub

        ' Placed when the control lays itself out, after a form's font scaling has scaled the children too.
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            subLayout()
        End Sub

        ' Name and version at the left, the title in the middle, store/terminal/operator and printer at the right.
        Private Sub subLayout()
            If lblHP Is Nothing OrElse lblHP(11) Is Nothing Then Exit Sub
            Dim x As Integer = Math.Max(ClientSize.Width - 430, 380)
            lblHP(1).SetBounds(5, 5, 160, 20)
            lblHP(2).SetBounds(5, 28, 160, 20)
            lblHP(0).SetBounds(170, 8, x - 180, 44)
            For i = 0 To 2
                lblHP(3 + i * 2).SetBounds(x, 5 + i * 23, 80, 20)
                lblHP(4 + i * 2).SetBounds(x + 80, 5 + i * 23, 65, 20)
                lblHP(9 + i).SetBounds(x + 150, 5 + i * 23, 275, 20)
            Next
        End Sub

    End Class

End Namespace
