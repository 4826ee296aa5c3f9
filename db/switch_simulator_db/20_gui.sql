-- Cisco GUI simulator (CiscoSwitchGUI): the answers its dialogs grade, and its GUI lab.
-- [1] devname, [2] labind, [3] corans, [4] userans, [5] which field of a dialog the answer is for.
CREATE TABLE LabGUI_CorAnswers (ansind INTEGER, devname TEXT, labind INTEGER, corans TEXT, userans YESNO NOT NULL DEFAULT 0, anstype TEXT NOT NULL DEFAULT 'NA');
CREATE TABLE LabDemoGUI_CorAnswers (ansind INTEGER, devname TEXT, labind INTEGER, corans TEXT, userans YESNO NOT NULL DEFAULT 0, anstype TEXT NOT NULL DEFAULT 'NA');
INSERT INTO Lab_DemoGUIExercises (labind, labname, labfile, labdesc) VALUES (1, 'Hostname and Banner', '\labs\gui_hostname.exp', 'Name the switch GuiSW, give it the banner Welcome and save the running configuration to NVRAM.');
INSERT INTO Lab_DemoGUIAnswers (labind, devname) VALUES (1, 'SW1');
INSERT INTO LabDemoGUI_CorAnswers (ansind, devname, labind, corans, anstype) VALUES (1, 'SW1', 1, 'GuiSW', 'hostname'), (2, 'SW1', 1, 'Welcome', 'banner'), (3, 'SW1', 1, 'copy running-config startup-config', 'command');
