-- Test campaign: reference and map rows for one map ('TestMap', loader TestMap/load.ini) that the
-- template import (tests/data/template/TestCampaign.mis) and the builds read. Plain SQL for both
-- MariaDB and SQLite; load after db/schema.sql into an empty database, before the import.
-- Units of the template (types below): Allied flight r0100 (3 x I_16TYPE24) at Alpha Field, tank
-- platoon 3-BT7, AAA 61K; Axis flight g0100 (2 x BF_109F4) at Berta Field, train
-- GermanyCargoTrain, cruiser Niobe, AAA Flak18_37mm; one campfire (scenery).
-- Map: Alpha Field 20000,20000 (r), Berta Field 80000,80000 (g), factory and fuel depot at
-- Krasnograd 25000,25000 (r), Gorki station 60000,50000 (g) on rail line y=50000, road bridge 0
-- at 34000,42000, sea south-east of 70000,20000.
-- Settings assumed by the data: CS_HSFX_Mod 0, CS_Control_Radius 30 (3 km), CS_Mission_Length 1.

-- Sector (map) reference rows -------------------------------------------------------------------
-- Summer from 15 Apr to 1 Nov (the last 8 digits of a sequence number, MMddHHmm).
INSERT INTO Sector_Seasons (Campaign_Sector, Dominant_Season, Summer_Map, Summer_Map_Start, Summer_Map_Dawn,
  Summer_Map_Dusk, Winter_Map, Winter_Map_Start, Winter_Map_Dawn, Winter_Map_Dusk)
  VALUES ('TestMap', 'Summer', 'TestMap/load.ini', '04150000', 5, 21, 'TestMap/load_winter.ini', '11010000', 8, 16);
INSERT INTO Sector_Climate (Campaign_Sector, Rain_Winter, Rain_LateWinter, Rain_EarlySpring, Rain_LateSpring,
  Rain_Summer, Rain_EarlyAutumn, Rain_Autumn, Rain_LateAutumn, Thunderstorm_Hot, Thunderstorm_Cold,
  Vis_Scale_Hot, Vis_Scale_Cold, Vis_Trend_Hot, Vis_Trend_Cold, Normal_Range_Allied, Normal_Range_Axis,
  Abnormal_Range_Allied, Abnormal_Range_Axis, Prediction_Allied, Prediction_Axis, Wind_Speed_Max,
  Wind_Gust_Max, Wind_Turbulence_Max)
  VALUES ('TestMap', 0.3, 0.3, 0.25, 0.2, 0.1, 0.2, 0.3, 0.35, 0.1, 0.05, 2, 3, 1, 1, 1, 1, 2, 2, 0.8, 0.8, 10, 10, 4);
INSERT INTO Sector_Dominance (Campaign_Sector, Allied, Axis) VALUES ('TestMap', 'Russia', 'Germany');
INSERT INTO Sector_Movement_Cost (Campaign_Sector, Allied_Summer_Ground_Mult, Allied_Summer_Sea_Mult,
  Axis_Summer_Ground_Mult, Axis_Summer_Sea_Mult, Allied_Winter_Ground_Mult, Allied_Winter_Sea_Mult,
  Axis_Winter_Ground_Mult, Axis_Winter_Sea_Mult) VALUES ('TestMap', 1, 1, 1, 1, 1.5, 1.2, 1.5, 1.2);
INSERT INTO Sector_Recon_Parameters (Campaign_Sector, Recon_Decay_Rate, Max_Recon_Gain, Min_Recon_Altitude,
  Max_Recon_Altitude, Min_Recon_Radius, Max_Recon_Radius, Recon_Radius_Scale, Mechanized_Scale,
  Capital_Ship_Scale, Other_Ship_Scale, Armour_Scale, Artillery_Scale, Spy_Scale, Detect_Spy_Scale, Other_Scale)
  VALUES ('TestMap', 10, 50, 500, 6000, 1000, 5000, 1, 1, 2, 1.5, 1, 1, 0.5, 0.5, 1);

