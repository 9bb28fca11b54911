-- CMSPro database for SQLite: schema and demo data.
-- Table and column names are exactly those of the XML definitions in 001_CMSPro/src/Business/*Definition.vb
-- (users: UsersDefinition.vb). Identity keys are INTEGER PRIMARY KEY AUTOINCREMENT; the other keys are supplied.
-- Foreign keys carry the names the definitions give them; SQLite enforces them only on connections that
-- run PRAGMA foreign_keys = ON.
-- Build a database with:  sqlite3 site/App_Data/CMSPro.db < site/App_Data/CMSPro.sql

PRAGMA foreign_keys = ON;

BEGIN TRANSACTION;

-- ============================== schema ==============================

CREATE TABLE Projects (
    ProjectID    INTEGER PRIMARY KEY AUTOINCREMENT,
    ProjectName  varchar(50)  NOT NULL,
    -- no page edits CMSHeading, so a new project takes this default (also when NULL is written)
    CMSHeading   varchar(50)  NOT NULL ON CONFLICT REPLACE DEFAULT 'Content Management System',
    ProjectURL   varchar(255) NOT NULL
);

CREATE TABLE Roles (
    RoleID  int         NOT NULL PRIMARY KEY,
    Role    varchar(50) NOT NULL
);

CREATE TABLE users (
    UserID     INTEGER PRIMARY KEY AUTOINCREMENT,
    UserName   varchar(50)  NOT NULL COLLATE NOCASE,
    email      varchar(255) NULL,
    FirstName  varchar(50)  NOT NULL,
    LastName   varchar(50)  NOT NULL,
    password   varchar(50)  NOT NULL,   -- plain text, compared as stored by the sign-in filter
    fullname   varchar(101) GENERATED ALWAYS AS (FirstName || ' ' || LastName) VIRTUAL
);

CREATE TABLE UserRoles (
    UserRoleID  INTEGER PRIMARY KEY AUTOINCREMENT,
    UserID      int NOT NULL,
    RoleID      int NOT NULL,
    ProjectID   int NOT NULL,
    CONSTRAINT FK_UserRoles_users    FOREIGN KEY (UserID)    REFERENCES users (UserID),
    CONSTRAINT FK_UserRoles_Roles    FOREIGN KEY (RoleID)    REFERENCES Roles (RoleID),
    CONSTRAINT FK_UserRoles_Projects FOREIGN KEY (ProjectID) REFERENCES Projects (ProjectID)
);

CREATE TABLE ContentSections (
    ContentSectionID  INTEGER PRIMARY KEY AUTOINCREMENT,
    ProjectID         int          NOT NULL,
    SectionName       varchar(255) NOT NULL,
    ContentOwner      int          NOT NULL,
    CONSTRAINT FK_ContentSections_Projects FOREIGN KEY (ProjectID)    REFERENCES Projects (ProjectID),
    CONSTRAINT FK_ContentSections_users    FOREIGN KEY (ContentOwner) REFERENCES users (UserID)
);

CREATE TABLE ContentUnitTypes (
    ContentUnitTypeID  int         NOT NULL PRIMARY KEY,
    ContentUnitType    varchar(50) NOT NULL
);

CREATE TABLE ContentOrder (
    OrderByID    int         NOT NULL PRIMARY KEY,
    OrderByText  varchar(50) NOT NULL,
    OrderBySQL   varchar(50) NOT NULL
);

CREATE TABLE ContentType (
    ContentTypeID  int         NOT NULL PRIMARY KEY,
    ContentType    varchar(50) NOT NULL
);

CREATE TABLE ContentUnitDefinition (
    ContentUnitDefinitionID  INTEGER PRIMARY KEY AUTOINCREMENT,
    ContentSection           int          NOT NULL,
    ContentUnitDescription   varchar(255) NOT NULL,
    ContentUnitType          int          NOT NULL ON CONFLICT REPLACE DEFAULT 1,
    OrderBy                  int          NOT NULL ON CONFLICT REPLACE DEFAULT 1,
    IndexPageLocation        varchar(255) NULL,
    StoryPageLocation        varchar(255) NULL,
    CONSTRAINT FK_ContentUnitDefinition_ContentSections  FOREIGN KEY (ContentSection)  REFERENCES ContentSections (ContentSectionID),
    CONSTRAINT FK_ContentUnitDefinition_ContentUnitTypes FOREIGN KEY (ContentUnitType) REFERENCES ContentUnitTypes (ContentUnitTypeID),
    CONSTRAINT FK_ContentUnitDefinition_ContentOrder     FOREIGN KEY (OrderBy)         REFERENCES ContentOrder (OrderByID)
);

CREATE TABLE ContentUnit (
    ContentUnitID            INTEGER PRIMARY KEY AUTOINCREMENT,
    UnitLabel                varchar(50) NULL,
    ContentUnitDefinitionID  int         NOT NULL,
    ContentType              int         NOT NULL,
    LineOrder                int         NOT NULL,
    CONSTRAINT FK_ContentUnit_ContentUnitDefinition FOREIGN KEY (ContentUnitDefinitionID) REFERENCES ContentUnitDefinition (ContentUnitDefinitionID),
    CONSTRAINT FK_ContentUnit_ContentType           FOREIGN KEY (ContentType)             REFERENCES ContentType (ContentTypeID)
);

CREATE TABLE Content (
    ContentID      INTEGER PRIMARY KEY AUTOINCREMENT,
    ContentUnitID  int      NOT NULL,
    Body           TEXT     NULL,
    StoryOrder     int      NOT NULL,
    DateStamp      DATETIME NOT NULL,
    ContentImage   BLOB     NULL,
    CONSTRAINT FK_Content_ContentUnit FOREIGN KEY (ContentUnitID) REFERENCES ContentUnit (ContentUnitID)
);

-- The stories of a content unit definition: the Content rows of the definition's first content unit,
-- one row per StoryOrder (the rows GenerateCode's index repeater selects).
CREATE VIEW vwMultiPageLookup AS
SELECT Content.Body                        AS Body,
       Content.DateStamp                   AS DateStamp,
       ContentUnit.ContentUnitDefinitionID AS ContentUnitDefinitionID,
       Content.ContentUnitID               AS ContentUnitID,
       Content.StoryOrder                  AS StoryOrder
FROM Content
INNER JOIN ContentUnit ON ContentUnit.ContentUnitID = Content.ContentUnitID
WHERE ContentUnit.ContentUnitID = (SELECT MIN(FirstUnit.ContentUnitID)
                                   FROM ContentUnit AS FirstUnit
                                   WHERE FirstUnit.ContentUnitDefinitionID = ContentUnit.ContentUnitDefinitionID);

-- ============================== demo data ==============================

-- Role ids as the code checks them: 1 adds and deletes projects (and everything below);
-- 1 and 2 add, edit and delete content sections; 1, 2 and 3 see a section's owner;
-- 4 sees only the sections it owns.
INSERT INTO Roles (RoleID, Role) VALUES
 (1, 'Administrator'),
 (2, 'Section Manager'),
 (3, 'Editor'),
 (4, 'Content Owner');

INSERT INTO Projects (ProjectID, ProjectName, CMSHeading, ProjectURL) VALUES
 (1, 'Demo Corporate Site',    'Corporate Site CMS',    'http://www.example.com/'),
 (2, 'Demo Product Catalogue', 'Product Catalogue CMS', 'http://products.example.com/');

-- passwords in plain text, as the pages store them and the sign-in compares them
INSERT INTO users (UserID, UserName, email, FirstName, LastName, password) VALUES
 (1, 'admin',   'admin@example.com',   'Alice', 'Admin',   'admin'),
 (2, 'manager', 'manager@example.com', 'Mark',  'Manager', 'manager'),
 (3, 'editor',  'editor@example.com',  'Eve',   'Editor',  'editor'),
 (4, 'owner',   'owner@example.com',   'Oscar', 'Owner',   'owner');

-- the first row of a user gives the project the user starts in
INSERT INTO UserRoles (UserRoleID, UserID, RoleID, ProjectID) VALUES
 (1, 1, 1, 1),
 (2, 1, 1, 2),
 (3, 2, 2, 1),
 (4, 3, 3, 1),
 (5, 4, 4, 1),
 (6, 4, 4, 2);

INSERT INTO ContentSections (ContentSectionID, ProjectID, SectionName, ContentOwner) VALUES
 (1, 1, 'Home Page', 2),
 (2, 1, 'News',      3),
 (3, 1, 'About Us',  4),
 (4, 2, 'Products',  4),
 (5, 2, 'Support',   1);

-- the pages compare the display texts with exactly these strings; 1 = single, 2 = list (index + story page)
INSERT INTO ContentUnitTypes (ContentUnitTypeID, ContentUnitType) VALUES
 (1, 'Single unit of content'),
 (2, 'A list containing multiple units of content');

-- OrderBySQL is an ORDER BY clause over Content, as GenerateCode orders the stories
INSERT INTO ContentOrder (OrderByID, OrderByText, OrderBySQL) VALUES
 (1, 'Newest first', 'StoryOrder desc'),
 (2, 'Oldest first', 'StoryOrder asc'),
 (3, 'Latest date first', 'DateStamp desc');

-- GenerateCode renders content types 1-4 as text (Body) and 5 as an image (ContentImage);
-- the first line of a list is always type 1
INSERT INTO ContentType (ContentTypeID, ContentType) VALUES
 (1, 'Text - single line'),
 (2, 'Text - multiple lines'),
 (3, 'HTML'),
 (4, 'Hyperlink'),
 (5, 'Image');

INSERT INTO ContentUnitDefinition (ContentUnitDefinitionID, ContentSection, ContentUnitDescription, ContentUnitType, OrderBy, IndexPageLocation, StoryPageLocation) VALUES
 (1, 1, 'Home Page Welcome', 1, 1, 'default.aspx',          NULL),
 (2, 2, 'Latest News',       2, 1, 'news/default.aspx',     'news/article.aspx'),
 (3, 3, 'About Us Text',     1, 1, 'about.aspx',            NULL),
 (4, 4, 'Product List',      2, 2, 'products/default.aspx', 'products/product.aspx');

INSERT INTO ContentUnit (ContentUnitID, UnitLabel, ContentUnitDefinitionID, ContentType, LineOrder) VALUES
 (1,  'Welcome Heading',     1, 1, 1),
 (2,  'Welcome Text',        1, 3, 2),
 (3,  'Welcome Image',       1, 5, 3),
 (4,  'Headline',            2, 1, 1),
 (5,  'Summary',             2, 2, 2),
 (6,  'Article Body',        2, 3, 3),
 (7,  'Article Photo',       2, 5, 4),
 (8,  'About Text',          3, 3, 1),
 (9,  'Product Name',        4, 1, 1),
 (10, 'Product Description', 4, 2, 2),
 (11, 'Product Link',        4, 4, 3),
 (12, 'Product Image',       4, 5, 4);

-- Body is kept HTML-encoded (the generated readers call Server.HtmlDecode); images are a 1x1 GIF.
-- Rows of one definition with the same StoryOrder form one story.
INSERT INTO Content (ContentID, ContentUnitID, Body, StoryOrder, DateStamp, ContentImage) VALUES
 (1,  1,  'Welcome to the demo site', 1, '2009-01-05 09:00:00', NULL),
 (2,  2,  '&lt;p&gt;This is the &lt;b&gt;home page&lt;/b&gt; text.&lt;/p&gt;', 1, '2009-01-05 09:00:00', NULL),
 (3,  3,  NULL, 1, '2009-01-05 09:00:00', X'47494638396101000100800000000000FFFFFF21F90401000000002C00000000010001000002024401003B'),
 (4,  4,  'Demo site launched', 1, '2009-02-01 10:30:00', NULL),
 (5,  5,  'The demo site is now live.', 1, '2009-02-01 10:30:00', NULL),
 (6,  6,  '&lt;p&gt;Full text of the launch article.&lt;/p&gt;', 1, '2009-02-01 10:30:00', NULL),
 (7,  7,  NULL, 1, '2009-02-01 10:30:00', X'47494638396101000100800000000000FFFFFF21F90401000000002C00000000010001000002024401003B'),
 (8,  4,  'Second news item', 2, '2009-03-15 14:00:00', NULL),
 (9,  5,  'A short summary of the second item.', 2, '2009-03-15 14:00:00', NULL),
 (10, 6,  '&lt;p&gt;Full text of the second article.&lt;/p&gt;', 2, '2009-03-15 14:00:00', NULL),
 (11, 7,  NULL, 2, '2009-03-15 14:00:00', X'47494638396101000100800000000000FFFFFF21F90401000000002C00000000010001000002024401003B'),
 (12, 8,  '&lt;p&gt;About our company.&lt;/p&gt;', 1, '2009-01-10 08:15:00', NULL),
 (13, 9,  'Widget', 1, '2009-04-01 12:00:00', NULL),
 (14, 10, 'A very useful widget.', 1, '2009-04-01 12:00:00', NULL),
 (15, 11, 'http://products.example.com/widget', 1, '2009-04-01 12:00:00', NULL),
 (16, 12, NULL, 1, '2009-04-01 12:00:00', X'47494638396101000100800000000000FFFFFF21F90401000000002C00000000010001000002024401003B'),
 (17, 9,  'Gadget', 2, '2009-04-20 16:45:00', NULL),
 (18, 10, 'An even more useful gadget.', 2, '2009-04-20 16:45:00', NULL),
 (19, 11, 'http://products.example.com/gadget', 2, '2009-04-20 16:45:00', NULL),
 (20, 12, NULL, 2, '2009-04-20 16:45:00', X'47494638396101000100800000000000FFFFFF21F90401000000002C00000000010001000002024401003B');

COMMIT;
