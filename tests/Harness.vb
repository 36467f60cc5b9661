Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ElnetoShared
Imports Outlook = Microsoft.Office.Interop.Outlook

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts the engine program with the module from no settings and types its commands.</summary>
Public MustInherit Class EngineTest
    Protected ReadOnly Output As New StringWriter
    Protected Engine As Engine

    Protected Sub Start()
        ClearSettings()
        Engine = New Engine(Output)
    End Sub

    Protected Shared Sub ClearSettings()
        Try
            DeleteSetting(CYSUtil.YSUtil_GetAppTitle(), "DistListManager")
        Catch ex As ArgumentException
        End Try
    End Sub

    Protected Sub Run(ParamArray commands As String())
        For Each command As String In commands
            Engine.Execute(command)
        Next
    End Sub

    ''' <summary>What the engine's "show" prints.</summary>
    Protected Function Show() As String
        Dim before As Integer = Output.ToString().Length
        Engine.Execute("show")
        Return Output.ToString().Substring(before)
    End Function

    Protected Shared Function Setting(ByVal key As String) As String
        Return GetSetting(CYSUtil.YSUtil_GetAppTitle(), "DistListManager", key, "")
    End Function

    Protected Shared Sub SetSetting(ByVal key As String, ByVal value As String)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), "DistListManager", key, value)
    End Sub

    Protected Function Contacts() As Outlook.MAPIFolder
        Return Engine.olApp.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
    End Function
End Class

''' <summary>
''' Answers the dialogs that the module shows, in order: each step waits until the newest open
''' window is one it acts on. A window that no step takes within five seconds is noted and closed.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private ReadOnly m_steps As New Queue(Of Tuple(Of Func(Of Form, Boolean), Action(Of Form)))
    Private WithEvents m_timer As New Timer With {.Interval = 100}
    Private m_idleTicks As Integer

    ''' <summary>The text of each message box answered, and of each window closed unexpectedly.</summary>
    Public ReadOnly Property Shown As New List(Of String)

    Public Sub New()
        m_timer.Start()
    End Sub

    Public ReadOnly Property Done As Boolean
        Get
            Return m_steps.Count = 0
        End Get
    End Property

    ''' <summary>Answers the next message box with the button of that text.</summary>
    Public Function Answer(ByVal button As String) As Dialogs
        Return [Step](Function(f) f.GetType().Name = "MessageBoxForm",
                      Sub(f)
                          Shown.Add(MessageText(f))
                          ClickButton(f, button)
                      End Sub)
    End Function

    ''' <summary>Types text into the next input box and answers OK.</summary>
    Public Function Input(ByVal text As String) As Dialogs
        Return [Step](Function(f) f.GetType() Is GetType(Form) AndAlso f.Controls.OfType(Of TextBox)().Any(),
                      Sub(f)
                          f.Controls.OfType(Of TextBox)().First().Text = text
                          ClickButton(f, "OK")
                      End Sub)
    End Function

    ''' <summary>Works in the module's form of that name.</summary>
    Public Function Form(ByVal name As String, ByVal act As Action(Of Form)) As Dialogs
        Return [Step](Function(f) f.Name = name, act)
    End Function

    Private Function [Step](ByVal accepts As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As Dialogs
        m_steps.Enqueue(Tuple.Create(accepts, act))
        Return Me
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        If open.Count = 0 Then Exit Sub
        Dim newest As Form = open.Last()
        If m_steps.Count > 0 AndAlso m_steps.Peek().Item1(newest) Then
            m_idleTicks = 0
            ' Acted on after this tick returns, so that the dialogs the act opens are answered too.
            newest.BeginInvoke(m_steps.Dequeue().Item2, newest)
        ElseIf m_idleTicks > 50 Then
            m_idleTicks = 0
            Shown.Add("Unexpected " & newest.Name & ": " & MessageText(newest))
            If newest.GetType().Name = "MessageBoxForm" Then ClickButton(newest, newest.Controls.OfType(Of Button)().First().Text) Else newest.Close()
        Else
            m_idleTicks += 1
        End If
    End Sub

    Private Shared Function MessageText(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(field Is Nothing, f.Text, CStr(field.GetValue(f)))
    End Function

    Public Shared Sub ClickButton(ByVal f As Form, ByVal text As String)
        f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text.Replace("&", "")).PerformClick()
    End Sub

    Public Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    Public Shared Sub Click(ByVal f As Form, ByVal name As String)
        Find(Of Button)(f, name).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub
End Class