-- Forces of the sector (names, regiments) -------------------------------------------------------
INSERT INTO Army_Units (Campaign_Sector, Alignment, Country, Country_ID, Division_Name, Division_Type)
  VALUES ('TestMap', 'Allied', 'Russia', 'RU', '1st Tank Brigade', 'Armour');
INSERT INTO Army_Units (Campaign_Sector, Alignment, Country, Country_ID, Division_Name, Division_Type)
  VALUES ('TestMap', 'Axis', 'Germany', 'DE', '11th Panzer Division', 'Armour');
INSERT INTO Navy_Units (Country, Navy) VALUES ('Russia', 'Black Sea Fleet');
INSERT INTO Navy_Units (Country, Navy) VALUES ('Germany', 'Kriegsmarine');
INSERT INTO Railway_Units (Country, Railway) VALUES ('Russia', 'Soviet Railways');
INSERT INTO Railway_Units (Country, Railway) VALUES ('Germany', 'Reichsbahn');
-- Regiment = flight name less its last two characters (r0100 -> r01).
INSERT INTO Airforce_Units (Campaign_Sector, Alignment, HistorySFX, Regiment_Code) VALUES ('TestMap', 'Allied', 0, 'r01');
INSERT INTO Airforce_Units (Campaign_Sector, Alignment, HistorySFX, Regiment_Code) VALUES ('TestMap', 'Axis', 0, 'g01');

-- Object types ----------------------------------------------------------------------------------
-- Speed in m/h (ships: Speed/3600 = m/s), Range in km, Fuel_Capacity in kg. The template's
-- stationaries are matched by Stationary, its flights by the last part of Class, its chiefs by
-- the type after the last '.' less an 'N-' count.
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('I_16TYPE24', 'PFI', 'r', '', 'air.I_16TYPE24', 'I-16 type 24', 'I-16 Rata', 'Human',
  'vehicles.planes.Plane$I_16TYPE24', 'vehicles.planes.Plane$I_16TYPE24', 0, 0, 250, 600, 0, 0, 450000, 0, 0, 4, 2, 0, 1);
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('BF_109F4', 'PFI', 'g', '', 'air.BF_109F4', 'Messer', 'Bf 109 F-4', 'Human',
  'vehicles.planes.Plane$BF_109F4', 'vehicles.planes.Plane$BF_109F4', 0, 0, 300, 700, 0, 0, 550000, 0, 0, 4, 2, 0, 1);
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('BT7', 'T', 'r', '5.55', 'Armor.3-BT7', 'BT-7 tanks', 'BT-7 tanks', 'AI',
  'vehicles.stationary.Stationary$BT7', 'vehicles.stationary.Stationary$BT7', 1, 1, 400, 300, 1500, 1500, 40000, 0, 0, 3, 0, 0, 0);
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('61K', 'AAA', 'r', '', 'vehicles.artillery.Artillery$61K', '37 mm AA gun 61-K', '37 mm Flak (r)', 'AI',
  'vehicles.artillery.Artillery$61K', 'vehicles.artillery.Artillery$61K', 0, 0, 100, 10, 3000, 3000, 0, 0, 0, 1, 0, 0, 0);
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('Flak18_37mm', 'AAA', 'g', '', 'vehicles.artillery.Artillery$Flak18_37mm', '37 mm Flak 18', '3.7 cm Flak 18', 'AI',
  'vehicles.artillery.Artillery$Flak18_37mm', 'vehicles.artillery.Artillery$Flak18_37mm', 0, 0, 100, 10, 3000, 3000, 0, 0, 0, 1, 0, 0, 0);
