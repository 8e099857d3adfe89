-- System database (g_SysDataLocation): passwords, rights and view options (M_RIGHTUSE) and
-- the docking stations seen (M_CRADLE). Run by OleDbCon.CreateIfMissing when the file does not
-- exist. Every statement ends with ";" at the end of a line.

-- Passwords, rights and view options, one row per OBJECT; rights are "-1" (True) or "0".
CREATE TABLE M_RIGHTUSE (
    [OBJECT]                     VARCHAR(64) NOT NULL,
    ADMIN                        VARCHAR(255),
    CONSTRAINT PK_M_RIGHTUSE PRIMARY KEY ([OBJECT])
);

-- Docking stations seen; DISPLAY_ORDER becomes the station's address.
CREATE TABLE M_CRADLE (
    CRADLE_SNO                   VARCHAR(32) NOT NULL,
    DISPLAY_ORDER                SMALLINT,
    CONSTRAINT PK_M_CRADLE PRIMARY KEY (CRADLE_SNO)
);

-- The rows that are only ever UPDATEd: passwords empty, flags "-1" = True, "0" = False.
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('Password', '');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('UserPassword', '');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('MaintenancePassword', '');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('CanCradleParameterSetting', '-1');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('CanDeviceParameterSetting', '-1');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('CanDeviceSensorChoice', '-1');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('CanDeviceSensorSetting', '-1');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('CanCalibration', '-1');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('CanBumpTest', '-1');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('CanAlarmCheck', '-1');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('VisiblePowerEvent', '0');
INSERT INTO M_RIGHTUSE ([OBJECT], ADMIN) VALUES ('VisibleSettingChangeEvent', '0');
