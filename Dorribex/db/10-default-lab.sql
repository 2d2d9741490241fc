-- The default lab the console starts on with no lab loaded: three M10i routers R1, R2 and R3,
-- R1 ge-0/0/0 10.0.0.1/24 - R2 ge-0/0/0 10.0.0.2/24 and R2 ge-0/0/1 20.0.0.1/24 - R3 ge-0/0/0
-- 20.0.0.2/24 (masks in bits, 'UA' unassigned). The configuration text is app/jconfig_def.jcf.
INSERT INTO dev_names_def VALUES (1, 'R1');
INSERT INTO dev_names_def VALUES (2, 'R2');
INSERT INTO dev_names_def VALUES (3, 'R3');
INSERT INTO Device_def VALUES (1, 'M10i', 'R1');
INSERT INTO Device_def VALUES (1, 'M10i', 'R2');
INSERT INTO Device_def VALUES (1, 'M10i', 'R3');
INSERT INTO interface_details_def VALUES ('ge-0/0/0', '10.0.0.1', 1, '24', 'R2', 'ge-0/0/0', '10.0.0.2', '24', 'UA', 'd', 1);
INSERT INTO interface_details_def VALUES ('ge-0/0/1', 'UA', 1, 'UA', 'UA', 'UA', 'UA', 'UA', 'UA', 'd', 1);
INSERT INTO interface_details_def VALUES ('ge-0/0/0', '10.0.0.2', 1, '24', 'R1', 'ge-0/0/0', '10.0.0.1', '24', 'UA', 'd', 2);
INSERT INTO interface_details_def VALUES ('ge-0/0/1', '20.0.0.1', 1, '24', 'R3', 'ge-0/0/0', '20.0.0.2', '24', 'UA', 'd', 2);
INSERT INTO interface_details_def VALUES ('ge-0/0/0', '20.0.0.2', 1, '24', 'R2', 'ge-0/0/1', '20.0.0.1', '24', 'UA', 'd', 3);
INSERT INTO interface_details_def VALUES ('ge-0/0/1', 'UA', 1, 'UA', 'UA', 'UA', 'UA', 'UA', 'UA', 'd', 3);
INSERT INTO tempjweb VALUES (0);
