Imports ADODB

Partial Module modUtilities
    '=======================================================================
    '  Campaign settings: the CS_ globals of modCS live in the table
    '  Commander_System, one column per global named without "CS_", one row
    '  for the campaign of the database. Load, save and factory defaults.
    '=======================================================================

    ''' <summary>
    ''' The factory defaults: the initial setting of each one's control in the form designer (the
    ''' Value of a scroll bar or numeric box, 1 for a box that starts checked; Supply_Unit_Weight
    ''' is the scroll position / 10; the host aircraft and alignment are their lists' first entries).
    ''' A setting not named here is 0 (an unchecked box, the first combo item, a scroll bar at 0) or,
    ''' for text, empty.
    ''' </summary>
    Private Const CS_FACTORY_DEFAULTS As String = _
        "Allied_AI_Skill=4;Axis_AI_Skill=4;Artillery_Range=100;Aircraft_Capture=1;Control_Radius=30;" & _
        "Control_Platoons=4;Control_Vehicles=10;Control_Infantry=6;Control_MechInfantry=6;Control_Armour=6;" & _
        "Control_Artillery=6;Naval_Rate_Of_Fire=10;Create_Host_Seat=1;Host_X=-40000;Host_Y=-40000;" & _
        "Host_Aircraft=BF_109Z;Host_Alignment=Allied;" & _
        "Burning_Wreckage_Air=1;Burning_Wreckage_Ground=1;Burning_Wreckage_Sea=1;" & _
        "Burning_Wreckage_Infrastructure=1;Plane_Refit_Delays=1;Auto_Bridge_Repair=2;Bridge_Repair_Time=5;" & _
        "Auto_Industrial_Repair=1;Industrial_Repair_Time=5;Dynamic_Reconnaissance=1;" & _
        "Initial_Campaign_Intelligence_Axis=50;Initial_Campaign_Intelligence_Allied=50;Glider_AirStart=1;" & _
        "Allied_Vehicle_Breakdown_Rate=10;Axis_Vehicle_Breakdown_Rate=10;Aircraft_Parking_Rate=100;" & _
        "Takeoff_Under_Fire=1;Use_Costs=1;Human_Recon_Supply_Flights=0;CGM_Maximum_Waypoints_Allied=30;" & _
        "CGM_Maximum_Waypoints_Axis=30;Factory_Production=1;Factory_Production_Rate_Allied=20;" & _
        "Factory_Production_Rate_Axis=20;Supply_Production_Rate_Allied=50;Supply_Production_Rate_Axis=50;" & _
        "Aircraft_Breakdown_Rate_Allied=10;Aircraft_Breakdown_Rate_Axis=10;Flight_Fuel_Limit_Allied=3;" & _
        "Flight_Fuel_Limit_Axis=3;Front_Lines=2;Supply_Unit_Weight=1000;Initial_Allied_Morale=4;" & _
        "Initial_Axis_Morale=4;Playability_Air_Allied=20;Playability_Ground_Allied=30;Playability_Sea_Allied=10;" & _
        "Playability_Air_Axis=20;Playability_Ground_Axis=30;Playability_Sea_Axis=10;Mission_Length=1;" & _
        "Duration_Air_Allied=60;Duration_Ground_Allied=60;Duration_Air_Axis=60;Duration_Ground_Axis=60;" & _
        "Idle_Aircraft_Use=5;Idle_Armour_Use=15;Idle_Artillery_Use=10;Idle_Engineer_Use=10;Idle_Shipping_Use=3;" & _
        "Idle_Vehicle_Use=10;Idle_Default_Use=3;Runway_Lights=1;Enemy_Proximity=5;" & _
        "Auto_Archive_Folder=undefined;Web_Service_URL=undefined"

    ''' <summary>
    ''' Sets every CS_ global to its factory default ("Restore Factory Default", and the fallback of
    ''' subLoadCampaignSettings). Nothing is written to the database here.
    ''' </summary>
    Public Sub subFactoryDefaultCampaignSettings()
        Dim strPair As String
        Try
            For Each fi As Reflection.FieldInfo In GetType(modCS).GetFields()
                If fi.FieldType Is GetType(String) Then
                    Call subSetCampaignSetting(fi, "")
                Else
                    Call subSetCampaignSetting(fi, 0)
                End If
            Next
            For Each strPair In Split(CS_FACTORY_DEFAULTS, ";")
                Call subSetCampaignSetting(GetType(modCS).GetField("CS_" & Split(strPair, "=")(0)), Split(strPair, "=")(1))
            Next
        Catch ex As Exception
            basMess.MessageBox("modUtilities.subFactoryDefaultCampaignSettings: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the profile's campaign settings from Commander_System. It starts from the factory
    ''' defaults, so without a live connection, without a row or with an empty column the setting
    ''' keeps its default and stays inside its control's range.
    ''' </summary>
    Public Sub subLoadCampaignSettings(ByVal item As Integer)
        Dim rs As New ADODB.Recordset
        Dim objValue As Object
        Try
            Call subFactoryDefaultCampaignSettings()
            If blnCampaignSettingsConnected(item) AndAlso modDB.openDBRecordset(item, rs, "SELECT * FROM Commander_System ORDER BY Campaign_ID") Then
                If Not rs.EOF Then
                    For Each fi As Reflection.FieldInfo In GetType(modCS).GetFields()
                        objValue = rs.Fields(Mid(fi.Name, 4)).Value
                        If Not IsDBNull(objValue) Then Call subSetCampaignSetting(fi, objValue)
                    Next
                End If
                rs.Close()
            End If
            ' The mission builder and the clock advance read fog of war from the profile.
            User(item).chkFogOfWar = (CS_Fog_Of_War <> 0)
        Catch ex As Exception
            basMess.MessageBox("modUtilities.subLoadCampaignSettings: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the CS_ globals to the profile's Commander_System row (inserted when there is none).
    ''' Without a live connection to this profile's database nothing is written, so values loaded
    ''' for another profile never land here.
    ''' </summary>
    Public Sub subUpdateCampaignSettings(ByVal item As Integer)
        Dim rs As New ADODB.Recordset
        Dim afiSettings() As Reflection.FieldInfo = GetType(modCS).GetFields()
        Dim avarValues(afiSettings.GetUpperBound(0)) As Object
        Dim strNames As String = ""
        Dim strMarks As String = ""
        Dim strSet As String = ""
        Dim i As Integer
        Try
            If Not blnCampaignSettingsConnected(item) Then Exit Sub
            For i = 0 To afiSettings.GetUpperBound(0)
                avarValues(i) = afiSettings(i).GetValue(Nothing)
                strNames &= ", " & Mid(afiSettings(i).Name, 4)
                strMarks &= ", ?"
                strSet &= ", " & Mid(afiSettings(i).Name, 4) & " = ?"
            Next
            If Not modDB.openDBRecordset(item, rs, "SELECT Campaign_ID FROM Commander_System") Then Exit Sub
            If rs.EOF Then
                Call modDB.ExecuteDBCommand(item, "INSERT INTO Commander_System (" & Mid(strNames, 3) & ") VALUES (" & Mid(strMarks, 3) & ")", avarValues)
            Else
                Call modDB.ExecuteDBCommand(item, "UPDATE Commander_System SET " & Mid(strSet, 3), avarValues)
            End If
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("modUtilities.subUpdateCampaignSettings: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' True when the shared connection of the profile's provider is open on this profile's database.
    Private Function blnCampaignSettingsConnected(ByVal item As Integer) As Boolean
        Select Case User(item).DatabaseProvider
            Case DB_SQL_PROVIDER
                Return AdoMySQL.State > 0 AndAlso AdoMySQL.ConnectionString = BuildConnectionString(item)
            Case DB_MS_PROVIDER
                Return AdoMSAccess.State > 0 AndAlso AdoMSAccess.ConnectionString = BuildConnectionString(item)
        End Select
        Return False
    End Function

    ' Stores a value in a CS_ global, converted to the global's type.
    Private Sub subSetCampaignSetting(ByVal fi As Reflection.FieldInfo, ByVal objValue As Object)
        fi.SetValue(Nothing, Convert.ChangeType(objValue, fi.FieldType, Globalization.CultureInfo.InvariantCulture))
    End Sub

End Module
