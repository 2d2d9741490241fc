-- The demo labs listed in app/labs-sim-demo.txt; labs 1 and 2 load (app/loadlabs-demo.txt), lab 3
-- does not. Their steps: one Lab_DemoAnswers row per device, one LabDemoConsole_Answers row per
-- command typed at that device's prompt.
INSERT INTO Lab_DemoExercises (labind, labname) VALUES (1, 'Lab 1 Interfaces and links');
INSERT INTO Lab_DemoExercises (labind, labname) VALUES (2, 'Lab 2 Configuration mode');
INSERT INTO Lab_DemoExercises (labind, labname) VALUES (3, 'Lab 3 Static routes');
INSERT INTO Lab_DemoAnswers (labind, devname) VALUES (1, 'R1');
INSERT INTO Lab_DemoAnswers (labind, devname) VALUES (2, 'R1');
INSERT INTO LabDemoConsole_Answers (labind, command, devname, prompt) VALUES (1, 'show interfaces terse', 'R1', '>');
INSERT INTO LabDemoConsole_Answers (labind, command, devname, prompt) VALUES (1, 'ping 10.0.0.2', 'R1', '>');
INSERT INTO LabDemoConsole_Answers (labind, command, devname, prompt) VALUES (2, 'configure', 'R1', '>');
INSERT INTO LabDemoConsole_Answers (labind, command, devname, prompt) VALUES (2, 'commit', 'R1', '#');
