' Registers two Tools-menu commands in the Visual Studio IDE and routes them to a shared
' PropertyErsteller. OnConnection finds or creates each named command and places it on the Tools
' popup, which it locates through a localized caption. QueryStatus enables both commands only
' while Ersteller.IsEnabled returns True for the current DTE, and Exec dispatches them to
' PropertyAnlegen or Constructor_Erstellen. Every later callback reads the DTE, add-in and command
' references captured at connection. OnDisconnection deletes both commands again, so each
' connection creates them anew.
Imports Extensibility
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars

Public Class Connect
    Implements IDTExtensibility2
    Implements IDTCommandTarget

    Dim m_Application As DTE2
    Dim m_AddInInstance As AddIn
    ''' <summary>
    ''' These stay Nothing unless OnConnection ran in a setup or startup mode; in that case
    ''' OnDisconnection has nothing to delete.
    ''' </summary>
    Dim PropertiesCommand As Command = Nothing
    Dim ConstructorCommand As Command = Nothing
    ''' <summary>
    ''' A single instance serves both QueryStatus and Exec for the lifetime of the add-in.
    ''' </summary>
    Dim Ersteller As New PropertyErsteller

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As ext_ConnectMode, ByVal addInInst As Object, ByRef custom As Array) Implements IDTExtensibility2.OnConnection
        m_Application = CType(application, DTE2)
        m_AddInInstance = CType(addInInst, AddIn)
        ' Commands and menu controls are touched only in the UI setup, startup and after-startup
        ' modes; any other connect mode just captures the DTE and the add-in.
        If connectMode = ext_ConnectMode.ext_cm_UISetup OrElse _
                    connectMode = ext_ConnectMode.ext_cm_AfterStartup OrElse _
                    connectMode = ext_ConnectMode.ext_cm_Startup Then

            Dim commands As Commands2
            commands = m_Application.Commands

            Dim toolsCommandBar As CommandBar
            Dim toolsControl As CommandBarControl
            Dim toolsPopup As CommandBarPopup
            Dim localeSpecificToolsText As String

            Try
                Dim resourceManager As System.Resources.ResourceManager = New System.Resources.ResourceManager("Props.CommandBar", System.Reflection.Assembly.GetExecutingAssembly)
                Dim cultureInfo As New System.Globalization.CultureInfo(m_Application.LocaleID)

                ' The key is the IDE's two-letter language code followed by Tools, for example
                ' enTools for an English locale. Any failure, including a missing resource, falls
                ' back to the English caption Tools.
                localeSpecificToolsText = resourceManager.GetString(cultureInfo.TwoLetterISOLanguageName + "Tools")
            Catch ex As System.Exception
                localeSpecificToolsText = "Tools"
            End Try

            toolsCommandBar = CType(m_Application.CommandBars, CommandBars).Item("MenuBar")
            ' Looks up the Tools popup by its visible caption on the main menu bar, so the caption
            ' must match the IDE's language.
            toolsControl = toolsCommandBar.Controls.Item(localeSpecificToolsText)
            toolsPopup = CType(toolsControl, CommandBarPopup)

            ' An ArgumentException anywhere in this block only skips the rest of the block; the
            ' constructor command below is still set up.
            Try

                ' Full command names carry the add-in prefix Props.Connect, so a command left from
                ' an earlier session is reused instead of being added twice.
                For Each ItemCommand As Command In commands
                    If ItemCommand.Name = "Props.Connect.PropertiesErstellen" Then
                        PropertiesCommand = ItemCommand
                        Exit For
                    End If
                Next

                If PropertiesCommand Is Nothing Then
                    PropertiesCommand = commands.AddNamedCommand2(m_AddInInstance, _
                                        "PropertiesErstellen", _
                                        "Properties erstellen", _
                                        "Erstellt Properties mit dazugehörenden privaten Variablen", _
                                        True, _
                                        59, _
                                        Nothing, _
                                        vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled, _
                                        vsCommandStyle.vsCommandStyleText, _
                                        vsCommandControlType.vsCommandControlTypeButton)
                End If

                ' Both commands ask for position 1 on the Tools popup.
                PropertiesCommand.AddControl(toolsPopup.CommandBar, 1)

            Catch argumentException As System.ArgumentException
            End Try

            Try

                For Each ItemCommand As Command In commands
                    If ItemCommand.Name = "Props.Connect.ConstructorErstellen" Then
                        ConstructorCommand = ItemCommand
                        Exit For
                    End If
                Next

                If ConstructorCommand Is Nothing Then
                    ConstructorCommand = commands.AddNamedCommand2(m_AddInInstance, _
                                        "ConstructorErstellen", _
                                        "Konstruktor erstellen", _
                                        "Erstellt einen Konstruktor aus ""m_""-Feldern", _
                                        True, _
                                        59, _
                                        Nothing, _
                                        vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled, _
                                        vsCommandStyle.vsCommandStyleText, _
                                        vsCommandControlType.vsCommandControlTypeButton)
                End If

                ConstructorCommand.AddControl(toolsPopup.CommandBar, 1)

            Catch argumentException As System.ArgumentException
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Each Delete sits in its own Try, so a failure on the first command still lets the second one
    ''' run. Errors are shown in a message box and not rethrown.
    ''' </summary>
    Public Sub OnDisconnection(ByVal disconnectMode As ext_DisconnectMode, ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
        Try
            If Not PropertiesCommand Is Nothing Then
                PropertiesCommand.Delete()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

        Try
            If Not ConstructorCommand Is Nothing Then
                ConstructorCommand.Delete()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate

    End Sub

    Public Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete

    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown

    End Sub

    Public Sub QueryStatus(ByVal commandName As String, _
                            ByVal neededText As vsCommandStatusTextWanted, _
                            ByRef status As vsCommandStatus, ByRef commandText As Object) Implements IDTCommandTarget.QueryStatus
        ' Only the plain status query is answered; when text is wanted, status is left as it was
        ' passed in.
        If neededText = vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then
            If commandName = "Props.Connect.PropertiesErstellen" OrElse commandName = "Props.Connect.ConstructorErstellen" Then


                ' Both commands share one enabling rule from Ersteller. An unknown command name or
                ' a False result falls through to Unsupported.
                If Ersteller.IsEnabled(m_Application) = True Then
                    status = _
                        CType(vsCommandStatus.vsCommandStatusEnabled + vsCommandStatus.vsCommandStatusSupported, vsCommandStatus)
                    Exit Sub
                End If
            End If
            status = vsCommandStatus.vsCommandStatusUnsupported
        End If
    End Sub

    Public Sub Exec(ByVal commandName As String, ByVal executeOption As vsCommandExecOption, ByRef varIn As Object, ByRef varOut As Object, ByRef handled As Boolean) Implements IDTCommandTarget.Exec

        ' Stays False for any other execute option or command name, so the IDE treats the command
        ' as not handled.
        handled = False

        If executeOption = EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault Then
            If commandName = "Props.Connect.PropertiesErstellen" Then
                Ersteller.PropertyAnlegen(m_Application)
                handled = True
                Exit Sub
            End If

            If commandName = "Props.Connect.ConstructorErstellen" Then
                Ersteller.Constructor_Erstellen(m_Application)
                handled = True
                Exit Sub
            End If
        End If

    End Sub
End Class
