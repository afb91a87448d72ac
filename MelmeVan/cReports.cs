namespace MelmeVan
{
    /// <summary>The report module's report list. TalvaTix imports it (cLSAXR) and calls no member of it.</summary>
    public static class cReports
    {
    }

    /// <summary>The report module's report manager. TalvaTix imports it (fServiceR) and calls no member of it.</summary>
    public static class ReportManager
    {
    }
}
