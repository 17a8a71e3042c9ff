Partial Class Designer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cboPage As System.Windows.Forms.ComboBox
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents cboZoom As System.Windows.Forms.ComboBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents Viewer1 As SelvaNex.AceView.AceViewer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Viewer1 = New SelvaNex.AceView.AceViewer
        Me.pnlToolbar = New System.Windows.Forms.Panel
        Me.btnPrint = New System.Windows.Forms.Button
        Me.cboZoom = New System.Windows.Forms.ComboBox
        Me.label2 = New System.Windows.Forms.Label
        Me.cboPage = New System.Windows.Forms.ComboBox
        Me.label1 = New System.Windows.Forms.Label
        Me.pnlToolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'Viewer1
        '
        Me.Viewer1.AmbientColor = System.Drawing.Color.DarkGray
        Me.Viewer1.AmbientMarginHorz = 40
        Me.Viewer1.AmbientMarginVert = 40
        Me.Viewer1.HorzRulerVisible = False
        Me.Viewer1.InchUnitRuler = True
        Me.Viewer1.Location = New System.Drawing.Point(40, 40)
        Me.Viewer1.MouseScroll = True
        Me.Viewer1.Name = "Viewer1"
        Me.Viewer1.ObjectEdit = False
        Me.Viewer1.Size = New System.Drawing.Size(508, 292)
        Me.Viewer1.TabIndex = 0
        Me.Viewer1.VertRulerVisible = False
        Me.Viewer1.Zoom = 100
        '
        'pnlToolbar
        '
        Me.pnlToolbar.Controls.Add(Me.btnPrint)
        Me.pnlToolbar.Controls.Add(Me.cboZoom)
        Me.pnlToolbar.Controls.Add(Me.label2)
        Me.pnlToolbar.Controls.Add(Me.cboPage)
        Me.pnlToolbar.Controls.Add(Me.label1)
        Me.pnlToolbar.Location = New System.Drawing.Point(40, 12)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Size = New System.Drawing.Size(508, 24)
        Me.pnlToolbar.TabIndex = 8
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(212, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(52, 20)
        Me.btnPrint.TabIndex = 13
        Me.btnPrint.Text = "Print"
        '
        'cboZoom
        '
        Me.cboZoom.DropDownWidth = 48
        Me.cboZoom.Location = New System.Drawing.Point(144, 0)
        Me.cboZoom.Name = "cboZoom"
        Me.cboZoom.Size = New System.Drawing.Size(48, 21)
        Me.cboZoom.TabIndex = 11
        Me.cboZoom.Text = "cboZoom"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(112, 4)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(33, 16)
        Me.label2.TabIndex = 12
        Me.label2.Text = "Zoom"
        '
        'cboPage
        '
        Me.cboPage.DropDownWidth = 48
        Me.cboPage.Location = New System.Drawing.Point(44, 0)
        Me.cboPage.Name = "cboPage"
        Me.cboPage.Size = New System.Drawing.Size(48, 21)
        Me.cboPage.TabIndex = 10
        Me.cboPage.Text = "cboPage"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(4, 4)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(31, 16)
        Me.label1.TabIndex = 8
        Me.label1.Text = "Page"
        '
        'Designer
        '
        Me.Controls.Add(Me.pnlToolbar)
        Me.Controls.Add(Me.Viewer1)
        Me.Name = "Designer"
        Me.Size = New System.Drawing.Size(564, 340)
        Me.pnlToolbar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
