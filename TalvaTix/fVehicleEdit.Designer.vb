<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fVehicleEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fVehicleEdit))
        Me.lblMake = New System.Windows.Forms.Label
        Me.cbMakeID = New System.Windows.Forms.ComboBox
        Me.lblYear = New System.Windows.Forms.Label
        Me.txtYear = New System.Windows.Forms.TextBox
        Me.txtModel = New System.Windows.Forms.TextBox
        Me.lblModel = New System.Windows.Forms.Label
        Me.txtColor = New System.Windows.Forms.TextBox
        Me.lblColor = New System.Windows.Forms.Label
        Me.txtVIN = New System.Windows.Forms.TextBox
        Me.lblVIN = New System.Windows.Forms.Label
        Me.txtOdometer = New System.Windows.Forms.TextBox
        Me.lblOdometer = New System.Windows.Forms.Label
        Me.txtRegisteredTo = New System.Windows.Forms.TextBox
        Me.lblRegisteredTo = New System.Windows.Forms.Label
        Me.txtLicPlate = New System.Windows.Forms.TextBox
        Me.lblLicPlate = New System.Windows.Forms.Label
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblPlateState = New System.Windows.Forms.Label
        Me.grpVehicle = New System.Windows.Forms.GroupBox
        Me.txtVoltRunLevel = New System.Windows.Forms.TextBox
        Me.lblVoltRunLevel = New System.Windows.Forms.Label
        Me.txtVoltRunRise = New System.Windows.Forms.TextBox
        Me.lblVoltRunRise = New System.Windows.Forms.Label
        Me.txtIdentifier = New System.Windows.Forms.TextBox
        Me.lblIdentifier = New System.Windows.Forms.Label
        Me.txtMinTachFreq = New System.Windows.Forms.TextBox
        Me.lblMinTachFreq = New System.Windows.Forms.Label
        Me.cbEngineRun = New System.Windows.Forms.ComboBox
        Me.lblEngineRun = New System.Windows.Forms.Label
        Me.cbPlateState = New System.Windows.Forms.ComboBox
        Me.butCancel = New System.Windows.Forms.Button
        Me.butSave = New System.Windows.Forms.Button
        Me.cbClient = New System.Windows.Forms.ComboBox
        Me.lblClient = New System.Windows.Forms.Label
        Me.grpAddress = New System.Windows.Forms.GroupBox
        Me.lblPhone = New System.Windows.Forms.Label
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.cbCountryID = New System.Windows.Forms.ComboBox
        Me.lblCountry = New System.Windows.Forms.Label
        Me.lblZip = New System.Windows.Forms.Label
        Me.txtZip = New System.Windows.Forms.TextBox
        Me.cbState = New System.Windows.Forms.ComboBox
        Me.lblState = New System.Windows.Forms.Label
        Me.lblCity = New System.Windows.Forms.Label
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.txtAddress2 = New System.Windows.Forms.TextBox
        Me.lblAddress2 = New System.Windows.Forms.Label
        Me.txtAddress1 = New System.Windows.Forms.TextBox
        Me.lblAddress1 = New System.Windows.Forms.Label
        Me.grpVehicle.SuspendLayout()
        Me.grpAddress.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMake
        '
        Me.lblMake.AutoSize = True
        Me.lblMake.Location = New System.Drawing.Point(25, 18)
        Me.lblMake.Name = "lblMake"
        Me.lblMake.Size = New System.Drawing.Size(34, 13)
        Me.lblMake.TabIndex = 0
        Me.lblMake.Text = "Make"
        '
        'cbMakeID
        '
        Me.cbMakeID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMakeID.FormattingEnabled = True
        Me.cbMakeID.Location = New System.Drawing.Point(28, 33)
        Me.cbMakeID.Name = "cbMakeID"
        Me.cbMakeID.Size = New System.Drawing.Size(121, 21)
        Me.cbMakeID.TabIndex = 1
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Location = New System.Drawing.Point(176, 18)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(29, 13)
        Me.lblYear.TabIndex = 2
        Me.lblYear.Text = "Year"
        '
        'txtYear
        '
        Me.txtYear.Location = New System.Drawing.Point(179, 33)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(100, 20)
        Me.txtYear.TabIndex = 2
        '
        'txtModel
        '
        Me.txtModel.Location = New System.Drawing.Point(28, 73)
        Me.txtModel.Name = "txtModel"
        Me.txtModel.Size = New System.Drawing.Size(100, 20)
        Me.txtModel.TabIndex = 3
        '
        'lblModel
        '
        Me.lblModel.AutoSize = True
        Me.lblModel.Location = New System.Drawing.Point(25, 58)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(36, 13)
        Me.lblModel.TabIndex = 4
        Me.lblModel.Text = "Model"
        '
        'txtColor
        '
        Me.txtColor.Location = New System.Drawing.Point(179, 73)
        Me.txtColor.Name = "txtColor"
        Me.txtColor.Size = New System.Drawing.Size(100, 20)
        Me.txtColor.TabIndex = 4
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(176, 58)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(31, 13)
        Me.lblColor.TabIndex = 6
        Me.lblColor.Text = "Color"
        '
        'txtVIN
        '
        Me.txtVIN.Location = New System.Drawing.Point(179, 113)
        Me.txtVIN.Name = "txtVIN"
        Me.txtVIN.Size = New System.Drawing.Size(100, 20)
        Me.txtVIN.TabIndex = 6
        '
        'lblVIN
        '
        Me.lblVIN.AutoSize = True
        Me.lblVIN.Location = New System.Drawing.Point(176, 98)
        Me.lblVIN.Name = "lblVIN"
        Me.lblVIN.Size = New System.Drawing.Size(25, 13)
        Me.lblVIN.TabIndex = 10
        Me.lblVIN.Text = "VIN"
        '
        'txtOdometer
        '
        Me.txtOdometer.Location = New System.Drawing.Point(28, 113)
        Me.txtOdometer.Name = "txtOdometer"
        Me.txtOdometer.Size = New System.Drawing.Size(100, 20)
        Me.txtOdometer.TabIndex = 5
        '
        'lblOdometer
        '
        Me.lblOdometer.AutoSize = True
        Me.lblOdometer.Location = New System.Drawing.Point(26, 98)
        Me.lblOdometer.Name = "lblOdometer"
        Me.lblOdometer.Size = New System.Drawing.Size(53, 13)
        Me.lblOdometer.TabIndex = 8
        Me.lblOdometer.Text = "Odometer"
        '
        'txtRegisteredTo
        '
        Me.txtRegisteredTo.Location = New System.Drawing.Point(179, 153)
        Me.txtRegisteredTo.Name = "txtRegisteredTo"
        Me.txtRegisteredTo.Size = New System.Drawing.Size(147, 20)
        Me.txtRegisteredTo.TabIndex = 8
        '
        'lblRegisteredTo
        '
        Me.lblRegisteredTo.AutoSize = True
        Me.lblRegisteredTo.Location = New System.Drawing.Point(176, 138)
        Me.lblRegisteredTo.Name = "lblRegisteredTo"
        Me.lblRegisteredTo.Size = New System.Drawing.Size(115, 13)
        Me.lblRegisteredTo.TabIndex = 14
        Me.lblRegisteredTo.Text = "Vehicle Registered To:"
        '
        'txtLicPlate
        '
        Me.txtLicPlate.Location = New System.Drawing.Point(28, 153)
        Me.txtLicPlate.Name = "txtLicPlate"
        Me.txtLicPlate.Size = New System.Drawing.Size(100, 20)
        Me.txtLicPlate.TabIndex = 7
        '
        'lblLicPlate
        '
        Me.lblLicPlate.AutoSize = True
        Me.lblLicPlate.Location = New System.Drawing.Point(26, 138)
        Me.lblLicPlate.Name = "lblLicPlate"
        Me.lblLicPlate.Size = New System.Drawing.Size(74, 13)
        Me.lblLicPlate.TabIndex = 12
        Me.lblLicPlate.Text = "License Plate:"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(179, 193)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(147, 20)
        Me.txtTitle.TabIndex = 10
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(176, 178)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(70, 13)
        Me.lblTitle.TabIndex = 18
        Me.lblTitle.Text = "Title Number:"
        '
        'lblPlateState
        '
        Me.lblPlateState.AutoSize = True
        Me.lblPlateState.Location = New System.Drawing.Point(25, 178)
        Me.lblPlateState.Name = "lblPlateState"
        Me.lblPlateState.Size = New System.Drawing.Size(98, 13)
        Me.lblPlateState.TabIndex = 16
        Me.lblPlateState.Text = "Plate Issuing State:"
        '
        'grpVehicle
        '
        Me.grpVehicle.Controls.Add(Me.txtVoltRunLevel)
        Me.grpVehicle.Controls.Add(Me.lblVoltRunLevel)
        Me.grpVehicle.Controls.Add(Me.txtVoltRunRise)
        Me.grpVehicle.Controls.Add(Me.lblVoltRunRise)
        Me.grpVehicle.Controls.Add(Me.txtIdentifier)
        Me.grpVehicle.Controls.Add(Me.lblIdentifier)
        Me.grpVehicle.Controls.Add(Me.txtMinTachFreq)
        Me.grpVehicle.Controls.Add(Me.lblMinTachFreq)
        Me.grpVehicle.Controls.Add(Me.cbEngineRun)
        Me.grpVehicle.Controls.Add(Me.lblEngineRun)
        Me.grpVehicle.Controls.Add(Me.cbPlateState)
        Me.grpVehicle.Controls.Add(Me.cbMakeID)
        Me.grpVehicle.Controls.Add(Me.lblMake)
        Me.grpVehicle.Controls.Add(Me.txtTitle)
        Me.grpVehicle.Controls.Add(Me.lblYear)
        Me.grpVehicle.Controls.Add(Me.lblTitle)
        Me.grpVehicle.Controls.Add(Me.txtYear)
        Me.grpVehicle.Controls.Add(Me.lblPlateState)
        Me.grpVehicle.Controls.Add(Me.lblModel)
        Me.grpVehicle.Controls.Add(Me.txtRegisteredTo)
        Me.grpVehicle.Controls.Add(Me.txtModel)
        Me.grpVehicle.Controls.Add(Me.lblRegisteredTo)
        Me.grpVehicle.Controls.Add(Me.lblColor)
        Me.grpVehicle.Controls.Add(Me.txtLicPlate)
        Me.grpVehicle.Controls.Add(Me.txtColor)
        Me.grpVehicle.Controls.Add(Me.lblLicPlate)
        Me.grpVehicle.Controls.Add(Me.lblOdometer)
        Me.grpVehicle.Controls.Add(Me.txtVIN)
        Me.grpVehicle.Controls.Add(Me.txtOdometer)
        Me.grpVehicle.Controls.Add(Me.lblVIN)
        Me.grpVehicle.Location = New System.Drawing.Point(13, 48)
        Me.grpVehicle.Name = "grpVehicle"
        Me.grpVehicle.Size = New System.Drawing.Size(354, 310)
        Me.grpVehicle.TabIndex = 20
        Me.grpVehicle.TabStop = False
        Me.grpVehicle.Text = "Vehicle"
        '
        'txtVoltRunLevel
        '
        Me.txtVoltRunLevel.Location = New System.Drawing.Point(253, 282)
        Me.txtVoltRunLevel.Name = "txtVoltRunLevel"
        Me.txtVoltRunLevel.ReadOnly = True
        Me.txtVoltRunLevel.Size = New System.Drawing.Size(47, 20)
        Me.txtVoltRunLevel.TabIndex = 27
        '
        'lblVoltRunLevel
        '
        Me.lblVoltRunLevel.AutoSize = True
        Me.lblVoltRunLevel.Location = New System.Drawing.Point(250, 267)
        Me.lblVoltRunLevel.Name = "lblVoltRunLevel"
        Me.lblVoltRunLevel.Size = New System.Drawing.Size(98, 13)
        Me.lblVoltRunLevel.TabIndex = 28
        Me.lblVoltRunLevel.Text = "Voltage Run Level:"
        '
        'txtVoltRunRise
        '
        Me.txtVoltRunRise.Location = New System.Drawing.Point(158, 282)
        Me.txtVoltRunRise.Name = "txtVoltRunRise"
        Me.txtVoltRunRise.ReadOnly = True
        Me.txtVoltRunRise.Size = New System.Drawing.Size(47, 20)
        Me.txtVoltRunRise.TabIndex = 25
        '
        'lblVoltRunRise
        '
        Me.lblVoltRunRise.AutoSize = True
        Me.lblVoltRunRise.Location = New System.Drawing.Point(155, 267)
        Me.lblVoltRunRise.Name = "lblVoltRunRise"
        Me.lblVoltRunRise.Size = New System.Drawing.Size(93, 13)
        Me.lblVoltRunRise.TabIndex = 26
        Me.lblVoltRunRise.Text = "Voltage Run Rise:"
        '
        'txtIdentifier
        '
        Me.txtIdentifier.Location = New System.Drawing.Point(29, 281)
        Me.txtIdentifier.Name = "txtIdentifier"
        Me.txtIdentifier.Size = New System.Drawing.Size(110, 20)
        Me.txtIdentifier.TabIndex = 23
        '
        'lblIdentifier
        '
        Me.lblIdentifier.AutoSize = True
        Me.lblIdentifier.Location = New System.Drawing.Point(26, 267)
        Me.lblIdentifier.Name = "lblIdentifier"
        Me.lblIdentifier.Size = New System.Drawing.Size(50, 13)
        Me.lblIdentifier.TabIndex = 24
        Me.lblIdentifier.Text = "Identifier:"
        '
        'txtMinTachFreq
        '
        Me.txtMinTachFreq.Location = New System.Drawing.Point(179, 240)
        Me.txtMinTachFreq.Name = "txtMinTachFreq"
        Me.txtMinTachFreq.ReadOnly = True
        Me.txtMinTachFreq.Size = New System.Drawing.Size(47, 20)
        Me.txtMinTachFreq.TabIndex = 12
        '
        'lblMinTachFreq
        '
        Me.lblMinTachFreq.AutoSize = True
        Me.lblMinTachFreq.Location = New System.Drawing.Point(176, 225)
        Me.lblMinTachFreq.Name = "lblMinTachFreq"
        Me.lblMinTachFreq.Size = New System.Drawing.Size(79, 13)
        Me.lblMinTachFreq.TabIndex = 22
        Me.lblMinTachFreq.Text = "Minimum Tach:"
        '
        'cbEngineRun
        '
        Me.cbEngineRun.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEngineRun.FormattingEnabled = True
        Me.cbEngineRun.Location = New System.Drawing.Point(28, 240)
        Me.cbEngineRun.Name = "cbEngineRun"
        Me.cbEngineRun.Size = New System.Drawing.Size(121, 21)
        Me.cbEngineRun.TabIndex = 11
        '
        'lblEngineRun
        '
        Me.lblEngineRun.AutoSize = True
        Me.lblEngineRun.Location = New System.Drawing.Point(25, 225)
        Me.lblEngineRun.Name = "lblEngineRun"
        Me.lblEngineRun.Size = New System.Drawing.Size(93, 13)
        Me.lblEngineRun.TabIndex = 20
        Me.lblEngineRun.Text = "Engine Run Type:"
        '
        'cbPlateState
        '
        Me.cbPlateState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlateState.FormattingEnabled = True
        Me.cbPlateState.Location = New System.Drawing.Point(28, 193)
        Me.cbPlateState.Name = "cbPlateState"
        Me.cbPlateState.Size = New System.Drawing.Size(121, 21)
        Me.cbPlateState.TabIndex = 9
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(194, 570)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 21
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butSave
        '
        Me.butSave.Location = New System.Drawing.Point(89, 570)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(75, 23)
        Me.butSave.TabIndex = 20
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'cbClient
        '
        Me.cbClient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClient.FormattingEnabled = True
        Me.cbClient.Location = New System.Drawing.Point(97, 12)
        Me.cbClient.Name = "cbClient"
        Me.cbClient.Size = New System.Drawing.Size(270, 21)
        Me.cbClient.TabIndex = 0
        Me.cbClient.Visible = False
        '
        'lblClient
        '
        Me.lblClient.Location = New System.Drawing.Point(12, 15)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(79, 18)
        Me.lblClient.TabIndex = 22
        Me.lblClient.Text = "Select a Client"
        Me.lblClient.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblClient.Visible = False
        '
        'grpAddress
        '
        Me.grpAddress.Controls.Add(Me.lblPhone)
        Me.grpAddress.Controls.Add(Me.txtPhone)
        Me.grpAddress.Controls.Add(Me.cbCountryID)
        Me.grpAddress.Controls.Add(Me.lblCountry)
        Me.grpAddress.Controls.Add(Me.lblZip)
        Me.grpAddress.Controls.Add(Me.txtZip)
        Me.grpAddress.Controls.Add(Me.cbState)
        Me.grpAddress.Controls.Add(Me.lblState)
        Me.grpAddress.Controls.Add(Me.lblCity)
        Me.grpAddress.Controls.Add(Me.txtCity)
        Me.grpAddress.Controls.Add(Me.txtAddress2)
        Me.grpAddress.Controls.Add(Me.lblAddress2)
        Me.grpAddress.Controls.Add(Me.txtAddress1)
        Me.grpAddress.Controls.Add(Me.lblAddress1)
        Me.grpAddress.Location = New System.Drawing.Point(15, 364)
        Me.grpAddress.Name = "grpAddress"
        Me.grpAddress.Size = New System.Drawing.Size(354, 190)
        Me.grpAddress.TabIndex = 23
        Me.grpAddress.TabStop = False
        Me.grpAddress.Text = "Address"
        '
        'lblPhone
        '
        Me.lblPhone.AutoSize = True
        Me.lblPhone.Location = New System.Drawing.Point(111, 18)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(38, 13)
        Me.lblPhone.TabIndex = 40
        Me.lblPhone.Text = "Phone"
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(114, 35)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(132, 20)
        Me.txtPhone.TabIndex = 14
        '
        'cbCountryID
        '
        Me.cbCountryID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCountryID.FormattingEnabled = True
        Me.cbCountryID.Location = New System.Drawing.Point(20, 34)
        Me.cbCountryID.Name = "cbCountryID"
        Me.cbCountryID.Size = New System.Drawing.Size(79, 21)
        Me.cbCountryID.TabIndex = 13
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Location = New System.Drawing.Point(17, 17)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(43, 13)
        Me.lblCountry.TabIndex = 37
        Me.lblCountry.Text = "Country"
        '
        'lblZip
        '
        Me.lblZip.AutoSize = True
        Me.lblZip.Location = New System.Drawing.Point(252, 142)
        Me.lblZip.Name = "lblZip"
        Me.lblZip.Size = New System.Drawing.Size(22, 13)
        Me.lblZip.TabIndex = 36
        Me.lblZip.Text = "Zip"
        '
        'txtZip
        '
        Me.txtZip.Location = New System.Drawing.Point(255, 159)
        Me.txtZip.Name = "txtZip"
        Me.txtZip.Size = New System.Drawing.Size(82, 20)
        Me.txtZip.TabIndex = 19
        '
        'cbState
        '
        Me.cbState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbState.FormattingEnabled = True
        Me.cbState.Location = New System.Drawing.Point(128, 159)
        Me.cbState.Name = "cbState"
        Me.cbState.Size = New System.Drawing.Size(121, 21)
        Me.cbState.TabIndex = 18
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(125, 142)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(32, 13)
        Me.lblState.TabIndex = 31
        Me.lblState.Text = "State"
        '
        'lblCity
        '
        Me.lblCity.AutoSize = True
        Me.lblCity.Location = New System.Drawing.Point(17, 142)
        Me.lblCity.Name = "lblCity"
        Me.lblCity.Size = New System.Drawing.Size(24, 13)
        Me.lblCity.TabIndex = 34
        Me.lblCity.Text = "City"
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(20, 159)
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(100, 20)
        Me.txtCity.TabIndex = 17
        '
        'txtAddress2
        '
        Me.txtAddress2.Location = New System.Drawing.Point(20, 117)
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(271, 20)
        Me.txtAddress2.TabIndex = 16
        '
        'lblAddress2
        '
        Me.lblAddress2.AutoSize = True
        Me.lblAddress2.Location = New System.Drawing.Point(17, 100)
        Me.lblAddress2.Name = "lblAddress2"
        Me.lblAddress2.Size = New System.Drawing.Size(77, 13)
        Me.lblAddress2.TabIndex = 30
        Me.lblAddress2.Text = "Address Line 2"
        '
        'txtAddress1
        '
        Me.txtAddress1.Location = New System.Drawing.Point(20, 76)
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(271, 20)
        Me.txtAddress1.TabIndex = 15
        '
        'lblAddress1
        '
        Me.lblAddress1.AutoSize = True
        Me.lblAddress1.Location = New System.Drawing.Point(17, 59)
        Me.lblAddress1.Name = "lblAddress1"
        Me.lblAddress1.Size = New System.Drawing.Size(45, 13)
        Me.lblAddress1.TabIndex = 28
        Me.lblAddress1.Text = "Address"
        '
        'fVehicleEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(377, 608)
        Me.Controls.Add(Me.grpAddress)
        Me.Controls.Add(Me.lblClient)
        Me.Controls.Add(Me.cbClient)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.grpVehicle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fVehicleEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Vehicle Offline Add"
        Me.grpVehicle.ResumeLayout(False)
        Me.grpVehicle.PerformLayout()
        Me.grpAddress.ResumeLayout(False)
        Me.grpAddress.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMake As System.Windows.Forms.Label
    Friend WithEvents cbMakeID As System.Windows.Forms.ComboBox
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Friend WithEvents txtModel As System.Windows.Forms.TextBox
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents txtColor As System.Windows.Forms.TextBox
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents txtVIN As System.Windows.Forms.TextBox
    Friend WithEvents lblVIN As System.Windows.Forms.Label
    Friend WithEvents txtOdometer As System.Windows.Forms.TextBox
    Friend WithEvents lblOdometer As System.Windows.Forms.Label
    Friend WithEvents txtRegisteredTo As System.Windows.Forms.TextBox
    Friend WithEvents lblRegisteredTo As System.Windows.Forms.Label
    Friend WithEvents txtLicPlate As System.Windows.Forms.TextBox
    Friend WithEvents lblLicPlate As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblPlateState As System.Windows.Forms.Label
    Friend WithEvents grpVehicle As System.Windows.Forms.GroupBox
    Friend WithEvents cbPlateState As System.Windows.Forms.ComboBox
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents cbClient As System.Windows.Forms.ComboBox
    Friend WithEvents lblClient As System.Windows.Forms.Label
    Friend WithEvents cbEngineRun As System.Windows.Forms.ComboBox
    Friend WithEvents lblEngineRun As System.Windows.Forms.Label
    Friend WithEvents txtMinTachFreq As System.Windows.Forms.TextBox
    Friend WithEvents lblMinTachFreq As System.Windows.Forms.Label
    Friend WithEvents grpAddress As System.Windows.Forms.GroupBox
    Friend WithEvents cbState As System.Windows.Forms.ComboBox
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents lblCity As System.Windows.Forms.Label
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress2 As System.Windows.Forms.Label
    Friend WithEvents lblAddress1 As System.Windows.Forms.Label
    Friend WithEvents lblZip As System.Windows.Forms.Label
    Friend WithEvents txtZip As System.Windows.Forms.TextBox
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents cbCountryID As System.Windows.Forms.ComboBox
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents txtIdentifier As System.Windows.Forms.TextBox
    Friend WithEvents lblIdentifier As System.Windows.Forms.Label
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents txtVoltRunLevel As System.Windows.Forms.TextBox
    Friend WithEvents lblVoltRunLevel As System.Windows.Forms.Label
    Friend WithEvents txtVoltRunRise As System.Windows.Forms.TextBox
    Friend WithEvents lblVoltRunRise As System.Windows.Forms.Label
End Class
