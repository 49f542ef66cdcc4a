-- The photo viewer's database: the tables and columns its queries name. Plain SQL that works in
-- SQLite (an Access .mdb data source here) and MariaDB (a SQL Server one), e.g.
--   sqlite3 photos.mdb < PhotoViewer.sql        mariadb -u USER -p DATABASE < PhotoViewer.sql
-- Stream mode: Watersheds > Streams > Stream_Segments > units (Unit_ID) > Photos.
-- Location mode: Photos of a location (Location_ID, the shapefile's LOC_ID) and their Comments.
-- File_Name is the image's name in the image folder without its ".JPG".
CREATE TABLE Watersheds (
  Watershed_ID INTEGER NOT NULL PRIMARY KEY,
  Watershed_Name VARCHAR(100) NOT NULL
);
CREATE TABLE Streams (
  Stream_ID INTEGER NOT NULL PRIMARY KEY,
  Watershed_ID INTEGER NOT NULL,
  Stream_Name VARCHAR(100) NOT NULL
);
CREATE TABLE Stream_Segments (
  Segment_ID INTEGER NOT NULL PRIMARY KEY,
  Watershed_ID INTEGER NOT NULL,
  Stream_ID INTEGER NOT NULL,
  Segment_Name VARCHAR(100) NOT NULL
);
CREATE TABLE Photos (
  Photo_ID INTEGER NOT NULL,
  Location_ID INTEGER,
  Location_Description VARCHAR(255),
  Watershed_ID INTEGER,
  Stream_ID INTEGER,
  Segment_ID INTEGER,
  Unit_ID INTEGER,
  Photo_Description VARCHAR(255),
  Photo_Date VARCHAR(50),
  Direction VARCHAR(50),
  Notes TEXT,
  Photo_Notes TEXT,
  File_Name VARCHAR(255) NOT NULL,
  X_Coordinate DOUBLE,
  Y_Coordinate DOUBLE
);
CREATE TABLE Comments (
  Location_ID INTEGER NOT NULL,
  Photo_ID INTEGER NOT NULL,
  Comment_ID INTEGER NOT NULL,
  Author VARCHAR(100),
  Organization VARCHAR(100),
  Comment_Date VARCHAR(50),
  Comment TEXT,
  PRIMARY KEY (Location_ID, Photo_ID, Comment_ID)
);
