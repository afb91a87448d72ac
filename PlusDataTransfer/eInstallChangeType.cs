namespace PlusDataTransfer
{
    /// <summary>
    /// What an install change record reports to the back end. Visual Basic callers name some
    /// members in other letter case (Install, Remove), which binds to the same member.
    /// </summary>
    public enum eInstallChangeType
    {
        None,
        INSTALL,
        Installed,
        PendingInstall,
        SuspendInstall,
        CGInstall,
        DeInstall,
        Remove,
        REMOVED,
        Swap,
        SwapIn,
        SWAPOUT,
        SwapOutInstall,
        INSTALL_64_SWAP_LOCAL_64,
        INSTALL_AUTHORIZE_LSAT,
        INSTALL_REMOVE_REPLACED,
        INSTALL_REMOVE_SELECT_HS,
        InstallRemoveOthers,
        VEHICLESWAP_HANDSETONLY,
        ComponentInstall,
        ComponentUninstall,
        MMUInstall,
        MMUDeinstall,
        MMUMonitorConversion,
        ReadyMMUEarly,
        ReadyMMUCompleted,
        SendMail,
        eDeleted
    }
}
