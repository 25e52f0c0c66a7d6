' Stand-in for the host engine's interface library: the interfaces between the engine and its
' modules, and CEngine, a stand-in engine over a stand-in Outlook that writes to the console.

Namespace ElnetoInterfaceEngine

    Public Class EventSelectors
        Public Enum EventSelectorType
            None
        End Enum
    End Class

    Public Interface IModuleAPI
        ReadOnly Property Key As String
        ReadOnly Property RegistryName As String
        ReadOnly Property FriendlyName As String
        ReadOnly Property User As String
        ReadOnly Property Version As String
        Function YSStartup(ByRef Engine As Object) As Integer
        Function YSShutdown() As Integer
        Function YSSendMessage(ByRef theMessage As String) As String
        Function YSExplorerOpen(ByVal explorer As Explorer) As Integer
        Function YSExplorerClose(ByVal explorer As Explorer) As Integer
        Function YSExplorerActivate(ByVal explorer As Explorer) As Integer
        Function YSExplorerDeactivate(ByVal explorer As Explorer) As Integer
        Function YSInspectorOpen(ByVal inspector As Inspector) As Integer
        Function YSInspectorClose(ByVal inspector As Inspector) As Integer
        Function YSInspectorActivate(ByVal inspector As Inspector) As Integer
        Function YSInspectorDeactivate(ByVal inspector As Inspector) As Integer
        Function YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer
        Function YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer
        Function YSHotkeyAction(ByRef theHotkey As HookLibrary.KeyStroke) As Integer
        Function YSItemEvent(ByRef EventSelector As EventSelectors.EventSelectorType, ByRef item As Object, ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer
    End Interface

    Public Interface IEngineAPI
        ReadOnly Property olApp As Application
        Sub YSAddButtonExplorer(ByVal caller As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer, ByVal caption As String, ByVal beginGroup As Boolean, ByVal explorer As Explorer, ByVal callerSection As String, ByVal callerFriendlyName As String)
        Sub YSAddButtonInspector(ByVal caller As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer, ByVal caption As String, ByVal beginGroup As Boolean, ByVal inspector As Inspector, ByVal callerSection As String, ByVal callerFriendlyName As String)
        Sub WriteToLog(ByVal caller As IModuleAPI, ByVal functionName As String, ByVal message As String)
    End Interface

    ''' <summary>
    ''' Stand-in engine: hands the modules its Outlook and writes added buttons and log lines to
    ''' the console.
    ''' </summary>
    Public Class CEngine
        Implements IEngineAPI

        Private ReadOnly m_olApp As Application

        Public Sub New(ByVal outlookApp As Application)
            m_olApp = outlookApp
        End Sub

        Public ReadOnly Property olApp As Application Implements IEngineAPI.olApp
            Get
                Return m_olApp
            End Get
        End Property

        Public Sub YSAddButtonExplorer(ByVal caller As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer, ByVal caption As String, ByVal beginGroup As Boolean, ByVal explorer As Explorer, ByVal callerSection As String, ByVal callerFriendlyName As String) Implements IEngineAPI.YSAddButtonExplorer
            Console.WriteLine("[{0}] explorer button {1} added: {2}", callerSection, buttonId, caption)
        End Sub

        Public Sub YSAddButtonInspector(ByVal caller As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer, ByVal caption As String, ByVal beginGroup As Boolean, ByVal inspector As Inspector, ByVal callerSection As String, ByVal callerFriendlyName As String) Implements IEngineAPI.YSAddButtonInspector
            Console.WriteLine("[{0}] inspector button {1} added: {2}", callerSection, buttonId, caption)
        End Sub

        Public Sub WriteToLog(ByVal caller As IModuleAPI, ByVal functionName As String, ByVal message As String) Implements IEngineAPI.WriteToLog
            Console.WriteLine("[{0}] {1}: {2}", caller.RegistryName, functionName, message)
        End Sub
    End Class

End Namespace
