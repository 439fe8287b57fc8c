-- SelsaVia settings database. The columns stand in the order that the code reads by position.
-- Dates are kept as the text that the program writes; text compares ignore case, as Jet does.
CREATE TABLE Area (
    Area_ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Area_Name TEXT COLLATE NOCASE,
    Last_Download_Time TEXT,
    Last_Save_Time TEXT
);

CREATE TABLE Device (
    Device_ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Device_Name TEXT COLLATE NOCASE,
    IP_Address TEXT,
    Port INTEGER DEFAULT 0,
    Area_ID INTEGER,
    Last_Download_Time TEXT,
    Last_Save_Time TEXT
);

CREATE TABLE User_Group (
    User_Group_ID INTEGER PRIMARY KEY,
    User_Group_Name TEXT COLLATE NOCASE
);

CREATE TABLE [User] (
    User_ID INTEGER PRIMARY KEY AUTOINCREMENT,
    User_Group_ID INTEGER DEFAULT 0,
    Registration_Number INTEGER DEFAULT 0,
    DeviceUserID TEXT COLLATE NOCASE,
    UserName TEXT COLLATE NOCASE,
    [Password] TEXT,
    ResetPassword INTEGER DEFAULT 0,
    PasswordExpire INTEGER DEFAULT 0,
    LoginMethod INTEGER DEFAULT 0,
    CalibrationSetting INTEGER DEFAULT 0,
    LoginMode_ID INTEGER DEFAULT 0,
    Area_ID INTEGER,
    Device_ID INTEGER,
    Pending_Download INTEGER DEFAULT 0
);

CREATE TABLE BatchSetting (
    BatchSetting_ID INTEGER PRIMARY KEY AUTOINCREMENT,
    UserID_Use INTEGER DEFAULT 0,
    Auto_Logout INTEGER DEFAULT 0,
    Screen_Change_On_Logout INTEGER DEFAULT 0,
    [E-Sign_Use] INTEGER DEFAULT 0,
    [E-Sign_On_Stop] INTEGER DEFAULT 0,
    [E-Sign_UserID_Use] INTEGER DEFAULT 0,
    Area_ID INTEGER,
    Device_ID INTEGER,
    Pending_Download INTEGER DEFAULT 0
);

CREATE TABLE LoginMode (
    LoginMode_ID INTEGER PRIMARY KEY AUTOINCREMENT,
    LoginMode_Number INTEGER DEFAULT 0,
    Sign_Authority_Level INTEGER DEFAULT 0,
    Start_Key INTEGER DEFAULT 0,
    Stop_Key INTEGER DEFAULT 0,
    Menu_Key INTEGER DEFAULT 0,
    User_Key INTEGER DEFAULT 0,
    Enter_Key INTEGER DEFAULT 0,
    Alarm_Ack INTEGER DEFAULT 0,
    Media_Eject INTEGER DEFAULT 0,
    Batch INTEGER DEFAULT 0,
    Message INTEGER DEFAULT 0,
    Snapshot INTEGER DEFAULT 0,
    Math INTEGER DEFAULT 0,
    SaveData INTEGER DEFAULT 0,
    LoadData INTEGER DEFAULT 0,
    [E-mail] INTEGER DEFAULT 0,
    Other INTEGER DEFAULT 0,
    Area_ID INTEGER,
    Device_ID INTEGER,
    Pending_Download INTEGER DEFAULT 0
);

INSERT INTO User_Group (User_Group_ID, User_Group_Name) VALUES (1, 'User');
INSERT INTO User_Group (User_Group_ID, User_Group_Name) VALUES (2, 'Administrator');
-- The first system user: Admin, with no password.
INSERT INTO [User] (User_Group_ID, UserName) VALUES (2, 'Admin');
