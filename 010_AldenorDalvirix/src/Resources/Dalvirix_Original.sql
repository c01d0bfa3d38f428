-- Parts database of the valve sizer (read as Resources\Dalvirix.mdb): schema and a few rows per table.
-- The build turns this script into a SQLite file at Resources\Dalvirix_Original.mdb and Resources\Dalvirix.mdb.
CREATE TABLE Enumerations (PropertyName VARCHAR(64), Value INTEGER, DefaultDisplayText VARCHAR(255), AmAltImportText VARCHAR(255), AmShortText VARCHAR(64), EuAltImportText VARCHAR(255), EuShortText VARCHAR(64), DeDisplayText VARCHAR(255), DeShortText VARCHAR(64), ExistsIn VARCHAR(16));
INSERT INTO Enumerations (PropertyName, Value, DefaultDisplayText, DeDisplayText, ExistsIn) VALUES
 ('ValveBodyStyle', 1, 'Pressure Independent', 'Druckunabhängig', 'am,eu'),
 ('ValveBodyStyle', 2, 'Characterized Ball', 'Kugelhahn', 'am,eu'),
 ('ValveBodyStyle', 3, 'Globe', 'Hubventil', 'am,eu'),
 ('ValvePattern', 1, '2-Way', '2-Weg', 'am,eu'),
 ('ValvePattern', 2, '3-Way', '3-Weg', 'am,eu'),
 ('ValveConnection', 1, 'NPT Female', 'Innengewinde', 'am,eu'),
 ('ValveConnection', 2, 'Flanged', 'Flansch', 'am,eu'),
 ('ValveBodyTrim', 1, 'Stainless Steel', 'Edelstahl', 'am,eu'),
 ('ValveBodyTrim', 2, 'Brass', 'Messing', 'am,eu'),
 ('ValveBodyRating', 1, 'ANSI 250', 'ANSI 250', 'am'),
 ('ValveBodyRatingEu', 1, 'PN 16', 'PN 16', 'eu'),
 ('ValveBodySize', 1, '1/2"', 'DN 15', 'am'),
 ('ValveBodySize', 2, '3/4"', 'DN 20', 'am'),
 ('ValveBodySize', 3, '1"', 'DN 25', 'am'),
 ('ValveBodySize', 4, '1-1/4"', 'DN 32', 'am'),
 ('ValveBodySize', 5, '1-1/2"', 'DN 40', 'am'),
 ('ValveBodySize', 6, '2"', 'DN 50', 'am'),
 ('ValveMaxTemp', 1, '250°F', '120°C', 'am,eu'),
 ('ValveCloseOffPressure', 1, '50 psi', '3,5 bar', 'am,eu'),
 ('ValveCloseOffPressure', 2, '100 psi', '7 bar', 'am,eu'),
 ('ValvePressureIndependent', 1, 'Standard', 'Standard', 'eu'),
 ('ValvePressureIndependent', 2, 'Pressure Independent', 'Druckunabhängig', 'am,eu'),
 ('ValvePressureIndependent', 3, 'Standard', 'Standard', 'am'),
 ('ValveLeakage', 1, '0%', '0%', 'am,eu'),
 ('ValveCloseOffPressure', 3, '200 psi', '14 bar', 'am,eu'),
 ('ActuatorSignal', 1, 'On/Off', 'Auf/Zu', 'am,eu'),
 ('ActuatorSignal', 2, 'Modulating', 'Stetig', 'am,eu'),
 ('ActuatorSignalRange', 1, 'On/Off', 'Auf/Zu', 'am,eu'),
 ('ActuatorSignalRange', 2, '2-10 VDC', '2-10 VDC', 'am,eu'),
 ('ActuatorAuxSwitches', 1, 'None', 'Keine', 'am,eu'),
 ('ActuatorAuxSwitches', 2, '1 x SPDT', '1 x Wechsler', 'am,eu'),
 ('ActuatorNemaRating', 1, 'NEMA 2', 'IP54', 'am,eu'),
 ('ActuatorValveCloseOff', 1, '50 psi', '3,5 bar', 'am,eu'),
 ('ActuatorValveCloseOff', 2, '100 psi', '7 bar', 'am,eu'),
 ('ActuatorConnection', 1, 'Cable', 'Kabel', 'am,eu'),
 ('ActuatorProductLine', 1, 'LF', 'LF', 'am,eu'),
 ('ActuatorProductLine', 2, 'AF', 'AF', 'am,eu'),
 ('ActuatorRunningTime', 1, '95 s', '95 s', 'am,eu'),
 ('ActuatorRunningTime', 2, '150 s', '150 s', 'am,eu'),
 ('ActuatorDamperPreselect', 1, 'Spring Return', 'Federrücklauf', 'am,eu'),
 ('ActuatorPowerSourceFlags', 1, '24 VAC/DC', '24 VAC/DC', 'am,eu'),
 ('ActuatorPowerSourceFlags', 2, '120 VAC', '230 VAC', 'am,eu'),
 ('ActuatorPositionFeedback', 1, '2-10 VDC', '2-10 VDC', 'am,eu'),
 ('ActuatorFailSafePositionFlags', 1, 'Normally Open', 'Stromlos offen', 'am,eu'),
 ('ActuatorFailSafePositionFlags', 2, 'Normally Closed', 'Stromlos geschlossen', 'am,eu'),
 ('AssemblySetupCode', 1, 'Normally Open', 'Stromlos offen', 'am,eu'),
 ('AssemblySetupCode', 2, 'Normally Closed', 'Stromlos geschlossen', 'am,eu'),
 ('RetrofitPreselect', 1, 'Damper Actuator', 'Klappenantrieb', 'am,eu'),
 ('RetrofitPreselect', 2, 'Valve', 'Ventil', 'am,eu');

