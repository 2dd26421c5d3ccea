-- MigrationLog.mdb: the log database of both tools (LogManager and its subclasses).
-- The build runs this text, then each part's Database/LogMaster.sql, into <kit>/Database/MigrationLog.mdb.
CREATE TABLE ExportLog (
    AutoId INTEGER PRIMARY KEY AUTOINCREMENT,
    Server TEXT,
    Task TEXT,
    StartTime TEXT,
    Status BOOLEAN,
    ClassName TEXT,
    FunctionName TEXT,
    StackTrace TEXT
);

CREATE TABLE ImportLog (
    AutoId INTEGER PRIMARY KEY AUTOINCREMENT,
    Server TEXT,
    Task TEXT,
    StartTime TEXT,
    Status BOOLEAN,
    ClassName TEXT,
    FunctionName TEXT,
    StackTrace TEXT
);

-- ResellerOrSite: 0 reseller, 1 site, 2 user. Status: 0 failure, 1 success, 2 in progress, 3 skipped.
CREATE TABLE Status (
    AutoId INTEGER PRIMARY KEY AUTOINCREMENT,
    ResellerOrSite INTEGER,
    ResellerOrSiteName TEXT,
    Task TEXT,
    Status INTEGER,
    OutputFileName TEXT
);

-- One row for every task id the tools log; LogManager.FormatTaskMessage fails on a missing one.
CREATE TABLE LogMaster (
    taskId INTEGER PRIMARY KEY,
    Task TEXT NOT NULL,
    ClassName TEXT NOT NULL,
    FunctionName TEXT NOT NULL,
    IsResellerNameRequired BOOLEAN NOT NULL,
    IsDomainNameRequired BOOLEAN NOT NULL,
    IsToDisplay BOOLEAN NOT NULL
);
