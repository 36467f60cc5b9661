' Stand-in for the engine program: starts the module in the Outlook stand-in, then carries out
' one command a line from standard input until "quit" or the end of the input.
Public Module Program
    <STAThread()> Sub Main()
        Dim engine As New Engine(Console.Out)
        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing AndAlso engine.Execute(line)
            line = Console.ReadLine()
        Loop
        If line Is Nothing Then engine.Execute("quit")
    End Sub
End Module
