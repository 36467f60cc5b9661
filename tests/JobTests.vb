Imports System.IO
Imports System.Windows.Forms
Imports ElnetoInterfaceEngine
Imports ElnetoShared
Imports Xunit

''' <summary>Each job of the module, run from the engine program as a user would.</summary>
Public Class JobTests
    Inherits EngineTest

    <Fact>
    Public Sub Load_AnswersTheEngineAndLogsItsShutdown()
        Start()
        Assert.Contains("Loaded Distribution List Manager: Key 35, RegistryName DistListManager, User '', Version 1.0.0.0", Output.ToString())
        Assert.Equal("35", Setting("AddInId"))
        Dim addIn As IModuleAPI = CreateObject("CDistListManager_NET.CDistListManager")
        Assert.Equal("35", addIn.Key)
        Assert.Equal("DistListManager", addIn.RegistryName)
        Assert.Equal("Distribution List Manager", addIn.FriendlyName)
        Assert.Equal("noerror", addIn.YSSendMessage("status"))
        Dim logged As Long = If(File.Exists(CLog.LogFile), New FileInfo(CLog.LogFile).Length, 0)
        Run("quit")
        Assert.Contains("DistListManager is stopping", File.ReadAllText(CLog.LogFile).Substring(CInt(logged)))
    End Sub

    <Fact>
    Public Sub ExplorerOpen_WritesDefaultsAndAddsTheButtonUnlessUnwanted()
        Start()
        Assert.Equal({"1", "False", "500", "True", "1", "Contacts", Contacts().EntryID, Contacts().StoreID},
                     {Setting("MembershipCheck"), Setting("FullNamesWanted"), Setting("ListLimit"), Setting("SaveWanted"),
                      Setting("FolderCount"), Setting("FolderName0"), Setting("FolderEntryId0"), Setting("FolderStoreId0")})
        Assert.Contains("Button Add To Distribution List [Add Selected Items To Distribution List] enabled", Show())

        SetSetting("ExplorerButtonWanted", "0")
        Engine = New Engine(Output)
        Assert.DoesNotContain("Add To Distribution List", Show())
    End Sub

    <Fact>
    Public Sub FolderSwitch_EnablesTheButtonOnlyInNonEmptyMailPostOrContactFolders()
        Start()
        Run("contact Ann Lee; ann@example.com", "folder Contacts")
        Assert.Contains("[Add Selected Items To Distribution List] enabled", Show())
        Run("folder Personal Folders")
        Assert.Contains("[Add Selected Items To Distribution List] disabled", Show())
        Run("folder Contacts", "folder Inbox")
        Assert.Contains("[Add Selected Items To Distribution List] disabled", Show())
    End Sub

    <Fact>
    Public Sub SelectedContacts_GoToANewListInThePickedFolder()
        Start()
        Run("contact Ann Lee; ann@example.com", "contact Bob Ray; bob@example.com", "folder Contacts", "select Ann Lee; Bob Ray")
        Using dialogs As New Dialogs()
            dialogs.Form("frmAddToDL", Sub(f)
                                           Dialogs.Find(Of RadioButton)(f, "optDistListNew").Checked = True
                                           Dialogs.Find(Of TextBox)(f, "txtNewDistributionListName").Text = "Friends"
                                           Dialogs.Click(f, "cmdOK")
                                       End Sub).Answer("OK").Input("Inbox").Answer("OK")
            Run("click Add To Distribution List")
            Assert.Equal({"Choose the folder where this distribution list should be contained.", "Added 2 new members to Friends"}, dialogs.Shown)
        End Using
        Assert.Equal("Friends", Setting("LastNameUsed"))
        Assert.Contains("Folder Inbox" & Environment.NewLine & "  List Friends (2 members): ann@example.com <ann@example.com>, bob@example.com <bob@example.com>", Show())
    End Sub
End Class
