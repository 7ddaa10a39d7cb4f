-- Commander's orders for the FIRST mission built after the import of template/TestCampaign.mis:
-- the rows the web planner writes (GroupMissionData, NewWaypoints). Plain SQL for MariaDB and
-- SQLite; run after the import, before the build.
--
-- Key (Mission_Nbr) = the sequence number of the mission the builder makes:
--   import (modMissionAnalyzer.5.vb:36-53): MissionData.Mis_Date = '15 Jun 1942' ([SEASON]),
--     Mis_Time = 12 ([MAIN] TIME 12.0);
--   build (basMissionBuilder.vb:470-477): last start = Mis_Date + Mis_Time h = 1942-06-15 12:00,
--     this mission = last start + CS_Mission_Length h, Mission_Nbr = DT2SN = yyyyMMddHHmm.
--   With CS_Mission_Length = 1 (the control's default): '194206151300'; the built files are
--   SE-<theatre>-194206151300.mis/.properties. For a length of L hours, replace 194206151300 by
--   DT2SN(1942-06-15 12:00 + L h) throughout.
--
-- Groups are picked by type because the import names them (modUtilities.strMakeProperName:
-- side + class + running number, e.g. rT000); flights keep their template names (r0100, g0100).
-- Orders: r0100 flies 2 of its 3 I-16 (the third stays parked), g0100 flies both Bf 109; the
-- BT-7 platoon drives east over road bridge 0; the train runs along rail route 1 and turns north
-- onto route 2 at 61000,50000; the cruiser Niobe steams east. Idle (no orders): both AAA guns.

-- The builder follows a unit's unreached Waypoints before any new orders
-- (basMissionBuilder.26.vb:83-88, .21.vb:203-229), and the import stores each template chief's
-- road as unreached Waypoints. The ordered chiefs' template roads are therefore closed first.
UPDATE Waypoints SET Reached = 1 WHERE Unit_Group IN
  (SELECT Obj_Group_Name FROM ObjMissionData WHERE Obj_Type IN ('BT7', 'GermanyCargoTrain', 'Niobe'));

INSERT INTO GroupMissionData (Mission_Nbr, Obj_Group, Strength, AIonly, Default_Fuel, Default_Ord, Default_Ord_Verbose, Briefing)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 2, 0, 100, 'default', 'default', 'Sweep towards the cruiser and return.' FROM ObjMissionData WHERE Obj_Type = 'I_16TYPE24';
INSERT INTO GroupMissionData (Mission_Nbr, Obj_Group, Strength, AIonly, Default_Fuel, Default_Ord, Default_Ord_Verbose, Briefing)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 2, 0, 100, 'default', 'default', 'Hunt the BT-7 column.' FROM ObjMissionData WHERE Obj_Type = 'BF_109F4';
INSERT INTO GroupMissionData (Mission_Nbr, Obj_Group, Strength, AIonly, Default_Fuel, Default_Ord, Default_Ord_Verbose, Briefing)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 3, 1, 100, '', '', '' FROM ObjMissionData WHERE Obj_Type = 'BT7';
INSERT INTO GroupMissionData (Mission_Nbr, Obj_Group, Strength, AIonly, Default_Fuel, Default_Ord, Default_Ord_Verbose, Briefing)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 1, 1, 100, '', '', '' FROM ObjMissionData WHERE Obj_Type = 'GermanyCargoTrain';
INSERT INTO GroupMissionData (Mission_Nbr, Obj_Group, Strength, AIonly, Default_Fuel, Default_Ord, Default_Ord_Verbose, Briefing)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 1, 1, 100, '', '', '' FROM ObjMissionData WHERE Obj_Type = 'Niobe';

-- Waypoints: Way_Nbr from 0 (the start); the highest must be above 0 (basMissionBuilder.39.vb:262).
-- Flights: first row within 4 km of the flight and on the airbase's Takeoff point; speeds in km/h.
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 0, 'TAKEOFF', 20000, 20000, 0, 300, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'I_16TYPE24';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 1, 'NORMFLY', 40000, 30000, 1500, 350, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'I_16TYPE24';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 2, 'NORMFLY', 68000, 22000, 1500, 350, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'I_16TYPE24';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 3, 'NORMFLY', 40000, 25000, 1000, 350, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'I_16TYPE24';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 4, 'LANDING', 21000, 20000, 0, 300, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'I_16TYPE24';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 0, 'TAKEOFF', 80000, 80000, 0, 300, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'BF_109F4';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 1, 'NORMFLY', 60000, 60000, 2000, 400, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'BF_109F4';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 2, 'NORMFLY', 36000, 42000, 1000, 400, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'BF_109F4';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 3, 'LANDING', 81000, 80000, 0, 300, 360, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'BF_109F4';
-- Surface units: first row = start; Orientation of the last row (stored heading) becomes the new
-- Start_Orientation; ships' Way_Speed in m/s.
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 0, '', 30000, 40000, 0, 5.55, 585, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'BT7';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 1, '', 32000, 41000, 0, 5.55, 585, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'BT7';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 2, '', 34000, 42000, 0, 5.55, 585, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'BT7';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 3, '', 36000, 44000, 0, 5.55, 585, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'BT7';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 0, '', 60200, 50000, 0, 5.55, 540, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'GermanyCargoTrain';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 1, '', 61000, 50000, 0, 5.55, 540, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'GermanyCargoTrain';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 2, '', 61000, 54000, 0, 5.55, 540, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'GermanyCargoTrain';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 0, '', 70000, 20000, 0, 5, 577, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'Niobe';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 1, '', 75000, 22000, 0, 5, 577, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'Niobe';
INSERT INTO NewWaypoints (Mission_Nbr, Unit_Group, Way_Nbr, Way_Type, Way_X_Axis, Way_Y_Axis, Way_Alt, Way_Speed, Orientation, Delay, Target, Tgt_Way)
  SELECT DISTINCT '194206151300', Obj_Group_Name, 2, '', 78000, 26000, 0, 5, 577, 0, '', '' FROM ObjMissionData WHERE Obj_Type = 'Niobe';
