' Stand-in for Visual Studio: the IDE with one open document, its commands and its menu bar.
Public Class Ide
    ''' <summary>
    ''' Visual Studio offers many command bars by name, such as "Standard" and "Code Window", but
    ''' this stub's CommandBars holds only "MenuBar", so asking it for any other bar fails.
    ''' </summary>
    Public ReadOnly Document As OpenDocument
    Public ReadOnly Property LocaleID As Integer
    Public ReadOnly CommandList As New CommandList
    Public ReadOnly MenuBar As New Bar
    Public ReadOnly ToolsMenu As New Bar
    Public ReadOnly AddIns As New List(Of IDTExtensibility2)

    Public Sub New(path As String, line As Integer, Optional localeID As Integer = 1033)
        Me.LocaleID = localeID
        Document = New OpenDocument(path, line)
        ' The Tools menu's caption is localized.
        MenuBar.Items.Add(New BarControl(If(localeID = 1031, "Extras", "Tools"), ToolsMenu))
    End Sub

    Public ReadOnly Property Commands As Commands
        Get
            Return Proxy.Wrap(Of Commands2)(CommandList)
        End Get
    End Property

    Public ReadOnly Property CommandBars As Object
        Get
            Return Proxy.Wrap(Of CommandBars)(New Dictionary(Of String, CommandBar) From {{"MenuBar", MenuBar.Handle}})
        End Get
    End Property

    Public ReadOnly Property ActiveDocument As Document
        Get
            Return Proxy.Wrap(Of Document)(Document)
        End Get
    End Property

    Public ReadOnly Property ActiveWindow As Window
        Get
            ' Always a document window, whatever kind of window Visual Studio would have active.
            Return Proxy.Wrap(Of Window)(New DocumentWindow)
        End Get
    End Property

    ''' <summary>
    ''' Loads each add-in registered by a *.AddIn file in the folder, the way the IDE reads its
    ''' add-in folder, and connects it at startup.
    ''' </summary>
    Public Sub Connect(folder As String)
        Dim ns As XNamespace = "http://schemas.microsoft.com/AutomationExtensibility"
        For Each file In Directory.GetFiles(folder, "*.AddIn")
            For Each entry In XDocument.Load(file).Descendants(ns + "Addin")
                Dim className As String = entry.Element(ns + "FullClassName").Value
                Dim assembly = System.Reflection.Assembly.LoadFrom(Path.Combine(folder, entry.Element(ns + "Assembly").Value))
                Dim addIn = CType(assembly.CreateInstance(className), IDTExtensibility2)
                ' Each add-in is connected only with ext_cm_Startup, and OnStartupComplete is
                ' never called. Visual Studio calls OnStartupComplete on add-ins it loads at
                ' startup once startup has finished.
                addIn.OnConnection(Proxy.Wrap(Of DTE2)(Me), ext_ConnectMode.ext_cm_Startup, Proxy.Wrap(Of AddIn)(New AddInEntry With {.ProgID = className}), Nothing)
                AddIns.Add(addIn)
            Next
        Next
    End Sub

    Public Sub Disconnect()
        For Each addIn In AddIns
            ' On shutdown Visual Studio calls OnBeginShutdown on each add-in before
            ' OnDisconnection; this stub goes straight to OnDisconnection.
            addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
        Next
        AddIns.Clear()
    End Sub

    ''' <summary>
    ''' Clicks the Tools menu button with this caption: asks the add-in for the command's status
    ''' and runs it only when it is enabled. Returns what happened.
    ''' </summary>
    Public Function Click(caption As String) As String
        Dim button = ToolsMenu.Items.Find(Function(c) c.Caption = caption)
        If button Is Nothing Then Return "No button """ & caption & """ in the Tools menu."
        Dim name = button.Command.Name
        For Each addIn In AddIns
            Dim target = CType(addIn, IDTCommandTarget)
            Dim status As vsCommandStatus = vsCommandStatus.vsCommandStatusUnsupported
            target.QueryStatus(name, vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
            If (status And vsCommandStatus.vsCommandStatusEnabled) = 0 Then Return name & " is disabled."
            Dim handled As Boolean
            target.Exec(name, vsCommandExecOption.vsCommandExecOptionDoDefault, Nothing, Nothing, handled)
            If handled Then Return name & " done."
        Next
        Return name & " was not handled."
    End Function
End Class

Public Class AddInEntry
    Public Property ProgID As String
End Class

Public Class DocumentWindow
    Public ReadOnly Property Type As vsWindowType = vsWindowType.vsWindowTypeDocument
End Class

Public Class OpenDocument
    Public ReadOnly Property FullName As String
    Public ReadOnly Lines As List(Of String)
    Public ReadOnly Editor As EditorSelection

    Public Sub New(path As String, line As Integer)
        FullName = path
        Lines = New List(Of String)(File.ReadAllLines(path))
        Editor = New EditorSelection(Lines, line)
    End Sub

    Public ReadOnly Property Selection As Object
        Get
            Return Proxy.Wrap(Of TextSelection)(Editor)
        End Get
    End Property

    Public Sub Save()
        File.WriteAllLines(FullName, Lines)
    End Sub
End Class

Public Class CommandList
    Public ReadOnly Items As New List(Of IdeCommand)

    Public Function GetEnumerator() As IEnumerator
        Return Items.ConvertAll(Function(c) Proxy.Wrap(Of Command)(c)).GetEnumerator()
    End Function

    ''' <summary>
    ''' Registers the command under the add-in's ProgID; a name already registered is refused.
    ''' </summary>
    Public Function AddNamedCommand2(AddInInstance As AddIn, Name As String, ButtonText As String, Tooltip As String, MSOButton As Boolean, Bitmap As Object, ByRef ContextUIGUIDs As Object(), vsCommandStatusValue As Integer, CommandStyleFlags As Integer, ControlType As vsCommandControlType) As Command
        Dim fullName = AddInInstance.ProgID & "." & Name
        If Items.Exists(Function(c) c.Name = fullName) Then Throw New ArgumentException("Command " & fullName & " exists.")
        Dim command As New IdeCommand With {.Name = fullName, .Caption = ButtonText, .List = Me}
        Items.Add(command)
        Return Proxy.Wrap(Of Command)(command)
    End Function
End Class

Public Class IdeCommand
    Public Property Name As String
    Public Caption As String
    Public List As CommandList
    ReadOnly Buttons As New List(Of Bar)

    ''' <summary>
    ''' Puts a button for this command into the bar at the 1-based position.
    ''' </summary>
    Public Function AddControl(Owner As Object, Position As Integer) As Object
        Dim bar = CType(Proxy.Unwrap(Owner), Bar)
        Dim button As New BarControl(Caption, Nothing) With {.Command = Me}
        bar.Items.Insert(Position - 1, button)
        Buttons.Add(bar)
        Return button.Handle
    End Function

    Public Sub Delete()
        List.Items.Remove(Me)
        For Each bar In Buttons
            bar.Items.RemoveAll(Function(c) c.Command Is Me)
        Next
    End Sub
End Class

''' <summary>
''' A command bar, which is also its own list of controls.
''' </summary>
Public Class Bar
    Public ReadOnly Items As New List(Of BarControl)

    Public ReadOnly Property Handle As CommandBar
        Get
            Return Proxy.Wrap(Of CommandBar)(Me)
        End Get
    End Property

    Public ReadOnly Property Controls As CommandBarControls
        Get
            Return Proxy.Wrap(Of CommandBarControls)(Me)
        End Get
    End Property

    Public ReadOnly Property Item(index As Object) As CommandBarControl
        Get
            Dim control = Items.Find(Function(c) c.Caption = CStr(index))
            If control Is Nothing Then Throw New ArgumentException("No control " & CStr(index))
            Return control.Handle
        End Get
    End Property

    Public Function Captions() As String()
        Return Items.ConvertAll(Function(c) c.Caption).ToArray()
    End Function
End Class

''' <summary>
''' A button of a command, or a popup menu with its own bar.
''' </summary>
Public Class BarControl
    Public ReadOnly Property Caption As String
    Public Command As IdeCommand
    Public ReadOnly Menu As Bar

    Public Sub New(caption As String, menu As Bar)
        Me.Caption = caption
        Me.Menu = menu
    End Sub

    Public ReadOnly Property CommandBar As CommandBar
        Get
            Return Menu.Handle
        End Get
    End Property

    Public ReadOnly Property Handle As CommandBarControl
        Get
            If Menu Is Nothing Then Return Proxy.Wrap(Of CommandBarControl)(Me)
            Return Proxy.Wrap(Of CommandBarPopup)(Me)
        End Get
    End Property
End Class
