' Stand-in for ElnetoShared, the maker's shared helper library: settings, messages, the log and
' keyword lists, with only the members the module calls.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Namespace ElnetoShared

    Public Class CYSUtil

        ''' <summary>The application title under which every setting is kept.</summary>
        Public Shared Function YSUtil_GetAppTitle() As String
            Return "Elneto"
        End Function

        ''' <summary>Logs the message, then shows it and returns the answer.</summary>
        Public Shared Function YSUtil_MsgBox(ByVal prompt As String, ByVal buttons As MsgBoxStyle, ByVal title As String) As MsgBoxResult
            Call New CLog().SaveMessage("MsgBox", title, prompt, False)
            Return MsgBox(prompt, buttons, title)
        End Function

        Public Shared Function OutlookTypeName(ByVal item As Object) As String
            Return TypeName(item)
        End Function

        ''' <summary>The module's language strings kept in its settings, key the control number.</summary>
        Public Shared Sub YSUtil_LoadLanguageStrings(ByRef strings As Dictionary(Of String, String), ByVal moduleName As String)
            strings = New Dictionary(Of String, String)
            Dim kept As String(,) = GetAllSettings(YSUtil_GetAppTitle(), moduleName & "Language")
            If kept Is Nothing Then Exit Sub
            For i As Integer = 0 To kept.GetUpperBound(0)
                strings(kept(i, 0)) = kept(i, 1)
            Next
        End Sub

        Public Shared Function YSUtil_GetHelpForControl(ByVal strings As Dictionary(Of String, String), ByVal controlNumber As Integer) As String
            Dim text As String = Nothing
            If strings IsNot Nothing AndAlso strings.TryGetValue(CStr(controlNumber), text) Then Return text
            Return ""
        End Function

        Public Shared Sub YSUtil_SetTheme(ByVal form As Form)
            form.BackColor = ColorTranslator.FromHtml(GetSetting(YSUtil_GetAppTitle(), "Theme", "BackColor", "#EAF1FA"))
        End Sub

        ''' <summary>
        ''' The user named by a volume licence. There is no licence store here, so there is never
        ''' one: the answer is always an empty name.
        ''' </summary>
        Public Shared Function YSUtil_GetUserNameFromVolumeLicenses() As String
            Return ""
        End Function

    End Class

    Public Class CLog

        ''' <summary>The log file, named after the app title, in the local application data folder.</summary>
        Public Shared ReadOnly Property LogFile As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), CYSUtil.YSUtil_GetAppTitle() & ".log")
            End Get
        End Property

        Public Sub SaveMessage(ByVal section As String, ByVal title As String, ByVal message As String, ByVal flag As Boolean)
            Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
            File.AppendAllText(LogFile, String.Format("{0:yyyy-MM-dd HH:mm:ss} [{1}] {2}: {3}{4}", Date.Now, section, title, message, Environment.NewLine))
        End Sub

    End Class

    ''' <summary>A list of phrases, split on commas and semicolons.</summary>
    Public Class CKeywords

        Private m_phrases As New List(Of String)

        Public WriteOnly Property KeywordList As String
            Set(ByVal value As String)
                m_phrases = value.Split(","c, ";"c).Select(Function(p) p.Trim()).ToList()
            End Set
        End Property

        Public Function PhraseCount() As Integer
            Return m_phrases.Count
        End Function

        Public Function PhraseItem(ByVal index As Integer) As String
            Return m_phrases(index)
        End Function

    End Class

End Namespace
