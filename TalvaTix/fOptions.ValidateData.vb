Imports PlusResource

Partial Class fOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first one that fails. That failure gets one
    ''' critical, OK-only message box with localized text and the options caption, and the function
    ''' returns False. True is returned only when every check passes. Reordering the branches
    ''' changes which message the user sees first when several fields are wrong.
    ''' </summary>
    Private Function ValidateData() As Boolean
        'Validate data
        If txtStallProtect.Text = String.Empty Then
            ' A box fails here only when its Text is exactly String.Empty, since emptiness is the
            ' only thing tested for this field. A single space, "0" or letters all pass. Because
            ' this is the first branch, an empty stall box is the one reported even when every
            ' other field is also empty.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_STALLPROTECTDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            ' MsgBox is modal, so this False reaches the caller only after the user presses OK.
            ' Returning at once also means no later field is looked at in this call, so fixing one
            ' field and trying again can bring up the next failure.
            Return False
        ElseIf txtValidTest.Text = String.Empty Then
            ' Adding MsgBoxStyle.OkOnly, whose value is zero, leaves the style equal to Critical,
            ' which gives the error icon and the default single OK button. The MsgBoxResult that
            ' MsgBox returns is discarded because it is called as a statement.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_VALIDTESTDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtValidRetest.Text = String.Empty Then
            ' Both GetTextC calls run only after a condition has already matched, so a field that
            ' passes costs no resource lookups.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_VALIDREDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtBlowWaitTime.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_BREATHWAITDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtWarnLevel.Text = String.Empty Then
            ' The warn, fail, retest-fail and high level boxes are each tested only for emptiness
            ' and on their own. No comparison between them is made, so any mix of non-empty values
            ' gets past these four branches.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_WARNLEVELDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtFailLevel.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_FAILLEVELDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtRetestFailLevel.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_FAILRETESTLEVELDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtHighBracLevel.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_HIGHBRACLEVELDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtBreathVolume.Text = String.Empty Or txtBreathVolume.Text.Length > 3 Then
            ' Worked example: "1.25" is four characters long, so it stops here with the
            ' volume-dirty message and never reaches the numeric range test below. Only texts of
            ' one to three characters go on. With Or both sides are always evaluated, and Length
            ' of an empty string is 0, so the empty case is caught by the first operand alone.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_VOLUMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf Not IsNumeric(txtBreathVolume.Text) OrElse CDec(txtBreathVolume.Text) > 1.5 OrElse CDec(txtBreathVolume.Text) < 1.0 Then
            ' OrElse stops at the first True, so CDec runs only on text that IsNumeric accepted;
            ' CDec on text such as "abc" would throw InvalidCastException. Both bounds are
            ' inclusive. "1.0" and "1.5" pass, "1.6" fails as greater than 1.5, and "0.9" fails as
            ' less than 1.0. CDec reads the text with the current culture's number format.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_INVALIDVOLUME), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            ' Taken together with the length test above, the volume field passes only with texts
            ' such as "1", "1.0", "1.3" or "1.5": one to three characters whose value lies between
            ' 1.0 and 1.5.
            Return False
        ElseIf txtStartLouderToneTimeRetest.Text = String.Empty Then
            ' The three start-time boxes for retest are checked one after another, each only for
            ' having some text. Their values are not compared with each other or with the
            ' repeating retest times checked further down.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_STARTTONETIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtStartHornBlowTimeRetest.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_STARTHORNTIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtStartViolationRecordTimeRetest.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_STARTVIOTIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txt1stRetestFrom.Text = String.Empty Or txt1stRetestTo.Text = String.Empty Then
            ' This branch trips when either box of the from/to pair is empty, and both boxes share
            ' one message, so the user is not told which of the two is blank. With Or both Text
            ' comparisons always run; neither has side effects, so the outcome matches OrElse.
            ' Only presence is tested here.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_1STARFROMDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txt2ndRetestFrom.Text = String.Empty Or txt2ndRetestTo.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_2NDARFROMDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtSubsequentRetestFrom.Text = String.Empty Or txtSubsequentRetestTo.Text = String.Empty Then
            ' Worked order: if both first-retest boxes hold text but the second-retest From box is
            ' empty, the second-retest message appears. The subsequent pair is then never examined
            ' in this call, even if it is empty too.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_FURTARFROMDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtLouderToneTimeRetest.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_ARTONETIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtHornBlowTimeRetest.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_ARHORNTIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtViolationRecordTimeRetest.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_ARVIOTIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtRetestAttemptViolation.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_ARMISSRECFROMDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtHighBracLockoutTime.Text = String.Empty Then
            ' The counts and limits from here down to the max-violations box are only tested for
            ' non-empty text. A value such as "-5" or "ten" passes this method.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_LOCKOUTDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMaxHighBracs.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_MAXBRACSDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMaxLockouts.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_MAXLOCKDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMaxAttempts.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_MAXCAMATTEMPTSDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMaxAborts.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_MAXABORTSDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtWaitTimeAfterInitialFail.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_WAITTIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtWaitTimeAfterRetestFail.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RETESTWAITDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtFirstLockoutTime.Text = String.Empty Then
            ' The first, second, third and subsequent lockout times are checked in that order.
            ' With the first box filled and both the second and third empty, only the
            ' second-lockout message is shown on this call.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_1STWITHDRAWDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtSecondLockoutTime.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_2NDWITHDRAWDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtThirdLockoutTime.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_3RDWITHDRAWDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtSubsequentLockoutTime.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_FURTWITHDRAWDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtSubsequentLockoutResetTime.Text = String.Empty Then
            ' The reset time for subsequent lockouts is reached only after the subsequent lockout
            ' time box has text, so clearing both shows the lockout-time message first.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_FURTWITHDRAWRESETDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMaxCameraAttempts.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_MAXATTEMPTSDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMaxViolations.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_MAXVIOLATIONSDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkMaxHighBracsEarlyRecall.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtMaxHighBracsEarlyRecall.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtMaxHighBracsEarlyRecallGrace.Text, "^[0-9]+$").Success = False) Then
            ' Each optional violation rule is tested only when its checkbox is ticked. Then both
            ' its count box and its grace box must match ^[0-9]+$, meaning one or more ASCII
            ' digits and nothing else. The parentheses matter: VB's And binds tighter than Or, so
            ' without them an invalid grace box would fail validation even with the checkbox
            ' cleared. Example: ticked with count "3" and grace "" fails; ticked with "3" and "0"
            ' passes.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_BRACMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkMaxStartupViolations.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtMaxStartupViolations.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtMaxStartupViolationsGrace.Text, "^[0-9]+$").Success = False) Then
            ' With the checkbox cleared, this branch is skipped whatever the boxes hold, so "abc"
            ' or an empty count passes. And and Or do not short-circuit, so both Regex.Match calls
            ' still run when the box is unticked. They only read the text, so the result is
            ' unchanged.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_STARTUPVIOLATIONMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkMaxRunningRetestViolations.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtMaxRunningRetestViolations.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtMaxRunningRetestViolationsGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RETESTVIOLATIONMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkRetestFailedViolation.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtRetestFailedViolation.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtRetestFailedViolationGrace.Text, "^[0-9]+$").Success = False) Then
            ' The pattern rejects a sign, a decimal point, spaces or any separator, so "-1",
            ' "2.5", " 4" and "1,000" all fail, while "0" and "007" pass. No upper limit on the
            ' number of digits is set, so a very long run of digits is accepted here.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RETESTFAILEDVIOLATIONMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkRetestRefusedViolation.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtRetestRefusedViolation.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtRetestRefusedViolationGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RETESTREFUSEDVIOLATIONMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkMaxLockoutsViolations.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtMaxLockoutsViolations.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtMaxLockoutsViolationsGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_MAXLOCKOUTSMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkMaxDisconnects.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtMaxDisconnects.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtMaxDisconnectsGrace.Text, "^[0-9]+$").Success = False) Then
            ' [0-9] matches only the ASCII digits, unlike \d, which in .NET also matches decimal
            ' digits from other scripts; those therefore fail here. Without RegexOptions.Multiline
            ' the $ anchor also matches before a final newline, so "12" followed by a single line
            ' feed still passes.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_DISCONNECTSMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkTooManyFails.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtTooManyFails.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtTooManyFailsGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_FAILSMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkMaxSubsequentLockouts.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtMaxSubsequentLockouts.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtMaxSubsequentLockoutsGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_CAMLOCKOUTSMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkStartupTestRefused.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtStartupTestRefused.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtStartupTestRefusedGrace.Text, "^[0-9]+$").Success = False) Then
            ' Among the rule checks, the earlier one wins. If chkMaxHighBracsEarlyRecall and
            ' chkStartupTestRefused are both ticked with letters in their boxes, only the first
            ' one's message is shown on this call.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_STARTUPREFUSEDMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkStartupTestFailed.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtStartupTestFailed.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtStartupTestFailedGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_STARTUPFAILEDMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkCameraPowerDisconnectViolation.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtCameraPowerDisconnectViolation.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtCameraPowerDisconnectViolationGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_CAMERAPOWERDISCONNECTMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkRefusedProgramTestViolation.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtRefusedProgramTestViolation.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtRefusedProgramTestViolationGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_REFUSEDPROGRAMTESTMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkFailedProgramTestViolation.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtFailedProgramTestViolation.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtFailedProgramTestViolationGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_FAILEDPROGRAMTESTMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkRefusedRandomTestViolation.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtRefusedRandomTestViolation.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtRefusedRandomTestViolationGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_REFUSEDRANDOMTESTMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkFailedRandomTestViolation.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtFailedRandomTestViolation.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtFailedRandomTestViolationGrace.Text, "^[0-9]+$").Success = False) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_FAILEDRANDOMTESTMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf chkRetestEngineOffViolation.Checked = True And (System.Text.RegularExpressions.Regex.Match(txtRetestEngineOffViolation.Text, "^[0-9]+$").Success = False Or System.Text.RegularExpressions.Regex.Match(txtRetestEngineOffViolationGrace.Text, "^[0-9]+$").Success = False) Then
            ' This is the last of the checkbox-gated rules. After it the checks are unconditional
            ' again, so the fields below are tested whether or not any rule is ticked.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RETESTENGINEOFFVIOLATIONMUSTBENUM), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtBeforeServiceDate.Text = String.Empty Then
            ' The before-service, after-service and device-malfunction boxes are tested only for
            ' having text. No date or number format is applied to them here.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_DATEPRECEDINGINSPDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtAfterServiceDate.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_DATEPASSEDINSPDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtAfterDeviceMalfunction.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_DEVMALFUNCTIONDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtEventsLogNinetyFull.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_EVENTLOGDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtLength.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_LENGTHDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtStarts.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_STARTSDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtGracePeriod.Text = String.Empty Then
            ' txtGracePeriod is always required. The per-rule grace boxes above are different
            ' fields that are looked at only when their own checkbox is ticked.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_GRACEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMaxHandsetDisconnectTime.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_DISCTIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtIdleProtectTime.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_IDLEPROTECTDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMinTachFreq.Text = String.Empty Then
            ' The engine settings from the minimum tach frequency through the maximum run level
            ' are each required to be non-empty and are checked independently. A run rise larger
            ' than the maximum run level, for instance, gets through.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_MINTACHDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtRunLevel.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RPMDECAYDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtRunRise.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RPMINCREMENTDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtMaxRunLevel.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RPMMAXDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtRelaySanctionTone.Text = String.Empty Then
            ' The three relay boxes are checked in the order tone, horn, then violation. Each has
            ' its own message, so the user learns about a blank relay box one at a time across
            ' calls.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RELAYTONEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtRelaySanctionHorn.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RELAYHORNDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtRelaySanctionViolation.Text = String.Empty Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_RELAYDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf dtAllowTimesFrom1.Value > dtAllowTimesTo1.Value Or dtAllowTimesFrom2.Value > dtAllowTimesTo2.Value Or dtAllowTimesFrom3.Value > dtAllowTimesTo3.Value Or dtAllowTimesFrom4.Value > dtAllowTimesTo4.Value Or dtAllowTimesFrom5.Value > dtAllowTimesTo5.Value Or dtAllowTimesFrom6.Value > dtAllowTimesTo6.Value Then
            ' All six allowed-time pairs are tested in one branch with a single message, so the
            ' dialog does not say which pair is wrong. Value is a full DateTime, so the comparison
            ' covers the date part as well as the time. The strict > lets equal values pass: From
            ' 08:00 and To 08:00 on the same date is accepted, while From 17:00 with To 08:00 on
            ' the same date fails. With Or, all six comparisons run every time.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_ALLOWEDINVALIDTIMERANGE), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtHighBracCount.Text = String.Empty Then
            ' Because the time-range branch comes first, an empty high count box is reported only
            ' once every allowed-time pair is in order.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_HIGHBRACDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        ElseIf txtHighBracTime.Text = String.Empty Then
            ' A blank high-time box is the final way this method can return False. Any text here,
            ' after all the earlier branches have passed, leads to the True below.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_E_HIGHBRACTIMEDIRTY), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.RES_ID_I_OPTIONS))
            Return False
        End If

        ' This is reached only when none of the branches above matched.
        Return True
    End Function
End Class
