Partial Class frmEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lstFont As System.Windows.Forms.ListBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents lblW As System.Windows.Forms.Label
    Friend WithEvents txtW As System.Windows.Forms.TextBox
    Friend WithEvents lblH As System.Windows.Forms.Label
    Friend WithEvents txtH As System.Windows.Forms.TextBox
    Friend WithEvents lablName As System.Windows.Forms.Label
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents txtData As System.Windows.Forms.TextBox
    Friend WithEvents lblAttributes As System.Windows.Forms.Label
    Friend WithEvents txtAttributes As System.Windows.Forms.TextBox
    Friend WithEvents lblFormat As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtFormat As System.Windows.Forms.TextBox
    Friend WithEvents lblFont As System.Windows.Forms.Label

    'Required by Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lstFont = New System.Windows.Forms.ListBox
        Me.lblFont = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lablName = New System.Windows.Forms.Label
        Me.lblX = New System.Windows.Forms.Label
        Me.txtX = New System.Windows.Forms.TextBox
        Me.lblY = New System.Windows.Forms.Label
        Me.txtY = New System.Windows.Forms.TextBox
        Me.lblW = New System.Windows.Forms.Label
        Me.txtW = New System.Windows.Forms.TextBox
        Me.lblH = New System.Windows.Forms.Label
        Me.txtH = New System.Windows.Forms.TextBox
        Me.lblData = New System.Windows.Forms.Label
        Me.txtData = New System.Windows.Forms.TextBox
        Me.lblAttributes = New System.Windows.Forms.Label
        Me.txtAttributes = New System.Windows.Forms.TextBox
        Me.lblFormat = New System.Windows.Forms.Label
        Me.txtFormat = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lstFont
        '
        Me.lstFont.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.lstFont.Location = New System.Drawing.Point(348, 8)
        Me.lstFont.Name = "lstFont"
        Me.lstFont.Size = New System.Drawing.Size(136, 82)
        Me.lstFont.TabIndex = 4
        Me.lstFont.TabStop = False
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Location = New System.Drawing.Point(316, 12)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(30, 16)
        Me.lblFont.TabIndex = 5
        Me.lblFont.Text = "Font:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(64, 44)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(80, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'lablName
        '
        Me.lablName.AutoSize = True
        Me.lablName.Location = New System.Drawing.Point(28, 48)
        Me.lablName.Name = "lablName"
        Me.lablName.Size = New System.Drawing.Size(38, 16)
        Me.lablName.TabIndex = 7
        Me.lablName.Text = "Name:"
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(48, 104)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(15, 16)
        Me.lblX.TabIndex = 9
        Me.lblX.Text = "X:"
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(64, 100)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(84, 20)
        Me.txtX.TabIndex = 1
        Me.txtX.Text = ""
        '
        'lblY
        '
        Me.lblY.AutoSize = True
        Me.lblY.Location = New System.Drawing.Point(160, 104)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(15, 16)
        Me.lblY.TabIndex = 11
        Me.lblY.Text = "Y:"
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(176, 100)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(84, 20)
        Me.txtY.TabIndex = 2
        Me.txtY.Text = ""
        '
        'lblW
        '
        Me.lblW.AutoSize = True
        Me.lblW.Location = New System.Drawing.Point(268, 104)
        Me.lblW.Name = "lblW"
        Me.lblW.Size = New System.Drawing.Size(18, 16)
        Me.lblW.TabIndex = 13
        Me.lblW.Text = "W:"
        '
        'txtW
        '
        Me.txtW.Location = New System.Drawing.Point(288, 100)
        Me.txtW.Name = "txtW"
        Me.txtW.Size = New System.Drawing.Size(84, 20)
        Me.txtW.TabIndex = 3
        Me.txtW.Text = ""
        '
        'lblH
        '
        Me.lblH.AutoSize = True
        Me.lblH.Location = New System.Drawing.Point(388, 104)
        Me.lblH.Name = "lblH"
        Me.lblH.Size = New System.Drawing.Size(15, 16)
        Me.lblH.TabIndex = 15
        Me.lblH.Text = "H:"
        '
        'txtH
        '
        Me.txtH.Location = New System.Drawing.Point(404, 100)
        Me.txtH.Name = "txtH"
        Me.txtH.Size = New System.Drawing.Size(84, 20)
        Me.txtH.TabIndex = 4
        Me.txtH.Text = ""
        '
        'lblData
        '
        Me.lblData.AutoSize = True
        Me.lblData.Location = New System.Drawing.Point(32, 136)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(31, 16)
        Me.lblData.TabIndex = 17
        Me.lblData.Text = "Data:"
        '
        'txtData
        '
        Me.txtData.Location = New System.Drawing.Point(64, 132)
        Me.txtData.Multiline = True
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(432, 92)
        Me.txtData.TabIndex = 5
        Me.txtData.Text = ""
        '
        'lblAttributes
        '
        Me.lblAttributes.AutoSize = True
        Me.lblAttributes.Location = New System.Drawing.Point(12, 280)
        Me.lblAttributes.Name = "lblAttributes"
        Me.lblAttributes.Size = New System.Drawing.Size(55, 16)
        Me.lblAttributes.TabIndex = 19
        Me.lblAttributes.Text = "Attributes:"
        '
        'txtAttributes
        '
        Me.txtAttributes.Location = New System.Drawing.Point(64, 276)
        Me.txtAttributes.Name = "txtAttributes"
        Me.txtAttributes.Size = New System.Drawing.Size(432, 20)
        Me.txtAttributes.TabIndex = 7
        Me.txtAttributes.Text = ""
        '
        'lblFormat
        '
        Me.lblFormat.AutoSize = True
        Me.lblFormat.Location = New System.Drawing.Point(20, 244)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.Size = New System.Drawing.Size(43, 16)
        Me.lblFormat.TabIndex = 21
        Me.lblFormat.Text = "Format:"
        '
        'txtFormat
        '
        Me.txtFormat.Location = New System.Drawing.Point(64, 240)
        Me.txtFormat.Name = "txtFormat"
        Me.txtFormat.Size = New System.Drawing.Size(432, 20)
        Me.txtFormat.TabIndex = 6
        Me.txtFormat.Text = ""
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(296, 312)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 24)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(416, 312)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "&Cancel"
        '
        'frmEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(508, 345)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblFormat)
        Me.Controls.Add(Me.txtFormat)
        Me.Controls.Add(Me.lblAttributes)
        Me.Controls.Add(Me.txtAttributes)
        Me.Controls.Add(Me.lblData)
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.lblH)
        Me.Controls.Add(Me.txtH)
        Me.Controls.Add(Me.lblW)
        Me.Controls.Add(Me.txtW)
        Me.Controls.Add(Me.lblY)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.lablName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblFont)
        Me.Controls.Add(Me.lstFont)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Object"
        Me.ResumeLayout(False)

    End Sub

End Class
