Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports ElnetoShared.CYSUtil

Namespace DistListManagerShared
	''' <summary>
	''' Holds the distribution lists chosen by Initialize, which the other members then read, empty
	''' or fill.
	''' </summary>
	Public Class CDistListItems
		Private m_DLs As Collection(Of Object)
        Private m_contactEmail1Address As String
        Private m_contactEmail2Address As String
        Private m_contactEmail3Address As String
        Private m_fullNameSort As String
        Private m_langStrings As Dictionary(Of String, String)

        Private Sub Class_Initialize_Renamed()

            m_DLs = New Collection(Of Object)

            Call YSUtil_LoadLanguageStrings(m_langStrings, "DistListManager")

            m_fullNameSort = YSUtil_GetHelpForControl(m_langStrings, 15)
            ' Fall back to the plain field name when no language string is loaded for the sort
            ' key.
            If m_fullNameSort = "" Then m_fullNameSort = "[Full Name]"

        End Sub
		Public Sub New()
			Class_Initialize_Renamed()
		End Sub
		Private Sub Class_Terminate_Renamed()
			m_DLs = Nothing
		End Sub


        ' Initialization from contact
        Public Sub Initialize(ByRef olNamespace As Object, _
            Optional ByRef unsafeContact As Object = Nothing, _
            Optional ByRef emailAddress As String = "")

            On Error GoTo Err_Handler

            Dim iNumFolders As Integer
            Dim sFolder As String
            Dim J As Integer
            Dim lineNumber As Integer
            Dim safeContact As Object
            Dim folder As Outlook.MAPIFolder
            Dim folderEntryId As String
            Dim folderStoreId As String
            Dim items As Outlook.Items
            Dim safeMainDL As Redemption.SafeDistList
            Dim K As Integer
            Dim mainDLEntry As Outlook.DistListItem
            Dim member As Redemption.SafeRecipient
            Dim sAddress As String
            Dim contactName As String = ""

            If Not (unsafeContact Is Nothing) Then
                safeContact = CreateObject("SSOutlook.SSSafeContactItem")
                safeContact.Item = unsafeContact

                ' Addresses are lowercased here and on each member, so matching ignores case but
                ' is otherwise exact.
                m_contactEmail1Address = LCase(safeContact.Email1Address)
                m_contactEmail2Address = LCase(safeContact.Email2Address)
                m_contactEmail3Address = LCase(safeContact.Email3Address)

                contactName = GetWholeName(safeContact)
                WriteToLog("Entering DistListItems.Initialize with " _
                    & contactName, "CDistListItems.Initialize")
            Else
                If emailAddress <> "" Then
                    m_contactEmail1Address = LCase(emailAddress)
                    ' Clear the unused slots so addresses left over from an earlier call cannot
                    ' match.
                    m_contactEmail2Address = ""
                    m_contactEmail3Address = ""
                    WriteToLog("Entering DistListItems.Initialize with " _
                        & emailAddress, "CDistListItems.Initialize")
                Else
                    m_contactEmail1Address = ""
                    m_contactEmail2Address = ""
                    m_contactEmail3Address = ""
                    WriteToLog("Entering DistListItems.Initialize", _
                        "CDistListItems.Initialize")
                End If
            End If

            lineNumber = 8

            ' The setting comes back as a string and is converted to Integer. A value of 0 scans
            ' no folder, and a non-numeric value goes to Err_Handler.
            iNumFolders = GetSetting(YSUtil_GetAppTitle(), "DistListManager", _
                "FolderCount", "1")

            lineNumber = 10

            '
            'Walk through the folder name registry entries
            '
            For J = 0 To iNumFolders - 1
                sFolder = GetSetting(YSUtil_GetAppTitle(), "DistListManager", _
                    "FolderName" & CStr(J), "Contacts")
                folderEntryId = GetSetting(YSUtil_GetAppTitle(), _
                    "DistListManager", "FolderEntryId" & CStr(J), _
                    "Uninitialized")
                folderStoreId = GetSetting(YSUtil_GetAppTitle(), _
                    "DistListManager", "FolderStoreId" & CStr(J), _
                    "Not Found")

                lineNumber = 12
                ' A folder is skipped only when its stored name is the literal "Not Found". A
                ' missing name defaults to "Contacts" and is still processed.
                If sFolder <> "Not Found" Then
                    ' An entry that was never set falls back to the default Contacts folder.
                    If folderEntryId = "Uninitialized" Then
                        lineNumber = 14
                        '
                        'This registry entry is uninitialized and we don't want to waste
                        'time, so just look for the default Contacts folder
                        '
                        folder = olNamespace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderContacts)
                        folderEntryId = folder.EntryID
                        folder = Nothing
                    End If
                    lineNumber = 20
                    '
                    'Now that we've made sure that both fields have values, get the folder
                    'from MAPI
                    '
                    On Error Resume Next
                    folder = olNamespace.GetFolderFromID(folderEntryId)
                    If folder Is Nothing Then
                        '
                        'Try again
                        '
                        folder = olNamespace.GetFolderFromID(folderEntryId, _
                            folderStoreId)
                        If folder Is Nothing Then
                            '
                            'Skip this one ... get out! Not even going to bother
                            '
                            WriteToLog("Could not find folder " & sFolder & _
                                ".  Skipping it...", "CDistListItems.InitializeFromContact")
                        End If
                    End If
                    '
                    'Clear any errors in "On Error Resume Next" statement
                    '
                    Call Err.Clear()

                    On Error GoTo Err_Handler

                    '
                    'If there is no folder, then we leave
                    '
                    lineNumber = 24
                    If Not folder Is Nothing Then
                        lineNumber = 26
                        '
                        'Sort by FullName
                        '
                        items = folder.Items
                        lineNumber = 28
                        ' Find and FindNext return items in this order, so m_DLs is ordered by
                        ' this key within each folder, with folders in setting order.
                        items.Sort(m_fullNameSort)
                        '
                        'Get only Distribution Lists
                        '
                        lineNumber = 29
                        mainDLEntry = items.Find("[MessageClass] = 'IPM.DistList'")
                        While Not mainDLEntry Is Nothing
                            lineNumber = 290
                            safeMainDL = CreateObject("SSOutlook.SSSafeDistList")
                            lineNumber = 291
                            safeMainDL.Item = mainDLEntry
                            ' With no address and no contact name, every distribution list in
                            ' every configured folder is collected.
                            If m_contactEmail1Address = "" And _
                                m_contactEmail2Address = "" And _
                                m_contactEmail3Address = "" And _
                                contactName = "" Then
                                lineNumber = 292
                                WriteToLog("Added " & safeMainDL.DLName, "DistListManager.CDistListItems.Initialize")
                                m_DLs.Add(safeMainDL)
                            Else
                                '
                                'Step through the members of this DL to see if there
                                'is a match with the contact
                                '
                                lineNumber = 293
                                ' Members are numbered from 1, and a list with no members skips
                                ' the loop.
                                For K = 1 To safeMainDL.MemberCount
                                    lineNumber = 294
                                    member = safeMainDL.GetMember(K)
                                    lineNumber = 295
                                    If Not member Is Nothing Then
                                        sAddress = LCase(member.Address)
                                        ' Members with no address are skipped so they never match
                                        ' an empty contact address slot.
                                        If sAddress <> "" Then
                                            If sAddress = m_contactEmail1Address Then
                                                lineNumber = 296
                                                WriteToLog("Added (1) " & safeMainDL.DLName, "DistListManager.CDistListItems.Initialize")
                                                m_DLs.Add(safeMainDL)
                                                safeMainDL = Nothing
                                                member = Nothing
                                                ' Stop at the first matching member so a list is
                                                ' added at most once, even when several of the
                                                ' contact's addresses are in it.
                                                Exit For
                                            ElseIf sAddress = m_contactEmail2Address Then
                                                lineNumber = 297
                                                WriteToLog("Added (2) " & safeMainDL.DLName, "DistListManager.CDistListItems.Initialize")
                                                m_DLs.Add(safeMainDL)
                                                safeMainDL = Nothing
                                                member = Nothing
                                                Exit For
                                            ElseIf sAddress = m_contactEmail3Address Then
                                                lineNumber = 298
                                                WriteToLog("Added (3) " & safeMainDL.DLName, "DistListManager.CDistListItems.Initialize")
                                                m_DLs.Add(safeMainDL)
                                                safeMainDL = Nothing
                                                member = Nothing
                                                Exit For
                                            End If
                                        End If
                                    End If
                                    member = Nothing
                                Next K
                            End If
                            safeMainDL = Nothing
                            mainDLEntry = Nothing

                            lineNumber = 299
                            mainDLEntry = items.FindNext()
                        End While
                        items = Nothing
                    End If
                End If
                ' Resetting folder on every pass keeps a failed lookup at Nothing rather than the
                ' previous folder, which the Is Nothing checks below depend on.
                folder = Nothing
            Next J
            safeContact = Nothing

            WriteToLog("Leaving", "CDistListItems.Initialize")

            Exit Sub

