''' <summary>The EEPROM report from the diagnostics window's menus.</summary>
Public Class ReportTests
    Inherits BoxTest

    Private Shared Sub ClickMenu(ByVal diag As Form, ByVal name As String)
        ' Menu items are found by name on the MainMenu1 strip and clicked with PerformClick.
        CType(Find(diag, "MainMenu1"), MenuStrip).Items(name).PerformClick()
    End Sub

    <Fact>
    Public Sub Print_WritesAPageForEachEeprom()
        Dim printFile As String = Path.Combine(Folder, "print.txt")
        ' The printed output goes to this text file, which the test then splits at form feeds.
        Environment.SetEnvironmentVariable("FASTREPORT_PRINTFILE", printFile)
        ClickMenu(OpenDiagnostics(), "mnuPrint")

        Dim pages() As String = File.ReadAllText(printFile).Split(vbFormFeed)
        ' Two form feeds give three pieces; the first holds the main board EEPROM, the second the
        ' module's.
        Assert.Equal(3, pages.Length)
        Assert.Contains("EEPROM Report: EPS-HBM", pages(0))
        Assert.Contains("EPS Main Board EEPROM", pages(0))
        Assert.Matches("Board ID +EPS MAIN +EPS MAIN", pages(0))
        Assert.Contains("EPS Pulse Module EEPROM", pages(1))
        Assert.Matches("Time Const ms +10 +10", pages(1))
    End Sub

    <Fact>
    Public Sub PrintPreview_OpensOnTheChosenEepromsPage()
        Dim diag = OpenDiagnostics()
        ' Choosing entry 1 in cmbEEPROM must open the preview on page 2.
        Find(diag, "cmbEEPROM").SelectedIndex = 1
        Dim shownPage As Integer
        WithDialogs(diag,
            Sub(preview)
                shownPage = CObj(Find(preview, "RepPreview")).PageNo
                preview.Close()
            End Sub,
            Sub() ClickMenu(diag, "mnuPrintPreview"))

        Assert.Equal(2, shownPage)
    End Sub

    <Fact>
    Public Sub MissingReportFile_IsReportedToTheHost()
        Dim layout As String = Path.Combine(AppData, "Reporting", "EEReport.frx")
        ' The layout is moved away and always put back in Finally, so a failing print cannot leave
        ' the shared AppData folder without it for later tests.
        File.Move(layout, layout & ".away")
        Try
            ClickMenu(OpenDiagnostics(), "mnuPrint")
        Finally
            File.Move(layout & ".away", layout)
        End Try

        Assert.Single(Host.Prompts, Function(p) p.StartsWith("frmPrintPreview: "))
    End Sub
End Class
