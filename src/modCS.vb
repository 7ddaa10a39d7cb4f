''' <summary>
''' Holds the program's campaign settings as one shared set of public fields with no methods, so any
''' code in the project reads and assigns them directly. Module members are shared, so there is one
''' copy for the whole running program, and every reader sees the latest write. Each field starts at
''' a marker: -99 for numbers and an empty string for text. Code can compare against that marker to
''' tell an unset value from a chosen one. Nothing here orders the assignments, so whatever fills
''' the settings must run before code that expects them to be set.
''' </summary>
Module modCS

    ' CS Globals

    ' These variables represent the actual settings. Therefore -99 indicates configuration is yet to be set.

    Public CS_Ace_Charisma As Integer = -99
    ''' <summary>
    ''' Allied and Axis variants are separate fields, so setting one side leaves the other at -99.
    ''' </summary>
    Public CS_Allied_AI_Skill As Integer = -99
    ''' <summary>
    ''' Because -99 marks a setting as unset, it can never be stored as a real choice. A stored -99
    ''' reads back the same as a value that was never configured.
    ''' </summary>
    Public CS_Axis_AI_Skill As Integer = -99
    ''' <summary>
    ''' Vehicle breakdown is split by side like AI skill, so applying one rate to both sides means
    ''' writing both fields.
    ''' </summary>
    Public CS_Allied_Vehicle_Breakdown_Rate As Integer = -99
    Public CS_Axis_Vehicle_Breakdown_Rate As Integer = -99
    ''' <summary>
    ''' Each field holds only the value. Nothing here checks a range, so any Integer is accepted,
    ''' including negatives other than -99.
    ''' </summary>
    Public CS_Air_Starts_For_Escorts As Integer = -99
    Public CS_Aircraft_Capture As Integer = -99
    Public CS_Aircraft_Parking_Rate As Integer = -99
    Public CS_All_Targets_Live As Integer = -99
    Public CS_Allied_Radio_Silence As Integer = -99
    Public CS_Axis_Radio_Silence As Integer = -99
    Public CS_Artillery_Range As Integer = -99
    ''' <summary>
    ''' Text settings use an empty string rather than -99 to mark that no value has been set.
    ''' </summary>
    Public CS_Auto_Archive_Folder As String = ""
    Public CS_Auto_Bridge_Repair As Integer = -99
    Public CS_Auto_Industrial_Repair As Integer = -99
    Public CS_Barrage_Balloons As Integer = -99
    Public CS_Best_Performance_Ceiling As Integer = -99
    Public CS_Bridge_Repair_Time As Integer = -99
    Public CS_Burning_Wreckage_Air As Integer = -99
    Public CS_Burning_Wreckage_Ground As Integer = -99
    Public CS_Burning_Wreckage_Infrastructure As Integer = -99
    Public CS_Burning_Wreckage_Sea As Integer = -99
    Public CS_Captured_Pilot_Interrogations As Integer = -99
    Public CS_CCCI_Restriction As Integer = -99
    Public CS_Control_Radius As Integer = -99
    Public CS_Control_Armour As Integer = -99
    Public CS_Control_Artillery As Integer = -99
    Public CS_Control_Infantry As Integer = -99
    Public CS_Control_MechInfantry As Integer = -99
    Public CS_Control_Platoons As Integer = -99
    Public CS_Control_Vehicles As Integer = -99
    Public CS_Coop_Mod_Slot As Integer = -99
    Public CS_Create_Host_Seat As Integer = -99
    Public CS_Create_Supply_Points As Integer = -99
    Public CS_Delayed_Flights As Integer = -99
    Public CS_Disembarkation_Delay As Integer = -99
    ''' <summary>
    ''' The four duration fields cover air and ground for each side. Assigning one leaves the other
    ''' three at -99.
    ''' </summary>
    Public CS_Duration_Air_Allied As Integer = -99
    Public CS_Duration_Ground_Allied As Integer = -99
    Public CS_Duration_Air_Axis As Integer = -99
    Public CS_Duration_Ground_Axis As Integer = -99
    Public CS_Dynamic_Reconnaissance As Integer = -99
    Public CS_Enemy_Proximity As Integer = -99
    Public CS_Enforce_Landings As Integer = -99
    Public CS_Factory_Production As Integer = -99
    Public CS_Factory_Production_Groups As Integer = -99
    ''' <summary>
    ''' Of the factory production settings, only the rate is kept per side. Factory_Production, its
    ''' Groups and its Mode are single fields shared by both sides.
    ''' </summary>
    Public CS_Factory_Production_Rate_Allied As Integer = -99
    Public CS_Factory_Production_Rate_Axis As Integer = -99
    Public CS_Factory_Production_Mode As Integer = -99
    Public CS_Fixed_Loadouts As Integer = -99
    ''' <summary>
    ''' These names put the side last, while the vehicle breakdown fields put it first. A search by
    ''' one naming pattern misses the other pair.
    ''' </summary>
    Public CS_Aircraft_Breakdown_Rate_Allied As Integer = -99
    Public CS_Aircraft_Breakdown_Rate_Axis As Integer = -99
    Public CS_Flight_Fuel_Limit_Allied As Integer = -99
    Public CS_Flight_Fuel_Limit_Axis As Integer = -99
    Public CS_Fog_Of_War As Integer = -99
    Public CS_Forward_Supply As Integer = -99
    Public CS_Front_Lines As Integer = -99
    Public CS_Furniture As Integer = -99
    Public CS_Glider_AirStart As Integer = -99
    Public CS_Global_Recon_Decay_Rate As Integer = -99
    ''' <summary>
    ''' Although named a multiplier, it is an Integer. It can hold whole numbers such as 2 but not
    ''' 1.5.
    ''' </summary>
    Public CS_Global_Fuel_Consumption_Multiplier As Integer = -99
    Public CS_Heavy_Rail_Freight As Integer = -99
    Public CS_Host_Aircraft As String = ""
    Public CS_Host_Alignment As String = ""
    ''' <summary>
    ''' Host_X and Host_Y start at -99, while Host_Aircraft and Host_Alignment start empty. The host
    ''' is only fully set once all four have been assigned.
    ''' </summary>
    Public CS_Host_X As Integer = -99
    Public CS_Host_Y As Integer = -99
    Public CS_HSFX_Mod As Integer = -99
    ''' <summary>
    ''' Despite its name, this is a String, so its unset state is "" rather than -99. Detect the
    ''' unset case by comparing with an empty string.
    ''' </summary>
    Public CS_Human_Recon_Supply_Flights As String = ""
    Public CS_Idle_Aircraft_Use As Integer = -99
    Public CS_Idle_Armour_Use As Integer = -99
    Public CS_Idle_Artillery_Use As Integer = -99
    Public CS_Idle_Engineer_Use As Integer = -99
    Public CS_Idle_Shipping_Use As Integer = -99
    Public CS_Idle_Vehicle_Use As Integer = -99
    Public CS_Idle_Default_Use As Integer = -99
    Public CS_Industrial_Repair_Time As Integer = -99
    Public CS_Informationals As Integer = -99
    ''' <summary>
    ''' Allied and Axis each have reserves, infrastructure and unit fuel fields. The neutral side
    ''' has only an infrastructure fuel field.
    ''' </summary>
    Public CS_Initial_Allied_Fuel_Reserves As Integer = -99
    Public CS_Initial_Allied_Infrastructure_Fuel_Load As Integer = -99
    Public CS_Initial_Allied_Morale As Integer = -99
    Public CS_Initial_Allied_Unit_Fuel_Load As Integer = -99
    Public CS_Initial_Axis_Fuel_Reserves As Integer = -99
    Public CS_Initial_Axis_Infrastructure_Fuel_Load As Integer = -99
    Public CS_Initial_Axis_Morale As Integer = -99
    Public CS_Initial_Axis_Unit_Fuel_Load As Integer = -99
    Public CS_Initial_Neutral_Infrastructure_Fuel_Load As Integer = -99
    ''' <summary>
    ''' Campaign intelligence is kept per side. Each side's field stays -99 until it is assigned on
    ''' its own.
    ''' </summary>
    Public CS_Initial_Campaign_Intelligence_Allied As Integer = -99
    Public CS_Initial_Campaign_Intelligence_Axis As Integer = -99
    Public CS_Landing_Penalties As Integer = -99
    Public CS_Load_At_Full_Strength As Integer = -99
    Public CS_Lock_Dissolve As Integer = -99
    Public CS_Lock_Production_Allied As Integer = -99
    Public CS_Lock_Production_Axis As Integer = -99
    ''' <summary>
    ''' Mission length is one field for both sides, unlike the per-side duration fields above.
    ''' </summary>
    Public CS_Mission_Length As Integer = -99
    Public CS_Naval_Rate_Of_Fire As Integer = -99
    Public CS_No_OffMap_Destinations_Allied As Integer = -99
    Public CS_No_OffMap_Destinations_Axis As Integer = -99
    Public CS_Pilot_Loss_Penalty_Allied As Integer = -99
    Public CS_Pilot_Loss_Penalty_Axis As Integer = -99
    Public CS_Plane_Refit_Delays As Integer = -99
    ''' <summary>
    ''' The six playability fields cover air, ground and sea for each side, and each starts unset
    ''' independently.
    ''' </summary>
    Public CS_Playability_Air_Allied As Integer = -99
    Public CS_Playability_Air_Axis As Integer = -99
    Public CS_Playability_Ground_Allied As Integer = -99
    Public CS_Playability_Ground_Axis As Integer = -99
    Public CS_Playability_Sea_Allied As Integer = -99
    Public CS_Playability_Sea_Axis As Integer = -99
    ''' <summary>
    ''' CS_Radar is a single field, followed by per-side ground, ship and IFF fields. Assigning
    ''' CS_Radar leaves those six at -99.
    ''' </summary>
    Public CS_Radar As Integer = -99
    Public CS_Radar_Ground_Allied As Integer = -99
    Public CS_Radar_Ship_Allied As Integer = -99
    Public CS_Radar_IFF_Allied As Integer = -99
    Public CS_Radar_Ground_Axis As Integer = -99
    Public CS_Radar_Ship_Axis As Integer = -99
    Public CS_Radar_IFF_Axis As Integer = -99
    ''' <summary>
    ''' The Recon_Rate fields differ only in their final letter, and each starts at -99 on its own.
    ''' </summary>
    Public CS_Recon_Rate_A As Integer = -99
    Public CS_Recon_Rate_E As Integer = -99
    Public CS_Recon_Rate_I As Integer = -99
    Public CS_Recon_Rate_P As Integer = -99
    Public CS_Recon_Rate_R As Integer = -99
    Public CS_Recon_Rate_S As Integer = -99
    Public CS_Recon_Rate_T As Integer = -99
    Public CS_Recon_Rate_V As Integer = -99
    Public CS_Runway_Lights As Integer = -99
    ''' <summary>
    ''' Supply production rate is per side, unlike the single CS_Supply_Unit_Weight that follows.
    ''' </summary>
    Public CS_Supply_Production_Rate_Allied As Integer = -99
    Public CS_Supply_Production_Rate_Axis As Integer = -99
    ''' <summary>
    ''' This one is a Double, so its unset marker is -99.0 and any check against -99 has to compare
    ''' numerically.
    ''' </summary>
    Public CS_Supply_Unit_Weight As Double = -99
    Public CS_Takeoff_Under_Fire As Integer = -99
    Public CS_Track_Fuel_Consumption As Integer = -99
    Public CS_Temporary_Airbases_AirStart As Integer = -99
    ''' <summary>
    ''' The temporary airbase setting and its air-start variant are separate fields. Setting one
    ''' leaves the other unset.
    ''' </summary>
    Public CS_Temporary_Airbases As Integer = -99
    Public CS_Truncate_Sea_Missions As Integer = -99
    Public CS_Truncate_Ground_Missions As Integer = -99
    Public CS_Upload_Files As Integer = -99
    Public CS_Use_Costs As Integer = -99
    Public CS_Use_Skins As Integer = -99
    Public CS_Wreckage_Rate As Integer = -99

    ''' <summary>
    ''' The CGM limits are kept per side like the other paired settings and start unset in the same
    ''' way.
    ''' </summary>
    Public CS_CGM_Armour_Allied As Integer = -99
    Public CS_CGM_Column_Allied As Integer = -99
    Public CS_CGM_Infantry_Allied As Integer = -99
    Public CS_CGM_Other_Allied As Integer = -99
    Public CS_CGM_Armour_Axis As Integer = -99
    Public CS_CGM_Column_Axis As Integer = -99
    Public CS_CGM_Infantry_Axis As Integer = -99
    Public CS_CGM_Other_Axis As Integer = -99
    ''' <summary>
    ''' The waypoint limit is also per side, so both fields need assigning before either side's
    ''' limit reads as set.
    ''' </summary>
    Public CS_CGM_Maximum_Waypoints_Allied As Integer = -99
    Public CS_CGM_Maximum_Waypoints_Axis As Integer = -99

    ' Web Service
    Public CS_Web_Service_URL As String = ""

End Module
