' Fills the enrollment form's combo boxes from the lookup lists served by
' m_oClientData.GetDataStatic, covering client address, identity, fee, program, monitoring, promo,
' conviction region, language, discount and contact choices, plus vehicle plate state, make and
' engine choices. Most lists get an empty item inserted at index 0 before binding, so the combo
' can show no selection. Two steps depend on order: fee group options are refreshed from
' cbFeeGroupType, and the county list is filtered by cbConvictedState, so each must follow its
' combo's binding.
Imports PlusBusi
Imports PlusBusiCommon

Imports PlusClientData.ClientDataT
Imports PlusCommon

Imports PlusDeviceHandler
Imports PlusDomain

Imports UnifiedBusiness

Partial Public Class fClientEnroll
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Binds the client-section combos; m_iLocationID must already be set because the option
    ''' setting and promo lists are fetched for that location.
    ''' </summary>
    Private Sub BindClientDropDowns()
        Dim colCountry = Me.m_oClientData.GetDataStatic.GetCountryList()
        basGeneral.BindCombo(Me.cbBillCountry, colCountry.ToListDupe(), "Description", "Code", False)
        basGeneral.BindCombo(Me.cbHomeCountry, colCountry.ToListDupe(), "Description", "Code", False)

        Dim colState = Me.m_oClientData.GetDataStatic.GetStateList(CountryID.UnitedStates)
        ' The empty StateDO at the front lets billing and home state stay unselected; the same
        ' prepared list feeds both combos.
        colState.Insert(0, New PlusDomain.StateDO)
        basGeneral.BindCombo(Me.cbBillState, colState.ToListDupe(), "Name", "ShortName", True)
        basGeneral.BindCombo(Me.cbHomeState, colState.ToListDupe(), "Name", "ShortName", True)

        'PLUS-0827 11/2015
        colState = Me.m_oClientData.GetDataStatic.GetStateWithCountryList(CountryID.All)
        ' Issue state draws on states of all countries rather than only the United States, and its
        ' drop-down is widened afterwards to fit the longer entries.
        colState.Insert(0, New PlusDomain.StateDO)
        basGeneral.BindCombo(Me.cbIssueState, colState.ToListDupe(), "Name", "ShortName", True)
        'PLUS-0827 11/2015
        basGeneral.AdjustWidthComboBox_DropDown(Me.cbIssueState, Nothing)

        Dim colSex = Me.m_oClientData.GetDataStatic.GetSexListAll()
        colSex.Insert(0, New cTupleString)
        basGeneral.BindCombo(Me.cbSex, colSex.ToListDupe(), "Description", "ID", False)

        'PLUS-1933 PLUS-1013
        Dim colSuffix = Me.m_oClientData.GetDataStatic.GetNameSuffixList()
        ' The suffix blank row carries ID -1, unlike the default cTupleID rows used for several
        ' other lists.
        colSuffix.Insert(0, New cTupleID(-1, ""))
        basGeneral.BindCombo(Me.cbSuffix, colSuffix.ToListDupe(), "Description", "ID", False)

        'PLUS-0803
        Dim colFeeGroup = Me.m_oClientData.GetDataStatic.GetFeeGroupTypes
        colFeeGroup.Insert(0, New cTupleID(-1, ""))
        basGeneral.BindCombo(Me.cbFeeGroupType, colFeeGroup.ToListDupe, "Description", "ID", True)

        ' Fee group options are loaded from whatever value cbFeeGroupType holds right after
        ' binding, so this call must stay after that binding.
        Me.UpdateFeeGroupOptions(CInt(Me.cbFeeGroupType.SelectedValue))
        'new 'PLUS-0803

        'PLUS-0791 22/2015
        'PLUS-1842
        Me.m_colProgramAll = Me.m_oClientData.GetDataStatic().GetProgramTypeList()
        ' The blank row is inserted into the stored field itself, so anything else reading
        ' m_colProgramAll sees it at index 0 too.
        Me.m_colProgramAll.Insert(0, New cTupleID)
        basGeneral.BindCombo(Me.cbProgramType, Me.m_colProgramAll, "Description", "ID", True)
        'PLUS-0791 22/2015
        Dim colDateUnit = Me.m_oClientData.GetDataStatic.GetDateUnitListBasic()
        colDateUnit.Insert(0, New cTupleString)
        basGeneral.BindCombo(Me.cbMonitoringInterval, colDateUnit.ToListDupe(), "Description", "ID", False)

        ' Option settings are kept in m_colOptionAll and bound without any blank row being added.
        Me.m_colOptionAll = Me.m_oClientData.GetDataStatic.GetOptionSettingsForLocation(Me.m_iLocationID)

        basGeneral.BindCombo(Me.cbOptionSetting, Me.m_colOptionAll, "Description", "OptionSettingID", True)

        'Bind drop down
        'PLUS-0874
        Dim colPromo = Me.m_oClientData.GetDataStatic.GetPromoList(Me.m_iLocationID)
        colPromo.Insert(0, New cTupleID())
        basGeneral.BindCombo(Me.cbPromo, colPromo.ToListDupe(), "Description", "ID", True)

        Dim colHearAbout = Me.m_oClientData.GetDataStatic.GetHearAboutList()
        colHearAbout.Insert(0, New cTupleID())
        basGeneral.BindCombo(Me.cbHearAbout, colHearAbout.ToListDupe(), "Description", "ID", True)

        Dim colStateList = Me.m_oClientData.GetDataStatic.GetRegionOfflineList(RegionTypeID.USState)
        colStateList.Insert(0, New RegionDO())
        basGeneral.BindCombo(Me.cbConvictedState, colStateList.ToListDupe().OrderBy(Function(x) x.Description).ToList(), "Description", "RegionID", True)

        ' Seeds the county combo from the state currently selected, so it must follow the binding
        ' of cbConvictedState.
        BindConvictedCountyList(CInt(Me.cbConvictedState.SelectedValue))

        'bind language
        basGeneral.BindCombo(Me.cbPreferredLanguage, Me.m_oClientData.GetDataStatic.GetLanguageList().ToListDupe(), "Description", "LanguageID", True)

        'bind monitor discount
        'PLUS-0803
        Dim colMonitorDiscount = Me.m_oClientData.GetDataStatic.GetMonitorDiscountList()
        colMonitorDiscount.Insert(0, New cTupleID())
        basGeneral.BindCombo(Me.cbMonitorDiscount, colMonitorDiscount.ToListDupe(), "Description", "ID", True)

        'bind prefereed contact
        Dim colPrefered = Me.m_oClientData.GetDataStatic.GetPreferredContactList()
        colPrefered.Insert(0, New cTupleID())
        basGeneral.BindCombo(Me.cbPreferredContact, colPrefered.ToListDupe(), "Description", "ID", True)
    End Sub

    ''' <summary>
    ''' Builds the county choices for one state by filtering all offline counties to those whose
    ''' ParentRegionID equals iParentRegionID. For example, with ID 5, only counties whose parent is
    ''' 5 remain, and if none match, the combo holds only the blank row.
    ''' </summary>
    Private Sub BindConvictedCountyList(ByVal iParentRegionID As Integer)
        'PLUS-0803
        Dim colCountyList = Me.m_oClientData.GetDataStatic().GetRegionOfflineList(RegionTypeID.Offline_County)
        colCountyList = colCountyList.Where(Function(x) x.ParentRegionID = iParentRegionID).ToList()

        colCountyList.Insert(0, New RegionDO)
        basGeneral.BindCombo(Me.cbConvictedCounty, colCountyList.OrderBy(Function(x) x.Description).ToList(), "Description", "RegionID", True)
    End Sub

    ''' <summary>
    ''' Binds the vehicle-section combos; plate state uses the all-country state list with a blank
    ''' first row.
    ''' </summary>
    Private Sub BindVehicleDropDowns()
        Dim colState = Me.m_oClientData.GetDataStatic.GetStateWithCountryList(CountryID.All)
        colState.Insert(0, New PlusDomain.StateDO)

        basGeneral.BindCombo(Me.cbPlateState, colState.ToListDupe(), "Name", "ShortName", False) 'PLUS-1932
        'PLUS-1013

        'PLUS-1386
        basGeneral.AdjustWidthComboBox_DropDown(Me.cbPlateState, Nothing)
        'PLUS-1386

        Dim colMake = Me.m_oClientData.GetDataStatic().GetVehicleMakeList()
        colMake.Insert(0, New cTupleID)
        basGeneral.BindCombo(Me.cbMakeID, colMake.ToListDupe(), "Description", "ID", False)

        'PLUS-1843
        'PLUS-1190 PLUS-1175
        Dim colEngine = Me.m_oClientData.GetDataStatic().GetEngineRunTypeList()
        ' The engine-run blank row uses ID -1, as the suffix list does.
        colEngine.Insert(0, New cTupleID(-1, ""))
        basGeneral.BindCombo(Me.cbEngineRun, colEngine.ToListDupe(), "Description", "ID", False)
        'PLUS-1190 PLUS-1175
    End Sub
End Class
