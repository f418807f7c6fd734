' The rules of ConflictItem and ResolveConflictForm, settled through the dialog's own buttons.
Public Class ConflictTests

    ''' <summary>
    ''' One issue, ID 7, accepted so that its state is Unchanged and HasChanges stays False until
    ''' something writes to it.
    ''' </summary>
    Private Shared Function LoadedSet() As Issues_IssueHistory
        Dim oData As New Issues_IssueHistory
        oData.Issues.Rows.Add(New Object() {7, 1, 2, "Server title", "Server text", New DateTime(2026, 1, 2), DBNull.Value, True, DBNull.Value})
        oData.AcceptChanges()
        Return oData
    End Function

    ''' <summary>
    ''' The same ID 7 in a separate set, left Added, with StafferID, IssueTypeID, Title, Description
    ''' and IsOpen differing from LoadedSet's row.
    ''' </summary>
    Private Shared Function UserRow() As Issues_IssueHistory.IssuesRow
        Dim oConflicts As New Issues_IssueHistory
        oConflicts.Issues.Rows.Add(New Object() {7, 3, 4, "My title", "My text", New DateTime(2026, 1, 2), DBNull.Value, False, DBNull.Value})
        Return oConflicts.Issues(0)
    End Function

    Private Shared Sub Answer(ByVal conflict As ConflictItem, ByVal keepUser As Boolean)
        Using oForm As New ResolveConflictForm(conflict)
            ' Show comes first: PerformClick raises Click only on a button that can be selected,
            ' and no button on a hidden form can be.
            oForm.Show()
            If keepUser Then oForm.KeepUserButton.PerformClick() Else oForm.KeepServerButton.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub KeepingTheUsersVersionModifiesTheDatabaseCopyWithTheUsersValues()
        Dim oData As Issues_IssueHistory = LoadedSet()
        Answer(New ConflictItem(UserRow(), oData.Issues(0)), True)
        Dim oRow As Issues_IssueHistory.IssuesRow = oData.Issues(0)
        Assert.Equal(DataRowState.Modified, oRow.RowState)
        Assert.Equal(New Object() {7, 3, 4, "My title", "My text", New DateTime(2026, 1, 2), DBNull.Value, False, DBNull.Value}, oRow.ItemArray)
        ' The copy keeps its accepted values as the Original version, beside the user's values as
        ' Current.
        Assert.Equal("Server title", oRow("Title", DataRowVersion.Original))
    End Sub

    <Fact>
    Public Sub KeepingTheDatabasesVersionLeavesItUnchanged()
        Dim oData As Issues_IssueHistory = LoadedSet()
        Answer(New ConflictItem(UserRow(), oData.Issues(0)), False)
        Assert.False(oData.HasChanges())
        Assert.Equal("Server title", oData.Issues(0).Title)
    End Sub

    <Fact>
    Public Sub AConflictWhoseIssueIsGoneOffersOnlyToCloseAndChangesNothing()
        Dim oData As Issues_IssueHistory = LoadedSet()
        ' No row has ID 8, so Find gives Nothing and the conflict has no database row.
        Dim oConflict As New ConflictItem(UserRow(), CType(oData.Issues.Rows.Find(8), Issues_IssueHistory.IssuesRow))
        Using oForm As New ResolveConflictForm(oConflict)
            oForm.Show()
            Assert.False(oForm.KeepUserButton.Visible)
            Assert.Equal("This issue is no longer in the database.", oForm.ServerLabel.Text)
            oForm.KeepServerButton.PerformClick()
        End Using
        Assert.False(oData.HasChanges())
    End Sub

End Class