-- 'Train' in the type makes the analyzer load it as a combined unit (Convoys_Trains below).
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('GermanyCargoTrain', 'R', 'g', '5.55', 'Trains.GermanyCargoTrain', 'German freight train', 'Gueterzug', 'AI',
  'vehicles.stationary.Stationary$GermanyCargoTrain', 'vehicles.stationary.Stationary$GermanyCargoTrain', 0, 0, 2000, 500, 0, 0, 40000, 0, 0, 1, 0, 0, 0);
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('WagonLoco', 'R', 'g', '5.55', 'Trains.GermanyCargoTrain', 'locomotive', 'Lokomotive', 'AI',
  'vehicles.stationary.Stationary$WagonLoco', 'vehicles.stationary.Stationary$WagonLoco', 0, 0, 0, 0, 0, 0, 40000, 0, 0, 1, 0, 0, 0);
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('WagonCargo', 'R', 'g', '5.55', 'Trains.GermanyCargoTrain', 'freight wagon', 'Gueterwagen', 'AI',
  'vehicles.stationary.Stationary$WagonCargo', 'vehicles.stationary.Stationary$WagonCargo', 0, 0, 0, 0, 0, 0, 40000, 0, 0, 1, 0, 0, 0);
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('Niobe', 'SCR', 'g', '', 'Ships.Niobe', 'AA cruiser Niobe', 'Flakkreuzer Niobe', 'AI',
  'ships.Ship$Niobe', 'ships.Ship$Niobe', 0, 0, 1000, 3000, 6000, 6000, 30000, 0, 0, 1, 0, 0, 0);
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('CampfireAirfield', 'INF', 'n', '', 'vehicles.stationary.Campfire$CampfireAirfield', 'campfire', 'Lagerfeuer', 'AI',
  'vehicles.stationary.Campfire$CampfireAirfield', 'vehicles.stationary.Campfire$CampfireAirfield', 0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 0, 0, 0);
-- The host seat's aircraft (CS_Host_Aircraft choices): the analyzer looks up the host flight's
-- Class like any other flight's (modMissionAnalyzer.6.vb:176).
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Mobile, Fuel_Capacity, Normal_Group_Strength, Refueling_Time)
  VALUES ('BF_109Z', 'PFI', 'n', 'air.BF_109Z', 300, 1, 0), ('P_11C', 'PFI', 'n', 'air.P_11C', 300, 1, 0),
  ('KI_27_KO', 'PFI', 'n', 'air.KI_27_KO', 300, 1, 0), ('YAK_15', 'PFI', 'n', 'air.YAK_15', 300, 1, 0),
  ('A6M2N', 'PFI', 'n', 'air.A6M2N', 300, 1, 0), ('RadarControlChainHome', 'PFI', 'n', 'air.RadarControlChainHome', 0, 1, 0),
  ('RadarControlChainHome_Late', 'PFI', 'n', 'air.RadarControlChainHome_Late', 0, 1, 0);
-- A vehicle column ('Column' in the type makes it a combined unit) and its members, each known
-- by its Stationary class; the column tests park one in a copy of the template.
INSERT INTO Object_Specifications (Object_Type, Object_Class, Nationality, Number_Name, Mobile, Verbose_Names_Allies,
  Verbose_Names_Axis, Control, Inactive, Stationary, Command_Control, Morale_Influence, Fuel_Capacity, `Range`,
  Engagement_Range, FPS_Range, Speed, Transport_Capacity, Recon_Capacity, Normal_Group_Strength, Refueling_Time,
  RadioSilence, Parachutes)
  VALUES ('TruckColumn', 'VTR', 'r', '', 'vehicles.stationary.Stationary$TruckColumn', 'truck column', 'Lkw-Kolonne', 'AI',
  'vehicles.stationary.Stationary$TruckColumn', 'vehicles.stationary.Stationary$TruckColumn', 0, 0, 300, 300, 0, 0, 40000, 0, 0, 1, 0, 0, 0),
  ('GAZ_AA', 'VTR', 'r', '', 'vehicles.stationary.Stationary$GAZ_AA', 'GAZ-AA truck', 'GAZ-AA', 'AI',
  'vehicles.stationary.Stationary$GAZ_AA_Broken', 'vehicles.stationary.Stationary$GAZ_AA', 0, 0, 100, 300, 0, 0, 40000, 0, 0, 1, 0, 0, 0),
  ('ZIS5', 'VTR', 'r', '', 'vehicles.stationary.Stationary$ZIS5', 'ZIS-5 truck', 'ZIS-5', 'AI',
  'vehicles.stationary.Stationary$ZIS5_Broken', 'vehicles.stationary.Stationary$ZIS5', 0, 0, 100, 300, 0, 0, 40000, 0, 0, 1, 0, 0, 0);
