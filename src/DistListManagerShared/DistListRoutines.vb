' Shared helpers for distribution list handling: one picks a display name for a late-bound Outlook
' contact object, and the other writes a titled message to the log under this module's section
' name.
Option Strict Off
Option Explicit On

Imports ElnetoShared
Imports ElnetoShared.CYSUtil
Imports Microsoft.Office.Interop.Outlook

Namespace DistListManagerShared

Public Module DistListRoutines

    Public Const m_section As String = "DistListManager"
    Public Const m_friendlyName As String = "Distribution List Manager"

    Public Function GetWholeName(ByRef olContact As Object) As String

        On Error GoTo ProcError

        Dim wholeName As String

        ' Falls back through FullName, CompanyName, then FileAs, each trimmed, and finally to a
        ' fixed phrase; a contact with a blank full name but company "Acme" returns "Acme".
        wholeName = Trim(olContact.FullName)

        If wholeName = vbNullString Then
            wholeName = Trim(olContact.CompanyName)
        End If

        If wholeName = vbNullString Then
            wholeName = Trim(olContact.FileAs)
        End If

        If wholeName = vbNullString Then
            wholeName = "This contact"
        End If

        GetWholeName = wholeName

        Exit Function
ProcError:
        ' After an error the return value was never assigned, so the caller gets Nothing.
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.GetWholeName")
        Exit Function

    End Function

    Public Sub WriteToLog(ByRef prompt As String, ByRef title As String)

        ' A new CLog is created on each call, so no log state is kept between calls.
        Dim LogAttribs As New CLog

        With LogAttribs
            .SaveMessage(m_section, title, prompt, False)
        End With

        LogAttribs = Nothing

    End Sub

End Module
End Namespace
