Partial Class fOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutUploadOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabPageClientOptions = New System.Windows.Forms.TabPage()
        Me.Label212 = New System.Windows.Forms.Label()
        Me.Label213 = New System.Windows.Forms.Label()
        Me.lblMaxDailyAttemts = New System.Windows.Forms.Label()
        Me.lblOverrideSeed = New System.Windows.Forms.Label()
        Me.txtMaxDailyAttempts = New System.Windows.Forms.TextBox()
        Me.txtOverrideSeed = New System.Windows.Forms.TextBox()
        Me.chkStandingRetest = New System.Windows.Forms.CheckBox()
        Me.lblStandingRetest = New System.Windows.Forms.Label()
        Me.txtStarts = New System.Windows.Forms.TextBox()
        Me.dtWarmup3 = New System.Windows.Forms.DateTimePicker()
        Me.dtWarmup2 = New System.Windows.Forms.DateTimePicker()
        Me.dtWarmup1 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesTo6 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesTo5 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesFrom6 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesFrom5 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesTo4 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesFrom4 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesTo3 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesFrom3 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesTo2 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesFrom2 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesTo1 = New System.Windows.Forms.DateTimePicker()
        Me.dtAllowTimesFrom1 = New System.Windows.Forms.DateTimePicker()
        Me.dtImmoTime = New System.Windows.Forms.DateTimePicker()
        Me.chkDisplayFailBrac = New System.Windows.Forms.CheckBox()
        Me.chkDisplayWarnBrac = New System.Windows.Forms.CheckBox()
        Me.chkDisplayPassBrac = New System.Windows.Forms.CheckBox()
        Me.dtImmoCal = New System.Windows.Forms.DateTimePicker()
        Me.Label109 = New System.Windows.Forms.Label()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.lblSecondDriveTimes = New System.Windows.Forms.Label()
        Me.chkRestSunday2 = New System.Windows.Forms.CheckBox()
        Me.chkRestSaturday2 = New System.Windows.Forms.CheckBox()
        Me.chkRestFriday2 = New System.Windows.Forms.CheckBox()
        Me.chkRestThursday2 = New System.Windows.Forms.CheckBox()
        Me.chkRestWednesday2 = New System.Windows.Forms.CheckBox()
        Me.chkRestTuesday2 = New System.Windows.Forms.CheckBox()
        Me.chkRestMonday2 = New System.Windows.Forms.CheckBox()
        Me.lblSecondDriveDays = New System.Windows.Forms.Label()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.txtAllowTimeBeforeAfterService = New System.Windows.Forms.TextBox()
        Me.txtGracePeriod = New System.Windows.Forms.TextBox()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.lblAllowDriveTimeBNADS = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.lblFirstDriveTime = New System.Windows.Forms.Label()
        Me.chkRestSunday1 = New System.Windows.Forms.CheckBox()
        Me.chkRestSaturday1 = New System.Windows.Forms.CheckBox()
        Me.chkRestFriday1 = New System.Windows.Forms.CheckBox()
        Me.chkRestThursday1 = New System.Windows.Forms.CheckBox()
        Me.chkRestWednesday1 = New System.Windows.Forms.CheckBox()
        Me.chkRestTuesday1 = New System.Windows.Forms.CheckBox()
        Me.chkRestMonday1 = New System.Windows.Forms.CheckBox()
        Me.lblFirstDriveDays = New System.Windows.Forms.Label()
        Me.chkRestrictedDriving = New System.Windows.Forms.CheckBox()
        Me.lblRestrictedDriving = New System.Windows.Forms.Label()
        Me.chkImmobilization = New System.Windows.Forms.CheckBox()
        Me.lblImmobilization = New System.Windows.Forms.Label()
        Me.chkEnable3rd = New System.Windows.Forms.CheckBox()
        Me.chkEnable2nd = New System.Windows.Forms.CheckBox()
        Me.chkEnable1st = New System.Windows.Forms.CheckBox()
        Me.lblWarmupTimes = New System.Windows.Forms.Label()
        Me.lblBypass = New System.Windows.Forms.Label()
        Me.lblMin2 = New System.Windows.Forms.Label()
        Me.lblGracePeriod = New System.Windows.Forms.Label()
        Me.lblMin1 = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.lblEmergency = New System.Windows.Forms.Label()
        Me.chkRunningRetest = New System.Windows.Forms.CheckBox()
        Me.chkEasyBlow = New System.Windows.Forms.CheckBox()
        Me.chkHorn = New System.Windows.Forms.CheckBox()
        Me.chkHum = New System.Windows.Forms.CheckBox()
        Me.lblRunRetest = New System.Windows.Forms.Label()
        Me.lblEasyBlow = New System.Windows.Forms.Label()
        Me.lblHorn = New System.Windows.Forms.Label()
        Me.lblHum = New System.Windows.Forms.Label()
        Me.lblClientOptions = New System.Windows.Forms.Label()
        Me.cbxBypass = New System.Windows.Forms.ComboBox()
        Me.tabPageSpecial = New System.Windows.Forms.TabPage()
        Me.txtRetestBrACWaitTime = New System.Windows.Forms.TextBox()
        Me.Label209 = New System.Windows.Forms.Label()
        Me.lblRetestBrACWaitTimeDesc = New System.Windows.Forms.Label()
        Me.lblRetestBrACWaitTime = New System.Windows.Forms.Label()
        Me.lblDSTEndDesc = New System.Windows.Forms.Label()
        Me.lblDSTEnd = New System.Windows.Forms.Label()
        Me.lblDSTStartDesc = New System.Windows.Forms.Label()
        Me.lblDSTStart = New System.Windows.Forms.Label()
        Me.dtDstEndTime = New System.Windows.Forms.DateTimePicker()
        Me.dtDstEndDate = New System.Windows.Forms.DateTimePicker()
        Me.dtDstStartTime = New System.Windows.Forms.DateTimePicker()
        Me.dtDstStartDate = New System.Windows.Forms.DateTimePicker()
        Me.chkDstEnabled = New System.Windows.Forms.CheckBox()
        Me.lblDSTEnableDesc = New System.Windows.Forms.Label()
        Me.lblDSTEnable = New System.Windows.Forms.Label()
        Me.chkNoReattemptsUntilRetest = New System.Windows.Forms.CheckBox()
        Me.lblNoReAttemptsUntilRetestDesc = New System.Windows.Forms.Label()
        Me.lblNoReAttemptsUntilRetest = New System.Windows.Forms.Label()
        Me.chkLockoutAfterRetest = New System.Windows.Forms.CheckBox()
        Me.lblLockoutAfterRetestEnableDesc = New System.Windows.Forms.Label()
        Me.lblLockoutAfterRetestEnable = New System.Windows.Forms.Label()
        Me.chkCountAborts = New System.Windows.Forms.CheckBox()
        Me.lblCountAbortsAsAttemptsDesc = New System.Windows.Forms.Label()
        Me.lblCountAbortsAsAttempts = New System.Windows.Forms.Label()
        Me.chkBracFailEngineOffHornOff = New System.Windows.Forms.CheckBox()
        Me.lblBrACFailEngineOffHornOffDesc = New System.Windows.Forms.Label()
        Me.lblBrACFailEngineOffHornOff = New System.Windows.Forms.Label()
        Me.chkBracFailHornEnable = New System.Windows.Forms.CheckBox()
        Me.lblBrACFailHornEnableDesc = New System.Windows.Forms.Label()
        Me.lblBrACFailHornEnable = New System.Windows.Forms.Label()
        Me.chkEngineOffViolationAfterRunningRetest = New System.Windows.Forms.CheckBox()
        Me.lblEngineOffViolationAfterRunningRetestDesc = New System.Windows.Forms.Label()
        Me.lblEngineOffViolationAfterRunningRetest = New System.Windows.Forms.Label()
        Me.chkViolationDisablesStallProtect = New System.Windows.Forms.CheckBox()
        Me.lblViolationDisablesStallProtectDesc = New System.Windows.Forms.Label()
        Me.lblViolationDisablesStallProtect = New System.Windows.Forms.Label()
        Me.lblValues10 = New System.Windows.Forms.Label()
        Me.lblDescription10 = New System.Windows.Forms.Label()
        Me.lblSetting10 = New System.Windows.Forms.Label()
        Me.lblSpecialSettings = New System.Windows.Forms.Label()
        Me.tabPageGrace = New System.Windows.Forms.TabPage()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.txtEventsLogNinetyFull = New System.Windows.Forms.TextBox()
        Me.txtAfterDeviceMalfunction = New System.Windows.Forms.TextBox()
        Me.txtAfterViolations = New System.Windows.Forms.TextBox()
        Me.txtAfterServiceDate = New System.Windows.Forms.TextBox()
        Me.txtBeforeServiceDate = New System.Windows.Forms.TextBox()
        Me.lblEventsLogNinetyFullDesc = New System.Windows.Forms.Label()
        Me.lblEventsLogNinetyFull = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.lblAfterDeviceMalfunctionDesc = New System.Windows.Forms.Label()
        Me.lblAfterDeviceMalfunction = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.lblAfterViolationsDesc = New System.Windows.Forms.Label()
        Me.lblAfterViolations = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.lblAfterServiceDateDesc = New System.Windows.Forms.Label()
        Me.lblAfterServiceDate = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.lblBeforeServiceDateDesc = New System.Windows.Forms.Label()
        Me.lblBeforeServiceDate = New System.Windows.Forms.Label()
        Me.lblValues9 = New System.Windows.Forms.Label()
        Me.lblDescription9 = New System.Windows.Forms.Label()
        Me.lblSetting9 = New System.Windows.Forms.Label()
        Me.lblGraceWarningPeriodDays = New System.Windows.Forms.Label()
        Me.tabPageRecall = New System.Windows.Forms.TabPage()
        Me.chkTimedHighBracRecall = New System.Windows.Forms.CheckBox()
        Me.chkTimedFailRecall = New System.Windows.Forms.CheckBox()
        Me.txtTimedHighBracGrace = New System.Windows.Forms.TextBox()
        Me.txtTimedFailGrace = New System.Windows.Forms.TextBox()
        Me.txtTimedHighBracViolations = New System.Windows.Forms.TextBox()
        Me.txtTimedFailViolations = New System.Windows.Forms.TextBox()
        Me.chkTimedHighBracViolation = New System.Windows.Forms.CheckBox()
        Me.Label205 = New System.Windows.Forms.Label()
        Me.Label206 = New System.Windows.Forms.Label()
        Me.chkTimedFailViolation = New System.Windows.Forms.CheckBox()
        Me.Label207 = New System.Windows.Forms.Label()
        Me.Label208 = New System.Windows.Forms.Label()
        Me.chkRetestEngineOffRecall = New System.Windows.Forms.CheckBox()
        Me.chkFailedRandomTestRecall = New System.Windows.Forms.CheckBox()
        Me.chkRefusedRandomTestRecall = New System.Windows.Forms.CheckBox()
        Me.chkFailedProgramTestRecall = New System.Windows.Forms.CheckBox()
        Me.chkRefusedProgramTestRecall = New System.Windows.Forms.CheckBox()
        Me.chkCameraPowerDisconnectRecall = New System.Windows.Forms.CheckBox()
        Me.chkStartupTestFailedRecall = New System.Windows.Forms.CheckBox()
        Me.chkStartupTestRefusedRecall = New System.Windows.Forms.CheckBox()
        Me.chkMaxSubsequentLockoutsRecall = New System.Windows.Forms.CheckBox()
        Me.chkTooManyFailsRecall = New System.Windows.Forms.CheckBox()
        Me.chkMaxDisconnectsRecall = New System.Windows.Forms.CheckBox()
        Me.chkMaxLockoutsRecall = New System.Windows.Forms.CheckBox()
        Me.chkRetestRefusedRecall = New System.Windows.Forms.CheckBox()
        Me.chkRetestFailedRecall = New System.Windows.Forms.CheckBox()
        Me.chkMaxRunningRetestRecall = New System.Windows.Forms.CheckBox()
        Me.chkMaxStartupRecall = New System.Windows.Forms.CheckBox()
        Me.chkMaxHighBracsRecall = New System.Windows.Forms.CheckBox()
        Me.Label204 = New System.Windows.Forms.Label()
        Me.Label203 = New System.Windows.Forms.Label()
        Me.Label202 = New System.Windows.Forms.Label()
        Me.txtMaxViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtRetestEngineOffViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtFailedRandomTestViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtRefusedRandomTestViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtFailedProgramTestViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtRefusedProgramTestViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtCameraPowerDisconnectViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtStartupTestFailedGrace = New System.Windows.Forms.TextBox()
        Me.txtStartupTestRefusedGrace = New System.Windows.Forms.TextBox()
        Me.txtMaxSubsequentLockoutsGrace = New System.Windows.Forms.TextBox()
        Me.txtTooManyFailsGrace = New System.Windows.Forms.TextBox()
        Me.txtMaxDisconnectsGrace = New System.Windows.Forms.TextBox()
        Me.txtMaxLockoutsViolationsGrace = New System.Windows.Forms.TextBox()
        Me.txtRetestRefusedViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtRetestFailedViolationGrace = New System.Windows.Forms.TextBox()
        Me.txtMaxRunningRetestViolationsGrace = New System.Windows.Forms.TextBox()
        Me.txtMaxStartupViolationsGrace = New System.Windows.Forms.TextBox()
        Me.txtMaxHighBracsEarlyRecallGrace = New System.Windows.Forms.TextBox()
        Me.txtRetestEngineOffViolation = New System.Windows.Forms.TextBox()
        Me.chkRetestEngineOffViolation = New System.Windows.Forms.CheckBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.txtFailedRandomTestViolation = New System.Windows.Forms.TextBox()
        Me.chkFailedRandomTestViolation = New System.Windows.Forms.CheckBox()
        Me.Label150 = New System.Windows.Forms.Label()
        Me.Label151 = New System.Windows.Forms.Label()
        Me.txtRefusedRandomTestViolation = New System.Windows.Forms.TextBox()
        Me.chkRefusedRandomTestViolation = New System.Windows.Forms.CheckBox()
        Me.Label148 = New System.Windows.Forms.Label()
        Me.Label149 = New System.Windows.Forms.Label()
        Me.txtFailedProgramTestViolation = New System.Windows.Forms.TextBox()
        Me.chkFailedProgramTestViolation = New System.Windows.Forms.CheckBox()
        Me.Label146 = New System.Windows.Forms.Label()
        Me.Label147 = New System.Windows.Forms.Label()
        Me.txtRefusedProgramTestViolation = New System.Windows.Forms.TextBox()
        Me.txtCameraPowerDisconnectViolation = New System.Windows.Forms.TextBox()
        Me.txtStartupTestFailed = New System.Windows.Forms.TextBox()
        Me.txtStartupTestRefused = New System.Windows.Forms.TextBox()
        Me.txtMaxSubsequentLockouts = New System.Windows.Forms.TextBox()
        Me.txtTooManyFails = New System.Windows.Forms.TextBox()
        Me.txtMaxDisconnects = New System.Windows.Forms.TextBox()
        Me.txtMaxLockoutsViolations = New System.Windows.Forms.TextBox()
        Me.txtRetestRefusedViolation = New System.Windows.Forms.TextBox()
        Me.txtRetestFailedViolation = New System.Windows.Forms.TextBox()
        Me.txtMaxRunningRetestViolations = New System.Windows.Forms.TextBox()
        Me.txtMaxStartupViolations = New System.Windows.Forms.TextBox()
        Me.txtMaxHighBracsEarlyRecall = New System.Windows.Forms.TextBox()
        Me.txtMaxViolations = New System.Windows.Forms.TextBox()
        Me.chkRefusedProgramTestViolation = New System.Windows.Forms.CheckBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.lblRefusedProgramTestViolation = New System.Windows.Forms.Label()
        Me.chkCameraPowerDisconnectViolation = New System.Windows.Forms.CheckBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.lblCameraPowerDisconnectViolation = New System.Windows.Forms.Label()
        Me.chkStartupTestFailed = New System.Windows.Forms.CheckBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.lblStartupTestFailed = New System.Windows.Forms.Label()
        Me.chkStartupTestRefused = New System.Windows.Forms.CheckBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.lblStartupTestRefused = New System.Windows.Forms.Label()
        Me.chkMaxSubsequentLockouts = New System.Windows.Forms.CheckBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.lblMaxSubsequentLockouts = New System.Windows.Forms.Label()
        Me.chkTooManyFails = New System.Windows.Forms.CheckBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.lblTooManyFails = New System.Windows.Forms.Label()
        Me.chkMaxDisconnects = New System.Windows.Forms.CheckBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.lblMaxDisconnects = New System.Windows.Forms.Label()
        Me.chkMaxLockoutsViolations = New System.Windows.Forms.CheckBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.lblMaxLockoutsViolations = New System.Windows.Forms.Label()
        Me.chkRetestRefusedViolation = New System.Windows.Forms.CheckBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.lblRetestRefusedViolation = New System.Windows.Forms.Label()
        Me.chkRetestFailedViolation = New System.Windows.Forms.CheckBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.lblRetestFailedViolation = New System.Windows.Forms.Label()
        Me.chkMaxRunningRetestViolations = New System.Windows.Forms.CheckBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.lblMaxRunningRetestViolations = New System.Windows.Forms.Label()
        Me.chkMaxStartupViolations = New System.Windows.Forms.CheckBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.lblMaxStartupViolations = New System.Windows.Forms.Label()
        Me.chkMaxHighBracsEarlyRecall = New System.Windows.Forms.CheckBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.lblMaxHighBracsEarlyRecall = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.lblCounterForAllViolations = New System.Windows.Forms.Label()
        Me.lblValues7 = New System.Windows.Forms.Label()
        Me.lblDescription7 = New System.Windows.Forms.Label()
        Me.lblSetting7 = New System.Windows.Forms.Label()
        Me.lblEarlyRecallDueToViolations = New System.Windows.Forms.Label()
        Me.tabPageLockout = New System.Windows.Forms.TabPage()
        Me.Label186 = New System.Windows.Forms.Label()
        Me.txtFailBracTime = New System.Windows.Forms.TextBox()
        Me.lblFailBracTimeDesc = New System.Windows.Forms.Label()
        Me.lblFailBracTime = New System.Windows.Forms.Label()
        Me.txtFailBracCount = New System.Windows.Forms.TextBox()
        Me.lblFailBracCountDesc = New System.Windows.Forms.Label()
        Me.lblFailBracCount = New System.Windows.Forms.Label()
        Me.Label198 = New System.Windows.Forms.Label()
        Me.txtHighBracTime = New System.Windows.Forms.TextBox()
        Me.lblHighBracTimeDesc = New System.Windows.Forms.Label()
        Me.lblHighBracTime = New System.Windows.Forms.Label()
        Me.txtHighBracCount = New System.Windows.Forms.TextBox()
        Me.lblHighBracCountDesc = New System.Windows.Forms.Label()
        Me.lblHighBracCount = New System.Windows.Forms.Label()
        Me.txtSubsequentLockoutResetTime = New System.Windows.Forms.TextBox()
        Me.Label157 = New System.Windows.Forms.Label()
        Me.lblSubsequentLockoutResetTimeDesc = New System.Windows.Forms.Label()
        Me.lblSubsequentLockoutResetTime = New System.Windows.Forms.Label()
        Me.txtWaitTimeAfterMaxAborts = New System.Windows.Forms.TextBox()
        Me.Label159 = New System.Windows.Forms.Label()
        Me.lblWaitTimeAfterMaxAbortDesc = New System.Windows.Forms.Label()
        Me.lblWaitTimeAfterMaxAbort = New System.Windows.Forms.Label()
        Me.txtWaitTimeAfterInitialAbort = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.lblWaitTimeAfterInitialAbortDesc = New System.Windows.Forms.Label()
        Me.lblWaitTimeAfterInitialAbort = New System.Windows.Forms.Label()
        Me.txtThirdLockoutTime = New System.Windows.Forms.TextBox()
        Me.Label133 = New System.Windows.Forms.Label()
        Me.lblThirdLockoutTimeDesc = New System.Windows.Forms.Label()
        Me.lblThirdLockoutTime = New System.Windows.Forms.Label()
        Me.txtSecondLockoutTime = New System.Windows.Forms.TextBox()
        Me.Label130 = New System.Windows.Forms.Label()
        Me.lblSecondLockoutTimeDesc = New System.Windows.Forms.Label()
        Me.lblSecondLockoutTime = New System.Windows.Forms.Label()
        Me.txtMaxCameraAttempts = New System.Windows.Forms.TextBox()
        Me.txtSubsequentLockoutTime = New System.Windows.Forms.TextBox()
        Me.txtFirstLockoutTime = New System.Windows.Forms.TextBox()
        Me.txtWaitTimeAfterRetestFail = New System.Windows.Forms.TextBox()
        Me.txtWaitTimeAfterInitialFail = New System.Windows.Forms.TextBox()
        Me.txtMaxAborts = New System.Windows.Forms.TextBox()
        Me.txtMaxAttempts = New System.Windows.Forms.TextBox()
        Me.txtMaxLockouts = New System.Windows.Forms.TextBox()
        Me.txtMaxHighBracs = New System.Windows.Forms.TextBox()
        Me.txtHighBracLockoutTime = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.lblMaxCameraAttemptsDesc = New System.Windows.Forms.Label()
        Me.lblMaxCameraAttempts = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.lblSubsequentLockoutTimeDesc = New System.Windows.Forms.Label()
        Me.lblSubsequentLockoutTime = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.lblFirstLockoutTimeDesc = New System.Windows.Forms.Label()
        Me.lblFirstLockoutTime = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.lblWaitTimeAfterRetestFailDesc = New System.Windows.Forms.Label()
        Me.lblWaitTimeAfterRetestFail = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.lblWaitTimeAfterInitialFailDesc = New System.Windows.Forms.Label()
        Me.lblWaitTimeAfterInitialFail = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.lblMaxAbortsDesc = New System.Windows.Forms.Label()
        Me.lblMaxAborts = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.lblMaxAttemptsDesc = New System.Windows.Forms.Label()
        Me.lblMaxAttempts = New System.Windows.Forms.Label()
        Me.lblMaxLockoutsDesc = New System.Windows.Forms.Label()
        Me.lblMaxLockouts = New System.Windows.Forms.Label()
        Me.lblMaxHighBracsTempLockDesc = New System.Windows.Forms.Label()
        Me.lblMaxHighBracsTempLock = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.lblHighBracLockoutTimeDesc = New System.Windows.Forms.Label()
        Me.lblHighBracLockoutTime = New System.Windows.Forms.Label()
        Me.chkHighBracLockout = New System.Windows.Forms.CheckBox()
        Me.lblHighBracLockoutdDesc = New System.Windows.Forms.Label()
        Me.lblHighBracLockout = New System.Windows.Forms.Label()
        Me.lblValue5 = New System.Windows.Forms.Label()
        Me.lblDescription5 = New System.Windows.Forms.Label()
        Me.lblSetting5 = New System.Windows.Forms.Label()
        Me.lblTemporaryLockout = New System.Windows.Forms.Label()
        Me.tabPageRetest = New System.Windows.Forms.TabPage()
        Me.lblRunningRetest = New System.Windows.Forms.Label()
        Me.txtRetestAttemptViolation = New System.Windows.Forms.TextBox()
        Me.txtViolationRecordTimeRetest = New System.Windows.Forms.TextBox()
        Me.txtHornBlowTimeRetest = New System.Windows.Forms.TextBox()
        Me.txtSubsequentRetestFrom = New System.Windows.Forms.TextBox()
        Me.txtSubsequentRetestTo = New System.Windows.Forms.TextBox()
        Me.txt2ndRetestFrom = New System.Windows.Forms.TextBox()
        Me.txt2ndRetestTo = New System.Windows.Forms.TextBox()
        Me.txt1stRetestFrom = New System.Windows.Forms.TextBox()
        Me.txt1stRetestTo = New System.Windows.Forms.TextBox()
        Me.txtLouderToneTimeRetest = New System.Windows.Forms.TextBox()
        Me.lblRetestAttemptViolationDesc = New System.Windows.Forms.Label()
        Me.lblRetestAttemptViolation = New System.Windows.Forms.Label()
        Me.sec7 = New System.Windows.Forms.Label()
        Me.lblViolationRecordTimeRetestDesc = New System.Windows.Forms.Label()
        Me.lblViolationRecordTimeRetest = New System.Windows.Forms.Label()
        Me.sec6 = New System.Windows.Forms.Label()
        Me.lblHornBlowTimeRetestDesc = New System.Windows.Forms.Label()
        Me.lblHornBlowTimeRetest = New System.Windows.Forms.Label()
        Me.lblRepeatedRetest = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblmin6 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblmin5 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblmin = New System.Windows.Forms.Label()
        Me.lblSetting4 = New System.Windows.Forms.Label()
        Me.lblDescription4 = New System.Windows.Forms.Label()
        Me.lblValue4 = New System.Windows.Forms.Label()
        Me.lbl1stRetest = New System.Windows.Forms.Label()
        Me.lbl1stRetestDesc = New System.Windows.Forms.Label()
        Me.lbl2ndRetest = New System.Windows.Forms.Label()
        Me.lbl2ndRetestDesc = New System.Windows.Forms.Label()
        Me.lblSubsequentRetest = New System.Windows.Forms.Label()
        Me.lblSubsequentRetestDesc = New System.Windows.Forms.Label()
        Me.chkRepeatedRetest = New System.Windows.Forms.CheckBox()
        Me.lblRepeatedRetestDesc = New System.Windows.Forms.Label()
        Me.lblLouderToneTimeRetest = New System.Windows.Forms.Label()
        Me.lblLouderToneTimeRetestDesc = New System.Windows.Forms.Label()
        Me.sec5 = New System.Windows.Forms.Label()
        Me.tabPageStartup = New System.Windows.Forms.TabPage()
        Me.txtStartViolationRecordTimeRetest = New System.Windows.Forms.TextBox()
        Me.txtStartHornBlowTimeRetest = New System.Windows.Forms.TextBox()
        Me.txtStartLouderToneTimeRetest = New System.Windows.Forms.TextBox()
        Me.lblViolationRecordTimeStartupDesc = New System.Windows.Forms.Label()
        Me.lblViolationRecordTimeStartup = New System.Windows.Forms.Label()
        Me.lblHornBlowTimeStartupDesc = New System.Windows.Forms.Label()
        Me.lblHornBlowTimeStartup = New System.Windows.Forms.Label()
        Me.lblLouderToneTimeStartupDesc = New System.Windows.Forms.Label()
        Me.lblLouderToneTimeStartup = New System.Windows.Forms.Label()
        Me.lblValues3 = New System.Windows.Forms.Label()
        Me.lblDescription3 = New System.Windows.Forms.Label()
        Me.lblSetting3 = New System.Windows.Forms.Label()
        Me.lblStartup = New System.Windows.Forms.Label()
        Me.tabPageBracLevel = New System.Windows.Forms.TabPage()
        Me.lblBrACNote = New System.Windows.Forms.Label()
        Me.txtHighBracLevel = New System.Windows.Forms.TextBox()
        Me.txtRetestFailLevel = New System.Windows.Forms.TextBox()
        Me.txtFailLevel = New System.Windows.Forms.TextBox()
        Me.txtWarnLevel = New System.Windows.Forms.TextBox()
        Me.lblHighBracLevelDesc = New System.Windows.Forms.Label()
        Me.lblHighBracLevel = New System.Windows.Forms.Label()
        Me.lblRetestFailLevelDesc = New System.Windows.Forms.Label()
        Me.lblRetestFailLevel = New System.Windows.Forms.Label()
        Me.lblFailLevelDesc = New System.Windows.Forms.Label()
        Me.lblFailLevel = New System.Windows.Forms.Label()
        Me.lblWarnLevelDesc = New System.Windows.Forms.Label()
        Me.lblWarnLevel = New System.Windows.Forms.Label()
        Me.lblValues2 = New System.Windows.Forms.Label()
        Me.lblDescription2 = New System.Windows.Forms.Label()
        Me.lblBrACLevels = New System.Windows.Forms.Label()
        Me.lblSetting2 = New System.Windows.Forms.Label()
        Me.tabPageIndividual = New System.Windows.Forms.TabPage()
        Me.Label139 = New System.Windows.Forms.Label()
        Me.lblBreathVolumeDesc = New System.Windows.Forms.Label()
        Me.lblBreathVolume = New System.Windows.Forms.Label()
        Me.txtBreathVolume = New System.Windows.Forms.TextBox()
        Me.lblVTCRunningRetest = New System.Windows.Forms.Label()
        Me.lblVTCStartUpRetest = New System.Windows.Forms.Label()
        Me.chkVtcRetestEnable = New System.Windows.Forms.CheckBox()
        Me.chkVtcStartEnable = New System.Windows.Forms.CheckBox()
        Me.lblSec5 = New System.Windows.Forms.Label()
        Me.lblStartWaitTimeDesc = New System.Windows.Forms.Label()
        Me.lblStartWaitTime = New System.Windows.Forms.Label()
        Me.txtStartWaitTime = New System.Windows.Forms.TextBox()
        Me.lblSec4 = New System.Windows.Forms.Label()
        Me.lblBlowWaitTimeDesc = New System.Windows.Forms.Label()
        Me.lblBlowWaitTime = New System.Windows.Forms.Label()
        Me.lblSec3 = New System.Windows.Forms.Label()
        Me.lblVTCRunningRetestDesc = New System.Windows.Forms.Label()
        Me.lblSec2 = New System.Windows.Forms.Label()
        Me.lblVTCStartUpRetestDesc = New System.Windows.Forms.Label()
        Me.lblSec1 = New System.Windows.Forms.Label()
        Me.lblStallProtectionTimeDesc = New System.Windows.Forms.Label()
        Me.lblDescLockoutViolation = New System.Windows.Forms.Label()
        Me.lblDescHighBrACViolation = New System.Windows.Forms.Label()
        Me.lblStallProtectionTime = New System.Windows.Forms.Label()
        Me.lblLockoutViolation = New System.Windows.Forms.Label()
        Me.lblHighBrACViolation = New System.Windows.Forms.Label()
        Me.lblValues = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblSettings = New System.Windows.Forms.Label()
        Me.lblIndividual = New System.Windows.Forms.Label()
        Me.chkHighBracVio = New System.Windows.Forms.CheckBox()
        Me.chkLockoutViolation = New System.Windows.Forms.CheckBox()
        Me.txtStallProtect = New System.Windows.Forms.TextBox()
        Me.txtValidTest = New System.Windows.Forms.TextBox()
        Me.txtValidRetest = New System.Windows.Forms.TextBox()
        Me.txtBlowWaitTime = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabPageRelay = New System.Windows.Forms.TabPage()
        Me.Label178 = New System.Windows.Forms.Label()
        Me.txtMaxRunLevel = New System.Windows.Forms.TextBox()
        Me.lblMaxRunLevelDesc = New System.Windows.Forms.Label()
        Me.lblMaxRunLevel = New System.Windows.Forms.Label()
        Me.Label175 = New System.Windows.Forms.Label()
        Me.txtRunRise = New System.Windows.Forms.TextBox()
        Me.lblRunRiseDesc = New System.Windows.Forms.Label()
        Me.lblRunRise = New System.Windows.Forms.Label()
        Me.Label172 = New System.Windows.Forms.Label()
        Me.txtRunLevel = New System.Windows.Forms.TextBox()
        Me.lblRunLevelDesc = New System.Windows.Forms.Label()
        Me.lblRunLevel = New System.Windows.Forms.Label()
        Me.Label167 = New System.Windows.Forms.Label()
        Me.txtRelaySanctionViolation = New System.Windows.Forms.TextBox()
        Me.Label166 = New System.Windows.Forms.Label()
        Me.txtRelaySanctionHorn = New System.Windows.Forms.TextBox()
        Me.Label165 = New System.Windows.Forms.Label()
        Me.txtRelaySanctionTone = New System.Windows.Forms.TextBox()
        Me.chkSanctionViolation = New System.Windows.Forms.CheckBox()
        Me.lblSanctionViolation = New System.Windows.Forms.Label()
        Me.chkSanctionHorn = New System.Windows.Forms.CheckBox()
        Me.lblSanctionHorn = New System.Windows.Forms.Label()
        Me.chkSanctionTone = New System.Windows.Forms.CheckBox()
        Me.lblSanctionTone = New System.Windows.Forms.Label()
        Me.Label124 = New System.Windows.Forms.Label()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.cbxRunDetect = New System.Windows.Forms.ComboBox()
        Me.txtMinTachFreq = New System.Windows.Forms.TextBox()
        Me.lblMinTachometerFrequencyDesc = New System.Windows.Forms.Label()
        Me.lblMinTachometerFrequency = New System.Windows.Forms.Label()
        Me.lblRunDetectDesc = New System.Windows.Forms.Label()
        Me.lblRunDetect = New System.Windows.Forms.Label()
        Me.txtIdleProtectTime = New System.Windows.Forms.TextBox()
        Me.txtMaxHandsetDisconnectTime = New System.Windows.Forms.TextBox()
        Me.lblIdleProtectTimeDesc = New System.Windows.Forms.Label()
        Me.lblIdleProtectTime = New System.Windows.Forms.Label()
        Me.chkItemTimeProtect = New System.Windows.Forms.CheckBox()
        Me.lblItemTimeProtectDesc = New System.Windows.Forms.Label()
        Me.lblItemTimeProtect = New System.Windows.Forms.Label()
        Me.chkIdleProtect = New System.Windows.Forms.CheckBox()
        Me.lblIdleProtectDesc = New System.Windows.Forms.Label()
        Me.lblIdleProtect = New System.Windows.Forms.Label()
        Me.lblMaxHandsetDisconnectTimeDesc = New System.Windows.Forms.Label()
        Me.lblMaxHandsetDisconnectTime = New System.Windows.Forms.Label()
        Me.chkSpeaker = New System.Windows.Forms.CheckBox()
        Me.lblSpeakerDesc = New System.Windows.Forms.Label()
        Me.lblSpeaker = New System.Windows.Forms.Label()
        Me.lblRelay = New System.Windows.Forms.Label()
        Me.lblSetting11 = New System.Windows.Forms.Label()
        Me.lblDescription11 = New System.Windows.Forms.Label()
        Me.lblValues11 = New System.Windows.Forms.Label()
        Me.lblSanctionViolationDesc = New System.Windows.Forms.Label()
        Me.lblSanctionHornDesc = New System.Windows.Forms.Label()
        Me.lblSanctionToneDesc = New System.Windows.Forms.Label()
        Me.tabPageCamera = New System.Windows.Forms.TabPage()
        Me.lblRetestRequestImageEnabled = New System.Windows.Forms.Label()
        Me.chkRrtRequestImage = New System.Windows.Forms.CheckBox()
        Me.lblRetestRequestImageEnabledDesc = New System.Windows.Forms.Label()
        Me.chkTrackRetest = New System.Windows.Forms.CheckBox()
        Me.lblTrackRetestDesc = New System.Windows.Forms.Label()
        Me.lblTrackRetest = New System.Windows.Forms.Label()
        Me.chkTrackStartup = New System.Windows.Forms.CheckBox()
        Me.lblTrackStartupDesc = New System.Windows.Forms.Label()
        Me.lblTrackStartup = New System.Windows.Forms.Label()
        Me.lblCamera = New System.Windows.Forms.Label()
        Me.lblSetting12 = New System.Windows.Forms.Label()
        Me.lblDescription12 = New System.Windows.Forms.Label()
        Me.lblValues12 = New System.Windows.Forms.Label()
        Me.tabPageProgramTest = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.dtProgTime6 = New System.Windows.Forms.DateTimePicker()
        Me.chkSunday6 = New System.Windows.Forms.CheckBox()
        Me.chkSaturday6 = New System.Windows.Forms.CheckBox()
        Me.chkFriday6 = New System.Windows.Forms.CheckBox()
        Me.chkThursday6 = New System.Windows.Forms.CheckBox()
        Me.chkWednesday6 = New System.Windows.Forms.CheckBox()
        Me.chkTuesday6 = New System.Windows.Forms.CheckBox()
        Me.chkMonday6 = New System.Windows.Forms.CheckBox()
        Me.lblProgMin6 = New System.Windows.Forms.Label()
        Me.txtWindow6 = New System.Windows.Forms.TextBox()
        Me.lblWindow6 = New System.Windows.Forms.Label()
        Me.chkProgramTest6 = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.dtProgTime5 = New System.Windows.Forms.DateTimePicker()
        Me.chkSunday5 = New System.Windows.Forms.CheckBox()
        Me.chkSaturday5 = New System.Windows.Forms.CheckBox()
        Me.chkFriday5 = New System.Windows.Forms.CheckBox()
        Me.chkThursday5 = New System.Windows.Forms.CheckBox()
        Me.chkWednesday5 = New System.Windows.Forms.CheckBox()
        Me.chkTuesday5 = New System.Windows.Forms.CheckBox()
        Me.chkMonday5 = New System.Windows.Forms.CheckBox()
        Me.lblProgMin5 = New System.Windows.Forms.Label()
        Me.txtWindow5 = New System.Windows.Forms.TextBox()
        Me.lblWindow5 = New System.Windows.Forms.Label()
        Me.chkProgramTest5 = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.dtProgTime4 = New System.Windows.Forms.DateTimePicker()
        Me.chkSunday4 = New System.Windows.Forms.CheckBox()
        Me.chkSaturday4 = New System.Windows.Forms.CheckBox()
        Me.chkFriday4 = New System.Windows.Forms.CheckBox()
        Me.chkThursday4 = New System.Windows.Forms.CheckBox()
        Me.chkWednesday4 = New System.Windows.Forms.CheckBox()
        Me.chkTuesday4 = New System.Windows.Forms.CheckBox()
        Me.chkMonday4 = New System.Windows.Forms.CheckBox()
        Me.lblProgMin4 = New System.Windows.Forms.Label()
        Me.txtWindow4 = New System.Windows.Forms.TextBox()
        Me.lblWindow4 = New System.Windows.Forms.Label()
        Me.chkProgramTest4 = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.dtProgTime3 = New System.Windows.Forms.DateTimePicker()
        Me.chkSunday3 = New System.Windows.Forms.CheckBox()
        Me.chkSaturday3 = New System.Windows.Forms.CheckBox()
        Me.chkFriday3 = New System.Windows.Forms.CheckBox()
        Me.chkThursday3 = New System.Windows.Forms.CheckBox()
        Me.chkWednesday3 = New System.Windows.Forms.CheckBox()
        Me.chkTuesday3 = New System.Windows.Forms.CheckBox()
        Me.chkMonday3 = New System.Windows.Forms.CheckBox()
        Me.lblProgMin3 = New System.Windows.Forms.Label()
        Me.txtWindow3 = New System.Windows.Forms.TextBox()
        Me.lblWindow3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dtProgTime2 = New System.Windows.Forms.DateTimePicker()
        Me.chkSunday2 = New System.Windows.Forms.CheckBox()
        Me.chkSaturday2 = New System.Windows.Forms.CheckBox()
        Me.chkFriday2 = New System.Windows.Forms.CheckBox()
        Me.chkThursday2 = New System.Windows.Forms.CheckBox()
        Me.chkWednesday2 = New System.Windows.Forms.CheckBox()
        Me.chkTuesday2 = New System.Windows.Forms.CheckBox()
        Me.chkMonday2 = New System.Windows.Forms.CheckBox()
        Me.lblProgMin2 = New System.Windows.Forms.Label()
        Me.txtWindow2 = New System.Windows.Forms.TextBox()
        Me.lblWindow2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dtProgTime1 = New System.Windows.Forms.DateTimePicker()
        Me.chkSunday1 = New System.Windows.Forms.CheckBox()
        Me.chkSaturday1 = New System.Windows.Forms.CheckBox()
        Me.chkFriday1 = New System.Windows.Forms.CheckBox()
        Me.chkThursday1 = New System.Windows.Forms.CheckBox()
        Me.chkWednesday1 = New System.Windows.Forms.CheckBox()
        Me.chkTuesday1 = New System.Windows.Forms.CheckBox()
        Me.chkMonday1 = New System.Windows.Forms.CheckBox()
        Me.lblProgMin1 = New System.Windows.Forms.Label()
        Me.txtWindow1 = New System.Windows.Forms.TextBox()
        Me.lblWindow1 = New System.Windows.Forms.Label()
        Me.chkProgramTest3 = New System.Windows.Forms.CheckBox()
        Me.chkProgramTest2 = New System.Windows.Forms.CheckBox()
        Me.chkProgramTest1 = New System.Windows.Forms.CheckBox()
        Me.lblProgramTimes = New System.Windows.Forms.Label()
        Me.tabPageRandomTest = New System.Windows.Forms.TabPage()
        Me.dtRtEndTime = New System.Windows.Forms.DateTimePicker()
        Me.dtRtStartTime = New System.Windows.Forms.DateTimePicker()
        Me.chkNoPromptRRT = New System.Windows.Forms.CheckBox()
        Me.lstRandomTimes = New System.Windows.Forms.CheckedListBox()
        Me.tbtnDelete = New System.Windows.Forms.Button()
        Me.tbtnAdd = New System.Windows.Forms.Button()
        Me.lblEndTime = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.chkRTSunday = New System.Windows.Forms.CheckBox()
        Me.chkRTSaturday = New System.Windows.Forms.CheckBox()
        Me.chkRTFriday = New System.Windows.Forms.CheckBox()
        Me.chkRTThursday = New System.Windows.Forms.CheckBox()
        Me.chkRTWednesday = New System.Windows.Forms.CheckBox()
        Me.chkRTTuesday = New System.Windows.Forms.CheckBox()
        Me.chkRTMonday = New System.Windows.Forms.CheckBox()
        Me.lblmin10 = New System.Windows.Forms.Label()
        Me.txtRTWindow = New System.Windows.Forms.TextBox()
        Me.lblwindow = New System.Windows.Forms.Label()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.pbUpload = New System.Windows.Forms.ProgressBar()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.tabPageClientOptions.SuspendLayout()
        Me.tabPageSpecial.SuspendLayout()
        Me.tabPageGrace.SuspendLayout()
        Me.tabPageRecall.SuspendLayout()
        Me.tabPageLockout.SuspendLayout()
        Me.tabPageRetest.SuspendLayout()
        Me.tabPageStartup.SuspendLayout()
        Me.tabPageBracLevel.SuspendLayout()
        Me.tabPageIndividual.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabPageRelay.SuspendLayout()
        Me.tabPageCamera.SuspendLayout()
        Me.tabPageProgramTest.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabPageRandomTest.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(889, 24)
        Me.MenuStrip1.TabIndex = 81
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutUploadOptions, Me.tbutPrint, Me.tbutClose})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'tbutUploadOptions
        '
        Me.tbutUploadOptions.Name = "tbutUploadOptions"
        Me.tbutUploadOptions.Size = New System.Drawing.Size(157, 22)
        Me.tbutUploadOptions.Text = "Upload Options"
        '
        'tbutPrint
        '
        Me.tbutPrint.Name = "tbutPrint"
        Me.tbutPrint.Size = New System.Drawing.Size(157, 22)
        Me.tbutPrint.Text = "Print"
        '
        'tbutClose
        '
        Me.tbutClose.Name = "tbutClose"
        Me.tbutClose.Size = New System.Drawing.Size(157, 22)
        Me.tbutClose.Text = "Close"
        '
        'tabPageClientOptions
        '
        Me.tabPageClientOptions.AutoScroll = True
        Me.tabPageClientOptions.Controls.Add(Me.Label212)
        Me.tabPageClientOptions.Controls.Add(Me.Label213)
        Me.tabPageClientOptions.Controls.Add(Me.lblMaxDailyAttemts)
        Me.tabPageClientOptions.Controls.Add(Me.lblOverrideSeed)
        Me.tabPageClientOptions.Controls.Add(Me.txtMaxDailyAttempts)
        Me.tabPageClientOptions.Controls.Add(Me.txtOverrideSeed)
        Me.tabPageClientOptions.Controls.Add(Me.chkStandingRetest)
        Me.tabPageClientOptions.Controls.Add(Me.lblStandingRetest)
        Me.tabPageClientOptions.Controls.Add(Me.txtStarts)
        Me.tabPageClientOptions.Controls.Add(Me.dtWarmup3)
        Me.tabPageClientOptions.Controls.Add(Me.dtWarmup2)
        Me.tabPageClientOptions.Controls.Add(Me.dtWarmup1)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesTo6)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesTo5)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesFrom6)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesFrom5)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesTo4)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesFrom4)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesTo3)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesFrom3)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesTo2)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesFrom2)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesTo1)
        Me.tabPageClientOptions.Controls.Add(Me.dtAllowTimesFrom1)
        Me.tabPageClientOptions.Controls.Add(Me.dtImmoTime)
        Me.tabPageClientOptions.Controls.Add(Me.chkDisplayFailBrac)
        Me.tabPageClientOptions.Controls.Add(Me.chkDisplayWarnBrac)
        Me.tabPageClientOptions.Controls.Add(Me.chkDisplayPassBrac)
        Me.tabPageClientOptions.Controls.Add(Me.dtImmoCal)
        Me.tabPageClientOptions.Controls.Add(Me.Label109)
        Me.tabPageClientOptions.Controls.Add(Me.Label110)
        Me.tabPageClientOptions.Controls.Add(Me.Label111)
        Me.tabPageClientOptions.Controls.Add(Me.lblSecondDriveTimes)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestSunday2)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestSaturday2)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestFriday2)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestThursday2)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestWednesday2)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestTuesday2)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestMonday2)
        Me.tabPageClientOptions.Controls.Add(Me.lblSecondDriveDays)
        Me.tabPageClientOptions.Controls.Add(Me.Label108)
        Me.tabPageClientOptions.Controls.Add(Me.txtAllowTimeBeforeAfterService)
        Me.tabPageClientOptions.Controls.Add(Me.txtGracePeriod)
        Me.tabPageClientOptions.Controls.Add(Me.txtLength)
        Me.tabPageClientOptions.Controls.Add(Me.lblAllowDriveTimeBNADS)
        Me.tabPageClientOptions.Controls.Add(Me.Label106)
        Me.tabPageClientOptions.Controls.Add(Me.Label105)
        Me.tabPageClientOptions.Controls.Add(Me.Label104)
        Me.tabPageClientOptions.Controls.Add(Me.lblFirstDriveTime)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestSunday1)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestSaturday1)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestFriday1)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestThursday1)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestWednesday1)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestTuesday1)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestMonday1)
        Me.tabPageClientOptions.Controls.Add(Me.lblFirstDriveDays)
        Me.tabPageClientOptions.Controls.Add(Me.chkRestrictedDriving)
        Me.tabPageClientOptions.Controls.Add(Me.lblRestrictedDriving)
        Me.tabPageClientOptions.Controls.Add(Me.chkImmobilization)
        Me.tabPageClientOptions.Controls.Add(Me.lblImmobilization)
        Me.tabPageClientOptions.Controls.Add(Me.chkEnable3rd)
        Me.tabPageClientOptions.Controls.Add(Me.chkEnable2nd)
        Me.tabPageClientOptions.Controls.Add(Me.chkEnable1st)
        Me.tabPageClientOptions.Controls.Add(Me.lblWarmupTimes)
        Me.tabPageClientOptions.Controls.Add(Me.lblBypass)
        Me.tabPageClientOptions.Controls.Add(Me.lblMin2)
        Me.tabPageClientOptions.Controls.Add(Me.lblGracePeriod)
        Me.tabPageClientOptions.Controls.Add(Me.lblMin1)
        Me.tabPageClientOptions.Controls.Add(Me.lblLength)
        Me.tabPageClientOptions.Controls.Add(Me.lblEmergency)
        Me.tabPageClientOptions.Controls.Add(Me.chkRunningRetest)
        Me.tabPageClientOptions.Controls.Add(Me.chkEasyBlow)
        Me.tabPageClientOptions.Controls.Add(Me.chkHorn)
        Me.tabPageClientOptions.Controls.Add(Me.chkHum)
        Me.tabPageClientOptions.Controls.Add(Me.lblRunRetest)
        Me.tabPageClientOptions.Controls.Add(Me.lblEasyBlow)
        Me.tabPageClientOptions.Controls.Add(Me.lblHorn)
        Me.tabPageClientOptions.Controls.Add(Me.lblHum)
        Me.tabPageClientOptions.Controls.Add(Me.lblClientOptions)
        Me.tabPageClientOptions.Controls.Add(Me.cbxBypass)
        Me.tabPageClientOptions.Location = New System.Drawing.Point(4, 22)
        Me.tabPageClientOptions.Name = "tabPageClientOptions"
        Me.tabPageClientOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageClientOptions.Size = New System.Drawing.Size(879, 445)
        Me.tabPageClientOptions.TabIndex = 10
        Me.tabPageClientOptions.Text = "Client Options"
        Me.tabPageClientOptions.UseVisualStyleBackColor = True
        '
        'Label212
        '
        Me.Label212.AutoSize = True
        Me.Label212.Location = New System.Drawing.Point(179, 223)
        Me.Label212.Name = "Label212"
        Me.Label212.Size = New System.Drawing.Size(115, 13)
        Me.Label212.TabIndex = 274
        Me.Label212.Text = "FC100 and FC200 only"
        '
        'Label213
        '
        Me.Label213.AutoSize = True
        Me.Label213.Location = New System.Drawing.Point(139, 93)
        Me.Label213.Name = "Label213"
        Me.Label213.Size = New System.Drawing.Size(115, 13)
        Me.Label213.TabIndex = 273
        Me.Label213.Text = "FC100 and FC200 only"
        '
        'lblMaxDailyAttemts
        '
        Me.lblMaxDailyAttemts.AutoSize = True
        Me.lblMaxDailyAttemts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxDailyAttemts.Location = New System.Drawing.Point(129, 161)
        Me.lblMaxDailyAttemts.Name = "lblMaxDailyAttemts"
        Me.lblMaxDailyAttemts.Size = New System.Drawing.Size(115, 13)
        Me.lblMaxDailyAttemts.TabIndex = 270
        Me.lblMaxDailyAttemts.Text = "Max Daily Attempts"
        '
        'lblOverrideSeed
        '
        Me.lblOverrideSeed.AutoSize = True
        Me.lblOverrideSeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOverrideSeed.Location = New System.Drawing.Point(16, 161)
        Me.lblOverrideSeed.Name = "lblOverrideSeed"
        Me.lblOverrideSeed.Size = New System.Drawing.Size(88, 13)
        Me.lblOverrideSeed.TabIndex = 269
        Me.lblOverrideSeed.Text = "Override Seed"
        Me.lblOverrideSeed.Visible = False
        '
        'txtMaxDailyAttempts
        '
        Me.txtMaxDailyAttempts.Location = New System.Drawing.Point(132, 177)
        Me.txtMaxDailyAttempts.Name = "txtMaxDailyAttempts"
        Me.txtMaxDailyAttempts.Size = New System.Drawing.Size(40, 20)
        Me.txtMaxDailyAttempts.TabIndex = 268
        Me.txtMaxDailyAttempts.Text = "7"
        '
        'txtOverrideSeed
        '
        Me.txtOverrideSeed.Location = New System.Drawing.Point(19, 177)
        Me.txtOverrideSeed.Name = "txtOverrideSeed"
        Me.txtOverrideSeed.Size = New System.Drawing.Size(40, 20)
        Me.txtOverrideSeed.TabIndex = 265
        Me.txtOverrideSeed.Text = "6737"
        Me.txtOverrideSeed.Visible = False
        '
        'chkStandingRetest
        '
        Me.chkStandingRetest.AutoSize = True
        Me.chkStandingRetest.Location = New System.Drawing.Point(299, 60)
        Me.chkStandingRetest.Name = "chkStandingRetest"
        Me.chkStandingRetest.Size = New System.Drawing.Size(15, 14)
        Me.chkStandingRetest.TabIndex = 262
        Me.chkStandingRetest.UseVisualStyleBackColor = True
        '
        'lblStandingRetest
        '
        Me.lblStandingRetest.AutoSize = True
        Me.lblStandingRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStandingRetest.Location = New System.Drawing.Point(261, 44)
        Me.lblStandingRetest.Name = "lblStandingRetest"
        Me.lblStandingRetest.Size = New System.Drawing.Size(98, 13)
        Me.lblStandingRetest.TabIndex = 261
        Me.lblStandingRetest.Text = "Standing Retest"
        '
        'txtStarts
        '
        Me.txtStarts.Location = New System.Drawing.Point(185, 130)
        Me.txtStarts.Name = "txtStarts"
        Me.txtStarts.Size = New System.Drawing.Size(43, 20)
        Me.txtStarts.TabIndex = 260
        '
        'dtWarmup3
        '
        Me.dtWarmup3.CustomFormat = """hh:mm tt"""
        Me.dtWarmup3.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtWarmup3.Location = New System.Drawing.Point(256, 262)
        Me.dtWarmup3.Name = "dtWarmup3"
        Me.dtWarmup3.ShowUpDown = True
        Me.dtWarmup3.Size = New System.Drawing.Size(95, 20)
        Me.dtWarmup3.TabIndex = 259
        '
        'dtWarmup2
        '
        Me.dtWarmup2.CustomFormat = """hh:mm tt"""
        Me.dtWarmup2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtWarmup2.Location = New System.Drawing.Point(142, 262)
        Me.dtWarmup2.Name = "dtWarmup2"
        Me.dtWarmup2.ShowUpDown = True
        Me.dtWarmup2.Size = New System.Drawing.Size(95, 20)
        Me.dtWarmup2.TabIndex = 258
        '
        'dtWarmup1
        '
        Me.dtWarmup1.CustomFormat = """hh:mm tt"""
        Me.dtWarmup1.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtWarmup1.Location = New System.Drawing.Point(19, 262)
        Me.dtWarmup1.Name = "dtWarmup1"
        Me.dtWarmup1.ShowUpDown = True
        Me.dtWarmup1.Size = New System.Drawing.Size(95, 20)
        Me.dtWarmup1.TabIndex = 257
        '
        'dtAllowTimesTo6
        '
        Me.dtAllowTimesTo6.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesTo6.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesTo6.Location = New System.Drawing.Point(742, 251)
        Me.dtAllowTimesTo6.Name = "dtAllowTimesTo6"
        Me.dtAllowTimesTo6.ShowUpDown = True
        Me.dtAllowTimesTo6.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesTo6.TabIndex = 256
        '
        'dtAllowTimesTo5
        '
        Me.dtAllowTimesTo5.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesTo5.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesTo5.Location = New System.Drawing.Point(742, 224)
        Me.dtAllowTimesTo5.Name = "dtAllowTimesTo5"
        Me.dtAllowTimesTo5.ShowUpDown = True
        Me.dtAllowTimesTo5.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesTo5.TabIndex = 255
        '
        'dtAllowTimesFrom6
        '
        Me.dtAllowTimesFrom6.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesFrom6.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesFrom6.Location = New System.Drawing.Point(619, 251)
        Me.dtAllowTimesFrom6.Name = "dtAllowTimesFrom6"
        Me.dtAllowTimesFrom6.ShowUpDown = True
        Me.dtAllowTimesFrom6.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesFrom6.TabIndex = 254
        '
        'dtAllowTimesFrom5
        '
        Me.dtAllowTimesFrom5.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesFrom5.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesFrom5.Location = New System.Drawing.Point(619, 225)
        Me.dtAllowTimesFrom5.Name = "dtAllowTimesFrom5"
        Me.dtAllowTimesFrom5.ShowUpDown = True
        Me.dtAllowTimesFrom5.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesFrom5.TabIndex = 253
        '
        'dtAllowTimesTo4
        '
        Me.dtAllowTimesTo4.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesTo4.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesTo4.Location = New System.Drawing.Point(742, 198)
        Me.dtAllowTimesTo4.Name = "dtAllowTimesTo4"
        Me.dtAllowTimesTo4.ShowUpDown = True
        Me.dtAllowTimesTo4.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesTo4.TabIndex = 252
        '
        'dtAllowTimesFrom4
        '
        Me.dtAllowTimesFrom4.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesFrom4.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesFrom4.Location = New System.Drawing.Point(619, 198)
        Me.dtAllowTimesFrom4.Name = "dtAllowTimesFrom4"
        Me.dtAllowTimesFrom4.ShowUpDown = True
        Me.dtAllowTimesFrom4.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesFrom4.TabIndex = 251
        '
        'dtAllowTimesTo3
        '
        Me.dtAllowTimesTo3.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesTo3.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesTo3.Location = New System.Drawing.Point(741, 136)
        Me.dtAllowTimesTo3.Name = "dtAllowTimesTo3"
        Me.dtAllowTimesTo3.ShowUpDown = True
        Me.dtAllowTimesTo3.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesTo3.TabIndex = 250
        '
        'dtAllowTimesFrom3
        '
        Me.dtAllowTimesFrom3.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesFrom3.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesFrom3.Location = New System.Drawing.Point(618, 136)
        Me.dtAllowTimesFrom3.Name = "dtAllowTimesFrom3"
        Me.dtAllowTimesFrom3.ShowUpDown = True
        Me.dtAllowTimesFrom3.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesFrom3.TabIndex = 249
        '
        'dtAllowTimesTo2
        '
        Me.dtAllowTimesTo2.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesTo2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesTo2.Location = New System.Drawing.Point(741, 110)
        Me.dtAllowTimesTo2.Name = "dtAllowTimesTo2"
        Me.dtAllowTimesTo2.ShowUpDown = True
        Me.dtAllowTimesTo2.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesTo2.TabIndex = 248
        '
        'dtAllowTimesFrom2
        '
        Me.dtAllowTimesFrom2.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesFrom2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesFrom2.Location = New System.Drawing.Point(618, 110)
        Me.dtAllowTimesFrom2.Name = "dtAllowTimesFrom2"
        Me.dtAllowTimesFrom2.ShowUpDown = True
        Me.dtAllowTimesFrom2.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesFrom2.TabIndex = 247
        '
        'dtAllowTimesTo1
        '
        Me.dtAllowTimesTo1.CustomFormat = """hh:mm tt"""
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
        InitializeComponentPart7()
    End Sub

End Class