CREATE TABLE TextTranslations (TextId VARCHAR(128), FormId VARCHAR(64), LanguageRegion VARCHAR(16), Text VARCHAR(255));
INSERT INTO TextTranslations (TextId, FormId, LanguageRegion, Text) VALUES
 ('ValveApplicationMode.Water', '', 'EN', 'Water'),
 ('ValveApplicationMode.Steam', '', 'EN', 'Steam'),
 ('ValveApplicationMode.Water', '', 'DE', 'Wasser'),
 ('ValveApplicationMode.Steam', '', 'DE', 'Dampf'),
 ('lblSelectText', '', 'EN', 'Select'),
 ('lblSelectAccessories', '', 'EN', 'Select accessories'),
 ('lblConfigureSetup', '', 'EN', 'Configure setup'),
 ('lblDifferentialPressure', '', 'EN', 'Differential pressure'),
 ('lblInletPressure', '', 'EN', 'Inlet pressure'),
 ('lblEffectiveDpv', '', 'EN', 'Effective ΔPv'),
 ('lblPdfFileFolder', '', 'EN', 'PDF file folder'),
 ('lblSelectAFolder', '', 'EN', 'Select a folder'),
 ('errNoValvesForSelection', '', 'EN', 'No valves match the current selection.'),
 ('errNoActuatorsForSelection', '', 'EN', 'No actuators match the current selection.'),
 ('errEuCriticalRatioCheck', '', 'EN', 'The pressure drop exceeds the critical pressure ratio.');

