Partial Class frmUndefEdit1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtEntry As System.Windows.Forms.TextBox
    Friend WithEvents txtUnk1 As System.Windows.Forms.TextBox
    Friend WithEvents txtUnk2 As System.Windows.Forms.TextBox
    Friend WithEvents txtUnk3 As System.Windows.Forms.TextBox
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents txtZ As System.Windows.Forms.TextBox
    Friend WithEvents txtUnk4 As System.Windows.Forms.TextBox
    Friend WithEvents txtAreaID As System.Windows.Forms.TextBox
    Friend WithEvents txtNodeID As System.Windows.Forms.TextBox
    Friend WithEvents txtPathW As System.Windows.Forms.TextBox
    Friend WithEvents txtFlags As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents txtLinkID As System.Windows.Forms.TextBox
    Friend WithEvents txtNodeType As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtEntry = New System.Windows.Forms.TextBox
        Me.txtUnk1 = New System.Windows.Forms.TextBox
        Me.txtUnk2 = New System.Windows.Forms.TextBox
        Me.txtUnk3 = New System.Windows.Forms.TextBox
        Me.txtX = New System.Windows.Forms.TextBox
        Me.txtY = New System.Windows.Forms.TextBox
        Me.txtZ = New System.Windows.Forms.TextBox
        Me.txtUnk4 = New System.Windows.Forms.TextBox
        Me.txtLinkID = New System.Windows.Forms.TextBox
        Me.txtAreaID = New System.Windows.Forms.TextBox
        Me.txtNodeID = New System.Windows.Forms.TextBox
        Me.txtPathW = New System.Windows.Forms.TextBox
        Me.txtNodeType = New System.Windows.Forms.TextBox
        Me.txtFlags = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtEntry
        '
        Me.txtEntry.Location = New System.Drawing.Point(8, 8)
        Me.txtEntry.Name = "txtEntry"
        Me.txtEntry.Size = New System.Drawing.Size(56, 20)
        Me.txtEntry.TabIndex = 0
        Me.txtEntry.Text = ""
        '
        'txtUnk1
        '
        Me.txtUnk1.Location = New System.Drawing.Point(72, 8)
        Me.txtUnk1.Name = "txtUnk1"
        Me.txtUnk1.Size = New System.Drawing.Size(56, 20)
        Me.txtUnk1.TabIndex = 1
        Me.txtUnk1.Text = ""
        '
        'txtUnk2
        '
        Me.txtUnk2.Location = New System.Drawing.Point(136, 8)
        Me.txtUnk2.Name = "txtUnk2"
        Me.txtUnk2.Size = New System.Drawing.Size(56, 20)
        Me.txtUnk2.TabIndex = 2
        Me.txtUnk2.Text = ""
        '
        'txtUnk3
        '
        Me.txtUnk3.Location = New System.Drawing.Point(200, 8)
        Me.txtUnk3.Name = "txtUnk3"
        Me.txtUnk3.Size = New System.Drawing.Size(56, 20)
        Me.txtUnk3.TabIndex = 3
        Me.txtUnk3.Text = ""
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(8, 56)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(56, 20)
        Me.txtX.TabIndex = 4
        Me.txtX.Text = ""
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(72, 56)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(56, 20)
        Me.txtY.TabIndex = 5
        Me.txtY.Text = ""
        '
        'txtZ
        '
        Me.txtZ.Location = New System.Drawing.Point(136, 56)
        Me.txtZ.Name = "txtZ"
        Me.txtZ.Size = New System.Drawing.Size(56, 20)
        Me.txtZ.TabIndex = 6
        Me.txtZ.Text = ""
        '
        'txtUnk4
        '
        Me.txtUnk4.Location = New System.Drawing.Point(200, 56)
        Me.txtUnk4.Name = "txtUnk4"
        Me.txtUnk4.Size = New System.Drawing.Size(56, 20)
        Me.txtUnk4.TabIndex = 7
        Me.txtUnk4.Text = ""
        '
        'txtLinkID
        '
        Me.txtLinkID.Location = New System.Drawing.Point(8, 104)
        Me.txtLinkID.Name = "txtLinkID"
        Me.txtLinkID.Size = New System.Drawing.Size(56, 20)
        Me.txtLinkID.TabIndex = 8
        Me.txtLinkID.Text = ""
        '
        'txtAreaID
        '
        Me.txtAreaID.Location = New System.Drawing.Point(72, 104)
        Me.txtAreaID.Name = "txtAreaID"
        Me.txtAreaID.Size = New System.Drawing.Size(56, 20)
        Me.txtAreaID.TabIndex = 9
        Me.txtAreaID.Text = ""
        '
        'txtNodeID
        '
        Me.txtNodeID.Location = New System.Drawing.Point(136, 104)
        Me.txtNodeID.Name = "txtNodeID"
        Me.txtNodeID.Size = New System.Drawing.Size(56, 20)
        Me.txtNodeID.TabIndex = 10
        Me.txtNodeID.Text = ""
        '
        'txtPathW
        '
        Me.txtPathW.Location = New System.Drawing.Point(200, 104)
        Me.txtPathW.Name = "txtPathW"
        Me.txtPathW.Size = New System.Drawing.Size(56, 20)
        Me.txtPathW.TabIndex = 11
        Me.txtPathW.Text = ""
        '
        'txtNodeType
        '
        Me.txtNodeType.Location = New System.Drawing.Point(8, 152)
        Me.txtNodeType.Name = "txtNodeType"
        Me.txtNodeType.Size = New System.Drawing.Size(56, 20)
        Me.txtNodeType.TabIndex = 12
        Me.txtNodeType.Text = ""
        '
        'txtFlags
        '
        Me.txtFlags.Location = New System.Drawing.Point(8, 200)
        Me.txtFlags.MaxLength = 32
        Me.txtFlags.Name = "txtFlags"
        Me.txtFlags.Size = New System.Drawing.Size(248, 20)
        Me.txtFlags.TabIndex = 13
        Me.txtFlags.Text = ""
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(8, 248)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 24)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(152, 248)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 24)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 279)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(266, 16)
        Me.StatusBar1.TabIndex = 16
        Me.StatusBar1.Text = "Ready"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Entry"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(72, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Unknown"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(136, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Unknown"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(200, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Unknown"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "X"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(72, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Y"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(136, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Z"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(200, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 16)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Unknown"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 128)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Link ID"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(72, 128)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "Area ID"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(136, 128)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "Node ID"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(200, 128)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 16)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "Path Width"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 176)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 17)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "NodeType"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 224)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 16)
        Me.Label14.TabIndex = 30
        Me.Label14.Text = "Flags"
        '
        'frmUndefEdit1
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(266, 295)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtFlags)
        Me.Controls.Add(Me.txtNodeType)
        Me.Controls.Add(Me.txtPathW)
        Me.Controls.Add(Me.txtNodeID)
        Me.Controls.Add(Me.txtAreaID)
        Me.Controls.Add(Me.txtLinkID)
        Me.Controls.Add(Me.txtUnk4)
        Me.Controls.Add(Me.txtZ)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.txtUnk3)
        Me.Controls.Add(Me.txtUnk2)
        Me.Controls.Add(Me.txtUnk1)
        Me.Controls.Add(Me.txtEntry)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUndefEdit1"
        Me.ShowInTaskbar = False
        Me.Text = "Edit section 1"
        Me.ResumeLayout(False)

    End Sub

End Class
