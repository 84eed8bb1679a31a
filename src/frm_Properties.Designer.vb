<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Properties
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ComboBoxTyp = New System.Windows.Forms.ComboBox()
        Me.CheckBoxWriteOnly = New System.Windows.Forms.CheckBox()
        Me.CheckBoxReadOnly = New System.Windows.Forms.CheckBox()
        Me.ButtonAbbrechen = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxProperty = New System.Windows.Forms.TextBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ComboBoxTyp
        '
        Me.ComboBoxTyp.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComboBoxTyp.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxTyp.FormattingEnabled = True
        Me.ComboBoxTyp.Items.AddRange(New Object() {"String", "Integer", "Single", "Decimal", "Boolean", "DateTime"})
        Me.ComboBoxTyp.Location = New System.Drawing.Point(162, 28)
        Me.ComboBoxTyp.Name = "ComboBoxTyp"
        Me.ComboBoxTyp.Size = New System.Drawing.Size(121, 21)
        Me.ComboBoxTyp.TabIndex = 3
        Me.ComboBoxTyp.Text = "String"
        '
        'CheckBoxWriteOnly
        '
        Me.CheckBoxWriteOnly.AutoSize = True
        Me.CheckBoxWriteOnly.Location = New System.Drawing.Point(15, 102)
        Me.CheckBoxWriteOnly.Name = "CheckBoxWriteOnly"
        Me.CheckBoxWriteOnly.Size = New System.Drawing.Size(72, 17)
        Me.CheckBoxWriteOnly.TabIndex = 5
        Me.CheckBoxWriteOnly.Text = "WriteOnly"
        Me.CheckBoxWriteOnly.UseVisualStyleBackColor = True
        '
        'CheckBoxReadOnly
        '
        Me.CheckBoxReadOnly.AutoSize = True
        Me.CheckBoxReadOnly.Location = New System.Drawing.Point(15, 73)
        Me.CheckBoxReadOnly.Name = "CheckBoxReadOnly"
        Me.CheckBoxReadOnly.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxReadOnly.TabIndex = 4
        Me.CheckBoxReadOnly.Text = "ReadOnly"
        Me.CheckBoxReadOnly.UseVisualStyleBackColor = True
        '
        'ButtonAbbrechen
        '
        Me.ButtonAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonAbbrechen.Location = New System.Drawing.Point(262, 96)
        Me.ButtonAbbrechen.Name = "ButtonAbbrechen"
        Me.ButtonAbbrechen.Size = New System.Drawing.Size(75, 23)
        Me.ButtonAbbrechen.TabIndex = 6
        Me.ButtonAbbrechen.Text = "Abbrechen"
        Me.ButtonAbbrechen.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(159, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Type"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Property"
        '
        'TextBoxProperty
        '
        Me.TextBoxProperty.Location = New System.Drawing.Point(12, 28)
        Me.TextBoxProperty.Name = "TextBoxProperty"
        Me.TextBoxProperty.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxProperty.TabIndex = 2
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Enabled = False
        Me.ButtonOK.Location = New System.Drawing.Point(343, 96)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 7
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'frm_Properties
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonAbbrechen
        Me.ClientSize = New System.Drawing.Size(430, 130)
        Me.Controls.Add(Me.ComboBoxTyp)
        Me.Controls.Add(Me.CheckBoxWriteOnly)
        Me.Controls.Add(Me.CheckBoxReadOnly)
        Me.Controls.Add(Me.ButtonAbbrechen)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxProperty)
        Me.Controls.Add(Me.ButtonOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Properties"
        Me.Text = "Properties erstellen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboBoxTyp As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxWriteOnly As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxReadOnly As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonAbbrechen As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxProperty As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button

End Class