INSERT INTO Convoys_Vehicles (ObjType, History_SFX, Number_Vehicles, Stationary_Member_1, Stationary_Member_2, Stationary_Member_3)
  VALUES ('TruckColumn', 0, 3, 'Stationary$GAZ_AA', 'Stationary$ZIS5', 'Stationary$ZIS5');
INSERT INTO Object_Roles (Unit_Class, Role_Description) VALUES ('VTR', 'Trucks');
INSERT INTO Object_Roles (Unit_Class, Role_Description) VALUES ('PFI', 'Fighter');
INSERT INTO Object_Roles (Unit_Class, Role_Description) VALUES ('T', 'Tank');
INSERT INTO Object_Roles (Unit_Class, Role_Description) VALUES ('AAA', 'Anti-aircraft artillery');
INSERT INTO Object_Roles (Unit_Class, Role_Description) VALUES ('R', 'Train');
INSERT INTO Object_Roles (Unit_Class, Role_Description) VALUES ('SCR', 'Cruiser');
INSERT INTO Object_Costs (Object_Type, Purchase_Cost) VALUES ('BT7', 100);
INSERT INTO Object_Costs (Object_Type, Purchase_Cost) VALUES ('I_16TYPE24', 150);
-- Wagons of the train, in order, with the gap to the next one (metres).
INSERT INTO Convoys_Trains (ObjType, Stationary_Member_1, Stationary_Member_2, Stationary_Member_3, CSU1distance, CSU2distance)
  VALUES ('GermanyCargoTrain', 'WagonLoco', 'WagonCargo', 'WagonCargo', 15, 12);
INSERT INTO Rocket_Parameters (Rocket_Object, Min_Range, Max_Range, Load_Period, Uncertainty, Capacity)
  VALUES ('vehicles.artillery.Artillery$Katyusha', 1000, 8000, 2, 0.1, 16);

