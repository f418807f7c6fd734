''' <summary>
''' Shows the user's and the database's title and description side by side for one ConflictItem.
''' KeepUserButton copies the user's values, all but IssueID, into the database's row before
''' closing, while KeepServerButton only closes and leaves that row as it was.
''' </summary>
Public Class ResolveConflictForm

    Private m_conflictItem As ConflictItem

    Public Sub New(ByVal conflict As ConflictItem)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_conflictItem = conflict
        UserTitleText.Text = conflict.UserRow.Title
        UserDescriptionText.Text = conflict.UserRow.Description
        ' Hidden when there is no database row, since KeepUserVersion reads that row's table and
        ' would fail on Nothing.
        If conflict.ServerRow Is Nothing Then
            ServerLabel.Text = "This issue is no longer in the database."
            KeepUserButton.Visible = False
            KeepServerButton.Text = "Close"
        Else
            ServerTitleText.Text = conflict.ServerRow.Title
            ServerDescriptionText.Text = conflict.ServerRow.Description
        End If
    End Sub

    Private Sub KeepUserButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeepUserButton.Click
        m_conflictItem.KeepUserVersion()
        Close()
    End Sub

    Private Sub KeepServerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeepServerButton.Click
        Close()
    End Sub
End Class
