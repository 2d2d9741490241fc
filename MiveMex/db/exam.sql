-- Schema and data of exam.mdb, the exam windows' database, as SQLite (the build turns this script into
-- the file beside MiveMex.exe). Text compares without case as in Jet; BIT is the yes/no type. "NA" is
-- the code's marker for no value. Simulator_commands is read by ordinal: Command, DevName and CmdPmt
-- must be columns 1 to 3. Simlet_Ans must have AnsId and the option text as columns 0 and 1.

CREATE TABLE Questions (QId INT, Expln TEXT COLLATE NOCASE, ExhibitPath TEXT COLLATE NOCASE);
CREATE TABLE QuestIds (Qid INT, Attempted BIT DEFAULT 0);
CREATE TABLE Simulator_Confpath (Qid INT, Exp_Conf TEXT COLLATE NOCASE, Simuresfilename TEXT COLLATE NOCASE, Simuqname TEXT COLLATE NOCASE);
CREATE TABLE Simulator_commands ([Index] INT, Command TEXT COLLATE NOCASE, DevName TEXT COLLATE NOCASE,
  CmdPmt TEXT COLLATE NOCASE, Response TEXT COLLATE NOCASE, ResPmt TEXT COLLATE NOCASE, CmdVal1 TEXT COLLATE NOCASE,
  CmdVal2 TEXT COLLATE NOCASE, CmdVal3 TEXT COLLATE NOCASE, CmdVal4 TEXT COLLATE NOCASE, CmdTyped BIT DEFAULT 0, Qid INT);
CREATE TABLE Simlet_Mqus (Qid INT, QName TEXT COLLATE NOCASE, Exp_Conf TEXT COLLATE NOCASE, noofqus INT);
CREATE TABLE Simlet_SubQus (Qid INT, SubQid INT, SubQname TEXT COLLATE NOCASE, SQtype TEXT COLLATE NOCASE, score INT DEFAULT 0);
CREATE TABLE Simlet_Ans (AnsId INT, AnsText TEXT COLLATE NOCASE, Qid INT, SubQid INT, CorrectAns BIT DEFAULT 0, AnsSel INT DEFAULT 0);
CREATE TABLE tblhtmlfilepath (Qid INT, htmlfilepath TEXT COLLATE NOCASE);

-- 1 and 2: router simulations on the exported labs in exp_conf; 3 and 4: simlets on the saved
-- configuration in user_conf; 5: an exhibit.
INSERT INTO QuestIds (Qid) VALUES (1), (2), (3), (4), (5);
INSERT INTO Questions VALUES
  (1, 'show interfaces terse lists each interface with its state and address; ping sends ICMP echo requests to an address.', NULL),
  (2, 'traceroute lists the routers on the way; configure enters configuration mode, where commit activates the candidate configuration.', NULL),
  (3, 'R1 and R2 share 10.0.0.0/24, R2 and R3 share 20.0.0.0/24; R2 routes between them.', NULL),
  (4, 'NA', NULL),
  (5, 'NA', 'exhibit\q5.png');

INSERT INTO Simulator_Confpath VALUES
  (1, 'lab1.jcf', 'NA', 'On R1 display the interfaces in brief and verify that R2 (10.0.0.2) can be reached.'),
  (2, 'lab2.jcf', 'NA', 'On R1 trace the route to R3 (20.0.0.2), then enter configuration mode and commit the configuration.');
INSERT INTO Simulator_commands VALUES
  (1, 'show interfaces terse', 'R1', '>', 'NA', 'NA', 'NA', 'NA', 'NA', 'NA', 0, 1),
  (2, 'ping 10.0.0.2', 'R1', '>', 'NA', 'NA', 'NA', 'NA', 'NA', 'NA', 0, 1),
  (3, 'traceroute 20.0.0.2', 'R1', '>', 'NA', 'NA', 'NA', 'NA', 'NA', 'NA', 0, 2),
  (4, 'configure', 'R1', '>', 'NA', 'NA', 'NA', 'NA', 'NA', 'NA', 0, 2),
  (5, 'commit', 'R1', '#', 'commit complete', 'NA', 'NA', 'NA', 'NA', 'NA', 0, 2);

INSERT INTO Simlet_Mqus VALUES
  (3, 'Three routers', 'simlet1.jcf', 3),
  (4, 'Router R2', 'simlet1.jcf', 2);
INSERT INTO Simlet_SubQus (Qid, SubQid, SubQname, SQtype) VALUES
  (3, 1, 'Which address does R2 have on its link to R1?', 'S'),
  (3, 2, 'Which addresses does R1 reach with ping? (Choose two.)', 'M'),
  (3, 3, 'Which model are the three routers?', 'S'),
  (4, 1, 'Which interfaces of R2 are linked to other routers? (Choose two.)', 'M'),
  (4, 2, 'Which router lies between R1 and R3?', 'S');
INSERT INTO Simlet_Ans (AnsId, AnsText, Qid, SubQid, CorrectAns) VALUES
  (1, '10.0.0.1', 3, 1, 0), (2, '10.0.0.2', 3, 1, 1), (3, '20.0.0.1', 3, 1, 0), (4, '20.0.0.2', 3, 1, 0),
  (1, '10.0.0.2', 3, 2, 1), (2, '20.0.0.2', 3, 2, 1), (3, '30.0.0.1', 3, 2, 0),
  (1, 'J2350', 3, 3, 0), (2, 'M10i', 3, 3, 1), (3, 'SRX550', 3, 3, 0),
  (1, 'fxp0', 4, 1, 0), (2, 'ge-0/0/0', 4, 1, 1), (3, 'ge-0/0/1', 4, 1, 1),
  (1, 'R1', 4, 2, 0), (2, 'R2', 4, 2, 1), (3, 'R3', 4, 2, 0);
