-- Stands in for the host's SQL Server database, which can't be had here: the tables and stored
-- procedures that the Extra reads and writes, in SQLite, with small sample data.

CREATE TABLE ExtendedProperties (name NVARCHAR PRIMARY KEY, value NVARCHAR);
CREATE TABLE StandInProcedures (Name NVARCHAR PRIMARY KEY, Body NVARCHAR NOT NULL);

CREATE TABLE G_Person (PersonID INTEGER PRIMARY KEY, FirstName NVARCHAR, MiddleInit NVARCHAR,
  LastName NVARCHAR, DOB DATETIME, Gender NVARCHAR, Email NVARCHAR);
CREATE TABLE G_ZalneVelUser (ZalneVelUserID INTEGER PRIMARY KEY, PersonID INT REFERENCES G_Person,
  Title NVARCHAR, Identifier NVARCHAR, UserName NVARCHAR, UserGroupTID INT, IsActive BIT);
CREATE TABLE G_Regions (RegionID INTEGER PRIMARY KEY, RegionName NVARCHAR, SortOrder INT);
CREATE TABLE G_Schools (SchoolID INTEGER PRIMARY KEY, RegionID INT NOT NULL REFERENCES G_Regions,
  SchoolName NVARCHAR, Code NVARCHAR, SortOrder INT);
CREATE TABLE G_WorkArea (WorkAreaID INTEGER PRIMARY KEY, SchoolID INT REFERENCES G_Schools,
  WorkAreaName NVARCHAR, IsActive BIT);
CREATE TABLE AR_Classroom (ClassroomID INTEGER PRIMARY KEY, WorkAreaID INT REFERENCES G_WorkArea);
CREATE TABLE AR_ChildSchool (ChildSchoolID INTEGER PRIMARY KEY, PersonID INT REFERENCES G_Person,
  SchoolID INT REFERENCES G_Schools, PrimaryWorkAreaID INT);
CREATE TABLE AR_Enrollment (EnrollmentID INTEGER PRIMARY KEY, ChildSchoolID INT REFERENCES AR_ChildSchool,
  StatusTID INT, StartDate DATETIME, EndDate DATETIME);
CREATE TABLE AR_ChildRel (ChildRelID INTEGER PRIMARY KEY, ChildSchoolID INT REFERENCES AR_ChildSchool,
  PersonID INT REFERENCES G_Person, ViewOrder INT, IsLivesWith BIT);
CREATE TABLE G_TypesTable (TypeID INTEGER PRIMARY KEY, GroupName NVARCHAR, TypeDescription NVARCHAR);
CREATE TABLE G_TrackingItems (TrackingItemID INTEGER PRIMARY KEY, SchoolID INT REFERENCES G_Schools,
  TrackingExTID INT REFERENCES G_TypesTable, Description NVARCHAR);
CREATE TABLE G_TrackingData (TrackingDataID INTEGER PRIMARY KEY, TrackingItemID INT REFERENCES G_TrackingItems,
  TrackingExTID INT, TargetID INT);
CREATE TABLE G_ExtrasData (ExtraDataID INTEGER PRIMARY KEY, ExtraID INT, RecordType INT, SchoolID INT,
  KeyValue NVARCHAR, Data1 NVARCHAR, Data2 NVARCHAR, UNIQUE (ExtraID, RecordType, SchoolID, KeyValue));
CREATE TABLE G_EventLog (EventLogID INTEGER PRIMARY KEY, Severity INT, EventType INT, Component INT,
  EventDate DATETIME, ZalnevelUserID INT, Computer NVARCHAR, EventMessage NVARCHAR, SchoolID INT);

