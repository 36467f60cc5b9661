Option Explicit On

Imports System.Windows.Forms
Imports C1.Win.C1Input
Imports Microsoft.Office.Interop
Imports ElnetoShared.CYSUtil

''' <summary>
''' Dialog for one contact. The left list shows lists the contact belongs to, the right list shows
''' the rest. Add and Remove only move entries between the two. Nothing is written until Save.
''' </summary>
Friend Class frmMemberships
	Inherits System.Windows.Forms.Form
	'
	' members
	'
	Private m_olContact As Outlook.ContactItem
	''' <summary>
	''' Lists the contact belonged to when the form loaded.
	''' </summary>
	Private m_membershipDLs As DistListManagerShared.CDistListItems
    ''' <summary>
    ''' Every available list. Save walks this collection to decide where to re-add the contact.
    ''' </summary>
    Private m_allDLs As DistListManagerShared.CDistListItems
	'
	Private m_oldEmail1 As String
	''' <summary>
	''' The old address values are set by the caller before the form is shown. GetEmailAddresses
	''' compares them with the contact's current addresses.
	''' </summary>
	Private m_oldEmail2 As String
	Private m_oldEmail3 As String
	'
	'
	' Property name: Contact
	' Date: 5/26/99
	'
	Public Property Contact() As Object
		Get
			' If an error occurs, a message box is shown and the getter returns Nothing.
			On Error GoTo ProcError
			Contact = m_olContact
			Exit Property
ProcError: 
			YSUtil_MsgBox("Error occurred getting contact.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.frmMemberships")
		End Get
		Set(ByVal objValue As Object)
			' The contact must be set before the form loads. Load, Save and Update All all read
			' it.
			On Error GoTo ProcError
			m_olContact = objValue
			Exit Property
ProcError: 
			YSUtil_MsgBox("Error occurred setting contact.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.frmMemberships")
		End Set
	End Property
	'
	'**************************************************************************************************************
	'*    Property Name:      OldEmail1 et al
	'*    Purpose:            set the old email address
	'*    Parameters:         in:     vData - old value
	'*                                        
	'*    Returns:            nothing
	'*    Calls:              nothing
	'*    Note:               Some details of this routine are specific to the project in which it was produced.
	'*
	'*    Date of creation:   6/11/99
	'*
	'*    Modifications:      0000    Initial version
	'*    Date:                
	'*
	'**************************************************************************************************************
	Public WriteOnly Property OldEmail1() As String
		Set(ByVal vData As String)
			m_oldEmail1 = vData
		End Set
	End Property
	
	
	Public WriteOnly Property OldEmail2() As String
		Set(ByVal vData As String)
			m_oldEmail2 = vData
		End Set
	End Property
	
	
	Public WriteOnly Property OldEmail3() As String
		Set(ByVal vData As String)
			m_oldEmail3 = vData
		End Set
	End Property
	
	
	Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
		' close the form
		Me.Close()
	End Sub
	
	
	'**************************************************************************************************************
	'*    Sub Name:           Form_Load
	'*    Purpose:            fills lists
	'*    Parameters:         
	'*    Returns:            nothing
	'*    Calls:              
	'*    Note:               Some details of this routine are specific to the project in which it was produced.
	'*
	'*    Date of creation:   6/11/95
	'*
	'*    Modifications:      0000    Initial version
	'*    Date:                
	'*
	'**************************************************************************************************************
	Private Sub frmMemberships_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' fills lists
		'
		' local:
		Dim l_sName As String
		Dim l_olAppNameSpace As Outlook.NameSpace
		Dim l_olDL As Object
		Dim l_lngCounter As Integer
		Dim l_sMember As String
		Dim l_lngIndex As Integer
		
		On Error GoTo ProcError
        Call YSUtil_SetTheme(Me)
		
		' cmdSave.Enabled is the only record of unsaved changes. FormClosing and
		' cmdUpdateAll_Click both read it.
		cmdSave.Enabled = False
		
        'add the name in the appropriate label
        If Not (m_olContact Is Nothing) Then

            l_sName = DistListManagerShared.DistListRoutines.GetWholeName(m_olContact)
			lblContactName.Text = l_sName & " belongs to the following distribution lists:"
			
			' init the membership DLs class and get all DLs we are a member of
			m_membershipDLs = New DistListManagerShared.CDistListItems
			' Both list collections are built from the contact's own session.
			l_olAppNameSpace = m_olContact.Session
			m_membershipDLs.Initialize(l_olAppNameSpace, m_olContact, "")
			' fill the list
			lboMemberships.Items.Clear()
			For l_lngCounter = 0 To m_membershipDLs.Count() - 1
				l_olDL = m_membershipDLs.safeItem(l_lngCounter)
                l_sMember = l_olDL.DLName & " (" & l_olDL.memberCount & " members)"
				lboMemberships.Items.Insert(l_lngCounter, l_sMember)
				l_olDL = Nothing
			Next l_lngCounter
			
			' init the allDLs class and get all DLs (we complicate things a bit here -
			' because we are looking for DL-*.pst files, we need to pass in a null
			' for the Contact.  In a perfect world, I'd have made a new class, but
			' that's too much work now
			m_allDLs = New DistListManagerShared.CDistListItems
			' now fill the list
			m_allDLs.Initialize(l_olAppNameSpace, Nothing, "")
			lboAllDLs.Items.Clear()
			' Counts only the rows actually inserted, so insert positions stay contiguous while
			' lists are skipped.
			l_lngIndex = 0
			For l_lngCounter = 0 To m_allDLs.Count() - 1
				l_olDL = m_allDLs.safeItem(l_lngCounter)
                l_sMember = l_olDL.DLName & " (" & l_olDL.memberCount & " members)"
                ' IsAMemberOf compares the whole entry, name and count, so a list is hidden here
                ' only if both match a membership entry.
                If Not IsAMemberOf(l_sMember) Then
                    ' we are not a member of this list
                    lboAllDLs.Items.Insert(l_lngIndex, l_sMember)
                    l_lngIndex = l_lngIndex + 1
                End If
                l_olDL = Nothing
            Next l_lngCounter
			
			l_olAppNameSpace = Nothing
		Else
			' With no contact both list boxes stay empty, and Save and Update All have nothing to
			' act on.
			lblContactName.Text = "The contact could not be found."
		End If
		
		Exit Sub
