Partial Class frmTutor1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Viewer1 As SelvaNex.AceView.AceViewer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Viewer1 = New SelvaNex.AceView.AceViewer
        Me.cboZoom = New System.Windows.Forms.ComboBox
        Me.label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Viewer1
        '
        Me.Viewer1.AmbientColor = System.Drawing.Color.DarkGray
        Me.Viewer1.AmbientMarginHorz = 40
        Me.Viewer1.AmbientMarginVert = 40
        Me.Viewer1.HorzRulerVisible = False
        Me.Viewer1.InchUnitRuler = True
        Me.Viewer1.Location = New System.Drawing.Point(36, 40)
        Me.Viewer1.MouseScroll = True
        Me.Viewer1.Name = "Viewer1"
        Me.Viewer1.ObjectEdit = False
        Me.Viewer1.Size = New System.Drawing.Size(708, 516)
        Me.Viewer1.TabIndex = 0
        Me.Viewer1.VertRulerVisible = False
        Me.Viewer1.Zoom = 100
        '
        'cboZoom
        '
        Me.cboZoom.DropDownWidth = 48
        Me.cboZoom.Location = New System.Drawing.Point(84, 12)
        Me.cboZoom.Name = "cboZoom"
        Me.cboZoom.Size = New System.Drawing.Size(48, 21)
        Me.cboZoom.TabIndex = 19
        Me.cboZoom.Text = "cboZoom"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(44, 12)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(33, 16)
        Me.label2.TabIndex = 20
        Me.label2.Text = "Zoom"
        '
        'frmTutor1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(788, 597)
        Me.Controls.Add(Me.cboZoom)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.Viewer1)
        Me.Name = "frmTutor1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tutor 1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboZoom As System.Windows.Forms.ComboBox
    Friend WithEvents label2 As System.Windows.Forms.Label

End Class
