' Stand-in for ElnetoInterfaceEngine, the interface assembly of the engine that loads modules
' into Outlook: the calls between the engine (IEngineAPI) and a module (IModuleAPI).
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Namespace ElnetoInterfaceEngine

    Public Interface IModuleAPI
        ReadOnly Property Key As String
        ReadOnly Property RegistryName As String
        ReadOnly Property FriendlyName As String
        ReadOnly Property User As String
        ReadOnly Property Version As String
        Function YSStartup(ByRef Engine As Object) As Integer
        Function YSShutdown() As Integer
        Function YSSendMessage(ByRef theMessage As String) As String
        Function YSExplorerOpen(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerClose(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerActivate(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerDeactivate(ByVal explorer As Outlook.Explorer) As Integer
        Function YSInspectorOpen(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorClose(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorActivate(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer
        Function YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer
        Function YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer
        Function YSHotkeyAction(ByRef theHotkey As HookLibrary.KeyStroke) As Integer
        Function YSItemEvent(ByRef EventSelector As EventSelectors.EventSelectorType, ByRef item As Object,
                             ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer
    End Interface

    Public Interface IEngineAPI
        ReadOnly Property olApp As Outlook.Application
        Function YSSubscribeToItemEvent(ByVal addIn As IModuleAPI, ByVal selector As EventSelectors.EventSelectorType,
                                        ByVal folderEntryId As String, ByVal folderStoreId As String) As Integer
        ''' <summary>Adds a button to the explorer's toolbar; 0 on success.</summary>
        Function YSAddButtonExplorer(ByVal addIn As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer,
                                     ByVal tooltip As String, ByVal beginGroup As Boolean, ByVal explorer As Outlook.Explorer,
                                     ByVal tag As String, ByVal caption As String) As Integer
        ''' <summary>Adds a button to the inspector's toolbar; 0 on success.</summary>
        Function YSAddButtonInspector(ByVal addIn As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer,
                                      ByVal tooltip As String, ByVal beginGroup As Boolean, ByVal inspector As Outlook.Inspector,
                                      ByVal tag As String, ByVal caption As String) As Integer
        Function YSFindButtonExplorer(ByVal tooltip As String) As CommandBarButton
        Function YSFindButtonInspector(ByVal tooltip As String, ByVal inspector As Outlook.Inspector) As CommandBarButton
        Sub WriteToLog(ByVal addIn As IModuleAPI, ByVal functionName As String, ByVal message As String)
    End Interface

    Namespace EventSelectors
        Public Enum EventSelectorType
            Explorer
            Folder
        End Enum
    End Namespace

    Namespace HookLibrary
        ''' <summary>A hotkey the engine passes on; the module takes none.</summary>
        Public Class KeyStroke
        End Class
    End Namespace

End Namespace
