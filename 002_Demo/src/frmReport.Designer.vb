<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReport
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.Viewer1 = New SelvaNex.AceView.AceViewer
        Me.cboZoom = New System.Windows.Forms.ComboBox
        Me.label2 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.cboPage = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(684, 4)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(88, 24)
        Me.btnPrint.TabIndex = 6
        Me.btnPrint.Text = "&Print"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(592, 4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(88, 24)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "&Save"
        '
        'Viewer1
        '
        Me.Viewer1.AmbientColor = System.Drawing.Color.DarkGray
        Me.Viewer1.AmbientMarginHorz = 40
        Me.Viewer1.AmbientMarginVert = 40
        Me.Viewer1.HorzRulerVisible = False
        Me.Viewer1.InchUnitRuler = True
        Me.Viewer1.Location = New System.Drawing.Point(20, 32)
        Me.Viewer1.MouseScroll = True
        Me.Viewer1.Name = "Viewer1"
        Me.Viewer1.ObjectEdit = False
        Me.Viewer1.Size = New System.Drawing.Size(796, 548)
        Me.Viewer1.TabIndex = 0
        Me.Viewer1.VertRulerVisible = False
        Me.Viewer1.Zoom = 100
        '
        'cboZoom
        '
        Me.cboZoom.DropDownWidth = 48
        Me.cboZoom.Location = New System.Drawing.Point(236, 4)
        Me.cboZoom.Name = "cboZoom"
        Me.cboZoom.Size = New System.Drawing.Size(48, 21)
        Me.cboZoom.TabIndex = 15
        Me.cboZoom.Text = "cboZoom"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(204, 4)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(33, 16)
        Me.label2.TabIndex = 16
        Me.label2.Text = "Zoom"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(84, 4)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(31, 16)
        Me.label1.TabIndex = 14
        Me.label1.Text = "Page"
        '
        'cboPage
        '
        Me.cboPage.DropDownWidth = 48
        Me.cboPage.Location = New System.Drawing.Point(116, 4)
        Me.cboPage.Name = "cboPage"
        Me.cboPage.Size = New System.Drawing.Size(48, 21)
        Me.cboPage.TabIndex = 13
        Me.cboPage.Text = "cboPage"
        '
        'frmReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(836, 597)
        Me.Controls.Add(Me.cboZoom)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cboPage)
        Me.Controls.Add(Me.Viewer1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnPrint)
        Me.Name = "frmReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Viewer1 As SelvaNex.AceView.AceViewer
    Friend WithEvents cboZoom As System.Windows.Forms.ComboBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cboPage As System.Windows.Forms.ComboBox

End Class
