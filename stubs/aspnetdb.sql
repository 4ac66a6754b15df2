-- Stand-in for the ASP.NET administration tool: creates the tables that Mono's SQLite membership and
-- role providers read (they create none), and gives the project its first role, so that the first
-- RRHH who registers can run the role pages. kardex.sh makes App_Data/aspnetdb.sqlite from it.
CREATE TABLE Users (pId GUID PRIMARY KEY, Username TEXT, ApplicationName TEXT, Email TEXT, Comment TEXT, Password TEXT,
  PasswordQuestion TEXT, PasswordAnswer TEXT, IsApproved BOOLEAN, LastActivityDate DATETIME, LastLoginDate DATETIME,
  LastPasswordChangedDate DATETIME, CreationDate DATETIME, IsLockedOut BOOLEAN, LastLockedOutDate DATETIME,
  FailedPasswordAttemptCount INTEGER, FailedPasswordAttemptWindowStart DATETIME, FailedPasswordAnswerAttemptCount INTEGER,
  FailedPasswordAnswerAttemptWindowStart DATETIME);
CREATE TABLE Roles (Rolename TEXT, ApplicationName TEXT);
CREATE TABLE UsersInRoles (Username TEXT, Rolename TEXT, ApplicationName TEXT);
INSERT INTO Roles VALUES ('RecursosHumanos', '/');
INSERT INTO UsersInRoles VALUES ('RRHH', 'RecursosHumanos', '/');
