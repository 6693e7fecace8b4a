-- Stand-in for the database of Ultimate Racing 3.0 (SlotCar30.db), which can't be had here.
-- Only the tables and columns that fUR30's two queries read: RACE, LAP (lap times in
-- milliseconds, LapNo counting from 1) and Driver (NickName = the driver's name in CarreraSlot).
-- Make the database with:  sqlite3 SlotCar30.db < ur30.sql
CREATE TABLE RACE (ID INTEGER PRIMARY KEY, Race TEXT, Date DATETIME);
CREATE TABLE Driver (ID INTEGER PRIMARY KEY, NickName TEXT);
CREATE TABLE LAP (ID INTEGER PRIMARY KEY, RaceID INTEGER REFERENCES RACE(ID),
                  DriverID INTEGER REFERENCES Driver(ID), LapNo INTEGER, LapTime INTEGER);

INSERT INTO Driver (ID, NickName) VALUES (1, 'ANA'), (2, 'BRUNO'), (3, 'CARLOS');

INSERT INTO RACE (ID, Race, Date) VALUES (1, 'Semi A', '2026-12-12 18:00:00');
INSERT INTO RACE (ID, Race, Date) VALUES (2, 'Final A', '2026-12-12 19:30:00');

-- Semi A: ANA 4 laps, BRUNO 3 laps.
INSERT INTO LAP (RaceID, DriverID, LapNo, LapTime) VALUES
  (1, 1, 1, 13250), (1, 1, 2, 12900), (1, 1, 3, 13010), (1, 1, 4, 12840),
  (1, 2, 1, 14100), (1, 2, 2, 13870), (1, 2, 3, 14020);

-- Final A (the newest race, listed first): ANA 3 laps, BRUNO 3 laps, CARLOS 2 laps.
INSERT INTO LAP (RaceID, DriverID, LapNo, LapTime) VALUES
  (2, 1, 1, 12500), (2, 1, 2, 12100), (2, 1, 3, 12300),
  (2, 2, 1, 13000), (2, 2, 2, 12700), (2, 2, 3, 12600),
  (2, 3, 1, 15500), (2, 3, 2, 14900);
