Imports System.Reflection
Imports System.Windows.Forms
Imports DistListManager.DistListManagerShared
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Xunit

''' <summary>The rules that the jobs rest on.</summary>
Public Class RuleTests
    Inherits EngineTest

    ''' <summary>
    ''' Builds a CDistListItems over the session's MAPI namespace. With a contact it gathers that
    ''' contact's lists, with only an address the lists that hold that address, and with neither
    ''' every list.
    ''' </summary>
    Private Function Lists(ByVal contact As Object, ByVal address As String) As CDistListItems
        Dim found As New CDistListItems()
        found.Initialize(Engine.olApp.GetNamespace("MAPI"), contact, address)
        Return found
    End Function

    ''' <summary>
    ''' safeItem is indexed from 0 to Count minus 1, and each DLName is read in the order the
    ''' collection holds it.
    ''' </summary>
    Private Shared Function Names(ByVal found As CDistListItems) As String()
        Return Enumerable.Range(0, found.Count()).Select(Function(i) CStr(found.safeItem(i).DLName)).ToArray()
    End Function

    <Fact>
    Public Sub Initialize_FindsTheListsOfAContactOfAnAddressOrAll()
        Start()
        ' Ann has two addresses: Zeta holds the first in another case and Beta holds both, so her
        ' lists are Zeta then Beta, while Alpha, which holds only Bob, is left out.
        Run("contact Ann Lee; ann@example.com; ann@work.com", "list Zeta; ANN@Example.com", "list Alpha; bob@example.com",
            "list Beta; ann@work.com; ann@example.com")
        Assert.Equal({"Zeta", "Beta"}, Names(Lists(Contacts().Items.Find("[FullName] = 'Ann Lee'"), "")))
        Assert.Equal({"Beta"}, Names(Lists(Nothing, "ann@work.com")))
        ' No contact and an empty address give all three lists, in the order they were made.
        Assert.Equal({"Zeta", "Alpha", "Beta"}, Names(Lists(Nothing, "")))
    End Sub

    <Fact>
    Public Sub SafeItemByName_FindsTheListByTheTextShown()
        Start()
        ' A list name with its own parentheses checks that the count is taken from the last
        ' parenthesis, not the first.
        Run("list Team; ann@example.com", "list My (old) list; bob@example.com")
        Dim all As CDistListItems = Lists(Nothing, "")
        Assert.Equal("Team", all.SafeItemByName("Team (1 members)").DLName)
        Assert.Equal("My (old) list", all.SafeItemByName("My (old) list (1 members)").DLName)
        ' A name that matches no list gives Nothing rather than raising an error.
        Assert.Null(all.SafeItemByName("Gamma (1 members)"))
    End Sub

    <Fact>
    Public Sub GetWholeName_FallsBackToCompanyFileAsThenThisContact()
        Start()
        ' An unsaved new contact is enough. Each step blanks one field so that the next fallback
        ' is reached: full name, then company, then FileAs, then the fixed text "This contact".
        Dim contact As Outlook.ContactItem = Engine.olApp.CreateItem(Outlook.OlItemType.olContactItem)
        contact.FullName = "Ann Lee"
        Assert.Equal("Ann Lee", DistListRoutines.GetWholeName(contact))
        ' A full name of a single space counts as missing, so the company name is used.
        contact.FullName = " "
        contact.CompanyName = "Acme"
        Assert.Equal("Acme", DistListRoutines.GetWholeName(contact))
        contact.CompanyName = ""
        contact.FileAs = "Lee, Ann"
        Assert.Equal("Lee, Ann", DistListRoutines.GetWholeName(contact))
        contact.FileAs = ""
        Assert.Equal("This contact", DistListRoutines.GetWholeName(contact))
    End Sub

    <Fact>
    Public Sub ChangeMembershipCount_ChangesTheCountAfterTheLastParenthesis()
        ' The form is created and its private method looked up by reflection because
        ' ChangeMembershipCount is not public; Start is not needed because no engine is used.
        Dim formType As Type = GetType(CDistListItems).Assembly.GetType("DistListManager.frmMemberships")
        Dim change As MethodInfo = formType.GetMethod("ChangeMembershipCount", BindingFlags.Instance Or BindingFlags.NonPublic)
        Using form As Form = CType(Activator.CreateInstance(formType, True), Form)
            ' 12 plus 1 gives 13. In the second case the 1 after the last open parenthesis drops
            ' to 0 while "My (old) list" keeps its own parentheses, and a text without any
            ' parenthesis gives Nothing.
            Assert.Equal("Sales (13 members)", change.Invoke(form, New Object() {"Sales (12 members)", 1}))
            Assert.Equal("My (old) list (0 members)", change.Invoke(form, New Object() {"My (old) list (1 members)", -1}))
            Assert.Null(change.Invoke(form, New Object() {"Sales", 1}))
        End Using
    End Sub

    <Fact>
    Public Sub ListLimit_RefusesTheMemberThatWouldReachIt()
        Start()
        Run("contact Ann Lee; ann@example.com", "contact Bob Ray; bob@example.com", "contact Eve Day; eve@example.com",
            "list Small; bob@example.com", "list Full; carl@example.com; dan@example.com", "folder Contacts", "select Ann Lee; Bob Ray; Eve Day")
        ' With ListLimit at 3, Full already holds 2, so any new member would bring it to the limit
        ' and is refused; Small holds 1 and can take one more.
        SetSetting("ListLimit", "3")
        SetSetting("LastNameUsed", "Full")
        SetSetting("LastNameEntryId", Contacts().Items.Find("[DLName] = 'Full'").EntryID)
        Using dialogs As New Dialogs()
            ' OK on the form sends the selection to Full, the list last used. Ann's refusal is
            ' answered OK to go on and Bob's Cancel to stop, so Eve is never tried and no summary
            ' box appears.
            dialogs.Form("frmAddToDL", Sub(f) Dialogs.Click(f, "cmdOK")).Answer("OK").Answer("Cancel")
            Run("click Add To Distribution List")
            Assert.Equal({"Warning: Reached the limit of distribution list 'Full'.  Recipient 'ann@example.com' was not added.  Press OK to continue, Cancel to skip processing more recipients.",
                          "Warning: Reached the limit of distribution list 'Full'.  Recipient 'bob@example.com' was not added.  Press OK to continue, Cancel to skip processing more recipients."}, dialogs.Shown)
        End Using

        Dim all As CDistListItems = Lists(Nothing, "")
        Using dialogs As New Dialogs()
            dialogs.Answer("OK").Answer("OK")
            ' AddMemberships adds the address to every list in the collection: Small takes eve,
            ' but Full refuses her with an error box and then a warning box, so the call returns
            ' False.
            Assert.False(all.AddMemberships("eve@example.com"))
            Assert.Equal({"Error occurred: Reached the limit of distribution list 'Full'.  eve@example.com was not added.",
                          "Warning: Reached the limit of distribution list 'Full'.  eve@example.com was not added."}, dialogs.Shown)
        End Using
        Dim shown As String = Show()
        Assert.Contains("List Small (2 members): bob@example.com <bob@example.com>, eve@example.com <eve@example.com>", shown)
        ' Full keeps only its two original members, while Small has gained eve.
        Assert.Contains("List Full (2 members): carl@example.com <carl@example.com>, dan@example.com <dan@example.com>", shown)
    End Sub

    <Fact>
    Public Sub UpdateAll_KeepsTheOldAddressWhenTheNewIsEmptyOrRefused()
        Start()
        ' Ann's Email1 is cleared, so the new-address box opens empty; Full already holds 3
        ' members when the limit is lowered to 3.
        Run("contact Ann Lee; ann@old.com", "list Full; ann@old.com; x@example.com; y@example.com", "list Team; ann@old.com",
            "open Ann Lee", "email Ann Lee; 1; ")
        SetSetting("ListLimit", "3")
        Using dialogs As New Dialogs()
            dialogs.Form("frmMemberships", Sub(f) Dialogs.Click(f, "cmdUpdateAll")) _
                   .Form("frmUpdateAll", Sub(f)
                                             Dialogs.Click(f, "cmdUpdateNow")
                                             Dialogs.Find(Of TextBox)(f, "txtNewEmailAddress").Text = "ann@new.com"
                                             Dialogs.Click(f, "cmdUpdateNow")
                                         End Sub) _
                   .Answer("OK").Answer("OK") _
                   .Form("frmMemberships", Sub(f) Dialogs.Click(f, "cmdExit"))
            Run("click Inspect Distribution List Memberships")
            Assert.Equal({"Error occurred: Reached the limit of distribution list 'Full'.  ann@new.com was not added.",
                          "Warning: Reached the limit of distribution list 'Full'.  ann@new.com was not added."}, dialogs.Shown)
        End Using
        Dim shown As String = Show()
        Assert.Contains("List Full (3 members): ann@old.com <ann@old.com>, x@example.com <x@example.com>, y@example.com <y@example.com>", shown)
        Assert.Contains("List Team (2 members): ann@old.com <ann@old.com>, ann@new.com <ann@new.com>", shown)
    End Sub

    <Fact>
    Public Sub ExcludeNames_LeaveOutTheUsersOwnNamesAndAddressesUnlessIncluded()
        Start()
        Run("contact Ann Lee; ann@example.com", "contact Bob Ray; bob@example.com", "contact Carl Fox; carl@example.com",
            "list Team", "folder Contacts", "select Ann Lee; Bob Ray; Carl Fox")
        ' "Lee" matches Ann's name and "carl@" matches Carl's address, so once chkIncludeMe is
        ' cleared only Bob is added.
        SetSetting("ExcludeNames", "Lee; carl@")
        SetSetting("FullNamesWanted", "True")
        Using dialogs As New Dialogs()
            dialogs.Form("frmAddToDL", Sub(f)
                                           Dialogs.Find(Of CheckBox)(f, "chkIncludeMe").Checked = False
                                           Dialogs.Click(f, "cmdOK")
                                       End Sub).Answer("OK")
            Run("click Add To Distribution List")
            Assert.Equal({"Added 1 new member to Team"}, dialogs.Shown)
        End Using
        ' With FullNamesWanted True the member is named "Bob Ray" rather than in FileAs form.
        Assert.Contains("List Team (1 members): Bob Ray <bob@example.com>", Show())

        Using dialogs As New Dialogs()
            dialogs.Form("frmAddToDL", Sub(f)
                                           ' The cleared checkbox is still cleared when the form
                                           ' opens again; checking it lets Ann and Carl in, and
                                           ' since Bob is already a member, 2 are added.
                                           Assert.False(Dialogs.Find(Of CheckBox)(f, "chkIncludeMe").Checked)
                                           Dialogs.Find(Of CheckBox)(f, "chkIncludeMe").Checked = True
                                           Dialogs.Click(f, "cmdOK")
                                       End Sub).Answer("OK")
            Run("click Add To Distribution List")
            Assert.Equal({"Added 2 new members to Team"}, dialogs.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub AddToList_HintsAtAnEmptySelectionAndSkipsLists()
        Start()
        Run("contact Ann Lee; ann@example.com", "list Team; bob@example.com", "folder Contacts")
        Using dialogs As New Dialogs()
            ' With nothing selected in Contacts the click only shows a hint and opens no form.
            dialogs.Answer("OK")
            Run("click Add To Distribution List")
            Assert.StartsWith("There are no items selected.", dialogs.Shown.Single())
        End Using
        Run("select Team; Ann Lee")
        Using dialogs As New Dialogs()
            dialogs.Form("frmAddToDL", Sub(f) Dialogs.Click(f, "cmdOK")).Answer("OK").Answer("OK")
            Run("click Add To Distribution List")
            ' A list among the selected items brings a note naming the list it skips, and the add
            ' then goes on with Ann alone.
            Assert.Equal({"Note: Adding distribution lists like Team to a distribution list is not currently supported.  It will be skipped.",
                          "Added 1 new member to Team"}, dialogs.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub Memberships_DoubleClickDisplaysTheListAndUnsavedChangesAreGuarded()
        Start()
        Run("contact Ann Lee; ann@example.com", "list Beta; carl@example.com", "list Alpha; bob@example.com", "list Team; ann@example.com", "open Ann Lee")
        Dim displayed As New List(Of String)
        ' Each list the form displays opens an inspector, and the item's DLName is recorded to
        ' show which list a double-click opened.
        AddHandler Engine.olApp.NewInspector, Sub(inspector) displayed.Add(inspector.CurrentItem.DLName)
        ' OnDoubleClick is protected on Control, so it is called by reflection to raise
        ' DoubleClick without a real mouse.
        Dim doubleClick As MethodInfo = GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        Using dialogs As New Dialogs()
            dialogs.Form("frmMemberships", Sub(f)
                                               Dim members As ListBox = Dialogs.Find(Of ListBox)(f, "lboMemberships")
                                               Dim others As ListBox = Dialogs.Find(Of ListBox)(f, "lboAllDLs")
                                               members.SetSelected(0, True)
                                               doubleClick.Invoke(members, {EventArgs.Empty})
                                               ' Ann's memberships box holds only Team at index 0.
                                               ' In the other box Beta is at index 1 and Alpha at
                                               ' 0, although Beta was made first.
                                               others.SetSelected(1, True)
                                               doubleClick.Invoke(others, {EventArgs.Empty})
                                               others.ClearSelected()
                                               others.SetSelected(0, True)
                                               Dialogs.Click(f, "cmdAdd")
                                               ' Adding Alpha leaves an unsaved change, so Update
                                               ' All is refused with a box that asks for a save
                                               ' first.
                                               Dialogs.Click(f, "cmdUpdateAll")
                                           End Sub) _
                   .Answer("OK") _
                   .Form("frmMemberships", Sub(f) Dialogs.Click(f, "cmdExit")).Answer("Cancel") _
                   .Form("frmMemberships", Sub(f) Dialogs.Click(f, "cmdExit")).Answer("Yes")
            ' The first Exit meets the save prompt, and Cancel keeps the form open for a second
            ' Exit, where Yes saves Alpha with Ann as its second member.
            Run("click Inspect Distribution List Memberships")
            Assert.Equal({"You must save your changes before updating all.", "Do you want to save your changes?", "Do you want to save your changes?"}, dialogs.Shown)
        End Using
        Assert.Equal({"Team", "Beta"}, displayed)
        Assert.Contains("List Alpha (2 members): bob@example.com <bob@example.com>, Lee, Ann <ann@example.com>", Show())
    End Sub

    <Fact>
    Public Sub DeletedContact_StaysInItsListsOnNoOnceIgnoredOrWhenTheCheckIsOff()
        Start()
        Run("contact Ann Lee; ann@example.com", "contact Bob Ray; bob@example.com", "contact Carl Fox; carl@example.com",
            "list Team; ann@example.com; bob@example.com; carl@example.com")
        Using dialogs As New Dialogs()
            ' Answering No keeps Ann in Team.
            dialogs.Answer("No")
            Run("delete Ann Lee")
            ' IgnoreDLs True makes Bob's deletion ask nothing, and the setting reads False again
            ' afterwards.
            SetSetting("IgnoreDLs", "True")
            Run("delete Bob Ray")
            Assert.Equal("False", Setting("IgnoreDLs"))
            ' With MembershipCheck at 0, Carl's deletion asks nothing either, so only one box is
            ' seen and Team keeps all three members.
            SetSetting("MembershipCheck", "0")
            Run("delete Carl Fox")
            Assert.Equal(1, dialogs.Shown.Count)
        End Using
        Assert.Contains("List Team (3 members)", Show())
    End Sub
End Class
