-- The site's tables (T-SQL). The SQL Server stand-in makes its database from this script.
CREATE TABLE Pages (
    fldID INT IDENTITY(1,1) PRIMARY KEY,
    fldName VARCHAR(255) NOT NULL DEFAULT '',
    fldTitle VARCHAR(255) NOT NULL DEFAULT '',
    fldHeader VARCHAR(255) NOT NULL DEFAULT '',
    fldContent TEXT NOT NULL DEFAULT '',
    fldDescription VARCHAR(500) NOT NULL DEFAULT '',
    fldKeywords VARCHAR(500) NOT NULL DEFAULT ''
);

CREATE TABLE PreOwnedEquipment (
    fldID INT IDENTITY(1,1) PRIMARY KEY,
    fldName VARCHAR(255) NOT NULL DEFAULT '',
    fldDescription TEXT NOT NULL DEFAULT '',
    fldOrder BIGINT NOT NULL DEFAULT 0
);

CREATE TABLE Specials (
    fldID INT IDENTITY(1,1) PRIMARY KEY,
    fldName VARCHAR(255) NOT NULL DEFAULT '',
    fldDescription TEXT NOT NULL DEFAULT '',
    fldOrder BIGINT NOT NULL DEFAULT 0
);

CREATE TABLE Admins (
    fldID INT IDENTITY(1,1) PRIMARY KEY,
    fldName VARCHAR(255) NOT NULL DEFAULT ''
);

INSERT INTO Pages (fldName, fldTitle, fldHeader, fldContent, fldDescription, fldKeywords)
VALUES ('Specials.aspx', 'Specials', 'Specials', '<p>This month''s specials.</p>', 'This month''s specials', 'specials');
