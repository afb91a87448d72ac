' A Windows form for recording a newly opened solution bottle: it fills in defaults on load,
' narrows the manufacturer choices by standard type, and saves the entry. On load it localizes the
' labels, shows the solution value from the current location record (or from the general settings
' when there is no record), and loads manufacturers from the web service when online or from local
' client data otherwise. Saving builds a solution object from the fields and sends it to the web
' service when online. When offline, or when the online call throws, it validates the object and
' queues it in the manifest instead. The general settings are updated and the form hidden only
' when no error text was collected.
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusResource
Imports PlusBusiCommon
Imports PlusCommon
Imports System.Text
Imports Newtonsoft.Json

Public Class fSolution
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData

    ''' <summary>
    ''' Full manufacturer list. It stays Nothing if the online fetch throws or returns an empty
    ''' list, and the combo then gets no data source.
    ''' </summary>
    Private m_oSolutionManufacturerList As List(Of cSolutionManufacturerDR)

    Private Sub butSave_Click(sender As Object, e As EventArgs) Handles butSave.Click
        Try
            Me.SaveSolution()
        Catch oEx As Exception
            m_oClientData.LogException(oEx, False)
        End Try
    End Sub

    Private Sub fSolution_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oLocDR As cLocationDR

        Try
            ' Places the form just under the main toolbar, for example a Bottom of 50 and a Height
            ' of 25 give a Top of 74.
            Me.Top = m_fMainForm.tsMain.Bottom + m_fMainForm.tsMain.Height - 1
            Me.Left = 2

            Me.SetupDisplay()
            ' When this changes the picker's value, the ValueChanged handler also sets the
            ' expiration date.
            Me.dtManufactureDate.Value = Now.ToShortDateString()

            oLocDR = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur)

            If oLocDR Is Nothing Then
                Me.txtSolutionValue.Text = m_oClientData.SettingsGeneral.SolutionValue.ToString()
            Else
                Me.txtSolutionValue.Text = oLocDR.SolutionValue.ToString()
            End If

            ' The value comes from the location or general settings, so the user cannot edit it.
            Me.txtSolutionValue.ReadOnly = True

            If m_oClientData.OnlineCheck Then
                Try
                    Dim oSolutionManufacturerList As List(Of cSolutionManufacturerDR) = JsonConvert.DeserializeObject(Of List(Of cSolutionManufacturerDR))(m_oClientData.LSWebService.GetSolutionManufacturers)

                    If Not oSolutionManufacturerList Is Nothing AndAlso oSolutionManufacturerList.Count > 0 Then
                        m_oSolutionManufacturerList = oSolutionManufacturerList
                    End If
                Catch oEx As Exception
                    m_oClientData.LogException(oEx, False)
                End Try
            Else
                m_oSolutionManufacturerList = m_oClientData.GetSolutionManufacturers
            End If

            Me.SetSolutionManufacturers(m_oSolutionManufacturerList)
        Catch oEx As Exception
            m_oClientData.LogException(oEx, False)
        End Try
    End Sub

    Private Sub dtManufactureDate_ValueChanged(sender As Object, e As EventArgs) Handles dtManufactureDate.ValueChanged
        Try
            ' Expiration is always two years after manufacture, on the same day and month, except
            ' that 29 February maps to 28 February in a non-leap year.
            dtExpirationDate.Value = dtManufactureDate.Value.AddYears(2)
        Catch oEx As Exception
            m_oClientData.LogException(oEx, False)
        End Try
    End Sub

    Private Sub SaveSolution()
        Dim oSettingsGen As cSettingsGeneral
        Dim oSettingsLoc As cSettingsLocation
        Dim oSolution As PlusBusi.cSolution
        Dim sbError As StringBuilder

        oSettingsGen = m_oClientData.SettingsGeneral
        oSettingsLoc = m_oClientData.GetSettingsLocationCur()

        ' Timestamp and location come from the settings, and the remaining fields come straight
        ' from the controls.
        oSolution = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cSolution)(m_oClientData.GetJurInfo, Nothing)
        oSolution.LocationID = oSettingsGen.LocationID
        oSolution.PCID = oSettingsLoc.PCID
        oSolution.OpenDT = Now

        oSolution.ManufactureDate = Me.dtManufactureDate.Value
        oSolution.ExpirationDate = Me.dtExpirationDate.Value
        oSolution.Manufacturer = cbxManufacturer.Text
        oSolution.ProductCode = cbxStandardUsed.Text
        oSolution.LotNumber = Me.txtLotNumber.Text
        oSolution.BottleNumber = Me.txtBottleNumber.Text
        oSolution.SolutionValue = Me.txtSolutionValue.Text

        sbError = New StringBuilder

        If m_oClientData.IsOnline Then
            Try
                ' Validation messages returned by the save are collected. The server's active
                ' solution ID is then read back and stored in the settings so later steps can
                ' refer to it.
                Dim oErrList As List(Of cValidationError) = cObject.FromSerialList(Of cValidationError)(m_oClientData.LSWebService.IID_SaveSolution(m_oClientData.DataWebSession, oSolution.ToJSON, m_oClientData.GetJurisdictionID))
                sbError.Append(cValidationError.ToStringCollection(oErrList, vbNewLine))
                oSolution.SolutionID = m_oClientData.LSWebService.GetActiveSolutionByLocationID_PCID(m_oClientData.DataWebSession, CInt(oSolution.LocationID), CInt(oSolution.PCID), m_oClientData.LoginDR.WebUserID)
                m_oClientData.SettingsGeneral.SolutionID = oSolution.SolutionID
                m_oClientData.SettingsGeneral.SaveSettingsGen()
            Catch
                m_oClientData.SetOnlineStateOff()
            End Try
        End If

        If Not m_oClientData.IsOnline Then
            Dim oPropList As List(Of String) = New List(Of String)
            ' The property list names only SolutionID, which is never assigned on this path.
            oPropList.Add("SolutionID")

            Dim oErrList As List(Of cValidationError) = oSolution.ValidateSolution(oPropList)

            If oErrList.Count > 0 Then
                sbError.Append(cValidationError.ToStringCollection(oErrList, vbNewLine))
            Else
                ' The solution is queued in the manifest only when validation passes.
                m_oClientData.GetManifestWork.SaveManifestObject(PlusBusi.ManifestItemType.Solution, oSolution)
            End If
        End If

        ' Any message from either path keeps the form open and shows the errors instead of saving
        ' the settings.
        If sbError.Length > 0 Then
            MsgBox(sbError.ToString, MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ManifestErrors))
        Else
            ' A new bottle restarts the blow count at zero and replaces the stored solution
            ' details.
            oSettingsGen.SolutionBlows = 0
            oSettingsGen.SolutionOpenDT = oSolution.OpenDT
            oSettingsGen.SolutionValue = oSolution.SolutionValue
            oSettingsGen.SolutionID = oSolution.SolutionID
            oSettingsGen.SolutionManufacturer = oSolution.Manufacturer
            oSettingsGen.StandardUsed = oSolution.ProductCode()
            oSettingsGen.SolutionExpiryDT = oSolution.ExpirationDate
            oSettingsGen.SaveSettingsGen()
            Me.Hide()
        End If
    End Sub

    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Solution)
        Me.GroupBox1.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SolutionDetails)
        Me.lblBottleNum.Text = m_oClientData.LangResource.GetTextC(ResTextClient.BottleNumber)
        Me.lblExpirationDate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SolutionExpiryDT)
        Me.lblLotNum.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LotNumber)
        Me.lblManu.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Manufacturer)
        Me.lblManufactureDate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ManufactureDate)
        Me.lblStandardUsed.Text = m_oClientData.LangResource.GetTextC(ResTextClient.StandardUsed)
        Me.lblSolValue.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SolutionValue)
        Me.butSave.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Save)
    End Sub

    ''' <summary>
    ''' Load relies on both references, so they must be set before the form is shown.
    ''' </summary>
    Public Sub New(fMainForm As fMain, oClientData As IClientData)
        Me.InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
    End Sub

    ''' <summary>
    ''' Filtering matches the exact texts "Dry Gas" and "Wet Bath". Any other text, or a Nothing
    ''' master list, binds an empty list.
    ''' </summary>
    Private Sub cbxStandardUsed_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxStandardUsed.SelectedIndexChanged
        Dim oFilteredSolutionManufacturers As List(Of cSolutionManufacturerDR) = New List(Of cSolutionManufacturerDR)

        If m_oSolutionManufacturerList IsNot Nothing Then
            For Each oManufacturer In m_oSolutionManufacturerList
                If cbxStandardUsed.Text = "Dry Gas" AndAlso oManufacturer.DryGas Then
                    oFilteredSolutionManufacturers.Add(oManufacturer)
                ElseIf cbxStandardUsed.Text = "Wet Bath" AndAlso oManufacturer.WetBath Then
                    oFilteredSolutionManufacturers.Add(oManufacturer)
                End If
            Next
        End If

        Me.SetSolutionManufacturers(oFilteredSolutionManufacturers)
    End Sub

    ''' <summary>
    ''' Clearing the selection after binding means no manufacturer is preselected. Saving reads the
    ''' combo's Text, not its ValueMember ID.
    ''' </summary>
    Private Sub SetSolutionManufacturers(oSolutionManufacturers As List(Of cSolutionManufacturerDR))
        cbxManufacturer.DataSource = oSolutionManufacturers
        cbxManufacturer.DisplayMember = "ManufacturerName"
        cbxManufacturer.ValueMember = "SolutionManufacturerID"
        cbxManufacturer.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Unlike a successful save, which only hides the form, cancel closes it and saves nothing.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