INSERT INTO TextTranslations (TextId, FormId, LanguageRegion, Text) VALUES
 ('ValveApplicationMode.PressureIndependent', '', 'EN', 'Pressure Independent'),
 ('ValveApplicationMode.DamperActuator', '', 'EN', 'Damper Actuator'),
 ('ValveApplicationMode.Retrofit', '', 'EN', 'Retrofit'),
 ('errEmailAddressExists', '', 'EN', 'An account with this e-mail address exists already.'),
 ('errIncorrectEmailAddress', '', 'EN', 'This e-mail address is not known.'),
 ('errIncorrectPassword', '', 'EN', 'The password is not correct.'),
 ('frmAbout', '', 'EN', 'About Dalvirix SelectPro™'),
 ('lblAddTags', '', 'EN', 'Add tags'),
 ('lblEditTags', '', 'EN', 'Edit tags'),
 ('lblAvailableSpace', '', 'EN', 'Available Space'),
 ('lblCopyRight', '', 'EN', 'Copyright'),
 ('lblVersion', '', 'EN', 'Version'),
 ('lblDate', '', 'EN', 'Date'),
 ('lblPage', '', 'EN', 'Page'),
 ('lblTotal', '', 'EN', 'Total'),
 ('lblGrandTotal', '', 'EN', 'Grand Total'),
 ('lblProjectName', '', 'EN', 'Project Name'),
 ('lblProjectReference', '', 'EN', 'Project Reference'),
 ('lblPdfDownloadMessage', '', 'EN', 'There are %1 PDF Cutsheet Information Files available for download.  The total size is approximately %2.  '),
 ('lblPdfDownloadMessage2', '', 'EN', 'Would you like to download these files now?'),
 ('mnuFileOpen', '', 'EN', 'Open'),
 ('mnuFileSaveAs', '', 'EN', 'Save As'),
 ('lblCustomerCompany', '', 'EN', 'Company'),
 ('lblCustomerContact', '', 'EN', 'Contact'),
 ('lblCustomerAddress', '', 'EN', 'Address'),
 ('lblCustomerPhone', '', 'EN', 'Phone'),
 ('lblCustomerFax', '', 'EN', 'Fax'),
 ('lblCustomerEmail', '', 'EN', 'E-Mail'),
 ('grpDalvirixPartner', '', 'EN', 'My Dalvirix Partner'),
 ('lblDalvirixContact', '', 'EN', 'Contact'),
 ('lblDalvirixAddress', '', 'EN', 'Address'),
 ('lblDalvirixPhone', '', 'EN', 'Phone'),
 ('lblDalvirixFax', '', 'EN', 'Fax'),
 ('lblDalvirixEmail', '', 'EN', 'E-Mail'),
 ('lblCustomerNumber', '', 'EN', 'Customer Number'),
 ('Multiplier', '', 'EN', 'Multiplier'),
 ('lblDiscountWater', '', 'EN', 'Water'),
 ('lblDiscountAir', '', 'EN', 'Air'),
 ('schedulePos', '', 'EN', 'Pos'),
 ('scheduleQty', '', 'EN', 'Qty'),
 ('scheduleTag', '', 'EN', 'Tag'),
 ('scheduleLocation', '', 'EN', 'Location'),
 ('schedulePartNumber', '', 'EN', 'Part Number'),
 ('scheduleValve', '', 'EN', 'Valve'),
 ('scheduleActuator', '', 'EN', 'Actuator'),
 ('scheduleFlowWater', '', 'EN', 'Flow'),
 ('scheduleRequiredFlow', '', 'EN', 'Required Flow'),
 ('scheduleDeltaP', '', 'EN', 'Delta P'),
 ('scheduleInletPressure', '', 'EN', 'Inlet Pressure'),
 ('scheduleOutletPressure', '', 'EN', 'Outlet Pressure'),
 ('scheduleCv', '', 'EN', 'Required Cv'),
 ('scheduleActualDeltaP', '', 'EN', 'Actual Delta P'),
 ('schedulePipeSize', '', 'EN', 'Pipe Size'),
 ('scheduleSetupCode', '', 'EN', 'Setup Code'),
 ('schedulePCode', '', 'EN', 'P-Code'),
 ('schedulePCodeDescription', '', 'EN', 'P-Code Description'),
 ('scheduleAccessory', '', 'EN', 'Accessory'),
 ('scheduleAccessoryDescription', '', 'EN', 'Accessory Description'),
 ('scheduleDatasheet', '', 'EN', 'Datasheet'),
 ('scheduleListPrice', '', 'EN', 'List Price'),
 ('scheduleNetPrice', '', 'EN', 'Net Price'),
 ('scheduleExtendedPrice', '', 'EN', 'Extended Price'),
 ('scheduleDamperArea', '', 'EN', 'Area'),
 ('scheduleBladeType', '', 'EN', 'Blade Type'),
 ('scheduleAirFlowCFM', '', 'EN', 'Air Flow (CFM)'),
 ('scheduleAirFlowFPM', '', 'EN', 'Velocity (FPM)'),
 ('scheduleMfrTorqueRating', '', 'EN', 'Torque Rating'),
 ('scheduleRequiredTorque', '', 'EN', 'Required Torque');

