Option Strict On
Option Explicit On 

Imports System.Data.SqlClient

''' <summary>
''' Holds one SQL Server connection and data adapters for the Issues and IssueHistory tables, all
''' built in InitializeComponent from the "conn.ConnectionString" app setting. GetIssueData fills a
''' typed set through daIssues, and UpdateIssueData saves changes through the same adapter. Its
''' update and delete statements compare every original column, so a row changed elsewhere matches
''' nothing. Each save first replaces m_conflictData, then daIssues raises RowUpdated per row. The
''' handler copies failed rows into that set, which is returned to the caller.
''' </summary>
Public Class DataLayer
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' Rows that failed during the latest UpdateIssueData call, in Added state; empty when every
    ''' row saved.
    ''' </summary>
    Private m_conflictData As Issues_IssueHistory

    Private components As System.ComponentModel.IContainer

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' Runs this class's constructor first, so the adapters exist before the container
        ' takes the component.
        MyClass.New()

        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents daIssues As System.Data.SqlClient.SqlDataAdapter
    Friend WithEvents daIssueHistory As System.Data.SqlClient.SqlDataAdapter
    Friend WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlSelectCommand2 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlInsertCommand2 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlUpdateCommand2 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlDeleteCommand2 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Every command shares this connection, and the adapters open and close it around each Fill or
    ''' Update.
    ''' </summary>
    Friend WithEvents conn As System.Data.SqlClient.SqlConnection
    Friend WithEvents SqlDeleteCommand3 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlSelectCommand3 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlUpdateCommand3 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlInsertCommand3 As System.Data.SqlClient.SqlCommand

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim configurationAppSettings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader
        Me.conn = New System.Data.SqlClient.SqlConnection
        Me.daIssues = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlDeleteCommand3 = New System.Data.SqlClient.SqlCommand
        Me.SqlInsertCommand3 = New System.Data.SqlClient.SqlCommand
        Me.SqlSelectCommand3 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand3 = New System.Data.SqlClient.SqlCommand
        Me.daIssueHistory = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlDeleteCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlInsertCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlSelectCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
        '
        'conn
        '
        Me.conn.ConnectionString = CType(configurationAppSettings.GetValue("conn.ConnectionString", GetType(System.String)), String)
        '
        'daIssues
        '
        Me.daIssues.DeleteCommand = Me.SqlDeleteCommand3
        Me.daIssues.InsertCommand = Me.SqlInsertCommand3
        Me.daIssues.SelectCommand = Me.SqlSelectCommand3
        Me.daIssues.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Issues", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("IssueID", "IssueID"), New System.Data.Common.DataColumnMapping("StafferID", "StafferID"), New System.Data.Common.DataColumnMapping("IssueTypeID", "IssueTypeID"), New System.Data.Common.DataColumnMapping("Title", "Title"), New System.Data.Common.DataColumnMapping("Description", "Description"), New System.Data.Common.DataColumnMapping("DateOpened", "DateOpened"), New System.Data.Common.DataColumnMapping("DateClosed", "DateClosed"), New System.Data.Common.DataColumnMapping("IsOpen", "IsOpen"), New System.Data.Common.DataColumnMapping("DateModified", "DateModified")})})
        Me.daIssues.UpdateCommand = Me.SqlUpdateCommand3
        '
        'SqlDeleteCommand3
        '
        Me.SqlDeleteCommand3.CommandText = "DELETE FROM Issues WHERE (IssueID = @Original_IssueID) AND (DateClosed = @Origina" & _
        "l_DateClosed OR @Original_DateClosed IS NULL AND DateClosed IS NULL) AND (DateMo" & _
        "dified = @Original_DateModified OR @Original_DateModified IS NULL AND DateModifi" & _
        "ed IS NULL) AND (DateOpened = @Original_DateOpened) AND (Description = @Origina" & _
        "l_Description) AND (IsOpen = @Original_IsOpen) AND (IssueTypeID = @Original_Issu" & _
        "eTypeID) AND (StafferID = @Original_StafferID) AND (Title = @Original_Title)"
        Me.SqlDeleteCommand3.Connection = Me.conn
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateClosed", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateClosed", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateModified", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateModified", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateOpened", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateOpened", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Description", System.Data.SqlDbType.NVarChar, 2000, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Description", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IsOpen", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IsOpen", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueTypeID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueTypeID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StafferID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StafferID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Title", System.Data.SqlDbType.NVarChar, 100, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Title", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlInsertCommand3
        '
        Me.SqlInsertCommand3.CommandText = "INSERT INTO Issues(StafferID, IssueTypeID, Title, Description, DateOpened, DateC" & _
        "losed, IsOpen, DateModified) VALUES (@StafferID, @IssueTypeID, @Title, @Descript" & _
        "ion, @DateOpened, @DateClosed, @IsOpen, @DateModified); SELECT IssueID, StafferI" & _
        "D, IssueTypeID, Title, Description, DateOpened, DateClosed, IsOpen, DateModified" & _
        " FROM Issues WHERE (IssueID = @@IDENTITY)"
        Me.SqlInsertCommand3.Connection = Me.conn
        Me.SqlInsertCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StafferID", System.Data.SqlDbType.Int, 4, "StafferID"))
        Me.SqlInsertCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueTypeID", System.Data.SqlDbType.Int, 4, "IssueTypeID"))
        Me.SqlInsertCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Title", System.Data.SqlDbType.NVarChar, 100, "Title"))
        Me.SqlInsertCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Description", System.Data.SqlDbType.NVarChar, 2000, "Description"))
        Me.SqlInsertCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateOpened", System.Data.SqlDbType.DateTime, 8, "DateOpened"))
        Me.SqlInsertCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateClosed", System.Data.SqlDbType.DateTime, 8, "DateClosed"))
        Me.SqlInsertCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IsOpen", System.Data.SqlDbType.Bit, 1, "IsOpen"))
        Me.SqlInsertCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateModified", System.Data.SqlDbType.DateTime, 8, "DateModified"))
        '
        'SqlSelectCommand3
        '
        Me.SqlSelectCommand3.CommandText = "SELECT IssueID, StafferID, IssueTypeID, Title, Description, DateOpened, DateClose" & _
        "d, IsOpen, DateModified FROM Issues"
        Me.SqlSelectCommand3.Connection = Me.conn
        '
        'SqlUpdateCommand3
        '
        Me.SqlUpdateCommand3.CommandText = "UPDATE Issues SET StafferID = @StafferID, IssueTypeID = @IssueTypeID, Title = @Ti" & _
        "tle, Description = @Description, DateOpened = @DateOpened, DateClosed = @DateClo" & _
        "sed, IsOpen = @IsOpen, DateModified = @DateModified WHERE (IssueID = @Original_I" & _
        "ssueID) AND (DateClosed = @Original_DateClosed OR @Original_DateClosed IS NULL A" & _
        "ND DateClosed IS NULL) AND (DateModified = @Original_DateModified OR @Original_D" & _
        "ateModified IS NULL AND DateModified IS NULL) AND (DateOpened = @Original_DateOp" & _
        "ened) AND (Description = @Original_Description) AND (IsOpen = @Original_IsOpen) " & _
        "AND (IssueTypeID = @Original_IssueTypeID) AND (StafferID = @Original_StafferID) " & _
        "AND (Title = @Original_Title); SELECT IssueID, StafferID, IssueTypeID, Title, Des" & _
        "cription, DateOpened, DateClosed, IsOpen, DateModified FROM Issues WHERE (IssueID" & _
        " = @IssueID)"
        Me.SqlUpdateCommand3.Connection = Me.conn
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StafferID", System.Data.SqlDbType.Int, 4, "StafferID"))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueTypeID", System.Data.SqlDbType.Int, 4, "IssueTypeID"))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Title", System.Data.SqlDbType.NVarChar, 100, "Title"))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Description", System.Data.SqlDbType.NVarChar, 2000, "Description"))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateOpened", System.Data.SqlDbType.DateTime, 8, "DateOpened"))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateClosed", System.Data.SqlDbType.DateTime, 8, "DateClosed"))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IsOpen", System.Data.SqlDbType.Bit, 1, "IsOpen"))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateModified", System.Data.SqlDbType.DateTime, 8, "DateModified"))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateClosed", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateClosed", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateModified", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateModified", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateOpened", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateOpened", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Description", System.Data.SqlDbType.NVarChar, 2000, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Description", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IsOpen", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IsOpen", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueTypeID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueTypeID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StafferID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StafferID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Title", System.Data.SqlDbType.NVarChar, 100, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Title", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand3.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueID", System.Data.SqlDbType.Int, 4, "IssueID"))
        '
        'daIssueHistory
        '
        Me.daIssueHistory.DeleteCommand = Me.SqlDeleteCommand2
        Me.daIssueHistory.InsertCommand = Me.SqlInsertCommand2
        Me.daIssueHistory.SelectCommand = Me.SqlSelectCommand2
        Me.daIssueHistory.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "IssueHistory", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("IssueHistoryID", "IssueHistoryID"), New System.Data.Common.DataColumnMapping("StafferID", "StafferID"), New System.Data.Common.DataColumnMapping("IssueID", "IssueID"), New System.Data.Common.DataColumnMapping("Comment", "Comment"), New System.Data.Common.DataColumnMapping("DateCreated", "DateCreated")})})
        Me.daIssueHistory.UpdateCommand = Me.SqlUpdateCommand2
        '
        'SqlDeleteCommand2
        '
        Me.SqlDeleteCommand2.CommandText = "DELETE FROM IssueHistory WHERE (IssueHistoryID = @Original_IssueHistoryID) AND (C" & _
        "omment = @Original_Comment) AND (DateCreated = @Original_DateCreated) AND (Issue" & _
        "ID = @Original_IssueID) AND (StafferID = @Original_StafferID)"
        Me.SqlDeleteCommand2.Connection = Me.conn
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueHistoryID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueHistoryID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Comment", System.Data.SqlDbType.NVarChar, 3000, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Comment", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateCreated", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateCreated", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StafferID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StafferID", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlInsertCommand2
        '
        Me.SqlInsertCommand2.CommandText = "INSERT INTO IssueHistory(StafferID, IssueID, Comment, DateCreated) VALUES (@Staff" & _
        "erID, @IssueID, @Comment, @DateCreated); SELECT IssueHistoryID, StafferID, Issue" & _
        "ID, Comment, DateCreated FROM IssueHistory WHERE (IssueHistoryID = @@IDENTITY)"
        Me.SqlInsertCommand2.Connection = Me.conn
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StafferID", System.Data.SqlDbType.Int, 4, "StafferID"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueID", System.Data.SqlDbType.Int, 4, "IssueID"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Comment", System.Data.SqlDbType.NVarChar, 3000, "Comment"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateCreated", System.Data.SqlDbType.DateTime, 8, "DateCreated"))
        '
        'SqlSelectCommand2
        '
        Me.SqlSelectCommand2.CommandText = "SELECT IssueHistoryID, StafferID, IssueID, Comment, DateCreated FROM IssueHistory"
        Me.SqlSelectCommand2.Connection = Me.conn
        '
        'SqlUpdateCommand2
        '
        Me.SqlUpdateCommand2.CommandText = "UPDATE IssueHistory SET StafferID = @StafferID, IssueID = @IssueID, Comment = @Co" & _
        "mment, DateCreated = @DateCreated WHERE (IssueHistoryID = @Original_IssueHistoryI" & _
        "D) AND (Comment = @Original_Comment) AND (DateCreated = @Original_DateCreated) A" & _
        "ND (IssueID = @Original_IssueID) AND (StafferID = @Original_StafferID); SELECT Is" & _
        "sueHistoryID, StafferID, IssueID, Comment, DateCreated FROM IssueHistory WHERE (I" & _
        "ssueHistoryID = @IssueHistoryID)"
        Me.SqlUpdateCommand2.Connection = Me.conn
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StafferID", System.Data.SqlDbType.Int, 4, "StafferID"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueID", System.Data.SqlDbType.Int, 4, "IssueID"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Comment", System.Data.SqlDbType.NVarChar, 3000, "Comment"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateCreated", System.Data.SqlDbType.DateTime, 8, "DateCreated"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueHistoryID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueHistoryID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Comment", System.Data.SqlDbType.NVarChar, 3000, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Comment", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateCreated", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateCreated", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StafferID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StafferID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueHistoryID", System.Data.SqlDbType.Int, 4, "IssueHistoryID"))
        '
        'SqlDeleteCommand1
        '
        Me.SqlDeleteCommand1.CommandText = "DELETE FROM Issues WHERE (IssueID = @Original_IssueID) AND (DateClosed = @Origina" & _
        "l_DateClosed OR @Original_DateClosed IS NULL AND DateClosed IS NULL) AND (DateMo" & _
        "dified = @Original_DateModified OR @Original_DateModified IS NULL AND DateModifi" & _
        "ed IS NULL) AND (DateOpened = @Original_DateOpened) AND (Description = @Origina" & _
        "l_Description) AND (IsOpen = @Original_IsOpen) AND (IssueTypeID = @Original_Issu" & _
        "eTypeID) AND (StafferID = @Original_StafferID) AND (Title = @Original_Title)"
        Me.SqlDeleteCommand1.Connection = Me.conn
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateClosed", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateClosed", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateModified", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateModified", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateOpened", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateOpened", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Description", System.Data.SqlDbType.NVarChar, 2000, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Description", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IsOpen", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IsOpen", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueTypeID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueTypeID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StafferID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StafferID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Title", System.Data.SqlDbType.NVarChar, 100, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Title", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlUpdateCommand1
        '
        Me.SqlUpdateCommand1.CommandText = "UPDATE Issues SET StafferID = @StafferID, IssueTypeID = @IssueTypeID, Title = @Ti" & _
        "tle, Description = @Description, DateOpened = @DateOpened, DateClosed = @DateClo" & _
        "sed, IsOpen = @IsOpen, DateModified = @DateModified WHERE (IssueID = @Original_I" & _
        "ssueID) AND (DateClosed = @Original_DateClosed OR @Original_DateClosed IS NULL A" & _
        "ND DateClosed IS NULL) AND (DateModified = @Original_DateModified OR @Original_D" & _
        "ateModified IS NULL AND DateModified IS NULL) AND (DateOpened = @Original_DateOp" & _
        "ened) AND (Description = @Original_Description) AND (IsOpen = @Original_IsOpen) " & _
        "AND (IssueTypeID = @Original_IssueTypeID) AND (StafferID = @Original_StafferID) " & _
        "AND (Title = @Original_Title); SELECT IssueID, StafferID, IssueTypeID, Title, Des" & _
        "cription, DateOpened, DateClosed, IsOpen, DateModified FROM Issues WHERE (IssueID" & _
        " = @IssueID)"
        Me.SqlUpdateCommand1.Connection = Me.conn
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StafferID", System.Data.SqlDbType.Int, 4, "StafferID"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueTypeID", System.Data.SqlDbType.Int, 4, "IssueTypeID"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Title", System.Data.SqlDbType.NVarChar, 100, "Title"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Description", System.Data.SqlDbType.NVarChar, 2000, "Description"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateOpened", System.Data.SqlDbType.DateTime, 8, "DateOpened"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateClosed", System.Data.SqlDbType.DateTime, 8, "DateClosed"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IsOpen", System.Data.SqlDbType.Bit, 1, "IsOpen"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateModified", System.Data.SqlDbType.DateTime, 8, "DateModified"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateClosed", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateClosed", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateModified", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateModified", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DateOpened", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DateOpened", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Description", System.Data.SqlDbType.NVarChar, 2000, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Description", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IsOpen", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IsOpen", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_IssueTypeID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "IssueTypeID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StafferID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StafferID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Title", System.Data.SqlDbType.NVarChar, 100, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Title", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueID", System.Data.SqlDbType.Int, 4, "IssueID"))
        '
        'SqlInsertCommand1
        '
        Me.SqlInsertCommand1.CommandText = "INSERT INTO Issues(StafferID, IssueTypeID, Title, Description, DateOpened, DateC" & _
        "losed, IsOpen, DateModified) VALUES (@StafferID, @IssueTypeID, @Title, @Descript" & _
        "ion, @DateOpened, @DateClosed, @IsOpen, @DateModified); SELECT IssueID, StafferI" & _
        "D, IssueTypeID, Title, Description, DateOpened, DateClosed, IsOpen, DateModified" & _
        " FROM Issues WHERE (IssueID = @@IDENTITY)"
        Me.SqlInsertCommand1.Connection = Me.conn
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StafferID", System.Data.SqlDbType.Int, 4, "StafferID"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IssueTypeID", System.Data.SqlDbType.Int, 4, "IssueTypeID"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Title", System.Data.SqlDbType.NVarChar, 100, "Title"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Description", System.Data.SqlDbType.NVarChar, 2000, "Description"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateOpened", System.Data.SqlDbType.DateTime, 8, "DateOpened"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateClosed", System.Data.SqlDbType.DateTime, 8, "DateClosed"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IsOpen", System.Data.SqlDbType.Bit, 1, "IsOpen"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DateModified", System.Data.SqlDbType.DateTime, 8, "DateModified"))
        '
        'SqlSelectCommand1
        '
        Me.SqlSelectCommand1.CommandText = "SELECT IssueID, StafferID, IssueTypeID, Title, Description, DateOpened, DateClose" & _
        "d, IsOpen, DateModified FROM Issues"
        Me.SqlSelectCommand1.Connection = Me.conn

    End Sub

