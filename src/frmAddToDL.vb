' Dialog that adds Outlook recipients or contacts to a distribution list: either an existing list
' from the configured contact folders, or a new list created in a folder the user picks. The
' caller passes in the Outlook application, the current selection and, optionally, a single item
' through the write-only properties before the form loads. Load then fills the combo box and the
' parallel m_DLs collection from the folders listed in the DistListManager registry settings.
' cmdOK_Click creates the helper m_utils, then sends either the single item or each selected item
' through AddRecipientsToDL and AddRecip, which apply the list limit, duplicate check and
' self-exclusion before adding. The last list used and the checkbox choices are saved back to the
' same registry section, so the next Load can restore them.
Option Strict Off
Option Explicit On
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Form state lives in the m_ fields below; the write-only properties must be set before the form
''' is shown, because Load reads m_olApp or m_selection right away.
''' </summary>
Friend Class frmAddToDL
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Win32 call used at the end of Load to bring the dialog in front of the Outlook window; the
    ''' form handle is narrowed to Integer to match this declaration.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As Integer
	
	''' <summary>
	''' Distribution list items found by Load, in the same order as the combo box entries; the
	''' Collection is 1-based while the combo index is 0-based, so lookups add or subtract one.
	''' </summary>
	Private m_DLs As Collection
	''' <summary>
	''' Items selected in Outlook; AddDLMembers walks it, and a Count above 100 turns on the
	''' progress label and turns off duplicate checking.
	''' </summary>
	Private m_selection As Microsoft.Office.Interop.Outlook.Selection
	Private m_checkSelfRemoval As Boolean
	''' <summary>
	''' Phrases from the ExcludeNames setting that IsMe matches against each recipient's name and
	''' address.
	''' </summary>
	Private m_addresses As ElnetoShared.CKeywords
	''' <summary>
	''' If the caller never sets this, Load takes it from m_selection, so at least one of the two
	''' must be supplied.
	''' </summary>
	Private m_olApp As Microsoft.Office.Interop.Outlook.Application
	''' <summary>
	''' Single item whose recipients or contact data are added instead of the selection when it is
	''' not Nothing.
	''' </summary>
	Private m_olItem As Object
	''' <summary>
	''' Set once the security-prompt notice has been shown, so the notice appears only once per load
	''' or per AddDLMembers run.
	''' </summary>
	Private m_warned As Boolean
	''' <summary>
	''' Late-bound helper created by cmdOK_Click and used by AddRecipientsToDL to build recipients;
	''' it is Nothing until OK is pressed, so the add routines rely on being called from there.
	''' </summary>
	Private m_utils As Object

    ''' <summary>
    ''' Read in cmdOK_Click: when set, only this item is processed and the selection is ignored.
    ''' </summary>
    Public WriteOnly Property MyEmailItem() As Object
		Set(ByVal Value As Object)


            m_olItem = Nothing

            m_olItem = Value

        End Set
	End Property
	
	''' <summary>
	''' Accepts any object; with Option Strict Off, the assignment is converted to the Outlook
	''' Application type at run time.
	''' </summary>
	Public WriteOnly Property MyOutlookApplication() As Object
		Set(ByVal Value As Object)

            m_olApp = Value

        End Set
	End Property
	
	''' <summary>
	''' Load may read the selection's Application, and AddDLMembers iterates over its items.
	''' </summary>
	Public WriteOnly Property MySelection() As Object
        Set(ByVal value As Object)
            On Error GoTo ErrorHandler

            m_selection = value

            Exit Property
ErrorHandler:
            ' Assignment errors are reported in a message box instead of being raised to the
            ' caller.
            Call ElnetoShared.CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.MySelection")
        End Set
	End Property
	
	Private Sub optDistListExisting_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDistListExisting.CheckedChanged

        ' Only the button that became checked acts, so the pair of handlers keeps exactly one of
        ' the name box and the list combo enabled.
        If eventSender.Checked Then

            txtNewDistributionListName.Enabled = False
            cboExistingDistributionList.Enabled = True

        End If
		
	End Sub

    Private Sub optDistListNew_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDistListNew.CheckedChanged

        If eventSender.Checked Then
            txtNewDistributionListName.Enabled = True
            cboExistingDistributionList.Enabled = False
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click


        Me.Close()

    End Sub

    ''' <summary>
    ''' Drops the Outlook and helper references held by the form so the COM objects can be released
    ''' once the dialog closes.
    ''' </summary>
    Private Sub frmAddToDL_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        m_utils = Nothing
        m_olItem = Nothing
        m_olApp = Nothing
        m_DLs = Nothing
        m_selection = Nothing
        m_addresses = Nothing

    End Sub

    Private Sub frmAddToDL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        On Error GoTo ErrorHandler

        ' lastLineHandled is a progress marker that the error handler reports, so a failure
        ' message shows which step was reached.
        Dim lastLineHandled As Integer
        Dim [nameSpace] As Microsoft.Office.Interop.Outlook.NameSpace
        Dim nameSpaceFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim folderCount As Integer

        Call ElnetoShared.CYSUtil.YSUtil_SetTheme(Me)
        lastLineHandled = 2

        m_warned = False

        ' Falls back to the selection's application when the caller did not pass one.
        If m_olApp Is Nothing Then
            m_olApp = m_selection.Application
        End If

        lastLineHandled = 4
        [nameSpace] = m_olApp.GetNamespace("MAPI")

        lastLineHandled = 6

        Dim lastUsedName As String
        Dim lastUsedEntryId As String
        Dim folderName As String
        Dim folderID As String
        Dim storeID As String

        ' The last list used is remembered by both name and entry ID; a saved name selects the
        ' existing-list option for now, but the final choice below depends on whether any lists
        ' are found.
        lastUsedName = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "LastNameUsed", "")
        lastUsedEntryId = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "LastNameEntryId", "")
        If lastUsedName <> "" Then
            optDistListExisting.Checked = True
        Else
            optDistListNew.Checked = True
        End If

        m_DLs = New Collection

        Dim listsFound As Integer

        listsFound = 0
        Dim i As Integer
        Dim defaultItem As Integer
        ' defaultItem is a 1-based position in m_DLs; it stays 1, the first list, when no list
        ' matches the saved name and ID.
        defaultItem = 1

        lastLineHandled = 8
        ' Number of configured folders, defaulting to one; with no settings stored, that single
        ' folder falls back to the name Contacts and an uninitialized ID, which resolves to the
        ' default Contacts folder below.
        folderCount = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "FolderCount", "1")
        lastLineHandled = 10
        For i = 0 To folderCount - 1

            folderName = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "FolderName" & CStr(i), "Contacts")
            folderID = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "FolderEntryId" & CStr(i), "Uninitialized")
            storeID = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "FolderStoreId" & CStr(i), "Not Found")
            lastLineHandled = 12
            ' A folder whose stored name is the text Not Found is skipped entirely.
            If folderName <> "Not Found" Then
                If folderID = "Uninitialized" Then
                    lastLineHandled = 14
                    nameSpaceFolder = [nameSpace].GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
                    folderID = nameSpaceFolder.EntryID
                    nameSpaceFolder = Nothing
                End If
                lastLineHandled = 20
                ' Lookup failures are swallowed here so that an unreachable folder leaves
                ' nameSpaceFolder as Nothing; the first try uses the entry ID alone, the second
                ' adds the stored store ID.
                On Error Resume Next
                nameSpaceFolder = [nameSpace].GetFolderFromID(folderID)
                If (nameSpaceFolder Is Nothing) Then
                    nameSpaceFolder = [nameSpace].GetFolderFromID(folderID, storeID)
                    If nameSpaceFolder Is Nothing Then
                        Call DistListManagerShared.DistListRoutines.WriteToLog("Could not find folder " & folderName & ".  Skipping it...", "frmAddToDl.Form_Load")
                    End If
                End If
                ' Clears the swallowed error before normal error handling resumes.
                Call Err.Clear()

                On Error GoTo ErrorHandler
                lastLineHandled = 24
                If nameSpaceFolder Is Nothing = False Then
                    lastLineHandled = 26
                    Dim oItems As Microsoft.Office.Interop.Outlook.Items
                    oItems = nameSpaceFolder.Items

                    Dim foundDistList As Microsoft.Office.Interop.Outlook.DistListItem
                    lastLineHandled = 28
                    ' Find and FindNext walk only items whose message class is IPM.DistList; each
                    ' hit is added to the combo and to m_DLs together, which keeps their positions
                    ' aligned.
                    foundDistList = oItems.Find("[MessageClass] = 'IPM.DistList'")
                    lastLineHandled = 30
                    Do While Not foundDistList Is Nothing

                        lastLineHandled = 32
                        listsFound = listsFound + 1

                        cboExistingDistributionList.Items.Add(foundDistList.DLName & " (" & foundDistList.MemberCount & " members)")
                        m_DLs.Add(foundDistList)

                        ' Both name and entry ID must match, so a same-named list in another
                        ' folder is not preselected. For example, if the third list found matches,
                        ' defaultItem becomes 3 and the combo selects index 2.
                        If foundDistList.DLName = lastUsedName Then
                            If foundDistList.EntryID = lastUsedEntryId Then
                                defaultItem = listsFound
                            End If
                        End If

                        foundDistList = Nothing
                        foundDistList = oItems.FindNext

                    Loop

                    oItems = Nothing

                End If

            End If
            ' This reset matters because the next iteration tests nameSpaceFolder for Nothing to
            ' decide whether its lookup succeeded.
            nameSpaceFolder = Nothing
        Next i

        ' With no lists found, the new-list option is forced regardless of the saved last name.
        If listsFound > 0 Then

            cboExistingDistributionList.SelectedIndex = defaultItem - 1
            optDistListExisting.Checked = True
            optDistListNew.Checked = False

        Else

            optDistListExisting.Checked = False
            optDistListNew.Checked = True

        End If

        Call InitializeSelfRemovalNames()

        ' The stored text is converted implicitly to a CheckState, so the default 1 means Checked.
        chkAutomaticallyClose.CheckState = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "AutomaticallyClose", "1")
        chkIncludeMe.CheckState = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "IncludeMe", "1")
        SetForegroundWindow(Me.Handle.ToInt32())

        Exit Sub

ErrorHandler:

        Call ElnetoShared.CYSUtil.YSUtil_MsgBox("Error occurred.  Last Line Number: " & lastLineHandled & "; Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.frmAddToDL.Form_Load")

    End Sub

    ''' <summary>
    ''' Rebuilds m_addresses from the ExcludeNames setting each time Load runs; an empty setting is
    ''' passed straight to KeywordList.
    ''' </summary>
    Private Sub InitializeSelfRemovalNames()
        On Error GoTo ErrorHandler

        Dim addressString As String

        m_addresses = Nothing
        m_addresses = New ElnetoShared.CKeywords

        addressString = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "ExcludeNames", "")

        m_addresses.KeywordList = addressString

        Exit Sub

ErrorHandler:

        Call ElnetoShared.CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.InitializeSelfRemovalNames")


    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error GoTo ErrorHandler

        Dim [nameSpace] As Microsoft.Office.Interop.Outlook.NameSpace
        Dim folderSelected As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim folder As Object
        Dim items As Object
        Dim newDistList As Microsoft.Office.Interop.Outlook.DistListItem
        Dim oDL As Object
        Dim itemIndex As Integer
        Dim lastLineHandled As Integer
        Dim memberCountBefore As Integer
        Dim delta As Integer
        Dim message As String
        Dim defaultContactsFolder As Microsoft.Office.Interop.Outlook.MAPIFolder

        lastLineHandled = 2

        ' Must exist before AddRecipientsToDL runs, since contact items are turned into recipients
        ' through it; Cleanup is called after both branches finish.
        m_utils = CreateObject("SSOutlook.SSMAPIUtils")

        If optDistListNew.Checked = True Then


            lastLineHandled = 4

            ' Get the distribution list item in which to place this recipient, as well as
            ' any other recipients that are selected

            [nameSpace] = m_olApp.GetNamespace("MAPI")

            lastLineHandled = 8
            MsgBox("Choose the folder where this distribution list should be contained.", MsgBoxStyle.OkOnly, "Distribution List Manager")

            lastLineHandled = 10
            ' PickFolder returns Nothing when the user cancels; then no list is created, but the
            ' checkbox settings are still saved and the form may close.
            folderSelected = [nameSpace].PickFolder

            lastLineHandled = 12
            If folderSelected Is Nothing = False Then

                lastLineHandled = 14
                folder = CreateObject("SSOutlook.SSMAPIFolder")
                lastLineHandled = 16
                folder.item = folderSelected

                lastLineHandled = 18
                ' The wrapped folder's Items serves only as a guard: when it is Nothing, no list
                ' is created.
                items = folder.Items

                lastLineHandled = 20
                If items Is Nothing = False Then

                    lastLineHandled = 22
                    ' CreateItem makes the list in the default Contacts folder; it is moved to the
                    ' chosen folder only after it has been filled and saved.
                    newDistList = m_olApp.CreateItem(Outlook.OlItemType.olDistributionListItem)

                    lastLineHandled = 26
                    oDL = CreateObject("SSOutlook.SSSafeDistList")
                    lastLineHandled = 28
                    oDL.item = newDistList
                    lastLineHandled = 30
                    oDL.DLName = txtNewDistributionListName.Text
                    lastLineHandled = 32
                    ' Member count before adding, used for the added-member message; for a freshly
                    ' created list this is normally zero.
                    memberCountBefore = oDL.memberCount

                    ' A single item is added and saved here; otherwise AddDLMembers processes the
                    ' selection and saves the list itself.
                    If m_olItem Is Nothing = False Then
                        lastLineHandled = 34
                        Call AddRecipientsToDL(m_olItem, oDL)
                        If Not oDL.Saved Then
                            lastLineHandled = 35
                            oDL.Save()
                        End If
                    Else
                        lastLineHandled = 36
                        Call AddDLMembers(oDL)
                    End If

                    lastLineHandled = 38
                    Call VB.SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "LastNameUsed", oDL.DLName)
                    lastLineHandled = 40
                    Call VB.SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "LastNameEntryId", oDL.EntryID)
                    lastLineHandled = 42
                    message = "New DL: " & oDL.DLName
                    Call DistListManagerShared.DistListRoutines.WriteToLog(message, "frmAddToDL.OK")
                    message = "MemberCount: " & oDL.memberCount
                    Call DistListManagerShared.DistListRoutines.WriteToLog(message, "frmAddToDL.OK")
                    ' A delta of zero or less shows no message; for example, 3 members before and
                    ' 5 after reports Added 2 new members.
                    delta = oDL.memberCount - memberCountBefore
                    If delta = 1 Then
                        MsgBox("Added " & delta & " new member to " & oDL.DLName, MsgBoxStyle.OkOnly, "Distribution List Manager")
                    ElseIf delta > 1 Then
                        MsgBox("Added " & delta & " new members to " & oDL.DLName, MsgBoxStyle.OkOnly, "Distribution List Manager")
                    End If

                    lastLineHandled = 44
                    defaultContactsFolder = [nameSpace].GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
                    ' Comparing entry IDs avoids moving a list that was chosen to stay in the
                    ' default Contacts folder.
                    If folderSelected.EntryID <> defaultContactsFolder.EntryID Then
                        oDL.Move(folderSelected)
                    End If
                    defaultContactsFolder = Nothing
                    lastLineHandled = 46
                    oDL = Nothing
                    newDistList = Nothing

                    ' Forces a collection so released COM wrappers free their Outlook objects
                    ' promptly.
                    Call System.GC.Collect()

                End If

                items = Nothing

            End If

            folder = Nothing
            [nameSpace] = Nothing

        Else

            lastLineHandled = 80
            ' The combo index is 0-based and m_DLs is 1-based, so combo index 0 maps to collection
            ' item 1.
            itemIndex = cboExistingDistributionList.SelectedIndex + 1

            lastLineHandled = 82
            oDL = CreateObject("SSOutlook.SSSafeDistList")
            lastLineHandled = 84
            newDistList = m_DLs.Item(itemIndex)

            lastLineHandled = 88
            oDL.item = newDistList
            lastLineHandled = 90
            memberCountBefore = oDL.memberCount
            If m_olItem Is Nothing = False Then
                lastLineHandled = 92
                Call AddRecipientsToDL(m_olItem, oDL)
            Else
                lastLineHandled = 94
                Call AddDLMembers(oDL)
            End If
            lastLineHandled = 96
            Call VB.SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "LastNameUsed", oDL.DLName)
            Call VB.SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "LastNameEntryId", oDL.EntryID)
            lastLineHandled = 98
            message = "DL: " & oDL.DLName
            Call DistListManagerShared.DistListRoutines.WriteToLog(message, "frmAddToDL.OK")
            message = "MemberCount: " & oDL.memberCount
            Call DistListManagerShared.DistListRoutines.WriteToLog(message, "frmAddToDL.OK")

            delta = oDL.memberCount - memberCountBefore
            If delta = 1 Then
                MsgBox("Added " & delta & " new member to " & oDL.DLName, MsgBoxStyle.OkOnly, "Distribution List Manager")
            ElseIf delta > 1 Then
                MsgBox("Added " & delta & " new members to " & oDL.DLName, MsgBoxStyle.OkOnly, "Distribution List Manager")
            End If

            oDL = Nothing
            newDistList = Nothing

        End If

        m_utils.Cleanup()

        ' Checkbox states are saved as their numeric CheckState text, matching how Load reads them
        ' back.
        Call VB.SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "AutomaticallyClose", CStr(chkAutomaticallyClose.CheckState))
        Call VB.SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "IncludeMe", CStr(chkIncludeMe.CheckState))

        ' Both Checked and Indeterminate close the dialog.
        If chkAutomaticallyClose.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
            Me.Close()
        End If

        Exit Sub

ErrorHandler:


        ' The folder name is included only when a folder was picked and processing reached step
        ' 14; in the existing-list branch folderSelected stays Nothing, so the plain message is
        ' used.
        If lastLineHandled >= 14 And Not folderSelected Is Nothing Then
            message = "Error occurred during processing of folder '" & folderSelected.Name & "' at line " & lastLineHandled & "; Reason: " & Err.Description
            Call ElnetoShared.CYSUtil.YSUtil_MsgBox(message, MsgBoxStyle.OkOnly, "DistListManager.frmAddToDL.cmdOK")
        Else
            Call ElnetoShared.CYSUtil.YSUtil_MsgBox("Error occurred at line number: " & lastLineHandled & "; Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.frmAddToDL.cmdOK")
        End If
        Call Err.Clear()
        oDL = Nothing
        newDistList = Nothing
        items = Nothing
        folder = Nothing
        [nameSpace] = Nothing
        ' Any error closes the dialog after the local references are released.
        Me.Close()

    End Sub

    Private Sub AddDLMembers(ByRef DL As Object)

        On Error GoTo ErrorHandler

        Dim recipientOrRecord As Object
        Dim itemCount As Integer
        Dim lastLineHandled As Integer

        ' Reset so the security notice can be shown once per batch.
        m_warned = False
        lastLineHandled = 2
        ' Large selections show a progress label; from item 101 onward, every tenth item yields to
        ' the message loop (110, 120 and so on) to keep the form responsive.
        If m_selection.Count > 100 Then
            lblProgress.Visible = True
        End If

        For itemCount = 1 To m_selection.Count

            If m_selection.Count > 100 Then
                lblProgress.Text = "Processing " & itemCount & " of " & m_selection.Count & " contacts"
                lblProgress.Refresh()

                If itemCount > 100 Then
                    If itemCount Mod 10 = 0 Then
                        Call System.Windows.Forms.Application.DoEvents()
                    End If
                End If
            End If

            lastLineHandled = 4
            recipientOrRecord = m_selection.Item(itemCount)
            ' A False result means the user chose Cancel at the list limit, so the rest of the
            ' selection is skipped.
            If Not AddRecipientsToDL(recipientOrRecord, DL) Then Exit For

            recipientOrRecord = Nothing
            lastLineHandled = 48

        Next itemCount
        lastLineHandled = 300
        ' Saves once after the loop, although AddRecipientsToDL also saves whenever the list has
        ' unsaved changes.
        If Not DL.Saved Then
            lastLineHandled = 302
            Call DL.Save()
        End If

        lastLineHandled = 304
        Exit Sub

ErrorHandler:


        Call ElnetoShared.CYSUtil.YSUtil_MsgBox("Error occurred.  Last line number: " & lastLineHandled & ";  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.AddDLMembers")
    End Sub

    Private Function AddRecipientsToDL(ByRef olItem As Object, ByRef DL As Object) As Boolean
        On Error GoTo ErrorHandler

        Dim recip As Object
        Dim myEmailAddress As String
        Dim myString As String
        Dim recips As Microsoft.Office.Interop.Outlook.Recipients
        Dim lastLineHandled As Integer

        recip = Nothing
        ' False only when the user cancels at the list limit, which stops the caller's loop.
        AddRecipientsToDL = True
        lastLineHandled = 6
        ' Dispatch on the Outlook type name: a mail item adds all its recipients at once, a
        ' contact adds one recipient through AddRecip, a distribution list is reported and
        ' skipped, and any other type adds nothing.
        If ElnetoShared.CYSUtil.OutlookTypeName(olItem) = "MailItem" Then

            myString = "*** Members being added"
            Call DistListManagerShared.DistListRoutines.WriteToLog(myString, "AddRecipientsToDL")

            lastLineHandled = 600
            recips = olItem.Recipients
            lastLineHandled = 610
            Call DL.AddMembers(recips)
            lastLineHandled = 620
            recips = Nothing

        Else

            If ElnetoShared.CYSUtil.OutlookTypeName(olItem) = "ContactItem" Then

                ' The stored setting text is converted to Boolean; the default True builds the
                ' recipient from the contact's full name first.
                If VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "FullNamesWanted", "True") Then
                    lastLineHandled = 102
                    recip = m_utils.CreateRecipient(olItem.FullName)
                    lastLineHandled = 104
                    recip.Resolve()

                    lastLineHandled = 106
                    ' If the full name does not resolve, the recipient is rebuilt from
                    ' Email1DisplayName; the notice before it explains the Outlook security prompt
                    ' that follows.
                    If Not recip.Resolved Then

                        If m_warned = False Then
                            MsgBox("Note: The next Outlook object security model prompt is from the Distribution List Manager add-in, because it could not resolve the email address from the display name of the contact.  Please allow it to continue for 1 minute while it accesses the actual email address.", MsgBoxStyle.OkOnly, "Expected Warning Message From Distribution List Manager")
                            m_warned = True
                        End If

                        recip = Nothing
                        lastLineHandled = 108
                        recip = m_utils.CreateRecipient(olItem.Email1DisplayName, True)
                    End If
                Else
                    lastLineHandled = 118
                    If olItem Is Nothing = False Then
                        lastLineHandled = 1180
                        myEmailAddress = olItem.Email1Address
                        myString = "Contact: " & olItem.CompanyAndFullName & "; Email1Address: " & myEmailAddress
                        Call DistListManagerShared.DistListRoutines.WriteToLog(myString, "AddRecipientsToDL")
                        ' An empty Email1Address leaves recip as Nothing, which AddRecip treats as
                        ' nothing to add and answers with True.
                        If myEmailAddress <> "" Then
                            lastLineHandled = 1182
                            recip = m_utils.CreateRecipient(myEmailAddress, True)
                        End If
                    End If
                End If

                lastLineHandled = 120
                AddRecipientsToDL = AddRecip(DL, recip)

            Else

                If ElnetoShared.CYSUtil.OutlookTypeName(olItem) = "DistListItem" Then

                    MsgBox("Note: Adding distribution lists like " & olItem.DLName & " to a distribution list is not currently supported.  It will be skipped.", MsgBoxStyle.OkOnly, "Distribution List Manager")

                End If

            End If

        End If

        ' Saves after every item, so each addition is kept even if a later item fails.
        If Not DL.Saved Then
            lastLineHandled = 122
            DL.Save()
        End If
        recip = Nothing

        Exit Function

' Errors are reported and the function returns the True set at entry, so the caller's loop keeps
' going.
ErrorHandler:

        Call ElnetoShared.CYSUtil.YSUtil_MsgBox("Error occurred.  Last line number: " & lastLineHandled & ";  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.AddRecipientsToDL")

    End Function

    Private Function AddRecip(ByRef DL As Object, ByRef recip As Object) As Boolean
        On Error GoTo ErrorHandler

        Dim myString As String
        Dim listLimit As Integer
        Dim lastLineHandled As Integer
        Dim messageResult As MsgBoxResult
        Dim shouldCheckForDuplicates As Boolean
        Dim alreadyOnList As Boolean

        AddRecip = True

        If Not recip Is Nothing Then

            lastLineHandled = 2
            myString = "Check Adding recipient: " & recip.Name & "; " & recip.Address
            Call DistListManagerShared.DistListRoutines.WriteToLog(myString, "AddRecip")

            ' The limit comes from settings with a default of 500 and is converted implicitly to
            ' Integer.
            listLimit = VB.GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "DistListManager", "ListLimit", "500")

            lastLineHandled = 4
            ' Stops one short of the limit: with 500, a list of 498 members accepts one more to
            ' reach 499, and then 499 + 1 >= 500 triggers the warning. OK returns True to keep
            ' going; Cancel returns False.
            If DL.memberCount + 1 >= listLimit Then
                lastLineHandled = 6
                myString = "Error occurred.  Reached the limit of distribution list '" & DL.DLName & "'.  Recipient '" & recip.Name & "' was not added."
                Call DistListManagerShared.DistListRoutines.WriteToLog(myString, "DistListManager.AddRecip")
                messageResult = MsgBox("Warning: Reached the limit of distribution list '" & DL.DLName & "'.  Recipient '" & recip.Name & "' was not added.  Press OK to continue, Cancel to skip processing more recipients.", MsgBoxStyle.OkCancel, "Distribution List Manager")
                If messageResult = MsgBoxResult.Ok Then
                    Return True
                Else
                    Return False
                End If
            Else

                lastLineHandled = 8
                ' The duplicate check scans every member for each recipient, so it is skipped when
                ' the selection has more than 100 items.
                shouldCheckForDuplicates = True
                If m_selection Is Nothing = False Then
                    If m_selection.Count > 100 Then
                        shouldCheckForDuplicates = False
                    End If
                End If
                If shouldCheckForDuplicates Then
                    alreadyOnList = IsOnList(DL, recip)
                Else
                    alreadyOnList = False
                End If
                lastLineHandled = 10
                If alreadyOnList = False Then

                    ' Self-exclusion is checked only for recipients not already on the list; a
                    ' match is skipped silently but still returns True.
                    If IsMe(recip.Name, recip.Address) = True Then
                        Return True
                    End If

                    lastLineHandled = 12
                    myString = "Adding recipient: " & recip.Name & "; " & recip.Address
                    Call DistListManagerShared.DistListRoutines.WriteToLog(myString, "AddRecip")

                    DL.AddMember(recip)

                    lastLineHandled = 14

                End If

            End If

        End If

        Exit Function

' On error the message is shown and True is returned, so processing continues.
ErrorHandler:

        myString = "Error occurred at " & lastLineHandled & ".  Reason: " & Err.Description
        Call ElnetoShared.CYSUtil.YSUtil_MsgBox(myString, MsgBoxStyle.OkOnly, "DistListManager.AddRecip")

    End Function

    Private Function IsOnList(ByRef DL As Object, ByRef recip As Object) As Boolean
        On Error GoTo ErrorHandler

        Dim count As Integer
        Dim oNewRecip As Object

        IsOnList = False

        ' Linear scan of members by 1-based index, comparing addresses case-insensitively and
        ' stopping at the first match.
        For count = 1 To DL.memberCount
            oNewRecip = DL.GetMember(count)
            If LCase(oNewRecip.Address) = LCase(recip.Address) Then

                ' Already in list

                IsOnList = True
                Exit For

            End If

            oNewRecip = Nothing
        Next count

        oNewRecip = Nothing

        Exit Function

' On error the result is whatever was set so far, normally False, so the caller treats the
' recipient as not yet on the list.
ErrorHandler:

        Call ElnetoShared.CYSUtil.YSUtil_MsgBox("Error occurred checking for doubles.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.IsOnList")


    End Function

    Private Function IsMe(ByRef recipName As String, ByRef recipAddress As String) As Boolean

        On Error GoTo ErrorHandler

        Dim phrase As String
        Dim count As Integer
        Dim value As Integer
        Dim myString As String

        IsMe = False

        ' Exclusion applies only when the Include Me box is unchecked; otherwise no recipient is
        ' treated as self.
        If Me.chkIncludeMe.CheckState = System.Windows.Forms.CheckState.Unchecked Then


            For count = 0 To m_addresses.PhraseCount() - 1

                phrase = m_addresses.PhraseItem(count)
                myString = "Comparing names '" & recipName & "' and '" & phrase & "'"
                Call DistListManagerShared.DistListRoutines.WriteToLog(myString, "IsMe")
                ' Empty phrases are skipped, since InStr finds an empty string in any text. Each
                ' phrase is matched as a case-insensitive substring, first against the name and
                ' then against the address; for example, the phrase admin matches the name Site
                ' Admin.
                If phrase <> "" Then
                    value = InStr(1, recipName, phrase, CompareMethod.Text)
                    If value > 0 Then
                        IsMe = True
                        Exit For
                    Else
                        myString = "Comparing addresses '" & recipAddress & "' and '" & phrase & "'"
                        Call DistListManagerShared.DistListRoutines.WriteToLog(myString, "IsMe")
                        value = InStr(1, recipAddress, phrase, CompareMethod.Text)
                        If value > 0 Then
                            IsMe = True
                            Exit For
                        End If
                    End If
                End If

            Next count

            If IsMe Then
                myString = "Found myself in the list of reply addresses"
                Call DistListManagerShared.DistListRoutines.WriteToLog(myString, "IsMe")
            End If

        End If

        Exit Function

ErrorHandler:

        myString = "Error occurred.  Reason: " & Err.Description
        Call ElnetoShared.CYSUtil.YSUtil_MsgBox(myString, MsgBoxStyle.OkOnly, "DistListManager.IsMe")

    End Function
End Class
