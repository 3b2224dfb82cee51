-- The tables of the part's database (the DataConnectionString setting), in the SQLite that the
-- OleDb replacement (stubs/OleDb) opens. Categories serves QuizRepository and ForumRepository alike.
CREATE TABLE Categories (
  Id INTEGER PRIMARY KEY AUTOINCREMENT,
  Name TEXT,
  Description TEXT,
  CategoryType TEXT,
  TotalQuestions INTEGER,
  Rank DOUBLE,
  CreationDate DATETIME,
  UserModificationDate DATETIME
);
CREATE TABLE Questions (
  Id INTEGER PRIMARY KEY AUTOINCREMENT,
  QuestionText TEXT,
  Answer TEXT,
  Note TEXT,
  QuestionType TEXT,
  Rank DOUBLE
);
CREATE TABLE QuestionsCategories (
  QuestionId INTEGER,
  CategoryId INTEGER
);
CREATE TABLE Postings (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  Text TEXT,
  Name TEXT,
  [Key] DATETIME
);
CREATE TABLE Categories_Postings (
  Postings_ID INTEGER,
  Categories_ID INTEGER
);
CREATE TABLE Users (
  Id INTEGER PRIMARY KEY AUTOINCREMENT,
  Username TEXT,
  Role TEXT,
  IsBanned BOOLEAN DEFAULT 0,
  Score INTEGER DEFAULT 0,
  Bank DOUBLE DEFAULT 0,
  CreationDate DATETIME
);
CREATE TABLE Settings (
  SettingKey TEXT PRIMARY KEY,
  SettingValue TEXT
);
