-- Robot Data.cmb: the robot types and the grips each type can carry (Grip is a comma list).
-- basRobotData reads it; the build turns this text into the SQLite file with sqlite3.
CREATE TABLE "Robot Data" (Type TEXT, Grip TEXT);
INSERT INTO "Robot Data" (Type, Grip) VALUES ('RN30', 'Single, Double');
INSERT INTO "Robot Data" (Type, Grip) VALUES ('RN30CL', 'Single, Double');
INSERT INTO "Robot Data" (Type, Grip) VALUES ('RC01', 'Single');
INSERT INTO "Robot Data" (Type, Grip) VALUES ('RC01F', 'Single, Fork');
INSERT INTO "Robot Data" (Type, Grip) VALUES ('External Liftout', 'None');
