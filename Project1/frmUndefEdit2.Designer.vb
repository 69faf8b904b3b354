Option Strict Off
Option Explicit On
Partial Class frmUndefEdit2
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents txtEntry As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
       Friend WithEvents txtUnkA1 As System.Windows.Forms.TextBox
       Friend WithEvents Label2 As System.Windows.Forms.Label
       Friend WithEvents txtUnkA2 As System.Windows.Forms.TextBox
       Friend WithEvents Label3 As System.Windows.Forms.Label
       Friend WithEvents txtUnkA3 As System.Windows.Forms.TextBox
       Friend WithEvents Label4 As System.Windows.Forms.Label
       Friend WithEvents Label5 As System.Windows.Forms.Label
       Friend WithEvents txtUnkA4 As System.Windows.Forms.TextBox
       Friend WithEvents txtAreaID As System.Windows.Forms.TextBox
       Friend WithEvents Label6 As System.Windows.Forms.Label
       Friend WithEvents txtNodeID As System.Windows.Forms.TextBox
       Friend WithEvents Label7 As System.Windows.Forms.Label
       Friend WithEvents txtUnkB1 As System.Windows.Forms.TextBox
       Friend WithEvents txtUnkB2 As System.Windows.Forms.TextBox
       Friend WithEvents txtUnkB3 As System.Windows.Forms.TextBox
       Friend WithEvents txtUnkB4 As System.Windows.Forms.TextBox
       Friend WithEvents txtUnkB5 As System.Windows.Forms.TextBox
       Friend WithEvents txtUnkB6 As System.Windows.Forms.TextBox
       Friend WithEvents Label8 As System.Windows.Forms.Label
       Friend WithEvents Label9 As System.Windows.Forms.Label
       Friend WithEvents Label10 As System.Windows.Forms.Label
       Friend WithEvents Label11 As System.Windows.Forms.Label
       Friend WithEvents Label12 As System.Windows.Forms.Label
       Friend WithEvents Label13 As System.Windows.Forms.Label
       'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.StatusBar1 = New System.Windows.Forms.StatusBar
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.txtEntry = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtUnkA1 = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtUnkA2 = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.txtUnkA3 = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.txtUnkA4 = New System.Windows.Forms.TextBox
		Me.txtAreaID = New System.Windows.Forms.TextBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.txtNodeID = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.txtUnkB1 = New System.Windows.Forms.TextBox
		Me.txtUnkB2 = New System.Windows.Forms.TextBox
		Me.txtUnkB3 = New System.Windows.Forms.TextBox
		Me.txtUnkB4 = New System.Windows.Forms.TextBox
		Me.txtUnkB5 = New System.Windows.Forms.TextBox
		Me.txtUnkB6 = New System.Windows.Forms.TextBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'StatusBar1
		'
		Me.StatusBar1.Location = New System.Drawing.Point(0, 231)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Size = New System.Drawing.Size(264, 16)
		Me.StatusBar1.TabIndex = 0
		Me.StatusBar1.Text = "Ready"
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(16, 200)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(104, 24)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(144, 200)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(104, 24)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "Cancel"
		'
		'txtEntry
		'
		Me.txtEntry.Location = New System.Drawing.Point(8, 8)
		Me.txtEntry.Name = "txtEntry"
		Me.txtEntry.Size = New System.Drawing.Size(56, 20)
		Me.txtEntry.TabIndex = 3
		Me.txtEntry.Text = ""
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 32)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(56, 16)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "Entry"
		'
		'txtUnkA1
		'
		Me.txtUnkA1.Location = New System.Drawing.Point(72, 8)
		Me.txtUnkA1.Name = "txtUnkA1"
		Me.txtUnkA1.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkA1.TabIndex = 5
		Me.txtUnkA1.Text = ""
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(72, 32)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(56, 16)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "Unknown"
		'
		'txtUnkA2
		'
		Me.txtUnkA2.Location = New System.Drawing.Point(136, 8)
		Me.txtUnkA2.Name = "txtUnkA2"
		Me.txtUnkA2.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkA2.TabIndex = 7
		Me.txtUnkA2.Text = ""
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(136, 32)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(56, 16)
		Me.Label3.TabIndex = 8
		Me.Label3.Text = "Unknown"
		'
		'txtUnkA3
		'
		Me.txtUnkA3.Location = New System.Drawing.Point(200, 8)
		Me.txtUnkA3.Name = "txtUnkA3"
		Me.txtUnkA3.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkA3.TabIndex = 9
		Me.txtUnkA3.Text = ""
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(200, 32)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(56, 16)
		Me.Label4.TabIndex = 10
		Me.Label4.Text = "Unknown"
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(8, 80)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(56, 16)
		Me.Label5.TabIndex = 11
		Me.Label5.Text = "Unknown"
		'
		'txtUnkA4
		'
		Me.txtUnkA4.Location = New System.Drawing.Point(8, 56)
		Me.txtUnkA4.Name = "txtUnkA4"
		Me.txtUnkA4.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkA4.TabIndex = 12
		Me.txtUnkA4.Text = ""
		'
		'txtAreaID
		'
		Me.txtAreaID.Location = New System.Drawing.Point(72, 56)
		Me.txtAreaID.Name = "txtAreaID"
		Me.txtAreaID.Size = New System.Drawing.Size(56, 20)
		Me.txtAreaID.TabIndex = 13
		Me.txtAreaID.Text = ""
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(72, 80)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(56, 16)
		Me.Label6.TabIndex = 14
		Me.Label6.Text = "Area ID"
		'
		'txtNodeID
		'
		Me.txtNodeID.Location = New System.Drawing.Point(136, 56)
		Me.txtNodeID.Name = "txtNodeID"
		Me.txtNodeID.Size = New System.Drawing.Size(56, 20)
		Me.txtNodeID.TabIndex = 15
		Me.txtNodeID.Text = ""
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(136, 80)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(56, 16)
		Me.Label7.TabIndex = 16
		Me.Label7.Text = "Node ID"
		'
		'txtUnkB1
		'
		Me.txtUnkB1.Location = New System.Drawing.Point(200, 56)
		Me.txtUnkB1.Name = "txtUnkB1"
		Me.txtUnkB1.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkB1.TabIndex = 17
		Me.txtUnkB1.Text = ""
		'
		'txtUnkB2
		'
		Me.txtUnkB2.Location = New System.Drawing.Point(8, 104)
		Me.txtUnkB2.Name = "txtUnkB2"
		Me.txtUnkB2.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkB2.TabIndex = 18
		Me.txtUnkB2.Text = ""
		'
		'txtUnkB3
		'
		Me.txtUnkB3.Location = New System.Drawing.Point(72, 104)
		Me.txtUnkB3.Name = "txtUnkB3"
		Me.txtUnkB3.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkB3.TabIndex = 19
		Me.txtUnkB3.Text = ""
		'
		'txtUnkB4
		'
		Me.txtUnkB4.Location = New System.Drawing.Point(136, 104)
		Me.txtUnkB4.Name = "txtUnkB4"
		Me.txtUnkB4.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkB4.TabIndex = 20
		Me.txtUnkB4.Text = ""
		'
		'txtUnkB5
		'
		Me.txtUnkB5.Location = New System.Drawing.Point(200, 104)
		Me.txtUnkB5.Name = "txtUnkB5"
		Me.txtUnkB5.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkB5.TabIndex = 21
		Me.txtUnkB5.Text = ""
		'
		'txtUnkB6
		'
		Me.txtUnkB6.Location = New System.Drawing.Point(8, 152)
		Me.txtUnkB6.Name = "txtUnkB6"
		Me.txtUnkB6.Size = New System.Drawing.Size(56, 20)
		Me.txtUnkB6.TabIndex = 22
		Me.txtUnkB6.Text = ""
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(200, 80)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(56, 16)
		Me.Label8.TabIndex = 23
		Me.Label8.Text = "Unknown"
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(8, 128)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(56, 16)
		Me.Label9.TabIndex = 24
		Me.Label9.Text = "Unknown"
		'
		'Label10
		'
		Me.Label10.Location = New System.Drawing.Point(72, 128)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(56, 16)
		Me.Label10.TabIndex = 25
		Me.Label10.Text = "Unknown"
		'
		'Label11
		'
		Me.Label11.Location = New System.Drawing.Point(136, 128)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(56, 16)
		Me.Label11.TabIndex = 26
		Me.Label11.Text = "Unknown"
		'
		'Label12
		'
		Me.Label12.Location = New System.Drawing.Point(200, 128)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(56, 16)
		Me.Label12.TabIndex = 27
		Me.Label12.Text = "Unknown"
		'
		'Label13
		'
		Me.Label13.Location = New System.Drawing.Point(8, 176)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(56, 16)
		Me.Label13.TabIndex = 28
		Me.Label13.Text = "Unknown"
		'
		'frmUndefEdit2
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(264, 247)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.txtUnkB6)
		Me.Controls.Add(Me.txtUnkB5)
		Me.Controls.Add(Me.txtUnkB4)
		Me.Controls.Add(Me.txtUnkB3)
		Me.Controls.Add(Me.txtUnkB2)
		Me.Controls.Add(Me.txtUnkB1)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.txtNodeID)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.txtAreaID)
		Me.Controls.Add(Me.txtUnkA4)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.txtUnkA3)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.txtUnkA2)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.txtUnkA1)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.txtEntry)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.StatusBar1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmUndefEdit2"
		Me.ShowInTaskbar = False
		Me.Text = "Edit section 2"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