CREATE TABLE ScheduleColumns (ColumnId VARCHAR(64), [Default] VARCHAR(64), Datasource VARCHAR(64), Water INTEGER, Steam INTEGER, PressureIndependent INTEGER, DamperActuator INTEGER, Retrofit INTEGER, Technical INTEGER, Ordering INTEGER, AllowEdit INTEGER, FormatString VARCHAR(32), Region VARCHAR(16), DisplayOrder INTEGER);
INSERT INTO ScheduleColumns VALUES
 ('schedulePos', 'Pos', 'Pos', 1, 1, 1, 1, 1, 1, 1, 1, '', 'AM,EU', 1),
 ('scheduleQty', 'Qty', 'Qty', 1, 1, 1, 1, 1, 1, 1, 1, '', 'AM,EU', 2),
 ('scheduleTag', 'Tag', 'Tag', 1, 1, 1, 1, 1, 1, 1, 1, '', 'AM,EU', 3),
 ('scheduleLocation', 'Location', 'Location', 1, 1, 1, 1, 1, 0, 0, 1, '', 'AM,EU', 4),
 ('schedulePartNumber', 'Part Number', 'RowMfgPartNumber', 1, 1, 1, 1, 1, 1, 1, 0, '', 'AM,EU', 5),
 ('scheduleValve', 'Valve', 'ValveMfgPartNumber', 1, 1, 1, 0, 1, 1, 0, 0, '', 'AM,EU', 6),
 ('scheduleActuator', 'Actuator', 'ActuatorMfgPartNumber', 1, 1, 1, 1, 1, 1, 0, 0, '', 'AM,EU', 7),
 ('scheduleFlowWater', 'Flow', 'Flow', 1, 1, 0, 0, 0, 1, 0, 0, '0.00', 'AM,EU', 8),
 ('scheduleRequiredFlow', 'Required Flow', 'RequiredFlow', 0, 0, 1, 0, 0, 1, 0, 0, '0.00', 'AM,EU', 9),
 ('scheduleDeltaP', 'Delta P', 'DifferentialPressure', 1, 1, 0, 0, 0, 1, 0, 0, '0.00', 'AM,EU', 10),
 ('scheduleInletPressure', 'Inlet Pressure', 'InletPressure', 0, 1, 0, 0, 0, 1, 0, 0, '0.00', 'AM,EU', 11),
 ('scheduleOutletPressure', 'Outlet Pressure', 'OutletPressure', 0, 1, 0, 0, 0, 1, 0, 0, '0.00', 'AM,EU', 12),
 ('scheduleCv', 'Required Cv', 'RequiredCvKvs', 1, 1, 0, 0, 0, 1, 0, 0, '0.00', 'AM,EU', 13),
 ('scheduleActualDeltaP', 'Actual Delta P', 'ActualDifferentialPressure', 1, 0, 0, 0, 0, 1, 0, 0, '0.0', 'AM,EU', 14),
 ('schedulePipeSize', 'Pipe Size', 'PipeSize', 1, 1, 1, 0, 0, 1, 0, 0, '', 'AM,EU', 15),
 ('scheduleSetupCode', 'Setup Code', 'SetupCode', 1, 1, 1, 0, 0, 0, 1, 0, '', 'AM', 16),
 ('schedulePCode', 'P-Code', 'PCode', 1, 1, 1, 1, 0, 0, 1, 0, '', 'AM', 17),
 ('schedulePCodeDescription', 'P-Code Description', 'PCodeDescription', 1, 1, 1, 1, 0, 0, 1, 0, '', 'AM', 18),
 ('scheduleAccessory', 'Accessory', 'AccessoryMfgPartNumber', 1, 1, 1, 1, 0, 0, 1, 0, '', 'AM', 19),
 ('scheduleAccessoryDescription', 'Accessory Description', 'AccessoryDescription', 1, 1, 1, 1, 0, 0, 1, 0, '', 'AM', 20),
 ('scheduleDatasheet', 'Datasheet', 'AssemblyDatasheet', 1, 1, 1, 0, 0, 1, 1, 0, '', 'AM,EU', 21),
 ('scheduleListPrice', 'List Price', 'ListPrice', 1, 1, 1, 1, 1, 0, 1, 0, 'C', 'AM', 22),
 ('scheduleNetPrice', 'Net Price', 'NetPrice', 1, 1, 1, 1, 1, 0, 1, 0, 'C', 'AM', 23),
 ('scheduleExtendedPrice', 'Extended Price', 'ExtendedPrice', 1, 1, 1, 1, 1, 0, 1, 0, 'C', 'AM', 24),
 ('scheduleDamperArea', 'Area', 'ActuatorDamperArea', 0, 0, 0, 1, 0, 1, 0, 0, '0.00', 'AM,EU', 25),
 ('scheduleBladeType', 'Blade Type', 'BladeType', 0, 0, 0, 1, 0, 1, 0, 0, '', 'AM,EU', 26),
 ('scheduleAirFlowCFM', 'Air Flow (CFM)', 'CFM', 0, 0, 0, 1, 0, 1, 0, 0, '0', 'AM,EU', 27),
 ('scheduleAirFlowFPM', 'Velocity (FPM)', 'FPM', 0, 0, 0, 1, 0, 1, 0, 0, '0', 'AM,EU', 28),
 ('scheduleMfrTorqueRating', 'Torque Rating', 'MfrTorqueRating', 0, 0, 0, 1, 0, 1, 0, 0, '0.0', 'AM,EU', 29),
 ('scheduleRequiredTorque', 'Required Torque', 'Torque', 0, 0, 0, 1, 0, 1, 0, 0, '0.0', 'AM,EU', 30);

