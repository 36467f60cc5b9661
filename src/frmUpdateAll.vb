Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports ElnetoShared.CYSUtil
Imports DistListManager.DistListManagerShared
Imports Redemption

Friend Class frmUpdateAll
    Inherits System.Windows.Forms.Form
    Private m_olNamespace As Microsoft.Office.Interop.Outlook.NameSpace
    Public Property Session() As Object
        Get
            On Error GoTo ErrHandler
            Session = m_olNamespace
            Exit Property
ErrHandler: 
            YSUtil_MsgBox("Error occurred getting session.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.frmUpdateAll")
            Exit Property
        End Get
        Set(ByVal value As Object)
            On Error GoTo ErrHandler
            ' With Option Strict Off, a value that is not a NameSpace raises an error here, shows
            ' the message and leaves the field unchanged.
            m_olNamespace = value
            Exit Property
ErrHandler: 
            YSUtil_MsgBox("Error occurred setting session.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "DistListManager.frmUpdateAll")
            Exit Property
        End Set
    End Property

    Public Sub UpdateOldDLs()
        Dim lCtr As Integer
        Dim sNames As String = ""
        Dim olDistList As SafeDistList
        Dim oDistListItems As CDistListItems

        ' With an empty old address no lookup runs and the label is cleared.
        If Not (txtOldEmailAddress.Text = "") Then
            oDistListItems = New CDistListItems
            oDistListItems.Initialize(m_olNamespace, , txtOldEmailAddress.Text)

            ' Items are indexed from 0 to Count - 1; a zero count leaves the label empty.
            For lCtr = 0 To oDistListItems.Count - 1
                olDistList = oDistListItems.safeItem(lCtr)
                sNames = sNames & olDistList.DLName & vbNewLine
                olDistList = Nothing
            Next lCtr
            oDistListItems = Nothing
        End If

        lblMembershipDLs.Text = sNames
    End Sub

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        ' The session reference is also dropped in FormClosed, so it is released whichever way the
        ' window closes.
        m_olNamespace = Nothing
        Me.Close()
    End Sub

    Private Sub cmdUpdateNow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateNow.Click
        Dim oDistListItems As CDistListItems

        ' Nothing is replaced while either address is empty: an empty old address would select
        ' every list, and an empty new address would leave nothing in place of the old one.
        If txtOldEmailAddress.Text = "" Or txtNewEmailAddress.Text = "" Then Exit Sub

        oDistListItems = New CDistListItems

        oDistListItems.Initialize(m_olNamespace, , txtOldEmailAddress.Text)

        ' The new address is added first, and the old one is removed only when AddMemberships
        ' returns True, so a refused or failed add leaves the old address in place. The count in
        ' the message is the number of lists found for the old address.
        If oDistListItems.AddMemberships(txtNewEmailAddress.Text) Then
            oDistListItems.QuitMemberships()
            MsgBox(oDistListItems.Count() & " lists updated.", , "Update All Complete")
        End If
        oDistListItems = Nothing

        Me.Close()
    End Sub

    Private Sub frmUpdateAll_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        m_olNamespace = Nothing
    End Sub

    Private Sub frmUpdateAll_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        YSUtil_SetTheme(Me)
    End Sub
End Class
