-- Campaign database: every table and column the program reads or writes, Connection_Test (the
-- connection test's table) and Commander_System (one row per campaign, one column per CS_ setting).
-- The same file loads unchanged into MariaDB (mysql solvonex < db/schema.sql) and into SQLite 3, the
-- stand-in for the MS Access file (sqlite3 campaign.mdb < db/schema.sql); db/create.sh does either.
-- /*! AUTO_INCREMENT */ is read by MariaDB only; in SQLite an INTEGER PRIMARY KEY numbers itself.
-- Range and the columns 25..100 need quoting in MariaDB; backticks work in both.

CREATE TABLE IF NOT EXISTS ActionData (
  Mission VARCHAR(255), EventTime VARCHAR(255), Obj1 VARCHAR(255), Obj1Group VARCHAR(255), Event VARCHAR(255),
  Obj2 VARCHAR(255), Obj2Group VARCHAR(255), X_Axis DOUBLE, Y_Axis DOUBLE);
CREATE TABLE IF NOT EXISTS AI_Crew_Disposition (
  Mission VARCHAR(255), Disposition VARCHAR(255), Air_Regiment VARCHAR(255), Alignment VARCHAR(255),
  Command_Index VARCHAR(255), Crew_Index INTEGER, Skill INTEGER, Airframe_Type VARCHAR(255),
  Airframe_Class VARCHAR(255), Event_Time VARCHAR(255), X DOUBLE, Y DOUBLE);
CREATE TABLE IF NOT EXISTS Airbase_Layouts (
  Airbase_Type INTEGER, Airbase_Object VARCHAR(255), Object_X DOUBLE, Object_Y DOUBLE, Object_Z DOUBLE,
  Object_A VARCHAR(255), Dispersal_Order INTEGER);
CREATE TABLE IF NOT EXISTS Airbases (
  Map VARCHAR(255), Airbase_Name VARCHAR(255), Airbase_Type INTEGER, Control VARCHAR(255),
  Fuel_Holding INTEGER, Takeoff_X DOUBLE, Takeoff_Y DOUBLE, Landing_X DOUBLE, Landing_Y DOUBLE);
CREATE TABLE IF NOT EXISTS AircraftLoadout (
  Obj_Long_Name VARCHAR(255), HSFX_Loadout INTEGER, Description VARCHAR(255), Load_out VARCHAR(255));
CREATE TABLE IF NOT EXISTS Airforce_Units (
  Campaign_Sector VARCHAR(255), Alignment VARCHAR(255), HistorySFX INTEGER, Regiment_Code VARCHAR(255));
CREATE TABLE IF NOT EXISTS Army_Units (
  Campaign_Sector VARCHAR(255), Alignment VARCHAR(255), Country VARCHAR(255), Country_ID VARCHAR(255),
  Division_Name VARCHAR(255), Division_Type VARCHAR(255));
CREATE TABLE IF NOT EXISTS Bridge_Destruction (
  Bridge_Length INTEGER, Damage_Name VARCHAR(255), `25` VARCHAR(255), `40` VARCHAR(255), `55` VARCHAR(255),
  `70` VARCHAR(255), `85` VARCHAR(255), `100` VARCHAR(255));
CREATE TABLE IF NOT EXISTS Bridges (
  Map VARCHAR(255), Obj_Name INTEGER, Obj_Type VARCHAR(255), Obj_Construction VARCHAR(255), Obj_State INTEGER,
  Length INTEGER, X_Axis DOUBLE, Y_Axis DOUBLE);
CREATE TABLE IF NOT EXISTS Cameras (
  Host VARCHAR(255), Theatre VARCHAR(255), Map VARCHAR(255), X VARCHAR(255), Y VARCHAR(255),
  Altitude VARCHAR(255));
CREATE TABLE IF NOT EXISTS Campaign_Notices (
  Map VARCHAR(255), Sequence_Number VARCHAR(255), Nationality VARCHAR(255), Notice TEXT);
CREATE TABLE IF NOT EXISTS Combined_Unit_Losses (
  Map VARCHAR(255), Mission VARCHAR(255), Unit_Group VARCHAR(255), Object_Type VARCHAR(255),
  Nation VARCHAR(255), Member VARCHAR(255));
CREATE TABLE IF NOT EXISTS Combined_Unit_Status (
  Map VARCHAR(255), Mission VARCHAR(255), Unit_Group VARCHAR(255), Object_Type VARCHAR(255),
  Class VARCHAR(255), Nation VARCHAR(255), Max_Strength INTEGER, Current_Strength INTEGER,
  Member1 VARCHAR(255), Member2 VARCHAR(255), Member3 VARCHAR(255), Member4 VARCHAR(255), Member5 VARCHAR(255),
  Member6 VARCHAR(255), Member7 VARCHAR(255), Member8 VARCHAR(255), Member9 VARCHAR(255),
  Member10 VARCHAR(255), Member11 VARCHAR(255), Member12 VARCHAR(255));
CREATE TABLE IF NOT EXISTS Commander_System (
  Campaign_ID INTEGER PRIMARY KEY /*! AUTO_INCREMENT */, Ace_Charisma INTEGER, Allied_AI_Skill INTEGER,
  Axis_AI_Skill INTEGER, Allied_Vehicle_Breakdown_Rate INTEGER, Axis_Vehicle_Breakdown_Rate INTEGER,
  Air_Starts_For_Escorts INTEGER, Aircraft_Capture INTEGER, Aircraft_Parking_Rate INTEGER,
  All_Targets_Live INTEGER, Allied_Radio_Silence INTEGER, Axis_Radio_Silence INTEGER, Artillery_Range INTEGER,
  Auto_Archive_Folder VARCHAR(255), Auto_Bridge_Repair INTEGER, Auto_Industrial_Repair INTEGER,
  Barrage_Balloons INTEGER, Best_Performance_Ceiling INTEGER, Bridge_Repair_Time INTEGER,
  Burning_Wreckage_Air INTEGER, Burning_Wreckage_Ground INTEGER, Burning_Wreckage_Infrastructure INTEGER,
  Burning_Wreckage_Sea INTEGER, Captured_Pilot_Interrogations INTEGER, CCCI_Restriction INTEGER,
  Control_Radius INTEGER, Control_Armour INTEGER, Control_Artillery INTEGER, Control_Infantry INTEGER,
  Control_MechInfantry INTEGER, Control_Platoons INTEGER, Control_Vehicles INTEGER, Coop_Mod_Slot INTEGER,
  Create_Host_Seat INTEGER, Create_Supply_Points INTEGER, Delayed_Flights INTEGER,
  Disembarkation_Delay INTEGER, Duration_Air_Allied INTEGER, Duration_Ground_Allied INTEGER,
  Duration_Air_Axis INTEGER, Duration_Ground_Axis INTEGER, Dynamic_Reconnaissance INTEGER,
  Enemy_Proximity INTEGER, Enforce_Landings INTEGER, Factory_Production INTEGER,
  Factory_Production_Groups INTEGER, Factory_Production_Rate_Allied INTEGER,
  Factory_Production_Rate_Axis INTEGER, Factory_Production_Mode INTEGER, Fixed_Loadouts INTEGER,
  Aircraft_Breakdown_Rate_Allied INTEGER, Aircraft_Breakdown_Rate_Axis INTEGER,
  Flight_Fuel_Limit_Allied INTEGER, Flight_Fuel_Limit_Axis INTEGER, Fog_Of_War INTEGER, Forward_Supply INTEGER,
  Front_Lines INTEGER, Furniture INTEGER, Glider_AirStart INTEGER, Global_Recon_Decay_Rate INTEGER,
  Global_Fuel_Consumption_Multiplier INTEGER, Heavy_Rail_Freight INTEGER, Host_Aircraft VARCHAR(255),
  Host_Alignment VARCHAR(255), Host_X INTEGER, Host_Y INTEGER, HSFX_Mod INTEGER,
  Human_Recon_Supply_Flights VARCHAR(255), Idle_Aircraft_Use INTEGER, Idle_Armour_Use INTEGER,
  Idle_Artillery_Use INTEGER, Idle_Engineer_Use INTEGER, Idle_Shipping_Use INTEGER, Idle_Vehicle_Use INTEGER,
  Idle_Default_Use INTEGER, Industrial_Repair_Time INTEGER, Informationals INTEGER,
  Initial_Allied_Fuel_Reserves INTEGER, Initial_Allied_Infrastructure_Fuel_Load INTEGER,
  Initial_Allied_Morale INTEGER, Initial_Allied_Unit_Fuel_Load INTEGER, Initial_Axis_Fuel_Reserves INTEGER,
  Initial_Axis_Infrastructure_Fuel_Load INTEGER, Initial_Axis_Morale INTEGER,
  Initial_Axis_Unit_Fuel_Load INTEGER, Initial_Neutral_Infrastructure_Fuel_Load INTEGER,
  Initial_Campaign_Intelligence_Allied INTEGER, Initial_Campaign_Intelligence_Axis INTEGER,
  Landing_Penalties INTEGER, Load_At_Full_Strength INTEGER, Lock_Dissolve INTEGER,
  Lock_Production_Allied INTEGER, Lock_Production_Axis INTEGER, Mission_Length INTEGER,
  Naval_Rate_Of_Fire INTEGER, No_OffMap_Destinations_Allied INTEGER, No_OffMap_Destinations_Axis INTEGER,
  Pilot_Loss_Penalty_Allied INTEGER, Pilot_Loss_Penalty_Axis INTEGER, Plane_Refit_Delays INTEGER,
  Playability_Air_Allied INTEGER, Playability_Air_Axis INTEGER, Playability_Ground_Allied INTEGER,
  Playability_Ground_Axis INTEGER, Playability_Sea_Allied INTEGER, Playability_Sea_Axis INTEGER, Radar INTEGER,
  Radar_Ground_Allied INTEGER, Radar_Ship_Allied INTEGER, Radar_IFF_Allied INTEGER, Radar_Ground_Axis INTEGER,
  Radar_Ship_Axis INTEGER, Radar_IFF_Axis INTEGER, Recon_Rate_A INTEGER, Recon_Rate_E INTEGER,
  Recon_Rate_I INTEGER, Recon_Rate_P INTEGER, Recon_Rate_R INTEGER, Recon_Rate_S INTEGER, Recon_Rate_T INTEGER,
  Recon_Rate_V INTEGER, Runway_Lights INTEGER, Supply_Production_Rate_Allied INTEGER,
  Supply_Production_Rate_Axis INTEGER, Supply_Unit_Weight DOUBLE, Takeoff_Under_Fire INTEGER,
  Track_Fuel_Consumption INTEGER, Temporary_Airbases_AirStart INTEGER, Temporary_Airbases INTEGER,
  Truncate_Sea_Missions INTEGER, Truncate_Ground_Missions INTEGER, Upload_Files INTEGER, Use_Costs INTEGER,
  Use_Skins INTEGER, Wreckage_Rate INTEGER, CGM_Armour_Allied INTEGER, CGM_Column_Allied INTEGER,
  CGM_Infantry_Allied INTEGER, CGM_Other_Allied INTEGER, CGM_Armour_Axis INTEGER, CGM_Column_Axis INTEGER,
  CGM_Infantry_Axis INTEGER, CGM_Other_Axis INTEGER, CGM_Maximum_Waypoints_Allied INTEGER,
  CGM_Maximum_Waypoints_Axis INTEGER, Web_Service_URL VARCHAR(255));
CREATE TABLE IF NOT EXISTS Connection_Test (
  Test_String VARCHAR(255));
CREATE TABLE IF NOT EXISTS Control_Points (
  Map VARCHAR(255), Control_Point_Name VARCHAR(255), Control VARCHAR(255), Location_X DOUBLE,
  Location_Y DOUBLE, Point_Value INTEGER);
CREATE TABLE IF NOT EXISTS Convoys_Trains (
  ObjType VARCHAR(255), Stationary_Member_1 VARCHAR(255), Stationary_Member_2 VARCHAR(255),
  Stationary_Member_3 VARCHAR(255), Stationary_Member_4 VARCHAR(255), Stationary_Member_5 VARCHAR(255),
  Stationary_Member_6 VARCHAR(255), Stationary_Member_7 VARCHAR(255), Stationary_Member_8 VARCHAR(255),
  Stationary_Member_9 VARCHAR(255), Stationary_Member_10 VARCHAR(255), Stationary_Member_11 VARCHAR(255),
  CSU1distance DOUBLE, CSU2distance DOUBLE, CSU3distance DOUBLE, CSU4distance DOUBLE, CSU5distance DOUBLE,
  CSU6distance DOUBLE, CSU7distance DOUBLE, CSU8distance DOUBLE, CSU9distance DOUBLE, CSU10distance DOUBLE,
  CSU11distance DOUBLE);
CREATE TABLE IF NOT EXISTS Convoys_Vehicles (
  ObjType VARCHAR(255), History_SFX INTEGER, Number_Vehicles INTEGER,
  Stationary_Member_1 VARCHAR(255), Stationary_Member_2 VARCHAR(255), Stationary_Member_3 VARCHAR(255),
  Stationary_Member_4 VARCHAR(255), Stationary_Member_5 VARCHAR(255), Stationary_Member_6 VARCHAR(255),
  Stationary_Member_7 VARCHAR(255), Stationary_Member_8 VARCHAR(255), Stationary_Member_9 VARCHAR(255),
  Stationary_Member_10 VARCHAR(255), Stationary_Member_11 VARCHAR(255), Stationary_Member_12 VARCHAR(255));
CREATE TABLE IF NOT EXISTS Coop_Mod_Slot (
  Allied_Directive TEXT, Axis_Directive TEXT);
CREATE TABLE IF NOT EXISTS Demolition_Orders (
  Map VARCHAR(255), SEQUENCE VARCHAR(255), Demolition_Target VARCHAR(255), Demolition_Unit VARCHAR(255),
  Demolition_Unit_Alignment VARCHAR(255), Commander VARCHAR(255));
CREATE TABLE IF NOT EXISTS Destruction_Targets (
  Allied_Industrial_Target VARCHAR(255), Axis_Industrial_Target VARCHAR(255),
  Neutral_Industrial_Target VARCHAR(255), Allied_Railway_Target VARCHAR(255), Axis_Railway_Target VARCHAR(255),
  Neutral_Railway_Target VARCHAR(255), Supply_Drop_Target VARCHAR(255), Concrete_Runway_Light VARCHAR(255),
  Grass_Runway_Light VARCHAR(255), Bright_Light VARCHAR(255), Dim_Light VARCHAR(255), Campfire VARCHAR(255),
  Green_Light VARCHAR(255), Red_Light VARCHAR(255), Infrastructure_Fire_1 VARCHAR(255),
  Infrastructure_Fire_2 VARCHAR(255), Infrastructure_Smoke_1 VARCHAR(255), Infrastructure_Smoke_2 VARCHAR(255),
  Infrastructure_Smoke_3 VARCHAR(255), Combat_Fire_2 VARCHAR(255), Combat_Smoke_1 VARCHAR(255),
  Combat_Smoke_2 VARCHAR(255), Combat_Smoke_3 VARCHAR(255), Combat_Smoke_4 VARCHAR(255), Siren VARCHAR(255),
  Searchlight VARCHAR(255), Sandbags_Round VARCHAR(255), Sandbags_Wall VARCHAR(255),
  Windsock_Strong VARCHAR(255), Windsock_Medium VARCHAR(255), Windsock_Light VARCHAR(255),
  Factory_District_Large VARCHAR(255), Factory_District_Medium VARCHAR(255),
  Factory_District_Small VARCHAR(255), Factory_Partial VARCHAR(255));
CREATE TABLE IF NOT EXISTS Destruction_Targets_HSFX (
  Allied_Industrial_Target VARCHAR(255), Axis_Industrial_Target VARCHAR(255),
  Neutral_Industrial_Target VARCHAR(255), Allied_Railway_Target VARCHAR(255), Axis_Railway_Target VARCHAR(255),
  Neutral_Railway_Target VARCHAR(255), Supply_Drop_Target VARCHAR(255), Concrete_Runway_Light VARCHAR(255),
  Grass_Runway_Light VARCHAR(255), Bright_Light VARCHAR(255), Dim_Light VARCHAR(255), Campfire VARCHAR(255),
  Green_Light VARCHAR(255), Red_Light VARCHAR(255), Infrastructure_Fire_1 VARCHAR(255),
  Infrastructure_Fire_2 VARCHAR(255), Infrastructure_Smoke_1 VARCHAR(255), Infrastructure_Smoke_2 VARCHAR(255),
  Infrastructure_Smoke_3 VARCHAR(255), Combat_Fire_2 VARCHAR(255), Combat_Smoke_1 VARCHAR(255),
  Combat_Smoke_2 VARCHAR(255), Combat_Smoke_3 VARCHAR(255), Combat_Smoke_4 VARCHAR(255), Siren VARCHAR(255),
  Searchlight VARCHAR(255), Sandbags_Round VARCHAR(255), Sandbags_Wall VARCHAR(255),
  Windsock_Strong VARCHAR(255), Windsock_Medium VARCHAR(255), Windsock_Light VARCHAR(255),
  Factory_District_Large VARCHAR(255), Factory_District_Medium VARCHAR(255),
  Factory_District_Small VARCHAR(255), Factory_Partial VARCHAR(255));
CREATE TABLE IF NOT EXISTS GroupMissionData (
  Mission_Nbr VARCHAR(255), Obj_Group VARCHAR(255), Strength INTEGER, AIonly INTEGER, Default_Fuel INTEGER,
  Default_Ord VARCHAR(255), Default_Ord_Verbose VARCHAR(255), Briefing TEXT);
CREATE TABLE IF NOT EXISTS Industrial_Installations (
  Map VARCHAR(255), Location VARCHAR(255), City VARCHAR(255), Sector VARCHAR(255),
  Installation_Type VARCHAR(255), Controlled VARCHAR(255), Status VARCHAR(255), Capacity VARCHAR(255),
  Holding VARCHAR(255), Production_Points INTEGER, Damage_Level INTEGER, Recon INTEGER,
  Event_Date VARCHAR(255), IA_X DOUBLE, IA_Y DOUBLE, IA_Z DOUBLE);
CREATE TABLE IF NOT EXISTS Mission_Recon (
  Mission_Name VARCHAR(255), Recon_Unit VARCHAR(255), Recon_Type VARCHAR(255), Nationality VARCHAR(255),
  Human_Flight INTEGER, Recon_X DOUBLE, Recon_Y DOUBLE, Recon_Alt DOUBLE, Recon_ETA INTEGER,
  Recon_Success INTEGER);
CREATE TABLE IF NOT EXISTS MissionData (
  Mis_Nbr INTEGER PRIMARY KEY /*! AUTO_INCREMENT */, Mission_Name VARCHAR(255), Duration INTEGER,
  Mis_Time DOUBLE, Host VARCHAR(255), Theatre VARCHAR(255), Map VARCHAR(255), Mis_Date VARCHAR(255),
  Mis_Commencement VARCHAR(255));
CREATE TABLE IF NOT EXISTS Navy_Units (
  Country VARCHAR(255), Navy VARCHAR(255));
CREATE TABLE IF NOT EXISTS NewWaypoints (
  Mission_Nbr VARCHAR(255), Unit_Group VARCHAR(255), Way_Nbr INTEGER, Way_Type VARCHAR(255), Way_X_Axis DOUBLE,
  Way_Y_Axis DOUBLE, Way_Alt DOUBLE, Way_Speed DOUBLE, Orientation DOUBLE, Delay INTEGER, Target VARCHAR(255),
  Tgt_Way VARCHAR(255));
CREATE TABLE IF NOT EXISTS Object_Costs (
  Object_Type VARCHAR(255), Purchase_Cost INTEGER);
CREATE TABLE IF NOT EXISTS Object_Roles (
  Unit_Class VARCHAR(255), Role_Description VARCHAR(255));
CREATE TABLE IF NOT EXISTS Object_Specifications (
  Object_Type VARCHAR(255), Object_Class VARCHAR(255), Nationality VARCHAR(255), Number_Name VARCHAR(255),
  Mobile VARCHAR(255), Verbose_Names_Allies VARCHAR(255), Verbose_Names_Axis VARCHAR(255),
  Control VARCHAR(255), Inactive VARCHAR(255), Stationary VARCHAR(255), Command_Control INTEGER,
  Morale_Influence INTEGER, Fuel_Capacity INTEGER, `Range` INTEGER, Engagement_Range INTEGER,
  FPS_Range INTEGER, Speed DOUBLE, Transport_Capacity INTEGER, Recon_Capacity INTEGER,
  Normal_Group_Strength INTEGER, Refueling_Time INTEGER, RadioSilence INTEGER, Parachutes INTEGER);
CREATE TABLE IF NOT EXISTS ObjMissionData (
  Mission_Name VARCHAR(255), Theatre VARCHAR(255), Unit_Name VARCHAR(255), Obj_Group_Name VARCHAR(255),
  Obj_Type VARCHAR(255), Obj_Nationality VARCHAR(255), Obj_Parent VARCHAR(255),
  Transporting_Group VARCHAR(255), Quantity INTEGER, Start_X_Axis DOUBLE, Start_Y_Axis DOUBLE,
  Start_Orientation DOUBLE, GAttack_X_Axis DOUBLE, GAttack_Y_Axis DOUBLE, Skill INTEGER, Skill0 INTEGER,
  Skill1 INTEGER, Skill2 INTEGER, Skill3 INTEGER, Skin VARCHAR(255), Morale INTEGER, Fuel INTEGER,
  Fuel_Freight INTEGER, Refueling INTEGER, Recon_Percent INTEGER, Penalty INTEGER, Dissolved INTEGER,
  OnlyAI INTEGER);
CREATE TABLE IF NOT EXISTS ObjMissionDisposition (
  Mission VARCHAR(255), Obj VARCHAR(255), ObjGroup VARCHAR(255), Disposition VARCHAR(255),
  EventTime VARCHAR(255), X_Axis DOUBLE, Y_Axis DOUBLE);
CREATE TABLE IF NOT EXISTS OffMap_Parking (
  Mission_Name VARCHAR(255), Unit_Name VARCHAR(255), Obj_Group_Name VARCHAR(255), Obj_Type VARCHAR(255),
  X DOUBLE, Y DOUBLE, Quantity INTEGER, Refueling INTEGER);
CREATE TABLE IF NOT EXISTS OffMap_Supply_Reserves (
  Map VARCHAR(255), Allied_OffMap_Reserves INTEGER, Axis_OffMap_Reserves INTEGER);
CREATE TABLE IF NOT EXISTS Paratrooper_Assault_Orders (
  Mission_Name VARCHAR(255), Paratrooper_Unit VARCHAR(255), Transport_Flight VARCHAR(255),
  Transport_Type VARCHAR(255), Nationality VARCHAR(255), Human_Flight INTEGER, Drop_X DOUBLE, Drop_Y DOUBLE,
  Drop_ETA INTEGER, Drop_Success INTEGER);
CREATE TABLE IF NOT EXISTS Pilot_Scores (
  Mission VARCHAR(255), Pilot_Name VARCHAR(255), Pilot_State VARCHAR(255), Pilot_Score INTEGER,
  Enemy_Aircraft INTEGER, Enemy_Static_Aircraft INTEGER, Enemy_Tank INTEGER, Enemy_Car INTEGER,
  Enemy_Artillery INTEGER, Enemy_AAA INTEGER, Enemy_Wagon INTEGER, Enemy_Ship INTEGER, Friend_Aircraft INTEGER,
  Friend_Static_Aircraft INTEGER, Friend_Tank INTEGER, Friend_Car INTEGER, Friend_Artillery INTEGER,
  Friend_AAA INTEGER, Friend_Wagon INTEGER, Friend_Ship INTEGER, Fire_Bullets INTEGER, Hit_Bullets INTEGER,
  Hit_Air_Bullets INTEGER, Fire_Rockets INTEGER, Hit_Rockets INTEGER, Fire_Bombs INTEGER, Hit_Bombs INTEGER);
CREATE TABLE IF NOT EXISTS PilotMissionData (
  Mission VARCHAR(255), Pilot VARCHAR(255), ObjGroup VARCHAR(255), ObjectType VARCHAR(255));
CREATE TABLE IF NOT EXISTS PilotMissionDisposition (
  Mission VARCHAR(255), Pilot VARCHAR(255), Disposition VARCHAR(255), EventTime VARCHAR(255));
CREATE TABLE IF NOT EXISTS Railway_Intersections (
  Map VARCHAR(255), Intersection_X_Axis DOUBLE, Intersection_Y_Axis DOUBLE, Route INTEGER,
  Waypoint_Number INTEGER);
CREATE TABLE IF NOT EXISTS Railway_Rolling_Stop (
  Map VARCHAR(255), Mission VARCHAR(255), Unit_Name VARCHAR(255));
CREATE TABLE IF NOT EXISTS Railway_Stations (
  Map VARCHAR(255), Station_Name VARCHAR(255), Control VARCHAR(255), Status VARCHAR(255),
  Supply_Capacity DOUBLE, Supply_Holding DOUBLE, Target_X DOUBLE, Target_Y DOUBLE, Target_Z DOUBLE);
CREATE TABLE IF NOT EXISTS Railway_Units (
  Country VARCHAR(255), Railway VARCHAR(255));
CREATE TABLE IF NOT EXISTS Railway_Waypoints (
  Map VARCHAR(255), Route INTEGER, Waypoint_Number INTEGER, X_Axis DOUBLE, Y_Axis DOUBLE, Orientation DOUBLE);
CREATE TABLE IF NOT EXISTS Resupply_Points (
  Map VARCHAR(255), Supply_Point VARCHAR(255), Supply_Type VARCHAR(255), Supply_Control VARCHAR(255),
  Default_Supply_Control VARCHAR(255), Point_X DOUBLE, Point_Y DOUBLE, Max_Fuel INTEGER, No_Loadout INTEGER);
CREATE TABLE IF NOT EXISTS Resupply_Replacements (
  Supply_Point VARCHAR(255), Map VARCHAR(255), Number_Objects INTEGER, Committed INTEGER, ObjType VARCHAR(255),
  Unit_Name VARCHAR(255) DEFAULT '', Used INTEGER, Transit INTEGER);
CREATE TABLE IF NOT EXISTS Rocket_Parameters (
  Rocket_Object VARCHAR(255), Min_Range DOUBLE, Max_Range DOUBLE, Load_Period INTEGER, Uncertainty DOUBLE,
  Capacity INTEGER);
CREATE TABLE IF NOT EXISTS Scenery (
  Host VARCHAR(255), Theatre VARCHAR(255), Map VARCHAR(255), Object_Name VARCHAR(255),
  Object_Type VARCHAR(255), Quantity VARCHAR(255), X VARCHAR(255), Y VARCHAR(255), Orientation VARCHAR(255));
CREATE TABLE IF NOT EXISTS Scenery_Stationary (
  Host VARCHAR(255), Theatre VARCHAR(255), Map VARCHAR(255), Object_Name VARCHAR(255), Nation VARCHAR(255),
  strX VARCHAR(255), strY VARCHAR(255), strOrientation VARCHAR(255), strAltitude VARCHAR(255));
CREATE TABLE IF NOT EXISTS SE_File_Buffer (
  Filename VARCHAR(255), Map VARCHAR(255), Sequence_Number VARCHAR(255), File_Data LONGBLOB);
CREATE TABLE IF NOT EXISTS Sector_Climate (
  Campaign_Sector VARCHAR(255), Rain_Winter DOUBLE, Rain_LateWinter DOUBLE, Rain_EarlySpring DOUBLE,
  Rain_LateSpring DOUBLE, Rain_Summer DOUBLE, Rain_EarlyAutumn DOUBLE, Rain_Autumn DOUBLE,
  Rain_LateAutumn DOUBLE, Thunderstorm_Hot DOUBLE, Thunderstorm_Cold DOUBLE, Vis_Scale_Hot DOUBLE,
  Vis_Scale_Cold DOUBLE, Vis_Trend_Hot DOUBLE, Vis_Trend_Cold DOUBLE, Normal_Range_Allied DOUBLE,
  Normal_Range_Axis DOUBLE, Abnormal_Range_Allied DOUBLE, Abnormal_Range_Axis DOUBLE, Prediction_Allied DOUBLE,
  Prediction_Axis DOUBLE, Wind_Speed_Max DOUBLE, Wind_Gust_Max DOUBLE, Wind_Turbulence_Max DOUBLE);
CREATE TABLE IF NOT EXISTS Sector_Dominance (
  Campaign_Sector VARCHAR(255), Allied VARCHAR(255), Axis VARCHAR(255));
CREATE TABLE IF NOT EXISTS Sector_Movement_Cost (
  Campaign_Sector VARCHAR(255), Allied_Summer_Ground_Mult DOUBLE, Allied_Summer_Sea_Mult DOUBLE,
  Axis_Summer_Ground_Mult DOUBLE, Axis_Summer_Sea_Mult DOUBLE, Allied_Winter_Ground_Mult DOUBLE,
  Allied_Winter_Sea_Mult DOUBLE, Axis_Winter_Ground_Mult DOUBLE, Axis_Winter_Sea_Mult DOUBLE);
CREATE TABLE IF NOT EXISTS Sector_Objectives (
  Campaign_Sector VARCHAR(255), Background TEXT, Allied_Objectives TEXT, Axis_Objectives TEXT);
CREATE TABLE IF NOT EXISTS Sector_Recon_Parameters (
  Campaign_Sector VARCHAR(255), Recon_Decay_Rate INTEGER, Max_Recon_Gain INTEGER, Min_Recon_Altitude DOUBLE,
  Max_Recon_Altitude DOUBLE, Min_Recon_Radius DOUBLE, Max_Recon_Radius DOUBLE, Recon_Radius_Scale DOUBLE,
  Mechanized_Scale DOUBLE, Capital_Ship_Scale DOUBLE, Other_Ship_Scale DOUBLE, Armour_Scale DOUBLE,
  Artillery_Scale DOUBLE, Spy_Scale DOUBLE, Detect_Spy_Scale DOUBLE, Other_Scale DOUBLE);
CREATE TABLE IF NOT EXISTS Sector_Seasons (
  Campaign_Sector VARCHAR(255), Dominant_Season VARCHAR(255), Summer_Map VARCHAR(255),
  Summer_Map_Start VARCHAR(255), Summer_Map_Dawn INTEGER, Summer_Map_Dusk INTEGER, Winter_Map VARCHAR(255),
  Winter_Map_Start VARCHAR(255), Winter_Map_Dawn INTEGER, Winter_Map_Dusk INTEGER);
CREATE TABLE IF NOT EXISTS Sector_Status (
  Campaign_Counter INTEGER PRIMARY KEY /*! AUTO_INCREMENT */, Campaign_Sequence VARCHAR(255),
  Campaign_Status VARCHAR(255), Filename VARCHAR(255));
CREATE TABLE IF NOT EXISTS Sector_Weather (
  Campaign_Sector VARCHAR(255), Sequence_Number VARCHAR(255), Actual_Visibility INTEGER,
  Actual_CloudBase DOUBLE, Actual_WindSpeed DOUBLE, Actual_WindDirection DOUBLE, Actual_WindGust INTEGER,
  Actual_WindTurbulence INTEGER, Axis_Visibility INTEGER, Axis_CloudBase DOUBLE, Axis_WindSpeed DOUBLE,
  Axis_WindDirection DOUBLE, Axis_WindGust INTEGER, Axis_WindTurbulence INTEGER, Allied_Visibility INTEGER,
  Allied_CloudBase DOUBLE, Allied_WindSpeed DOUBLE, Allied_WindDirection DOUBLE, Allied_WindGust INTEGER,
  Allied_WindTurbulence INTEGER, Axis_Outlook_6hr VARCHAR(255), Axis_Outlook_24hr VARCHAR(255),
  Allied_Outlook_6hr VARCHAR(255), Allied_Outlook_24hr VARCHAR(255));
CREATE TABLE IF NOT EXISTS Ship_Damage_Status (
  Mission_Name VARCHAR(255), Ship_Unit VARCHAR(255), Ship_Type VARCHAR(255), Ship_Nation VARCHAR(255),
  Hull1 DOUBLE, Hull2 DOUBLE, Hull3 DOUBLE, Guns DOUBLE, Total_Damage DOUBLE);
CREATE TABLE IF NOT EXISTS Skill_Upgrades (
  Mission_Name VARCHAR(255), Nationality VARCHAR(255), Upgrade_Unit VARCHAR(255),
  Upgrade_Unit_Full VARCHAR(255), Charisma_Unit VARCHAR(255), Charisma_Unit_Full VARCHAR(255),
  Prior_Skill INTEGER, New_Skill INTEGER);
CREATE TABLE IF NOT EXISTS Supply_Drop_Orders (
  Mission_Name VARCHAR(255), Transport_Flight VARCHAR(255), Transport_Type VARCHAR(255),
  Nationality VARCHAR(255), Human_Flight INTEGER, Supply_Holding INTEGER, Drop_X DOUBLE, Drop_Y DOUBLE,
  Drop_ETA INTEGER, Drop_Success INTEGER);
CREATE TABLE IF NOT EXISTS Supply_Drops (
  Map VARCHAR(255), Sequence VARCHAR(255), Supply_Name VARCHAR(255), Transport_Unit VARCHAR(255),
  Nationality VARCHAR(255), Drop_X DOUBLE, Drop_Y DOUBLE, Holding INTEGER, Initial_Holding INTEGER,
  Recon INTEGER);
CREATE TABLE IF NOT EXISTS Task_Forces (
  Map VARCHAR(255), Mission_Sequence VARCHAR(255), Task_Force_Name VARCHAR(255), Unit_Group_Name VARCHAR(255),
  Task_Force_Rank VARCHAR(255), Nationality VARCHAR(255));
CREATE TABLE IF NOT EXISTS Tile_Codes (
  Grid_Reference INTEGER, Tile_X_CD VARCHAR(255), Tile_Y_CD VARCHAR(255));
CREATE TABLE IF NOT EXISTS Tile_Map_Codes (
  Map VARCHAR(255), Tile VARCHAR(255), Max_Destruction VARCHAR(255));
CREATE TABLE IF NOT EXISTS Tile_Urban_Dest (
  Max_Dest VARCHAR(255), Dest_20 VARCHAR(255), Dest_35 VARCHAR(255), Dest_50 VARCHAR(255),
  Dest_65 VARCHAR(255), Dest_80 VARCHAR(255));
CREATE TABLE IF NOT EXISTS Unit_Name_Mapping (
  Unit_Name VARCHAR(255), InGame_Name VARCHAR(255), Nationality VARCHAR(255), Theatre VARCHAR(255),
  Mission VARCHAR(255));
CREATE TABLE IF NOT EXISTS Urban_Damage (
  Campaign_Sector VARCHAR(255), Tile_X INTEGER, Tile_Y INTEGER, Damage INTEGER);
CREATE TABLE IF NOT EXISTS Waypoints (
  Mission_Name VARCHAR(255), Unit_Group VARCHAR(255), Way_Nbr INTEGER, Way_Type VARCHAR(255),
  Way_X_Axis DOUBLE, Way_Y_Axis DOUBLE, Way_Alt DOUBLE DEFAULT 0, Way_Speed DOUBLE DEFAULT 0, Terrain DOUBLE,
  Orientation DOUBLE DEFAULT 360, Delay INTEGER, Reached INTEGER DEFAULT 0);
CREATE TABLE IF NOT EXISTS Withdrawals (
  Mission VARCHAR(255), Host VARCHAR(255), Theatre VARCHAR(255), Map VARCHAR(255), Withdraw_Group VARCHAR(255),
  Withdraw_Unit VARCHAR(255), Withdraw_Type VARCHAR(255), Withdraw_X VARCHAR(255), Withdraw_Y VARCHAR(255));
