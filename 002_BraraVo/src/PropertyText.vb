Public Class PropertyText

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ting As New FontDialog

        ting.Font = FontTB.Tag
        If ting.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FontTB.Text = ting.Font.ToString
            ' The Tag holds the chosen Font object; the text box only shows its description.
            FontTB.Tag = ting.Font
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim ting As New ColorDialog
        ' The label's BackColor stores the chosen text colour, black by default.
        ting.Color = ForeColorTB.BackColor
        If ting.ShowDialog = Windows.Forms.DialogResult.OK Then
            ForeColorTB.BackColor = ting.Color
        End If
    End Sub
End Class
