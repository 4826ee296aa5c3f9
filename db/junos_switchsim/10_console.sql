-- The console simulator (dllJuniperSwitchsim): command tree, devices, interfaces and the
-- candidate (_temp), committed (_pmt), previous (_roll) and default (_def) tables. Nothing creates a
-- table at run time; tables of one family share their column order because the code copies them
-- with INSERT INTO a SELECT * FROM b. Text columns the code reads back default to 'UA' (unassigned).

-- Command tree. commands1.ref is the device category (Device.Dev_Index: 1 router, 2 EX switch,
-- 3 PC); commandsN.ref is the parent row's cmd_index in commands(N-1). A command in <angle
-- brackets> takes a value checked by its name; end_cmd lets the parent end a statement.
CREATE TABLE commands1 (cmd_index INTEGER, ref INTEGER, commandmode TEXT, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands2 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands3 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands4 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands5 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands6 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands7 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands8 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands9 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE commands10 (cmd_index INTEGER, ref INTEGER, command TEXT, command_desc TEXT, nextlevel YESNO NOT NULL DEFAULT 0, leaf_stmt YESNO NOT NULL DEFAULT 0, nextcmd_same_hierarchy YESNO NOT NULL DEFAULT 0, routvar1 TEXT, routvar2 TEXT, routvar3 TEXT, routvar4 TEXT);
CREATE TABLE configmode_cmds1 (command TEXT, command_desc TEXT NOT NULL);

-- Devices and the network diagram.
CREATE TABLE dev_names (dev_num INTEGER, dev_name TEXT);
CREATE TABLE dev_names_def (dev_num INTEGER, dev_name TEXT);
CREATE TABLE Device (Dev_Index INTEGER, Dev_Cat TEXT, Device_Name TEXT);
CREATE TABLE Device_def (Dev_Index INTEGER, Dev_Cat TEXT, Device_Name TEXT);
CREATE TABLE devmodel_info (devmodel_id INTEGER, dev_name TEXT, devmodel_name TEXT);
CREATE TABLE switch_macaddr (dev_name TEXT, mac_addr TEXT);
CREATE TABLE hostnames (host_index INTEGER, host_name TEXT, host_left INTEGER, host_top INTEGER);
CREATE TABLE netdgm_devcoord (CtlType TEXT, CtlName TEXT, CtlLeft INTEGER, CtlTop INTEGER, CtlWidth INTEGER, CtlHeight INTEGER, DevName TEXT);
CREATE TABLE userlogin_info (user_name TEXT, time_info TEXT, tty_from TEXT, ref INTEGER);
CREATE TABLE tempstp (rootswitch YESNO NOT NULL DEFAULT 0, devname TEXT, ports TEXT, rootport YESNO NOT NULL DEFAULT 0, desport YESNO NOT NULL DEFAULT 0);
CREATE TABLE tempvstp (rootswitch YESNO NOT NULL DEFAULT 0, devname TEXT, ports TEXT, rootport YESNO NOT NULL DEFAULT 0, desport YESNO NOT NULL DEFAULT 0, vlannum INTEGER DEFAULT 0);

-- Switch features.
CREATE TABLE interface_details_def (interface_name TEXT, interface_ip TEXT DEFAULT 'UA', int_status YESNO NOT NULL DEFAULT 0, interface_mask TEXT DEFAULT 'UA', next_dev TEXT DEFAULT 'UA', next_interface_name TEXT DEFAULT 'UA', next_interface_ip TEXT DEFAULT 'UA', next_interface_mask TEXT DEFAULT 'UA', interface_group TEXT DEFAULT 'UA', interface_protocol TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE interface_details_temp (interface_name TEXT, interface_ip TEXT DEFAULT 'UA', int_status YESNO NOT NULL DEFAULT 0, interface_mask TEXT DEFAULT 'UA', next_dev TEXT DEFAULT 'UA', next_interface_name TEXT DEFAULT 'UA', next_interface_ip TEXT DEFAULT 'UA', next_interface_mask TEXT DEFAULT 'UA', interface_group TEXT DEFAULT 'UA', interface_protocol TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE interface_details_pmt (interface_name TEXT, interface_ip TEXT DEFAULT 'UA', int_status YESNO NOT NULL DEFAULT 0, interface_mask TEXT DEFAULT 'UA', next_dev TEXT DEFAULT 'UA', next_interface_name TEXT DEFAULT 'UA', next_interface_ip TEXT DEFAULT 'UA', next_interface_mask TEXT DEFAULT 'UA', interface_group TEXT DEFAULT 'UA', interface_protocol TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE interface_details_roll (interface_name TEXT, interface_ip TEXT DEFAULT 'UA', int_status YESNO NOT NULL DEFAULT 0, interface_mask TEXT DEFAULT 'UA', next_dev TEXT DEFAULT 'UA', next_interface_name TEXT DEFAULT 'UA', next_interface_ip TEXT DEFAULT 'UA', next_interface_mask TEXT DEFAULT 'UA', interface_group TEXT DEFAULT 'UA', interface_protocol TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE interface_holdtime_temp (int_name TEXT, up_holdtime INTEGER DEFAULT 0, down_holdtime INTEGER DEFAULT 0, dev_num INTEGER, keep_interval INTEGER DEFAULT 0, keep_downcount INTEGER DEFAULT 0, keep_upcount INTEGER DEFAULT 0, int_bandwidth TEXT DEFAULT 'UA');
CREATE TABLE interface_holdtime_pmt (int_name TEXT, up_holdtime INTEGER DEFAULT 0, down_holdtime INTEGER DEFAULT 0, dev_num INTEGER, keep_interval INTEGER DEFAULT 0, keep_downcount INTEGER DEFAULT 0, keep_upcount INTEGER DEFAULT 0, int_bandwidth TEXT DEFAULT 'UA');
CREATE TABLE interface_holdtime_roll (int_name TEXT, up_holdtime INTEGER DEFAULT 0, down_holdtime INTEGER DEFAULT 0, dev_num INTEGER, keep_interval INTEGER DEFAULT 0, keep_downcount INTEGER DEFAULT 0, keep_upcount INTEGER DEFAULT 0, int_bandwidth TEXT DEFAULT 'UA');
CREATE TABLE vlan_details_temp (vlan_id INTEGER DEFAULT 0, vlan_name TEXT, primary_vlanname TEXT DEFAULT 'UA', vlan_range TEXT DEFAULT 'UA', description TEXT DEFAULT 'UA', mac_table_aging TEXT DEFAULT 'UA', l3interface TEXT DEFAULT 'UA', port_mode TEXT DEFAULT 'UA', logical_interface_number INTEGER DEFAULT 0, address TEXT DEFAULT 'UA', dev_ref INTEGER);
CREATE TABLE vlan_details_pmt (vlan_id INTEGER DEFAULT 0, vlan_name TEXT, primary_vlanname TEXT DEFAULT 'UA', vlan_range TEXT DEFAULT 'UA', description TEXT DEFAULT 'UA', mac_table_aging TEXT DEFAULT 'UA', l3interface TEXT DEFAULT 'UA', port_mode TEXT DEFAULT 'UA', logical_interface_number INTEGER DEFAULT 0, address TEXT DEFAULT 'UA', dev_ref INTEGER);
CREATE TABLE vlan_details_roll (vlan_id INTEGER DEFAULT 0, vlan_name TEXT, primary_vlanname TEXT DEFAULT 'UA', vlan_range TEXT DEFAULT 'UA', description TEXT DEFAULT 'UA', mac_table_aging TEXT DEFAULT 'UA', l3interface TEXT DEFAULT 'UA', port_mode TEXT DEFAULT 'UA', logical_interface_number INTEGER DEFAULT 0, address TEXT DEFAULT 'UA', dev_ref INTEGER);
CREATE TABLE vlan_interfacedet_temp (int_name TEXT, vlan_name TEXT, dev_ref INTEGER);
CREATE TABLE vlan_interfacedet_pmt (int_name TEXT, vlan_name TEXT, dev_ref INTEGER);
CREATE TABLE vlan_interfacedet_roll (int_name TEXT, vlan_name TEXT, dev_ref INTEGER);
CREATE TABLE poe_intdetails_def (int_name TEXT, int_status YESNO NOT NULL DEFAULT 0, max_power INTEGER DEFAULT 0, priority TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE poe_intdetails_temp (int_name TEXT, int_status YESNO NOT NULL DEFAULT 0, max_power INTEGER DEFAULT 0, priority TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE poe_intdetails_pmt (int_name TEXT, int_status YESNO NOT NULL DEFAULT 0, max_power INTEGER DEFAULT 0, priority TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE poe_intdetails_roll (int_name TEXT, int_status YESNO NOT NULL DEFAULT 0, max_power INTEGER DEFAULT 0, priority TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE poe_details_temp (poe_guardband INTEGER, poe_management TEXT DEFAULT 'UA', dev_ref INTEGER);
CREATE TABLE poe_details_pmt (poe_guardband INTEGER, poe_management TEXT DEFAULT 'UA', dev_ref INTEGER);
CREATE TABLE poe_details_roll (poe_guardband INTEGER, poe_management TEXT DEFAULT 'UA', dev_ref INTEGER);
CREATE TABLE stp_details_temp (dev_num INTEGER, dev_name TEXT, hello_time INTEGER DEFAULT 0, forward_delay INTEGER DEFAULT 0, max_age INTEGER DEFAULT 0, bridge_priority INTEGER DEFAULT 32768, root_switch YESNO NOT NULL DEFAULT 0, stp_status YESNO NOT NULL DEFAULT 0);
CREATE TABLE stp_details_pmt (dev_num INTEGER, dev_name TEXT, hello_time INTEGER DEFAULT 0, forward_delay INTEGER DEFAULT 0, max_age INTEGER DEFAULT 0, bridge_priority INTEGER DEFAULT 32768, root_switch YESNO NOT NULL DEFAULT 0, stp_status YESNO NOT NULL DEFAULT 0);
CREATE TABLE stp_details_roll (dev_num INTEGER, dev_name TEXT, hello_time INTEGER DEFAULT 0, forward_delay INTEGER DEFAULT 0, max_age INTEGER DEFAULT 0, bridge_priority INTEGER DEFAULT 32768, root_switch YESNO NOT NULL DEFAULT 0, stp_status YESNO NOT NULL DEFAULT 0);
CREATE TABLE stp_interfacedet_temp (int_name TEXT, edge TEXT DEFAULT 'UA', mode TEXT DEFAULT 'UA', norootport YESNO NOT NULL DEFAULT 0, port_priority INTEGER DEFAULT 0, dev_num INTEGER, dev_name TEXT);
CREATE TABLE stp_interfacedet_pmt (int_name TEXT, edge TEXT DEFAULT 'UA', mode TEXT DEFAULT 'UA', norootport YESNO NOT NULL DEFAULT 0, port_priority INTEGER DEFAULT 0, dev_num INTEGER, dev_name TEXT);
CREATE TABLE stp_interfacedet_roll (int_name TEXT, edge TEXT DEFAULT 'UA', mode TEXT DEFAULT 'UA', norootport YESNO NOT NULL DEFAULT 0, port_priority INTEGER DEFAULT 0, dev_num INTEGER, dev_name TEXT);
CREATE TABLE vstp_details_temp (dev_num INTEGER, dev_name TEXT, vlan_id INTEGER DEFAULT 0, vlan_name TEXT, bridge_priority INTEGER DEFAULT 32768, hello_time INTEGER DEFAULT 0, forward_delay INTEGER DEFAULT 0, max_age INTEGER DEFAULT 0);
CREATE TABLE vstp_details_pmt (dev_num INTEGER, dev_name TEXT, vlan_id INTEGER DEFAULT 0, vlan_name TEXT, bridge_priority INTEGER DEFAULT 32768, hello_time INTEGER DEFAULT 0, forward_delay INTEGER DEFAULT 0, max_age INTEGER DEFAULT 0);
CREATE TABLE vstp_details_roll (dev_num INTEGER, dev_name TEXT, vlan_id INTEGER DEFAULT 0, vlan_name TEXT, bridge_priority INTEGER DEFAULT 32768, hello_time INTEGER DEFAULT 0, forward_delay INTEGER DEFAULT 0, max_age INTEGER DEFAULT 0);
CREATE TABLE vstp_interfacedet_temp (dev_num INTEGER, dev_name TEXT, vlan_id INTEGER DEFAULT 0, vlan_name TEXT, int_name TEXT DEFAULT 'UA', block TEXT DEFAULT 'UA', log TEXT DEFAULT 'UA', int_status YESNO NOT NULL DEFAULT 0, cost INTEGER DEFAULT 0, edge TEXT DEFAULT 'UA', mode TEXT DEFAULT 'UA', norootport TEXT DEFAULT 'UA', port_priority INTEGER DEFAULT 0);
CREATE TABLE vstp_interfacedet_pmt (dev_num INTEGER, dev_name TEXT, vlan_id INTEGER DEFAULT 0, vlan_name TEXT, int_name TEXT DEFAULT 'UA', block TEXT DEFAULT 'UA', log TEXT DEFAULT 'UA', int_status YESNO NOT NULL DEFAULT 0, cost INTEGER DEFAULT 0, edge TEXT DEFAULT 'UA', mode TEXT DEFAULT 'UA', norootport TEXT DEFAULT 'UA', port_priority INTEGER DEFAULT 0);
CREATE TABLE vstp_interfacedet_roll (dev_num INTEGER, dev_name TEXT, vlan_id INTEGER DEFAULT 0, vlan_name TEXT, int_name TEXT DEFAULT 'UA', block TEXT DEFAULT 'UA', log TEXT DEFAULT 'UA', int_status YESNO NOT NULL DEFAULT 0, cost INTEGER DEFAULT 0, edge TEXT DEFAULT 'UA', mode TEXT DEFAULT 'UA', norootport TEXT DEFAULT 'UA', port_priority INTEGER DEFAULT 0);

-- Routing, policy and security; the console resets them per device on delete.
CREATE TABLE static_routes_temp (dest_ip TEXT, dest_mask TEXT DEFAULT 'UA', nexthop_ip TEXT DEFAULT 'UA', preference INTEGER DEFAULT 0, metric INTEGER DEFAULT 0, route_active YESNO NOT NULL DEFAULT 0, dev_num INTEGER);
CREATE TABLE static_routes_pmt (dest_ip TEXT, dest_mask TEXT DEFAULT 'UA', nexthop_ip TEXT DEFAULT 'UA', preference INTEGER DEFAULT 0, metric INTEGER DEFAULT 0, route_active YESNO NOT NULL DEFAULT 0, dev_num INTEGER);
CREATE TABLE static_routes_roll (dest_ip TEXT, dest_mask TEXT DEFAULT 'UA', nexthop_ip TEXT DEFAULT 'UA', preference INTEGER DEFAULT 0, metric INTEGER DEFAULT 0, route_active YESNO NOT NULL DEFAULT 0, dev_num INTEGER);
CREATE TABLE BGP_details_temp (as_number INTEGER DEFAULT 0, router_id TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE BGP_details_pmt (as_number INTEGER DEFAULT 0, router_id TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE BGP_negdetails_temp (group_name TEXT DEFAULT 'UA', type_name TEXT DEFAULT 'UA', peer_as INTEGER DEFAULT 0, peer_address TEXT DEFAULT 'UA', negfield TEXT DEFAULT 'UA', local_address TEXT DEFAULT 'UA', hold_time INTEGER DEFAULT 0, dev_num INTEGER);
CREATE TABLE BGP_negdetails_pmt (group_name TEXT DEFAULT 'UA', type_name TEXT DEFAULT 'UA', peer_as INTEGER DEFAULT 0, peer_address TEXT DEFAULT 'UA', negfield TEXT DEFAULT 'UA', local_address TEXT DEFAULT 'UA', hold_time INTEGER DEFAULT 0, dev_num INTEGER);
CREATE TABLE area_temp (area_index INTEGER, area_num INTEGER, area_type TEXT DEFAULT 'UA', con_to_backbone YESNO NOT NULL DEFAULT 0, dev_num INTEGER);
CREATE TABLE area_pmt (area_index INTEGER, area_num INTEGER, area_type TEXT DEFAULT 'UA', con_to_backbone YESNO NOT NULL DEFAULT 0, dev_num INTEGER);
CREATE TABLE ospf_interfaces_temp (ospf_index INTEGER, interface_name TEXT, ref INTEGER, dev_num INTEGER);
CREATE TABLE ospf_interfaces_pmt (ospf_index INTEGER, interface_name TEXT, ref INTEGER, dev_num INTEGER);
CREATE TABLE ospf_neighbors_temp (ospf_index INTEGER, neighbor TEXT, ref INTEGER, dev_num INTEGER);
CREATE TABLE ospf_neighbors_pmt (ospf_index INTEGER, neighbor TEXT, ref INTEGER, dev_num INTEGER);
CREATE TABLE gropus_temp (groups_index INTEGER, group_name TEXT, export_policy TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE gropus_pmt (groups_index INTEGER, group_name TEXT, export_policy TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE neighbors_temp (neigh_index INTEGER, neighbor_name TEXT, import_policy TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE neighbors_pmt (neigh_index INTEGER, neighbor_name TEXT, import_policy TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE from_matchconditions_temp (match_index INTEGER, policy_name TEXT, term_name TEXT, protocol TEXT DEFAULT 'UA', prefix_list TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE from_matchconditions_pmt (match_index INTEGER, policy_name TEXT, term_name TEXT, protocol TEXT DEFAULT 'UA', prefix_list TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE to_matchconditions_temp (match_index INTEGER, policy_name TEXT, term_name TEXT, protocol TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE to_matchconditions_pmt (match_index INTEGER, policy_name TEXT, term_name TEXT, protocol TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE then_actions_temp (actions_index INTEGER, policy_name TEXT, term_name TEXT, flowcontrol_action TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE then_actions_pmt (actions_index INTEGER, policy_name TEXT, term_name TEXT, flowcontrol_action TEXT DEFAULT 'UA', dev_num INTEGER);
CREATE TABLE MPLS_det_temp (interface_name TEXT, family YESNO NOT NULL DEFAULT 0, protocolmpls YESNO NOT NULL DEFAULT 0, protocolldp YESNO NOT NULL DEFAULT 0, dev_num INTEGER);
CREATE TABLE MPLS_det_pmt (interface_name TEXT, family YESNO NOT NULL DEFAULT 0, protocolmpls YESNO NOT NULL DEFAULT 0, protocolldp YESNO NOT NULL DEFAULT 0, dev_num INTEGER);
CREATE TABLE IPV6_Info_temp (int_index INTEGER DEFAULT 0, int_name TEXT, ip_entadd TEXT DEFAULT 'UA', ip_fulladd TEXT DEFAULT 'UA', link_localaddr TEXT DEFAULT 'UA', subnet_mask TEXT DEFAULT 'UA', eui_format TEXT DEFAULT 'UA', ipv6_enable YESNO NOT NULL DEFAULT 0, interface_id TEXT DEFAULT 'UA', mac_addr TEXT DEFAULT 'UA', next_hopip TEXT DEFAULT 'UA', next_hopmask TEXT DEFAULT 'UA', next_hop_dev TEXT DEFAULT 'UA', next_hop_intname TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE IPV6_Info_pmt (int_index INTEGER DEFAULT 0, int_name TEXT, ip_entadd TEXT DEFAULT 'UA', ip_fulladd TEXT DEFAULT 'UA', link_localaddr TEXT DEFAULT 'UA', subnet_mask TEXT DEFAULT 'UA', eui_format TEXT DEFAULT 'UA', ipv6_enable YESNO NOT NULL DEFAULT 0, interface_id TEXT DEFAULT 'UA', mac_addr TEXT DEFAULT 'UA', next_hopip TEXT DEFAULT 'UA', next_hopmask TEXT DEFAULT 'UA', next_hop_dev TEXT DEFAULT 'UA', next_hop_intname TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE ACL_temp (filter_name TEXT, term_name TEXT, SAddr TEXT DEFAULT 'UA', SMask TEXT DEFAULT 'UA', DAddr TEXT DEFAULT 'UA', DMask TEXT DEFAULT 'UA', Protocol_type TEXT DEFAULT 'UA', port_type TEXT DEFAULT 'UA', then_action TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE ACL_pmt (filter_name TEXT, term_name TEXT, SAddr TEXT DEFAULT 'UA', SMask TEXT DEFAULT 'UA', DAddr TEXT DEFAULT 'UA', DMask TEXT DEFAULT 'UA', Protocol_type TEXT DEFAULT 'UA', port_type TEXT DEFAULT 'UA', then_action TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE ACLfilterinout_temp (int_name TEXT, filter_input TEXT DEFAULT 'UA', filter_output TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE ACLfilterinout_pmt (int_name TEXT, filter_input TEXT DEFAULT 'UA', filter_output TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE sourcenat_temp (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', to_zonename TEXT DEFAULT 'UA', source_add TEXT DEFAULT 'UA', dest_add TEXT DEFAULT 'UA', then_action TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE sourcenat_pmt (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', to_zonename TEXT DEFAULT 'UA', source_add TEXT DEFAULT 'UA', dest_add TEXT DEFAULT 'UA', then_action TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE sourcenat_roll (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', to_zonename TEXT DEFAULT 'UA', source_add TEXT DEFAULT 'UA', dest_add TEXT DEFAULT 'UA', then_action TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE sourcenatpool_temp (pool_name TEXT, from_address TEXT DEFAULT 'UA', to_address TEXT DEFAULT 'UA', port_notrans YESNO NOT NULL DEFAULT 0, ref INTEGER);
CREATE TABLE sourcenatpool_pmt (pool_name TEXT, from_address TEXT DEFAULT 'UA', to_address TEXT DEFAULT 'UA', port_notrans YESNO NOT NULL DEFAULT 0, ref INTEGER);
CREATE TABLE sourcenatpool_roll (pool_name TEXT, from_address TEXT DEFAULT 'UA', to_address TEXT DEFAULT 'UA', port_notrans YESNO NOT NULL DEFAULT 0, ref INTEGER);
CREATE TABLE destnat_temp (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', dest_addr TEXT DEFAULT 'UA', dest_poolname TEXT DEFAULT 'UA', dest_port TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE destnat_pmt (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', dest_addr TEXT DEFAULT 'UA', dest_poolname TEXT DEFAULT 'UA', dest_port TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE destnat_roll (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', dest_addr TEXT DEFAULT 'UA', dest_poolname TEXT DEFAULT 'UA', dest_port TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE destnatpool_temp (pool_name TEXT, destadd_range TEXT DEFAULT 'UA', dest_port TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE destnatpool_pmt (pool_name TEXT, destadd_range TEXT DEFAULT 'UA', dest_port TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE destnatpool_roll (pool_name TEXT, destadd_range TEXT DEFAULT 'UA', dest_port TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE staticnat_temp (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', dest_addr TEXT DEFAULT 'UA', staticnat_prefix TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE staticnat_pmt (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', dest_addr TEXT DEFAULT 'UA', staticnat_prefix TEXT DEFAULT 'UA', ref INTEGER);
CREATE TABLE staticnat_roll (ruleset_name TEXT, rule_name TEXT DEFAULT 'UA', from_zonename TEXT DEFAULT 'UA', from_interfacename TEXT DEFAULT 'UA', dest_addr TEXT DEFAULT 'UA', staticnat_prefix TEXT DEFAULT 'UA', ref INTEGER);

-- Console lab answers: the commands a lab expects, as typed at user@<devname><prompt>.
CREATE TABLE LabConsole_Answers (labind INTEGER, command TEXT, devname TEXT, prompt TEXT, userans YESNO NOT NULL DEFAULT 0);
CREATE TABLE LabDemoConsole_Answers (labind INTEGER, command TEXT, devname TEXT, prompt TEXT, userans YESNO NOT NULL DEFAULT 0);

INSERT INTO commands1 (cmd_index, ref, commandmode, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,2,'om','clear','Clear information in the system',1,0,0,NULL,NULL,NULL,NULL),
(2,2,'om','configure','Manipulate software configuration information',0,0,0,NULL,NULL,NULL,NULL),
(3,2,'om','ping','Ping remote target',1,0,0,NULL,NULL,NULL,NULL),
(4,2,'om','quit','Exit the management session',0,0,0,NULL,NULL,NULL,NULL),
(5,2,'om','show','Show system information',1,0,0,NULL,NULL,NULL,NULL),
(6,2,'om','telnet','Telnet to another host',1,0,0,NULL,NULL,NULL,NULL),
(7,2,'om','traceroute','Trace route to remote host',1,0,0,NULL,NULL,NULL,NULL),
(8,2,'cm','interfaces','Interface configuration',1,0,0,NULL,NULL,NULL,NULL),
(9,2,'cm','policy-options','Routing policy option configuration',1,0,0,NULL,NULL,NULL,NULL),
(10,2,'cm','poe','Power over Ethernet options',1,0,0,NULL,NULL,NULL,NULL),
(11,2,'cm','protocols','Routing protocol configuration',1,0,0,NULL,NULL,NULL,NULL),
(12,2,'cm','routing-options','Protocol-independent routing option configuration',1,0,0,NULL,NULL,NULL,NULL),
(13,2,'cm','system','System parameters',1,0,0,NULL,NULL,NULL,NULL),
(14,2,'cm','vlans','VLAN configuration',1,0,0,NULL,NULL,NULL,NULL);
INSERT INTO commands2 (cmd_index, ref, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,1,'bgp','Clear BGP information',0,0,0,NULL,NULL,NULL,NULL),
(2,3,'<host>','Hostname or IP address of remote host',0,0,0,NULL,NULL,NULL,NULL),
(3,5,'bgp','Show BGP information',1,0,0,NULL,NULL,NULL,NULL),
(4,5,'chassis','Show chassis information',1,0,0,NULL,NULL,NULL,NULL),
(5,5,'cli','Show command-line interface settings',1,0,0,NULL,NULL,NULL,NULL),
(6,5,'configuration','Show current configuration',0,0,0,NULL,NULL,NULL,NULL),
(7,5,'ethernet-switching','Show Ethernet-switching information',1,0,0,NULL,NULL,NULL,NULL),
(8,5,'interfaces','Show interface information',1,0,0,NULL,NULL,NULL,NULL),
(33,5,'ipv6','Show IPv6 information',1,0,0,NULL,NULL,NULL,NULL),
(9,5,'ospf','Show information about OSPF',1,0,0,NULL,NULL,NULL,NULL),
(10,5,'poe','Show Power over Ethernet information',1,0,0,NULL,NULL,NULL,NULL),
(11,5,'rip','Show information about RIP',1,0,0,NULL,NULL,NULL,NULL),
(12,5,'spanning-tree','Show spanning tree information',1,0,0,NULL,NULL,NULL,NULL),
(13,5,'system','Show system information',1,0,0,NULL,NULL,NULL,NULL),
(14,5,'version','Show software process revision levels',1,0,0,NULL,NULL,NULL,NULL),
(15,5,'vlans','Show VLAN information',0,0,0,NULL,NULL,NULL,NULL),
(16,6,'<host>','Hostname or IP address of remote host',0,0,0,NULL,NULL,NULL,NULL),
(17,7,'<host>','Hostname or IP address of remote host',0,0,0,NULL,NULL,NULL,NULL),
(18,8,'<interface-name>','Interface name',1,0,0,NULL,NULL,NULL,NULL),
(19,9,'policy-statement','Routing policy',1,0,0,NULL,NULL,NULL,NULL),
(20,10,'guard-band','Power reserved for the device',1,1,0,NULL,NULL,NULL,NULL),
(21,10,'interface','PoE interface',1,0,0,NULL,NULL,NULL,NULL),
(22,10,'management','Power management mode',1,1,0,NULL,NULL,NULL,NULL),
(23,11,'bgp','BGP options',1,0,0,NULL,NULL,NULL,NULL),
(24,11,'ospf','OSPF configuration',1,0,0,NULL,NULL,NULL,NULL),
(25,11,'rip','RIP options',1,0,0,NULL,NULL,NULL,NULL),
(26,11,'stp','Spanning Tree Protocol options',1,0,0,NULL,NULL,NULL,NULL),
(27,11,'vstp','VLAN Spanning Tree Protocol options',1,0,0,NULL,NULL,NULL,NULL),
(28,12,'autonomous-system','Autonomous system number',1,1,0,NULL,NULL,NULL,NULL),
(29,12,'router-id','Router identifier',1,1,0,NULL,NULL,NULL,NULL),
(30,12,'static','Static routes',1,0,0,NULL,NULL,NULL,NULL),
(31,13,'host-name','Hostname for this router',1,1,0,NULL,NULL,NULL,NULL),
(32,14,'<vlan-name>','VLAN name',1,0,0,NULL,NULL,NULL,NULL);
INSERT INTO commands3 (cmd_index, ref, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,3,'group','Show BGP group information',0,0,0,NULL,NULL,NULL,NULL),
(2,3,'neighbor','Show BGP neighbor information',0,0,0,NULL,NULL,NULL,NULL),
(3,3,'summary','Show BGP summary information',0,0,0,NULL,NULL,NULL,NULL),
(4,4,'environment','Show component status and temperature, cooling system speeds',0,0,0,NULL,NULL,NULL,NULL),
(5,4,'hardware','Show installed hardware components',0,0,0,NULL,NULL,NULL,NULL),
(6,4,'pic','Show Physical Interface Card information',1,0,0,NULL,NULL,NULL,NULL),
(7,5,'history','Show recent command history',0,0,0,NULL,NULL,NULL,NULL),
(8,7,'interfaces','Show Ethernet-switching interface information',0,0,0,NULL,NULL,NULL,NULL),
(9,8,'<interface-name>','Name of physical or logical interface',0,0,0,NULL,NULL,NULL,NULL),
(10,8,'brief','Display brief output',0,0,0,NULL,NULL,NULL,NULL),
(11,8,'terse','Display terse output',0,0,0,NULL,NULL,NULL,NULL),
(12,9,'database','Show the OSPF link-state database',0,0,0,NULL,NULL,NULL,NULL),
(13,9,'interface','Show OSPF interface status',0,0,0,NULL,NULL,NULL,NULL),
(14,9,'neighbor','Show OSPF neighbor status',0,0,0,NULL,NULL,NULL,NULL),
(15,10,'interface','Show PoE interface status',0,0,0,NULL,NULL,NULL,NULL),
(16,11,'neighbor','Show RIP neighbor status',0,0,0,NULL,NULL,NULL,NULL),
(17,12,'interface','Show spanning tree interface information',1,0,0,NULL,NULL,NULL,NULL),
(18,13,'users','Show user activity information',0,0,0,NULL,NULL,NULL,NULL),
(19,14,'brief','Display brief output',0,0,0,NULL,NULL,NULL,NULL),
(20,18,'disable','Disable this interface',0,1,0,NULL,NULL,NULL,NULL),
(21,18,'hold-time','Hold time for link up and link down',1,1,0,NULL,NULL,NULL,NULL),
(22,18,'unit','Logical interface',1,0,0,NULL,NULL,NULL,NULL),
(23,19,'<policy-name>','Name of the policy',1,0,0,NULL,NULL,NULL,NULL),
(24,20,'<watts>','Guard band in watts (0..19)',0,0,0,NULL,NULL,NULL,NULL),
(25,21,'<interface-name>','Interface name',1,0,0,NULL,NULL,NULL,NULL),
(26,21,'all','All PoE interfaces',1,0,0,NULL,NULL,NULL,NULL),
(27,22,'<management>','Management mode: static',0,0,0,NULL,NULL,NULL,NULL),
(28,23,'group','Define a peer group',1,0,0,NULL,NULL,NULL,NULL),
(29,24,'area','Configure an OSPF area',1,0,0,NULL,NULL,NULL,NULL),
(30,25,'group','Configure a RIP group',1,0,0,NULL,NULL,NULL,NULL),
(31,26,'bridge-priority','Priority of the bridge',1,1,0,NULL,NULL,NULL,NULL),
(32,26,'disable','Disable STP',0,1,0,NULL,NULL,NULL,NULL),
(33,26,'forward-delay','Time spent in listening or learning state',1,1,0,NULL,NULL,NULL,NULL),
(34,26,'hello-time','Time interval between configuration BPDUs',1,1,0,NULL,NULL,NULL,NULL),
(35,26,'interface','Interface options',1,0,0,NULL,NULL,NULL,NULL),
(36,26,'max-age','Maximum age of received protocol BPDUs',1,1,0,NULL,NULL,NULL,NULL),
(37,27,'vlan','VLAN configuration',1,0,0,NULL,NULL,NULL,NULL),
(38,28,'<Aut_Sysnum>','Autonomous system number',0,0,0,NULL,NULL,NULL,NULL),
(39,29,'<local_router-id>','Router identifier',0,0,0,NULL,NULL,NULL,NULL),
(40,30,'route','Static route',1,0,0,NULL,NULL,NULL,NULL),
(41,31,'<host-name>','Hostname (up to 10 letters and digits)',0,0,0,'hostname',NULL,NULL,NULL),
(42,32,'description','Text description of the VLAN',1,1,0,NULL,NULL,NULL,NULL),
(43,32,'l3-interface','Layer 3 interface for this VLAN',1,1,0,NULL,NULL,NULL,NULL),
(44,32,'mac-table-aging-time','MAC address aging time',1,1,0,NULL,NULL,NULL,NULL),
(45,32,'primary-vlan','Primary VLAN of this VLAN',1,1,0,NULL,NULL,NULL,NULL),
(46,32,'vlan-id','802.1Q tag',1,1,0,NULL,NULL,NULL,NULL),
(47,32,'vlan-range','Range of VLAN IDs',1,1,0,NULL,NULL,NULL,NULL),
(48,33,'neighbors','Show IPv6 neighbor information',0,0,0,NULL,NULL,NULL,NULL);
INSERT INTO commands4 (cmd_index, ref, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,6,'pic-slot','PIC slot number',1,0,0,NULL,NULL,NULL,NULL),
(2,17,'<interface-name>','Name of the interface',0,0,0,NULL,NULL,NULL,NULL),
(3,17,'brief','Display brief output',0,0,0,NULL,NULL,NULL,NULL),
(4,17,'detail','Display detailed output',0,0,0,NULL,NULL,NULL,NULL),
(5,17,'vlan-id','Show spanning tree interface information for a VLAN',1,0,0,NULL,NULL,NULL,NULL),
(6,21,'up','Link up hold time',1,0,0,NULL,NULL,NULL,NULL),
(7,22,'<logical_unit_number>','Logical unit number (0..16384)',1,0,0,NULL,NULL,NULL,NULL),
(8,23,'term','Policy term',1,0,0,NULL,NULL,NULL,NULL),
(9,25,'disable','Disable PoE on the interface',0,1,0,NULL,NULL,NULL,NULL),
(10,25,'maximum-power','Maximum power available to the interface',1,1,0,NULL,NULL,NULL,NULL),
(11,25,'priority','Priority of the interface',1,1,0,NULL,NULL,NULL,NULL),
(12,26,'disable','Disable PoE on all interfaces',0,1,0,NULL,NULL,NULL,NULL),
(13,26,'maximum-power','Maximum power available to the interfaces',1,1,0,NULL,NULL,NULL,NULL),
(14,26,'priority','Priority of the interfaces',1,1,0,NULL,NULL,NULL,NULL),
(15,28,'<group-name>','Group name',1,0,0,NULL,NULL,NULL,NULL),
(16,29,'<area-id>','Area ID',1,0,0,NULL,NULL,NULL,NULL),
(17,30,'<group-name>','Group name',1,0,0,NULL,NULL,NULL,NULL),
(18,31,'<bridge_priority>','Bridge priority (0..61440, in steps of 4096)',0,0,0,NULL,NULL,NULL,NULL),
(19,33,'<forward_delay>','Forward delay in seconds (4..30)',0,0,0,NULL,NULL,NULL,NULL),
(20,34,'<hello_time>','Hello time in seconds',0,0,0,NULL,NULL,NULL,NULL),
(21,35,'<interface-name>','Interface name',1,0,0,NULL,NULL,NULL,NULL),
(22,36,'<max_age>','Maximum age in seconds',0,0,0,NULL,NULL,NULL,NULL),
(23,37,'<vlanid-name-all>','VLAN ID, VLAN name or all',1,0,0,NULL,NULL,NULL,NULL),
(24,40,'<destination-prefix>','Destination IP address/prefix length',1,0,0,NULL,NULL,NULL,NULL),
(25,42,'<text>','Description text',0,0,0,NULL,NULL,NULL,NULL),
(26,43,'<vlan.logical-interface-number>','Logical interface (vlan.N)',0,0,0,NULL,NULL,NULL,NULL),
(27,44,'<aging_time_seconds>','Aging time in seconds (60..1000000)',0,0,0,NULL,NULL,NULL,NULL),
(28,45,'<vlan-name>','Name of the primary VLAN',0,0,0,NULL,NULL,NULL,NULL),
(29,46,'<vlan_id>','VLAN ID (2..4094)',0,0,0,NULL,NULL,NULL,NULL),
(30,47,'<vlan-id-low-vlan-id-high>','VLAN ID range (low-high)',0,0,0,NULL,NULL,NULL,NULL);
INSERT INTO commands5 (cmd_index, ref, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,1,'3','PIC slot 3',1,0,0,NULL,NULL,NULL,NULL),
(2,5,'<vlan_id>','VLAN identifier',0,0,0,NULL,NULL,NULL,NULL),
(3,6,'<holdtime_milliseconds>','Hold time in milliseconds (0..65534)',1,0,0,NULL,NULL,NULL,NULL),
(4,7,'family','Protocol family',1,0,0,NULL,NULL,NULL,NULL),
(5,8,'<term-name>','Name of the term',1,0,0,NULL,NULL,NULL,NULL),
(6,10,'<maxpower_watts>','Power in watts',0,0,0,NULL,NULL,NULL,NULL),
(7,11,'<poe_priority>','Priority: low or high',0,0,0,NULL,NULL,NULL,NULL),
(8,13,'<maxpower_watts>','Power in watts',0,0,0,NULL,NULL,NULL,NULL),
(9,14,'<poe_priority>','Priority: low or high',0,0,0,NULL,NULL,NULL,NULL),
(10,15,'hold-time','Hold time used when negotiating with a peer',1,1,0,NULL,NULL,NULL,NULL),
(11,15,'neighbor','Configure a neighbor',1,0,0,NULL,NULL,NULL,NULL),
(12,15,'peer-as','Autonomous system number of the peer',1,1,0,NULL,NULL,NULL,NULL),
(13,15,'type','Type of peer group',1,1,0,NULL,NULL,NULL,NULL),
(14,16,'interface','Include an interface in this area',1,0,0,NULL,NULL,NULL,NULL),
(15,16,'stub','Configure a stub area',1,0,0,NULL,NULL,NULL,NULL),
(16,16,'virtual-link','Virtual link configuration',1,0,0,NULL,NULL,NULL,NULL),
(17,17,'export','Export policy',1,1,0,NULL,NULL,NULL,NULL),
(18,17,'neighbor','Configure a neighbor',1,0,0,NULL,NULL,NULL,NULL),
(19,21,'edge','Port is an edge port',0,1,0,NULL,NULL,NULL,NULL),
(20,21,'mode','Interface mode (P2P or shared)',1,1,0,NULL,NULL,NULL,NULL),
(21,21,'no-root-port','Do not allow the port to become the root port',0,1,0,NULL,NULL,NULL,NULL),
(22,21,'priority','Interface priority',1,1,0,NULL,NULL,NULL,NULL),
(23,23,'bridge-priority','Priority of the bridge',1,1,0,NULL,NULL,NULL,NULL),
(24,23,'forward-delay','Time spent in listening or learning state',1,1,0,NULL,NULL,NULL,NULL),
(25,23,'hello-time','Time interval between configuration BPDUs',1,1,0,NULL,NULL,NULL,NULL),
(26,23,'interface','Interface options',1,0,0,NULL,NULL,NULL,NULL),
(27,23,'max-age','Maximum age of received protocol BPDUs',1,1,0,NULL,NULL,NULL,NULL),
(28,24,'next-hop','Next hop to destination',1,1,0,NULL,NULL,NULL,NULL);
INSERT INTO commands6 (cmd_index, ref, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,1,'fpc-slot','FPC slot number',1,0,0,NULL,NULL,NULL,NULL),
(2,3,'down','Link down hold time',1,0,0,NULL,NULL,NULL,NULL),
(3,4,'ethernet-switching','Ethernet switching parameters',1,0,0,NULL,NULL,NULL,NULL),
(4,4,'inet','IPv4 parameters',1,0,0,NULL,NULL,NULL,NULL),
(5,5,'from','Conditions to match the source of a route',1,0,0,NULL,NULL,NULL,NULL),
(6,5,'then','Actions to take if ''from'' and ''to'' conditions match',1,0,0,NULL,NULL,NULL,NULL),
(7,5,'to','Conditions to match the destination of a route',1,0,0,NULL,NULL,NULL,NULL),
(8,10,'<bgp-holdtime>','Hold time in seconds (20..65535)',0,0,0,NULL,NULL,NULL,NULL),
(9,11,'<neighbor_addr>','Address of the neighbor',1,0,0,NULL,NULL,NULL,NULL),
(10,12,'<Aut_Sysnum>','Autonomous system number',0,0,0,NULL,NULL,NULL,NULL),
(11,13,'<type-name>','Type: internal or external',0,0,0,NULL,NULL,NULL,NULL),
(12,14,'<interface-name>','Interface name',1,0,0,NULL,NULL,NULL,NULL),
(13,15,'no-summaries','Don''t flood summaries into stub area',0,1,0,NULL,NULL,NULL,NULL),
(14,16,'neighbor-id','Router ID of a virtual neighbor',1,0,0,NULL,NULL,NULL,NULL),
(15,17,'<policy-names>','Name of the policy',0,0,0,NULL,NULL,NULL,NULL),
(16,18,'<neighbor-name>','Interface name of the neighbor',1,0,0,NULL,NULL,NULL,NULL),
(17,20,'<stp-mode>','Mode: point-to-point or shared',0,0,0,NULL,NULL,NULL,NULL),
(18,22,'<stpinterface_priority>','Interface priority (0..240, in steps of 16)',0,0,0,NULL,NULL,NULL,NULL),
(19,23,'<bridge_priority>','Bridge priority (0..61440, in steps of 4096)',0,0,0,NULL,NULL,NULL,NULL),
(20,24,'<forward_delay>','Forward delay in seconds (4..30)',0,0,0,NULL,NULL,NULL,NULL),
(21,25,'<hello_time>','Hello time in seconds',0,0,0,NULL,NULL,NULL,NULL),
(22,26,'<interface-name>','Interface name',1,0,0,NULL,NULL,NULL,NULL),
(23,27,'<max_age>','Maximum age in seconds',0,0,0,NULL,NULL,NULL,NULL),
(24,28,'<nexthop_address>','Next-hop address',0,0,0,NULL,NULL,NULL,NULL);
INSERT INTO commands7 (cmd_index, ref, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,1,'1','FPC slot 1',0,0,0,NULL,NULL,NULL,NULL),
(2,2,'<holdtime_milliseconds>','Hold time in milliseconds (0..65534)',0,0,0,NULL,NULL,NULL,NULL),
(3,3,'port-mode','Interface mode (access or trunk)',1,1,0,NULL,NULL,NULL,NULL),
(4,3,'vlan','VLAN membership',1,0,0,NULL,NULL,NULL,NULL),
(5,4,'address','Interface address',1,1,0,NULL,NULL,NULL,NULL),
(6,5,'prefix-list','List of prefix-lists of routes to match',1,1,0,NULL,NULL,NULL,NULL),
(7,5,'protocol','Protocol from which route was learned',1,1,0,NULL,NULL,NULL,NULL),
(8,6,'accept','Accept a route',0,1,0,NULL,NULL,NULL,NULL),
(9,6,'reject','Reject a route',0,1,0,NULL,NULL,NULL,NULL),
(10,7,'protocol','Protocol to which route is sent',1,1,0,NULL,NULL,NULL,NULL),
(11,9,'peer-as','Autonomous system number of the peer',1,1,0,NULL,NULL,NULL,NULL),
(12,12,'neighbor','NBMA neighbor',1,1,0,NULL,NULL,NULL,NULL),
(13,14,'<router-id>','Router ID',1,0,0,NULL,NULL,NULL,NULL),
(14,16,'import','Import policy',1,1,0,NULL,NULL,NULL,NULL),
(15,22,'bpdu-timeout-action','Action to take when BPDUs stop',1,1,0,NULL,NULL,NULL,NULL),
(16,22,'cost','Cost of the interface',1,1,0,NULL,NULL,NULL,NULL),
(17,22,'disable','Disable VSTP on the interface',0,1,0,NULL,NULL,NULL,NULL),
(18,22,'edge','Port is an edge port',0,1,0,NULL,NULL,NULL,NULL),
(19,22,'mode','Interface mode (P2P or shared)',1,1,0,NULL,NULL,NULL,NULL),
(20,22,'no-root-port','Do not allow the port to become the root port',0,1,0,NULL,NULL,NULL,NULL),
(21,22,'priority','Interface priority',1,1,0,NULL,NULL,NULL,NULL);
INSERT INTO commands8 (cmd_index, ref, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,3,'<port_mode>','Port mode: access or trunk',0,0,0,NULL,NULL,NULL,NULL),
(2,4,'members','VLAN members',1,1,0,NULL,NULL,NULL,NULL),
(3,5,'<address>','Interface address/destination prefix',0,0,0,NULL,NULL,NULL,NULL),
(4,6,'<prefixlist-name>','Name of the prefix list',0,0,0,NULL,NULL,NULL,NULL),
(5,7,'<protocol>','Protocol name: rip, ospf or bgp',0,0,0,NULL,NULL,NULL,NULL),
(6,10,'<protocol>','Protocol name: rip, ospf or bgp',0,0,0,NULL,NULL,NULL,NULL),
(7,11,'<Aut_Sysnum>','Autonomous system number',0,0,0,NULL,NULL,NULL,NULL),
(8,12,'<neighbor_addr>','Address of the neighbor',0,0,0,NULL,NULL,NULL,NULL),
(9,13,'transit-area','Transit area in common with virtual neighbor',1,1,0,NULL,NULL,NULL,NULL),
(10,14,'<policy-names>','Name of the policy',0,0,0,NULL,NULL,NULL,NULL),
(11,15,'block','Block the interface',0,0,0,NULL,NULL,NULL,NULL),
(12,15,'log','Log the event',0,0,0,NULL,NULL,NULL,NULL),
(13,16,'<cost>','Interface cost (1..65535)',0,0,0,NULL,NULL,NULL,NULL),
(14,19,'<stp-mode>','Mode: point-to-point or shared',0,0,0,NULL,NULL,NULL,NULL),
(15,21,'<stpinterface_priority>','Interface priority (0..240, in steps of 16)',0,0,0,NULL,NULL,NULL,NULL);
INSERT INTO commands9 (cmd_index, ref, command, command_desc, nextlevel, leaf_stmt, nextcmd_same_hierarchy, routvar1, routvar2, routvar3, routvar4) VALUES
(1,2,'<vlan_members>','Name of a configured VLAN',0,0,0,NULL,NULL,NULL,NULL),
(2,9,'<area-id>','Area ID',0,0,0,NULL,NULL,NULL,NULL);
INSERT INTO configmode_cmds1 (command, command_desc) VALUES
('annotate','Annotate the statement with a comment'),
('commit','Commit current set of changes'),
('delete','Delete a data element'),
('edit','Edit a sub-element'),
('exit','Exit from this level'),
('load','Load configuration from ASCII file'),
('quit','Quit from this level'),
('rename','Rename a statement'),
('rollback','Roll back to previous committed configuration'),
('run','Run an operational-mode command'),
('save','Save configuration to ASCII file'),
('set','Set a parameter'),
('show','Show a parameter'),
('top','Exit to top level of configuration'),
('up','Exit one level of configuration');

-- The default lab: three EX switches SW1, SW2 and SW3 linked in a triangle.
INSERT INTO dev_names_def (dev_num, dev_name) VALUES (1,'SW1'),(2,'SW2'),(3,'SW3');
INSERT INTO Device_def (Dev_Index, Dev_Cat, Device_Name) VALUES (2,'EX3200-24P','SW1'),(2,'EX3200-24P','SW2'),(2,'EX3200-24T','SW3');
INSERT INTO devmodel_info (devmodel_id, dev_name, devmodel_name) VALUES (1,'SW1','EX3200-24P'),(2,'SW2','EX3200-24P'),(3,'SW3','EX3200-24T');
INSERT INTO switch_macaddr (dev_name, mac_addr) VALUES ('SW1','00:19:e2:50:3f:a0'),('SW2','00:19:e2:50:3f:b0'),('SW3','00:19:e2:50:3f:c0');
INSERT INTO interface_details_def (interface_name, interface_ip, int_status, interface_mask, next_dev, next_interface_name, next_interface_ip, next_interface_mask, interface_group, interface_protocol, dev_num) VALUES
('ge-0/0/0','10.1.1.1',1,'24','SW2','ge-0/0/0','10.1.1.2','24','NA','NA',1),
('ge-0/0/1','10.1.3.2',1,'24','SW3','ge-0/0/1','10.1.3.1','24','NA','NA',1),
('ge-0/0/2','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/3','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/4','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/5','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/6','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/7','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/8','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/9','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/10','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/11','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/12','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/13','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/14','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/15','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/16','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/17','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/18','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/19','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/20','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/21','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/22','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/23','UA',1,'UA','UA','UA','UA','UA','NA','NA',1),
('ge-0/0/0','10.1.1.2',1,'24','SW1','ge-0/0/0','10.1.1.1','24','NA','NA',2),
('ge-0/0/1','10.1.2.1',1,'24','SW3','ge-0/0/0','10.1.2.2','24','NA','NA',2),
('ge-0/0/2','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/3','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/4','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/5','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/6','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/7','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/8','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/9','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/10','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/11','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/12','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/13','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/14','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/15','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/16','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/17','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/18','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/19','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/20','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/21','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/22','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/23','UA',1,'UA','UA','UA','UA','UA','NA','NA',2),
('ge-0/0/0','10.1.2.2',1,'24','SW2','ge-0/0/1','10.1.2.1','24','NA','NA',3),
('ge-0/0/1','10.1.3.1',1,'24','SW1','ge-0/0/1','10.1.3.2','24','NA','NA',3),
('ge-0/0/2','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/3','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/4','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/5','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/6','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/7','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/8','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/9','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/10','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/11','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/12','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/13','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/14','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/15','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/16','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/17','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/18','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/19','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/20','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/21','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/22','UA',1,'UA','UA','UA','UA','UA','NA','NA',3),
('ge-0/0/23','UA',1,'UA','UA','UA','UA','UA','NA','NA',3);
INSERT INTO poe_intdetails_def (int_name, int_status, max_power, priority, dev_num) VALUES
('ge-0/0/0',1,0,'UA',1),
('ge-0/0/1',1,0,'UA',1),
('ge-0/0/2',1,0,'UA',1),
('ge-0/0/3',1,0,'UA',1),
('ge-0/0/4',1,0,'UA',1),
('ge-0/0/5',1,0,'UA',1),
('ge-0/0/6',1,0,'UA',1),
('ge-0/0/7',1,0,'UA',1),
('ge-0/0/8',1,0,'UA',1),
('ge-0/0/9',1,0,'UA',1),
('ge-0/0/10',1,0,'UA',1),
('ge-0/0/11',1,0,'UA',1),
('ge-0/0/12',1,0,'UA',1),
('ge-0/0/13',1,0,'UA',1),
('ge-0/0/14',1,0,'UA',1),
('ge-0/0/15',1,0,'UA',1),
('ge-0/0/16',1,0,'UA',1),
('ge-0/0/17',1,0,'UA',1),
('ge-0/0/18',1,0,'UA',1),
('ge-0/0/19',1,0,'UA',1),
('ge-0/0/20',1,0,'UA',1),
('ge-0/0/21',1,0,'UA',1),
('ge-0/0/22',1,0,'UA',1),
('ge-0/0/23',1,0,'UA',1),
('ge-0/0/0',1,0,'UA',2),
('ge-0/0/1',1,0,'UA',2),
('ge-0/0/2',1,0,'UA',2),
('ge-0/0/3',1,0,'UA',2),
('ge-0/0/4',1,0,'UA',2),
('ge-0/0/5',1,0,'UA',2),
('ge-0/0/6',1,0,'UA',2),
('ge-0/0/7',1,0,'UA',2),
('ge-0/0/8',1,0,'UA',2),
('ge-0/0/9',1,0,'UA',2),
('ge-0/0/10',1,0,'UA',2),
('ge-0/0/11',1,0,'UA',2),
('ge-0/0/12',1,0,'UA',2),
('ge-0/0/13',1,0,'UA',2),
('ge-0/0/14',1,0,'UA',2),
('ge-0/0/15',1,0,'UA',2),
('ge-0/0/16',1,0,'UA',2),
('ge-0/0/17',1,0,'UA',2),
('ge-0/0/18',1,0,'UA',2),
('ge-0/0/19',1,0,'UA',2),
('ge-0/0/20',1,0,'UA',2),
('ge-0/0/21',1,0,'UA',2),
('ge-0/0/22',1,0,'UA',2),
('ge-0/0/23',1,0,'UA',2);

-- The demo lab "Setting the Host name" (labind 1): on SW1, enter configuration mode, set the host
-- name and commit.
INSERT INTO Lab_DemoAnswers (labind, devname, labsuccess) VALUES (1,'SW1',0);
INSERT INTO LabDemoConsole_Answers (labind, command, devname, prompt, userans) VALUES
(1,'configure','SW1','>',0),
(1,'set system host-name Juniper1','SW1','#',0),
(1,'commit','SW1','#',0);
INSERT INTO LabConsole_Answers (labind, command, devname, prompt, userans) VALUES (1,'set system host-name Juniper1','SW1','#',0);
