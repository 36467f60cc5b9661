' Stand-in for ComponentOne's C1.Win.C1Input buttons that the forms' designers use: a plain
' Windows Forms button that keeps its visual style setting.
Namespace C1.Win.C1Input

    Public Enum VisualStyle
        Office2007Blue
    End Enum

    Public Class C1Button
        Inherits System.Windows.Forms.Button

        Public Property VisualStyleBaseStyle As VisualStyle
    End Class

End Namespace
