Imports EnvDTE
Imports VsHost

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The add-in as the stand-in IDE loads it through Props.AddIn, on a document written for the test.
''' </summary>
Public Class AddInTests

    Const Kunde = "Public Class Kunde" & vbLf & "    Private m_Id As Integer = 0" & vbLf & "End Class"

    ''' <summary>
    ''' Each test gets its own temp .vb file, named by a new GUID, so tests never edit the same
    ''' file. The test's base directory must hold Props.AddIn and the assembly it names, or Connect
    ''' loads nothing.
    ''' </summary>
    Private Shared Function Open(text As String, Optional localeID As Integer = 1033) As Ide
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".vb")
        IO.File.WriteAllText(path, text)
        Dim ide As New Ide(path, 2, localeID)
        ide.Connect(AppDomain.CurrentDomain.BaseDirectory)
        Return ide
    End Function

    Private Shared Function Text(ide As Ide) As String
        Return String.Join(vbLf, ide.Document.Lines)
    End Function

    ''' <summary>
    ''' Fills the dialog once it is open and clicks OK, or Abbrechen when no name is given.
    ''' </summary>
    Private Shared Sub Answer(name As String, Optional check As String = Nothing, Optional typ As String = "Integer")
        ' A Windows Forms timer ticks only while the thread's message loop runs, so the handler
        ' can act only once Click has the dialog open. That is why Answer is called before Click.
        ' It polls every 50 ms until the dialog appears.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each form As Form In Application.OpenForms
                    If TypeOf form Is Props.frm_Properties Then
                        ' The timer is stopped before the form is filled, so a later tick cannot
                        ' fill or click the form a second time while it closes.
                        timer.Stop()
                        form.Controls("TextBoxProperty").Text = name
                        form.Controls("ComboBoxTyp").Text = typ
                        If check IsNot Nothing Then CType(form.Controls(check), CheckBox).Checked = True
                        ' An empty name clicks Abbrechen. The third case of
                        ' PropertiesErstellenWritesFieldAndProperty relies on this and expects the
                        ' document unchanged.
                        CType(form.Controls(If(name = "", "ButtonAbbrechen", "ButtonOK")), Button).PerformClick()
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub ConnectPlacesBothCommandsAndDisconnectRemovesThem()
        Dim ide = Open(Kunde)
        Assert.Equal({"Konstruktor erstellen", "Properties erstellen"}, ide.ToolsMenu.Captions())

        ' A second connection while both are registered reuses them and adds their buttons again.
        ide.Connect(AppDomain.CurrentDomain.BaseDirectory)
        ' The stub's AddNamedCommand2 throws on a name already registered, so a count of 2 shows
        ' the add-in reused its commands on the second Connect rather than adding new ones.
        Assert.Equal(2, ide.CommandList.Items.Count)
        Assert.Equal(4, ide.ToolsMenu.Captions().Length)

        ide.Disconnect()
        ' The stub's Disconnect only calls OnDisconnection. Empty lists therefore show the add-in
        ' deleted its commands, and IdeCommand.Delete took every button each command had placed,
        ' all four of them.
        Assert.Empty(ide.ToolsMenu.Captions())
        Assert.Empty(ide.CommandList.Items)

        ' A German IDE's Tools menu is "Extras".
        ide = Open(Kunde, 1031)
        ' The buttons still land under the localized caption, so the add-in must find the Tools
        ' menu as "Extras".
        Assert.Equal({"Extras"}, ide.MenuBar.Captions())
        Assert.Equal({"Konstruktor erstellen", "Properties erstellen"}, ide.ToolsMenu.Captions())
    End Sub

    <Fact>
    Public Sub StatusIsEnabledForBothCommandsOnly()
        ' Only one add-in is registered, so AddIns(0) is it. QueryStatus is called on it directly,
        ' without going through Click.
        Dim target = CType(Open(Kunde).AddIns(0), IDTCommandTarget)
        For Each name In {"Props.Connect.PropertiesErstellen", "Props.Connect.ConstructorErstellen", "Props.Connect.Other"}
            Dim status As vsCommandStatus
            target.QueryStatus(name, vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
            ' Supported and enabled are both set for the two known names. A name the add-in does
            ' not know, here Other, must come back as unsupported.
            Dim expected = If(name.EndsWith("Other"), vsCommandStatus.vsCommandStatusUnsupported,
                              vsCommandStatus.vsCommandStatusEnabled Or vsCommandStatus.vsCommandStatusSupported)
            Assert.Equal(expected, status)
        Next
    End Sub

    <Fact>
    Public Sub PropertiesErstellenWritesFieldAndProperty()
        Dim ide = Open(Kunde)
        Answer("Count")
        ide.Click("Properties erstellen")
        ' Click's result is not checked here. The whole document is compared, keeping the add-in's
        ' exact spacing, such as the space before Property and the two after Return. The property
        ' ends with an empty line before End Class.
        Assert.Equal(Kunde.Replace("End Class", "Private m_Count As Integer = 0" & vbLf &
            " Property Count() As Integer" & vbLf & "Get" & vbLf & "Return  m_Count" & vbLf & "End Get" & vbLf &
            "Set(value As Integer)" & vbLf & "m_Count = value" & vbLf & "End Set" & vbLf & "End Property" & vbLf & vbLf & "End Class"), Text(ide))

        ' ReadOnly; with a second class below, the property still goes into the class holding the caret.
        Const Auftrag = vbLf & "Public Class Auftrag" & vbLf & "End Class"
        ide = Open(Kunde & Auftrag)
        Answer("Betrag", "CheckBoxReadOnly", "Decimal")
        ide.Click("Properties erstellen")
        ' A Decimal field starts at 0D. The checked ReadOnly box leaves out the Set block
        ' entirely.
        Assert.Equal(Kunde.Replace("End Class", "Private m_Betrag As Decimal = 0D" & vbLf &
            "ReadOnly Property Betrag() As Decimal" & vbLf & "Get" & vbLf & "Return  m_Betrag" & vbLf & "End Get" & vbLf &
            "End Property" & vbLf & vbLf & "End Class") & Auftrag, Text(ide))

        ide = Open(Kunde)
        Answer("")
        ide.Click("Properties erstellen")
        Assert.Equal(Kunde, Text(ide))
    End Sub

    <Fact>
    Public Sub KonstruktorErstellenSetsTheFields()
        Dim ide = Open("Public Class Kunde" & vbLf & "Private m_Id As Integer = 0" & vbLf & "Private m_Name As String = """"" & vbLf &
                       "ReadOnly Property Id() As Integer" & vbLf & "Get" & vbLf & "Return  m_Id" & vbLf & "End Get" & vbLf &
                       "End Property" & vbLf & "End Class")
        Assert.Equal("Props.Connect.ConstructorErstellen done.", ide.Click("Konstruktor erstellen"))
        ' Everything comes back indented four spaces per block level. The constructor takes one
        ' parameter per m_ field, in field order, named without the prefix, and assigns each one.
        ' The property's own m_Id reference is not counted as another field.
        Assert.Equal("Public Class Kunde" & vbLf & "    Private m_Id As Integer = 0" & vbLf & "    Private m_Name As String = """"" & vbLf &
                     "    ReadOnly Property Id() As Integer" & vbLf & "        Get" & vbLf & "            Return  m_Id" & vbLf &
                     "        End Get" & vbLf & "    End Property" & vbLf & "    Public Sub New(Id As Integer, Name As String)" & vbLf &
                     "        m_Id = Id" & vbLf & "        m_Name = Name" & vbLf & vbLf & "    End Sub" & vbLf & "End Class", Text(ide))
    End Sub

End Class
