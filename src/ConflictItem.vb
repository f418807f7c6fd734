' One conflict: the row that the user tried to save and the database's current copy of it,
' which is Nothing when the issue is no longer in the database.
Public Class ConflictItem

    Private m_userRow As Issues_IssueHistory.IssuesRow
    Private m_serverRow As Issues_IssueHistory.IssuesRow

    Public Sub New(ByVal userRow As Issues_IssueHistory.IssuesRow, ByVal serverRow As Issues_IssueHistory.IssuesRow)
        m_userRow = userRow
        m_serverRow = serverRow
    End Sub

    Public ReadOnly Property UserRow() As Issues_IssueHistory.IssuesRow
        Get
            Return m_userRow
        End Get
    End Property

    Public ReadOnly Property ServerRow() As Issues_IssueHistory.IssuesRow
        Get
            Return m_serverRow
        End Get
    End Property

    ' Writes the user's values into the database's copy, which turns Modified so that the next
    ' update saves them.
    Public Sub KeepUserVersion()
        For Each oColumn As DataColumn In m_serverRow.Table.Columns
            If oColumn.ColumnName <> "IssueID" Then
                m_serverRow(oColumn.ColumnName) = m_userRow(oColumn.ColumnName)
            End If
        Next
    End Sub

End Class
