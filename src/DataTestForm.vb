Public Class DataTestForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_conflictItem As ConflictItem

    Private Sub DataTestForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oDataLayer As New DataLayer
        oDataLayer.GetIssueData(Me.IssueData)
    End Sub

    Private Sub SyncButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyncButton.Click
        Dim oDataLayer As New DataLayer
        Dim oUpdateResultDS As Issues_IssueHistory

        Cursor = Cursors.WaitCursor
        ' GetChanges returns Nothing when there are no edits.
        oUpdateResultDS = oDataLayer.UpdateIssueData(Me.IssueData.GetChanges())
        ' UpdateIssueData saved a copy: reload so IssueData holds what the database now holds, every
        ' row Unchanged, and the Find below returns the database's current copy of a conflicting row.
        oDataLayer.GetIssueData(Me.IssueData)
        Cursor = Cursors.Default

        ' A returned dataset with changes is treated as the rows that hit a conflict; only the
        ' first one goes to the dialog.
        If Not oUpdateResultDS Is Nothing AndAlso oUpdateResultDS.HasChanges() Then
            Dim oRowWithConflict As Issues_IssueHistory.IssuesRow = oUpdateResultDS.Issues(0)
            Dim oServerVersionOfRow As Issues_IssueHistory.IssuesRow

            ' Find looks up by primary key and returns Nothing if the issue is no longer in the
            ' reloaded data.
            oServerVersionOfRow = CType(IssueData.Issues.Rows.Find(oRowWithConflict.IssueID), Issues_IssueHistory.IssuesRow)

            m_conflictItem = New ConflictItem(oRowWithConflict, oServerVersionOfRow)

            Dim oConflictForm As New ResolveConflictForm(m_conflictItem)

            oConflictForm.ShowDialog()

            If IssueData.HasChanges(DataRowState.Modified) Then
                If oDataLayer.UpdateIssueData(IssueData.GetChanges()).HasChanges() Then
                    MessageBox.Show("Your version of this issue could not be saved to the database.")
                End If
                oDataLayer.GetIssueData(Me.IssueData)
            End If
        End If
    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.Run(New DataTestForm)
    End Sub
End Class
