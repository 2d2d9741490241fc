-- Schema of junos_cmds.mdb, the simulator's database, as SQLite (the build turns the db/*.sql scripts,
-- in name order, into the file). Text columns compare without case as Jet does; INT comes back as
-- Int32 and BIT as Boolean through Mono.Data.Sqlite. Column order matters: tables are read by
-- ordinal, copied with insert ... select *, and loaded positionally from .tbl files.

CREATE TABLE commands1 (
  cmd_index INT,
  ref INT,
  commandmode TEXT COLLATE NOCASE,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands2 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands3 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands4 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands5 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands6 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands7 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands8 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands9 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands10 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands11 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands12 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE commands13 (
  cmd_index INT,
  ref INT,
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE,
  nextlevel BIT DEFAULT 0,
  leaf_stmt BIT DEFAULT 0,
  nextcmd_same_hierarchy BIT DEFAULT 0,
  routvar1 TEXT COLLATE NOCASE,
  routvar2 TEXT COLLATE NOCASE,
  routvar3 TEXT COLLATE NOCASE,
  routvar4 TEXT COLLATE NOCASE
);
CREATE TABLE configmode_cmds1 (
  command TEXT COLLATE NOCASE,
  command_desc TEXT COLLATE NOCASE
);
CREATE TABLE dev_names_def (
  dev_num INT,
  dev_name TEXT COLLATE NOCASE
);
CREATE TABLE Device_def (
  Dev_Index INT,
  Dev_Cat TEXT COLLATE NOCASE,
  Device_Name TEXT COLLATE NOCASE
);
CREATE TABLE Device_Models (
  device_id INT,
  device_name TEXT COLLATE NOCASE,
  device_model TEXT COLLATE NOCASE,
  configure BIT DEFAULT 0,
  device_info TEXT COLLATE NOCASE,
  image_path TEXT COLLATE NOCASE
);
CREATE TABLE devicetemplate (
  Sno INT,
  device TEXT COLLATE NOCASE
);
CREATE TABLE GPIM_SlotInfo (
  gpim_id INT,
  devmodel_id INT,
  gpim_des TEXT COLLATE NOCASE,
  noof_gpimslots INT,
  XPIM BIT DEFAULT 0
);
CREATE TABLE interface_details_def (
  interface_name TEXT COLLATE NOCASE,
  interface_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  interface_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_group TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT
);
CREATE TABLE ip (
  ip_index INT,
  hostname TEXT COLLATE NOCASE,
  interfacetype TEXT COLLATE NOCASE
);
CREATE TABLE Lab_Answers (
  labind INT,
  devname TEXT COLLATE NOCASE,
  labsuccess BIT DEFAULT 0
);
CREATE TABLE Lab_DemoAnswers (
  labind INT,
  devname TEXT COLLATE NOCASE,
  labsuccess BIT DEFAULT 0
);
CREATE TABLE Lab_DemoExercises (
  labind INT,
  labname TEXT COLLATE NOCASE,
  lab_col2 TEXT COLLATE NOCASE,
  lab_col3 TEXT COLLATE NOCASE,
  last_attempted BIT DEFAULT 0,
  lab_completed BIT DEFAULT 0,
  lab_reset BIT DEFAULT 0,
  lab_conf_filename TEXT COLLATE NOCASE DEFAULT 'NA',
  lab_bookmarked BIT DEFAULT 0
);
CREATE TABLE Lab_DemoGUIAnswers (
  labind INT,
  devname TEXT COLLATE NOCASE,
  labsuccess BIT DEFAULT 0
);
CREATE TABLE Lab_DemoGUIExercises (
  labind INT,
  labname TEXT COLLATE NOCASE,
  lab_col2 TEXT COLLATE NOCASE,
  lab_col3 TEXT COLLATE NOCASE,
  last_attempted BIT DEFAULT 0,
  lab_completed BIT DEFAULT 0,
  lab_reset BIT DEFAULT 0,
  lab_conf_filename TEXT COLLATE NOCASE DEFAULT 'NA',
  lab_bookmarked BIT DEFAULT 0
);
CREATE TABLE Lab_Exercises (
  labind INT,
  labname TEXT COLLATE NOCASE,
  lab_col2 TEXT COLLATE NOCASE,
  lab_col3 TEXT COLLATE NOCASE,
  last_attempted BIT DEFAULT 0,
  lab_completed BIT DEFAULT 0,
  lab_reset BIT DEFAULT 0,
  lab_conf_filename TEXT COLLATE NOCASE DEFAULT 'NA',
  lab_bookmarked BIT DEFAULT 0
);
CREATE TABLE Lab_GUIAnswers (
  labind INT,
  devname TEXT COLLATE NOCASE,
  labsuccess BIT DEFAULT 0
);
CREATE TABLE Lab_GUIExercises (
  labind INT,
  labname TEXT COLLATE NOCASE,
  lab_col2 TEXT COLLATE NOCASE,
  lab_col3 TEXT COLLATE NOCASE,
  last_attempted BIT DEFAULT 0,
  lab_completed BIT DEFAULT 0,
  lab_reset BIT DEFAULT 0,
  lab_conf_filename TEXT COLLATE NOCASE DEFAULT 'NA',
  lab_bookmarked BIT DEFAULT 0
);
CREATE TABLE LabConsole_Answers (
  labind INT,
  command TEXT COLLATE NOCASE,
  devname TEXT COLLATE NOCASE,
  prompt TEXT COLLATE NOCASE,
  userans BIT DEFAULT 0
);
CREATE TABLE LabDemoConsole_Answers (
  labind INT,
  command TEXT COLLATE NOCASE,
  devname TEXT COLLATE NOCASE,
  prompt TEXT COLLATE NOCASE,
  userans BIT DEFAULT 0
);
CREATE TABLE LabDemoGUI_CorAnswers (
  labind INT,
  devname TEXT COLLATE NOCASE,
  corans TEXT COLLATE NOCASE,
  userans BIT DEFAULT 0
);
CREATE TABLE LabGUI_CorAnswers (
  labind INT,
  devname TEXT COLLATE NOCASE,
  corans TEXT COLLATE NOCASE,
  userans BIT DEFAULT 0
);
CREATE TABLE Media_Info (
  pimslot_id INT,
  media_type TEXT COLLATE NOCASE,
  noofports INT
);
CREATE TABLE Media_Info1 (
  pimslot_id INT,
  media_type TEXT COLLATE NOCASE,
  noofports INT
);
CREATE TABLE PIM_SlotInfo (
  pim_id INT,
  devmodel_id INT,
  pim_des TEXT COLLATE NOCASE,
  noof_pimslots INT
);
CREATE TABLE sub_int_det (
  ref INT
);
CREATE TABLE tbl_wirelesscontroller_corans (
  labind INT,
  corans TEXT COLLATE NOCASE,
  userans BIT DEFAULT 0,
  useranstext TEXT COLLATE NOCASE
);
CREATE TABLE tempjweb (
  statusof_jweb BIT DEFAULT 0
);
CREATE TABLE ACL_pmt (
  filter_name TEXT COLLATE NOCASE,
  term_name TEXT COLLATE NOCASE,
  SAddr TEXT COLLATE NOCASE,
  SMask TEXT COLLATE NOCASE,
  DAddr TEXT COLLATE NOCASE,
  DMask TEXT COLLATE NOCASE,
  Protocol_type TEXT COLLATE NOCASE,
  port_type TEXT COLLATE NOCASE,
  then_action TEXT COLLATE NOCASE,
  ref INT
);
CREATE TABLE ACL_rol (
  filter_name TEXT COLLATE NOCASE,
  term_name TEXT COLLATE NOCASE,
  SAddr TEXT COLLATE NOCASE,
  SMask TEXT COLLATE NOCASE,
  DAddr TEXT COLLATE NOCASE,
  DMask TEXT COLLATE NOCASE,
  Protocol_type TEXT COLLATE NOCASE,
  port_type TEXT COLLATE NOCASE,
  then_action TEXT COLLATE NOCASE,
  ref INT
);
CREATE TABLE ACL_temp (
  filter_name TEXT COLLATE NOCASE,
  term_name TEXT COLLATE NOCASE,
  SAddr TEXT COLLATE NOCASE,
  SMask TEXT COLLATE NOCASE,
  DAddr TEXT COLLATE NOCASE,
  DMask TEXT COLLATE NOCASE,
  Protocol_type TEXT COLLATE NOCASE,
  port_type TEXT COLLATE NOCASE,
  then_action TEXT COLLATE NOCASE,
  ref INT
);
CREATE TABLE ACLfilterinout_pmt (
  int_name TEXT COLLATE NOCASE,
  filter_input TEXT COLLATE NOCASE DEFAULT '',
  filter_output TEXT COLLATE NOCASE DEFAULT '',
  ref INT
);
CREATE TABLE ACLfilterinout_rol (
  int_name TEXT COLLATE NOCASE,
  filter_input TEXT COLLATE NOCASE DEFAULT '',
  filter_output TEXT COLLATE NOCASE DEFAULT '',
  ref INT
);
CREATE TABLE ACLfilterinout_temp (
  int_name TEXT COLLATE NOCASE,
  filter_input TEXT COLLATE NOCASE DEFAULT '',
  filter_output TEXT COLLATE NOCASE DEFAULT '',
  ref INT
);
CREATE TABLE Address_Book (
  add_bookname TEXT COLLATE NOCASE,
  ref INT
);
CREATE TABLE Address_Book_Address (
  add_bookname TEXT COLLATE NOCASE,
  address_name TEXT COLLATE NOCASE,
  address_prefix TEXT COLLATE NOCASE,
  address_setname TEXT COLLATE NOCASE,
  ref INT
);
CREATE TABLE Address_Book_AddressSet (
  address_setname TEXT COLLATE NOCASE,
  add_bookname TEXT COLLATE NOCASE,
  ref INT
);
CREATE TABLE area_pmt (
  area_index INT DEFAULT 0,
  area_num INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  area_type TEXT COLLATE NOCASE DEFAULT 'UA',
  con_to_backbone BIT DEFAULT 0
);
CREATE TABLE area_roll (
  area_index INT DEFAULT 0,
  area_num INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  area_type TEXT COLLATE NOCASE DEFAULT 'UA',
  con_to_backbone BIT DEFAULT 0
);
CREATE TABLE area_temp (
  area_index INT DEFAULT 0,
  area_num INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  area_type TEXT COLLATE NOCASE DEFAULT 'UA',
  con_to_backbone BIT DEFAULT 0
);
CREATE TABLE BGP_details_pmt (
  as_number INT DEFAULT 0,
  router_id TEXT COLLATE NOCASE DEFAULT '',
  dev_num INT
);
CREATE TABLE BGP_details_roll (
  as_number INT DEFAULT 0,
  router_id TEXT COLLATE NOCASE DEFAULT '',
  dev_num INT
);
CREATE TABLE BGP_details_temp (
  as_number INT DEFAULT 0,
  router_id TEXT COLLATE NOCASE DEFAULT '',
  dev_num INT
);
CREATE TABLE BGP_negdetails_pmt (
  group_name TEXT COLLATE NOCASE DEFAULT 'UA',
  type_name TEXT COLLATE NOCASE DEFAULT 'UA',
  local_as TEXT COLLATE NOCASE DEFAULT 'UA',
  peer_address TEXT COLLATE NOCASE DEFAULT 'UA',
  peer_as INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  hold_time INT DEFAULT 0
);
CREATE TABLE BGP_negdetails_roll (
  group_name TEXT COLLATE NOCASE DEFAULT 'UA',
  type_name TEXT COLLATE NOCASE DEFAULT 'UA',
  local_as TEXT COLLATE NOCASE DEFAULT 'UA',
  peer_address TEXT COLLATE NOCASE DEFAULT 'UA',
  peer_as INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  hold_time INT DEFAULT 0
);
CREATE TABLE BGP_negdetails_temp (
  group_name TEXT COLLATE NOCASE DEFAULT 'UA',
  type_name TEXT COLLATE NOCASE DEFAULT 'UA',
  local_as TEXT COLLATE NOCASE DEFAULT 'UA',
  peer_address TEXT COLLATE NOCASE DEFAULT 'UA',
  peer_as INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  hold_time INT DEFAULT 0
);
CREATE TABLE destnat_pmt (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_port INT DEFAULT 0,
  dest_poolname TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE destnat_roll (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_port INT DEFAULT 0,
  dest_poolname TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE destnat_temp (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_port INT DEFAULT 0,
  dest_poolname TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE destnatpool_pmt (
  pool_name TEXT COLLATE NOCASE DEFAULT 'UA',
  destadd_range TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_port INT DEFAULT 0,
  ref INT DEFAULT 0
);
CREATE TABLE destnatpool_roll (
  pool_name TEXT COLLATE NOCASE DEFAULT 'UA',
  destadd_range TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_port INT DEFAULT 0,
  ref INT DEFAULT 0
);
CREATE TABLE destnatpool_temp (
  pool_name TEXT COLLATE NOCASE DEFAULT 'UA',
  destadd_range TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_port INT DEFAULT 0,
  ref INT DEFAULT 0
);
CREATE TABLE dev_names (
  dev_num INT,
  dev_name TEXT COLLATE NOCASE
);
CREATE TABLE Device (
  Dev_Index INT,
  Dev_Cat TEXT COLLATE NOCASE,
  Device_Name TEXT COLLATE NOCASE
);
CREATE TABLE devmodel_info (
  devmodel_id INT,
  dev_name TEXT COLLATE NOCASE,
  devmodel_name TEXT COLLATE NOCASE
);
CREATE TABLE DHCP_Details_pmt (
  dhcp_subnet TEXT COLLATE NOCASE DEFAULT 'UA',
  ipaddrange_low TEXT COLLATE NOCASE DEFAULT 'UA',
  ipaddrange_high TEXT COLLATE NOCASE DEFAULT 'UA',
  dnsserver_add TEXT COLLATE NOCASE DEFAULT 'UA',
  defgate_router TEXT COLLATE NOCASE DEFAULT 'UA',
  domain_name TEXT COLLATE NOCASE DEFAULT 'UA',
  deflease_time INT DEFAULT 0,
  dhcp_col7 TEXT COLLATE NOCASE DEFAULT 'UA',
  maxlease_time INT DEFAULT 0,
  server_identifier TEXT COLLATE NOCASE DEFAULT 'UA',
  devname TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  dhcp_col13 TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  dhcp_col16 BIT DEFAULT 0,
  dhcp_col17 TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE DHCP_Details_roll (
  dhcp_subnet TEXT COLLATE NOCASE DEFAULT 'UA',
  ipaddrange_low TEXT COLLATE NOCASE DEFAULT 'UA',
  ipaddrange_high TEXT COLLATE NOCASE DEFAULT 'UA',
  dnsserver_add TEXT COLLATE NOCASE DEFAULT 'UA',
  defgate_router TEXT COLLATE NOCASE DEFAULT 'UA',
  domain_name TEXT COLLATE NOCASE DEFAULT 'UA',
  deflease_time INT DEFAULT 0,
  dhcp_col7 TEXT COLLATE NOCASE DEFAULT 'UA',
  maxlease_time INT DEFAULT 0,
  server_identifier TEXT COLLATE NOCASE DEFAULT 'UA',
  devname TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  dhcp_col13 TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  dhcp_col16 BIT DEFAULT 0,
  dhcp_col17 TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE DHCP_Details_temp (
  dhcp_subnet TEXT COLLATE NOCASE DEFAULT 'UA',
  ipaddrange_low TEXT COLLATE NOCASE DEFAULT 'UA',
  ipaddrange_high TEXT COLLATE NOCASE DEFAULT 'UA',
  dnsserver_add TEXT COLLATE NOCASE DEFAULT 'UA',
  defgate_router TEXT COLLATE NOCASE DEFAULT 'UA',
  domain_name TEXT COLLATE NOCASE DEFAULT 'UA',
  deflease_time INT DEFAULT 0,
  dhcp_col7 TEXT COLLATE NOCASE DEFAULT 'UA',
  maxlease_time INT DEFAULT 0,
  server_identifier TEXT COLLATE NOCASE DEFAULT 'UA',
  devname TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  dhcp_col13 TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  dhcp_col16 BIT DEFAULT 0,
  dhcp_col17 TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE DHCP_intDetails_pmt (
  devnum INT,
  devname TEXT COLLATE NOCASE,
  inbound_traffic BIT DEFAULT 0,
  int_name TEXT COLLATE NOCASE
);
CREATE TABLE DHCP_intDetails_temp (
  devnum INT,
  devname TEXT COLLATE NOCASE,
  inbound_traffic BIT DEFAULT 0,
  int_name TEXT COLLATE NOCASE
);
CREATE TABLE from_matchconditions_pmt (
  match_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  prefix_list TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE from_matchconditions_roll (
  match_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  prefix_list TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE from_matchconditions_temp (
  match_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  prefix_list TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE gropus_pmt (
  groups_index INT DEFAULT 0,
  group_name TEXT COLLATE NOCASE DEFAULT 'UA',
  export_policy TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE gropus_roll (
  groups_index INT DEFAULT 0,
  group_name TEXT COLLATE NOCASE DEFAULT 'UA',
  export_policy TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE gropus_temp (
  groups_index INT DEFAULT 0,
  group_name TEXT COLLATE NOCASE DEFAULT 'UA',
  export_policy TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE host_inbound_services (
  devnum INT,
  devname TEXT COLLATE NOCASE
);
CREATE TABLE hostnames (
  ID INT,
  hostname TEXT COLLATE NOCASE,
  xpos INT DEFAULT 0,
  ypos INT DEFAULT 0,
  devtempid INT
);
CREATE TABLE ike_gateway_pmt (
  gateway_name TEXT COLLATE NOCASE DEFAULT 'UA',
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  gateway_address TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ike_gateway_temp (
  gateway_name TEXT COLLATE NOCASE DEFAULT 'UA',
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  gateway_address TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ike_policy_pmt (
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  mode TEXT COLLATE NOCASE DEFAULT 'UA',
  proposal_name TEXT COLLATE NOCASE DEFAULT 'UA',
  pre_shared_key TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ike_policy_temp (
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  mode TEXT COLLATE NOCASE DEFAULT 'UA',
  proposal_name TEXT COLLATE NOCASE DEFAULT 'UA',
  pre_shared_key TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ike_proposal_pmt (
  proposal_name TEXT COLLATE NOCASE DEFAULT 'UA',
  authentication_method TEXT COLLATE NOCASE DEFAULT 'UA',
  dh_group TEXT COLLATE NOCASE DEFAULT 'UA',
  authentication_algorithm TEXT COLLATE NOCASE DEFAULT 'UA',
  encryption_algorithm TEXT COLLATE NOCASE DEFAULT 'UA',
  lifetime_seconds TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ike_proposal_temp (
  proposal_name TEXT COLLATE NOCASE DEFAULT 'UA',
  authentication_method TEXT COLLATE NOCASE DEFAULT 'UA',
  dh_group TEXT COLLATE NOCASE DEFAULT 'UA',
  authentication_algorithm TEXT COLLATE NOCASE DEFAULT 'UA',
  encryption_algorithm TEXT COLLATE NOCASE DEFAULT 'UA',
  lifetime_seconds TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE interface_details_pmt (
  interface_name TEXT COLLATE NOCASE,
  interface_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  interface_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_group TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT
);
CREATE TABLE interface_details_roll (
  interface_name TEXT COLLATE NOCASE,
  interface_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  interface_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_group TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT
);
CREATE TABLE interface_details_temp (
  interface_name TEXT COLLATE NOCASE,
  interface_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  interface_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_interface_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_group TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT
);
CREATE TABLE interface_holdtime_pmt (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  up_holdtime INT DEFAULT 0,
  down_holdtime INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE interface_holdtime_roll (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  up_holdtime INT DEFAULT 0,
  down_holdtime INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE interface_holdtime_temp (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  up_holdtime INT DEFAULT 0,
  down_holdtime INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE IP_Info (
  mediatype TEXT COLLATE NOCASE,
  ipadd TEXT COLLATE NOCASE DEFAULT 'UA',
  maskadd TEXT COLLATE NOCASE DEFAULT 'UA',
  hostname TEXT COLLATE NOCASE,
  connected BIT DEFAULT 0,
  todevice TEXT COLLATE NOCASE DEFAULT 'UA',
  tointerface TEXT COLLATE NOCASE DEFAULT 'UA',
  lineno INT DEFAULT 0,
  media_cat TEXT COLLATE NOCASE,
  label_x INT DEFAULT 0,
  label_y INT DEFAULT 0,
  Srno INT DEFAULT 0
);
CREATE TABLE ipsec_policy_pmt (
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  secret_key TEXT COLLATE NOCASE DEFAULT 'UA',
  proposal_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ipsec_policy_temp (
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  secret_key TEXT COLLATE NOCASE DEFAULT 'UA',
  proposal_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ipsec_policybasedvpn_pmt (
  from_zone_name TEXT COLLATE NOCASE DEFAULT 'UA',
  to_zone_name TEXT COLLATE NOCASE DEFAULT 'UA',
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  source_address TEXT COLLATE NOCASE DEFAULT 'UA',
  destination_address TEXT COLLATE NOCASE DEFAULT 'UA',
  match_application TEXT COLLATE NOCASE DEFAULT 'UA',
  then_action TEXT COLLATE NOCASE DEFAULT 'UA',
  ipsec_vpn_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ipsec_tunnel_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ipsec_policybasedvpn_temp (
  from_zone_name TEXT COLLATE NOCASE DEFAULT 'UA',
  to_zone_name TEXT COLLATE NOCASE DEFAULT 'UA',
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  source_address TEXT COLLATE NOCASE DEFAULT 'UA',
  destination_address TEXT COLLATE NOCASE DEFAULT 'UA',
  match_application TEXT COLLATE NOCASE DEFAULT 'UA',
  then_action TEXT COLLATE NOCASE DEFAULT 'UA',
  ipsec_vpn_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ipsec_tunnel_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ipsec_proposal_pmt (
  proposal_name TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol_name TEXT COLLATE NOCASE DEFAULT 'UA',
  authentication_algorithm TEXT COLLATE NOCASE DEFAULT 'UA',
  encryption_algorithm TEXT COLLATE NOCASE DEFAULT 'UA',
  lifetime_seconds INT DEFAULT 0,
  ref INT DEFAULT 0
);
CREATE TABLE ipsec_proposal_temp (
  proposal_name TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol_name TEXT COLLATE NOCASE DEFAULT 'UA',
  authentication_algorithm TEXT COLLATE NOCASE DEFAULT 'UA',
  encryption_algorithm TEXT COLLATE NOCASE DEFAULT 'UA',
  lifetime_seconds INT DEFAULT 0,
  ref INT DEFAULT 0
);
CREATE TABLE ipsec_vpntunnel_pmt (
  vpn_name TEXT COLLATE NOCASE DEFAULT 'UA',
  bind_interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  gateway_name TEXT COLLATE NOCASE DEFAULT 'UA',
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  established_tunnels TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE ipsec_vpntunnel_temp (
  vpn_name TEXT COLLATE NOCASE DEFAULT 'UA',
  bind_interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  gateway_name TEXT COLLATE NOCASE DEFAULT 'UA',
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  established_tunnels TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE IPV6_Info_pmt (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_fulladd TEXT COLLATE NOCASE DEFAULT 'UA',
  subnet_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  eui_format BIT DEFAULT 0,
  link_localaddr TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_entadd TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_id TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  int_index INT DEFAULT 0,
  ipv6_enable BIT DEFAULT 0,
  ref INT DEFAULT 0
);
CREATE TABLE IPV6_Info_roll (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_fulladd TEXT COLLATE NOCASE DEFAULT 'UA',
  subnet_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  eui_format BIT DEFAULT 0,
  link_localaddr TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_entadd TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_id TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  int_index INT DEFAULT 0,
  ipv6_enable BIT DEFAULT 0,
  ref INT DEFAULT 0
);
CREATE TABLE IPV6_Info_temp (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_fulladd TEXT COLLATE NOCASE DEFAULT 'UA',
  subnet_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  eui_format BIT DEFAULT 0,
  link_localaddr TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_entadd TEXT COLLATE NOCASE DEFAULT 'UA',
  interface_id TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  int_index INT DEFAULT 0,
  ipv6_enable BIT DEFAULT 0,
  ref INT DEFAULT 0
);
CREATE TABLE linestart_endx (
  hostname TEXT COLLATE NOCASE,
  stx BIT DEFAULT 0,
  endx BIT DEFAULT 0,
  lineno INT DEFAULT 0,
  interface_name TEXT COLLATE NOCASE
);
CREATE TABLE MPLS_det_pmt (
  interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0,
  family BIT DEFAULT 0,
  protocolmpls BIT DEFAULT 0,
  protocolldp BIT DEFAULT 0
);
CREATE TABLE MPLS_det_roll (
  interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0,
  family BIT DEFAULT 0,
  protocolmpls BIT DEFAULT 0,
  protocolldp BIT DEFAULT 0
);
CREATE TABLE MPLS_det_temp (
  interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0,
  family BIT DEFAULT 0,
  protocolmpls BIT DEFAULT 0,
  protocolldp BIT DEFAULT 0
);
CREATE TABLE neighbors_pmt (
  neigh_index INT DEFAULT 0,
  neighbor_name TEXT COLLATE NOCASE DEFAULT 'UA',
  import_policy TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE neighbors_roll (
  neigh_index INT DEFAULT 0,
  neighbor_name TEXT COLLATE NOCASE DEFAULT 'UA',
  import_policy TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE neighbors_temp (
  neigh_index INT DEFAULT 0,
  neighbor_name TEXT COLLATE NOCASE DEFAULT 'UA',
  import_policy TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE netdgm_devcoord (
  CtlID INT,
  CtlType TEXT COLLATE NOCASE,
  CtlLeft INT,
  CtlTop INT,
  CtlWidth INT,
  CtlHeight INT,
  CtlName TEXT COLLATE NOCASE
);
CREATE TABLE ospf_interfaces_pmt (
  ospf_index INT DEFAULT 0,
  interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE ospf_interfaces_roll (
  ospf_index INT DEFAULT 0,
  interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE ospf_interfaces_temp (
  ospf_index INT DEFAULT 0,
  interface_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE ospf_neighbors_pmt (
  ospf_index INT DEFAULT 0,
  neighbor TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE ospf_neighbors_roll (
  ospf_index INT DEFAULT 0,
  neighbor TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE ospf_neighbors_temp (
  ospf_index INT DEFAULT 0,
  neighbor TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  dev_num INT DEFAULT 0
);
CREATE TABLE pcipv4prop (
  hostname TEXT COLLATE NOCASE,
  interfacetype TEXT COLLATE NOCASE,
  ipadd TEXT COLLATE NOCASE DEFAULT '',
  maskadd TEXT COLLATE NOCASE DEFAULT '',
  defgateway TEXT COLLATE NOCASE DEFAULT '',
  prefdns TEXT COLLATE NOCASE DEFAULT '',
  altdns TEXT COLLATE NOCASE DEFAULT '',
  ipautomatic BIT DEFAULT 0,
  dnsautomatic BIT DEFAULT 0,
  macaddr TEXT COLLATE NOCASE DEFAULT ''
);
CREATE TABLE poe_details_pmt (
  poe_guardband INT DEFAULT 0,
  poe_management TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0
);
CREATE TABLE poe_details_roll (
  poe_guardband INT DEFAULT 0,
  poe_management TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0
);
CREATE TABLE poe_details_temp (
  poe_guardband INT DEFAULT 0,
  poe_management TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0
);
CREATE TABLE poe_intdetails_pmt (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  max_power NUMERIC DEFAULT 0,
  priority TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE poe_intdetails_roll (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  max_power NUMERIC DEFAULT 0,
  priority TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE poe_intdetails_temp (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  max_power NUMERIC DEFAULT 0,
  priority TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE Router_macaddr (
  devnum INT,
  devname TEXT COLLATE NOCASE,
  int_name TEXT COLLATE NOCASE,
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE sourcenat_pmt (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  to_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  source_add TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_add TEXT COLLATE NOCASE DEFAULT 'UA',
  then_action TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE sourcenat_roll (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  to_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  source_add TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_add TEXT COLLATE NOCASE DEFAULT 'UA',
  then_action TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE sourcenat_temp (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  to_zonename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  source_add TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_add TEXT COLLATE NOCASE DEFAULT 'UA',
  then_action TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0
);
CREATE TABLE sourcenatpool_pmt (
  pool_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_address TEXT COLLATE NOCASE DEFAULT 'UA',
  to_address TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  port_notrans BIT DEFAULT 0
);
CREATE TABLE sourcenatpool_roll (
  pool_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_address TEXT COLLATE NOCASE DEFAULT 'UA',
  to_address TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  port_notrans BIT DEFAULT 0
);
CREATE TABLE sourcenatpool_temp (
  pool_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_address TEXT COLLATE NOCASE DEFAULT 'UA',
  to_address TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  port_notrans BIT DEFAULT 0
);
CREATE TABLE static_routes_pmt (
  dest_ip TEXT COLLATE NOCASE,
  dest_mask TEXT COLLATE NOCASE,
  nexthop_ip TEXT COLLATE NOCASE,
  preference INT DEFAULT 0,
  metric INT DEFAULT 0,
  route_active BIT DEFAULT 0,
  dev_num INT
);
CREATE TABLE static_routes_roll (
  dest_ip TEXT COLLATE NOCASE,
  dest_mask TEXT COLLATE NOCASE,
  nexthop_ip TEXT COLLATE NOCASE,
  preference INT DEFAULT 0,
  metric INT DEFAULT 0,
  route_active BIT DEFAULT 0,
  dev_num INT
);
CREATE TABLE static_routes_temp (
  dest_ip TEXT COLLATE NOCASE,
  dest_mask TEXT COLLATE NOCASE,
  nexthop_ip TEXT COLLATE NOCASE,
  preference INT DEFAULT 0,
  metric INT DEFAULT 0,
  route_active BIT DEFAULT 0,
  dev_num INT
);
CREATE TABLE staticnat_pmt (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  staticnat_prefix TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE staticnat_roll (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  staticnat_prefix TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE staticnat_temp (
  ruleset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  from_interfacename TEXT COLLATE NOCASE DEFAULT 'UA',
  rule_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  staticnat_prefix TEXT COLLATE NOCASE DEFAULT 'UA',
  ref INT DEFAULT 0,
  from_zonename TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE stp_details_pmt (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  hello_time INT DEFAULT 0,
  forward_delay INT DEFAULT 0,
  max_age INT DEFAULT 0,
  bridge_priority INT DEFAULT 0,
  root_switch BIT DEFAULT 0,
  stp_status BIT DEFAULT 0
);
CREATE TABLE stp_details_roll (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  hello_time INT DEFAULT 0,
  forward_delay INT DEFAULT 0,
  max_age INT DEFAULT 0,
  bridge_priority INT DEFAULT 0,
  root_switch BIT DEFAULT 0,
  stp_status BIT DEFAULT 0
);
CREATE TABLE stp_details_temp (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  hello_time INT DEFAULT 0,
  forward_delay INT DEFAULT 0,
  max_age INT DEFAULT 0,
  bridge_priority INT DEFAULT 0,
  root_switch BIT DEFAULT 0,
  stp_status BIT DEFAULT 0
);
CREATE TABLE stp_interfacedet_pmt (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  edge TEXT COLLATE NOCASE DEFAULT 'UA',
  mode TEXT COLLATE NOCASE DEFAULT 'UA',
  norootport BIT DEFAULT 0,
  port_priority INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE stp_interfacedet_roll (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  edge TEXT COLLATE NOCASE DEFAULT 'UA',
  mode TEXT COLLATE NOCASE DEFAULT 'UA',
  norootport BIT DEFAULT 0,
  port_priority INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE stp_interfacedet_temp (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  edge TEXT COLLATE NOCASE DEFAULT 'UA',
  mode TEXT COLLATE NOCASE DEFAULT 'UA',
  norootport BIT DEFAULT 0,
  port_priority INT DEFAULT 0,
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE switch_macaddr (
  mac_addr TEXT COLLATE NOCASE,
  dev_name TEXT COLLATE NOCASE
);
CREATE TABLE tempstp (
  rootswitch BIT DEFAULT 0,
  devname TEXT COLLATE NOCASE,
  ports TEXT COLLATE NOCASE,
  rootport BIT DEFAULT 0,
  desport BIT DEFAULT 0
);
CREATE TABLE tempvstp (
  rootswitch BIT DEFAULT 0,
  devname TEXT COLLATE NOCASE,
  ports TEXT COLLATE NOCASE,
  rootport BIT DEFAULT 0,
  desport BIT DEFAULT 0,
  vlannum INT DEFAULT 0
);
CREATE TABLE then_actions_pmt (
  actions_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  flowcontrol_action TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE then_actions_roll (
  actions_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  flowcontrol_action TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE then_actions_temp (
  actions_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  flowcontrol_action TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE to_matchconditions_pmt (
  match_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE to_matchconditions_roll (
  match_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE to_matchconditions_temp (
  match_index INT DEFAULT 0,
  policy_name TEXT COLLATE NOCASE DEFAULT 'UA',
  term_name TEXT COLLATE NOCASE DEFAULT 'UA',
  protocol TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_num INT DEFAULT 0
);
CREATE TABLE userlogin_info (
  user_name TEXT COLLATE NOCASE,
  time_info TEXT COLLATE NOCASE,
  tty_from TEXT COLLATE NOCASE,
  ref INT
);
CREATE TABLE vlan_details_pmt (
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  primary_vlanname TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_range TEXT COLLATE NOCASE DEFAULT 'UA',
  description TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_table_aging TEXT COLLATE NOCASE DEFAULT 'UA',
  l3interface TEXT COLLATE NOCASE DEFAULT 'UA',
  port_mode TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0,
  logical_interface_number INT DEFAULT 0,
  address TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE vlan_details_roll (
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  primary_vlanname TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_range TEXT COLLATE NOCASE DEFAULT 'UA',
  description TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_table_aging TEXT COLLATE NOCASE DEFAULT 'UA',
  l3interface TEXT COLLATE NOCASE DEFAULT 'UA',
  port_mode TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0,
  logical_interface_number INT DEFAULT 0,
  address TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE vlan_details_temp (
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  primary_vlanname TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_range TEXT COLLATE NOCASE DEFAULT 'UA',
  description TEXT COLLATE NOCASE DEFAULT 'UA',
  mac_table_aging TEXT COLLATE NOCASE DEFAULT 'UA',
  l3interface TEXT COLLATE NOCASE DEFAULT 'UA',
  port_mode TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0,
  logical_interface_number INT DEFAULT 0,
  address TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE vlan_interfacedet_pmt (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0,
  port_mode TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE vlan_interfacedet_roll (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0,
  port_mode TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE vlan_interfacedet_temp (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dev_ref INT DEFAULT 0,
  port_mode TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE vstp_details_pmt (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  bridge_priority INT DEFAULT 0,
  hello_time INT DEFAULT 0,
  forward_delay INT DEFAULT 0,
  max_age INT DEFAULT 0
);
CREATE TABLE vstp_details_roll (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  bridge_priority INT DEFAULT 0,
  hello_time INT DEFAULT 0,
  forward_delay INT DEFAULT 0,
  max_age INT DEFAULT 0
);
CREATE TABLE vstp_details_temp (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  bridge_priority INT DEFAULT 0,
  hello_time INT DEFAULT 0,
  forward_delay INT DEFAULT 0,
  max_age INT DEFAULT 0
);
CREATE TABLE vstp_interfacedet_pmt (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  block TEXT COLLATE NOCASE DEFAULT 'UA',
  log TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  cost INT DEFAULT 0,
  edge TEXT COLLATE NOCASE DEFAULT 'UA',
  mode TEXT COLLATE NOCASE DEFAULT 'UA',
  norootport TEXT COLLATE NOCASE DEFAULT 'UA',
  port_priority INT DEFAULT 0
);
CREATE TABLE vstp_interfacedet_roll (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  block TEXT COLLATE NOCASE DEFAULT 'UA',
  log TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  cost INT DEFAULT 0,
  edge TEXT COLLATE NOCASE DEFAULT 'UA',
  mode TEXT COLLATE NOCASE DEFAULT 'UA',
  norootport TEXT COLLATE NOCASE DEFAULT 'UA',
  port_priority INT DEFAULT 0
);
CREATE TABLE vstp_interfacedet_temp (
  dev_num INT DEFAULT 0,
  dev_name TEXT COLLATE NOCASE DEFAULT 'UA',
  vlan_id INT DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT 'UA',
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  block TEXT COLLATE NOCASE DEFAULT 'UA',
  log TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status BIT DEFAULT 0,
  cost INT DEFAULT 0,
  edge TEXT COLLATE NOCASE DEFAULT 'UA',
  mode TEXT COLLATE NOCASE DEFAULT 'UA',
  norootport TEXT COLLATE NOCASE DEFAULT 'UA',
  port_priority INT DEFAULT 0
);