CREATE TABLE ValveBodies (MfgPartNumber VARCHAR(64), Region INTEGER, ValveGroupKey VARCHAR(64), ValveBodyStyle INTEGER, ValvePattern INTEGER, ValvePatternFlags VARCHAR(64), ValveConnection INTEGER, ValveBodyTrim INTEGER, ValveBodyRating INTEGER, ValveBodyRatingEu VARCHAR(64), ValveBodySize INTEGER, ValveMaxTemp INTEGER, ActuatorValveCloseOff INTEGER, ValveDatasheet VARCHAR(255), ValveDescription VARCHAR(255), ValveCvRating DOUBLE, ValveCvRating60 DOUBLE, ValveFlow DOUBLE, ValveMediumLiquid INTEGER, ValveMediumSteam INTEGER, ActuatorSignals VARCHAR(64), ValvePressureIndependent INTEGER, ValveMaxGpm DOUBLE, ActuatorValveMaxInletPressure DOUBLE, ValveMaxInletPressure DOUBLE, ValveMaxDiffPressureLiquid DOUBLE, ValveLeakage INTEGER, ValveNoDisc INTEGER, IsValveArchived INTEGER);
INSERT INTO ValveBodies VALUES
 ('B215', 1, 'B2-NPT-SS', 2, 1, '|1|', 1, 1, 1, '|1|', 1, 1, 2, 'B215.pdf', '1/2" characterized ball valve, Cv 1.2', 1.2, 1.2, 0, 1, 0, '|1||2|', 3, 0, 0, 0, 0, 1, 0, 0),
 ('B217', 1, 'B2-NPT-SS', 2, 1, '|1|', 1, 1, 1, '|1|', 1, 1, 2, 'B217.pdf', '1/2" characterized ball valve, Cv 3.0', 3.0, 3.0, 0, 1, 0, '|1||2|', 3, 0, 0, 0, 0, 1, 0, 0),
 ('B220', 1, 'B2-NPT-SS', 2, 1, '|1|', 1, 1, 1, '|1|', 2, 1, 2, 'B220.pdf', '3/4" characterized ball valve, Cv 4.7', 4.7, 4.7, 0, 1, 0, '|1||2|', 3, 0, 0, 0, 0, 1, 0, 0),
 ('B225', 1, 'B2-NPT-SS', 2, 1, '|1|', 1, 1, 1, '|1|', 3, 1, 2, 'B225.pdf', '1" characterized ball valve, Cv 7.4', 7.4, 7.4, 0, 1, 0, '|1||2|', 3, 0, 0, 0, 0, 1, 0, 0),
 ('B230', 1, 'B2-NPT-SS', 2, 1, '|1|', 1, 1, 1, '|1|', 4, 1, 2, 'B230.pdf', '1-1/4" characterized ball valve, Cv 10', 10, 10, 0, 1, 0, '|1||2|', 3, 0, 0, 0, 0, 1, 0, 0),
 ('B240', 1, 'B2-NPT-SS', 2, 1, '|1|', 1, 1, 1, '|1|', 5, 1, 2, 'B240.pdf', '1-1/2" characterized ball valve, Cv 19', 19, 19, 0, 1, 0, '|1||2|', 3, 0, 0, 0, 0, 1, 0, 0),
 ('B250', 1, 'B2-NPT-SS', 2, 1, '|1|', 1, 1, 1, '|1|', 6, 1, 2, 'B250.pdf', '2" characterized ball valve, Cv 29', 29, 29, 0, 1, 0, '|1||2|', 3, 0, 0, 0, 0, 1, 0, 0),
 ('G215S', 1, 'G2-NPT-BR', 3, 1, '|1|', 1, 2, 1, '|1|', 1, 1, 1, 'G215S.pdf', '1/2" globe valve, Cv 1.6', 1.6, 1.6, 0, 1, 1, '|1||2|', 3, 0, 35, 35, 0, 1, 0, 0),
 ('G220S', 1, 'G2-NPT-BR', 3, 1, '|1|', 1, 2, 1, '|1|', 2, 1, 1, 'G220S.pdf', '3/4" globe valve, Cv 4.0', 4.0, 4.0, 0, 1, 1, '|1||2|', 3, 0, 35, 35, 0, 1, 0, 0),
 ('G225S', 1, 'G2-NPT-BR', 3, 1, '|1|', 1, 2, 1, '|1|', 3, 1, 1, 'G225S.pdf', '1" globe valve, Cv 6.3', 6.3, 6.3, 0, 1, 1, '|1||2|', 3, 0, 35, 35, 0, 1, 0, 0),
 ('P215', 1, 'P2-NPT-SS', 1, 1, '|1|', 1, 1, 1, '|1|', 1, 1, 2, 'P215.pdf', '1/2" pressure independent valve, 2 GPM', 0, 0, 2.0, 1, 0, '|2|', 2, 0, 0, 0, 0, 1, 0, 0),
 ('P220', 1, 'P2-NPT-SS', 1, 1, '|1|', 1, 1, 1, '|1|', 2, 1, 2, 'P220.pdf', '3/4" pressure independent valve, 5 GPM', 0, 0, 5.0, 1, 0, '|2|', 2, 0, 0, 0, 0, 1, 0, 0);

