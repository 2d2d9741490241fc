-- Lab progress rows for the main window's backup/restore: restore reads every one of these twelve
-- tables back from backup.xml, and an empty table is not written there. One plain lab 1 on R1 each
-- (the three console demo tables hold the demo labs of 40-labs.sql).
INSERT INTO Lab_Exercises (labind, labname) VALUES (1, 'Lab 1');
INSERT INTO Lab_Answers (labind, devname) VALUES (1, 'R1');
INSERT INTO LabConsole_Answers (labind, command, devname) VALUES (1, 'show version', 'R1');
INSERT INTO Lab_GUIExercises (labind, labname) VALUES (1, 'Lab 1');
INSERT INTO Lab_GUIAnswers (labind, devname) VALUES (1, 'R1');
INSERT INTO LabGUI_CorAnswers (labind, devname, corans) VALUES (1, 'R1', 'show version');
INSERT INTO Lab_DemoGUIExercises (labind, labname) VALUES (1, 'Lab 1');
INSERT INTO Lab_DemoGUIAnswers (labind, devname) VALUES (1, 'R1');
INSERT INTO LabDemoGUI_CorAnswers (labind, devname, corans) VALUES (1, 'R1', 'show version');