-- Static classes the builder places (targets, lights, fires, smoke, sirens, windsocks) ----------
INSERT INTO Destruction_Targets (Allied_Industrial_Target, Axis_Industrial_Target, Neutral_Industrial_Target,
  Allied_Railway_Target, Axis_Railway_Target, Neutral_Railway_Target, Supply_Drop_Target, Concrete_Runway_Light,
  Grass_Runway_Light, Bright_Light, Dim_Light, Campfire, Green_Light, Red_Light, Infrastructure_Fire_1,
  Infrastructure_Fire_2, Infrastructure_Smoke_1, Infrastructure_Smoke_2, Infrastructure_Smoke_3, Combat_Fire_2,
  Combat_Smoke_1, Combat_Smoke_2, Combat_Smoke_3, Combat_Smoke_4, Siren, Searchlight, Sandbags_Round, Sandbags_Wall,
  Windsock_Strong, Windsock_Medium, Windsock_Light, Factory_District_Large, Factory_District_Medium,
  Factory_District_Small, Factory_Partial)
  VALUES ('vehicles.stationary.Stationary$TargetFactoryR', 'vehicles.stationary.Stationary$TargetFactoryG',
  'vehicles.stationary.Stationary$TargetFactoryN', 'vehicles.stationary.Stationary$TargetStationR',
  'vehicles.stationary.Stationary$TargetStationG', 'vehicles.stationary.Stationary$TargetStationN',
  'vehicles.stationary.Stationary$SupplyDrop', 'vehicles.lights.Searchlight$RunwayLight',
  'vehicles.lights.Searchlight$GrassLight', 'vehicles.lights.Searchlight$BrightLight',
  'vehicles.lights.Searchlight$DimLight', 'vehicles.stationary.Campfire$CampfireAirfield',
  'vehicles.lights.Searchlight$GreenLight', 'vehicles.lights.Searchlight$RedLight',
  'vehicles.stationary.Smoke$Fire1', 'vehicles.stationary.Smoke$Fire2', 'vehicles.stationary.Smoke$Smoke1',
  'vehicles.stationary.Smoke$Smoke2', 'vehicles.stationary.Smoke$Smoke3', 'vehicles.stationary.Smoke$CombatFire2',
  'vehicles.stationary.Smoke$CombatSmoke1', 'vehicles.stationary.Smoke$CombatSmoke2',
  'vehicles.stationary.Smoke$CombatSmoke3', 'vehicles.stationary.Smoke$CombatSmoke4',
  'vehicles.stationary.Siren$SirenAirfield', 'vehicles.lights.Searchlight$Searchlight',
  'vehicles.stationary.Stationary$SandbagsRound', 'vehicles.stationary.Stationary$SandbagsWall',
  'vehicles.stationary.Stationary$WindsockStrong', 'vehicles.stationary.Stationary$WindsockMedium',
  'vehicles.stationary.Stationary$WindsockLight', 'vehicles.stationary.Stationary$DistrictLarge',
  'vehicles.stationary.Stationary$DistrictMedium', 'vehicles.stationary.Stationary$DistrictSmall',
  'vehicles.stationary.Stationary$FactoryPartial');
-- The same classes when CS_HSFX_Mod = 1.
INSERT INTO Destruction_Targets_HSFX (Allied_Industrial_Target, Axis_Industrial_Target, Neutral_Industrial_Target,
  Allied_Railway_Target, Axis_Railway_Target, Neutral_Railway_Target, Supply_Drop_Target, Concrete_Runway_Light,
  Grass_Runway_Light, Bright_Light, Dim_Light, Campfire, Green_Light, Red_Light, Infrastructure_Fire_1,
  Infrastructure_Fire_2, Infrastructure_Smoke_1, Infrastructure_Smoke_2, Infrastructure_Smoke_3, Combat_Fire_2,
  Combat_Smoke_1, Combat_Smoke_2, Combat_Smoke_3, Combat_Smoke_4, Siren, Searchlight, Sandbags_Round, Sandbags_Wall,
  Windsock_Strong, Windsock_Medium, Windsock_Light, Factory_District_Large, Factory_District_Medium,
  Factory_District_Small, Factory_Partial)
  SELECT Allied_Industrial_Target, Axis_Industrial_Target, Neutral_Industrial_Target,
  Allied_Railway_Target, Axis_Railway_Target, Neutral_Railway_Target, Supply_Drop_Target, Concrete_Runway_Light,
  Grass_Runway_Light, Bright_Light, Dim_Light, Campfire, Green_Light, Red_Light, Infrastructure_Fire_1,
  Infrastructure_Fire_2, Infrastructure_Smoke_1, Infrastructure_Smoke_2, Infrastructure_Smoke_3, Combat_Fire_2,
  Combat_Smoke_1, Combat_Smoke_2, Combat_Smoke_3, Combat_Smoke_4, Siren, Searchlight, Sandbags_Round, Sandbags_Wall,
  Windsock_Strong, Windsock_Medium, Windsock_Light, Factory_District_Large, Factory_District_Medium,
  Factory_District_Small, Factory_Partial
  FROM Destruction_Targets;

