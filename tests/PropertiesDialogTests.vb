''' <summary>
''' Checks that the properties dialog's OK button is enabled only while both the name box and the
''' type box hold non-blank text, changing each control's Text in turn and reading ok.Enabled.
''' </summary>
Public Class PropertiesDialogTests

    <Fact>
    Public Sub OkIsEnabledOnlyWithNameAndType()
        Using form As New Props.frm_Properties
            Dim name As TextBox = CType(form.Controls("TextBoxProperty"), TextBox)
            Dim typ As ComboBox = CType(form.Controls("ComboBoxTyp"), ComboBox)
            Dim ok As Button = CType(form.Controls("ButtonOK"), Button)

            typ.Text = "Integer"
            name.Text = "   "
            Assert.False(ok.Enabled)
            name.Text = "Count"
            Assert.True(ok.Enabled)
            typ.Text = " "
            Assert.False(ok.Enabled)
        End Using
    End Sub

End Class
