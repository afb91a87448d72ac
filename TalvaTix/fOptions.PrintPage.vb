' Draws a two-page printout of the settings shown on the options form. Labels come from the client
' language resources; values come from the form's controls, or from m_oClientSettings for the
' random test slots. PrintDocument1 raises BeginPrint once per job, which sets
' m_bOptionsPrintBegun. PrintPage then runs once per page and uses that flag and a Static page
' counter to choose page 1 or page 2. Page 1 sets HasMorePages to True so PrintPage is called
' again. Page 2 sets it to False, which ends the job. Each row goes through PrintString with a
' label position and a value position, in a left and a right column.
Imports TalvaTix.PlusCommon
Imports CommByte
Imports TalvaTix.PlusDataTransfer
Imports TalvaTix.PlusBusi
Imports PlusBusi.BusiEnum
Imports TalvaTix.SharedBusi
Imports TalvaTix.DeviceHandlerCmd
Imports TalvaTix.PlusBusiCommon
Imports PlusDomain
Imports SharedBusiCommon
Imports PlusDeviceHandler
Imports LSA_DeviceCommon.DeviceDataCommon
Imports PlusClientHelper
Imports TalvaTix.SerDeviceComm
Imports PlusDeviceHandler.EventHandlers
Imports PlusDeviceHandler.DeviceProgress
Imports PlusResource

