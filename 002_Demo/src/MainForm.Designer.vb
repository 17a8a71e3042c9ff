Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents lstSample As System.Windows.Forms.ListBox
	Friend WithEvents btnShow As System.Windows.Forms.Button
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
		Me.lstSample = New System.Windows.Forms.ListBox
		Me.btnShow = New System.Windows.Forms.Button
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'lstSample
		'
		Me.lstSample.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.lstSample.Location = New System.Drawing.Point(196, 32)
		Me.lstSample.Name = "lstSample"
		Me.lstSample.Size = New System.Drawing.Size(192, 160)
		Me.lstSample.TabIndex = 4
		'
		'btnShow
		'
		Me.btnShow.BackColor = System.Drawing.Color.LightGray
		Me.btnShow.Location = New System.Drawing.Point(200, 216)
		Me.btnShow.Name = "btnShow"
		Me.btnShow.Size = New System.Drawing.Size(192, 24)
		Me.btnShow.TabIndex = 5
		Me.btnShow.Text = "&Show"
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.Location = New System.Drawing.Point(48, 36)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(99, 144)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox1.TabIndex = 6
		Me.PictureBox1.TabStop = False
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.Yellow
		Me.Label1.Location = New System.Drawing.Point(40, 204)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(110, 16)
		Me.Label1.TabIndex = 7
		Me.Label1.Text = "SelvaNex  AceView"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.Color.Yellow
		Me.Label2.Location = New System.Drawing.Point(40, 224)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(106, 16)
		Me.Label2.TabIndex = 8
		Me.Label2.Text = "www.selvanex.com"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.Color.Yellow
		Me.Label3.Location = New System.Drawing.Point(200, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(53, 16)
		Me.Label3.TabIndex = 9
		Me.Label3.Text = "Samples:"
		'
		'MainForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.Green
		Me.ClientSize = New System.Drawing.Size(440, 269)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.btnShow)
		Me.Controls.Add(Me.lstSample)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "MainForm"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "AceView Demo"
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