CREATE TABLE Actuators (MfgPartNumber VARCHAR(64), ActuatorDamper INTEGER, ActuatorDatasheet VARCHAR(255), ActuatorDescription VARCHAR(255), ActuatorTorque VARCHAR(32), ActuatorForce VARCHAR(32), ActuatorSignal INTEGER, ActuatorSignalRange VARCHAR(64), ActuatorAuxSwitches INTEGER, ActuatorNemaRating INTEGER, ActuatorRunningTime INTEGER, ActuatorConnection INTEGER, ActuatorProductLine INTEGER, ActuatorDamperPreselect INTEGER, ActuatorPowerSourceFlags VARCHAR(64), ActuatorPositionFeedback INTEGER, ActuatorPrice DOUBLE, IsActuatorArchived INTEGER);
INSERT INTO Actuators VALUES
 ('LF24', 1, 'LF24.pdf', 'Spring return actuator, on/off, 24 V', '35 in-lb', '', 1, '|1|', 1, 1, 1, 1, 1, 1, '|1|', 0, 120, 0),
 ('LF24-SR', 1, 'LF24-SR.pdf', 'Spring return actuator, modulating, 24 V', '35 in-lb', '', 2, '|2|', 1, 1, 1, 1, 1, 1, '|1|', 1, 160, 0),
 ('AF24', 1, 'AF24.pdf', 'Spring return actuator, on/off, 24 V', '133 in-lb', '', 1, '|1|', 2, 1, 2, 1, 2, 1, '|1|', 0, 210, 0),
 ('AF24-SR', 1, 'AF24-SR.pdf', 'Spring return actuator, modulating, 24 V', '133 in-lb', '', 2, '|2|', 1, 1, 2, 1, 2, 1, '|1|', 1, 250, 0);

