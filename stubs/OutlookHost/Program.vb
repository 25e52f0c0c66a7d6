' Stand-in for the host engine that loads the module inside Outlook: it makes the module by its
' ProgId, starts it with a stand-in engine over a stand-in Outlook, and turns one user action a
' line from standard input into the engine's calls.

Module Program

    Sub Main(ByVal args As String())
        Dim olApp As New Application(If(args.Length > 0, args(0), "16.0"))
        Dim zoomModule As IModuleAPI = CreateObject("CZoomEmailWindows_NET.CZoomEmailWindows")
        Console.WriteLine("Module {0}: {1} ({2}), user '{3}', version {4}", zoomModule.Key, zoomModule.FriendlyName, zoomModule.RegistryName, zoomModule.User, zoomModule.Version)
        zoomModule.YSStartup(New CEngine(olApp))

        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing
            Dim words As String() = line.Split(" "c)
            Select Case words(0)
                Case "explorer"
                    olApp.ActiveExplorer = New Explorer(New Folder([Enum].Parse(GetType(OlItemType), "ol" & words(1) & "Item", True)))
                    zoomModule.YSExplorerOpen(olApp.ActiveExplorer)
                Case "select"
                    olApp.ActiveExplorer.SelectItems(CInt(words(1)))
                Case "inspector"
                    olApp.ActiveInspector = New Inspector()
                    zoomModule.YSInspectorOpen(olApp.ActiveInspector)
                Case "close"
                    zoomModule.YSInspectorClose(olApp.ActiveInspector)
                    olApp.ActiveInspector = Nothing
                Case "click"
                    zoomModule.YSButtonAction(CInt(words(1)), False)
                Case "set"
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle(), zoomModule.RegistryName, words(1), words(2))
            End Select

            ' Runs the message loop for a while, so that the module's timers fire.
            Dim waited As Stopwatch = Stopwatch.StartNew()
            Do While waited.ElapsedMilliseconds < 1500
                System.Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Console.WriteLine("> {0}: reading pane {1}, window {2}", line, ZoomOf(olApp.ActiveExplorer?.ReadingPaneDocument), ZoomOf(olApp.ActiveInspector?.WordEditor))
            line = Console.ReadLine()
        Loop

        zoomModule.YSShutdown()
    End Sub

    Private Function ZoomOf(ByVal wordDoc As Microsoft.Office.Interop.Word.Document) As String
        Return If(wordDoc Is Nothing, "none", wordDoc.Windows(1).View.Zoom.Percentage & "%")
    End Function

End Module
