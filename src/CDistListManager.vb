' Plugs a distribution-list helper into a host engine through IModuleAPI: the engine hands over
' its object at startup, then calls back when explorers and inspectors open or close, when toolbar
' buttons are clicked and when subscribed item events fire. Opening an explorer seeds default
' registry settings, records the Deleted Items folder and subscribes to its additions and to
' explorer folder switches. Opening an inspector adds a button chosen by the item's type,
' snapshots a contact's email addresses per inspector, and for distribution lists tracks one
' shared watched list whose property changes save it and refresh the member count on its button.
' Button clicks open forms or a summary box, and contacts arriving in Deleted Items trigger an
' offer to remove their list memberships.
Option Strict Off
Option Explicit On

Imports ElnetoInterfaceEngine
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core
Imports DistListManager.DistListManagerShared
Imports ElnetoShared

<System.Runtime.InteropServices.ProgId("CDistListManager_NET.CDistListManager")> Public Class CDistListManager
    Implements IModuleAPI

    ''' <summary>
    ''' Returned through IModuleAPI.Key and also written to the registry as AddInId at startup.
    ''' </summary>
    Private Const m_addInId As Integer = 35

    ''' <summary>
    ''' Tooltips double as lookup keys: SetButtonState finds the explorer button by
    ''' m_explorerTooltip, and the PropertyChange handler finds the list button by
    ''' m_inspectorDistListTooltip, so changing this text changes what those lookups must match.
    ''' </summary>
    Private Const m_explorerTooltip As String = "Add Selected Items To Distribution List"
    Private Const m_inspectorEmailTooltip As String = "Add Recipients To Distribution List"
    Private Const m_inspectorContactTooltip As String = "Inspect Distribution List Memberships"
    Private Const m_inspectorDistListTooltip As String = "Click for more info about this list"

    ''' <summary>
    ''' These ids come back to YSButtonAction; only the explorer id is tested there, and any other
    ''' id takes the inspector branch, which picks its action from the active item's type rather
    ''' than from the id.
    ''' </summary>
    Private Const m_explorerButtonId As Integer = 1
    Private Const m_inspectorEmailButtonId As Integer = 2
    Private Const m_inspectorContactButtonId As Integer = 3
    Private Const m_inspectorDistListButtonId As Integer = 4

    Private m_engine As IEngineAPI


    ''' <summary>
    ''' Set on each explorer open and compared in YSItemEvent to recognise events from Deleted
    ''' Items; only the entry id is compared, the store id is just kept.
    ''' </summary>
    Private m_deletedItemsFolderEntryId As String
    Private m_deletedItemsFolderStoreId As String

    ''' <summary>
    ''' Counts list inspectors opened while InspectorButtonWanted is nonzero; YSInspectorClose
    ''' decrements under the same condition and releases m_dl once the count is zero or below.
    ''' </summary>
    Private m_referenceCount As Integer

    ''' <summary>
    ''' The addresses of each open contact inspector, so a second contact inspector does not
    ''' overwrite the addresses of the first.
    ''' </summary>
    Private m_oldEmailAddresses As New Dictionary(Of Outlook.Inspector, EmailAddresses)

    ''' <summary>
    ''' Snapshot of a contact's three email addresses taken when its inspector opens, handed to the
    ''' memberships form as the earlier values.
    ''' </summary>
    Private Structure EmailAddresses
        Dim Email1 As String
        Dim Email2 As String
        Dim Email3 As String
    End Structure

    ''' <summary>
    ''' WithEvents routes PropertyChange of this single list to m_dl_PropertyChange; assigning
    ''' Nothing detaches the handler.
    ''' </summary>
    Private WithEvents m_dl As Outlook.DistListItem

    Private Sub Class_Terminate_Renamed()
        m_dl = Nothing
    End Sub

    Private ReadOnly Property IModuleAPI_Key() As String Implements IModuleAPI.Key
        Get
            ' Option Strict Off lets the integer constant convert implicitly to the string "35".
            IModuleAPI_Key = m_addInId
        End Get
    End Property

    Private ReadOnly Property IModuleAPI_RegistryName() As String Implements IModuleAPI.RegistryName
        Get
            IModuleAPI_RegistryName = "DistListManager"
        End Get
    End Property

    Private ReadOnly Property IModuleAPI_FriendlyName() As String Implements IModuleAPI.FriendlyName
        Get
            IModuleAPI_FriendlyName = "Distribution List Manager"
        End Get
    End Property

    Private ReadOnly Property IModuleAPI_User() As String Implements IModuleAPI.User
        Get
            IModuleAPI_User = CYSUtil.YSUtil_GetUserNameFromVolumeLicenses
        End Get
    End Property

    Private ReadOnly Property IModuleAPI_Version() As String Implements IModuleAPI.Version
        Get
            IModuleAPI_Version = My.Application.Info.Version.ToString
        End Get
    End Property

    Private Function IModuleAPI_YSStartup(ByRef Engine As Object) As Integer Implements IModuleAPI.YSStartup
        On Error GoTo hell

        ' Only the first engine passed is kept; later startups leave m_engine as it is.
        If IsNothing(m_engine) Then
            m_engine = Engine
        End If

        ' Stored under the app title and the "DistListManager" section, the same place every other
        ' setting of this class lives.
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "AddInId", m_addInId)
        Exit Function

hell:
        ' The error is shown and cleared, and the function returns its default of 0.
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description(), MsgBoxStyle.OkOnly, "DistListManager.Startup")
        Err.Clear()
    End Function

    Private Function IModuleAPI_YSShutdown() As Integer Implements IModuleAPI.YSShutdown
        On Error GoTo hell

        Dim objMapiUtils As Redemption.MAPIUtils

        ' The MAPI utility is created through its ProgID only to call Cleanup, before logging and
        ' before the engine reference is dropped.
        objMapiUtils = CreateObject("SSOutlook.SSMAPIUtils")
        objMapiUtils.Cleanup()
        objMapiUtils = Nothing

        Dim util As New CLog()
        util.SaveMessage("DistListManager", "Shutdown", "DistListManager is stopping", False)

        util = Nothing
        ' Dropping m_dl detaches its event handler, and with m_engine gone the handlers that test
        ' it for Nothing do no work.
        m_dl = Nothing
        m_engine = Nothing

        Exit Function
hell:
        CYSUtil.YSUtil_MsgBox("Error ocurred during shutdown.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.YSShutdown")
    End Function

    ''' <summary>
    ''' Treats a MembershipCheck of "2", the default when the key is missing, as never configured;
    ''' then it writes the defaults, including the default Contacts folder as the single folder
    ''' entry with index 0 keys and FolderCount "1". Afterwards MembershipCheck is "1", so later
    ''' calls only read it; any stored value other than 2 leaves every setting untouched.
    ''' </summary>
    Private Sub EnsureDefaultSettings()
        On Error GoTo hell
        ' iErrLine is a coarse progress marker shown in the error box: 4 before the first read, 6
        ' after it, so any failure in the writes reports 6.
        Dim iErrLine As Integer = 4
        Dim oOLApp As Outlook.Application
        Dim oNS As Outlook.NameSpace
        Dim oMF As Outlook.MAPIFolder

        Dim iMembershipCheck As Integer

        iMembershipCheck = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "MembershipCheck", "2"))
        iErrLine = 6

        If iMembershipCheck = 2 Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "MembershipCheck", "1")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "FullNamesWanted", "False")
            ' ListLimit and SaveWanted are passed as Integer and Boolean; SaveSetting stores them
            ' as strings such as "500" and "True", which later readers convert back.
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "ListLimit", 500)
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "SaveWanted", True)

            oOLApp = m_engine.olApp
            oNS = oOLApp.GetNamespace("MAPI")
            ' When the namespace or the Contacts folder is missing the folder keys are skipped,
            ' yet MembershipCheck is already "1", so these defaults are not attempted again.
            If Not IsNothing(oNS) Then
                oMF = oNS.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
                If Not IsNothing(oMF) Then
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "FolderCount", "1")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "FolderName0", oMF.Name)
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "FolderEntryId0", oMF.EntryID)
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "FolderStoreId0", oMF.StoreID)

                End If

                oMF = Nothing
            End If
            oNS = Nothing
            oOLApp = Nothing
        End If
        Exit Sub
hell:
        CYSUtil.YSUtil_MsgBox("Error occurred at line " & iErrLine & ".  Reason:" & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.EnsureDefaultSettings")
        Err.Clear()
    End Sub

    Private Function IModuleAPI_YSSendMessage(ByRef theMessage As String) As String Implements IModuleAPI.YSSendMessage
        On Error GoTo hell

        ' Every message gets "noerror" without being examined.
        Return "noerror"
        Exit Function

hell:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description(), MsgBoxStyle.OkOnly, "DistListManager.SendMessage")
    End Function

    Private Function IModuleAPI_YSExplorerOpen(ByVal explorer As Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerOpen
        If Not IsNothing(m_engine) Then
            ' Runs on every explorer open; after the first run it only reads MembershipCheck.
            EnsureDefaultSettings()

            ' The explorer subscription takes empty ids and makes the engine deliver explorer
            ' events to YSItemEvent, which passes the item to FolderSwitch.
            m_engine.YSSubscribeToItemEvent(Me, EventSelectors.EventSelectorType.Explorer, "", "")
            Dim oOLApp As Outlook.Application
            Dim oNS As Outlook.NameSpace
            Dim oMF As Outlook.MAPIFolder

            oOLApp = m_engine.olApp
            oNS = oOLApp.GetNamespace("MAPI")
            oMF = oNS.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems)

            ' Each explorer open overwrites these with the current default Deleted Items folder
            ' and subscribes to that folder again.
            m_deletedItemsFolderEntryId = oMF.EntryID
            m_deletedItemsFolderStoreId = oMF.StoreID

            m_engine.YSSubscribeToItemEvent(Me, EventSelectors.EventSelectorType.Folder, oMF.EntryID, oMF.StoreID)

            oMF = Nothing
            oNS = Nothing
            oOLApp = Nothing

            Dim lButtonWanted As Integer
            ' A missing key yields "1", so the button is added by default; any stored nonzero
            ' value also adds it.
            lButtonWanted = GetSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "ExplorerButtonWanted", "1")
            If lButtonWanted <> 0 Then
                m_engine.YSAddButtonExplorer(Me, m_explorerButtonId, 258, m_explorerTooltip, False, explorer, _
                    "DistListManager", "Add To Distribution List")
            End If
        End If
    End Function

    Private Function IModuleAPI_YSExplorerClose(ByVal explorer As Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerClose

    End Function

    Private Function IModuleAPI_YSExplorerActivate(ByVal explorer As Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerActivate

    End Function

    Private Function IModuleAPI_YSExplorerDeactivate(ByVal explorer As Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerDeactivate

    End Function

    Private Function YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer

    End Function

    ''' <summary>
    ''' Chooses the work by the type name of the inspector's item: contacts get the memberships
    ''' button plus an address snapshot, mail and post items get the add button, and lists get a
    ''' member-count button and may become the watched m_dl.
    ''' </summary>
    Private Function IModuleAPI_YSInspectorOpen(ByVal inspector As Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorOpen
        On Error GoTo Hell
        Dim iErrLine As Integer = 2

        Dim lButtonWanted As Integer
        Dim oSafeContact As Object
        Dim oDL As Outlook.DistListItem
        Dim oCmdBar As Office.CommandBar
        Dim oldAddresses As EmailAddresses

        ' Read once and used by all three branches.
        lButtonWanted = GetSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "InspectorButtonWanted", "1")
        If CYSUtil.OutlookTypeName(inspector.CurrentItem) = "ContactItem" Then
            If lButtonWanted <> 0 Then
                m_engine.YSAddButtonInspector(Me, m_inspectorContactButtonId, 258, m_inspectorContactTooltip, _
                    False, inspector, "", "")
            End If

            ' The snapshot is taken through the safe-contact wrapper even when no button is
            ' wanted; indexer assignment overwrites an existing entry for the same inspector
            ' instead of throwing as Add would.
            oSafeContact = CreateObject("SSOutlook.SSSafeContactItem")
            oSafeContact.item = inspector.CurrentItem
            oldAddresses.Email1 = oSafeContact.Email1Address
            oldAddresses.Email2 = oSafeContact.Email2Address
            oldAddresses.Email3 = oSafeContact.Email3Address
            m_oldEmailAddresses(inspector) = oldAddresses
            oSafeContact = Nothing
        ElseIf CYSUtil.OutlookTypeName(inspector.CurrentItem) = "MailItem" Or CYSUtil.OutlookTypeName(inspector.CurrentItem) = "PostItem" Then
            If lButtonWanted <> 0 Then
                m_engine.YSAddButtonInspector(Me, m_inspectorEmailButtonId, _
                    258, m_inspectorEmailTooltip, _
                    False, inspector, "DistListManager", "Add To Distribution List")
            End If
        ElseIf CYSUtil.OutlookTypeName(inspector.CurrentItem) = "DistListItem" Then
            If lButtonWanted <> 0 Then
                ' Counted only when the button is wanted, mirroring the decrement condition in
                ' YSInspectorClose.
                m_referenceCount = m_referenceCount + 1
                ' The first list opened becomes m_dl and later ones do not replace it, so the
                ' PropertyChange handler reacts only to that list.
                If IsNothing(m_dl) Then
                    m_dl = inspector.CurrentItem
                End If

                oDL = inspector.CurrentItem
                If Not IsNothing(oDL) Then
                    ' The caption carries the live count, for example "Distribution List Members:
                    ' 12" for a list with 12 members.
                    Dim result As Integer = m_engine.YSAddButtonInspector(Me, m_inspectorDistListButtonId, _
                         258, m_inspectorDistListTooltip, _
                         False, inspector, "DistListManager", "Distribution List Members: " & oDL.MemberCount)
                    ' A nonzero result is treated as failure, matching the log text "0 = success";
                    ' the toolbar is then looked up by name, deleted if found, and the button
                    ' added a second time with that result logged.
                    If result <> 0 Then
                        ' Removes the white box from the button.
                        On Error Resume Next
                        ' Resume Next makes a missing toolbar leave oCmdBar as Nothing instead of
                        ' jumping to Hell; normal error handling is restored on the next line.
                        oCmdBar = inspector.CommandBars("Elneto Software")
                        On Error GoTo Hell
                        If IsNothing(oCmdBar) Then
                            WriteToLog("YSInspectorOpen", "Error occurred.  Could not find Elneto Software toolbar in the inspector!")
                        Else
                            oCmdBar.Delete()
                            result = m_engine.YSAddButtonInspector(Me, m_inspectorDistListButtonId, _
                             258, m_inspectorDistListTooltip, _
                             False, inspector, "DistListManager", "Distribution List Members: " & oDL.MemberCount)
                            WriteToLog("YSInspectorOpen", "Button Add result: " & result & " ' 0 = success")
                        End If
                        oCmdBar = Nothing


                    End If
                End If
                oDL = Nothing
            End If
        End If

        Exit Function