CREATE TABLE ValveAssemblies (ValveMfgPartNumber VARCHAR(64), ActuatorMfgPartNumber VARCHAR(64), AssemblyMfgPartNumber VARCHAR(64), AssemblyDatasheet VARCHAR(255), ActuatorValveCloseOff INTEGER, ListPrice DOUBLE, ActuatorFailSafePositionFlags VARCHAR(64), MaxInletPressure DOUBLE, SetupCode VARCHAR(64));
INSERT INTO ValveAssemblies VALUES
 ('B215', 'LF24', 'B215+LF24', 'B215+LF24.pdf', 2, 310, '|1||2|', 0, NULL),
 ('B215', 'LF24-SR', 'B215+LF24-SR', 'B215+LF24-SR.pdf', 2, 350, '|1||2|', 0, NULL),
 ('B217', 'LF24', 'B217+LF24', 'B217+LF24.pdf', 2, 320, '|1||2|', 0, NULL),
 ('B217', 'LF24-SR', 'B217+LF24-SR', 'B217+LF24-SR.pdf', 2, 360, '|1||2|', 0, NULL),
 ('B220', 'LF24', 'B220+LF24', 'B220+LF24.pdf', 2, 340, '|1||2|', 0, NULL),
 ('B220', 'LF24-SR', 'B220+LF24-SR', 'B220+LF24-SR.pdf', 2, 380, '|1||2|', 0, NULL),
 ('B225', 'LF24-SR', 'B225+LF24-SR', 'B225+LF24-SR.pdf', 2, 420, '|1||2|', 0, NULL),
 ('B225', 'AF24-SR', 'B225+AF24-SR', 'B225+AF24-SR.pdf', 2, 510, '|1||2|', 0, NULL),
 ('B230', 'AF24-SR', 'B230+AF24-SR', 'B230+AF24-SR.pdf', 2, 560, '|1||2|', 0, NULL),
 ('B240', 'AF24-SR', 'B240+AF24-SR', 'B240+AF24-SR.pdf', 2, 640, '|1||2|', 0, NULL),
 ('B250', 'AF24-SR', 'B250+AF24-SR', 'B250+AF24-SR.pdf', 2, 720, '|1||2|', 0, NULL),
 ('G215S', 'AF24', 'G215S+AF24', 'G215S+AF24.pdf', 1, 480, '|2|', 35, NULL),
 ('G220S', 'AF24-SR', 'G220S+AF24-SR', 'G220S+AF24-SR.pdf', 1, 540, '|2|', 35, NULL),
 ('G225S', 'AF24-SR', 'G225S+AF24-SR', 'G225S+AF24-SR.pdf', 1, 590, '|2|', 35, NULL),
 ('P215', 'LF24-SR', 'P215+LF24-SR', 'P215+LF24-SR.pdf', 2, 610, '|1||2|', 0, NULL),
 ('P220', 'LF24-SR', 'P220+LF24-SR', 'P220+LF24-SR.pdf', 2, 650, '|1||2|', 0, NULL);

