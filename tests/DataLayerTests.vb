' Loading, saving and conflicts through DataLayer against the SQL Server stand-in, on the form's
' typed DataSet.
Public Class DataLayerTests

    ' Saves a new issue through DataLayer's INSERT and returns the ID that the database gave it.
    Friend Shared Function AddIssue(ByVal title As String) As Integer
        Dim oData As New Issues_IssueHistory
        ' Nothing in the IssueID slot makes the auto-increment column give its next value, -1 in
        ' this fresh set; 890 ms is exactly 267 of datetime's 1/300-second ticks, so the time
        ' comes back unchanged.
        oData.Issues.Rows.Add(New Object() {Nothing, 1, 1, title, "About " & title, New DateTime(2026, 3, 4, 5, 6, 7, 890), DBNull.Value, True, DBNull.Value})
        ' GetChanges copies the Added row into a new set, and that copy is what UpdateIssueData is
        ' given and what the ID is read back from.
        Dim oChanges As DataSet = oData.GetChanges()
        Assert.False(New DataLayer().UpdateIssueData(oChanges).HasChanges())
        Return CInt(oChanges.Tables("Issues").Rows(0)("IssueID"))
    End Function

    ''' <summary>
    ''' A fresh set and DataLayer for each call, so the result shows what the database holds at that
    ''' moment.
    ''' </summary>
    Friend Shared Function Loaded() As Issues_IssueHistory
        Dim oData As New Issues_IssueHistory
        Dim oDataLayer As New DataLayer
        oDataLayer.GetIssueData(oData)
        Return oData
    End Function

    ''' <summary>
    ''' Saves through a copy of its own, so any set loaded earlier still holds the old values; this
    ''' is how the tests make a conflict.
    ''' </summary>
    Friend Shared Sub SaveAsAnotherUser(ByVal id As Integer, ByVal title As String)
        Dim oData As Issues_IssueHistory = Loaded()
        Find(oData, id)("Title") = title
        Assert.False(New DataLayer().UpdateIssueData(oData.GetChanges()).HasChanges())
    End Sub

    Friend Shared Function Find(ByVal data As Issues_IssueHistory, ByVal id As Integer) As Issues_IssueHistory.IssuesRow
        Return CType(data.Issues.Rows.Find(id), Issues_IssueHistory.IssuesRow)
    End Function

    <Fact>
    Public Sub GetIssueDataFillsTheIssuesInTheDatabase()
        Dim first As Integer = AddIssue("Fill one")
        Dim second As Integer = AddIssue("Fill two")
        ' Both IDs are expected to come from the database rather than the table's negative ones,
        ' with a later insert getting a larger one.
        Assert.True(first > 0 AndAlso second > first)
        Dim oRow As Issues_IssueHistory.IssuesRow = Find(Loaded(), second)
        Assert.Equal(New Object() {second, 1, 1, "Fill two", "About Fill two", New DateTime(2026, 3, 4, 5, 6, 7, 890), DBNull.Value, True, DBNull.Value}, oRow.ItemArray)
        Assert.Equal("Fill one", Find(Loaded(), first).Title)
    End Sub

    <Fact>
    Public Sub AnEditSavedByUpdateIssueDataIsWhatTheDatabaseHolds()
        Dim id As Integer = AddIssue("Before edit")
        Dim oData As Issues_IssueHistory = Loaded()
        Find(oData, id)("Description") = "After edit"
        Assert.False(New DataLayer().UpdateIssueData(oData.GetChanges()).HasChanges())
        Assert.Equal("After edit", Find(Loaded(), id).Description)
    End Sub

    <Fact>
    Public Sub AnEditOfAnIssueThatAnotherUserSavedComesBackAsAConflict()
        Dim id As Integer = AddIssue("Contested")
        ' Loaded before the other user's save, so this copy's Original title is still Contested.
        Dim oSecondUser As Issues_IssueHistory = Loaded()
        SaveAsAnotherUser(id, "First user's title")

        Find(oSecondUser, id)("Title") = "Second user's title"
        Dim oConflicts As Issues_IssueHistory = New DataLayer().UpdateIssueData(oSecondUser.GetChanges())
        Assert.Equal(1, oConflicts.Issues.Rows.Count)
        Assert.Equal(id, oConflicts.Issues(0).IssueID)
        Assert.Equal("Second user's title", oConflicts.Issues(0).Title)
        Assert.Equal("First user's title", Find(Loaded(), id).Title)
    End Sub

    <Fact>
    Public Sub ADeleteOfAnIssueThatAnotherUserSavedComesBackAsAConflictAndTheRestIsSaved()
        Dim deleted As Integer = AddIssue("Deleted here")
        Dim edited As Integer = AddIssue("Edited here")
        Dim oData As Issues_IssueHistory = Loaded()
        SaveAsAnotherUser(deleted, "Kept there")

        Find(oData, deleted).Delete()
        Find(oData, edited)("Title") = "Saved beside the delete"
        ' One call carries both the delete and the edit; only the delete conflicts, and the edit
        ' is still expected to be saved.
        Dim oConflicts As Issues_IssueHistory = New DataLayer().UpdateIssueData(oData.GetChanges())
        Assert.Equal(1, oConflicts.Issues.Rows.Count)
        Assert.Equal(deleted, oConflicts.Issues(0).IssueID)
        ' The conflict row carries the values this user loaded, not the title the other user
        ' saved.
        Assert.Equal("Deleted here", oConflicts.Issues(0).Title)
        Assert.Equal("Kept there", Find(Loaded(), deleted).Title)
        Assert.Equal("Saved beside the delete", Find(Loaded(), edited).Title)
    End Sub

    <Fact>
    Public Sub AFailedLoadIsShownAndAFailedSaveThrows()
        Dim oDataLayer As New DataLayer
        ' A DataSet with no Issues table is expected to be refused with InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(Sub() oDataLayer.UpdateIssueData(New DataSet))
        ' Port 1 on the loopback address with a two-second timeout, where the test expects the
        ' next load to fail quickly.
        oDataLayer.conn.ConnectionString = New SqlClient.SqlConnectionStringBuilder(oDataLayer.conn.ConnectionString) With {.DataSource = "127.0.0.1,1", .ConnectTimeout = 2}.ConnectionString
        Dim shown As Boolean = False
        ' A Windows Forms timer ticks only through the message loop, so while GetIssueData shows a
        ' modal form the tick closes it and records that one opened; with no form, shown stays
        ' False.
        Using oTimer As New Timer
            oTimer.Interval = 50
            AddHandler oTimer.Tick, Sub()
                                        For Each oOpen As Form In Application.OpenForms
                                            shown = True
                                            oOpen.Close()
                                            Exit For
                                        Next
                                    End Sub
            oTimer.Start()
            oDataLayer.GetIssueData(New Issues_IssueHistory)
        End Using
        Assert.True(shown)
    End Sub

    <Fact>
    Public Sub ASyncWithNothingEditedSavesNothing()
        Dim id As Integer = AddIssue("Untouched")
        Dim oData As Issues_IssueHistory = Loaded()
        ' GetChanges gives Nothing when nothing changed, and UpdateIssueData is expected to take
        ' that Nothing and report no changes.
        Assert.Null(oData.GetChanges())
        Assert.False(New DataLayer().UpdateIssueData(oData.GetChanges()).HasChanges())
        Assert.Equal("Untouched", Find(Loaded(), id).Title)
    End Sub

End Class
