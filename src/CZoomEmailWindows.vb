' Zooms the Word editor behind Outlook's reading pane and inspector windows to a percentage kept
' in the registry section "ZoomEmailWindows", and adds a button to each window that switches
' between that percentage and 100. The engine calls YSStartup first, which keeps the engine used
' later for logging, buttons and the Outlook application. YSExplorerOpen and YSInspectorOpen store
' the window when AlwaysZoom is on and add a button in every case. A selection change in the
' stored explorer, or an inspector opening, starts a one-shot timer whose tick does the zooming.
' After an explorer zoom, a second timer polls the reading pane every 200 ms and zooms again on a
' mismatch, stopping after five matches in a row or when it reads 0.
Option Explicit On

Imports Microsoft.Office.Interop.Outlook
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Word = Microsoft.Office.Interop.Word
Imports ElnetoInterfaceEngine.EventSelectors
Imports ElnetoShared
Imports System.Runtime.InteropServices
Imports ElnetoTimers
Imports HookLibrary
<ProgId("CZoomEmailWindows_NET.CZoomEmailWindows")>
Public Class CZoomEmailWindows
    Implements ElnetoInterfaceEngine.IModuleAPI

    ''' <summary>
    ''' Counts consecutive check-timer ticks where the reading pane zoom equals ZoomPercentage. It
    ''' is set to 0 after each explorer-timer zoom and on each mismatch, and the check timer stops
    ''' once it passes 4, which is the fifth match in a row.
    ''' </summary>
    Dim zoomSuccessCounter As Integer

    ''' <summary>
    ''' Returned as Key and written under "AddInId" in YSStartup.
    ''' </summary>
    Const m_addInId As Integer = 49
    ''' <summary>
    ''' Registry section for every setting this module reads and writes, also passed to the engine
    ''' when adding buttons and to each timer.
    ''' </summary>
    Const m_section As String = "ZoomEmailWindows"
    Const m_friendlyName As String = "Zoom Email Windows"
    ''' <summary>
    ''' Ids passed to the engine with each added button. YSButtonAction treats 1 as the explorer
    ''' button and any other id as the inspector button.
    ''' </summary>
    Private Const m_explorerButton As Integer = 1
    Private Const m_inspectorButton As Integer = 2
    Private m_previousSubject As String
    ''' <summary>
    ''' Set only while AlwaysZoom is on, so SelectionChange is handled only for an explorer opened
    ''' with that setting. The explorer and check timers read it at tick time.
    ''' </summary>
    Private WithEvents m_olExplorer As Outlook.Explorer
    ''' <summary>
    ''' Holds the inspector that the inspector timer zooms when it ticks. A later open replaces it,
    ''' so only the most recently opened inspector is zoomed if two open before a tick.
    ''' </summary>
    Private WithEvents m_olInsp As Outlook.Inspector
    Private WithEvents m_timerExplorer As COutlookTimer
    Private WithEvents m_timerInspector As COutlookTimer
    Private WithEvents m_timerCheckZoom As COutlookTimer
    ''' <summary>
    ''' Shared by both buttons and flipped after every click. It starts False, so the first click
    ''' applies the setting, the next resets to 100, and so on.
    ''' </summary>
    Private m_resetZoom As Boolean
    ''' <summary>
    ''' Filled from the reading pane on each selection change. The shown code only uses it to log
    ''' whether the pane had a Word editor.
    ''' </summary>
    Private WithEvents m_doc As Word.Document

    ''' <summary>
    ''' Kept from YSStartup and cleared in YSShutdown. Logging, button adding and every lookup of
    ''' the Outlook application go through it.
    ''' </summary>
    Private m_engine As ElnetoInterfaceEngine.IEngineAPI

    Private Sub Class_Terminate()
        m_engine = Nothing
    End Sub


    Private ReadOnly Property Key() As String Implements ElnetoInterfaceEngine.IModuleAPI.Key
        Get
            Return m_addInId
        End Get
    End Property

    Private ReadOnly Property RegistryName() As String Implements ElnetoInterfaceEngine.IModuleAPI.RegistryName
        Get
            Return m_section
        End Get
    End Property

    Private ReadOnly Property FriendlyName() As String Implements ElnetoInterfaceEngine.IModuleAPI.FriendlyName
        Get
            Return m_friendlyName
        End Get
    End Property

    Private ReadOnly Property User() As String Implements ElnetoInterfaceEngine.IModuleAPI.User
        Get
            Return CYSUtil.YSUtil_GetUserNameFromVolumeLicenses
        End Get
    End Property
    Private ReadOnly Property Version as String Implements ElnetoInterfaceEngine.IModuleAPI.Version
        Get
            Return My.Application.Info.Version.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Keeps only the first engine it receives, so a repeat call does not replace it. On error it
    ''' shows a message box and returns the default 0.
    ''' </summary>
    Private Function YSStartup(ByRef Engine As Object) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSStartup

        On Error GoTo errLabel

        If m_engine Is Nothing Then m_engine = Engine

        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AddInId", m_addInId)

        Exit Function

        errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "ZoomEmailWindows.Startup")
        Err.Clear()
        Exit Function

    End Function

    ''' <summary>
    ''' Logs the stop through a new CLog, then drops the engine. Any later call that logs or needs
    ''' the Outlook application then has no engine to use.
    ''' </summary>
    Private Function YSShutdown() As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSShutdown

        On Error GoTo errLabel

        With New CLog()
            .SaveMessage(m_section, "Shutdown", m_section & " is stopping")
        End With

        m_engine = Nothing

        Exit Function

        errLabel:
        CYSUtil.YSUtil_MsgBox("Error ocurred during shutdown.  Reason: " & Err.Description,, "ZoomEmailWindows.YSShutdown")
        Exit Function

    End Function

    ''' <summary>
    ''' Each row of the two-dimensional array is a setting name and its default. GetUpperBound(0) is
    ''' 4, so all five rows are checked. Only a value that reads back as an empty string is
    ''' replaced, so values the user has changed survive.
    ''' </summary>
    Private Sub EnsureDefaultSettings()
        ' Stores each default that the module reads, where no value is stored yet.
        Dim defaults(,) As Object = {{"AlwaysZoom", True}, {"ZoomPercentage", 150}, {"InspectorZoomPercentage", 150}, {"TimerDelayExplorer", 100}, {"TimerDelayInspector", 100}}
        For i As Integer = 0 To defaults.GetUpperBound(0)
            If GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, defaults(i, 0), "") = "" Then
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, defaults(i, 0), defaults(i, 1))
            End If
        Next
    End Sub


    ''' <summary>
    ''' Ignores the message and always answers "noerror".
    ''' </summary>
    Private Function YSSendMessage(ByRef theMessage As String) As String Implements ElnetoInterfaceEngine.IModuleAPI.YSSendMessage

        On Error GoTo errLabel

        Return "noerror"


        errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.SendMessage")
        Exit Function

    End Function

    ''' <summary>
    ''' Stores defaults before anything reads them, so the settings read here and in later handlers
    ''' find values. The button is added whether or not AlwaysZoom is on.
    ''' </summary>
    Private Function YSExplorerOpen(ByVal explorer As Outlook.Explorer) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSExplorerOpen
        On Error GoTo errLabel

        EnsureDefaultSettings()

        ' The stored value is the text "True" or "False", which CBool converts. If the setting is
        ' missing, the default True applies.
        If CBool(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AlwaysZoom", True)) Then
            m_olExplorer = Nothing

            ' Assigning through WithEvents moves the SelectionChange handler to this explorer, so
            ' only the latest explorer drives automatic zoom.
            m_olExplorer = explorer

        End If
        m_engine.YSAddButtonExplorer(Me, m_explorerButton, 0, m_friendlyName, False, explorer, m_section, m_friendlyName)

        Exit Function

        errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.YSExplorerOpen")
        Exit Function
    End Function

    ''' <summary>
    ''' The interface requires these members. They do nothing and return 0.
    ''' </summary>
    Private Function YSExplorerClose(ByVal explorer As Outlook.Explorer) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSExplorerClose

    End Function

    Private Function YSExplorerActivate(ByVal explorer As Outlook.Explorer) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSExplorerActivate

    End Function

    Private Function YSExplorerDeactivate(ByVal explorer As Outlook.Explorer) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSExplorerDeactivate

    End Function

    Private Function YSInspectorDeactivate(inspector As Inspector) As Integer

    End Function

    ''' <summary>
    ''' Does not zoom directly: SetTimer(True) defers the zoom to the inspector timer's tick,
    ''' TimerDelayInspector milliseconds later (100 by default). The button is added either way.
    ''' </summary>
    Private Function YSInspectorOpen(ByVal inspector As Outlook.Inspector) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSInspectorOpen
        Dim bAlwaysZoom As Boolean

        bAlwaysZoom = CBool(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AlwaysZoom", True))
        If bAlwaysZoom Then
            m_olInsp = Nothing
            m_olInsp = inspector
            SetTimer(True)
        End If

        m_engine.YSAddButtonInspector(Me, m_inspectorButton, 0, m_friendlyName, False, inspector, m_section, m_friendlyName)

    End Function

    ''' <summary>
    ''' Clears the inspector that the inspector timer would zoom.
    ''' </summary>
    Private Function YSInspectorClose(ByVal inspector As Outlook.Inspector) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSInspectorClose
        m_olInsp = Nothing
    End Function

    ''' <summary>
    ''' Reads InspectorZoomPercentage (default "150") and zooms the inspector's Word editor. With
    ''' ResetZoom set, ZoomViewer uses 100 instead. Errors are shown in a message box.
    ''' </summary>
    Private Sub ZoomInspector(olInsp As Outlook.Inspector, Optional ByVal ResetZoom As Boolean = False)
        On Error GoTo err
        Dim zoomPercentage As Integer
        Dim wordDoc As Word.Document
        zoomPercentage = CLng(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "InspectorZoomPercentage", "150"))
        wordDoc = olInsp.WordEditor

        WriteToLog("ZoomInspector", "Zooming the inspector to " & zoomPercentage)
        Call ZoomViewer(wordDoc, zoomPercentage, ResetZoom)
        wordDoc = Nothing

        Exit Sub
err:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.ZoomInspector")
    End Sub

    ''' <summary>
    ''' The parameter only supplies the current folder. The reading pane comes from the
    ''' application's active explorer through a Redemption SafeExplorer. Nothing happens when the
    ''' Outlook version string starts with "12", and folders whose default item is neither mail nor
    ''' post are only logged.
    ''' </summary>
    Private Sub ZoomExplorer(olExplorer As Outlook.Explorer, Optional ResetZoom As Boolean = False)
        On Error GoTo err
        Dim zoomPercentage As Integer
        Dim wordDoc As Word.Document
        Dim olApp As Outlook.Application
        olApp = m_engine.olApp
        Dim olVersion As String
        olVersion = olApp.Version
        ' Left$ compares the first two characters of the version string. Neither branch after this
        ' runs for that prefix, and nothing is logged.
        If Left$(olVersion, 2) <> "12" Then
            Dim olFolder As Folder
            olFolder = olExplorer.CurrentFolder
            ' Mail and post folders are the only ones handled. Every other default item type is
            ' logged in the Else branch.
            If olFolder.DefaultItemType = OlItemType.olMailItem Or olFolder.DefaultItemType = OlItemType.olPostItem Then
                Dim safeExplorer As Redemption.SafeExplorer
                safeExplorer = CreateObject("SSOutlook.SSSafeExplorer")
                safeExplorer.Item = olApp.ActiveExplorer
                Dim rp As Redemption.ReadingPane
                rp = safeExplorer.ReadingPane
                wordDoc = rp.WordEditor
                ' With no Word editor in the pane, nothing is zoomed. The type name of the first
                ' selected item is logged instead, and Outlook's Selection.Item is 1-based.
                If wordDoc Is Nothing Then
                    WriteToLog("ZoomExplorer", "WordDoc is nothing")
                    Dim olExp As Outlook.Explorer
                    olExp = olApp.ActiveExplorer
                    Dim olSel As Outlook.Selection
                    olSel = olExp.Selection
                    If olSel.Count > 0 Then
                        WriteToLog("ZoomExplorer", "Typename: " & TypeName(olSel.Item(1)))
                    End If
                    olSel = Nothing
                    olExp = Nothing
                Else
                    ' Example: with ZoomPercentage stored as 150 and ResetZoom False, the pane is
                    ' set to 150. With ResetZoom True it is set to 100.
                    zoomPercentage = CLng(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ZoomPercentage", "150"))

                    WriteToLog("ZoomExplorer", "Zooming the explorer to " & zoomPercentage)
                    Call ZoomViewer(wordDoc, zoomPercentage, ResetZoom)

                End If

                wordDoc = Nothing
                rp = Nothing
                safeExplorer = Nothing
            Else
                WriteToLog("ZoomExplorer", "Error occurred: olFolder.DefaultItemType: " & olFolder.DefaultItemType.ToString & " - needs to be a MailItem or PostItems folder")
            End If
            olFolder = Nothing

        End If
        olApp = Nothing

        Exit Sub
err:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.ZoomExplorer")

    End Sub

    ''' <summary>
    ''' Follows the same path as ZoomExplorer but returns the pane's current zoom instead of setting
    ''' it. Every path that does not reach a Word editor, including the error handler, ends without
    ''' a Return and yields 0, which the check timer reads as a signal to stop. lastLineNumber
    ''' records how far the code got, for the error message.
    ''' </summary>
    Private Function ZoomExplorerGetZoom(olExplorer As Outlook.Explorer) As Integer
        Dim lastLineNumber As Integer = 2
        On Error GoTo err
        Dim zoomPercentage As Integer
        Dim wordDoc As Word.Document
        Dim olApp As Outlook.Application
        olApp = m_engine.olApp
        lastLineNumber = 4
        Dim olVersion As String
        olVersion = olApp.Version
        lastLineNumber = 6
        If Left$(olVersion, 2) <> "12" Then
            Dim olFolder As Outlook.Folder
            olFolder = olExplorer.CurrentFolder
            lastLineNumber = 8
            If olFolder.DefaultItemType = OlItemType.olMailItem Or olFolder.DefaultItemType = OlItemType.olPostItem Then
                Dim safeExplorer As Redemption.SafeExplorer
                safeExplorer = CreateObject("SSOutlook.SSSafeExplorer")
                safeExplorer.Item = olApp.ActiveExplorer
                Dim rp As Redemption.ReadingPane
                rp = safeExplorer.ReadingPane
                wordDoc = rp.WordEditor
                lastLineNumber = 10
                If wordDoc Is Nothing Then
                    WriteToLog("ZoomExplorerGetZoom", "WordDoc is nothing")
                    lastLineNumber = 12
                    Dim olExp As Outlook.Explorer
                    olExp = olApp.ActiveExplorer
                    Dim olSel As Outlook.Selection
                    olSel = olExp.Selection
                    'Writing to a log messing up the data type of explorer. For some reason the selection count change itself
                    If olSel.Count > 0 Then
                        WriteToLog("ZoomExplorerGetZoom", "Typename: " & TypeName(olSel.Item(1)))
                    End If
                    olSel = Nothing
                    olExp = Nothing
                    lastLineNumber = 14
                Else
                    lastLineNumber = 16
                    zoomPercentage = CLng(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ZoomPercentage", "150"))
                    WriteToLog("ZoomExplorerGetZoom", "Get Zooming explorer settings")
                    ' Returns from inside the branch, so the reference releases below run only on
                    ' the paths that return 0.
                    Return ZoomViewerGetZoom(wordDoc)
                End If

                wordDoc = Nothing
                rp = Nothing
                safeExplorer = Nothing
            End If
            olFolder = Nothing

        End If
        olApp = Nothing

        Exit Function
err:
        CYSUtil.YSUtil_MsgBox("Error occurred. lastLineNumber = " & lastLineNumber & " Reason: " & Err.Description,, "ZoomEmailWindows.ZoomExplorerGetZoom")

    End Function

    ''' <summary>
    ''' Sets the zoom of the document's first window only.
    ''' </summary>
    Private Sub ZoomViewer(wordDoc As Word.Document, ByVal percentage As Integer, Optional ByVal ResetZoom As Boolean = False)
        ' A reset puts the document back to 100 percent instead of the setting.
        If ResetZoom Then percentage = 100
        wordDoc.Windows(1).View.Zoom.Percentage = percentage
    End Sub

    ''' <summary>
    ''' Reads the zoom of the document's first window, the same window that ZoomViewer sets.
    ''' </summary>
    Private Function ZoomViewerGetZoom(wordDoc As Word.Document) As Integer
        Return wordDoc.Windows(1).View.Zoom.Percentage
    End Function

    Private Function YSInspectorActivate(ByVal inspector As Outlook.Inspector) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSInspectorActivate
    End Function

    Private Function IModuleAPI_YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSInspectorDeactivate
    End Function


    ''' <summary>
    ''' Uses the application's active explorer or inspector rather than the stored ones, so the
    ''' buttons work with AlwaysZoom off. Any id other than m_explorerButton goes to the inspector
    ''' path.
    ''' </summary>
    Private Function YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSButtonAction

        On Error GoTo errLabel

        Dim olApp As Outlook.Application
        olApp = m_engine.olApp
        Dim olExplorer As Outlook.Explorer
        Dim olInspector As Outlook.Inspector

        WriteToLog("YSButtonAction", "Button clicked: " & buttonId)

        If buttonId = m_explorerButton Then
            olExplorer = olApp.ActiveExplorer
            ZoomExplorer(olExplorer, m_resetZoom)
            olExplorer = Nothing

        Else
            olInspector = olApp.ActiveInspector
            ZoomInspector(olInspector, m_resetZoom)
            olInspector = Nothing
        End If
        ' Example: with m_resetZoom False, a click zooms to the setting and leaves it True, so the
        ' next click on either button zooms to 100.
        m_resetZoom = Not m_resetZoom
        olApp = Nothing

        Exit Function

        errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.YSButtonAction")
        Exit Function

    End Function

    Private Function YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSMenuAction


    End Function

    Private Function YSHotkeyAction(ByRef theHotkey As KeyStroke) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSHotkeyAction
        'Do Nothing
    End Function

    Private Function YSItemEvent(ByRef EventSelector As ElnetoInterfaceEngine.EventSelectors.EventSelectorType, ByRef item As Object, ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSItemEvent
        ' This module does not attach events
    End Function

    ''' <summary>
    ''' Passes Me so the engine can attribute each entry to this module.
    ''' </summary>
    Private Sub WriteToLog(ByRef functionName As String, ByRef msg As String)
        m_engine.WriteToLog(Me, functionName, msg)
    End Sub

    Private Sub m_olInsp_Activate()

        On Error GoTo errLabel

        Exit Sub


        errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.Insp.Activate")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Reads the selection under Resume Next, so a failed read leaves olSel as Nothing and the
    ''' handler ends silently. With AlwaysZoom on and at least one item selected, it fetches the
    ''' pane's Word editor, stops any running check, and starts the explorer timer, which does the
    ''' zooming. The timer starts even when no editor was found.
    ''' </summary>
    Private Sub m_olExplorer_SelectionChange() Handles m_olExplorer.SelectionChange

        Dim lastLineNumber As Integer = 2

        On Error Resume Next

        Dim olSel As Outlook.Selection
        olSel = m_olExplorer.Selection
        Err.Clear()

        On Error GoTo errLabel

        lastLineNumber = 4
        If Not olSel Is Nothing Then
            WriteToLog("olExplorer.SelectionChange", "Selection changed")
            If Not (olSel Is Nothing) Then
                lastLineNumber = 6
                If olSel.Count > 0 Then
                    WriteToLog("olExplorer.SelectionChange", "Selection count: " & olSel.Count)
                    Dim bAlwaysZoom As Boolean
                    bAlwaysZoom = CBool(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AlwaysZoom", True))
                    If bAlwaysZoom Then
                        lastLineNumber = 8
                        WriteToLog("olExplorer.SelectionChange", "Always Zoom: True")

                        Dim olApp As Outlook.Application
                        olApp = m_engine.olApp

                        Dim safeExplorer As Redemption.SafeExplorer
                        safeExplorer = CreateObject("SSOutlook.SSSafeExplorer")
                        lastLineNumber = 10
                        safeExplorer.Item = olApp.ActiveExplorer
                        lastLineNumber = 12
                        Dim rp As Redemption.ReadingPane
                        rp = safeExplorer.ReadingPane
                        m_doc = Nothing
                        lastLineNumber = 14
                        m_doc = rp.WordEditor
                        If m_doc IsNot Nothing Then
                            WriteToLog("olExplorer.SelectionChange", "Mapped m_doc")
                        Else
                            WriteToLog("olExplorer.SelectionChange", "Did not map m_doc")
                            lastLineNumber = 16
                            rp = Nothing
                            ' Processes pending window messages once before a single retry of
                            ' ReadingPane and WordEditor.
                            System.Windows.Forms.Application.DoEvents()
                            rp = safeExplorer.ReadingPane
                            lastLineNumber = 18
                            m_doc = rp.WordEditor
                            If m_doc Is Nothing Then
                                WriteToLog("olExplorer.SelectionChange", "m_doc is still unable to be mapped...skipping it")
                            End If
                        End If

                        lastLineNumber = 20
                        ' Stops a check still running for the previous selection, so it does not
                        ' compare zooms while the new item loads.
                        If m_timerCheckZoom IsNot Nothing Then
                            m_timerCheckZoom.StopTimer()
                        End If
                        Call SetTimer(False)
                        rp = Nothing
                        safeExplorer = Nothing
                        olApp = Nothing
                    End If
                End If
            End If
            olSel = Nothing
        End If


        Exit Sub

        errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred at line " & lastLineNumber & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "ZoomEmailWindows.SelectionChange(1)")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Creates each timer once and reuses it. The interval is read from the registry on every call,
    ''' so a changed delay takes effect on the next start.
    ''' </summary>
    Private Sub SetTimer(Optional ByVal inspectorWanted As Boolean = False)
        If inspectorWanted Then
            WriteToLog("SetTimer", "Preparing to zoom inspector")
            If m_timerInspector Is Nothing Then m_timerInspector = New COutlookTimer()
            m_timerInspector.CallerSection = m_section
            m_timerInspector.CallerFriendlyName = m_friendlyName
            m_timerInspector.Interval = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TimerDelayInspector", "100"))
            m_timerInspector.StartTimer()
        Else
            WriteToLog("SetTimer", "Preparing to zoom explorer")
            If m_timerExplorer Is Nothing Then m_timerExplorer = New COutlookTimer()
            m_timerExplorer.CallerSection = m_section
            m_timerExplorer.CallerFriendlyName = m_friendlyName
            m_timerExplorer.Interval = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TimerDelayExplorer", "100"))
            m_timerExplorer.StartTimer()
        End If
    End Sub

    ''' <summary>
    ''' Stops first, so each SetTimer(True) gives a single zoom.
    ''' </summary>
    Private Sub m_timerInspector_Tick() Handles m_timerInspector.TimerTick
        On Error GoTo errLabel

        m_timerInspector.StopTimer()
        WriteToLog("TimerTick", "Zooming Inspector")
        Call ZoomInspector(m_olInsp, False)

        Exit Sub

errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.timerInspectorTick")
        Exit Sub
    End Sub

    ''' <summary>
    ''' One-shot like the inspector timer. It zooms the stored explorer, then starts the check timer
    ''' and sets the match counter to 0.
    ''' </summary>
    Private Sub m_timerExplorer_Tick() Handles m_timerExplorer.TimerTick
        On Error GoTo errLabel
        m_timerExplorer.StopTimer()
        WriteToLog("TimerTick", "Zooming Explorer")

        Call ZoomExplorer(m_olExplorer, False)

        ' Created once, with a fixed 200 ms interval that does not come from settings.
        If m_timerCheckZoom Is Nothing Then
            m_timerCheckZoom = New COutlookTimer()
            m_timerCheckZoom.CallerSection = m_section
            m_timerCheckZoom.CallerFriendlyName = m_friendlyName
            m_timerCheckZoom.Interval = 200

        End If

        ' Check if Outlook is buggy
        m_timerCheckZoom.StartTimer()
        zoomSuccessCounter = 0

        Exit Sub

errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.timerExplorerTick")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Example with ZoomPercentage 150: a reading of 120 zooms again and sets the counter to 0.
    ''' Five readings of 150 then raise it to 5, which is above 4 and stops the timer. A reading of
    ''' 0 stops it at once. The check always compares with the stored setting, even after a button
    ''' reset to 100.
    ''' </summary>
    Private Sub m_timerCheckZoom_Tick() Handles m_timerCheckZoom.TimerTick
        On Error GoTo errLabel
        Dim explorerZoom As Integer
        Dim elnetoSettingZoom As Integer
        explorerZoom = ZoomExplorerGetZoom(m_olExplorer)
        If explorerZoom = 0 Then
            ' if 0, it is likely that zoom is not set
            m_timerCheckZoom.StopTimer()
        Else
            WriteToLog("TimerTick", "Checking Zoom Settings. Outlook Zoom Setting = " & explorerZoom)
            ' CLng converts the stored text. A missing setting gives the default "150".
            elnetoSettingZoom = CLng(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ZoomPercentage", "150"))

            If explorerZoom <> elnetoSettingZoom Then
                ' Set Zoom again
                WriteToLog("TimerTick", "Mismatch found. Setting zoom again")
                ZoomExplorer(m_olExplorer)
                zoomSuccessCounter = 0
            Else
                ' Zoom is matching
                zoomSuccessCounter = zoomSuccessCounter + 1
            End If

            If zoomSuccessCounter > 4 Then
                WriteToLog("m_timerCheckZoom TimerTick", "m_timerCheckZoom Stopped. Counter = " & zoomSuccessCounter)
                m_timerCheckZoom.StopTimer()
            End If
        End If
        Exit Sub

errLabel:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "ZoomEmailWindows.m_timerCheckZoom")
        Exit Sub
    End Sub

End Class
