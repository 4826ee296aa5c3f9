-- Lab progress tables shared by the main program (lab manuals, backup and restore) and the simulators.
CREATE TABLE Lab_Exercises (labind INTEGER, labname TEXT, labfile TEXT, labdesc TEXT, last_attempted YESNO NOT NULL DEFAULT 0, lab_completed YESNO NOT NULL DEFAULT 0, lab_reset YESNO NOT NULL DEFAULT 0, lab_conf_filename TEXT NOT NULL DEFAULT 'NA', lab_bookmarked YESNO NOT NULL DEFAULT 0);
CREATE TABLE Lab_DemoExercises (labind INTEGER, labname TEXT, labfile TEXT, labdesc TEXT, last_attempted YESNO NOT NULL DEFAULT 0, lab_completed YESNO NOT NULL DEFAULT 0, lab_reset YESNO NOT NULL DEFAULT 0, lab_conf_filename TEXT NOT NULL DEFAULT 'NA', lab_bookmarked YESNO NOT NULL DEFAULT 0);
CREATE TABLE Lab_GUIExercises (labind INTEGER, labname TEXT, labfile TEXT, labdesc TEXT, last_attempted YESNO NOT NULL DEFAULT 0, lab_completed YESNO NOT NULL DEFAULT 0, lab_reset YESNO NOT NULL DEFAULT 0, lab_conf_filename TEXT NOT NULL DEFAULT 'NA', lab_bookmarked YESNO NOT NULL DEFAULT 0);
CREATE TABLE Lab_DemoGUIExercises (labind INTEGER, labname TEXT, labfile TEXT, labdesc TEXT, last_attempted YESNO NOT NULL DEFAULT 0, lab_completed YESNO NOT NULL DEFAULT 0, lab_reset YESNO NOT NULL DEFAULT 0, lab_conf_filename TEXT NOT NULL DEFAULT 'NA', lab_bookmarked YESNO NOT NULL DEFAULT 0);
CREATE TABLE Lab_Answers (labind INTEGER, devname TEXT, labsuccess YESNO NOT NULL DEFAULT 0);
CREATE TABLE Lab_DemoAnswers (labind INTEGER, devname TEXT, labsuccess YESNO NOT NULL DEFAULT 0);
CREATE TABLE Lab_GUIAnswers (labind INTEGER, devname TEXT, labsuccess YESNO NOT NULL DEFAULT 0);
CREATE TABLE Lab_DemoGUIAnswers (labind INTEGER, devname TEXT, labsuccess YESNO NOT NULL DEFAULT 0);
-- The demo console lab that load_labs_demo.txt names (labname exactly as the lab manual's tree caption).
INSERT INTO Lab_DemoExercises VALUES (1, 'Setting the Host name', '\labs\junos_hostname.jcf', 'Setting the Host name', 0, 0, 0, 'NA', 0);
-- The full-edition tables are only backed up and restored here; one row each, as the backup needs.
INSERT INTO Lab_Exercises VALUES (1, 'Setting the Host name', '\labs\junos_hostname.jcf', 'Setting the Host name', 0, 0, 0, 'NA', 0);
INSERT INTO Lab_Answers VALUES (1, 'SW1', 0);
INSERT INTO Lab_GUIExercises VALUES (1, 'Viewing a switch in the GUI', '\labs\jgui_showcommands.jcf', 'Viewing a switch in the GUI', 0, 0, 0, 'NA', 0);
INSERT INTO Lab_GUIAnswers VALUES (1, 'SW1', 0);
