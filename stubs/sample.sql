-- Sample data for a run, beside the directory stand-in's accounts (directory.txt).
-- bob's ScramblePadPin (2468) is encrypted with the AESKey in src/web.config.
INSERT INTO ADDomains (ADDomainNetBIOS, ADDomainLDAP, DefaultDomain) VALUES ('corp', 'corp.example.com', 1);
INSERT INTO SystemSettings (BuildNo, PageTitle, DialogTitle, DialogLogoFileName, BaseColour, BruteForceAttempts, AuthenticationOption, DeniedIPAuthOption, AllowedIPRanges, MaintenanceMode)
VALUES ('8136', 'Sign In', 'Directory Sign In', '', '#E8EEF4', 3, '0', '0', '', 0);
INSERT INTO UserAccounts (UserID, AuthenticationOption, ScramblePadPin, DisplayName, EmailAddress) VALUES
    ('corp\alice', '0', NULL, 'Alice Example', 'alice@corp.example.com'),
    ('corp\bob', '4', X'52622E62479AD4BCFB002A71C10780549BC5FE388861352D416F3F1DF9AED9E58E18F77F19419EE8BCFAEDF4E5D0AB239AC421CB774957003439D59EEAD715FE049DE666F06BCE225F5475D985A26A61', 'Bob Example', 'bob@corp.example.com'),
    ('corp\o(neil)', NULL, NULL, 'Pat O''Neil', 'oneil@corp.example.com');
