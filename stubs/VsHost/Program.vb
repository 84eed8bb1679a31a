' Stand-in for Visual Studio: plays the IDE for one command on one file.
' Usage: VsHost.exe <file.vb> <caret line> "<Tools menu caption>" [LocaleID, 1033 if left out]
Module Program
    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("Usage: VsHost.exe <file.vb> <caret line> ""<Tools menu caption>"" [LocaleID]")
            Return 2
        End If
        Dim ide As New Ide(Path.GetFullPath(args(0)), CInt(args(1)), If(args.Length > 3, CInt(args(3)), 1033))
        ide.Connect(AppDomain.CurrentDomain.BaseDirectory)
        Console.WriteLine("Tools menu: " & String.Join(" | ", ide.ToolsMenu.Captions()))
        Console.WriteLine(ide.Click(args(2)))
        ide.Document.Save()
        ide.Disconnect()
        Console.WriteLine("Tools menu: " & String.Join(" | ", ide.ToolsMenu.Captions()))
        Return 0
    End Function
End Module
