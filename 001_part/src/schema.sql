-- The back end's database. paramsType, messageType and SettingType hold the numbers of
-- AutoprovConsts' ParamsTypes, MessageTypes and Intern.SettingType.
CREATE TABLE XWCG_Schemes (GUID TEXT PRIMARY KEY, phoneId TEXT, active INTEGER NOT NULL DEFAULT 1, Deleted INTEGER NOT NULL DEFAULT 0);
CREATE TABLE XWCG_Params (GUID TEXT PRIMARY KEY, SchemeGUID TEXT, paramsType INTEGER, messageType INTEGER, Content TEXT, active INTEGER NOT NULL DEFAULT 1, Deleted INTEGER NOT NULL DEFAULT 0);
CREATE TABLE XWCG_SchemeFiles (GUID TEXT PRIMARY KEY, SchemeGUID TEXT, FileName TEXT, FileSize INTEGER, FileBytes BLOB);
CREATE TABLE XWCG_Settings (SettingType INTEGER PRIMARY KEY, settingValue TEXT);
CREATE TABLE XWCG_Languages (lcid INTEGER PRIMARY KEY, Name TEXT, Deleted INTEGER NOT NULL DEFAULT 0);
