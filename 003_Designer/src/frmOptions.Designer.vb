Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    '覆寫處置 Form 來清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下的程序為 Windows Form 設計工具所需要的
    '可以使用 Windows Form 設計工具來修改它。
    '請不要使用程式碼編輯器修改它。
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optLandscape = New System.Windows.Forms.RadioButton()
        Me.optPortrait = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtPageHeight = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPageWidth = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkGrid = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.optCM = New System.Windows.Forms.RadioButton()
        Me.optInch = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(296, 232)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(204, 232)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optLandscape)
        Me.GroupBox1.Controls.Add(Me.optPortrait)
        Me.GroupBox1.Location = New System.Drawing.Point(28, 120)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(144, 96)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Orientation"
        '
        'optLandscape
        '
        Me.optLandscape.Location = New System.Drawing.Point(22, 56)
        Me.optLandscape.Name = "optLandscape"
        Me.optLandscape.Size = New System.Drawing.Size(100, 24)
        Me.optLandscape.TabIndex = 1
        Me.optLandscape.TabStop = True
        Me.optLandscape.Text = "Landscape"
        '
        'optPortrait
        '
        Me.optPortrait.Location = New System.Drawing.Point(24, 24)
        Me.optPortrait.Name = "optPortrait"
        Me.optPortrait.Size = New System.Drawing.Size(100, 24)
        Me.optPortrait.TabIndex = 0
        Me.optPortrait.TabStop = True
        Me.optPortrait.Text = "Portrait"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtPageHeight)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtPageWidth)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(216, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(144, 92)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Page Size (in inches)"
        '
        'txtPageHeight
        '
        Me.txtPageHeight.Location = New System.Drawing.Point(56, 56)
        Me.txtPageHeight.Name = "txtPageHeight"
        Me.txtPageHeight.Size = New System.Drawing.Size(76, 20)
        Me.txtPageHeight.TabIndex = 1
        Me.txtPageHeight.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Height"
        '
        'txtPageWidth
        '
        Me.txtPageWidth.Location = New System.Drawing.Point(56, 28)
        Me.txtPageWidth.Name = "txtPageWidth"
        Me.txtPageWidth.Size = New System.Drawing.Size(76, 20)
        Me.txtPageWidth.TabIndex = 0
        Me.txtPageWidth.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Width"
        '
        'chkGrid
        '
        Me.chkGrid.Location = New System.Drawing.Point(40, 28)
        Me.chkGrid.Name = "chkGrid"
        Me.chkGrid.Size = New System.Drawing.Size(96, 24)
        Me.chkGrid.TabIndex = 0
        Me.chkGrid.Text = "Show &Grid"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optCM)
        Me.GroupBox3.Controls.Add(Me.optInch)
        Me.GroupBox3.Location = New System.Drawing.Point(216, 120)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(144, 96)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Ruler Unit"
        '
        'optCM
        '
        Me.optCM.Location = New System.Drawing.Point(22, 56)
        Me.optCM.Name = "optCM"
        Me.optCM.Size = New System.Drawing.Size(100, 24)
        Me.optCM.TabIndex = 1
        Me.optCM.TabStop = True
        Me.optCM.Text = "cm"
        '
        'optInch
        '
        Me.optInch.Location = New System.Drawing.Point(24, 24)
        Me.optInch.Name = "optInch"
        Me.optInch.Size = New System.Drawing.Size(100, 24)
        Me.optInch.TabIndex = 0
        Me.optInch.TabStop = True
        Me.optInch.Text = "Inch"
        '
        'frmOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(404, 273)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.chkGrid)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optLandscape As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPageWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtPageHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkGrid As System.Windows.Forms.CheckBox
    Friend WithEvents optPortrait As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optCM As System.Windows.Forms.RadioButton
    Friend WithEvents optInch As System.Windows.Forms.RadioButton
End Class