CREATE TABLE Accessories (MfgPartNumber VARCHAR(64), Description VARCHAR(255), DataSheet VARCHAR(255), ListPrice DOUBLE, ProductType VARCHAR(32), ValveFamilies VARCHAR(64), ActuatorFamilies VARCHAR(64), Region INTEGER, AccessoryGroupNumber INTEGER);
INSERT INTO Accessories VALUES
 ('S1A', 'Auxiliary switch, 1 x SPDT', 'S1A.pdf', 45, 'Actuator Accessory', '', '|1||2|', 1, 1),
 ('ZG-LF1', 'Weather shield', 'ZG-LF1.pdf', 60, 'Assembly Accessory', '|2||3|', '|1|', 1, 2),
 ('ZS-100', 'Shaft extension', 'ZS-100.pdf', 25, 'Damper Accessory', '', '|1||2|', 1, 3);

CREATE TABLE ActuatorToAccessories (AccessoryGroupNumber INTEGER, ActuatorMfgPartNumber VARCHAR(64));
INSERT INTO ActuatorToAccessories VALUES (1, 'LF24'), (1, 'LF24-SR'), (1, 'AF24-SR'), (2, 'LF24-SR');

CREATE TABLE ProgramCodes (ProgramCode VARCHAR(16), Description VARCHAR(255), ControlInput VARCHAR(64), FeedbackTypeRange VARCHAR(64), RunningTime VARCHAR(32), LossOfSignal VARCHAR(64), ListPrice DOUBLE, Product VARCHAR(16));
INSERT INTO ProgramCodes VALUES
 ('', 'Standard', '2-10 VDC', '2-10 VDC', '150 s', 'Hold position', 0, 'PICCV'),
 ('-P1', 'Reverse acting', '10-2 VDC', '10-2 VDC', '150 s', 'Hold position', 15, 'PICCV'),
 ('-P2', 'Fast running', '2-10 VDC', '2-10 VDC', '95 s', 'Hold position', 20, '');

CREATE TABLE ProgramToActuators (ProgramCode VARCHAR(16), ActuatorMfgPartNumber VARCHAR(64));
INSERT INTO ProgramToActuators VALUES ('-P1', 'LF24-SR'), ('-P2', 'AF24-SR');

CREATE TABLE ProgramToDamperActuators (ProgramCode VARCHAR(16), ActuatorFamilies VARCHAR(64));
INSERT INTO ProgramToDamperActuators VALUES ('-P1', '|1|'), ('-P2', '|2|');

CREATE TABLE ButterflyValveFlowChart (ButterflyType VARCHAR(8), Flow DOUBLE, PipeSizeText VARCHAR(16));
INSERT INTO ButterflyValveFlowChart VALUES ('HS', 100, '2"'), ('HS', 250, '3"'), ('SHP', 150, '2"'), ('SHP', 350, '3"');

CREATE TABLE ValveCvAdjustment (ValveMfgPartNumber VARCHAR(64), PipeSize INTEGER, AdjustedCv DOUBLE);
INSERT INTO ValveCvAdjustment VALUES ('B220', 3, 4.3), ('B225', 4, 6.8);
