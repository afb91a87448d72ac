''' <summary>
''' Checks that ProcessEventLog returns Held for another client's log when its Boolean argument is
''' False, and File_Not_Found, naming the file in the error, when it is True and the file is absent.
''' </summary>
Public Class BRAMENIATests

    <Fact>
    Public Sub ProcessEventLog_HoldsAnotherClientsLogUnlessManual_ReportsAMissingFile()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "bramenia-tests")
        Directory.CreateDirectory(sDir)
        ' An empty a.evt exists so that Held cannot come from a missing file.
        File.WriteAllText(Path.Combine(sDir, "a.evt"), "")
        Dim oLog As New BRAMENIA.cEventLog(New PlusBusiCommon.cJurisdictionInfo(PlusDomain.JurisdictionID.WA), Nothing)
        Dim sError As String = ""

        Assert.Equal(cEventLog.LOGPROCESS_RETURN.Held, oLog.ProcessEventLog(New cEventLogDR With {.FileName = "a.evt", .DifferentClient = True},
            False, PlusDomain.WebUserID.System, sDir, sDir, sDir, sError))
        Assert.Equal(cEventLog.LOGPROCESS_RETURN.File_Not_Found, oLog.ProcessEventLog(New cEventLogDR With {.FileName = "b.evt", .DifferentClient = True},
            True, PlusDomain.WebUserID.System, sDir, sDir, sDir, sError))
        Assert.Contains("b.evt", sError)
    End Sub

End Class
