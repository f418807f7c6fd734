' Typed DataSet over the Issues table that DataLayer's daIssues fills and updates.
<System.ComponentModel.DesignerCategory("code")> _
Public Class Issues_IssueHistory
    Inherits DataSet

    ''' <summary>
    ''' The Issues table is made here, so each new set starts with one empty Issues table holding
    ''' its columns and key.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.DataSetName = "Issues_IssueHistory"
        Me.Tables.Add(New IssuesDataTable)
    End Sub

    ' Looked up by name, so the sets that Clone and GetChanges make answer too.
    Public ReadOnly Property Issues() As IssuesDataTable
        Get
            ' A set with no Issues table gives Nothing here, and one whose Issues table is a plain
            ' DataTable throws InvalidCastException.
            Return CType(Me.Tables("Issues"), IssuesDataTable)
        End Get
    End Property

    Public Class IssuesDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Issues")
            Dim columnIssueID As DataColumn = Me.Columns.Add("IssueID", GetType(Integer))
            ' Seed and step -1: a new row never takes an ID that the database uses.
            columnIssueID.AutoIncrement = True
            columnIssueID.AutoIncrementSeed = -1
            columnIssueID.AutoIncrementStep = -1
            Me.Columns.Add("StafferID", GetType(Integer))
            Me.Columns.Add("IssueTypeID", GetType(Integer))
            ' MaxLength is checked whenever a value is set, so a Title over 100 characters or a
            ' Description over 2000 throws ArgumentException.
            Me.Columns.Add("Title", GetType(String)).MaxLength = 100
            Me.Columns.Add("Description", GetType(String)).MaxLength = 2000
            Me.Columns.Add("DateOpened", GetType(DateTime))
            Me.Columns.Add("DateClosed", GetType(DateTime))
            Me.Columns.Add("IsOpen", GetType(Boolean))
            Me.Columns.Add("DateModified", GetType(DateTime))
            ' The key lets Rows.Find(id) look rows up, and adding a row whose IssueID is already
            ' present throws ConstraintException.
            Me.PrimaryKey = New DataColumn() {columnIssueID}
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As IssuesRow
            Get
                Return CType(Me.Rows(index), IssuesRow)
            End Get
        End Property

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' Each row the table builds, by NewRow, Rows.Add(values) or a fill, is made here,
            ' which is why the casts to IssuesRow hold.
            Return New IssuesRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(IssuesRow)
        End Function
    End Class

    Public Class IssuesRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public ReadOnly Property IssueID() As Integer
            Get
                ' Reads the current version, so on a row in Deleted state this throws
                ' DeletedRowInaccessibleException.
                Return CType(Me("IssueID"), Integer)
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                ' A DBNull Title cannot convert to String and throws InvalidCastException, and
                ' Description does the same.
                Return CType(Me("Title"), String)
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return CType(Me("Description"), String)
            End Get
        End Property
    End Class
End Class
