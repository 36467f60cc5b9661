' Stand-in for the engine that loads modules into Outlook: it makes the Outlook stand-in, loads
' the module by its ProgId, serves it as IEngineAPI and carries out a user's commands on the
' stand-in, as Outlook's windows would.
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports ElnetoInterfaceEngine
Imports ElnetoInterfaceEngine.EventSelectors
Imports ElnetoShared
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class Engine
    Implements IEngineAPI

    Private Const BarName As String = "Elneto Software"

    Private WithEvents m_app As New Outlook.Application
    Private ReadOnly m_out As TextWriter
    Private ReadOnly m_module As IModuleAPI
    Private ReadOnly m_subscriptions As New List(Of Tuple(Of IModuleAPI, EventSelectorType, String, String))
    Private ReadOnly m_buttons As New Dictionary(Of CommandBarButton, Tuple(Of IModuleAPI, Integer))

    Public Sub New(ByVal output As TextWriter)
        m_out = output
        m_module = CreateObject("CDistListManager_NET.CDistListManager")
        m_out.WriteLine("Loaded {0}: Key {1}, RegistryName {2}, User '{3}', Version {4}",
                        m_module.FriendlyName, m_module.Key, m_module.RegistryName, m_module.User, m_module.Version)
        m_module.YSStartup(Me)
        m_module.YSExplorerOpen(Explorer)
    End Sub

    Public ReadOnly Property olApp As Outlook.Application Implements IEngineAPI.olApp
        Get
            Return m_app
        End Get
    End Property

    Private ReadOnly Property Explorer As Outlook.Explorer
        Get
            Return m_app.ActiveExplorer()
        End Get
    End Property

    Private ReadOnly Property Session As Outlook.NameSpace
        Get
            Return m_app.GetNamespace("MAPI")
        End Get
    End Property

    ''' <summary>Carries out one command; False after "quit".</summary>
    Public Function Execute(ByVal line As String) As Boolean
        Dim words As String() = line.Trim().Split(New Char() {" "c}, 2)
        Dim args As String() = If(words.Length > 1, words(1), "").Split(";"c).Select(Function(a) a.Trim()).ToArray()
        Select Case words(0).ToLowerInvariant()
            Case "contact"
                Dim contact As Outlook.ContactItem = m_app.CreateItem(Outlook.OlItemType.olContactItem)
                contact.FullName = args(0)
                For n As Integer = 1 To Math.Min(3, args.Length - 1)
                    CallByName(contact, "Email" & n & "Address", CallType.Let, args(n))
                Next
                contact.Save()
            Case "list"
                Dim list As Object = CreateObject("SSOutlook.SSSafeDistList")
                list.Item = m_app.CreateItem(Outlook.OlItemType.olDistributionListItem)
                list.DLName = args(0)
                For Each address As String In args.Skip(1)
                    list.AddMemberEx(address, address, "SMTP")
                Next
                list.Save()
            Case "mail"
                Dim mail As Outlook.MailItem = m_app.CreateItem(Outlook.OlItemType.olMailItem)
                mail.Subject = args(0)
                For Each address As String In args.Skip(1)
                    mail.Recipients.Add(address)
                Next
                mail.Save()
            Case "folder"
                Explorer.CurrentFolder = AllFolders().Find(Function(f) f.Name = args(0))
                RaiseItemEvent(EventSelectorType.Explorer, Explorer, "")
            Case "select"
                Explorer.ClearSelection()
                For Each name As String In args
                    Explorer.AddToSelection(FindItem(name, Explorer.CurrentFolder))
                Next
            Case "open"
                FindItem(args(0)).Display()
            Case "close"
                Dim inspector As Outlook.Inspector = m_app.ActiveInspector()
                m_module.YSInspectorClose(inspector)
                For Each button As CommandBarButton In FindButtons(inspector.CommandBars)
                    m_buttons.Remove(button)
                Next
                inspector.Close()
            Case "email"
                CallByName(FindItem(args(0)), "Email" & args(1) & "Address", CallType.Let, args(2))
            Case "delete"
                Dim item As Object = FindItem(args(0))
                item.Delete()
                RaiseItemEvent(EventSelectorType.Folder, item, Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems).EntryID)
            Case "click"
                Dim button As CommandBarButton = Nothing
                If m_app.ActiveInspector() IsNot Nothing Then button = FindButton(m_app.ActiveInspector().CommandBars, args(0))
                If button Is Nothing Then button = FindButton(Explorer.CommandBars, args(0))
                If button Is Nothing Then
                    m_out.WriteLine("No button " & args(0))
                Else
                    m_buttons(button).Item1.YSButtonAction(m_buttons(button).Item2, False)
                End If
            Case "show"
                Show()
            Case "quit"
                m_module.YSShutdown()
                Return False
            Case ""
            Case Else
                m_out.WriteLine("Unknown command: " & words(0))
        End Select
        ' The module's modeless forms are worked in before the next command is read.
        Do While System.Windows.Forms.Application.OpenForms.Count > 0
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    Private Sub Show()
        For Each folder As Outlook.MAPIFolder In AllFolders()
            m_out.WriteLine("Folder " & folder.Name)
            For index As Integer = 1 To folder.Items.Count
                Dim item As Object = folder.Items(index)
                Select Case TypeName(item)
                    Case "ContactItem"
                        m_out.WriteLine("  Contact {0}: {1}", item.FullName, String.Join(", ",
                            New String() {item.Email1Address, item.Email2Address, item.Email3Address}.Where(Function(a) a <> "")))
                    Case "DistListItem"
                        Dim list As Object = CreateObject("SSOutlook.SSSafeDistList")
                        list.Item = item
                        Dim members As New List(Of String)
                        For member As Integer = 1 To list.MemberCount
                            members.Add(list.GetMember(member).Name & " <" & list.GetMember(member).Address & ">")
                        Next
                        m_out.WriteLine("  List {0} ({1} members): {2}", item.DLName, list.MemberCount, String.Join(", ", members))
                    Case Else
                        m_out.WriteLine("  {0} {1}", TypeName(item), item.Subject)
                End Select
            Next
        Next
        For Each button As CommandBarButton In m_buttons.Keys
            m_out.WriteLine("Button {0} [{1}] {2}", button.Caption, button.TooltipText, If(button.Enabled, "enabled", "disabled"))
        Next
    End Sub

    Private Function AllFolders() As List(Of Outlook.MAPIFolder)
        Dim folders As New List(Of Outlook.MAPIFolder)(Session.Folders)
        folders.AddRange(Session.Folders(0).Folders)
        Return folders
    End Function

    ''' <summary>The item named so (full name, list name or subject), in one folder or in any.</summary>
    Private Function FindItem(ByVal name As String, Optional ByVal folder As Outlook.MAPIFolder = Nothing) As Object
        For Each candidate As Outlook.MAPIFolder In If(folder Is Nothing, AllFolders(), New List(Of Outlook.MAPIFolder) From {folder})
            For index As Integer = 1 To candidate.Items.Count
                Dim item As Object = candidate.Items(index)
                Dim itemName As String = Nothing
                Select Case TypeName(item)
                    Case "ContactItem" : itemName = item.FullName
                    Case "DistListItem" : itemName = item.DLName
                    Case Else : itemName = item.Subject
                End Select
                If itemName = name Then Return item
            Next
        Next
        Throw New ArgumentException("No item " & name)
    End Function

    Private Sub RaiseItemEvent(ByVal selector As EventSelectorType, ByVal item As Object, ByVal folderEntryId As String)
        For Each subscription In m_subscriptions.ToList()
            If subscription.Item2 = selector AndAlso subscription.Item3 = folderEntryId Then
                subscription.Item1.YSItemEvent(selector, item, False, folderEntryId, subscription.Item4)
            End If
        Next
    End Sub

    Private Sub m_app_NewInspector(ByVal inspector As Outlook.Inspector) Handles m_app.NewInspector
        m_module.YSInspectorOpen(inspector)
    End Sub

    Public Function YSSubscribeToItemEvent(ByVal addIn As IModuleAPI, ByVal selector As EventSelectorType,
                                           ByVal folderEntryId As String, ByVal folderStoreId As String) As Integer Implements IEngineAPI.YSSubscribeToItemEvent
        m_subscriptions.Add(Tuple.Create(addIn, selector, folderEntryId, folderStoreId))
        Return 0
    End Function

    ''' <summary>
    ''' This stub ignores faceId, beginGroup and tag, so only the caption and tooltip reach the new
    ''' button, and it always returns 0. An Office CommandBarButton also carries FaceId for its
    ''' icon, BeginGroup for a separator before it, and Tag.
    ''' </summary>
    Public Function YSAddButtonExplorer(ByVal addIn As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer,
                                        ByVal tooltip As String, ByVal beginGroup As Boolean, ByVal explorer As Outlook.Explorer,
                                        ByVal tag As String, ByVal caption As String) As Integer Implements IEngineAPI.YSAddButtonExplorer
        Return AddButton(explorer.CommandBars, addIn, buttonId, tooltip, caption)
    End Function

    ''' <summary>
    ''' As for the explorer, this stub drops faceId, beginGroup and tag, which Office's FaceId,
    ''' BeginGroup and Tag properties would otherwise hold, and it always returns 0.
    ''' </summary>
    Public Function YSAddButtonInspector(ByVal addIn As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer,
                                         ByVal tooltip As String, ByVal beginGroup As Boolean, ByVal inspector As Outlook.Inspector,
                                         ByVal tag As String, ByVal caption As String) As Integer Implements IEngineAPI.YSAddButtonInspector
        Return AddButton(inspector.CommandBars, addIn, buttonId, tooltip, caption)
    End Function

    Public Function YSFindButtonExplorer(ByVal tooltip As String) As CommandBarButton Implements IEngineAPI.YSFindButtonExplorer
        Return FindButton(Explorer.CommandBars, tooltip)
    End Function

    Public Function YSFindButtonInspector(ByVal tooltip As String, ByVal inspector As Outlook.Inspector) As CommandBarButton Implements IEngineAPI.YSFindButtonInspector
        Return FindButton(inspector.CommandBars, tooltip)
    End Function

    Public Sub WriteToLog(ByVal addIn As IModuleAPI, ByVal functionName As String, ByVal message As String) Implements IEngineAPI.WriteToLog
        Call New CLog().SaveMessage(addIn.RegistryName, functionName, message, False)
    End Sub

    Private Function AddButton(ByVal bars As CommandBars, ByVal addIn As IModuleAPI, ByVal buttonId As Integer,
                               ByVal tooltip As String, ByVal caption As String) As Integer
        Dim bar As CommandBar
        Try
            bar = bars(BarName)
        Catch ex As ArgumentException
            bar = bars.Add(BarName)
        End Try
        Dim button As New CommandBarButton With {.Caption = caption, .TooltipText = tooltip}
        bar.Controls.Add(button)
        m_buttons(button) = Tuple.Create(addIn, buttonId)
        Return 0
    End Function

    ''' <summary>The button on the window's bar whose caption or tooltip is text.</summary>
    Private Function FindButton(ByVal bars As CommandBars, ByVal text As String) As CommandBarButton
        Return FindButtons(bars).Find(Function(b) b.Caption = text OrElse b.TooltipText = text)
    End Function

    Private Function FindButtons(ByVal bars As CommandBars) As List(Of CommandBarButton)
        Try
            Return bars(BarName).Controls
        Catch ex As ArgumentException
            Return New List(Of CommandBarButton)
        End Try
    End Function

End Class
