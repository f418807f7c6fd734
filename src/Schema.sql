CREATE TABLE Issues (
    IssueID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    StafferID int NOT NULL,
    IssueTypeID int NOT NULL,
    Title nvarchar(100) NOT NULL,
    Description nvarchar(2000) NOT NULL,
    DateOpened datetime NOT NULL,
    DateClosed datetime NULL,
    IsOpen bit NOT NULL,
    DateModified datetime NULL
);
