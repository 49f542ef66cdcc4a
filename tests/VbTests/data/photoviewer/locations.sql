-- A small location-mode data set for PhotoViewer.sql: locations.shp holds the points (LOC_ID,
-- LOC_NAME, X_COORD, Y_COORD); photo 2 of the Old Mill was deleted, so its IDs have a gap.
INSERT INTO Photos (Photo_ID, Location_ID, Location_Description, Photo_Description, Photo_Date, Direction, Notes, File_Name, X_Coordinate, Y_Coordinate) VALUES
  (1, 1, 'Old Mill', 'Mill race', '2006-05-01', 'North', 'Stone weir', 'P001.JPG', 100, 200),
  (3, 1, 'Old Mill', 'Wheel pit', '2006-05-01', 'East', 'None', 'P002.JPG', 100, 200),
  (1, 2, 'North Bridge', 'Deck', '2006-05-03', 'Unknown', 'Timber deck', 'P003.JPG', 300, 400);
INSERT INTO Comments VALUES (2, 1, 1, 'A. Reader', 'UNKNOWN', '2006-06-01', 'Rail needs paint');
