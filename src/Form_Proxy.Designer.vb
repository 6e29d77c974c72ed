<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Proxy
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Proxy_Typ = New System.Windows.Forms.ComboBox()
        Me.Proxy_Host = New System.Windows.Forms.TextBox()
        Me.Proxy_Port = New System.Windows.Forms.TextBox()
        Me.Proxy_User = New System.Windows.Forms.TextBox()
        Me.Proxy_Passwort = New System.Windows.Forms.TextBox()
        Me.But_OK = New System.Windows.Forms.Button()
        Me.But_Abbrechen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Proxy-Typ:"
        '
        'Proxy_Typ
        '
        Me.Proxy_Typ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Proxy_Typ.Items.AddRange(New Object() {"Kein Proxy", "HTTP-Proxy", "SOCKS-Proxy"})
        Me.Proxy_Typ.Location = New System.Drawing.Point(100, 12)
        Me.Proxy_Typ.Name = "Proxy_Typ"
        Me.Proxy_Typ.Size = New System.Drawing.Size(188, 23)
        Me.Proxy_Typ.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Server:"
        '
        'Proxy_Host
        '
        Me.Proxy_Host.Location = New System.Drawing.Point(100, 41)
        Me.Proxy_Host.Name = "Proxy_Host"
        Me.Proxy_Host.Size = New System.Drawing.Size(188, 23)
        Me.Proxy_Host.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Port:"
        '
        'Proxy_Port
        '
        Me.Proxy_Port.Location = New System.Drawing.Point(100, 70)
        Me.Proxy_Port.Name = "Proxy_Port"
        Me.Proxy_Port.Size = New System.Drawing.Size(80, 23)
        Me.Proxy_Port.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Benutzer:"
        '
        'Proxy_User
        '
        Me.Proxy_User.Location = New System.Drawing.Point(100, 99)
        Me.Proxy_User.Name = "Proxy_User"
        Me.Proxy_User.Size = New System.Drawing.Size(188, 23)
        Me.Proxy_User.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 131)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Passwort:"
        '
        'Proxy_Passwort
        '
        Me.Proxy_Passwort.Location = New System.Drawing.Point(100, 128)
        Me.Proxy_Passwort.Name = "Proxy_Passwort"
        Me.Proxy_Passwort.Size = New System.Drawing.Size(188, 23)
        Me.Proxy_Passwort.TabIndex = 9
        Me.Proxy_Passwort.UseSystemPasswordChar = True
        '
        'But_OK
        '
        Me.But_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.But_OK.Location = New System.Drawing.Point(132, 162)
        Me.But_OK.Name = "But_OK"
        Me.But_OK.Size = New System.Drawing.Size(75, 25)
        Me.But_OK.TabIndex = 10
        Me.But_OK.Text = "OK"
        Me.But_OK.UseVisualStyleBackColor = True
        '
        'But_Abbrechen
        '
        Me.But_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.But_Abbrechen.Location = New System.Drawing.Point(213, 162)
        Me.But_Abbrechen.Name = "But_Abbrechen"
        Me.But_Abbrechen.Size = New System.Drawing.Size(75, 25)
        Me.But_Abbrechen.TabIndex = 11
        Me.But_Abbrechen.Text = "Abbrechen"
        Me.But_Abbrechen.UseVisualStyleBackColor = True
        '
        'Form_Proxy
        '
        Me.AcceptButton = Me.But_OK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.But_Abbrechen
        Me.ClientSize = New System.Drawing.Size(300, 199)
        Me.Controls.Add(Me.But_Abbrechen)
        Me.Controls.Add(Me.But_OK)
        Me.Controls.Add(Me.Proxy_Passwort)
        Me.Controls.Add(Me.Proxy_User)
        Me.Controls.Add(Me.Proxy_Port)
        Me.Controls.Add(Me.Proxy_Host)
        Me.Controls.Add(Me.Proxy_Typ)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Proxy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Proxy-Einstellungen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Proxy_Typ As System.Windows.Forms.ComboBox
    Friend WithEvents Proxy_Host As System.Windows.Forms.TextBox
    Friend WithEvents Proxy_Port As System.Windows.Forms.TextBox
    Friend WithEvents Proxy_User As System.Windows.Forms.TextBox
    Friend WithEvents Proxy_Passwort As System.Windows.Forms.TextBox
    Friend WithEvents But_OK As System.Windows.Forms.Button
    Friend WithEvents But_Abbrechen As System.Windows.Forms.Button
End Class
