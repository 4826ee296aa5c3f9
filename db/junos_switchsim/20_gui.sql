-- Juniper GUI simulator (JuniperSwitchSimGUI): the correct answers of the GUI labs and the GUI lab of
-- this part. Columns by position as the graders read them: [1] devname, [2] labind, [3] corans,
-- [4] userans, [5] question index, [6] prompt of a console answer ("user@" & devname & prompt & corans).
CREATE TABLE LabDemoGUI_CorAnswers (ansind INTEGER, devname TEXT, labind INTEGER, corans TEXT, userans YESNO NOT NULL DEFAULT 0, quesind TEXT, prompt TEXT);
CREATE TABLE LabGUI_CorAnswers (ansind INTEGER, devname TEXT, labind INTEGER, corans TEXT, userans YESNO NOT NULL DEFAULT 0, quesind TEXT, prompt TEXT);

-- Tables only the GUI simulator's CLI engine reads: the eleventh command level (empty: no command of
-- the demo goes that deep) and the DHCP server tables the commit copies (_temp to _pmt to _roll).
CREATE TABLE commands11 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE DHCP_Details_temp (int_name TEXT, ip_addr TEXT DEFAULT 'UA', mac_addr TEXT DEFAULT 'UA', dhcp_subnet TEXT DEFAULT 'UA', mask_addr TEXT DEFAULT 'UA', ipaddrange_low TEXT DEFAULT 'UA', ipaddrange_high TEXT DEFAULT 'UA', defgate_router TEXT DEFAULT 'UA', dnsserver_add TEXT DEFAULT 'UA', domain_name TEXT DEFAULT 'UA', deflease_time TEXT DEFAULT 'UA', maxlease_time TEXT DEFAULT 'UA', server_identifier TEXT DEFAULT 'UA', inbound_traffic YESNO NOT NULL DEFAULT 0, next_hop_dev TEXT DEFAULT 'UA', next_hop_intname TEXT DEFAULT 'UA', next_hop_ip TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE DHCP_Details_pmt (int_name TEXT, ip_addr TEXT DEFAULT 'UA', mac_addr TEXT DEFAULT 'UA', dhcp_subnet TEXT DEFAULT 'UA', mask_addr TEXT DEFAULT 'UA', ipaddrange_low TEXT DEFAULT 'UA', ipaddrange_high TEXT DEFAULT 'UA', defgate_router TEXT DEFAULT 'UA', dnsserver_add TEXT DEFAULT 'UA', domain_name TEXT DEFAULT 'UA', deflease_time TEXT DEFAULT 'UA', maxlease_time TEXT DEFAULT 'UA', server_identifier TEXT DEFAULT 'UA', inbound_traffic YESNO NOT NULL DEFAULT 0, next_hop_dev TEXT DEFAULT 'UA', next_hop_intname TEXT DEFAULT 'UA', next_hop_ip TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE DHCP_Details_roll (int_name TEXT, ip_addr TEXT DEFAULT 'UA', mac_addr TEXT DEFAULT 'UA', dhcp_subnet TEXT DEFAULT 'UA', mask_addr TEXT DEFAULT 'UA', ipaddrange_low TEXT DEFAULT 'UA', ipaddrange_high TEXT DEFAULT 'UA', defgate_router TEXT DEFAULT 'UA', dnsserver_add TEXT DEFAULT 'UA', domain_name TEXT DEFAULT 'UA', deflease_time TEXT DEFAULT 'UA', maxlease_time TEXT DEFAULT 'UA', server_identifier TEXT DEFAULT 'UA', inbound_traffic YESNO NOT NULL DEFAULT 0, next_hop_dev TEXT DEFAULT 'UA', next_hop_intname TEXT DEFAULT 'UA', next_hop_ip TEXT DEFAULT 'UA', ref INTEGER);

-- GUI lab 1 (files data/labs/jgui_showcommands.jcf, .tbl, .jpg): the default three switches; SW1's
-- configuration in the CLI Viewer and its interfaces (terse) in Interface Information, SW2's VLANs
-- typed at the CLI Terminal.
INSERT INTO Lab_DemoGUIExercises (labind, labname, labfile, labdesc) VALUES (1, 'Viewing a switch in the GUI', '\labs\jgui_showcommands.jcf', 'View the configuration and interfaces of SW1 and the VLANs of SW2.');
INSERT INTO Lab_DemoGUIAnswers (labind, devname, labsuccess) VALUES (1, 'SW1', 0);
INSERT INTO Lab_DemoGUIAnswers (labind, devname, labsuccess) VALUES (1, 'SW2', 0);
INSERT INTO LabDemoGUI_CorAnswers (ansind, devname, labind, corans, quesind, prompt) VALUES (1, 'SW1', 1, 'show configuration', '1', '>');
INSERT INTO LabDemoGUI_CorAnswers (ansind, devname, labind, corans, quesind, prompt) VALUES (2, 'SW1', 1, 'show interfaces terse', '2', '>');
INSERT INTO LabDemoGUI_CorAnswers (ansind, devname, labind, corans, quesind, prompt) VALUES (3, 'SW2', 1, 'show vlans', '3', '>');
-- The full-edition answer table is only backed up and restored; one row, as the backup needs.
INSERT INTO LabGUI_CorAnswers (ansind, devname, labind, corans, quesind, prompt) VALUES (1, 'SW1', 1, 'show configuration', '1', '>');
