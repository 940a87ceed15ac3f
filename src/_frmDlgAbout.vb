Public Class 四frmDlgAbout
    ''' <summary>
    ''' Shows the program's title, version, copyright and description, modal on the owner; OK closes
    ''' it.
    ''' </summary>
    Friend Function AboutBoxShow(ByVal rOwner As Form) As Boolean
        With My.Application.Info
            Me.Text = .Title & " について"
            lblTitle.Text = .Title
            lblVersion.Text = "バージョン " & .Version.ToString
            lblCopyright.Text = .Copyright
            txtDescription.Text = .Description
        End With
        Me.Icon = rOwner.Icon
        Me.ShowDialog(rOwner)
        Return True
    End Function
End Class
