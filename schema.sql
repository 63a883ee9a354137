CREATE TABLE SecurityAdmins(UserID TEXT, Role TEXT);
CREATE TABLE GridSettings(UserID TEXT, GridName TEXT, ScreenResolution TEXT, PageSize TEXT, AllowPaging INTEGER,
  PRIMARY KEY(UserID, GridName, ScreenResolution));
CREATE TABLE PasswordLists(PasswordListID INTEGER PRIMARY KEY, ParentID INTEGER REFERENCES PasswordLists ON DELETE CASCADE, PasswordList TEXT, IsFolder INTEGER);
CREATE TABLE Passwords(PasswordID INTEGER PRIMARY KEY, PasswordListID INTEGER REFERENCES PasswordLists ON DELETE CASCADE,
  Title TEXT, UserName TEXT, Password TEXT);
