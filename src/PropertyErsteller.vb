' Adds two Visual Studio editor commands through EnvDTE. The first inserts a property block, built
' from the frm_Properties dialog, just above the next "End Class" below the cursor. The second
' scans the class text for fields whose names start with "m_" and writes a constructor that takes
' and assigns each of them. Both commands move the active document's single TextSelection with
' FindText and line jumps, so each step depends on where the previous one left the caret.
' IsEnabled only probes whether that selection can be read.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80

Public Class PropertyErsteller

    ''' <summary>
    ''' Returns True only when reading the active document's selection, its active point and the
    ''' variable element there all finish without an exception. The element found is never checked
    ''' or used.
    ''' </summary>
    Public Function IsEnabled(App As DTE2) As Boolean
        Try
            Dim objTextSelection As TextSelection
            Dim objTextPoint As TextPoint
            Dim objCodeElement As CodeElement

            objTextSelection = App.ActiveDocument.Selection
            objTextPoint = objTextSelection.ActivePoint
            objCodeElement = objTextPoint.CodeElement(vsCMElement.vsCMElementVariable)

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Property legt die Properties an.
    ''' </summary>
    Public Sub PropertyAnlegen(App As DTE2)


        If Not App.ActiveWindow.Type = vsWindowType.vsWindowTypeDocument Then
            MsgBox("Diese Aktion kann nur gestartet werden, wenn der Text-Editor aktiv ist.")
            Exit Sub
        End If

        ' EndsWith with a String argument is case-sensitive, so a path ending in ".VB" is skipped.
        If Not App.ActiveDocument.FullName.EndsWith(".vb") Then
            Exit Sub
        End If

        Dim objTextSelection As TextSelection
        Dim objNewPoint As EditPoint
        Dim objFrmProperties As frm_Properties
        Dim iTopLine As Integer

        objTextSelection = App.ActiveDocument.Selection
        objNewPoint = objTextSelection.ActivePoint.CreateEditPoint()

        'Bis zum Klassenende spulen
        If Not objTextSelection.FindText("End Class", vsFindOptions.vsFindOptionsNone) Then
            Exit Sub
        End If

        ' Put the caret back where it started so that the search after the dialog begins from the
        ' same place.
        objTextSelection.MoveToPoint(objNewPoint, False)

        objFrmProperties = New frm_Properties
        If objFrmProperties.ShowDialog() = DialogResult.OK Then

            ' Go to the start of the End Class line. NewLine followed by LineUp leaves an empty
            ' line above it, where the property text goes.
            objTextSelection.FindText("End Class", vsFindOptions.vsFindOptionsNone)
            objTextSelection.StartOfLine()
            objTextSelection.Collapse()

            objTextSelection.NewLine()
            objTextSelection.LineUp()

            ' The selection is collapsed, so appending to Text inserts at the caret. Heading,
            ' declaration and accessor text follow in that order.
            objTextSelection.Text &= objFrmProperties.Ueberschrift

            objTextSelection.Text &= objFrmProperties.PropertyString

            If objFrmProperties.IsReadOnly Then
                objTextSelection.Text &= objFrmProperties.ReadString
            Else

                If objFrmProperties.IsWriteOnly Then
                    objTextSelection.Text &= objFrmProperties.WriteString
                Else
                    objTextSelection.Text &= objFrmProperties.ReadString
                    iTopLine = objTextSelection.TopLine
                    ' After ReadString, the caret jumps to three lines below the selection's top
                    ' line before WriteString is added. This offset depends on how many lines the
                    ' dialog's strings produce.
                    objTextSelection.GotoLine(iTopLine + 3)
                    objTextSelection.Text &= objFrmProperties.WriteString
                End If
            End If

            ' Repeat the End-Class step to leave an empty line between the new property and End
            ' Class.
            objTextSelection.FindText("End Class", vsFindOptions.vsFindOptionsNone)
            objTextSelection.StartOfLine()
            objTextSelection.Collapse()
            objTextSelection.NewLine()
            objTextSelection.LineUp()

        End If

    End Sub

    Public Sub Constructor_Erstellen(App As DTE2)

        If Not App.ActiveWindow.Type = vsWindowType.vsWindowTypeDocument Then
            MsgBox("Diese Aktion kann nur gestartet werden, wenn der Text-Editor aktiv ist.")
            Exit Sub
        End If

        If Not App.ActiveDocument.FullName.EndsWith(".vb") Then
            Exit Sub
        End If

        Dim objTextSelection As TextSelection
        Dim objVirtualPoint As VirtualPoint
        Dim bAsGefunden As Boolean
        Dim strName As String
        Dim strKey, strSub, strParams, strBody As String


        objTextSelection = App.ActiveDocument.Selection

        If Not objTextSelection.FindText("End Class", vsFindOptions.vsFindOptionsNone) Then
            Exit Sub
        End If

        'Bis zum Klassenende spulen
        objVirtualPoint = objTextSelection.ActivePoint
        ' The End Class line is the upper bound for the field scan below.
        Dim iEnde As Integer = objVirtualPoint.Line

        ' Searches backwards from End Class for " Class " with a space on each side. Scanning
        ' starts from the line where it matches.
        If Not objTextSelection.FindText(" Class ", vsFindOptions.vsFindOptionsBackwards) Then
            Exit Sub
        End If


        Dim objVPC As VirtualPoint = objTextSelection.ActivePoint
        Dim iAnfang As Integer = objVPC.Line 'momentan nicht gebraucht

        'Spule die Privaten Variablen durch
        'und erstelle ein KeyValue List als Collection der Variablen.

        Dim dictVariables As New Dictionary(Of String, String)
        strName = ""
        bAsGefunden = False
        Dim variable As String
        Dim strPart As String = ""
        Dim Teile() As String

        While objTextSelection.ActivePoint.Line < iEnde

            'nukleare Spuleinheit ...

            'eine Zeile runter
            objTextSelection.GotoLine(objTextSelection.ActivePoint.Line + 1, True)

            If objTextSelection.Text.Trim() = "" Then Continue While

            'Spule (in einer Zeile!) die Variable durch
            'wilde TeilErkennung
            Teile = objTextSelection.Text.Split(" "c)
            For Each variable In Teile

                'Teil extrahieren
                strPart = variable.Trim()
                If strPart = "" Then Continue For

                If strPart.StartsWith("m_") Then
                    strName = strPart
                    bAsGefunden = False
                    Continue For
                End If

                If strPart = "As" Then
                    bAsGefunden = True
                    Continue For
                End If

                If strName = "" Then
                    'Teil verwerfen
                    strName = ""
                    bAsGefunden = False
                    Continue For
                End If

                If Not bAsGefunden Then
                    'Teil verwerfen
                    strName = ""
                    bAsGefunden = False
                    Continue For
                End If

                ' If a name appears twice, the first type recorded wins.
                If Not dictVariables.ContainsKey(strName) Then
                    dictVariables.Add(strName, strPart)
                End If

                strName = ""
                bAsGefunden = False

            Next

        End While

        ' When no fields are found, nothing is inserted.
        If dictVariables.Count > 0 Then
            strParams = ""
            For Each strKey In dictVariables.Keys
                ' Each parameter is the key without "m_", so m_Name gives "Name As String". The
                ' leading ", " is cut off afterwards.
                strParams &= ", " & strKey.Substring(2) & " As " & dictVariables(strKey)
            Next

            strParams = strParams.Substring(2)
            strSub = "Public Sub New(" & strParams & ")"

            objTextSelection.FindText("End Class", vsFindOptions.vsFindOptionsNone)
            objTextSelection.StartOfLine()
            objTextSelection.Collapse()

            objTextSelection.NewLine()
            objTextSelection.LineUp()

            objTextSelection.Text &= strSub
            objTextSelection.EndOfLine()
            objTextSelection.NewLine()
            For Each strKey In dictVariables.Keys

                ' Each field gets an assignment line such as "m_Name = Name".
                objTextSelection.Text &= strKey & " = " & strKey.Substring(2)
                objTextSelection.EndOfLine()
                objTextSelection.NewLine()
            Next
            ' Reformats the whole document so the inserted lines take the editor's indentation.
            objTextSelection.SelectAll()
            objTextSelection.SmartFormat()

        End If

    End Sub


End Class
