' Stand-in for ComponentOne's C1.Win.C1Input buttons that the forms' designers use: a plain
' Windows Forms button that keeps its visual style setting.
Namespace C1.Win.C1Input

    Public Enum VisualStyle
        Office2007Blue
    End Enum

    Public Class C1Button
        Inherits System.Windows.Forms.Button

        Public Property VisualStyleBaseStyle As VisualStyle

        ''' <summary>
        ''' Runs the Click handlers before the button's DialogResult closes the form, as on Windows;
        ''' Mono's own button closes a modal form first.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            Dim result As System.Windows.Forms.DialogResult = DialogResult
            DialogResult = System.Windows.Forms.DialogResult.None
            MyBase.OnClick(e)
            DialogResult = result
            Dim form As System.Windows.Forms.Form = FindForm()
            If result <> System.Windows.Forms.DialogResult.None AndAlso form IsNot Nothing AndAlso form.Visible Then form.DialogResult = result
        End Sub
    End Class

End Namespace