ProcError: 
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.frmMemberships.Form_Load")
	End Sub
    Private Sub frmMemberships_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim l_lngResponse As MsgBoxResult

        e.Cancel = False

        ' The prompt appears only when there are unsaved changes. Cancel keeps the form open.
        If cmdSave.Enabled Then
            l_lngResponse = MsgBox("Do you want to save your changes?", MsgBoxStyle.YesNoCancel, "Change to memberships")
            If l_lngResponse = MsgBoxResult.Yes Then
                ' Saving from here goes through the same handler as the Save button.
                cmdSave_Click(cmdSave, New System.EventArgs())
            ElseIf l_lngResponse = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If

        ' References are released only when the close actually goes ahead. After a Cancel the form
        ' still needs them.
        If Not e.Cancel Then
            m_olContact = Nothing
            m_allDLs = Nothing
            m_membershipDLs = Nothing
        End If
    End Sub

    '**************************************************************************************************************
    '*    Sub Name:           lboAllDLs_DoubleClick
    '*    Purpose:            display the dl (same as membership dl)
    '*    Parameters:         
    '*    Returns:            nothing
    '*    Calls:              nothing
    '*    Note:               Some details of this routine are specific to the project in which it was produced.
    '*
    '*    Date of creation:   6/11/99
    '*
    '*    Modifications:      0000    Initial version
    '*    Date:                
    '*
    '**************************************************************************************************************
    Private Sub lboAllDLs_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lboAllDLs.DoubleClick
		' select a dl to show it
		Dim l_olDL As Object
		
		' this actually will show it, but I'll leave it named this way for now.
		If lboAllDLs.SelectedIndex <> -1 Then
			l_olDL = m_allDLs.SafeItemByName(CStr(lboAllDLs.SelectedItem))
			If Not l_olDL Is Nothing Then
                l_olDL.Display()
            End If
		End If
		
		l_olDL = Nothing
	End Sub
	'
	'**************************************************************************************************************
	'*    Sub Name:           lboMemberships_DoubleClick
	'*    Purpose:            display the dl (same as allDL dl)
	'*    Parameters:         
	'*    Returns:            nothing
	'*    Calls:              nothing
	'*    Note:               Some details of this routine are specific to the project in which it was produced.
	'*
	'*    Date of creation:   6/11/99
	'*
	'*    Modifications:      0000    Initial version
	'*    Date:                
	'*
	'**************************************************************************************************************
	Private Sub lboMemberships_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lboMemberships.DoubleClick
		' select a dl to show it
		Dim l_olDL As Object
		
		' this actually will show it, but I'll leave it named this way for now.
		If lboMemberships.SelectedIndex <> -1 Then
			l_olDL = m_allDLs.SafeItemByName(CStr(lboMemberships.SelectedItem))
			If Not l_olDL Is Nothing Then
                l_olDL.Display()
            End If
		End If
		
		l_olDL = Nothing
	End Sub
	
	
	'**************************************************************************************************************
	'*    Sub Name:           cmdUpdateAll_Click
	'*    Purpose:            update the email for all DLs in this user's list
	'*    Parameters:         
	'*    Returns:            nothing
	'*    Calls:              nothing
	'*    Note:               Some details of this routine are specific to the project in which it was produced.
	'*
	'*    Date of creation:   6/11/95
	'*
	'*    Modifications:      0000    Initial version
	'*    Date:                
	'*
	'**************************************************************************************************************
	Private Sub cmdUpdateAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateAll.Click
		Dim l_frmAll As frmUpdateAll
		Dim l_sOldEmail As String
		Dim l_sNewEmail As String
		
		' Update All is refused while there are unsaved membership changes.
		If cmdSave.Enabled Then
			' we need to save first
			MsgBox("You must save your changes before updating all.", MsgBoxStyle.OkOnly, "Distribution List Manager")
		ElseIf Not m_olContact Is Nothing Then
			' get the proper email addresses
			l_sOldEmail = ""
			l_sNewEmail = ""
			l_frmAll = New frmUpdateAll
            l_frmAll.Session = m_olContact.Session
			GetEmailAddresses(l_sOldEmail, l_sNewEmail)
			l_frmAll.txtOldEmailAddress.Text = l_sOldEmail
			' Called once the old address is in txtOldEmailAddress and before the new address is
			' set. Keep this order.
			l_frmAll.UpdateOldDLs()
			l_frmAll.txtNewEmailAddress.Text = l_sNewEmail
			l_frmAll.Show()
		End If
	End Sub
	
	''' <summary>
	''' Fills oldEmail and newEmail from the stored old addresses and the contact's current ones.
	''' Both are ByRef outputs.
	''' </summary>
	Private Sub GetEmailAddresses(ByRef oldEmail As String, ByRef newEmail As String)
		' sets the proper email addresses
		Dim l_ssSafeContact As Object
		
		l_ssSafeContact = CreateObject("SSOutlook.SSSafeContactItem")
		l_ssSafeContact.item = m_olContact
		
		' The first of the three address slots that differs from its stored old value decides the
		' pair. If none differ, the Email1 pair is returned, with old and new being the same.
		If m_oldEmail1 <> l_ssSafeContact.Email1Address Then
			oldEmail = m_oldEmail1
			newEmail = l_ssSafeContact.Email1Address
		ElseIf m_oldEmail2 <> l_ssSafeContact.Email2Address Then 
			oldEmail = m_oldEmail2
			newEmail = l_ssSafeContact.Email2Address
		ElseIf m_oldEmail3 <> l_ssSafeContact.Email3Address Then 
			oldEmail = m_oldEmail3
			newEmail = l_ssSafeContact.Email3Address
		Else
            ' apparently no email addresses were changed
			oldEmail = m_oldEmail1
			newEmail = l_ssSafeContact.Email1Address
        End If

        l_ssSafeContact = Nothing
    End Sub

    '**************************************************************************************************************
    '*    Sub Name:           IsAMemberOf
    '*    Purpose:            determine if itemName is in the memberships listbox
    '*    Parameters:         in: itemName - string
    '*    Returns:            boolean (true if it is)
    '*    Calls:              nothing
    '*    Note:               Some details of this routine are specific to the project in which it was produced.
    '*
    '*    Date of creation:   6/11/95
    '*
    '*    Modifications:      0000    Initial version
    '*    Date:                
    '*
    '**************************************************************************************************************
    Private Function IsAMemberOf(ByRef itemName As String) As Boolean
        ' Exact, case-sensitive comparison against every entry of lboMemberships. Returns False
        ' when the list is empty.
        Dim l_lngCounter As Integer

        IsAMemberOf = False
        ' The function is linear in the number of memberships, and it is called once per list
        ' during load and save.
        For l_lngCounter = 0 To lboMemberships.Items.Count - 1
            If itemName = lboMemberships.Items.Item(l_lngCounter) Then
                IsAMemberOf = True
                Exit For
            End If
        Next l_lngCounter
    End Function


    '**************************************************************************************************************
    '*    Sub Name:           cmdAdd_Click
    '*    Purpose:            adds selected DLs to memberships
    '*    Parameters:         
    '*    Returns:            nothing
    '*    Calls:              nothing
    '*    Note:               Some details of this routine are specific to the project in which it was produced.
    '*
    '*    Date of creation:   6/11/99
    '*
    '*    Modifications:      0000    Initial version
    '*    Date:                
    '*
    '**************************************************************************************************************
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		' add the selected DLs to memberships
		Dim l_lngCounter As Integer
		Dim l_sName As String

        ' The loop walks backwards because RemoveAt shifts later items down. Going forwards would
        ' skip the item after each one removed.
        For l_lngCounter = lboAllDLs.Items.Count - 1 To 0 Step -1
            If lboAllDLs.GetSelected(l_lngCounter) Then
                ' enable saving
                cmdSave.Enabled = True

                ' add this to the members list
                l_sName = CStr(lboAllDLs.Items(l_lngCounter))
                ' The count goes up by one because the contact will join this list when saved.
                ' cmdSave_Click depends on this number.
                l_sName = ChangeMembershipCount(l_sName, 1)

                lboAllDLs.Items.RemoveAt(l_lngCounter)
                lboMemberships.Items.Add(l_sName)
            End If
        Next l_lngCounter
    End Sub

    '**************************************************************************************************************
    '*    Sub Name:           cmdRemove_Click
    '*    Purpose:            adds selected DLs to dls
    '*    Parameters:         
    '*    Returns:            nothing
    '*    Calls:              nothing
    '*    Note:               Some details of this routine are specific to the project in which it was produced.
    '*
    '*    Date of creation:   6/11/95
    '*
    '*    Modifications:      0000    Initial version
    '*    Date:                
    '*
    '**************************************************************************************************************
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        ' remove the selected DLs from memberships
        Dim l_lngCounter As Integer
        Dim l_sName As String

        ' The loop walks backwards so that RemoveAt does not shift items that have not been
        ' visited yet.
        For l_lngCounter = lboMemberships.Items.Count - 1 To 0 Step -1
            If lboMemberships.GetSelected(l_lngCounter) Then
                ' enable saving
                cmdSave.Enabled = True

                ' add this to the members list
                l_sName = CStr(lboMemberships.Items(l_lngCounter))
                ' The count drops by one because the contact leaves this list when saved.
                l_sName = ChangeMembershipCount(l_sName, -1)

                lboMemberships.Items.RemoveAt(l_lngCounter)
                lboAllDLs.Items.Add(l_sName)
            End If
        Next l_lngCounter
    End Sub

    '**************************************************************************************************************
    '*    Sub Name:           cmdSave_Click
    '*    Purpose:            adds contact to DL
    '*    Parameters:         
    '*    Returns:            nothing
    '*    Calls:              nothing
    '*    Note:               Some details of this routine are specific to the project in which it was produced.
    '*
    '*    Date of creation:   6/11/99
    '*
    '*    Modifications:      0000    Initial version
    '*    Date:                
    '*
    '**************************************************************************************************************
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        ' Remove contact from all groups and then add again
        Dim l_olDL As Object
        Dim l_lngCounter As Integer
        Dim l_sMember As String
        Dim l_sEmail As String
        Dim l_olNameSpace As Outlook.NameSpace
        Dim l_ssSafeContact As Object
        Dim l_membershipDLs As DistListManagerShared.CDistListItems
        Dim l_sLog As String

        On Error GoTo ProcError

        ' Cleared before the work starts. ProcError enables it again, so changes that a failed save
        ' left undone can still be saved and are asked about on close.
        cmdSave.Enabled = False

        l_membershipDLs = New DistListManagerShared.CDistListItems
        l_olNameSpace = m_olContact.Session
        l_membershipDLs.Initialize(l_olNameSpace, m_olContact, "")
        ' The contact is first taken out of every list it belongs to. The loop below then puts it
        ' back only into lists still shown in lboMemberships, so removed lists stay removed.
        l_membershipDLs.QuitMemberships()
        l_olNameSpace = Nothing
        l_membershipDLs = Nothing

        ' create safe contact item
        l_ssSafeContact = CreateObject("SSOutlook.SSSafeContactItem")
        l_ssSafeContact.item = m_olContact

        For l_lngCounter = 0 To m_allDLs.Count() - 1
            l_olDL = m_allDLs.safeItem(l_lngCounter)
            ' The text rebuilt here must match the list box exactly, count included. Entries moved
            ' in by cmdAdd show the loaded count plus one, so a list is re-added only when
            ' memberCount + 1 equals the count on screen.
            l_sMember = l_olDL.DLName & " (" & l_olDL.memberCount + 1 & " members)"
            If IsAMemberOf(l_sMember) Then
                ' add the contact
                l_sEmail = l_ssSafeContact.Email1Address
                ' If the wrapper returns an empty address, the contact's own Email1Address is used
                ' instead.
                If l_sEmail = "" Then
                    l_sEmail = m_olContact.Email1Address
                End If
                l_olDL.AddMemberEx(l_ssSafeContact.FileAs, l_sEmail, "SMTP")
                l_sLog = "Added " & l_ssSafeContact.FileAs & " (" & l_sEmail & ") to " & l_olDL.DLName
                DistListManagerShared.DistListRoutines.WriteToLog(l_sLog, "SaveMemberships")
                l_olDL.Save()
                l_sLog = "Saved " & l_olDL.DLName
                DistListManagerShared.DistListRoutines.WriteToLog(l_sLog, "SaveMemberships")
            End If
            l_olDL = Nothing
        Next l_lngCounter

        Exit Sub