#Region " Methods that use the adapter "

    ''' <summary>
    ''' Rows land in data.Issues through the "Table" to "Issues" mapping. A failure is shown in a
    ''' message box and not rethrown, so the caller may get an empty or partly filled set.
    ''' </summary>
    Public Sub GetIssueData(ByRef data As Issues_IssueHistory)
        Try
            daIssues.Fill(data)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The changes must hold an "Issues" table. The returned set contains only failed rows, so a
    ''' count of zero means the save fully succeeded.
    ''' </summary>
    Public Function UpdateIssueData(ByVal changes As DataSet) As Issues_IssueHistory

        ' A fresh set per call keeps conflicts from carrying over between saves. The
        ' RowUpdated handler writes into it, so it must exist before Update runs.
        m_conflictData = New Issues_IssueHistory

        ' GetChanges gives Nothing when there is nothing to save. Other failures reach the caller.
        If Not changes Is Nothing Then daIssues.Update(changes, "Issues")

        Return m_conflictData

    End Function

#End Region

#Region " Conflict Info "

    Private Sub daIssues_RowUpdated(ByVal sender As Object, _
                                    ByVal e As System.Data.SqlClient.SqlRowUpdatedEventArgs) _
                                    Handles daIssues.RowUpdated

        ' A row whose WHERE matches nothing, because another user changed a compared column,
        ' arrives here as ErrorsOccurred, as do other row errors.
        If e.Status = UpdateStatus.ErrorsOccurred Then

            ' ItemArray holds the row's current values, so the conflict set shows what the
            ' caller tried to save. A deleted row has none: its original values stand in.
            If e.Row.RowState = DataRowState.Deleted Then
                m_conflictData.Issues.ImportRow(e.Row)
                ' RejectChanges returns the copy to Unchanged with its original values, and
                ' SetAdded then marks it Added. Conflict rows from both branches thus share one
                ' state.
                With m_conflictData.Issues.Rows(m_conflictData.Issues.Rows.Count - 1)
                    .RejectChanges()
                    .SetAdded()
                End With
            Else
                ' Rows.Add takes the values by column position, which matches because both rows
                ' come from the same typed Issues table.
                m_conflictData.Issues.Rows.Add(e.Row.ItemArray)
            End If
            ' Continue makes the adapter go on with the remaining rows instead of throwing for
            ' this one.
            e.Status = UpdateStatus.Continue

        End If

    End Sub
#End Region

End Class
