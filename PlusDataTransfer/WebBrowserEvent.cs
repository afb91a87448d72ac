namespace PlusDataTransfer
{
    /// <summary>
    /// Events a hosted web page sends back to the client; callers compare the event text with
    /// a member's name.
    /// </summary>
    public enum WebBrowserEvent
    {
        Exit,
        CloseWebBrowser,
        CloseParentWindow,
        BrowserCloseFromUser,
        WebSiteClose,
        ClientEnrolled,
        LoadClients,
        FileTransferDownload,
        FileTransferUpload,
        SetOpenPrintJobs,
        SuccessfulSave
    }
}