Hell:
        CYSUtil.YSUtil_MsgBox("Error occurred at line " & iErrLine & "; Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.YSInspectorOpen")
        Err.Clear()
    End Function

    ''' <summary>
    ''' The address snapshot is removed for inspectors of every type; Dictionary.Remove returns
    ''' False without error when the key is absent.
    ''' </summary>
    Private Function IModuleAPI_YSInspectorClose(ByVal inspector As Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorClose
        On Error GoTo hell

        Dim lButtonWanted As Integer
        m_oldEmailAddresses.Remove(inspector)
        If CYSUtil.OutlookTypeName(inspector.CurrentItem) = "DistListItem" Then
            lButtonWanted = GetSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "InspectorButtonWanted", "1")
            If lButtonWanted <> 0 Then
                m_referenceCount = m_referenceCount - 1
                ' Written as Not (> 0) so that both zero and a negative count release m_dl.
                If Not (m_referenceCount > 0) Then
                    m_dl = Nothing
                End If
            End If
        End If
        Exit Function
hell:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description(), MsgBoxStyle.OkOnly, "DistListManager.YSInspectorClose")
    End Function

    Private Function IModuleAPI_YSInspectorActivate(ByVal inspector As Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorActivate

    End Function

    Private Function IModuleAPI_YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorDeactivate

    End Function

    'CancelDefault flag true tells rulengine to cancel default code
    Private Function IModuleAPI_YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer Implements IModuleAPI.YSButtonAction
        ' Uses the explorer branch only for the explorer button id; otherwise it dispatches on the
        ' active inspector's item type: mail or post opens the add form modally, a contact opens
        ' the memberships form modelessly with the stored addresses, and a list shows a summary
        ' box. CancelDefault is never set.
        On Error GoTo hell
        Dim iErrLine As Integer
        Dim oOLApp As Outlook.Application
        Dim oExp As Outlook.Explorer
        Dim oInsp As Outlook.Inspector
        Dim oSel As Outlook.Selection
        Dim oDL As Outlook.DistListItem

        Dim oForm As frmAddToDL
        Dim oForm2 As frmMemberships

        If buttonId = m_explorerButtonId Then
            iErrLine = 2
            oOLApp = m_engine.olApp
            oExp = oOLApp.ActiveExplorer
            iErrLine = 4
            oSel = oExp.Selection
            iErrLine = 6
            ' With an empty selection only a hint is shown; otherwise the form receives the
            ' selection, runs modally and is disposed once closed.
            If oSel.Count = 0 Then
                MsgBox("There are no items selected.  Please select some by clicking on the ones you want while holding down the CTRL key.", MsgBoxStyle.OkOnly, "Distribution List Manager")
            Else
                oForm = New frmAddToDL()
                oForm.MySelection = oSel
                oForm.ShowDialog()
                oForm.Dispose()
            End If
            oSel = Nothing
            oExp = Nothing
            oOLApp = Nothing
        Else
            oOLApp = m_engine.olApp
            oInsp = oOLApp.ActiveInspector()
            If CYSUtil.OutlookTypeName(oInsp.CurrentItem) = "MailItem" Or CYSUtil.OutlookTypeName(oInsp.CurrentItem) = "PostItem" Then
                oForm = New frmAddToDL()
                iErrLine = 10
                oForm.MyEmailItem = oInsp.CurrentItem
                iErrLine = 12
                oForm.MyOutlookApplication = oOLApp
                oForm.ShowDialog()
                oForm.Dispose()
            ElseIf CYSUtil.OutlookTypeName(oInsp.CurrentItem) = "ContactItem" Then
                oForm2 = New frmMemberships()
                iErrLine = 20
                ' The dictionary lookup below uses this inspector as the key, so it must match an
                ' entry stored by YSInspectorOpen.
                oInsp = oOLApp.ActiveInspector()
                iErrLine = 22
                oForm2.OldEmail1 = m_oldEmailAddresses(oInsp).Email1
                oForm2.OldEmail2 = m_oldEmailAddresses(oInsp).Email2
                oForm2.OldEmail3 = m_oldEmailAddresses(oInsp).Email3
                iErrLine = 24
                oForm2.Contact = oInsp.CurrentItem
                ' Show keeps the form modeless, so it is not disposed here.
                oForm2.Show()
                oInsp = Nothing
            ElseIf CYSUtil.OutlookTypeName(oInsp.CurrentItem) = "DistListItem" Then
                iErrLine = 30
                oDL = oInsp.CurrentItem
                If Not IsNothing(oDL) Then
                    iErrLine = 32
                    MsgBox("Members: " & oDL.MemberCount & vbCrLf & _
                                "Created: " & oDL.CreationTime & vbCrLf & _
                                "Last Modified: " & oDL.LastModificationTime, _
                                MsgBoxStyle.OkOnly, "Distribution List Manager (" & oDL.DLName & ")")
                End If
                oDL = Nothing
            End If

            oInsp = Nothing
            oOLApp = Nothing
        End If

        Exit Function
hell:
        CYSUtil.YSUtil_MsgBox("Error occurred at line " & iErrLine & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.YSButtonAction")
        ' Marker 30 means the failure came from reading the item as a DistListItem, so a second
        ' box reports the item's actual type name.
        If iErrLine = 30 Then
            CYSUtil.YSUtil_MsgBox("Typename: " & TypeName(oInsp.CurrentItem), MsgBoxStyle.OkOnly, "DistListManager.YSButtonAction")
        End If
    End Function

    Private Function IModuleAPI_YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer Implements IModuleAPI.YSMenuAction

    End Function

    Private Function IModuleAPI_YSHotkeyAction(ByRef theHotkey As HookLibrary.KeyStroke) As Integer Implements IModuleAPI.YSHotkeyAction

    End Function

    Private Function IModuleAPI_YSItemEvent(ByRef EventSelector As EventSelectors.EventSelectorType, ByRef item As Object, _
                                            ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer Implements IModuleAPI.YSItemEvent
        On Error GoTo hell

        ' Folder events count only when their entry id matches the cached Deleted Items id; for
        ' explorer events the item itself is handed on as the explorer.
        If EventSelector = EventSelectors.EventSelectorType.Folder Then
            If folderEntryId = m_deletedItemsFolderEntryId Then
                HandleDeletedItemsFolderAdd(item)
            End If
        ElseIf EventSelector = EventSelectors.EventSelectorType.Explorer Then
            FolderSwitch(item)
        End If

        Exit Function
hell:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.YSItemEvent")
    End Function

    ''' <summary>
    ''' Forwards to the engine with this module as the source, so m_engine must already be set.
    ''' </summary>
    Private Sub WriteToLog(ByRef functionName As String, ByRef msg As String)
        m_engine.WriteToLog(Me, functionName, msg)
    End Sub

    ''' <summary>
    ''' Reacts only while the active inspector shows m_dl: it saves through the safe list wrapper
    ''' when SaveWanted allows, then rewrites the list button's caption with the wrapper's member
    ''' count, finding the button by its tooltip.
    ''' </summary>
    Private Sub m_dl_PropertyChange(ByVal Name As String) Handles m_dl.PropertyChange
        Dim oCmdBtn As Office.CommandBarButton
        Dim oOLApp As Outlook.Application
        Dim oInsp As Outlook.Inspector
        Dim oSafe As Redemption.SafeDistList
        Dim bSaveWanted As Boolean

        If Not IsNothing(m_engine) Then
            oOLApp = m_engine.olApp
            oInsp = oOLApp.ActiveInspector()
            ' Only when the active inspector shows m_dl, so no other item is saved or counted.
            If Not IsNothing(oInsp) AndAlso oInsp.CurrentItem Is m_dl Then
                oSafe = CreateObject("SSOutlook.SSSafeDistList")
                oSafe.Item = oInsp.CurrentItem
                ' A missing key defaults to True, and the stored string "True" or "False" converts
                ' implicitly to Boolean.
                bSaveWanted = GetSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "SaveWanted", True)
                If bSaveWanted = True Then
                    oSafe.Save()
                End If
                oCmdBtn = m_engine.YSFindButtonInspector(m_inspectorDistListTooltip, oInsp)
                If Not IsNothing(oCmdBtn) Then
                    WriteToLog("PropertyChange", "Found Inspector Button through prop: " & Name)
                    oCmdBtn.Caption = "Distribution List Members: " & oSafe.MemberCount
                End If
                oCmdBtn = Nothing
                oSafe = Nothing
            End If
            oInsp = Nothing
            oOLApp = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Enables the explorer button only for a folder with at least one item whose default item type
    ''' is mail, post or contact; a folder named "Personal Folders" is disabled by name. An empty
    ''' Inbox disables it, a Contacts folder with 3 items enables it, and a Nothing folder leaves
    ''' the state unchanged.
    ''' </summary>
    Private Function FolderSwitch(ByRef olExplorer As Outlook.Explorer) As Integer
        On Error GoTo hell

        Dim oFolder As Outlook.MAPIFolder
        Dim bEnable As Boolean
        Dim oItems As Outlook.Items

        oFolder = olExplorer.CurrentFolder
        bEnable = False

        If Not IsNothing(oFolder) Then
            If oFolder.Name = "Personal Folders" Then
                bEnable = False ' disable the outlook button since you can't do anything in this folder anyway
            Else
                oItems = oFolder.Items
                If oItems.Count > 0 Then
                    If oFolder.DefaultItemType = Outlook.OlItemType.olMailItem Or _
                        oFolder.DefaultItemType = Outlook.OlItemType.olPostItem Or _
                        oFolder.DefaultItemType = Outlook.OlItemType.olContactItem Then
                        bEnable = True
                    End If
                End If
                oItems = Nothing
            End If
            SetButtonState(bEnable)
        End If
        oFolder = Nothing
        Exit Function
hell:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.FolderSwitch")
        oFolder = Nothing
    End Function

    Private Sub SetButtonState(ByRef enable As Boolean)

        On Error GoTo hell
        Dim oCmdBtn As Office.CommandBarButton
        If Not IsNothing(m_engine) Then
            ' The button is located by tooltip, which must equal the text given to
            ' YSAddButtonExplorer.
            oCmdBtn = m_engine.YSFindButtonExplorer(m_explorerTooltip)
            If Not IsNothing(oCmdBtn) Then
                oCmdBtn.Enabled = enable
            End If

        End If
        oCmdBtn = Nothing
        Exit Sub
hell:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.SetButtonState")
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Runs for every item added to Deleted Items but acts only on contacts, and only while
    ''' MembershipCheck is nonzero. IgnoreDLs works as a one-shot flag: any value other than "False"
    ''' skips this deletion's check and is reset to "False", so the next deletion is checked again.
    ''' </summary>
    Private Sub HandleDeletedItemsFolderAdd(ByRef item As Object)
        On Error GoTo hell

        WriteToLog("HandleDeletedItemsFolderAdd", CYSUtil.OutlookTypeName(item) & " is being deleted")

        If CYSUtil.OutlookTypeName(item) = "ContactItem" Then
            Dim lMembershipCheck As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "MembershipCheck", "1")
            If lMembershipCheck <> 0 Then
                Dim sIgnoreDLs As String = GetSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "IgnoreDLs", "False")

                If sIgnoreDLs = "False" Then
                    Dim oDLItems As CDistListItems
                    Dim sName As String
                    Dim vbMsgBoxRes As MsgBoxResult

                    oDLItems = New CDistListItems()
                    ' The collection is built from the contact's own session; its Count supplies
                    ' the number of lists quoted in the prompt, and zero skips the prompt.
                    oDLItems.Initialize(item.Session, item, "")
                    If oDLItems.Count > 0 Then
                        ' The name shown falls back from FullName to CompanyName to "This
                        ' contact".
                        sName = item.FullName
                        If sName = "" Then
                            sName = item.CompanyName
                            If sName = "" Then
                                sName = "This contact"
                            End If
                        End If

                        vbMsgBoxRes = MsgBox(sName & " belonged to " & oDLItems.Count & " distribution lists.  Do you want to remove this contact from those distribution lists?", MsgBoxStyle.YesNo, "Distribution List Manager")
                        ' The log repeats the prompt followed by the answer as an integer, 6 for
                        ' Yes and 7 for No.
                        WriteToLog("HandleDeletedItemsFolderAdd", sName & " belonged to " & oDLItems.Count & " distribution lists.  Do you want to remove this contact from those distribution lists: " & CInt(vbMsgBoxRes))
                        If vbMsgBoxRes = MsgBoxResult.Yes Then
                            oDLItems.QuitMemberships()
                        End If
                    End If
                    oDLItems = Nothing
                Else
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "DistListManager", "IgnoreDLs", "False")
                End If
            End If
        End If

        Exit Sub

hell:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.HandleDeletedItemsFolderAdd")
    End Sub

End Class
