''' <summary>
''' Shows the assembly's product name and version when the box loads, and closes itself on OK.
''' </summary>
Public Class AboutBox1

    Private Sub AboutBox1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Name and version come from the assembly.
        lblProductName.Text = My.Application.Info.ProductName
        ' Version.ToString joins the defined parts of the assembly version with dots.
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString
    End Sub

    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
