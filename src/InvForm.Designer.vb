<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InvForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InvForm))
        Me.PointText = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SaveProperty = New System.Windows.Forms.CheckBox()
        Me.SketchName = New System.Windows.Forms.TextBox()
        Me.QrCodeInput = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ApplyProp = New System.Windows.Forms.Button()
        Me.PropertyInput = New System.Windows.Forms.ComboBox()
        Me.TypeInput = New System.Windows.Forms.ComboBox()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PointText
        '
        Me.PointText.AutoSize = True
        Me.PointText.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.PointText.Location = New System.Drawing.Point(9, 213)
        Me.PointText.Name = "PointText"
        Me.PointText.Size = New System.Drawing.Size(0, 13)
        Me.PointText.TabIndex = 33
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.Label4.Location = New System.Drawing.Point(9, 161)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(199, 78)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Examples for special QR-Codes." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Website:  http:/" & _
    "/www.qrsketch.example" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Email:    mailto:info@qrsketch.example" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "A" & _
    "dd-in created by J. Doe 2013 V1.0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.Label3.Location = New System.Drawing.Point(275, 161)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 13)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Sketch Symbol name:"
        '
        'SaveProperty
        '
        Me.SaveProperty.AutoSize = True
        Me.SaveProperty.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.SaveProperty.Location = New System.Drawing.Point(208, 68)
        Me.SaveProperty.Name = "SaveProperty"
        Me.SaveProperty.Size = New System.Drawing.Size(193, 17)
        Me.SaveProperty.TabIndex = 30
        Me.SaveProperty.Text = "Save QR code Property to Drawing"
        Me.SaveProperty.UseVisualStyleBackColor = True
        '
        'SketchName
        '
        Me.SketchName.BackColor = System.Drawing.Color.White
        Me.SketchName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SketchName.Location = New System.Drawing.Point(278, 187)
        Me.SketchName.Name = "SketchName"
        Me.SketchName.Size = New System.Drawing.Size(156, 20)
        Me.SketchName.TabIndex = 29
        '
        'QrCodeInput
        '
        Me.QrCodeInput.BackColor = System.Drawing.Color.White
        Me.QrCodeInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.QrCodeInput.Location = New System.Drawing.Point(12, 91)
        Me.QrCodeInput.Multiline = True
        Me.QrCodeInput.Name = "QrCodeInput"
        Me.QrCodeInput.Size = New System.Drawing.Size(422, 65)
        Me.QrCodeInput.TabIndex = 28
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.Label2.Location = New System.Drawing.Point(208, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Property"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.Label1.Location = New System.Drawing.Point(9, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Type"
        '
        'ApplyProp
        '
        Me.ApplyProp.Image = CType(resources.GetObject("ApplyProp.Image"), System.Drawing.Image)
        Me.ApplyProp.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.ApplyProp.Location = New System.Drawing.Point(404, 35)
        Me.ApplyProp.Name = "ApplyProp"
        Me.ApplyProp.Size = New System.Drawing.Size(30, 21)
        Me.ApplyProp.TabIndex = 24
        Me.ApplyProp.UseVisualStyleBackColor = True
        '
        'PropertyInput
        '
        Me.PropertyInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PropertyInput.FormattingEnabled = True
        Me.PropertyInput.Location = New System.Drawing.Point(208, 35)
        Me.PropertyInput.Name = "PropertyInput"
        Me.PropertyInput.Size = New System.Drawing.Size(190, 21)
        Me.PropertyInput.TabIndex = 23
        '
        'TypeInput
        '
        Me.TypeInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeInput.FormattingEnabled = True
        Me.TypeInput.Location = New System.Drawing.Point(12, 35)
        Me.TypeInput.Name = "TypeInput"
        Me.TypeInput.Size = New System.Drawing.Size(190, 21)
        Me.TypeInput.TabIndex = 22
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.Cancel.Location = New System.Drawing.Point(359, 213)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.TabIndex = 21
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.OkButton.Location = New System.Drawing.Point(278, 213)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 25
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'InvForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 249)
        Me.Controls.Add(Me.PointText)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.SaveProperty)
        Me.Controls.Add(Me.SketchName)
        Me.Controls.Add(Me.QrCodeInput)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ApplyProp)
        Me.Controls.Add(Me.PropertyInput)
        Me.Controls.Add(Me.TypeInput)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OkButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InvForm"
        Me.Text = "Create a QR-code sketch symbol."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PointText As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SaveProperty As System.Windows.Forms.CheckBox
    Friend WithEvents SketchName As System.Windows.Forms.TextBox
    Friend WithEvents QrCodeInput As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ApplyProp As System.Windows.Forms.Button
    Friend WithEvents PropertyInput As System.Windows.Forms.ComboBox
    Friend WithEvents TypeInput As System.Windows.Forms.ComboBox
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button

End Class
