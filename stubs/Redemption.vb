' Stand-in for Redemption's safe wrappers (the SSOutlook.* ProgIds) around the Outlook stand-in's
' items, with only the members the module calls.
Imports System.Runtime.InteropServices
Imports Outlook = Microsoft.Office.Interop.Outlook

Namespace Redemption

    <ProgId("SSOutlook.SSSafeDistList")> Public Class SafeDistList
        ''' <summary>The wrapped DistListItem.</summary>
        Public Property Item As Object

        Private ReadOnly Property List As Outlook.DistListItem
            Get
                Return DirectCast(Item, Outlook.DistListItem)
            End Get
        End Property

        Public Property DLName As String
            Get
                Return List.DLName
            End Get
            Set(ByVal value As String)
                List.DLName = value
            End Set
        End Property

        Public ReadOnly Property MemberCount As Integer
            Get
                Return List.MemberCount
            End Get
        End Property

        Public ReadOnly Property EntryID As String
            Get
                Return List.EntryID
            End Get
        End Property

        Public ReadOnly Property Saved As Boolean
            Get
                Return List.Saved
            End Get
        End Property

        Public Sub Save()
            List.Save()
        End Sub

        Public Sub Move(ByVal folder As Outlook.MAPIFolder)
            List.Move(folder)
        End Sub

        Public Sub Display()
            List.Display()
        End Sub

        ''' <summary>The member at index, from 1.</summary>
        Public Function GetMember(ByVal index As Integer) As SafeRecipient
            Dim member As Outlook.Recipient = List.Members(index - 1)
            Return New SafeRecipient(member.Name) With {.Address = member.Address, .Resolved = True}
        End Function

        Public Sub AddMember(ByVal recipient As SafeRecipient)
            AddMemberEx(recipient.Name, recipient.Address)
        End Sub

        Public Sub AddMembers(ByVal recipients As Outlook.Recipients)
            For index As Integer = 1 To recipients.Count
                List.Members.Add(New Outlook.Recipient With {.Name = recipients(index).Name, .Address = recipients(index).Address})
            Next
            List.Changed("Members")
        End Sub

        ''' <summary>
        ''' The address type is accepted but ignored in this stub, unlike Redemption, which stores
        ''' it with the new member; every member made here gets only a name and an address.
        ''' </summary>
        Public Sub AddMemberEx(ByVal name As String, ByVal address As String, Optional ByVal addressType As String = "SMTP")
            List.Members.Add(New Outlook.Recipient With {.Name = name, .Address = address})
            List.Changed("Members")
        End Sub

        ''' <summary>Removes the member with the recipient's address, whatever its case.</summary>
        Public Sub RemoveMember(ByVal recipient As SafeRecipient)
            Dim index As Integer = List.Members.FindIndex(Function(m) String.Equals(m.Address, recipient.Address, StringComparison.OrdinalIgnoreCase))
            If index < 0 Then Exit Sub
            List.Members.RemoveAt(index)
            List.Changed("Members")
        End Sub
    End Class

    Public Class SafeRecipient
        Public ReadOnly Property Name As String
        Public Property Address As String = ""
        Public Property Resolved As Boolean

        ''' <summary>A name that is itself an e-mail address is its own address.</summary>
        Public Sub New(ByVal name As String)
            Me.Name = name
            If IsAddress(name) Then Address = name
        End Sub

        ''' <summary>Looks the name up in the running session's contacts, by full name or e-mail display name.</summary>
        Public Sub Resolve()
            Resolved = IsAddress(Name)
            If Resolved Then Exit Sub
            ' Only the default Contacts folder is searched here, unlike Redemption, whose Resolve
            ' goes through the session's address books; a name that matches no contact leaves
            ' Resolved False and Address as the constructor set it.
            Dim contacts As Outlook.Items = Outlook.Application.Running.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts).Items
            For index As Integer = 1 To contacts.Count
                Dim contact As Outlook.ContactItem = TryCast(contacts(index), Outlook.ContactItem)
                If contact IsNot Nothing AndAlso (String.Equals(contact.FullName, Name, StringComparison.OrdinalIgnoreCase) OrElse
                                                  String.Equals(contact.Email1DisplayName, Name, StringComparison.OrdinalIgnoreCase)) Then
                    Address = contact.Email1Address
                    Resolved = True
                    Exit Sub
                End If
            Next
        End Sub

        Private Shared Function IsAddress(ByVal name As String) As Boolean
            Return name Like "?*@?*.?*" AndAlso Not name.Contains(" ")
        End Function
    End Class

    <ProgId("SSOutlook.SSMAPIUtils")> Public Class MAPIUtils
        ''' <summary>A recipient for the name, resolved at once when resolve is True.</summary>
        Public Function CreateRecipient(ByVal name As String, Optional ByVal resolve As Boolean = False) As SafeRecipient
            Dim recipient As New SafeRecipient(name)
            If resolve Then recipient.Resolve()
            Return recipient
        End Function

        ''' <summary>Nothing is held open here, so there is nothing to release.</summary>
        Public Sub Cleanup()
        End Sub
    End Class

    <ProgId("SSOutlook.SSSafeContactItem")> Public Class SafeContactItem
        ''' <summary>The wrapped ContactItem.</summary>
        Public Property Item As Object

        Private ReadOnly Property Contact As Outlook.ContactItem
            Get
                Return DirectCast(Item, Outlook.ContactItem)
            End Get
        End Property

        Public ReadOnly Property Email1Address As String
            Get
                Return Contact.Email1Address
            End Get
        End Property

        Public ReadOnly Property Email2Address As String
            Get
                Return Contact.Email2Address
            End Get
        End Property

        Public ReadOnly Property Email3Address As String
            Get
                Return Contact.Email3Address
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return Contact.FullName
            End Get
        End Property

        Public ReadOnly Property CompanyName As String
            Get
                Return Contact.CompanyName
            End Get
        End Property

        Public ReadOnly Property FileAs As String
            Get
                Return Contact.FileAs
            End Get
        End Property
    End Class

    <ProgId("SSOutlook.SSMAPIFolder")> Public Class MAPIFolder
        ''' <summary>The wrapped Outlook folder.</summary>
        Public Property Item As Object

        Public ReadOnly Property Items As Outlook.Items
            Get
                Return DirectCast(Item, Outlook.MAPIFolder).Items
            End Get
        End Property
    End Class

End Namespace