-- Airbases and their layout (type 1: runway 1000 m along x, three parking places, 20 t fuel) --
INSERT INTO Airbases (Map, Airbase_Name, Airbase_Type, Control, Fuel_Holding, Takeoff_X, Takeoff_Y, Landing_X, Landing_Y)
  VALUES ('TestMap', 'Alpha Field', 1, 'r', 0, 20000, 20000, 21000, 20000);
INSERT INTO Airbases (Map, Airbase_Name, Airbase_Type, Control, Fuel_Holding, Takeoff_X, Takeoff_Y, Landing_X, Landing_Y)
  VALUES ('TestMap', 'Berta Field', 1, 'g', 0, 80000, 80000, 81000, 80000);
INSERT INTO Airbase_Layouts (Airbase_Type, Airbase_Object, Object_X, Object_Y, Object_Z, Object_A, Dispersal_Order) VALUES (1, 'TAKEOFF', 0, 0, 0, '0', 0);
INSERT INTO Airbase_Layouts (Airbase_Type, Airbase_Object, Object_X, Object_Y, Object_Z, Object_A, Dispersal_Order) VALUES (1, 'LANDING', 1000, 0, 0, '0', 0);
INSERT INTO Airbase_Layouts (Airbase_Type, Airbase_Object, Object_X, Object_Y, Object_Z, Object_A, Dispersal_Order) VALUES (1, 'ACHS', 300, 200, 180, '0', 1);
INSERT INTO Airbase_Layouts (Airbase_Type, Airbase_Object, Object_X, Object_Y, Object_Z, Object_A, Dispersal_Order) VALUES (1, 'ACHS', 400, 200, 180, '0', 2);
INSERT INTO Airbase_Layouts (Airbase_Type, Airbase_Object, Object_X, Object_Y, Object_Z, Object_A, Dispersal_Order) VALUES (1, 'ACHS', 500, 200, 180, '0', 3);
INSERT INTO Airbase_Layouts (Airbase_Type, Airbase_Object, Object_X, Object_Y, Object_Z, Object_A, Dispersal_Order) VALUES (1, 'AB_Fuel_20', 600, -200, 0, '0', 0);
INSERT INTO Airbase_Layouts (Airbase_Type, Airbase_Object, Object_X, Object_Y, Object_Z, Object_A, Dispersal_Order) VALUES (1, 'House$Hangar', 700, 250, 180, '0', 0);
INSERT INTO Airbase_Layouts (Airbase_Type, Airbase_Object, Object_X, Object_Y, Object_Z, Object_A, Dispersal_Order) VALUES (1, 'RL', 100, 20, 0, '0', 0);

-- Map infrastructure ----------------------------------------------------------------------------
-- Holding of a factory is the type it produces; Capacity of a fuel depot is its size. The import
-- gives each installation and station to the side whose units stand within 3 km (Allied AAA near
-- Krasnograd, Axis train and AAA near Gorki): the depot goes from 'n' to 'r'.
INSERT INTO Industrial_Installations (Map, Location, City, Sector, Installation_Type, Controlled, Status, Capacity,
  Holding, Production_Points, Damage_Level, Recon, Event_Date, IA_X, IA_Y, IA_Z)
  VALUES ('TestMap', 'Krasnograd Works', 'Krasnograd', 'North', 'Factory', 'r', 'Operational', 'Production', 'BT7', 0, 0, 100, '', 25100, 25100, 0);
INSERT INTO Industrial_Installations (Map, Location, City, Sector, Installation_Type, Controlled, Status, Capacity,
  Holding, Production_Points, Damage_Level, Recon, Event_Date, IA_X, IA_Y, IA_Z)
  VALUES ('TestMap', 'Krasnograd Fuel', 'Krasnograd', 'North', 'Fuel', 'n', 'Operational', '50000', '0', 0, 0, 100, '', 24700, 25700, 0);
INSERT INTO Railway_Stations (Map, Station_Name, Control, Status, Supply_Capacity, Supply_Holding, Target_X, Target_Y, Target_Z)
  VALUES ('TestMap', 'Gorki Station', 'g', 'Operational', 20000, 0, 60000, 50000, 0);
