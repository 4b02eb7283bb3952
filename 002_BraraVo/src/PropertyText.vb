''' <summary>
''' Lets the user pick a font and a colour, keeping the chosen Font in FontTB's Tag with its text
''' shown in FontTB, and the colour as ForeColorTB's background.
''' </summary>
Public Class PropertyText

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim FDialog As New FontDialog

        ' The dialog opens on the previously chosen font, read back from the Tag.
        FDialog.Font = FontTB.Tag
        If FDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FontTB.Text = FDialog.Font.ToString
            ' The Tag holds the Font object itself, since the Text only has its description.
            FontTB.Tag = FDialog.Font
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim CDialog As New ColorDialog
        ' The swatch's background colour stores the chosen foreground colour, so the dialog starts
        ' from it.
        CDialog.Color = ForeColorTB.BackColor
        If CDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ForeColorTB.BackColor = CDialog.Color
        End If
    End Sub
End Class
