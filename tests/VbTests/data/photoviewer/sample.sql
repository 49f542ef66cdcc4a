-- A small stream-mode data set for PhotoViewer.sql: two watersheds, three photos in two units;
-- photos.shp holds a point per photo, P001.JPG.. P003.JPG are the images.
INSERT INTO Watersheds VALUES (1, 'Blue Creek'), (2, 'Red River');
INSERT INTO Streams VALUES (1, 1, 'Upper Blue'), (2, 1, 'Lower Blue'), (3, 2, 'Red Main');
INSERT INTO Stream_Segments VALUES (1, 1, 1, 'Seg A'), (2, 1, 1, 'Seg B'), (3, 2, 3, 'Seg C');
INSERT INTO Photos (Photo_ID, Watershed_ID, Stream_ID, Segment_ID, Unit_ID, Photo_Description, Photo_Date, Photo_Notes, File_Name) VALUES
  (1, 1, 1, 1, 1, 'Riffle', '2006-06-01', 'Gravel bed', 'P001'),
  (2, 1, 1, 1, 2, 'Pool', '2006-06-02', NULL, 'P002'),
  (3, 1, 1, 1, 2, 'Pool tail', '2006-06-02', 'Undercut bank', 'P003');