' Lists collected before the error stay in m_DLs. m_DLs is never cleared in Initialize, so a later
' call adds to them.
Err_Handler:
            Call YSUtil_MsgBox("Error occurred.  Last line number: " & CStr(lineNumber) & _
                "; Reason: " _
                & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.CDistListItems.Initialize")

        End Sub

        Public Function Count() As Integer

            Return m_DLs.Count

        End Function


		
		Public Function safeItem(ByRef index As Integer) As Object
			
			' The collection is zero-based, so valid indexes run from 0 to Count - 1.
			safeItem = m_DLs.Item(index)
			
		End Function
		
		Public Function SafeItemByName(ByRef listName As String) As Object
			'UPGRADE_NOTE: Object safeItemByName may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			Dim safeItemFound As Object = Nothing
			Dim listNameOnly As String
			Dim curEntry As Object
			Dim J As Integer
			Dim ptr As Integer
			
			listNameOnly = listName
			
			' A name like "Team A (12 members)" becomes "Team A". The cut ends two characters
			' before the last "(" and drops the space before it.
			ptr = InStr(1, listName, "members")
			If ptr Then
				ptr = InStrRev(listName, "(")
				listNameOnly = Left(listName, ptr - 2)
			End If
			' The first list whose DLName equals the stripped name wins, and Nothing is returned
			' when none does.
			For J = 0 To m_DLs.Count - 1
				curEntry = m_DLs.Item(J)
				If curEntry.DLName = listNameOnly Then
					safeItemFound = curEntry
					Exit For
				End If
				'UPGRADE_NOTE: Object curEntry may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				curEntry = Nothing
			Next J
			'UPGRADE_NOTE: Object curEntry may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			curEntry = Nothing
			
			SafeItemByName = safeItemFound
			
		End Function
		
		''' <summary>
		''' With no error handler here, a failure goes to the caller and leaves the remaining lists
		''' untouched.
		''' </summary>
		Public Sub QuitMemberships()
			Dim member As Object
			Dim J As Integer
			Dim safeDL As Redemption.SafeDistList
			Dim K As Integer
			Dim memberAddress As String
			Dim recip As Object
			Dim safeMAPIUtils As Object
			
			WriteToLog("Entering with " & m_DLs.Count & " DLs", "QuitMemberships")
			
			safeMAPIUtils = CreateObject("SSOutlook.SSMAPIUtils")
			
			For J = 0 To m_DLs.Count - 1
				safeDL = m_DLs.Item(J)
				
				For K = 1 To safeDL.MemberCount
					'UPGRADE_NOTE: Object member may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
					member = safeDL.GetMember(K)
					memberAddress = LCase(member.Address)
					If memberAddress = "" Then
						' Members with no address are skipped so they never match an empty contact
						' address slot.
					ElseIf memberAddress = m_contactEmail1Address Then
						recip = safeMAPIUtils.CreateRecipient(m_contactEmail1Address)
						safeDL.RemoveMember(recip)
						WriteToLog("Removed " & m_contactEmail1Address & _
							" from " & safeDL.DLName, _
							"QuitMemberships")
						'UPGRADE_NOTE: Object recip may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
						recip = Nothing
						' Leave the member loop right after a removal. Its bound was read once at
						' the start, so continuing over the shrunken list would reach past the
						' end. Only the first matching member is removed from each list per call.
						Exit For
					ElseIf memberAddress = m_contactEmail2Address Then
						recip = safeMAPIUtils.CreateRecipient(m_contactEmail2Address)
						safeDL.RemoveMember(recip)
						WriteToLog("Removed " & m_contactEmail2Address & _
							" from " & safeDL.DLName, _
							"QuitMemberships")
						'UPGRADE_NOTE: Object recip may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
						recip = Nothing
						Exit For
					ElseIf memberAddress = m_contactEmail3Address Then
						recip = safeMAPIUtils.CreateRecipient(m_contactEmail3Address)
						safeDL.RemoveMember(recip)
						WriteToLog("Removed " & m_contactEmail3Address & _
							" from " & safeDL.DLName, _
							"QuitMemberships")
						'UPGRADE_NOTE: Object recip may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
						recip = Nothing
						Exit For
					End If
					'UPGRADE_NOTE: Object member may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
					member = Nothing
				Next K
				'UPGRADE_NOTE: Object member may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				member = Nothing
				' Only lists that changed are saved.
				If Not safeDL.Saved Then
					safeDL.Save()
					WriteToLog("Saved " & safeDL.DLName, "QuitMemberships")
				End If
				safeDL = Nothing
			Next J
			
			WriteToLog("Leaving", "QuitMemberships")
			
		End Sub
		
		Public Function AddMemberships(ByRef emailAddress As String) As Boolean
			
			On Error GoTo Err_Handler
			
			Dim J As Integer
			Dim safeDL As Redemption.SafeDistList
			Dim recip As Object
			Dim safeMAPIUtils As Object
            Dim maxCount As Integer

			AddMemberships = False
			
			WriteToLog("Entering with " & m_DLs.Count & " (old) DLs for " & emailAddress, "AddMemberships")
			
			safeMAPIUtils = CreateObject("SSOutlook.SSMAPIUtils")
			
			' The setting is read as a string and converted to Integer, with 500 when it is
			' absent.
			maxCount = GetSetting(YSUtil_GetAppTitle(), _
			    "DistListManager", "ListLimit", "500")

            For J = 0 To m_DLs.Count - 1
				'UPGRADE_NOTE: Object safeDL may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				safeDL = m_DLs.Item(J)
				' With the default limit of 500, a list at 498 members takes the address and
				' reaches 499, while a list at 499 is refused, so lists stop one short of
				' maxCount.
				If safeDL.MemberCount + 1 >= maxCount Then
                    Call YSUtil_MsgBox("Error occurred: Reached the limit of distribution list '" _
                          & safeDL.DLName & "'.  " & emailAddress & " was not added.", MsgBoxStyle.OkOnly, "DistListManager.AddMemberships")
                    MsgBox("Warning: Reached the limit of distribution list '" _
                        & safeDL.DLName & "'.  " & emailAddress & " was not added.", MsgBoxStyle.OkOnly, "Distribution List Manager")
					AddMemberships = False
				Else
					'UPGRADE_NOTE: Object recip may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
					recip = safeMAPIUtils.CreateRecipient(emailAddress)
					safeDL.AddMember(recip)
					WriteToLog("Added " & emailAddress & " to " & _
						safeDL.DLName, "AddMemberships")
					' Each list is saved as soon as the address is added, so earlier lists stay
					' changed if a later one fails.
					safeDL.Save()
					WriteToLog("Saved " & safeDL.DLName, "AddMemberships")
					' Only the first list sets True, so the result is True only when every list in
					' m_DLs took the address, and False when m_DLs is empty.
					If J = 0 Then AddMemberships = True
				End If
				'UPGRADE_NOTE: Object recip may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				recip = Nothing
				'UPGRADE_NOTE: Object safeDL may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				safeDL = Nothing
			Next J
			'UPGRADE_NOTE: Object safeMAPIUtils may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			safeMAPIUtils = Nothing
			
			WriteToLog("Leaving", "AddMemberships")
			
			Exit Function
			
' Lists saved before the failure keep the new address, and the function returns False.
Err_Handler: 
			
            AddMemberships = False
            Call YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.AddMemberships")

        End Function
	End Class
End Namespace
