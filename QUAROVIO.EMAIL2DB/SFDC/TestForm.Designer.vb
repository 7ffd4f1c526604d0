<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Class TestForm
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
        Me.txtToken = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.txtPass = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblUser = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.btnLogin = New System.Windows.Forms.Button
        Me.Open = New System.Windows.Forms.OpenFileDialog
        Me.Save = New System.Windows.Forms.SaveFileDialog
        Me.btnList = New System.Windows.Forms.Button
        Me.txtEntityName = New System.Windows.Forms.TextBox
        Me.btnDescribe = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCreate = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtEntityID = New System.Windows.Forms.TextBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnQuerySingle = New System.Windows.Forms.Button
        Me.btnQueryMultiple = New System.Windows.Forms.Button
        Me.btnAttach = New System.Windows.Forms.Button
        Me.btnRetrieve = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtToken
        '
        Me.txtToken.Location = New System.Drawing.Point(56, 44)
        Me.txtToken.Name = "txtToken"
        Me.txtToken.Size = New System.Drawing.Size(203, 20)
        Me.txtToken.TabIndex = 19
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(12, 44)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(38, 13)
        Me.Label26.TabIndex = 18
        Me.Label26.Text = "Token"
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(313, 12)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.Size = New System.Drawing.Size(182, 20)
        Me.txtPass.TabIndex = 15
        Me.txtPass.Text = "PASSWORD_PLACEHOLDER"
        Me.txtPass.UseSystemPasswordChar = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(265, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Password"
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(8, 15)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(29, 13)
        Me.lblUser.TabIndex = 13
        Me.lblUser.Text = "User"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(56, 12)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(203, 20)
        Me.txtUser.TabIndex = 12
        Me.txtUser.Text = "user@mail.example"
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(11, 67)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(484, 23)
        Me.btnLogin.TabIndex = 20
        Me.btnLogin.Text = "Login"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'Open
        '
        Me.Open.FileName = "OpenFileDialog1"
        '
        'btnList
        '
        Me.btnList.Location = New System.Drawing.Point(11, 96)
        Me.btnList.Name = "btnList"
        Me.btnList.Size = New System.Drawing.Size(125, 24)
        Me.btnList.TabIndex = 22
        Me.btnList.Text = "List"
        Me.btnList.UseVisualStyleBackColor = True
        '
        'txtEntityName
        '
        Me.txtEntityName.Location = New System.Drawing.Point(67, 126)
        Me.txtEntityName.Name = "txtEntityName"
        Me.txtEntityName.Size = New System.Drawing.Size(209, 20)
        Me.txtEntityName.TabIndex = 23
        '
        'btnDescribe
        '
        Me.btnDescribe.Location = New System.Drawing.Point(142, 97)
        Me.btnDescribe.Name = "btnDescribe"
        Me.btnDescribe.Size = New System.Drawing.Size(134, 23)
        Me.btnDescribe.TabIndex = 24
        Me.btnDescribe.Text = "Describe"
        Me.btnDescribe.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 129)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Entity"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(11, 152)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(265, 24)
        Me.btnCreate.TabIndex = 26
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 185)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 13)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "ID"
        '
        'txtEntityID
        '
        Me.txtEntityID.Location = New System.Drawing.Point(67, 182)
        Me.txtEntityID.Name = "txtEntityID"
        Me.txtEntityID.Size = New System.Drawing.Size(209, 20)
        Me.txtEntityID.TabIndex = 27
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(12, 208)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(265, 24)
        Me.btnUpdate.TabIndex = 29
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnQuerySingle
        '
        Me.btnQuerySingle.Location = New System.Drawing.Point(282, 152)
        Me.btnQuerySingle.Name = "btnQuerySingle"
        Me.btnQuerySingle.Size = New System.Drawing.Size(212, 24)
        Me.btnQuerySingle.TabIndex = 30
        Me.btnQuerySingle.Text = "Query Single"
        Me.btnQuerySingle.UseVisualStyleBackColor = True
        '
        'btnQueryMultiple
        '
        Me.btnQueryMultiple.Location = New System.Drawing.Point(281, 122)
        Me.btnQueryMultiple.Name = "btnQueryMultiple"
        Me.btnQueryMultiple.Size = New System.Drawing.Size(212, 24)
        Me.btnQueryMultiple.TabIndex = 31
        Me.btnQueryMultiple.Text = "Query Multiple"
        Me.btnQueryMultiple.UseVisualStyleBackColor = True
        '
        'btnAttach
        '
        Me.btnAttach.Location = New System.Drawing.Point(281, 208)
        Me.btnAttach.Name = "btnAttach"
        Me.btnAttach.Size = New System.Drawing.Size(211, 24)
        Me.btnAttach.TabIndex = 32
        Me.btnAttach.Text = "Attach"
        Me.btnAttach.UseVisualStyleBackColor = True
        '
        'btnRetrieve
        '
        Me.btnRetrieve.Location = New System.Drawing.Point(12, 238)
        Me.btnRetrieve.Name = "btnRetrieve"
        Me.btnRetrieve.Size = New System.Drawing.Size(265, 24)
        Me.btnRetrieve.TabIndex = 33
        Me.btnRetrieve.Text = "Retrieve"
        Me.btnRetrieve.UseVisualStyleBackColor = True
        '
        'TestForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 414)
        Me.Controls.Add(Me.btnRetrieve)
        Me.Controls.Add(Me.btnAttach)
        Me.Controls.Add(Me.btnQueryMultiple)
        Me.Controls.Add(Me.btnQuerySingle)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtEntityID)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnDescribe)
        Me.Controls.Add(Me.txtEntityName)
        Me.Controls.Add(Me.btnList)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.txtToken)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.txtUser)
        Me.Name = "TestForm"
        Me.Text = "TestFirn_"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtToken As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents Open As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Save As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnList As System.Windows.Forms.Button
    Friend WithEvents txtEntityName As System.Windows.Forms.TextBox
    Friend WithEvents btnDescribe As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtEntityID As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnQuerySingle As System.Windows.Forms.Button
    Friend WithEvents btnQueryMultiple As System.Windows.Forms.Button
    Friend WithEvents btnAttach As System.Windows.Forms.Button
    Friend WithEvents btnRetrieve As System.Windows.Forms.Button
End Class
