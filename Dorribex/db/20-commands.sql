-- Console command tree, configuration mode: the verbs the "#" prompt dispatches, the om rows
-- configure and quit, and the hierarchy after set/edit (commandmode 'cm', routers: ref 1) for the
-- statements procto_checkthecomandtyped acts on, down to commands13. Child ref = parent cmd_index;
-- cmd_index below 5000. Flags: nextlevel, leaf_stmt (keyword plus value; edit cannot enter it),
-- nextcmd_same_hierarchy (the next word belongs to the same block name, e.g. "unit 0"); the help
-- lists the children of a value only when they are leaf statements or have that flag.
INSERT INTO configmode_cmds1 VALUES ('annotate', 'Annotate the statement with a comment');
INSERT INTO configmode_cmds1 VALUES ('commit', 'Commit current set of changes');
INSERT INTO configmode_cmds1 VALUES ('delete', 'Delete a data element');
INSERT INTO configmode_cmds1 VALUES ('edit', 'Edit a sub-element');
INSERT INTO configmode_cmds1 VALUES ('exit', 'Exit from this level');
INSERT INTO configmode_cmds1 VALUES ('load', 'Load configuration from ASCII file');
INSERT INTO configmode_cmds1 VALUES ('quit', 'Quit from this level');
INSERT INTO configmode_cmds1 VALUES ('rename', 'Rename a statement');
INSERT INTO configmode_cmds1 VALUES ('rollback', 'Roll back to previous committed configuration');
INSERT INTO configmode_cmds1 VALUES ('run', 'Run an operational-mode command');
INSERT INTO configmode_cmds1 VALUES ('save', 'Save configuration to ASCII file');
INSERT INTO configmode_cmds1 VALUES ('set', 'Set a parameter');
INSERT INTO configmode_cmds1 VALUES ('show', 'Show a parameter');
INSERT INTO configmode_cmds1 VALUES ('top', 'Exit to top level of configuration');
INSERT INTO configmode_cmds1 VALUES ('up', 'Exit one level of configuration');

INSERT INTO commands1 VALUES (1, 1, 'om', 'configure', 'Manipulate software configuration information', 0, 1, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands1 VALUES (2, 1, 'om', 'quit', 'Exit the management session', 0, 1, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands1 VALUES (3, 2, 'om', 'configure', 'Manipulate software configuration information', 0, 1, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands1 VALUES (4, 2, 'om', 'quit', 'Exit the management session', 0, 1, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands1 VALUES (11, 1, 'cm', 'system', 'System parameters', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands1 VALUES (12, 1, 'cm', 'interfaces', 'Interface configuration', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands1 VALUES (13, 1, 'cm', 'routing-options', 'Protocol-independent routing option configuration', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands1 VALUES (14, 1, 'cm', 'protocols', 'Routing protocol configuration', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands1 VALUES (15, 1, 'cm', 'security', 'Security configuration', 1, 0, 0, NULL, NULL, NULL, NULL);

-- system host-name <host-name>
INSERT INTO commands2 VALUES (201, 11, 'host-name', 'Hostname for this router', 1, 1, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands3 VALUES (301, 201, '<host-name>', 'Hostname for this router', 0, 1, 0, 'hostname', NULL, NULL, NULL);
-- interfaces <interface-name> unit <logical_unit_number> family inet address <address>
INSERT INTO commands2 VALUES (202, 12, '<interface-name>', 'Interface name', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands3 VALUES (302, 202, 'unit', 'Logical interface', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands4 VALUES (401, 302, '<logical_unit_number>', 'Interface unit number (0..16384)', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands5 VALUES (501, 401, 'family', 'Protocol family', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands6 VALUES (601, 501, '<protocol-family>', 'inet  IPv4 parameters', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands7 VALUES (701, 601, 'address', 'Interface address/destination prefix', 1, 1, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands8 VALUES (801, 701, '<address>', 'Interface address/destination prefix', 0, 1, 0, 'address', NULL, NULL, NULL);
-- routing-options static route <destination-prefix> next-hop <nexthop_address>
INSERT INTO commands2 VALUES (203, 13, 'static', 'Static routes', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands3 VALUES (303, 203, 'route', 'Static route', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands4 VALUES (402, 303, '<destination-prefix>', 'Destination IP address or prefix', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands5 VALUES (502, 402, 'next-hop', 'Next hop to destination', 1, 1, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands6 VALUES (602, 502, '<nexthop_address>', 'Next hop address', 0, 1, 0, NULL, NULL, NULL, NULL);
-- protocols ospf area <area-id> interface <interface-name>
INSERT INTO commands2 VALUES (204, 14, 'ospf', 'OSPF configuration', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands3 VALUES (304, 204, 'area', 'Configure an OSPF area', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands4 VALUES (403, 304, '<area-id>', 'Area ID', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands5 VALUES (503, 403, 'interface', 'Include an interface in this area', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands6 VALUES (603, 503, '<interface-name>', 'Interface name', 0, 1, 0, NULL, NULL, NULL, NULL);
-- security policies from-zone <source-zone-name> to-zone <destination-zone-name> policy
-- <policy-names> then permit tunnel ipsec-vpn <vpn-name>
INSERT INTO commands2 VALUES (205, 15, 'policies', 'Network security policies', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands3 VALUES (305, 205, 'from-zone', 'Policies from this zone', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands4 VALUES (404, 305, '<source-zone-name>', 'Source zone', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands5 VALUES (504, 404, 'to-zone', 'Destination zone', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands6 VALUES (604, 504, '<destination-zone-name>', 'Destination zone', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands7 VALUES (702, 604, 'policy', 'Security policy in this zone-to-zone direction', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands8 VALUES (802, 702, '<policy-names>', 'Security policy name', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands9 VALUES (901, 802, 'then', 'Action to take when a packet matches', 1, 0, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands10 VALUES (1001, 901, 'permit', 'Permit the packet', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands11 VALUES (1101, 1001, 'tunnel', 'Tunnel the packet', 1, 0, 0, NULL, NULL, NULL, NULL);
INSERT INTO commands12 VALUES (1201, 1101, 'ipsec-vpn', 'IPsec VPN to tunnel through', 1, 1, 1, NULL, NULL, NULL, NULL);
INSERT INTO commands13 VALUES (1301, 1201, '<vpn-name>', 'Name of the VPN', 0, 1, 0, NULL, NULL, NULL, NULL);