INSERT INTO StandInProcedures (Name, Body) VALUES
('G_ZalneVelUser_Read',
 'SELECT u.Title, u.Identifier, u.UserName, u.UserGroupTID, u.IsActive, p.FirstName, p.MiddleInit, p.LastName
  FROM G_ZalneVelUser u INNER JOIN G_Person p ON p.PersonID = u.PersonID WHERE u.ZalneVelUserID = @ZalneVelUserID'),
('G_Schools_Read',
 'SELECT s.RegionID, s.SchoolName, r.RegionName, s.Code
  FROM G_Schools s INNER JOIN G_Regions r ON r.RegionID = s.RegionID WHERE s.SchoolID = @SchoolID'),
('Utility_GetTNGInstallmentID',
 'SELECT value FROM ExtendedProperties WHERE name = ''TNGInstallmentID'''),
('G_ExtrasData_GetInfoByExtraIdSchoolIdTypeId',
 'SELECT ExtraDataID, ExtraID, RecordType, SchoolID, KeyValue, Data1, Data2 FROM G_ExtrasData
  WHERE ExtraID = @ExtraID AND SchoolID = @SchoolID AND RecordType = @RecordType'),
('G_ExtrasData_InsertRecord',
 'INSERT INTO G_ExtrasData (ExtraID, RecordType, SchoolID, KeyValue, Data1, Data2)
  VALUES (@ExtraID, @RecordType, @SchoolID, @KeyValue, @Data1, @Data2)'),
('G_ExtrasData_UpdateRecord',
 'UPDATE G_ExtrasData SET ExtraID = @ExtraID, RecordType = @RecordType, SchoolID = @SchoolID,
  KeyValue = @KeyValue, Data1 = @Data1, Data2 = @Data2 WHERE ExtraDataID = @ExtraDataID'),
('G_TrackingItems_GetBySchoolIDTrackingExTID',
 'SELECT i.TrackingItemID, i.Description FROM G_TrackingItems i
  INNER JOIN G_TypesTable t ON t.TypeID = i.TrackingExTID AND t.GroupName = ''TrackingEx''
  WHERE i.SchoolID = @SchoolID AND t.TypeDescription = @TrackingExDesc ORDER BY i.Description'),
('G_TypesTable_ReadByGroupNameAndTypeDescription',
 'SELECT TypeID, GroupName, TypeDescription FROM G_TypesTable
  WHERE GroupName = @GroupName AND TypeDescription = @TypeDescription'),
('AR_Classroom_GetAllInfoBySchoolID',
 'SELECT w.WorkAreaID, w.WorkAreaName, w.IsActive FROM AR_Classroom c
  INNER JOIN G_WorkArea w ON w.WorkAreaID = c.WorkAreaID WHERE w.SchoolID = @SchoolID ORDER BY w.WorkAreaName'),
('AR_Enrollment_LoadAllBySchoolID',
 'SELECT e.ChildSchoolID, e.StartDate, e.EndDate FROM AR_Enrollment e
  INNER JOIN AR_ChildSchool c ON c.ChildSchoolID = e.ChildSchoolID
  WHERE c.SchoolID = @SchoolID AND e.StatusTID = @EnrolledTID
  AND e.StartDate <= @StartDate AND (e.EndDate IS NULL OR e.EndDate >= @EndDate)'),
('G_EventLog_Insert',
 'INSERT INTO G_EventLog (Severity, EventType, Component, EventDate, ZalnevelUserID, Computer, EventMessage, SchoolID)
  VALUES (@Severity, @EventType, @Component, @EventDate, @ZalnevelUserID, @Computer, @EventMessage, @SchoolID)');

INSERT INTO ExtendedProperties (name, value) VALUES
('VER', '10.3.0'),
('TNGInstallmentID', '31415926-5358-4979-8323-846264338327');

INSERT INTO G_TypesTable (TypeID, GroupName, TypeDescription) VALUES
(1, 'EnrollmentStatus', 'Enrolled'), (2, 'EnrollmentStatus', 'Withdrawn'),
(3, 'TrackingEx', 'Child'), (4, 'TrackingEx', 'Family');

INSERT INTO G_Regions (RegionID, RegionName, SortOrder) VALUES (1, 'North', 1), (2, 'South', 2);
INSERT INTO G_Schools (SchoolID, RegionID, SchoolName, Code, SortOrder) VALUES
(-1, 1, 'All Schools', '', 0), (1, 1, 'Elm Street', 'ELM', 1), (2, 1, 'Oak Grove', 'OAK', 2),
(3, 2, 'Pine Hill', 'PINE', 1);

INSERT INTO G_Person (PersonID, FirstName, MiddleInit, LastName, DOB, Gender, Email) VALUES
(1, 'Ann', 'M', 'Lee', '1980-02-03', 'F', 'ann.lee@elmstreet.example'),
(11, 'Mia', '', 'Garcia', '2021-03-14', 'F', NULL),
(12, 'Noah', 'J', 'Smith', '2020-11-02', 'M', NULL),
(13, 'Alexandria-Catherine', '', 'Montgomery-Wellington', '2021-06-30', 'U', NULL),
(14, 'Liam', '', 'Brown', '2020-09-09', 'M', NULL),
(15, 'Emma', '', 'Jones', '2021-01-20', 'F', NULL),
(16, 'Olivia', '', 'Davis', '2020-12-12', 'F', NULL),
(17, 'Ava', '', 'Wilson', '2021-04-04', 'F', NULL),
(18, 'Leo', '', 'Moore', '2020-07-07', 'M', NULL),
(31, 'Rosa', '', 'Garcia', '1990-01-01', 'F', ' Rosa.Garcia@Example.com '),
(32, 'Grace', '', 'Garcia', '1960-01-01', 'F', 'grace.garcia@example.com'),
(33, 'Tom', '', 'Smith', '1988-01-01', 'M', 'tom.smith@example.com'),
(34, 'Jane', '', 'Smith', '1989-01-01', 'F', 'jane.smith@example.com'),
(35, 'Carl', '', 'Montgomery', '1985-01-01', 'M', 'carl@@example..com'),
(36, 'Sara', '', 'Davis', '1987-01-01', 'F', 'sara.davis@example.com'),
(37, 'Ivy', '', 'Wilson', '1991-01-01', 'F', 'ivy.wilson@example.com');

INSERT INTO G_ZalneVelUser (ZalneVelUserID, PersonID, Title, Identifier, UserName, UserGroupTID, IsActive) VALUES
(1, 1, 'Director', 'ALEE', 'alee', 1, 1);

INSERT INTO G_WorkArea (WorkAreaID, SchoolID, WorkAreaName, IsActive) VALUES
(101, 1, 'Bluebirds', 1), (102, 1, 'Red Robins', 1), (103, 1, 'Sunflower Room (Pre-K) Afternoon', 1),
(104, 1, 'Old Annex', 0), (105, 1, 'Kitchen', 1), (201, 2, 'Acorns', 1);
INSERT INTO AR_Classroom (ClassroomID, WorkAreaID) VALUES (1, 101), (2, 102), (3, 103), (4, 104), (5, 201);

INSERT INTO AR_ChildSchool (ChildSchoolID, PersonID, SchoolID, PrimaryWorkAreaID) VALUES
(1001, 11, 1, 101), (1002, 12, 1, 101), (1003, 13, 1, 102), (1004, 14, 1, 0),
(1005, 15, 1, 102), (1006, 16, 1, 103), (1007, 17, 1, 103), (2001, 18, 2, 201);
INSERT INTO AR_Enrollment (ChildSchoolID, StatusTID, StartDate, EndDate) VALUES
(1001, 1, '2020-08-01', NULL), (1002, 1, '2020-08-01', NULL), (1003, 1, '2020-08-01', NULL),
(1004, 1, '2020-08-01', NULL), (1005, 2, '2020-08-01', '2021-06-01'), (1006, 1, '2020-08-01', NULL),
(1007, 1, '2020-08-01', NULL), (2001, 1, '2020-08-01', NULL);
INSERT INTO AR_ChildRel (ChildSchoolID, PersonID, ViewOrder, IsLivesWith) VALUES
(1001, 31, 1, 1), (1001, 32, 2, 0), (1002, 33, 1, 1), (1002, 34, 2, 1), (1003, 35, 1, 1),
(1006, 36, 1, 1), (1007, 37, 1, 1);

INSERT INTO G_TrackingItems (TrackingItemID, SchoolID, TrackingExTID, Description) VALUES
(1, 1, 3, 'ABC Mouse opt-out'), (2, 1, 3, 'No internet at home'), (3, 1, 4, 'Family newsletter'),
(4, 2, 3, 'ABC Mouse opt-out');
INSERT INTO G_TrackingData (TrackingItemID, TrackingExTID, TargetID) VALUES (1, 3, 16);
