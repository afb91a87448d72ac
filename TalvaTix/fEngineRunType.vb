''' <summary>
''' The engine-run-type view of PlusClientHelper.EngineRunTypePresenter: the presenter fills
''' EngineRunType and MinTach and calls DataBind; Save hands the edited values back through OnSave.
''' The minimum tach frequency applies to the TACH type only.
''' </summary>
Public Class fEngineRunType
    Implements PlusClientHelper.IEngineRunTypeView

    ''' <summary>
    ''' Used only to log exceptions raised while saving.
    ''' </summary>
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_eEngineRunType As PlusDeviceHandler.FC250.eEngineRunType
    Private m_iMinTach As Integer

    ''' <summary>
    ''' Raised only after both fields are refreshed from the controls, so a handler reading
    ''' EngineRunType and MinTach gets the edited values.
    ''' </summary>
    Public Event OnSave As EventHandler Implements PlusClientHelper.IEngineRunTypeView.OnSave

    Public Sub New(ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_oClientData = oClientData
        ' One entry per run type: the enum's other names for a type are not listed again.
        cbEngineRunType.DataSource = [Enum].GetValues(GetType(PlusDeviceHandler.FC250.eEngineRunType)).Cast(Of PlusDeviceHandler.FC250.eEngineRunType).Distinct().ToList()
    End Sub

    Public Property EngineRunType() As PlusDeviceHandler.FC250.eEngineRunType Implements PlusClientHelper.IEngineRunTypeView.EngineRunType
        Get
            Return m_eEngineRunType
        End Get
        Set(ByVal value As PlusDeviceHandler.FC250.eEngineRunType)
            m_eEngineRunType = value
        End Set
    End Property

    Public Property MinTach() As Integer Implements PlusClientHelper.IEngineRunTypeView.MinTach
        Get
            Return m_iMinTach
        End Get
        Set(ByVal value As Integer)
            m_iMinTach = value
        End Set
    End Property

    Public Sub DataBind() Implements PlusClientHelper.IEngineRunTypeView.DataBind
        cbEngineRunType.SelectedItem = m_eEngineRunType
        ' NumericUpDown rejects a Value outside Minimum..Maximum, so the stored value is clamped
        ' first; a value below Minimum shows as Minimum, and Save then hands back that clamped
        ' number.
        nudMinTach.Value = Math.Min(Math.Max(m_iMinTach, nudMinTach.Minimum), nudMinTach.Maximum)
        ' Sets the enabled state directly rather than relying on the selection-change handler to
        ' run.
        nudMinTach.Enabled = m_eEngineRunType = PlusDeviceHandler.FC250.eEngineRunType.TACH
    End Sub

    Public Sub ShowView() Implements PlusClientHelper.IEngineRunTypeView.ShowView
        ' Modal, so this returns only once the form closes through Save, Cancel or the window.
        Me.ShowDialog()
    End Sub

    Private Sub cbEngineRunType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbEngineRunType.SelectedIndexChanged
        ' The Nothing check keeps the cast from running when the combo has no selection.
        nudMinTach.Enabled = cbEngineRunType.SelectedItem IsNot Nothing AndAlso CType(cbEngineRunType.SelectedItem, PlusDeviceHandler.FC250.eEngineRunType) = PlusDeviceHandler.FC250.eEngineRunType.TACH
    End Sub

    Private Sub butSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butSave.Click
        Try
            m_eEngineRunType = CType(cbEngineRunType.SelectedItem, PlusDeviceHandler.FC250.eEngineRunType)
            m_iMinTach = CInt(nudMinTach.Value)
            RaiseEvent OnSave(Me, EventArgs.Empty)
            Me.Close()
        Catch ex As Exception
            ' Close is skipped on failure, so the dialog stays open for another attempt.
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without raising OnSave, so the presenter receives no values.
    ''' </summary>
    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

End Class
