<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the module as the host does: made by its ProgId, started with the stand-in engine over
''' a stand-in Outlook, then called through IModuleAPI while the message loop runs its timers.
''' </summary>
Public Class ModuleTests

    ''' <summary>
    ''' The registry section under the engine's title where the module keeps its settings.
    ''' StartupIdentifiesTheModuleAndStoresItsId shows that it equals the module's RegistryName.
    ''' </summary>
    Private Const Section As String = "ZoomEmailWindows"
    ''' <summary>
    ''' Collects all console output, including CEngine's button and log lines, so that tests can
    ''' assert on what the module reported.
    ''' </summary>
    Private ReadOnly m_output As New IO.StringWriter()
    Private m_olApp As Application

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts with no stored settings and
    ''' the module falls back to its defaults.
    ''' </summary>
    Public Sub New()
        Try
            DeleteSetting(CYSUtil.YSUtil_GetAppTitle(), Section)
        Catch ex As ArgumentException
            ' Nothing was stored yet.
        End Try
        ' Console output is shared by the whole process, which is why the assembly attribute runs
        ' tests one at a time: each test keeps its own writer.
        Console.SetOut(m_output)
    End Sub

    ''' <summary>
    ''' m_olApp is kept because OpenExplorer and the tests set ActiveExplorer and ActiveInspector on
    ''' the same Application that the engine hands the module. Call this before OpenExplorer.
    ''' </summary>
    Private Function StartModule(Optional ByVal version As String = "16.0") As IModuleAPI
        m_olApp = New Application(version)
        Dim zoomModule As IModuleAPI = CreateObject("CZoomEmailWindows_NET.CZoomEmailWindows")
        zoomModule.YSStartup(New CEngine(m_olApp))
        Return zoomModule
    End Function

    Private Function OpenExplorer(ByVal zoomModule As IModuleAPI, ByVal itemType As OlItemType) As Explorer
        m_olApp.ActiveExplorer = New Explorer(New Folder(itemType))
        zoomModule.YSExplorerOpen(m_olApp.ActiveExplorer)
        Return m_olApp.ActiveExplorer
    End Function

    Private Shared Function ZoomOf(ByVal wordDoc As Microsoft.Office.Interop.Word.Document) As Integer
        Return wordDoc.Windows(1).View.Zoom.Percentage
    End Function

    ''' <summary>
    ''' Runs the message loop until done is True or the time is up.
    ''' </summary>
    Private Shared Sub PumpMessages(ByVal milliseconds As Integer, Optional ByVal done As Func(Of Boolean) = Nothing)
        Dim waited As Stopwatch = Stopwatch.StartNew()
        ' Stops once the time is up or done gives True. A Nothing done always waits the full time.
        ' DoEvents lets the module's WinForms timer ticks run on this thread, and Sleep keeps the
        ' loop from spinning.
        Do While waited.ElapsedMilliseconds < milliseconds AndAlso Not (done IsNot Nothing AndAlso done())
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Write settings before StartModule, since the module reads them when it starts or opens an
    ''' explorer.
    ''' </summary>
    Private Shared Sub SetSetting(ByVal key As String, ByVal value As String)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), Section, key, value)
    End Sub

    <Fact>
    Public Sub StartupIdentifiesTheModuleAndStoresItsId()
        Dim zoomModule As IModuleAPI = StartModule()

        Assert.Equal("49", zoomModule.Key)
        Assert.Equal("ZoomEmailWindows", zoomModule.RegistryName)
        Assert.Equal("Zoom Email Windows", zoomModule.FriendlyName)
        Assert.Equal("", zoomModule.User)
        Assert.Equal(GetType(ZoomEmailWindows.CZoomEmailWindows).Assembly.GetName().Version.ToString(), zoomModule.Version)
        ' Startup also stores the module's Key under AddInId.
        Assert.Equal("49", GetSetting(CYSUtil.YSUtil_GetAppTitle(), Section, "AddInId"))
        Assert.Equal("noerror", zoomModule.YSSendMessage("anything"))
    End Sub

    <Fact>
    Public Sub ExplorerOpenStoresMissingDefaultsAndAddsItsButton()
        SetSetting("ZoomPercentage", "175")

        OpenExplorer(StartModule(), OlItemType.olMailItem)

        ' Only ZoomPercentage was preset, so its 175 shows that an existing value is kept while
        ' the other four missing keys get defaults.
        For Each stored In {"AlwaysZoom=True", "ZoomPercentage=175", "InspectorZoomPercentage=150", "TimerDelayExplorer=100", "TimerDelayInspector=100"}
            Dim keyAndValue As String() = stored.Split("="c)
            Assert.Equal(keyAndValue(1), GetSetting(CYSUtil.YSUtil_GetAppTitle(), Section, keyAndValue(0)))
        Next
        Assert.Contains("explorer button 1 added", m_output.ToString())
    End Sub

    <Fact>
    Public Sub SelectionZoomsTheReadingPaneAndTheCheckSetsItAgainAfterAReset()
        SetSetting("ZoomPercentage", "175")
        Dim explorer As Explorer = OpenExplorer(StartModule(), OlItemType.olMailItem)

        explorer.SelectItems(2)
        ' The zoom is applied from a timer, so the test pumps messages until the reading pane
        ' reaches 175 or 3 seconds pass.
        PumpMessages(3000, Function() ZoomOf(explorer.ReadingPaneDocument) = 175)
        Assert.Equal(175, ZoomOf(explorer.ReadingPaneDocument))

        ' Outlook may reset the zoom behind the module's back.
        explorer.ReadingPaneDocument.Windows(1).View.Zoom.Percentage = 100
        PumpMessages(3000, Function() ZoomOf(explorer.ReadingPaneDocument) = 175)
        Assert.Equal(175, ZoomOf(explorer.ReadingPaneDocument))

        ' The check stops after five matches in a row.
        PumpMessages(3000, Function() m_output.ToString().Contains("Stopped. Counter = 5"))
        ' CEngine.WriteToLog prints the module's log lines to the console, so the stop message
        ' appears in m_output.
        Assert.Contains("Stopped. Counter = 5", m_output.ToString())
    End Sub

    ''' <summary>
    ''' Both cases must leave the explorer unzoomed. A contact folder is refused outright, while
    ''' version 12.0 still ticks but skips the zoom.
    ''' </summary>
    <Theory>
    <InlineData(OlItemType.olContactItem, "16.0", "needs to be a MailItem or PostItems folder")>
    <InlineData(OlItemType.olMailItem, "12.0", "TimerTick: Zooming Explorer")>
    Public Sub ContactFolderAndVersion12AreLeftAlone(ByVal itemType As OlItemType, ByVal version As String, ByVal expectedLog As String)
        Dim explorer As Explorer = OpenExplorer(StartModule(version), itemType)

        explorer.SelectItems(1)
        PumpMessages(1000)

        Assert.Contains(expectedLog, m_output.ToString())
        Assert.DoesNotContain("Zooming the explorer to", m_output.ToString())
    End Sub

    <Fact>
    Public Sub AlwaysZoomOffTracksNoSelection()
        SetSetting("AlwaysZoom", "False")
        Dim explorer As Explorer = OpenExplorer(StartModule(), OlItemType.olMailItem)

        explorer.SelectItems(2)
        PumpMessages(1000)

        Assert.Equal(100, ZoomOf(explorer.ReadingPaneDocument))
        Assert.Contains("explorer button 1 added", m_output.ToString())
    End Sub

    <Fact>
    Public Sub InspectorOpenZoomsTheWindowToItsOwnSetting()
        SetSetting("InspectorZoomPercentage", "130")
        Dim zoomModule As IModuleAPI = StartModule()
        m_olApp.ActiveInspector = New Inspector()

        zoomModule.YSInspectorOpen(m_olApp.ActiveInspector)
        ' The inspector uses InspectorZoomPercentage (130 here), not ZoomPercentage.
        PumpMessages(3000, Function() ZoomOf(m_olApp.ActiveInspector.WordEditor) = 130)

        Assert.Equal(130, ZoomOf(m_olApp.ActiveInspector.WordEditor))
        Assert.Contains("inspector button 2 added", m_output.ToString())
    End Sub

    <Fact>
    Public Sub ButtonClicksAlternateBetweenTheSettingAndHundred()
        SetSetting("ZoomPercentage", "175")
        Dim zoomModule As IModuleAPI = StartModule()
        Dim explorer As Explorer = OpenExplorer(zoomModule, OlItemType.olMailItem)
        m_olApp.ActiveInspector = New Inspector()

        ' Button clicks zoom at once, with no message pumping. Button 1 toggles the reading pane
        ' 175, then 100. Button 2 gives the inspector 150, the default written at explorer open,
        ' since InspectorZoomPercentage was never set.
        zoomModule.YSButtonAction(1, False)
        Assert.Equal(175, ZoomOf(explorer.ReadingPaneDocument))
        zoomModule.YSButtonAction(1, False)
        Assert.Equal(100, ZoomOf(explorer.ReadingPaneDocument))
        zoomModule.YSButtonAction(2, False)
        Assert.Equal(150, ZoomOf(m_olApp.ActiveInspector.WordEditor))
    End Sub

    <Fact>
    Public Sub ShutdownWritesToTheLog()
        Dim logFile As String = IO.Path.Combine(IO.Path.GetTempPath(), CYSUtil.YSUtil_GetAppTitle() & ".log")
        IO.File.Delete(logFile)

        StartModule().YSShutdown()

        ' The line matches CLog's "[section] function: message" format, so shutdown logs through
        ' CLog's temp file rather than the engine's console.
        Assert.Contains("[ZoomEmailWindows] Shutdown: ZoomEmailWindows is stopping", IO.File.ReadAllText(logFile))
    End Sub

End Class
