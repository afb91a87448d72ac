' Lets the user edit up to three daily warmup times and their enable flags on a client option
' record, and can upload them to a device. On load it sets localized captions, fills three time
' combos with quarter-hour slots, then copies the stored option values into the controls. OK
' checks that the enabled warmups follow on from the first and are at least four hours apart. It
' then writes all six values back into the shared option object, uploads only when AllowSave is
' set, and hides the form. FC250 devices skip checking and saving.
Imports PlusCommon
Imports PlusClientData
Imports BRIDEVEL_DeviceCommon
Imports PlusResource
Imports PlusDeviceHandler

Public Class fWarmup
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private ReadOnly m_oClientOption As cClientOptionDR
    ''' <summary>
    ''' Gates only the upload in btnOK_Click; while False, accepted edits still change the option
    ''' object.
    ''' </summary>
    Private m_bAllowSave As Boolean
    Private WithEvents m_oDevice As Device

    Public Property AllowSave() As Boolean
        Get
            Return m_bAllowSave
        End Get
        Set(value As Boolean)
            m_bAllowSave = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the device given to the constructor, which changes both the FC250 check and the
    ''' upload target; the result is always True.
    ''' </summary>
    Public Function SetDeviceObject(oDevice As Device) As Boolean
        m_oDevice = oDevice
        Return True

    End Function

    Private Sub fWarmup_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            SetupDisplay()
            ' LoadTimes runs before LoadValues so the combos already hold their lists when the
            ' stored times are written into their text.
            LoadTimes()
            LoadValues()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub LoadTimes()
        Dim arrNote As New ArrayList()
        Dim bEnd As Boolean = False
        ' Starts at midnight on 1900-01-01 and steps by 15 minutes: 00:00, 00:15 … 23:45 gives 96
        ' entries, and the step after 23:45 reaches the next day, which is past dtEnd.
        Dim dtTmp As Date = SQLHelper.SqlSmallDateTimeMin
        Dim dtEnd As New Date(1900, 1, 1, 23, 59, 0)

        'Loop through dates available
        While Not bEnd
            'Add to collection
            arrNote.Add(dtTmp.ToShortTimeString())

            'Add 15 minutes
            dtTmp = dtTmp.AddMinutes(15)

            'Check for end
            If dtTmp > dtEnd Then
                bEnd = True
            End If
        End While

        'Bind combo box
        cboTime1.DataSource = arrNote
        ' Each combo gets its own copy because combos bound to the same list share one position,
        ' so picking a time in one would move the others.
        cboTime2.DataSource = arrNote.Clone()
        cboTime3.DataSource = arrNote.Clone()
    End Sub

    Public ReadOnly Property ClientOption() As cClientOptionDR
        Get
            Return m_oClientOption
        End Get
    End Property

    Private Sub LoadValues()
        If Not m_oClientOption Is Nothing Then
            chkEnable1.Checked = m_oClientOption.WarmEnable1
            chkEnable2.Checked = m_oClientOption.WarmEnable2
            chkEnable3.Checked = m_oClientOption.WarmEnable3

            cboTime1.Text = m_oClientOption.WarmTime1.ToShortTimeString()
            cboTime2.Text = m_oClientOption.WarmTime2.ToShortTimeString()
            cboTime3.Text = m_oClientOption.WarmTime3.ToShortTimeString()
        End If
    End Sub

    Private Sub SetupDisplay()
        Text = m_oClientData.LangResource.GetTextC(416)

        lblHeader.Text = m_oClientData.LangResource.GetTextC(421)
        lblFeature.Text = m_oClientData.LangResource.GetTextC(419)
        chkEnable1.Text = m_oClientData.LangResource.GetTextC(418)
        chkEnable2.Text = m_oClientData.LangResource.GetTextC(418)
        chkEnable3.Text = m_oClientData.LangResource.GetTextC(418)
        grpFirst.Text = m_oClientData.LangResource.GetTextC(420)
        grpSecond.Text = m_oClientData.LangResource.GetTextC(424)
        grpThrid.Text = m_oClientData.LangResource.GetTextC(425)
        btnOK.Text = m_oClientData.LangResource.GetTextC(2812)

        btnOK.Enabled = True
        grpFirst.Enabled = True
        grpSecond.Enabled = True
        grpThrid.Enabled = True
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        ' An FC250 device just closes the dialog, with no checks and no save.
        If TypeOf m_oDevice Is FC250 Then
            Hide()
            Exit Sub
        End If

        Try
            Dim bError As Boolean = False

            'Make sure warmups are in the right order
            If chkEnable3.Checked Then
                If chkEnable1.Checked = False OrElse chkEnable2.Checked = False Then
                    MsgBox(m_oClientData.LangResource.GetTextC(2815), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(2611))
                    bError = True
                ElseIf DateDiff(DateInterval.Hour, CDate("1/1/1900 " & cboTime1.Text), CDate("1/1/1900 " & cboTime2.Text)) < 4 Then
                    MsgBox(m_oClientData.LangResource.GetTextC(2816), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(2611))
                    bError = True
                ElseIf DateDiff(DateInterval.Hour, CDate("1/1/1900 " & cboTime2.Text), CDate("1/1/1900 " & cboTime3.Text)) < 4 Then
                    MsgBox(m_oClientData.LangResource.GetTextC(2817), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(2611))
                    bError = True
                End If
            ElseIf chkEnable2.Checked Then
                If chkEnable1.Checked = False Then
                    MsgBox(m_oClientData.LangResource.GetTextC(2818), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(2611))
                    bError = True
                ElseIf DateDiff(DateInterval.Hour, CDate("1/1/1900 " & cboTime1.Text), CDate("1/1/1900 " & cboTime2.Text)) < 4 Then
                    MsgBox(m_oClientData.LangResource.GetTextC(2816), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(2611))
                    bError = True
                End If
            End If

            If bError = False Then
                ' Save 
                m_oClientOption.WarmEnable1 = chkEnable1.Checked
                m_oClientOption.WarmEnable2 = chkEnable2.Checked
                m_oClientOption.WarmEnable3 = chkEnable3.Checked
                ' All three times are saved even for disabled warmups, each anchored to 1900-01-01
                ' so only the time of day counts.
                m_oClientOption.WarmTime1 = CDate("1/1/1900 " & cboTime1.Text)
                m_oClientOption.WarmTime2 = CDate("1/1/1900 " & cboTime2.Text)
                m_oClientOption.WarmTime3 = CDate("1/1/1900 " & cboTime3.Text)

                If m_bAllowSave Then
                    ' Without AllowSave, the caller reads the edited values through ClientOption,
                    ' because they are stored on the same object.
                    m_oDevice.UploadClientOptions(m_oClientOption)
                End If


                ' Hidden rather than closed, so the instance and its ClientOption stay readable to
                ' the caller.
                Hide()
            End If
        Catch ex As Exception
            ' Failures here, such as time text that can't be parsed, are logged and the dialog
            ' stays open.
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Public Sub New(fMainForm As fMain, oClientData As IClientData, oClientOption As cClientOptionDR, oInterlock As Device)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_oClientOption = oClientOption
        m_oDevice = oInterlock
    End Sub

End Class
