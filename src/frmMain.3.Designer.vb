Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        lockAllEvenement = True
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("")
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("")
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents scrollIdleVehicleUse As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollIdleArmourUse As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollIdleShipUse As System.Windows.Forms.HScrollBar
    Friend WithEvents txtIdleUseTitle As System.Windows.Forms.Label
    Friend WithEvents txtIdleDefault As System.Windows.Forms.Label
    Friend WithEvents txtIdleVehicle As System.Windows.Forms.Label
    Friend WithEvents txtIdleArmour As System.Windows.Forms.Label
    Friend WithEvents txtIdleShipping As System.Windows.Forms.Label
    Friend WithEvents txtIdleAircraft As System.Windows.Forms.Label
    Friend WithEvents txtIdleEngineer As System.Windows.Forms.Label
    Friend WithEvents txtIdleArtillery As System.Windows.Forms.Label
    Friend WithEvents groupIdleUsage As System.Windows.Forms.GroupBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents chkHeavyRailFreight As System.Windows.Forms.CheckBox
    Friend WithEvents chkHSFX_Mod As System.Windows.Forms.CheckBox
    Friend WithEvents comboCGMArmourAllied As System.Windows.Forms.ComboBox
    Friend WithEvents comboCGMInfantryAllied As System.Windows.Forms.ComboBox
    Friend WithEvents comboCGMOtherAllied As System.Windows.Forms.ComboBox
    Friend WithEvents comboCGMColumnAllied As System.Windows.Forms.ComboBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents comboCGMOtherAxis As System.Windows.Forms.ComboBox
    Friend WithEvents comboCGMInfantryAxis As System.Windows.Forms.ComboBox
    Friend WithEvents comboCGMColumnAxis As System.Windows.Forms.ComboBox
    Friend WithEvents comboCGMArmourAxis As System.Windows.Forms.ComboBox
    Friend WithEvents chkFurniture As System.Windows.Forms.CheckBox
    Friend WithEvents chkCCCIRestriction As System.Windows.Forms.CheckBox
    Friend WithEvents numHostX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numHostY As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHostLocation As System.Windows.Forms.Label
    Friend WithEvents Radar As System.Windows.Forms.TabPage
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents chkRadar As System.Windows.Forms.CheckBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents chkAlliedShipRadar As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlliedIFF As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlliedGroundRadar As System.Windows.Forms.CheckBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents chkAxisShipRadar As System.Windows.Forms.CheckBox
    Friend WithEvents chkAxisGroundRadar As System.Windows.Forms.CheckBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents chkAxisIFF As System.Windows.Forms.CheckBox
    Friend WithEvents scrollRunwayLights As System.Windows.Forms.HScrollBar
    Friend WithEvents lblRunwayLights As System.Windows.Forms.Label
    Friend WithEvents chkAceCharisma As System.Windows.Forms.CheckBox
    Friend WithEvents scrollEnemyProximity As System.Windows.Forms.HScrollBar
    Friend WithEvents chkCreateSupplyPoints As System.Windows.Forms.CheckBox
    Friend WithEvents lblEnemyProximity As System.Windows.Forms.Label
    Friend WithEvents chkLandingPenalties As System.Windows.Forms.CheckBox
    Friend WithEvents chkLockProductionAllied As System.Windows.Forms.CheckBox
    Friend WithEvents chkLockProductionAxis As System.Windows.Forms.CheckBox
    Friend WithEvents chkForwardSupply As System.Windows.Forms.CheckBox
    Friend WithEvents chkLockDissolve As System.Windows.Forms.CheckBox
    Friend WithEvents chkCoopModSlot As System.Windows.Forms.CheckBox
    Friend WithEvents ParserMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHostName As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents DCSBanner As System.Windows.Forms.PictureBox
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
End Class