ProcError:
        cmdSave.Enabled = True
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.cmdSave")
    End Sub

    '**************************************************************************************************************
    '*    Sub Name:           ChangeMembershipCount
    '*    Purpose:            return new membership count with new membership count
    '*    Parameters:         in: item - string with membership count
    '*                        in: count - amount to change
    '*    Returns:            string
    '*    Calls:              nothing
    '*    Note:               Some details of this routine are specific to the project in which it was produced.
    '*
    '*    Date of creation:   3/18/2002
    '*
    '*    Modifications:      0000    Initial version
    '*    Date:                
    '*
    '**************************************************************************************************************
    Private Function ChangeMembershipCount(ByRef itemToMove As String, ByRef Count As Integer) As String
        Dim l_lngCountStart As Integer
        Dim l_lngCountEnd As Integer
        Dim l_lngMemberCount As Integer
        Dim l_sNameToMove As String
        Dim l_sAppendToName As String

        On Error GoTo ProcError

        l_lngCountStart = InStrRev(itemToMove, "(")
        l_lngCountStart = l_lngCountStart + 1
        l_lngCountEnd = InStr(l_lngCountStart, itemToMove, " ")
        ' For example, "Sales (12 members)" gives "(" at 7, a start of 8 and a space at 10, so
        ' Mid(8, 2) is "12". With Count = 1 the result is "Sales (13 members)". The last "(" is
        ' used, so a list name that contains parentheses still parses.
        l_lngMemberCount = CInt(Mid(itemToMove, l_lngCountStart, l_lngCountEnd - l_lngCountStart))
        l_lngMemberCount = l_lngMemberCount + Count
        l_sNameToMove = Microsoft.VisualBasic.Left(itemToMove, l_lngCountStart - 1)
        l_sAppendToName = " members)"
        ChangeMembershipCount = l_sNameToMove & CStr(l_lngMemberCount) & l_sAppendToName

        Exit Function
' On any error nothing is assigned, so the function returns Nothing.
ProcError:
    End Function
End Class
