' A dialog that collects a property name, a type and a read-only or write-only flag. On OK it
' turns them into Visual Basic source fragments: a private m_ field declaration, a property
' header, a getter body and a setter body. The caller reads these fragments through the read-only
' properties after OK is clicked; before that they are empty strings. The OK button is enabled
' only while both name and type are non-blank, and the two check boxes are kept mutually
' exclusive.
Imports System.Windows.Forms

Public Class frm_Properties
    Dim m_Ueberschrift As String = ""

    Dim m_PropertyString As String = ""

    Dim m_ReadString As String = ""
    Dim m_WriteString As String = ""

    Public ReadOnly Property Ueberschrift() As String
        Get
            Return m_Ueberschrift
        End Get
    End Property

    Public ReadOnly Property PropertyString() As String
        Get
            Return m_PropertyString
        End Get
    End Property

    ''' <summary>
    ''' Reads the check box live rather than a value captured when OK was clicked.
    ''' </summary>
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Return CheckBoxReadOnly.Checked
        End Get
    End Property

    Public ReadOnly Property ReadString() As String
        Get
            Return m_ReadString
        End Get
    End Property

    Public ReadOnly Property WriteString() As String
        Get
            Return m_WriteString
        End Get
    End Property

    Public ReadOnly Property IsWriteOnly() As Boolean
        Get
            Return CheckBoxWriteOnly.Checked
        End Get
    End Property

    Private Sub TextBoxProperty_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxProperty.TextChanged
        VollStaendigkeitUeberpruefen()
    End Sub

    Private Sub ComboBoxTyp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxTyp.TextChanged
        VollStaendigkeitUeberpruefen()
    End Sub

    Private Sub VollStaendigkeitUeberpruefen()
        ' Both TextChanged handlers call this, so the OK button follows whatever is currently
        ' typed.
        If TextBoxProperty.Text.Trim <> "" And ComboBoxTyp.Text.Trim <> "" Then
            ButtonOK.Enabled = True
        Else
            ButtonOK.Enabled = False
        End If
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim PrivateVariable As String
        Dim PropertyName As String = TextBoxProperty.Text.Trim
        Dim PropertyTyp As String = ComboBoxTyp.Text.Trim
        Dim InitialisationsWert As String = ""
        Dim ToSet As String

        ' The type is matched without regard to case but written out as typed. Types not listed
        ' here, such as Long, get Nothing as their initial value.
        Select Case PropertyTyp.ToLower
            Case "string"
                InitialisationsWert = """"""
            Case "integer"
                InitialisationsWert = "0"
            Case "decimal"
                InitialisationsWert = "0D"
            Case "single"
                InitialisationsWert = "0F"
            Case "boolean"
                InitialisationsWert = "False"
            Case "datetime"
                InitialisationsWert = "DateTime.Now"
            Case Else
                InitialisationsWert = "Nothing"
        End Select

        PrivateVariable = "m_" & PropertyName

        ' Worked example: name Alter and type Integer give Private m_Alter As Integer = 0 plus a
        ' line break. With read-only ticked, PropertyString is ReadOnly Property Alter() As
        ' Integer. With neither box ticked, the header starts with a space.
        m_Ueberschrift = "Private " & PrivateVariable & " As " & PropertyTyp & " = " & InitialisationsWert
        m_Ueberschrift += vbNewLine

        ToSet = " Property " & PropertyName & "() As " & PropertyTyp & vbNewLine

        m_ReadString = "Return  " & PrivateVariable
        m_WriteString = PrivateVariable & " = value"

        If CheckBoxReadOnly.Checked = True Then
            m_PropertyString = "ReadOnly" & ToSet
        ElseIf CheckBoxWriteOnly.Checked = True Then
            m_PropertyString = "WriteOnly" & ToSet
        Else
            m_PropertyString = ToSet
        End If
    End Sub

    Dim Checking As Boolean = False
    ''' <summary>
    ''' Setting the other box's Checked raises this handler again; the Checking flag makes that
    ''' nested call return at once.
    ''' </summary>
    Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxReadOnly.CheckedChanged, CheckBoxWriteOnly.CheckedChanged
        If Checking = True Then Exit Sub

        Checking = True

        If sender Is CheckBoxReadOnly Then
            If CheckBoxReadOnly.Checked = True Then
                CheckBoxWriteOnly.Checked = False
            End If
        ElseIf sender Is CheckBoxWriteOnly Then
            If CheckBoxWriteOnly.Checked = True Then
                CheckBoxReadOnly.Checked = False
            End If
        End If

        Checking = False
    End Sub

End Class