INSERT INTO Bridges (Map, Obj_Name, Obj_Type, Obj_Construction, Obj_State, Length, X_Axis, Y_Axis)
  VALUES ('TestMap', 0, 'Road Bridge', 'Steel', 0, 40, 34000, 42000);
INSERT INTO Bridge_Destruction (Bridge_Length, Damage_Name, `25`, `40`, `55`, `70`, `85`, `100`)
  VALUES (40, 'Bridge40', 'd25', 'd40', 'd55', 'd70', 'd85', 'd100');
INSERT INTO Resupply_Points (Map, Supply_Point, Supply_Type, Supply_Control, Default_Supply_Control, Point_X, Point_Y, Max_Fuel, No_Loadout)
  VALUES ('TestMap', 'Soviet Rear', 'Road', 'r', 'r', 5000, 5000, 100, 0);
INSERT INTO Resupply_Points (Map, Supply_Point, Supply_Type, Supply_Control, Default_Supply_Control, Point_X, Point_Y, Max_Fuel, No_Loadout)
  VALUES ('TestMap', 'German Rear', 'Road', 'g', 'g', 95000, 95000, 100, 0);
-- Rail: route 1 west-east along y=50000 through Gorki Station, route 2 north from its waypoint 4.
-- Orientation is the stored heading (630 east, 540 north).
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 1, 1, 55000, 50000, 630);
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 1, 2, 57000, 50000, 630);
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 1, 3, 59000, 50000, 630);
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 1, 4, 61000, 50000, 630);
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 1, 5, 63000, 50000, 630);
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 1, 6, 65000, 50000, 630);
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 2, 1, 61000, 50000, 540);
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 2, 2, 61000, 52000, 540);
INSERT INTO Railway_Waypoints (Map, Route, Waypoint_Number, X_Axis, Y_Axis, Orientation) VALUES ('TestMap', 2, 3, 61000, 54000, 540);
INSERT INTO Railway_Intersections (Map, Intersection_X_Axis, Intersection_Y_Axis, Route, Waypoint_Number) VALUES ('TestMap', 61000, 50000, 1, 4);
INSERT INTO Railway_Intersections (Map, Intersection_X_Axis, Intersection_Y_Axis, Route, Waypoint_Number) VALUES ('TestMap', 61000, 50000, 2, 1);
-- Map tiles of the Krasnograd installations (grid = 200*floor(coordinate/200); tile = X code & Y code).
INSERT INTO Tile_Codes (Grid_Reference, Tile_X_CD, Tile_Y_CD) VALUES (24600, '7C', '3B');
INSERT INTO Tile_Codes (Grid_Reference, Tile_X_CD, Tile_Y_CD) VALUES (25000, '7D', '3C');
INSERT INTO Tile_Codes (Grid_Reference, Tile_X_CD, Tile_Y_CD) VALUES (25600, '7E', '3D');
INSERT INTO Tile_Map_Codes (Map, Tile, Max_Destruction) VALUES ('TestMap', '7D3C', 'x04');
INSERT INTO Tile_Map_Codes (Map, Tile, Max_Destruction) VALUES ('TestMap', '7C3D', 'x02');
INSERT INTO Tile_Urban_Dest (Max_Dest, Dest_20, Dest_35, Dest_50, Dest_65, Dest_80) VALUES ('x04', 'x04e', 'x04d', 'x04c', 'x04b', 'x04a');
INSERT INTO Tile_Urban_Dest (Max_Dest, Dest_20, Dest_35, Dest_50, Dest_65, Dest_80) VALUES ('x02', 'x02e', 'x02d', 'x02c', 'x02b', 'x02a');
-- One row for the coop directives (updated without a WHERE when CS_Coop_Mod_Slot = 1).
INSERT INTO Coop_Mod_Slot (Allied_Directive, Axis_Directive) VALUES ('', '');