Partial Public Class fOptions

    ' Set when the PrintDocument begins a job, so the first PrintPage call starts at page 1.
    Private m_bOptionsPrintBegun As Boolean

    ''' <summary>
    ''' Runs once per printed page. Which page it draws depends only on the Static counter below,
    ''' not on anything in e, so the two-page layout relies on that counter being advanced and reset
    ''' only in this handler. Fonts are built fresh on each call and released at the end, so none of
    ''' them lives past one page.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Static keeps the counter between PrintPage calls, so the second call knows page 1 is
        ' done. In an instance method the static is held per form instance. The end of page 2 and
        ' the start of each job set it back to 1.
        Static intPage As Integer = 1
        ' Without this reset, a job that stopped after page 1, for example because page 2 raised
        ' an error before its own reset, would leave the counter at 2. The next job would then
        ' open on page 2 and print only that page. BeginPrint fires before the first page of every
        ' job, so the flag clears any leftover state once per job.
        If m_bOptionsPrintBegun Then
            intPage = 1
            ' Cleared at once so that the next call in the same job, which must draw page 2, is
            ' not pulled back to page 1.
            m_bOptionsPrintBegun = False
        End If
        ' Column x positions: left-column labels at 50 with values at 250, and right-column labels
        ' at 400 with values at 650. Section headings are drawn 10 units left of their label
        ' column (40 and 390), and indented rows 10 units right of it (60 and 410).
        Dim colXoptions1 As Integer = 50
        Dim colXoptions2 As Integer = 250
        Dim colXoptions3 As Integer = 400
        Dim colXoptions4 As Integer = 650
        ' Both columns start at y = 100, just below the header block, whose lowest text is drawn
        ' at 75. Because these are locals, they restart at 100 on every call, so page 2 lays out
        ' from the top rather than continuing from where page 1 ended. Each PrintString call
        ' receives the current y. This method itself only adds a 5-unit gap before most new
        ' sections.
        Dim intYoptions1 As Integer = 100
        Dim intYoptions2 As Integer = 100
        ' Five Verdana faces: a 14-point bold title, plus 8-point bold, regular, bold-underlined
        ' (section headings) and underlined (sub-headings). They are created for every page and
        ' disposed at the end of the handler.
        Dim PrintFont14Bold As Font = New Font("Verdana", 14, FontStyle.Bold)
        Dim PrintFont8Bold As Font = New Font("Verdana", 8, FontStyle.Bold)
        Dim PrintFont8 As Font = New Font("Verdana", 8, FontStyle.Regular)
        Dim PrintFont8Bold_underline As Font = New Font("Verdana", 8, FontStyle.Bold Or FontStyle.Underline)
        Dim PrintFont8_underline As Font = New Font("Verdana", 8, FontStyle.Underline)
        ' Loop index for the 24 random test slots drawn on page 2.
        Dim j As Integer

        ' The header is drawn on both pages. IsNothing chooses the short form only when
        ' m_sSerialNumber is Nothing. An empty string still takes this branch and prints the
        ' serial line with nothing after the label.
        If Not IsNothing(m_sSerialNumber) Then
            e.Graphics.DrawString(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2018), PrintFont14Bold, Brushes.Black, 200, 30)
            e.Graphics.DrawString(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2019) & m_sSerialNumber, PrintFont8Bold, Brushes.Black, 325, 55)
            ' DateTime.Now is read separately on each page, so the two pages can carry slightly
            ' different timestamps. The format follows the current culture.
            e.Graphics.DrawString(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2020) & DateTime.Now.ToString(), PrintFont8, Brushes.Black, 315, 75)
        Else
            ' Short header: the title moves down from 30 to 50 into the space the omitted serial
            ' line would use, and the date line stays at 75.
            e.Graphics.DrawString(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2018), PrintFont14Bold, Brushes.Black, 200, 50)
            e.Graphics.DrawString(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2020) & DateTime.Now.ToString(), PrintFont8, Brushes.Black, 315, 75)
        End If

        ' intPage is 1 on the first call of a job and 2 on the next. Any value other than 1 draws
        ' page 2.
        If intPage = 1 Then
            '====================================== set one -Left ============================================
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2021), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            ' Booleans are printed with Boolean.ToString, which yields the words True and False
            ' whatever language the labels are in.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2022), chkHighBracVio.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2023), chkLockoutViolation.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' A value with a suffix is built from the text box content followed by a resource
            ' text. The box text is printed exactly as typed, with no parsing or range check.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2197), txtStallProtect.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' Or here and And below are VB's non-short-circuit operators; with plain Checked
            ' properties this only means both checks are always read. When either option is
            ' ticked, this row shows a resource text in place of a Boolean.
            If chkVtcStartEnable.Checked Or chkVtcRetestEnable.Checked Then
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2025), m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2278), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            Else
                ' A literal rather than a resource, so it reads the same in every language, like
                ' the True and False words that Boolean.ToString gives the other rows.
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2025), "False", PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            End If
            ' Not binds tighter than And, so this is (Not start) And (Not retest), the exact
            ' opposite of the test above. The two If blocks therefore always take matching
            ' branches. With both boxes clear, the two indented rows show only their times.
            If Not chkVtcStartEnable.Checked And Not chkVtcRetestEnable.Checked Then
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2026), txtValidTest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1 + 10, intYoptions1, colXoptions2, intYoptions1)
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2027), txtValidRetest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1 + 10, intYoptions1, colXoptions2, intYoptions1)
            Else
                ' When at least one option is ticked, each indented row starts with its own
                ' checkbox state. Example: start ticked and retest clear prints True - followed by
                ' the start time and suffix on the first row, and False - followed by the retest
                ' time and suffix on the second.
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2026), chkVtcStartEnable.Checked.ToString & " - " & txtValidTest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1 + 10, intYoptions1, colXoptions2, intYoptions1)
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2027), chkVtcRetestEnable.Checked.ToString & " - " & txtValidRetest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1 + 10, intYoptions1, colXoptions2, intYoptions1)
            End If
            ' Last row of the first left-column block. The next left-column section is drawn only
            ' after the right column's first blocks, but each column keeps its own y, so drawing
            ' order does not change positions.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2028), txtBlowWaitTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            '====================================== set one -right ============================================
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2029), txtBreathVolume.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2281), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2030), chkHum.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2031), chkHorn.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2032), cbxBypass.Text, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            ' Only one of these two rows is printed, chosen by whether txtStarts is currently
            ' visible, so the printout follows the control layout the user sees. The length row
            ' adds the CLIENT_2280 suffix; the starts row has none.
            If txtStarts.Visible Then
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2033), txtStarts.Text, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            Else
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2034), txtLength.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            End If
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2035), txtMaxDailyAttempts.Text, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2036), txtStartWaitTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            '=============================================================================================
            intYoptions1 = intYoptions1 + 5
            ' A heading row passes an empty value and the bold-underlined font. It sits 10 units
            ' left of the labels it introduces.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2037), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2038), txtWarnLevel.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2039), txtFailLevel.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2040), txtRetestFailLevel.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2041), txtHighBracLevel.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)

            ' The gap is added to the right column's y only, so the two columns can grow to
            ' different heights without affecting each other.
            intYoptions2 = intYoptions2 + 5
            ' Right-column heading at 390, again 10 units left of the 400 label column.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2042), "", PrintFont8Bold_underline, Brushes.Black, colXoptions3 - 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2043), chkHighBracLockout.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2044), txtHighBracLockoutTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2045), txtMaxHighBracs.Text, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2046), txtMaxLockouts.Text, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2047), txtMaxAttempts.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2275), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2048), txtMaxAborts.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2282), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2049), txtWaitTimeAfterMaxAborts.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2050), txtWaitTimeAfterInitialAbort.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2051), txtWaitTimeAfterInitialFail.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2052), txtWaitTimeAfterRetestFail.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2053), txtFirstLockoutTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2054), txtSecondLockoutTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2055), txtThirdLockoutTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2056), txtSubsequentLockoutTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2057), txtSubsequentLockoutResetTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2058), txtMaxCameraAttempts.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2275), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2059), txtHighBracCount.Text, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2060), txtHighBracTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2061), txtFailBracCount.Text, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2062), txtFailBracTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)

            ' The position of this section depends only on intYoptions1. The long right-column
            ' block just drawn does not push it down.
            intYoptions1 = intYoptions1 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2063), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2064), txtStartLouderToneTimeRetest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2065), txtStartHornBlowTimeRetest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2066), txtStartViolationRecordTimeRetest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)


            ' Right-column sections all follow this pattern: a 5-unit gap, a heading at 390, then
            ' rows with labels at 400 and values at 650.
            intYoptions2 = intYoptions2 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2067), "", PrintFont8Bold_underline, Brushes.Black, colXoptions3 - 10, intYoptions2, colXoptions4, intYoptions2)

            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2068), txtBeforeServiceDate.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2277), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2069), txtAfterServiceDate.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2277), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2070), txtAfterDeviceMalfunction.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2277), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2071), txtEventsLogNinetyFull.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2277), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2072), txtGracePeriod.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)

            intYoptions2 = intYoptions2 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2073), "", PrintFont8Bold_underline, Brushes.Black, colXoptions3 - 10, intYoptions2, colXoptions4, intYoptions2)

            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2074), chkViolationDisablesStallProtect.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2075), chkEngineOffViolationAfterRunningRetest.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2076), chkBracFailHornEnable.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2077), chkBracFailEngineOffHornOff.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2078), chkCountAborts.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2079), chkLockoutAfterRetest.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2080), chkNoReattemptsUntilRetest.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2081), chkDstEnabled.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            ' Date and time are separate picker controls. Only the date part of the first picker
            ' and the time part of the second are printed, each in the current culture's short
            ' format.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2082), dtDstStartDate.Value.ToShortDateString & " " & dtDstStartTime.Value.ToShortTimeString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2083), dtDstEndDate.Value.ToShortDateString & " " & dtDstEndTime.Value.ToShortTimeString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2084), txtRetestBrACWaitTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)

            intYoptions1 = intYoptions1 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2085), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            ' The labels CLIENT_2064 and CLIENT_2065 are reused from the earlier left-column
            ' section, but the values come from different text boxes. The two sections share label
            ' wording but print separate settings.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2064), txtLouderToneTimeRetest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2065), txtHornBlowTimeRetest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2086), txtViolationRecordTimeRetest.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)

            intYoptions1 = intYoptions1 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2087), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2088), chkRunningRetest.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2089), chkRepeatedRetest.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' Each range prints the from-value, the CLIENT_2276 text, the to-value, then the
            ' CLIENT_2280 suffix. Neither end is checked against the other.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2090), txt1stRetestFrom.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & txt1stRetestTo.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2091), txt2ndRetestFrom.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & txt2ndRetestTo.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2092), txtSubsequentRetestFrom.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & txtSubsequentRetestTo.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2093), txtRetestAttemptViolation.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2275), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2094), chkStandingRetest.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            '=======================================================================================================
            intYoptions1 = intYoptions1 + 5
            ' This heading also prints a resource text in the value slot, placed 23 units left of
            ' the usual value column at 227, so it serves as a caption above the values.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2095), m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2274), PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2 - 23, intYoptions1)
            ' This row's value is pushed 38 units right, to 288, and shows two numbers separated
            ' by a slash, followed by the CLIENT_2277 suffix.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2096), txtMaxViolations.Text & " / " & txtMaxViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2277), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2 + 38, intYoptions1)
            ' Every row from here to the end of the section follows one pattern: enabled checkbox
            ' / count / grace, the CLIENT_2273 text, then the recall checkbox. Example: ticked, 3
            ' and 1 with recall clear prints True / 3 / 1, the resource text, then False. Each row
            ' reads only its own four controls.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2097), chkMaxHighBracsEarlyRecall.Checked.ToString & " / " & txtMaxHighBracsEarlyRecall.Text & " / " & txtMaxHighBracsEarlyRecallGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkMaxHighBracsRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2098), chkMaxStartupViolations.Checked.ToString & " / " & txtMaxStartupViolations.Text & " / " & txtMaxStartupViolationsGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkMaxStartupRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2099), chkMaxRunningRetestViolations.Checked.ToString & " / " & txtMaxRunningRetestViolations.Text & " / " & txtMaxRunningRetestViolationsGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkMaxRunningRetestRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2100), chkRetestFailedViolation.Checked.ToString & " / " & txtRetestFailedViolation.Text & " / " & txtRetestFailedViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkRetestFailedRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2101), chkRetestRefusedViolation.Checked.ToString & " / " & txtRetestRefusedViolation.Text & " / " & txtRetestRefusedViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkRetestRefusedRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2102), chkMaxLockoutsViolations.Checked.ToString & " / " & txtMaxLockoutsViolations.Text & " / " & txtMaxLockoutsViolationsGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkMaxLockoutsRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2103), chkMaxDisconnects.Checked.ToString & " / " & txtMaxDisconnects.Text & " / " & txtMaxDisconnectsGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkMaxDisconnectsRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2104), chkTooManyFails.Checked.ToString & " / " & txtTooManyFails.Text & " / " & txtTooManyFailsGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkTooManyFailsRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2105), chkMaxSubsequentLockouts.Checked.ToString & " / " & txtMaxSubsequentLockouts.Text & " / " & txtMaxSubsequentLockoutsGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkMaxSubsequentLockoutsRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2106), chkStartupTestFailed.Checked.ToString & " / " & txtStartupTestFailed.Text & " / " & txtStartupTestFailedGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkStartupTestFailedRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2107), chkStartupTestRefused.Checked.ToString & " / " & txtStartupTestRefused.Text & " / " & txtStartupTestRefusedGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkStartupTestRefusedRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2108), chkTimedFailViolation.Checked.ToString & " / " & txtTimedFailViolations.Text & " / " & txtTimedFailGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkTimedFailRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2109), chkTimedHighBracViolation.Checked.ToString & " / " & txtTimedHighBracViolations.Text & " / " & txtTimedHighBracGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkTimedHighBracRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2110), chkCameraPowerDisconnectViolation.Checked.ToString & " / " & txtCameraPowerDisconnectViolation.Text & " / " & txtCameraPowerDisconnectViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkCameraPowerDisconnectRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2111), chkRefusedProgramTestViolation.Checked.ToString & " / " & txtRefusedProgramTestViolation.Text & " / " & txtRefusedProgramTestViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkRefusedProgramTestRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2112), chkFailedProgramTestViolation.Checked.ToString & " / " & txtFailedProgramTestViolation.Text & " / " & txtFailedProgramTestViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkFailedProgramTestRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2113), chkRefusedRandomTestViolation.Checked.ToString & " / " & txtRefusedRandomTestViolation.Text & " / " & txtRefusedRandomTestViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkRefusedRandomTestRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2114), chkFailedRandomTestViolation.Checked.ToString & " / " & txtFailedRandomTestViolation.Text & " / " & txtFailedRandomTestViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkFailedRandomTestRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' Last of the violation rows. All of them use the normal value column at 250, unlike
            ' the two rows just under the heading.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2115), chkRetestEngineOffViolation.Checked.ToString & " / " & txtRetestEngineOffViolation.Text & " / " & txtRetestEngineOffViolationGrace.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2273) & chkRetestEngineOffRecall.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            '==================================================================================================================
            intYoptions1 = intYoptions1 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2116), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            ' Warm-up rows print the enable state and the picker's displayed Text, so the time
            ' format is whatever the picker is set to show.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2117), chkEnable1st.Checked.ToString & " / " & dtWarmup1.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2118), chkEnable2nd.Checked.ToString & " / " & dtWarmup2.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2119), chkEnable3rd.Checked.ToString & " / " & dtWarmup3.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' The immobilization section is the last left-column block on page 1; only the footer
            ' follows it.
            intYoptions1 = intYoptions1 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2120), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2121), chkImmobilization.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2122), dtImmoCal.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2123), dtImmoTime.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' Page-1 footer at a fixed spot. With the print Graphics' default unit of hundredths
            ' of an inch, y 1035 is about 10.35 inches from the page origin.
            e.Graphics.DrawString(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2124), PrintFont8Bold, Brushes.Black, 330, 1035)
            ' The counter moves to 2 only after the whole page is drawn. Because it is Static, it
            ' keeps that value for the next call.
            intPage = intPage + 1
            ' Tells the print engine to call PrintPage again in the same job. That call takes the
            ' page-2 branch.
            e.HasMorePages = True
        Else
            '==========================================================================================================
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2125), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            ' Page 2's first heading, just above, starts the left column at y 100 with no gap. The
            ' 5-unit step is added only before later sections.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2126), chkSpeaker.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2127), txtMaxHandsetDisconnectTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2128), chkIdleProtect.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' The idle-protect time row starts with chkItemTimeProtect's state and uses
            ' txtIdleProtectTime with the CLIENT_2279 suffix. The row above prints chkIdleProtect
            ' separately.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2129), chkItemTimeProtect.Checked.ToString & " / " & txtIdleProtectTime.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2130), cbxRunDetect.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' The Hz suffix is a fixed literal, not a resource text like the other suffixes, so it
            ' is not translated.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2131), txtMinTachFreq.Text & " Hz.", PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2132), txtMaxRunLevel.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2133), txtRunLevel.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2134), txtRunRise.Text, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' The three relay rows each print their checkbox state / their time text with the
            ' CLIENT_2279 suffix.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2135), chkSanctionTone.Checked.ToString & " / " & txtRelaySanctionTone.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2136), chkSanctionHorn.Checked.ToString & " / " & txtRelaySanctionHorn.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2137), chkSanctionViolation.Checked.ToString & " / " & txtRelaySanctionViolation.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2279), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            ' Same 5-unit gap and heading placement as the page-1 sections.
            intYoptions1 = intYoptions1 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2138), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2139), chkTrackStartup.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2140), chkTrackRetest.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2141), chkRrtRequestImage.Checked.ToString, PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            intYoptions1 = intYoptions1 + 5
            ' This heading uses the regular 8-point font, not the bold-underlined face of the
            ' other section headings.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2173), "", PrintFont8, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)
            ' Each of the six program test slots prints either two rows or one. A ticked slot
            ' prints its settings row and then a second row with an empty label and the days text
            ' from PrintProgramDays for that slot. An unticked slot prints a single row with the
            ' CLIENT_2272 text. The block therefore takes 6 to 12 rows.
            If chkProgramTest1.Checked Then
                ' This branch runs only when the box is ticked, so the leading value is always
                ' True. The time comes from the picker's Value in short time format, and the
                ' window text carries the CLIENT_2280 suffix.
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2174), chkProgramTest1.Checked.ToString & " / " & dtProgTime1.Value.ToShortTimeString & " / " & txtWindow1.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                ' The slot number passed here matches the numbered checkbox, picker and window box
                ' of the same slot.
                PrintString(e, "", PrintProgramDays(1), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            Else
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2174), m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2272), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            End If
            ' Slots 2 to 6 repeat the slot-1 pattern with their own numbered controls.
            If chkProgramTest2.Checked Then
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2175), chkProgramTest2.Checked.ToString & " / " & dtProgTime2.Value.ToShortTimeString & " / " & txtWindow2.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                PrintString(e, "", PrintProgramDays(2), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            Else
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2175), m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2272), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            End If
            If chkProgramTest3.Checked Then
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2176), chkProgramTest3.Checked.ToString & " / " & dtProgTime3.Value.ToShortTimeString & " / " & txtWindow3.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                PrintString(e, "", PrintProgramDays(3), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            Else
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2176), m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2272), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            End If
            If chkProgramTest4.Checked Then
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2177), chkProgramTest4.Checked.ToString & " / " & dtProgTime4.Value.ToShortTimeString & " / " & txtWindow4.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                PrintString(e, "", PrintProgramDays(4), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            Else
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2177), m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2272), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            End If
            If chkProgramTest5.Checked Then
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2178), chkProgramTest5.Checked.ToString & " / " & dtProgTime5.Value.ToShortTimeString & " / " & txtWindow5.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                PrintString(e, "", PrintProgramDays(5), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            Else
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2178), m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2272), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            End If
            If chkProgramTest6.Checked Then
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2179), chkProgramTest6.Checked.ToString & " / " & dtProgTime6.Value.ToShortTimeString & " / " & txtWindow6.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                PrintString(e, "", PrintProgramDays(6), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            Else
                PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2179), m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2272), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
            End If

            '===============================================================================================
            intYoptions2 = intYoptions2 + 5
            ' The random test heading and its 24 rows continue down the left column below the
            ' program test rows.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2180), "", PrintFont8Bold_underline, Brushes.Black, colXoptions1 - 10, intYoptions1, colXoptions2, intYoptions1)

            ' Slots run from 0 to 23 and are labelled 1 to 24 by printing j + 1. For example, j =
            ' 0 prints the label text followed by 1:. m_oClientSettings.RandomTestTimes must hold
            ' at least 24 entries, or the indexing throws.
            For j = 0 To 23
                ' These rows read the settings held in m_oClientSettings rather than form
                ' controls, so they show whatever that object holds when the page is drawn.
                If m_oClientSettings.RandomTestTimes(j).Enable = True Then
                    ' An enabled slot prints: enabled state / start - end times / window, the
                    ' CLIENT_2283 text, the days from PrintRandomDays, then a closing resource
                    ' text. That closing text is CLIENT_2270 when NoPrompt is True and CLIENT_2271
                    ' otherwise. The leading state is always True in this branch.
                    If m_oClientSettings.RandomTestTimes(j).NoPrompt = True Then
                        PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2284) & (j + 1) & ":", m_oClientSettings.RandomTestTimes(j).Enable.ToString & " / " & m_oClientSettings.RandomTestTimes(j).StartTime.ToShortTimeString & " - " & m_oClientSettings.RandomTestTimes(j).EndTime.ToShortTimeString & " / " & m_oClientSettings.RandomTestTimes(j).Window.ToString & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2283) & PrintRandomDays(j) & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2270), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                    Else
                        ' Identical to the NoPrompt row except for the final resource text.
                        PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2284) & (j + 1) & ":", m_oClientSettings.RandomTestTimes(j).Enable.ToString & " / " & m_oClientSettings.RandomTestTimes(j).StartTime.ToShortTimeString & " - " & m_oClientSettings.RandomTestTimes(j).EndTime.ToShortTimeString & " / " & m_oClientSettings.RandomTestTimes(j).Window.ToString & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2283) & PrintRandomDays(j) & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2271), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                    End If
                Else
                    ' A disabled slot prints only the CLIENT_2272 text, the same text used for
                    ' unticked program test slots.
                    PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2284) & (j + 1) & ":", m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2272), PrintFont8, Brushes.Black, colXoptions1, intYoptions1, colXoptions2, intYoptions1)
                End If

            Next j

            ' intYoptions2 has not been passed to any row on this page. It is raised by 5 once
            ' before the random test heading and again here. So this heading is drawn at y 110,
            ' ten units lower than the left column's first heading.
            intYoptions2 = intYoptions2 + 5
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2181), "", PrintFont8Bold_underline, Brushes.Black, colXoptions3 - 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2182), chkRestrictedDriving.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2183), txtAllowTimeBeforeAfterService.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2280), PrintFont8, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)

            ' Sub-heading in plain underline at the label column itself (400). Its day rows are
            ' indented to 410 beneath it.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2184), "", PrintFont8_underline, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)

            ' The seven weekday rows pair labels CLIENT_2185 to CLIENT_2191 with the checkboxes
            ' named Sunday through Saturday. The second block below reuses the same labels with
            ' its own checkboxes.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2185), chkRestSunday1.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2186), chkRestMonday1.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2187), chkRestTuesday1.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2188), chkRestWednesday1.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2189), chkRestThursday1.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2190), chkRestFriday1.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2191), chkRestSaturday1.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            ' Each block has three time windows, each printed as from-picker text, the CLIENT_2276
            ' text, then to-picker text. Block 1 uses pickers 1 to 3.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2192), dtAllowTimesFrom1.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & dtAllowTimesTo1.Text, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2193), dtAllowTimesFrom2.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & dtAllowTimesTo2.Text, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2194), dtAllowTimesFrom3.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & dtAllowTimesTo3.Text, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)

            ' Second sub-heading, with the same layout and indentation as the first.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2195), "", PrintFont8_underline, Brushes.Black, colXoptions3, intYoptions2, colXoptions4, intYoptions2)

            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2185), chkRestSunday2.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2186), chkRestMonday2.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2187), chkRestTuesday2.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2188), chkRestWednesday2.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2189), chkRestThursday2.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2190), chkRestFriday2.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2191), chkRestSaturday2.Checked.ToString, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            ' Block 2 uses pickers 4 to 6 under the same three labels as block 1.
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2192), dtAllowTimesFrom4.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & dtAllowTimesTo4.Text, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2193), dtAllowTimesFrom5.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & dtAllowTimesTo5.Text, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            PrintString(e, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2194), dtAllowTimesFrom6.Text & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2276) & dtAllowTimesTo6.Text, PrintFont8, Brushes.Black, colXoptions3 + 10, intYoptions2, colXoptions4, intYoptions2)
            ' Page-2 footer at the same position as the page-1 footer, with its own resource text.
            e.Graphics.DrawString(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_2196), PrintFont8Bold, Brushes.Black, 330, 1035)
            ' This reset and the BeginPrint flag are two separate ways back to page 1. This one
            ' alone would not help if a job stops before page 2 is finished.
            intPage = 1
            ' Ends the job after two pages.
            e.HasMorePages = False
        End If

        ' Disposed only after all drawing for the page, since DrawString uses a font only while
        ' the call runs. The page counter and HasMorePages are already set by this point.
        PrintFont14Bold.Dispose()
        PrintFont8Bold.Dispose()
        PrintFont8.Dispose()
        PrintFont8Bold_underline.Dispose()
        PrintFont8_underline.Dispose()

    End Sub

    ''' <summary>
    ''' PrintDocument raises BeginPrint each time the document is printed or previewed, before the
    ''' first PrintPage call of that run.
    ''' </summary>
    Private Sub PrintDocument_BeginPrintOptions(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' Only sets the flag. The page counter is a Static local inside the PrintPage handler and
        ' cannot be reached from here, so the actual reset happens on that handler's first call of
        ' the job.
        m_bOptionsPrintBegun = True
    End Sub

End Class
