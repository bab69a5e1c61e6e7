Module basEnums

  ''' <summary>
  ''' Each member's value matches the number in its name, 0 to 4.
  ''' </summary>
  Public Enum dralaliaRobotOrLiftoutStatus As Integer
    dralalia_0_Idle = 0
    dralalia_1_Running = 1
    dralalia_2_Service = 2
    dralalia_3_Stepping = 3
    dralalia_4_Stopped = 4
  End Enum

  ''' <remarks>Specifies the current maintenance criterion for the monitored element</remarks>
  Public Enum dralaliaMaintenanceCriteria As Integer
    dralalia_00_NoMaintenace = 0
    '' Starting with optional values to obtain a right combobox even without real options active
    dralalia_01_BasketsHandled = 1
    dralalia_02_OperationTime = 2
    dralalia_03_CalendarInterval = 3
    dralalia_04_CalendarDate = 4
    dralalia_05_Periodicity = 5
  End Enum

  ''' <remarks>Specifies the current type of intervention</remarks>
  Public Enum dralaliaInterventions As Integer
    dralalia_00_UserDefinedIntervention = 0
    dralalia_01_Maintenance = 1
    dralalia_02_Repair = 2
    dralalia_03_ChangePart = 3
    dralalia_04_ChangeLiquid = 4
    dralalia_05_TopUpLiquid = 5
    dralalia_06_BackflushActiveCarbon = 6
    dralalia_07_ChangeActiveCarbon = 7
    dralalia_08_ChangeResins = 8
    dralalia_09_ChangeFilters = 9
  End Enum

  ''' <remarks>Specifies the current alarm</remarks>
  Public Enum dralaliaAlarms As Integer
    dralalia_00_GenericAlarm = 0

    ''' <summary>
    ''' Members with no explicit value take the previous value plus one, so 01 to 11 equal 1 to 11.
    ''' The number in the name is also the AlarmTypes index.
    ''' </summary>
    dralalia_01_MaintenancePrewarn
    dralalia_02_MaintenanceDue

    dralalia_03_VariableExceed
    dralalia_04_VariableInsufficient
    dralalia_05_VariableEmpty

    dralalia_06_OutputAlarm_A
    dralalia_07_PositionAlarm_a
    dralalia_08_RobotAlarm_A0
    dralalia_09_BasketMaxResid
    dralalia_10_BasketMinResid
    dralalia_11_UnfinishedBasket

    '------ alarm triggered by external input when set to active ------
    dralalia_21_InputAlarmIfActive = 21

    '------ alarm triggered by external input when set to inactive ------
    dralalia_22_InputAlarmIfNotActive
  End Enum


  ''' <remarks>Determines coordinates in which the robot could rest
  ''' Sometimes the coordinates can repeat according to cycle old/ new
  ''' </remarks>
  Public Enum dralaliaCoordinates As Integer
    dralalia_00_Undefined = 0
    dralalia_01_Center = 1
    dralalia_02_Unhook = 2
    dralalia_03_OvenLoadingX = 3
    dralalia_04_OvenUnloadingX = 4
    dralalia_05_UnhookLeft = 5
    dralalia_15_OverPositionWithBasket = 15
    dralalia_16_OverPositionWithoutBasket = 16
    dralalia_17_OvenLoadingY = 17
    dralalia_18_OvenUnloadingY = 18
    dralalia_19_RotatingTongs = 19
    dralalia_21_Spraying = 21
    dralalia_22_StartLiftout = 22
    dralalia_23_EndLiftout = 23
    dralalia_27_SlowDown = 27
    dralalia_28_Low = 28         ' for hoists
    dralalia_29_ExtLiftoutEndOfCycle = 29
    dralalia_40_User = 40
    ''' <summary>
    ''' Its value is -1, unlike the other members, whose value equals the number in the name.
    ''' </summary>
    dralalia_50_Reserved = -1
  End Enum

  Public Enum dralaliaAlarmStatus As Byte
    dralalia_00_NoAlarm = 0
    dralalia_01_Insufficient = 1
    dralalia_02_PrewarnLow = 2
    ''' <summary>
    ''' Unnumbered members follow the previous value: 03 is 3 and 04 is 4. No member has value 5.
    ''' 07, 08 and 11 are 7, 8 and 11.
    ''' </summary>
    dralalia_03_PrewarnHigh
    dralalia_04_Exceeding
    dralalia_06_MaintenancePrewarn = 6
    dralalia_07_MaintenanceDue
    dralalia_08_Failure                     '' double exceeding in few seconds
    dralalia_10_MessageTriggered = 10       '' not for variables. Message properly refreshed
    dralalia_11_MessageResetted
    '' the line's own alarm levels, which sound on trigger and reset (Alarm.AlarmStatus)
    OnWarning = dralalia_01_Insufficient
    OnAlert = dralalia_04_Exceeding
    OnAlarm = dralalia_08_Failure
  End Enum

  ''' <remarks>Program numbers with a fixed role; 65 is the program memory every unit starts from</remarks>
  Public Enum dralaliaProgramNumbers As Integer
    dralalia_P_ProgMem = 65
  End Enum

  Public InterventionTypes() As String
  Public MaintenanceCriteriaTypes() As String
  Public AlarmTypes() As String

  ''' <summary>
  ''' Fills InterventionTypes, MaintenanceCriteriaTypes and AlarmTypes. Until this runs, these arrays are
  ''' Nothing.
  ''' </summary>
  Sub Initialize()
    LoadInterventionTypes()
    LoadMaintenanceCriteriaTypes()
    LoadAlarmTypes()
  End Sub

  Private Sub LoadMaintenanceCriteriaTypes()
    ' Each index equals a dralaliaMaintenanceCriteria value, so an enum value or combobox index maps
    ' straight to its text.
    ReDim MaintenanceCriteriaTypes(5)
    MaintenanceCriteriaTypes(0) = "No Maintenance"
    '' Starting with optional values to obtain a right combobox even without real options active
    MaintenanceCriteriaTypes(1) = "Number of Baskets Handled"
    MaintenanceCriteriaTypes(2) = "Hours in Operation"
    MaintenanceCriteriaTypes(3) = "Calendar Interval"
    MaintenanceCriteriaTypes(4) = "Calendar Date"
    MaintenanceCriteriaTypes(5) = "Weekly Periodicity"
  End Sub

  Private Sub LoadInterventionTypes()
    ' Each index equals a dralaliaInterventions value, 0 to 9.
    ReDim InterventionTypes(9)
    InterventionTypes(0) = "User Defined Intervention"
    InterventionTypes(1) = "Maintenance"
    InterventionTypes(2) = "Repair"
    InterventionTypes(3) = "Change Part"
    InterventionTypes(4) = "Change Liquid"
    InterventionTypes(5) = "Top Up Liquid"
    InterventionTypes(6) = "Backflush Active Carbon"
    InterventionTypes(7) = "Change Active Carbon"
    InterventionTypes(8) = "Change Resins"
    InterventionTypes(9) = "Change Filters"
  End Sub


  Private Sub LoadAlarmTypes()
    ' Indexed by dralaliaAlarms value. ReDim (22) gives slots 0 to 22, so dralalia_22 fits.
    ReDim AlarmTypes(22)
    AlarmTypes(dralaliaAlarms.dralalia_00_GenericAlarm) = "Generic"
    AlarmTypes(dralaliaAlarms.dralalia_01_MaintenancePrewarn) = "Maintenance Prewarn"
    AlarmTypes(dralaliaAlarms.dralalia_02_MaintenanceDue) = "Maintenance Due"
    AlarmTypes(dralaliaAlarms.dralalia_03_VariableExceed) = "Exceeding Value"
    AlarmTypes(dralaliaAlarms.dralalia_04_VariableInsufficient) = "Insufficient Value"
    AlarmTypes(dralaliaAlarms.dralalia_05_VariableEmpty) = "No Value"
    AlarmTypes(dralaliaAlarms.dralalia_06_OutputAlarm_A) = "Output"
    AlarmTypes(dralaliaAlarms.dralalia_07_PositionAlarm_a) = "Position"
    AlarmTypes(dralaliaAlarms.dralalia_08_RobotAlarm_A0) = "Robot"
    AlarmTypes(dralaliaAlarms.dralalia_09_BasketMaxResid) = "Max Residence"
    AlarmTypes(dralaliaAlarms.dralalia_10_BasketMinResid) = "Min Residence"
    AlarmTypes(dralaliaAlarms.dralalia_11_UnfinishedBasket) = "Unfinished basket"
    ' Values 12 to 20 have no alarm and hold empty strings rather than Nothing. Slot 21 is
    ' overwritten just below.
    For i As Integer = 12 To 21
      AlarmTypes(i) = ""
    Next
    AlarmTypes(dralaliaAlarms.dralalia_21_InputAlarmIfActive) = "Alarm if active"
    AlarmTypes(dralaliaAlarms.dralalia_22_InputAlarmIfNotActive) = "Alarm if not active"
  End Sub

End Module
