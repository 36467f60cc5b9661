Imports System.IO
Imports System.Windows.Forms
Imports ElnetoInterfaceEngine
Imports ElnetoShared
Imports Xunit

''' <summary>Each job of the module, run from the engine program as a user would.</summary>
Public Class JobTests
    Inherits EngineTest

    ''' <summary>
    ''' Start loads the module from cleared settings, so the load line and the AddInId setting must
    ''' both carry key 35 and the DistListManager registry name.
    ''' </summary>
    <Fact>
    Public Sub Load_AnswersTheEngineAndLogsItsShutdown()
        Start()
        Assert.Contains("Loaded Distribution List Manager: Key 35, RegistryName DistListManager, User '', Version 1.0.0.0", Output.ToString())
        Assert.Equal("35", Setting("AddInId"))
        ' CreateObject by ProgId builds a separate instance, so the same key and names must come
        ' from the class itself and not only from the engine's load line; "status" must answer
        ' "noerror".
        Dim addIn As IModuleAPI = CreateObject("CDistListManager_NET.CDistListManager")
        Assert.Equal("35", addIn.Key)
        Assert.Equal("DistListManager", addIn.RegistryName)
        Assert.Equal("Distribution List Manager", addIn.FriendlyName)
        Assert.Equal("noerror", addIn.YSSendMessage("status"))
        ' The log's length before quitting is taken so that only text written from here on is
        ' searched; a log file that does not yet exist counts as length 0, so the whole file is
        ' searched.
        Dim logged As Long = If(File.Exists(CLog.LogFile), New FileInfo(CLog.LogFile).Length, 0)
        Run("quit")
        Assert.Contains("DistListManager is stopping", File.ReadAllText(CLog.LogFile).Substring(CInt(logged)))
    End Sub

    <Fact>
    Public Sub Start_RunsATypedScript()
        ' ClearSettings is called directly because Program.Main builds its own Engine rather than
        ' the one Start makes; the script reaches Main through standard input, one command per
        ' line.
        ClearSettings()
        Dim typed As New StringWriter
        ' The original writer is kept so that Finally can put it back even when Main throws.
        Dim standardOut As TextWriter = Console.Out
        Console.SetIn(New StringReader(String.Join(vbLf, "contact Ann Lee; ann@example.com", "list Team; ann@example.com", "open Team", "show", "quit")))
        Console.SetOut(typed)
        Try
            Program.Main()
        Finally
            Console.SetOut(standardOut)
        End Try
        ' Both lines come from the script's own "show", so the contact's line must come directly
        ' before the list's line.
        Assert.Contains("  Contact Ann Lee: ann@example.com" & Environment.NewLine & "  List Team (1 members): ann@example.com <ann@example.com>", typed.ToString())
        Assert.Contains("Button Distribution List Members: 1 [Click for more info about this list] enabled", typed.ToString())
    End Sub

    <Fact>
    Public Sub ExplorerOpen_WritesDefaultsAndAddsTheButtonUnlessUnwanted()
        ' A first start writes the defaults: Contacts is the only watched folder, so FolderCount
        ' is 1 and index 0 holds its name, EntryID and StoreID.
        Start()
        Assert.Equal({"1", "False", "500", "True", "1", "Contacts", Contacts().EntryID, Contacts().StoreID},
                     {Setting("MembershipCheck"), Setting("FullNamesWanted"), Setting("ListLimit"), Setting("SaveWanted"),
                      Setting("FolderCount"), Setting("FolderName0"), Setting("FolderEntryId0"), Setting("FolderStoreId0")})
        Assert.Contains("Button Add To Distribution List [Add Selected Items To Distribution List] enabled", Show())

        ' A new Engine is built on the same output without ClearSettings, so it reads the 0
        ' written here and must leave out the explorer button.
        SetSetting("ExplorerButtonWanted", "0")
        Engine = New Engine(Output)
        Assert.DoesNotContain("Add To Distribution List", Show())
    End Sub

    <Fact>
    Public Sub FolderSwitch_EnablesTheButtonOnlyInNonEmptyMailPostOrContactFolders()
        Start()
        ' The contact makes Contacts non-empty, so the button is enabled there; Personal Folders
        ' and the still empty Inbox both disable it.
        Run("contact Ann Lee; ann@example.com", "folder Contacts")
        Assert.Contains("[Add Selected Items To Distribution List] enabled", Show())
        Run("folder Personal Folders")
        Assert.Contains("[Add Selected Items To Distribution List] disabled", Show())
        ' Switching back to Contacts first shows that Inbox disables the button on its own
        ' account, not because the state is left over from Personal Folders.
        Run("folder Contacts", "folder Inbox")
        Assert.Contains("[Add Selected Items To Distribution List] disabled", Show())
    End Sub

    <Fact>
    Public Sub SelectedContacts_GoToANewListInThePickedFolder()
        Start()
        Run("contact Ann Lee; ann@example.com", "contact Bob Ray; bob@example.com", "folder Contacts", "select Ann Lee; Bob Ray")
        ' Steps are queued before the click because the dialogs open during Run: the form is set
        ' to a new list named Friends, the folder prompt is answered OK, Inbox is typed into the
        ' input box, and the summary is answered OK.
        Using dialogs As New Dialogs()
            dialogs.Form("frmAddToDL", Sub(f)
                                           Dialogs.Find(Of RadioButton)(f, "optDistListNew").Checked = True
                                           Dialogs.Find(Of TextBox)(f, "txtNewDistributionListName").Text = "Friends"
                                           Dialogs.Click(f, "cmdOK")
                                       End Sub).Answer("OK").Input("Inbox").Answer("OK")
            Run("click Add To Distribution List")
            ' Only message boxes are recorded in Shown, so the form and the input box add nothing;
            ' 2 new members counts Ann and Bob.
            Assert.Equal({"Choose the folder where this distribution list should be contained.", "Added 2 new members to Friends"}, dialogs.Shown)
        End Using
        ' The new list's name is remembered as the one last used, for the next add.
        Assert.Equal("Friends", Setting("LastNameUsed"))
        Assert.Contains("Folder Inbox" & Environment.NewLine & "  List Friends (2 members): ann@example.com <ann@example.com>, bob@example.com <bob@example.com>", Show())
    End Sub

    <Fact>
    Public Sub SelectedContacts_JoinTheLastUsedListOnce()
        Start()
        ' Team already holds Ann's address in upper case, and LastNameUsed with Team's EntryID
        ' should make the form preselect Team.
        Run("contact Ann Lee; ann@example.com", "contact Bob Ray; bob@example.com", "list Alpha; carl@example.com",
            "list Team; ANN@example.com", "folder Contacts", "select Ann Lee; Bob Ray")
        SetSetting("LastNameUsed", "Team")
        SetSetting("LastNameEntryId", Contacts().Items.Find("[DLName] = 'Team'").EntryID)
        Dim listed As String() = Nothing
        Dim chosen As String = Nothing
        Using dialogs As New Dialogs()
            dialogs.Form("frmAddToDL", Sub(f)
                                           Dim box As ComboBox = Dialogs.Find(Of ComboBox)(f, "cboExistingDistributionList")
                                           listed = box.Items.Cast(Of String)().ToArray()
                                           chosen = box.Text
                                           Dialogs.Click(f, "cmdOK")
                                       End Sub).Answer("OK")
            Run("click Add To Distribution List")
            ' Ann's address matches Team's member despite the case, so only Bob is added, giving 1
            ' new member; the existing upper-case entry is kept as it was.
            Assert.Equal({"Added 1 new member to Team"}, dialogs.Shown)
        End Using
        ' The combo box shows each list as its name followed by its member count in parentheses.
        Assert.Equal({"Alpha (1 members)", "Team (1 members)"}, listed)
        Assert.Equal("Team (1 members)", chosen)
        Assert.Contains("List Team (2 members): ANN@example.com <ANN@example.com>, bob@example.com <bob@example.com>", Show())
    End Sub

    <Fact>
    Public Sub MailRecipients_JoinAList()
        Start()
        ' Opening the mail makes its two recipients the items to add; Team is the only list, so
        ' pressing OK without choosing one sends them there.
        Run("list Team; carl@example.com", "mail Hello; ann@example.com; bob@example.com", "open Hello")
        Using dialogs As New Dialogs()
            dialogs.Form("frmAddToDL", Sub(f) Dialogs.Click(f, "cmdOK")).Answer("OK")
            Run("click Add To Distribution List")
            Assert.Equal({"Added 2 new members to Team"}, dialogs.Shown)
        End Using
        ' The new members follow carl in the mail's recipient order.
        Assert.Contains("List Team (3 members): carl@example.com <carl@example.com>, ann@example.com <ann@example.com>, bob@example.com <bob@example.com>", Show())
    End Sub

    <Fact>
    Public Sub Memberships_AreShownMovedAndSaved()
        Start()
        ' Ann belongs to Team only, so Team should appear among her memberships and Alpha among
        ' the other lists.
        Run("contact Ann Lee; ann@example.com", "list Team; ann@example.com", "list Alpha; bob@example.com", "open Ann Lee")
        Dim loaded As String = Nothing
        Dim moved As String = Nothing
        Using dialogs As New Dialogs()
            dialogs.Form("frmMemberships", Sub(f)
                                               Dim members As ListBox = Dialogs.Find(Of ListBox)(f, "lboMemberships")
                                               Dim others As ListBox = Dialogs.Find(Of ListBox)(f, "lboAllDLs")
                                               loaded = String.Join("|", members.Items.Cast(Of String)()) & " / " & String.Join("|", others.Items.Cast(Of String)())
                                               ' Add moves Alpha to the memberships box with its
                                               ' count raised from 1 to 2; Remove then moves Team
                                               ' back with its count lowered from 1 to 0.
                                               others.SetSelected(0, True)
                                               Dialogs.Click(f, "cmdAdd")
                                               members.SetSelected(members.Items.IndexOf("Team (1 members)"), True)
                                               Dialogs.Click(f, "cmdRemove")
                                               moved = String.Join("|", members.Items.Cast(Of String)()) & " / " & String.Join("|", others.Items.Cast(Of String)())
                                               ' Saving before Exit leaves nothing unsaved, so no
                                               ' prompt appears and Shown stays empty.
                                               Dialogs.Click(f, "cmdSave")
                                               Dialogs.Click(f, "cmdExit")
                                           End Sub)
            Run("click Inspect Distribution List Memberships")
            Assert.True(dialogs.Done)
            Assert.Empty(dialogs.Shown)
        End Using
        Assert.Equal("Team (1 members) / Alpha (1 members)", loaded)
        Assert.Equal("Alpha (2 members) / Team (0 members)", moved)
        Dim shown As String = Show()
        Assert.Contains("List Team (0 members): " & Environment.NewLine, shown)
        ' With FullNamesWanted still at its default False, Ann joins Alpha under the name "Lee,
        ' Ann" and not "Ann Lee".
        Assert.Contains("List Alpha (2 members): bob@example.com <bob@example.com>, Lee, Ann <ann@example.com>", shown)
    End Sub

    <Fact>
    Public Sub UpdateAll_PutsTheNewAddressInPlaceOfTheOld()
        Start()
        Run("contact Ann Lee; ann@old.com", "contact Bob Ray; bob@example.com", "list Team; ann@old.com", "list Alpha; bob@example.com",
            "list Zeta; ANN@old.com", "open Ann Lee", "open Bob Ray", "close", "email Ann Lee; 1; ann@new.com")
        Dim seen As String = Nothing
        Using dialogs As New Dialogs()
            ' The steps run in turn: Update All on the memberships form, a record of what the
            ' update form shows followed by Update Now, OK on the summary, and Exit once the
            ' memberships form is the newest window again.
            dialogs.Form("frmMemberships", Sub(f) Dialogs.Click(f, "cmdUpdateAll")) _
                   .Form("frmUpdateAll", Sub(f)
                                             seen = Dialogs.Find(Of TextBox)(f, "txtOldEmailAddress").Text & " > " &
                                                    Dialogs.Find(Of TextBox)(f, "txtNewEmailAddress").Text & ": " &
                                                    Dialogs.Find(Of Label)(f, "lblMembershipDLs").Text.Replace(vbNewLine, ",")
                                             Dialogs.Click(f, "cmdUpdateNow")
                                         End Sub) _
                   .Answer("OK") _
                   .Form("frmMemberships", Sub(f) Dialogs.Click(f, "cmdExit"))
            Run("click Inspect Distribution List Memberships")
            Assert.Equal({"2 lists updated."}, dialogs.Shown)
        End Using
        ' The label puts one list name per line, so replacing the line breaks with commas gives
        ' "Team,Zeta," with a trailing comma; Zeta is found even though its address differs in
        ' case.
        Assert.Equal("ann@old.com > ann@new.com: Team,Zeta,", seen)
        Dim shown As String = Show()
        ' Each updated list holds the new address in place of the old one, so its count stays 1,
        ' while Alpha is left alone.
        Assert.Contains("List Team (1 members): ann@new.com <ann@new.com>", shown)
        Assert.Contains("List Alpha (1 members): bob@example.com <bob@example.com>", shown)
        Assert.Contains("List Zeta (1 members): ann@new.com <ann@new.com>", shown)
    End Sub

    <Fact>
    Public Sub OpenList_ShowsItsMembersAndKeepsTheCountCurrent()
        Start()
        ' Team holds ann and not Bob, so Bob is outside it until he is added below.
        Run("contact Bob Ray; bob@example.com", "list Team; ann@example.com", "open Team")
        Assert.Contains("Button Distribution List Members: 1 [Click for more info about this list] enabled", Show())
        Using dialogs As New Dialogs()
            dialogs.Answer("OK")
            Run("click Distribution List Members: 1")
            ' The info box gives the member count and then Created and Last Modified lines,
            ' separated by CRLF.
            Assert.Matches("^Members: 1\r\nCreated: .+\r\nLast Modified: .+$", dialogs.Shown.Single())
        End Using
        Run("folder Contacts", "select Bob Ray")
        Using dialogs As New Dialogs()
            dialogs.Form("frmAddToDL", Sub(f) Dialogs.Click(f, "cmdOK")).Answer("OK")
            Run("click Add To Distribution List")
        End Using
        ' The button's count follows the list while Team stays open, going from 1 to 2 once Bob is
        ' added from the explorer.
        Assert.Contains("Button Distribution List Members: 2 [Click for more info about this list]", Show())
    End Sub

    <Fact>
    Public Sub DeletedContact_CanLeaveItsLists()
        Start()
        ' The empty field between the semicolons gives Team a member with no name or address, and
        ' that member stays in the list, shown as " <>".
        Run("contact Ann Lee; ann@example.com", "list Team; ; ann@example.com; bob@example.com", "list Alpha; ann@example.com")
        Using dialogs As New Dialogs()
            dialogs.Answer("Yes")
            Run("delete Ann Lee")
            Assert.Equal({"Ann Lee belonged to 2 distribution lists.  Do you want to remove this contact from those distribution lists?"}, dialogs.Shown)
        End Using
        Dim shown As String = Show()
        Assert.Contains("List Team (2 members):  <>, bob@example.com <bob@example.com>", shown)
        Assert.Contains("List Alpha (0 members): ", shown)
    End Sub
End Class
