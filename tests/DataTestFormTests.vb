' The form as a user drives it against the stand-in: edits through the grid's DataSource, clicks
' Sync, and answers a conflict dialog with its own buttons.
Public Class DataTestFormTests

    Private Shared Sub Edit(ByVal form As DataTestForm, ByVal id As Integer, ByVal title As String)
        ' Writes into the DataSet the grid is bound to; an ID missing from it makes Find give
        ' Nothing and this line throw NullReferenceException.
        CType(form.DataGrid1.DataSource, DataSet).Tables("Issues").Rows.Find(id)("Title") = title
    End Sub

    ' Clicks Sync; returns Nothing when no dialog opened, else the user's and the database's title
    ' that it showed, after clicking the button that keeps the user's or the database's version.
    Private Shared Function Sync(ByVal form As DataTestForm, ByVal keepUser As Boolean) As String()
        Dim shown() As String = Nothing
        Dim oTimer As New Timer
        oTimer.Interval = 50
        ' The tick runs on the UI thread while SyncButton's click is still running, which needs
        ' the dialog's own message loop; it stops the timer so the dialog is answered once, and
        ' reads both titles before the click closes it.
        AddHandler oTimer.Tick, Sub()
                                    For Each oOpen As Form In Application.OpenForms
                                        Dim oDialog As ResolveConflictForm = TryCast(oOpen, ResolveConflictForm)
                                        If oDialog IsNot Nothing Then
                                            oTimer.Stop()
                                            shown = New String() {oDialog.UserTitleText.Text, oDialog.ServerTitleText.Text}
                                            If keepUser Then oDialog.KeepUserButton.PerformClick() Else oDialog.KeepServerButton.PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        form.SyncButton.PerformClick()
        ' Disposing stops the timer, so no tick from this sync can reach a later test.
        oTimer.Dispose()
        Return shown
    End Function

    <Fact>
    Public Sub TwoEditsSyncedOneAfterTheOtherAreSavedWithoutADialog()
        Dim first As Integer = DataLayerTests.AddIssue("Form A")
        Dim second As Integer = DataLayerTests.AddIssue("Form B")
        Using oForm As New DataTestForm
            oForm.Show()
            Edit(oForm, first, "Form A edited")
            ' Expected to open no dialog, so after the first save the form's copy must not
            ' conflict with the database.
            Assert.Null(Sync(oForm, True))
            Edit(oForm, second, "Form B edited")
            Assert.Null(Sync(oForm, True))
        End Using
        Dim oData As Issues_IssueHistory = DataLayerTests.Loaded()
        Assert.Equal("Form A edited", DataLayerTests.Find(oData, first).Title)
        Assert.Equal("Form B edited", DataLayerTests.Find(oData, second).Title)
    End Sub

    <Fact>
    Public Sub KeepingTheUsersVersionOfAConflictSavesIt()
        Dim id As Integer = DataLayerTests.AddIssue("Form conflict mine")
        Using oForm As New DataTestForm
            oForm.Show()
            ' The other user saves after the form is shown, leaving the form's copy of the row
            ' with the old title.
            DataLayerTests.SaveAsAnotherUser(id, "Other user's title")
            Edit(oForm, id, "My title")
            ' The dialog shows the user's title first and the database's second, and keeping the
            ' user's version is expected to save it before Sync returns.
            Assert.Equal(New String() {"My title", "Other user's title"}, Sync(oForm, True))
            Assert.Equal("My title", DataLayerTests.Find(DataLayerTests.Loaded(), id).Title)
            ' Syncing again opens no dialog, since the database now holds what the form holds.
            Assert.Null(Sync(oForm, True))
        End Using
    End Sub

    <Fact>
    Public Sub KeepingTheDatabasesVersionOfAConflictLeavesIt()
        Dim id As Integer = DataLayerTests.AddIssue("Form conflict theirs")
        Using oForm As New DataTestForm
            oForm.Show()
            DataLayerTests.SaveAsAnotherUser(id, "Other user's title")
            Edit(oForm, id, "My title")
            Assert.Equal(New String() {"My title", "Other user's title"}, Sync(oForm, False))
            ' Choosing the database's version is expected to leave nothing that conflicts, so a
            ' second Sync opens no dialog either.
            Assert.Null(Sync(oForm, False))
        End Using
        ' The other user's title survives both syncs.
        Assert.Equal("Other user's title", DataLayerTests.Find(DataLayerTests.Loaded(), id).Title)
    End Sub

End Class
