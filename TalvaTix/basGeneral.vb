' Provides shared helpers for the Windows Forms screens. They show a wait cursor, mark required
' captions with a "* " prefix, bind combo boxes to data and size their drop-downs to fit the
' longest item, and build data grid columns. The SetupField overloads load a value into a text
' box, masked box, check box, combo box or date picker, set its visibility and enabled state, and
' make an optional caption label match that visibility. For combo boxes, BindCombo is expected to
' run before SetupField, because selecting by value depends on ValueMember having been set.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports PlusClientData
Imports PlusResource
Imports PlusCommon
Imports System.IO
Imports Ionic.Zip
Imports System.Linq

Module basGeneral
    'General configuration file entries
    Public Const k_Cfg_UpdateURL As String = "UpdateURL"
    Public Const k_Cfg_SkipCalibration As String = "SkipCalibration"
    Public Const k_Cfg_ConfigMode As String = "ConfigMode"
    Public Const k_Cfg_WebServicesURL As String = "WebServicesURL"
    'Working directory constants
    Public Const k_Dir_RptInvoice As String = "invoice\"
    Public Const k_Dir_RptDocuments As String = "documents\"
    Public Const k_Dir_OfflineReports As String = "reports\"
    Public Const k_Dir_OfflineFirmware As String = "firmware\"
    Public Const k_bUserSessionTimeout As Long = 43200000
    Public Const k_iOfflineUploadInterval As Int16 = 15 ' Minutes
    Public Const k_iUpdateCheckInterval As Int16 = 60 ' Minutes
    Public Const k_iBlowsPerSolutionBottle As Int16 = 50 ' Rings on Solution Bottle
    Public Const k_iDaysPerSolutionBottle As Int16 = 7

    Public Const k_sQueryServiceID As String = "serviceid"
    Public Const k_sQueryAppointmentID As String = "appointmentid"

    Public Const k_sQueryFilePath As String = "path"

    ''' <summary>
    ''' Swaps the form cursor to the wait cursor or back to the default. DoEvents lets the new
    ''' cursor paint before long work on the UI thread blocks message processing.
    ''' </summary>
    Public Sub Showhourglass(ByRef fForm As Form, ByVal Show As Boolean)
        If Show Then
            fForm.Cursor = Cursors.WaitCursor
            Application.DoEvents()
        Else
            fForm.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Prefixes a caption with "* " when the field is required, so "Name" becomes "* Name".
    ''' Otherwise the text is returned unchanged.
    ''' </summary>
    Public Function RequiredString(ByVal bRequired As Boolean, ByVal sInString As String) As String

        If bRequired Then
            RequiredString = "* " & sInString
        Else
            RequiredString = sInString
        End If
    End Function

    'Bind a ComboBox (oList) to a collection IEnumerable (oDataSource) and set DisplayMember and ValueMember fields
    Public Sub BindCombo(ByVal oList As ComboBox, ByVal oDataSource As IEnumerable, ByVal sTextField As String, ByVal sValField As String, Optional ByVal bAdjustWidth As Boolean = False)
        ' DataSource is assigned before ValueMember and DisplayMember. With bAdjustWidth, the
        ' drop-down is widened after the items exist, since the width is measured from the bound
        ' items.
        oList.DataSource = oDataSource
        oList.ValueMember = sValField
        oList.DisplayMember = sTextField
        If bAdjustWidth Then
            'adjust DropDown width
            AdjustWidthComboBoxDropDown(oList)
        End If
    End Sub

    'adjust DropDown width
    Private Sub AdjustWidthComboBoxDropDown(ByVal sender As Object)
        ' Widens the drop-down list so the longest item text fits. It only grows the width and
        ' never shrinks it. Example: DropDownWidth 120, items measuring 95 and 150, and 12 items
        ' against MaxDropDownItems 8 with a 17-pixel scroll bar give 112 and 167, so the width
        ' becomes 167.
        Dim senderComboBox As ComboBox = DirectCast(sender, ComboBox)
        Dim width As Integer = senderComboBox.DropDownWidth
        Dim g As Graphics = senderComboBox.CreateGraphics()
        Dim font As Font = senderComboBox.Font
        ' Room for the vertical scroll bar is added only when the list has more items than the
        ' drop-down shows at once.
        Dim vertScrollBarWidth As Integer = If((senderComboBox.Items.Count > senderComboBox.MaxDropDownItems), SystemInformation.VerticalScrollBarWidth, 0)
        For Each obj As Object In CType(sender, ComboBox).Items
            Dim strTextItem As String = senderComboBox.GetItemText(obj)
            Dim newWidth As Integer = CInt(g.MeasureString(strTextItem, font).Width) + vertScrollBarWidth
            If width < newWidth Then
                width = newWidth
            End If
        Next
        ' The Graphics object from CreateGraphics holds a device context, so it is released as
        ' soon as measuring ends.
        g.Dispose()
        senderComboBox.DropDownWidth = width
    End Sub

    'Used for populating data to controls

    Public Sub SetupField(ByVal oValue As Object, _
                          ByVal txtField As TextBox, _
                          ByVal sFieldName_UNUSED As String, _
                          ByVal bVisible As Boolean, _
                          ByVal bEnabled As Boolean, _
                          Optional ByVal lblField As Label = Nothing, Optional ByVal bRequired As Boolean = False)

        ' A Nothing value leaves the box's existing text in place. Other values are shown as text
        ' produced by cFormatter.DisplayValue.
        If Not IsNothing(oValue) Then
            txtField.Text = cFormatter.DisplayValue(oValue, "", "", False)
        End If
        txtField.Visible = bVisible
        txtField.Enabled = bEnabled
        'Set label visibility to control visibility if passed
        If Not IsNothing(lblField) Then
            ' The label copies the control's Visible property after the control's own visibility
            ' has been set, so the two always match.
            lblField.Visible = txtField.Visible
            If bRequired Then
                ' The "* " prefix is added only to captions longer than two characters that do not
                ' already start with it. Repeated calls therefore never stack stars, and a caption
                ' like "ID" gets no prefix.
                If lblField.Text.Length > 2 Then
                    If lblField.Text.Substring(0, 2) <> "* " Then
                        lblField.Text = "* " & lblField.Text
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub SetupField(ByVal oValue As Object, _
                          ByVal txtField As MaskedTextBox, _
                          ByVal sFieldName_UNUSED As String, _
                          ByVal bVisible As Boolean, _
                          ByVal bEnabled As Boolean, _
                          Optional ByVal lblField As Label = Nothing, Optional ByVal bRequired As Boolean = False)
        ' Same flow as the TextBox overload. The formatted text is assigned to the masked box, so
        ' it must fit the mask.
        If Not IsNothing(oValue) Then
            txtField.Text = cFormatter.DisplayValue(oValue, "", "", False)
        End If
        txtField.Visible = bVisible
        txtField.Enabled = bEnabled
        'Set label visibility to control visibility if passed
        If Not IsNothing(lblField) Then
            lblField.Visible = txtField.Visible
            If bRequired Then
                If lblField.Text.Length > 2 Then
                    If lblField.Text.Substring(0, 2) <> "* " Then
                        lblField.Text = "* " & lblField.Text
                    End If
                End If
            End If
        End If
    End Sub
    Public Sub SetupField(ByVal oValue As Object, _
                          ByVal chkField As CheckBox, _
                          ByVal sFieldName_UNUSED As String, _
                          ByVal bVisible As Boolean, _
                          ByVal bEnabled As Boolean, _
                          Optional ByVal lblField As Label = Nothing, Optional ByVal bRequired As Boolean = False)

        If Not IsNothing(oValue) Then
            ' CBool converts the value, so any value that cannot be read as a Boolean throws here
            ' rather than leaving the box untouched.
            chkField.Checked = CBool(oValue)
        End If
        chkField.Visible = bVisible
        chkField.Enabled = bEnabled
        'Set label visibility to control visibility if passed
        If Not IsNothing(lblField) Then
            lblField.Visible = chkField.Visible
            If bRequired Then
                If lblField.Text.Length > 2 Then
                    If lblField.Text.Substring(0, 2) <> "* " Then
                        lblField.Text = "* " & lblField.Text
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub SetupField(ByVal oValue As Object, _
                          ByRef lstField As ComboBox, _
                          ByVal sFieldName_UNUSED As String, _
                          ByVal bVisible As Boolean, _
                          ByVal bEnabled As Boolean, _
                          Optional ByVal lblField As Label = Nothing, Optional ByVal bRequired As Boolean = False)
        If Not IsNothing(oValue) Then
            ' Selects the item whose ValueMember value equals oValue. Setting SelectedValue
            ' requires ValueMember to be set, as BindCombo does, and a value with no match clears
            ' the selection.
            lstField.SelectedValue = oValue
        End If
        lstField.Visible = bVisible
        lstField.Enabled = bEnabled
        'Set label visibility to control visibility if passed
        If Not IsNothing(lblField) Then
            lblField.Visible = lstField.Visible
            If bRequired Then
                If lblField.Text.Length > 2 Then
                    If lblField.Text.Substring(0, 2) <> "* " Then
                        lblField.Text = "* " & lblField.Text
                    End If
                End If
            End If
        End If
    End Sub


    Public Sub SetupField(ByVal oValue As Object, _
                          ByVal dtField As DateTimePicker, _
                          ByVal sFieldName_UNUSED As String, _
                          ByVal bVisible As Boolean, _
                          ByVal bEnabled As Boolean, _
                          Optional ByVal lblField As Label = Nothing, Optional ByVal bRequired As Boolean = False)

        ' A value counts as a date only when it is not Nothing and passes both cNull checks.
        ' Otherwise the picker shows the current time and is unchecked, which marks "no date" when
        ' the picker shows its check box.
        If Not IsNothing(oValue) AndAlso
            Not cNull.IsNullVal(oValue) AndAlso
            Not cNull.isNullValStr(CStr(oValue)) Then
            ' The formatted text is converted back with CDate, which parses using the current
            ' culture. The text from DisplayValue must therefore read as a date there, or this
            ' line throws.
            dtField.Value = CDate(cFormatter.DisplayValue(oValue, "", "", False))
            dtField.Checked = True
        Else
            dtField.Value = Now
            dtField.Checked = False
        End If
        dtField.Visible = bVisible
        dtField.Enabled = bEnabled
        'Set label visibility to control visibility if passed
        If Not IsNothing(lblField) Then
            lblField.Visible = dtField.Visible
            If bRequired Then
                If lblField.Text.Length > 2 Then
                    If lblField.Text.Substring(0, 2) <> "* " Then
                        lblField.Text = "* " & lblField.Text
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds a text column bound to the data property sItemName. bLocked makes it read-only, and
    ''' bResizeable maps onto the tri-state Resizable setting.
    ''' </summary>
    Public Function NewGridColumn(sItemName As String, _
                                  ByVal sColumnName As String, _
                                  ByVal sColumnHeaderText As String, _
                                  ByVal bLocked As Boolean, _
                                  ByVal bResizeable As Boolean, _
                                  Optional ByVal sFormat As String = "") As DataGridViewTextBoxColumn

        Dim oCol As DataGridViewTextBoxColumn

        oCol = New DataGridViewTextBoxColumn
        oCol.DataPropertyName = sItemName
        oCol.Name = sColumnName
        oCol.HeaderText = sColumnHeaderText
        oCol.ReadOnly = bLocked
        oCol.Resizable = If(bResizeable, DataGridViewTriState.True, DataGridViewTriState.False)
        ' Len of an empty string is 0, which converts to False, so the default cell format is
        ' kept. A format such as "N2" is applied to every cell of the column.
        If Len(sFormat) Then
            oCol.DefaultCellStyle.Format = sFormat
        End If
        Return oCol
    End Function

    ''' <summary>
    ''' Checkbox counterpart of NewGridColumn, with the same binding, read-only and resize rules but
    ''' no format string.
    ''' </summary>
    Public Function NewGridColumnCheckbox(sItemName As String, _
                                          ByVal sColumnName As String, _
                                          ByVal sColumnHeaderText As String, _
                                          ByVal bLocked As Boolean, _
                                          ByVal bResizeable As Boolean) As DataGridViewCheckBoxColumn

        Dim oCol As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()
        oCol.DataPropertyName = sItemName
        oCol.Name = sColumnName
        oCol.HeaderText = sColumnHeaderText
        oCol.ReadOnly = bLocked
        oCol.Resizable = If(bResizeable, DataGridViewTriState.True, DataGridViewTriState.False)
        Return oCol
    End Function

    Public Function NewGridColumnButton(sText As String, _
                                        ByVal sColumnName As String) As DataGridViewButtonColumn

        ' Unbound button column. UseColumnTextForButtonValue makes every row's button show sText
        ' instead of a cell value.
        Dim oCol As DataGridViewButtonColumn = New DataGridViewButtonColumn()
        oCol.Text = sText
        oCol.Name = sColumnName
        oCol.UseColumnTextForButtonValue = True
        Return oCol
    End Function

    'adjust DropDown width
    Public Sub AdjustWidthComboBox_DropDown(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Does the same width calculation as AdjustWidthComboBoxDropDown, but has an event-handler
        ' signature so it can be attached directly to a combo box's DropDown event and recompute
        ' the width each time the list opens.
        Dim senderComboBox As ComboBox = DirectCast(sender, ComboBox)
        Dim width As Integer = senderComboBox.DropDownWidth
        Dim g As Graphics = senderComboBox.CreateGraphics()
        Dim font As Font = senderComboBox.Font
        Dim vertScrollBarWidth As Integer = If((senderComboBox.Items.Count > senderComboBox.MaxDropDownItems), SystemInformation.VerticalScrollBarWidth, 0)
        For Each obj As Object In CType(sender, ComboBox).Items
            Dim strTextItem As String = senderComboBox.GetItemText(obj)
            Dim newWidth As Integer = CInt(g.MeasureString(strTextItem, font).Width) + vertScrollBarWidth
            If width < newWidth Then
                width = newWidth
            End If
        Next
        g.Dispose()
        senderComboBox.DropDownWidth = width
    End Sub

End Module
