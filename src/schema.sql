-- The survey database: the tables and columns the program names. The build turns this script into
-- CLCsAnnualPRIRIFEN2016.mdb beside the program (an SQLite file standing in for the Access database).
CREATE TABLE tbl_general_Information (NatEmis INTEGER, Centres_name TEXT, ProvinceCD INTEGER);
CREATE TABLE tbl_Learner_Enrolled (NatEMIS INTEGER, CaptureCD INTEGER, ProvinceCD INTEGER, LevelCD INTEGER, GenderCD INTEGER, Quantity INTEGER, DataYear INTEGER);
CREATE TABLE tbl_Levels_Offered (NatEMIS INTEGER, CaptureCD INTEGER, ProvinceCD INTEGER, LevelCD INTEGER, Answer INTEGER, DataYear INTEGER);
CREATE TABLE tbl_Learner_Enrolled_Citizenship (NatEMIS INTEGER, ProvinceCD INTEGER, CaptureCD INTEGER, GenderCD INTEGER, LevelCD INTEGER, Quantity INTEGER, DataYear INTEGER, CitezenshipCD INTEGER);
CREATE TABLE tbl_Learner_Race (NatEMIS INTEGER, CaptureCD INTEGER, ProvinceCD INTEGER, RaceCD INTEGER, GenderCD INTEGER, LevelCD INTEGER, LSEN_YN INTEGER, Quantity INTEGER, DataYear INTEGER);
CREATE TABLE tbl_Learner_AgeEnrolment (NatEMIS INTEGER, CaptureCD INTEGER, ProvinceCD INTEGER, Age INTEGER, LevelCD INTEGER, GenderCD INTEGER, LSEN_YN INTEGER, Quantity INTEGER, DataYear INTEGER);
CREATE TABLE tbl_Learner_Language (NatEMIS INTEGER, CaptureCD INTEGER, ProvinceCD INTEGER, LanguageCD INTEGER, LanguageTypeCD INTEGER, LevelCD INTEGER, LSEN_YN INTEGER, Quantity INTEGER, DataYear INTEGER);
CREATE TABLE tbl_LearningProgramme (NatEMIS INTEGER, ProvinceCD INTEGER, CaptureCD INTEGER, ProgramName TEXT, CourseName TEXT, NQF_Level INTEGER, NQF_Field INTEGER, DataYear INTEGER, Credit INTEGER, Cedit_bearing INTEGER, Quantity INTEGER);
CREATE TABLE tbl_AnnexureA (NatEmis INTEGER, ProvinceCD INTEGER, CaptureCD INTEGER, CountryCD INTEGER, DataYear INTEGER, Quantity INTEGER);
CREATE TABLE tbl_educator_information (Natemis INTEGER, DataYear INTEGER, IDNumber TEXT, ProvinceCD INTEGER, category INTEGER, title TEXT, surname TEXT, initials TEXT, citizenship INTEGER, citizenshipcountry TEXT, persalno INTEGER, employeenumber INTEGER, dateofbirth TEXT, sace TEXT, raceCD INTEGER, cellphone TEXT, telephone_home TEXT, homelanguageCD INTEGER, genderCD INTEGER, disabilityCD INTEGER, DisabilityOther TEXT, actualcategoryCD INTEGER, NatureofappointmentCD INTEGER, AppointmentDurationCD INTEGER, RemunerationCD INTEGER, ictusage INTEGER, activestatus INTEGER, qualificationCategory INTEGER);
CREATE TABLE tbl_Educator_Training (NatEmis INTEGER, IDnumber TEXT, CaptureCD INTEGER, Datayear INTEGER, CourseName TEXT, CourseHours INTEGER, CourseProvider TEXT, Own INTEGER, Department INTEGER);
CREATE TABLE DataLogTable (SYear INTEGER, UserName TEXT, USercode INTEGER, DataTable TEXT, Natemis INTEGER, EntryDate DATETIME);
CREATE TABLE globalsec (usercode INTEGER, captureID INTEGER, systemadmin INTEGER);
-- User code 0 captures under capture ID 1 and is a system administrator (Yes/No columns hold -1 for Yes).
INSERT INTO globalsec (usercode, captureID, systemadmin) VALUES (0, 1, -1);
