-- The code library's database: users, code entries, the category tree that shows them, the entry
-- types and a usage log, with the stored procedures the add-in calls.
CREATE TABLE tbluser (
    User_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    WinDomain nvarchar(50) NOT NULL,
    WinUser nvarchar(50) NOT NULL,
    Email nvarchar(100) NULL,
    FirstName nvarchar(50) NULL,
    LastName nvarchar(50) NULL,
    NotifyEmail bit NOT NULL,
    NotifyNetSend bit NOT NULL
)
GO
CREATE TABLE lkpCodeEntryType (
    EntryTypeID int NOT NULL PRIMARY KEY,
    CodeEntryDescription nvarchar(50) NOT NULL
)
GO
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (0, 'Code Snippet');
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (1, 'Class');
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (2, 'Windows Form');
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (3, 'Config File');
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (4, 'HTML');
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (5, 'Text');
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (6, 'User Control');
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (7, 'StyleSheet');
INSERT INTO lkpCodeEntryType (EntryTypeID, CodeEntryDescription) VALUES (8, 'Component');
GO
CREATE TABLE tblCodeEntry (
    EntryID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ShortDesc nvarchar(255) NOT NULL,
    LongDesc nvarchar(max) NULL,
    CodeText nvarchar(max) NOT NULL,
    EntryTypeID int NOT NULL,
    UserID int NOT NULL,
    DateAdded datetime NOT NULL
)
GO
-- A row is a category (CodeEntryID null) or the tree node of a code entry; roots have ParentNodeID -1.
CREATE TABLE tblCodeCategory (
    CodeCategoryID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    DisplayCaption nvarchar(255) NOT NULL,
    IconID int NULL DEFAULT 0,
    ParentNodeID int NOT NULL,
    CodeEntryID int NULL
)
GO
CREATE TABLE tblCodeUsage (
    UsageID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    UserID int NOT NULL,
    CodeEntryID int NOT NULL,
    DateUsed datetime NOT NULL
)
GO
CREATE PROCEDURE proc_Inserttbluser @WinDomain nvarchar(50), @WinUser nvarchar(50), @Email nvarchar(100),
    @FirstName nvarchar(50), @LastName nvarchar(50), @NotifyEmail bit, @NotifyNetSend bit, @User_id int OUTPUT
AS
INSERT INTO tbluser (WinDomain, WinUser, Email, FirstName, LastName, NotifyEmail, NotifyNetSend)
VALUES (@WinDomain, @WinUser, @Email, @FirstName, @LastName, @NotifyEmail, @NotifyNetSend);
SET @User_id = SCOPE_IDENTITY();
GO
-- Ordered by id, so every parent comes before its children.
CREATE PROCEDURE proc_SelectCodeCategories
AS
SELECT ParentNodeID, DisplayCaption, CodeEntryID, CodeCategoryID, IconID FROM tblCodeCategory ORDER BY CodeCategoryID;
GO
CREATE PROCEDURE proc_AddCategoryEntry @CodeCategoryID int OUTPUT, @DisplayCaption nvarchar(255), @IconID int, @ParentNodeID int
AS
INSERT INTO tblCodeCategory (DisplayCaption, IconID, ParentNodeID) VALUES (@DisplayCaption, @IconID, @ParentNodeID);
SET @CodeCategoryID = SCOPE_IDENTITY();
GO
CREATE PROCEDURE proc_AddCodeCategoryEntry @CodeCategoryID int OUTPUT, @DisplayCaption nvarchar(255), @IconID int,
    @ParentNodeID int, @CodeEntryID int
AS
INSERT INTO tblCodeCategory (DisplayCaption, IconID, ParentNodeID, CodeEntryID) VALUES (@DisplayCaption, @IconID, @ParentNodeID, @CodeEntryID);
SET @CodeCategoryID = SCOPE_IDENTITY();
GO
CREATE PROCEDURE proc_AddCodeEntry @LongDesc nvarchar(max), @UserID int, @ShortDesc nvarchar(255), @EntryTypeID int,
    @CodeText nvarchar(max), @CodeEntryID int OUTPUT
AS
INSERT INTO tblCodeEntry (ShortDesc, LongDesc, CodeText, EntryTypeID, UserID, DateAdded)
VALUES (@ShortDesc, @LongDesc, @CodeText, @EntryTypeID, @UserID, GETDATE());
SET @CodeEntryID = SCOPE_IDENTITY();
GO
CREATE PROCEDURE proc_UpdateCodeEntry @CodeEntryID int, @LongDesc nvarchar(max), @UserID int, @ShortDesc nvarchar(255),
    @EntryTypeID int, @CodeText nvarchar(max), @DateAdded datetime
AS
UPDATE tblCodeEntry SET LongDesc = @LongDesc, UserID = @UserID, ShortDesc = @ShortDesc, EntryTypeID = @EntryTypeID,
    CodeText = @CodeText, DateAdded = @DateAdded
WHERE EntryID = @CodeEntryID;
GO
CREATE PROCEDURE proc_SelectCodeEntry @CodeEntryID int
AS
SELECT e.LongDesc, u.FirstName, u.LastName, e.DateAdded, t.CodeEntryDescription, e.CodeText, e.ShortDesc
FROM tblCodeEntry e
LEFT JOIN tbluser u ON u.User_ID = e.UserID
LEFT JOIN lkpCodeEntryType t ON t.EntryTypeID = e.EntryTypeID
WHERE e.EntryID = @CodeEntryID;
GO
CREATE PROCEDURE proc_DeleteCodeEntry @CodeEntryID int
AS
DELETE FROM tblCodeCategory WHERE CodeEntryID = @CodeEntryID;
DELETE FROM tblCodeEntry WHERE EntryID = @CodeEntryID;
GO
CREATE PROCEDURE proc_LogCodeUsage @UserID int, @CodeEntryID int
AS
INSERT INTO tblCodeUsage (UserID, CodeEntryID, DateUsed) VALUES (@UserID, @CodeEntryID, GETDATE());
GO
-- EntryID is the code entry's id; matches on the caption, the description or the code.
CREATE PROCEDURE proc_SearchCode @SearchText nvarchar(50)
AS
SELECT c.DisplayCaption, c.IconID, e.EntryID, e.DateAdded, u.FirstName, u.LastName
FROM tblCodeEntry e
INNER JOIN tblCodeCategory c ON c.CodeEntryID = e.EntryID
LEFT JOIN tbluser u ON u.User_ID = e.UserID
WHERE c.DisplayCaption LIKE '%' + @SearchText + '%' OR e.LongDesc LIKE '%' + @SearchText + '%'
    OR e.CodeText LIKE '%' + @SearchText + '%'
ORDER BY c.DisplayCaption;
GO
