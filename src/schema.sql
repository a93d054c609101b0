-- The site's database (SQLite). Names and user IDs compare without regard to case, as SQL Server does.
CREATE TABLE ADDomains (
    ADDomainNetBIOS TEXT NOT NULL COLLATE NOCASE,
    ADDomainLDAP TEXT NOT NULL,
    DefaultDomain INTEGER NOT NULL DEFAULT 0
);
CREATE TABLE UserAccounts (
    UserID TEXT NOT NULL PRIMARY KEY COLLATE NOCASE,
    AuthenticationOption TEXT,
    ScramblePadPin BLOB,
    DisplayName TEXT,
    EmailAddress TEXT,
    LastLoginDate TEXT
);
CREATE TABLE SystemSettings (
    BuildNo TEXT NOT NULL,
    PageTitle TEXT NOT NULL DEFAULT '',
    DialogTitle TEXT NOT NULL DEFAULT '',
    DialogLogoFileName TEXT NOT NULL DEFAULT '',
    BaseColour TEXT NOT NULL DEFAULT '',
    BruteForceAttempts INTEGER NOT NULL,
    AuthenticationOption TEXT NOT NULL,
    DeniedIPAuthOption TEXT NOT NULL,
    AllowedIPRanges TEXT NOT NULL DEFAULT '',
    MaintenanceMode INTEGER NOT NULL DEFAULT 0
);
CREATE TABLE Auditing (
    UserID TEXT,
    Activity TEXT NOT NULL,
    Description TEXT,
    IPAddress TEXT,
    DateTime TEXT NOT NULL
);
