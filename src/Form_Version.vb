''' <summary>
''' Shows the running assembly's version in the version label as the form loads.
''' </summary>
Public Class Form_Version

    Private Sub Form_Version_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lbl_Version.Text = "バージョン " & My.Application.Info.Version.ToString
    End Sub

End Class
