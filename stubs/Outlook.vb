' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook and the toolbars of
' Microsoft.Office.Core): one session's folders and items held in memory, with only the members
' that the module and the engine program call.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
        olContactItem = 2
        olPostItem = 6
        olDistributionListItem = 7
    End Enum

    Public Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderInbox = 6
        olFolderContacts = 10
    End Enum

    Public Class Application
        ''' <summary>The running session, which the Redemption stand-in resolves names in.</summary>
        Friend Shared Running As Application

        Private ReadOnly m_session As [NameSpace]
        Private ReadOnly m_explorer As Explorer
        Private ReadOnly m_inspectors As New List(Of Inspector)

        Public Event NewInspector(ByVal Inspector As Inspector)

        Public Sub New()
            m_session = New [NameSpace](Me)
            m_explorer = New Explorer(Me)
            Running = Me
        End Sub

        ''' <summary>
        ''' The type string is ignored here and the one session is always returned; Outlook supports
        ''' only "MAPI".
        ''' </summary>
        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            Return m_session
        End Function

        Public Function ActiveExplorer() As Explorer
            Return m_explorer
        End Function

        ''' <summary>The last inspector opened and not yet closed.</summary>
        Public Function ActiveInspector() As Inspector
            If m_inspectors.Count = 0 Then Return Nothing
            Return m_inspectors(m_inspectors.Count - 1)
        End Function

        ''' <summary>A new, unsaved item.</summary>
        Public Function CreateItem(ByVal itemType As OlItemType) As Object
            Select Case itemType
                Case OlItemType.olContactItem : Return New ContactItem(m_session)
                Case OlItemType.olDistributionListItem : Return New DistListItem(m_session)
                Case OlItemType.olPostItem : Return New PostItem(m_session)
                ' Any other value gives a mail item here, where Outlook makes the appointment,
                ' task, note or journal item that the value names.
                Case Else : Return New MailItem(m_session)
            End Select
        End Function

        Friend Sub Display(ByVal item As Object)
            Dim inspector As New Inspector(item, m_inspectors)
            m_inspectors.Add(inspector)
            RaiseEvent NewInspector(inspector)
        End Sub
    End Class

    ''' <summary>One store: "Personal Folders" holding Contacts, Inbox and Deleted Items.</summary>
    Public Class [NameSpace]
        Friend ReadOnly App As Application
        Private ReadOnly m_defaults As New Dictionary(Of OlDefaultFolders, MAPIFolder)

        ''' <summary>The store's root folder.</summary>
        Public ReadOnly Property Folders As New List(Of MAPIFolder)

        Friend Sub New(ByVal app As Application)
            Me.App = app
            Dim storeId As String = Guid.NewGuid().ToString("N").ToUpper()
            Dim root As New MAPIFolder("Personal Folders", OlItemType.olMailItem, storeId)
            Folders.Add(root)
            m_defaults(OlDefaultFolders.olFolderContacts) = New MAPIFolder("Contacts", OlItemType.olContactItem, storeId)
            m_defaults(OlDefaultFolders.olFolderInbox) = New MAPIFolder("Inbox", OlItemType.olMailItem, storeId)
            m_defaults(OlDefaultFolders.olFolderDeletedItems) = New MAPIFolder("Deleted Items", OlItemType.olMailItem, storeId)
            root.Folders.AddRange(m_defaults.Values)
        End Sub

        Public Function GetDefaultFolder(ByVal folderType As OlDefaultFolders) As MAPIFolder
            ' Only Contacts, Inbox and Deleted Items exist here, so any other value throws
            ' KeyNotFoundException; Outlook returns that default folder.
            Return m_defaults(folderType)
        End Function

        Public Function GetFolderFromID(ByVal entryIdFolder As String, Optional ByVal entryIdStore As Object = Nothing) As MAPIFolder
            ' The store ID is ignored here, and a miss throws ArgumentException, where Outlook
            ' raises a COM error.
            Dim found As MAPIFolder = AllFolders().Find(Function(f) f.EntryID = entryIdFolder)
            If found Is Nothing Then Throw New ArgumentException("The operation failed. An object could not be found.")
            Return found
        End Function

        ''' <summary>Asks the user for a folder by name; Nothing on Cancel or an unknown name.</summary>
        Public Function PickFolder() As MAPIFolder
            Dim names As String = String.Join(vbCrLf, AllFolders().Select(Function(f) f.Name))
            ' A text prompt listing folder names stands in for Outlook's folder dialog; Cancel
            ' gives an empty answer, which matches no folder.
            Dim answer As String = InputBox("Select a folder:" & vbCrLf & names, "Select Folder", "Contacts").Trim()
            Return AllFolders().Find(Function(f) String.Equals(f.Name, answer, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function AllFolders() As List(Of MAPIFolder)
            Dim all As New List(Of MAPIFolder)(Folders)
            ' Folders(0) counts from zero here because Folders is a plain list; Outlook's Folders
            ' collection counts from 1.
            all.AddRange(Folders(0).Folders)
            Return all
        End Function
    End Class

    Public Class MAPIFolder
        Friend ReadOnly ItemList As New List(Of Object)

        Public ReadOnly Property Name As String
        Public ReadOnly Property DefaultItemType As OlItemType
        Public ReadOnly Property StoreID As String
        Public ReadOnly Property EntryID As String = Guid.NewGuid().ToString("N").ToUpper()
        Public ReadOnly Property Folders As New List(Of MAPIFolder)

        Friend Sub New(ByVal name As String, ByVal defaultItemType As OlItemType, ByVal storeId As String)
            Me.Name = name
            Me.DefaultItemType = defaultItemType
            Me.StoreID = storeId
        End Sub

        ''' <summary>A new view of the folder's items, with its own order and search.</summary>
        Public ReadOnly Property Items As Items
            Get
                Return New Items(ItemList)
            End Get
        End Property
    End Class

    ''' <summary>A live view of a folder's items.</summary>
    Public Class Items
        Private ReadOnly m_list As List(Of Object)
        Private m_sortField As String
        Private m_found As New List(Of Object)
        Private m_next As Integer

        Friend Sub New(ByVal list As List(Of Object))
            m_list = list
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        ''' <summary>The item at index, from 1, in the current order.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return Ordered()(index - 1)
            End Get
        End Property

        ''' <summary>Orders the items by a field such as "[Full Name]"; items without it keep their order.</summary>
        Public Sub Sort(ByVal field As String)
            ' There is no Descending argument, so the order is always ascending; Outlook's Sort
            ' takes an optional Descending flag.
            m_sortField = field
        End Sub

        ''' <summary>The first item matching a "[Field] = 'value'" filter, Nothing when none does.</summary>
        Public Function Find(ByVal filter As String) As Object
            ' Only a single "[Field] = 'value'" test is understood, and anything else throws;
            ' Outlook's Find also takes AND, OR and other comparison operators.
            Dim parts As Match = Regex.Match(filter, "^\s*(\[[^\]]+\])\s*=\s*'(.*)'\s*$")
            If Not parts.Success Then Throw New ArgumentException("Cannot parse condition: " & filter)
            m_found = Ordered().FindAll(Function(i) FieldOf(i, parts.Groups(1).Value) = parts.Groups(2).Value)
            m_next = 0
            Return FindNext()
        End Function

        Public Function FindNext() As Object
            If m_next >= m_found.Count Then Return Nothing
            m_next += 1
            Return m_found(m_next - 1)
        End Function

        Private Function Ordered() As List(Of Object)
            If m_sortField Is Nothing Then Return New List(Of Object)(m_list)
            Return m_list.OrderBy(Function(i) If(FieldOf(i, m_sortField), ""), StringComparer.CurrentCultureIgnoreCase).ToList()
        End Function

        Private Shared Function FieldOf(ByVal item As Object, ByVal field As String) As String
            Dim prop As System.Reflection.PropertyInfo = item.GetType().GetProperty(field.Trim("["c, "]"c).Replace(" ", ""))
            If prop Is Nothing Then Return Nothing
            Return CStr(prop.GetValue(item, Nothing))
        End Function
    End Class

    ''' <summary>What every item shares: identity, folder, times, saving, moving and display.</summary>
    Public MustInherit Class OutlookItem
        Private ReadOnly m_defaultFolder As OlDefaultFolders
        Private m_folder As MAPIFolder

        Public ReadOnly Property Session As [NameSpace]
        Public ReadOnly Property MessageClass As String
        ''' <summary>
        ''' The EntryID is set when the item is created here; Outlook gives a new item its EntryID
        ''' only when it is saved.
        ''' </summary>
        Public ReadOnly Property EntryID As String = Guid.NewGuid().ToString("N").ToUpper()
        Public ReadOnly Property CreationTime As Date = Date.Now
        Public Property LastModificationTime As Date = Date.Now
        Public Property Saved As Boolean

        Protected Sub New(ByVal session As [NameSpace], ByVal messageClass As String, ByVal defaultFolder As OlDefaultFolders)
            Me.Session = session
            Me.MessageClass = messageClass
            m_defaultFolder = defaultFolder
        End Sub

        ''' <summary>Saves the item; a new one goes into its type's default folder.</summary>
        Public Sub Save()
            If m_folder Is Nothing Then Move(Session.GetDefaultFolder(m_defaultFolder))
            Saved = True
            LastModificationTime = Date.Now
        End Sub

        Public Function Move(ByVal folder As MAPIFolder) As Object
            If m_folder IsNot Nothing Then m_folder.ItemList.Remove(Me)
            folder.ItemList.Add(Me)
            m_folder = folder
            Return Me
        End Function

        ''' <summary>Moves the item to Deleted Items.</summary>
        Public Sub Delete()
            ' The item is moved even when it is already in Deleted Items; Outlook deletes it there
            ' for good.
            Move(Session.GetDefaultFolder(OlDefaultFolders.olFolderDeletedItems))
        End Sub

        ''' <summary>Opens an inspector on the item.</summary>
        Public Sub Display()
            ' This takes no Modal argument, unlike Outlook's Display.
            Session.App.Display(Me)
        End Sub
    End Class

    Public Class ContactItem
        Inherits OutlookItem

        Private m_fileAs As String = ""

        Friend Sub New(ByVal session As [NameSpace])
            MyBase.New(session, "IPM.Contact", OlDefaultFolders.olFolderContacts)
        End Sub

        Public Property FullName As String = ""
        Public Property CompanyName As String = ""
        Public Property Email1Address As String = ""
        Public Property Email2Address As String = ""
        Public Property Email3Address As String = ""

        ''' <summary>"Last, First" formed from the full name until one is set.</summary>
        Public Property FileAs As String
            Get
                If m_fileAs <> "" Then Return m_fileAs
                Dim lastSpace As Integer = FullName.Trim().LastIndexOf(" "c)
                If lastSpace < 0 Then Return FullName.Trim()
                Return FullName.Trim().Substring(lastSpace + 1) & ", " & FullName.Trim().Substring(0, lastSpace)
            End Get
            Set(ByVal value As String)
                m_fileAs = value
            End Set
        End Property

        Public ReadOnly Property Email1DisplayName As String
            Get
                Return FullName & " (" & Email1Address & ")"
            End Get
        End Property

        Public ReadOnly Property CompanyAndFullName As String
            Get
                Return Trim(CompanyName & " " & FullName)
            End Get
        End Property
    End Class

    Public Class MailItem
        Inherits OutlookItem

        Friend Sub New(ByVal session As [NameSpace])
            MyBase.New(session, "IPM.Note", OlDefaultFolders.olFolderInbox)
        End Sub

        Public Property Subject As String = ""
        Public ReadOnly Property Recipients As New Recipients
    End Class

    Public Class PostItem
        Inherits OutlookItem

        Friend Sub New(ByVal session As [NameSpace])
            MyBase.New(session, "IPM.Post", OlDefaultFolders.olFolderInbox)
        End Sub

        Public Property Subject As String = ""
    End Class

    Public Class DistListItem
        Inherits OutlookItem

        Private m_dlName As String = ""
        ''' <summary>The members as name and address, in order.</summary>
        Friend ReadOnly Members As New List(Of Recipient)

        ''' <summary>Raised when the name or the members change, not when the list is saved.</summary>
        Public Event PropertyChange(ByVal Name As String)

        Friend Sub New(ByVal session As [NameSpace])
            MyBase.New(session, "IPM.DistList", OlDefaultFolders.olFolderContacts)
        End Sub

        Public Property DLName As String
            Get
                Return m_dlName
            End Get
            Set(ByVal value As String)
                m_dlName = value
                Changed("DLName")
            End Set
        End Property

        Public ReadOnly Property MemberCount As Integer
            Get
                Return Members.Count
            End Get
        End Property

        Friend Sub Changed(ByVal name As String)
            Saved = False
            RaiseEvent PropertyChange(name)
        End Sub
    End Class

    Public Class Recipients
        Private ReadOnly m_list As New List(Of Recipient)

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Recipient
            Get
                Return m_list(index - 1)
            End Get
        End Property

        ''' <summary>Adds a recipient typed as an address.</summary>
        Public Function Add(ByVal name As String) As Recipient
            Dim recipient As New Recipient With {.Name = name, .Address = name}
            m_list.Add(recipient)
            Return recipient
        End Function
    End Class

    Public Class Recipient
        Public Property Name As String = ""
        Public Property Address As String = ""
    End Class

    Public Class Explorer
        Private ReadOnly m_selection As Selection

        Public Property CurrentFolder As MAPIFolder
        Public ReadOnly Property CommandBars As New CommandBars

        Friend Sub New(ByVal app As Application)
            m_selection = New Selection(app)
            CurrentFolder = app.GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderInbox)
        End Sub

        Public ReadOnly Property Selection As Selection
            Get
                Return m_selection
            End Get
        End Property

        Public Sub ClearSelection()
            m_selection.List.Clear()
        End Sub

        Public Sub AddToSelection(ByVal item As Object)
            m_selection.List.Add(item)
        End Sub
    End Class

    Public Class Selection
        Friend ReadOnly List As New List(Of Object)

        Public ReadOnly Property Application As Application

        Friend Sub New(ByVal app As Application)
            Application = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return List(index - 1)
            End Get
        End Property
    End Class

    Public Class Inspector
        Private ReadOnly m_open As List(Of Inspector)

        Public ReadOnly Property CurrentItem As Object
        ''' <summary>The window's toolbars; CommandBars(name) raises an error when it has no such bar.</summary>
        Public ReadOnly Property CommandBars As New CommandBars

        Friend Sub New(ByVal item As Object, ByVal open As List(Of Inspector))
            CurrentItem = item
            m_open = open
        End Sub

        ''' <summary>
        ''' This takes no save mode; Outlook's Close requires an OlInspectorClose argument.
        ''' </summary>
        Public Sub Close()
            m_open.Remove(Me)
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Core

    ''' <summary>A window's toolbars.</summary>
    Public Class CommandBars
        Private ReadOnly m_bars As New List(Of CommandBar)

        ''' <summary>
        ''' Bars are found by name only; Office's CommandBars also take a number counted from 1.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As CommandBar
            Get
                Dim bar As CommandBar = m_bars.Find(Function(b) b.Name = name)
                If bar Is Nothing Then Throw New ArgumentException("Invalid index: " & name)
                Return bar
            End Get
        End Property

        ''' <summary>
        ''' A duplicate name adds a second bar here, where Office raises an error.
        ''' </summary>
        Public Function Add(ByVal name As String) As CommandBar
            Dim bar As New CommandBar(name, m_bars)
            m_bars.Add(bar)
            Return bar
        End Function
    End Class

    Public Class CommandBar
        Private ReadOnly m_bars As List(Of CommandBar)

        Public ReadOnly Property Name As String
        ''' <summary>
        ''' Controls is a plain list that the caller adds a ready-made button to; Office's
        ''' CommandBarControls.Add makes the control from a type and returns it.
        ''' </summary>
        Public ReadOnly Property Controls As New List(Of CommandBarButton)

        Friend Sub New(ByVal name As String, ByVal bars As List(Of CommandBar))
            Me.Name = name
            m_bars = bars
        End Sub

        ''' <summary>Removes the bar with its buttons.</summary>
        Public Sub Delete()
            Controls.Clear()
            m_bars.Remove(Me)
        End Sub
    End Class

    ''' <summary>
    ''' The button has no Click event here; Office's CommandBarButton raises Click when it is
    ''' pressed.
    ''' </summary>
    Public Class CommandBarButton
        Public Property Caption As String = ""
        Public Property TooltipText As String = ""
        Public Property Enabled As Boolean = True
    End Class

End Namespace
