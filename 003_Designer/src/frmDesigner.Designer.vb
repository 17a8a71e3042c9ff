Partial Class frmDesigner
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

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
    Friend WithEvents mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilePrint As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditUndo As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDelete As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDeletePage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptPageSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cboPage As System.Windows.Forms.ComboBox
    Friend WithEvents cboZoom As System.Windows.Forms.ComboBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents lstObject As System.Windows.Forms.ListBox
    Friend WithEvents Viewer1 As SelvaNex.AceView.AceViewer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mnuEditAddPage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormatAlignLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormatAlignRight As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormatAlignTop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormatAlignBottom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormatAlignCenter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormatAlignMiddle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormatBringToFront As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormatSendToBack As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPasteClipboardImage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewRulers As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuFileNew = New System.Windows.Forms.MenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem()
        Me.menuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuFileSave = New System.Windows.Forms.MenuItem()
        Me.mnuFileSaveAs = New System.Windows.Forms.MenuItem()
        Me.menuItem7 = New System.Windows.Forms.MenuItem()
        Me.mnuFilePrint = New System.Windows.Forms.MenuItem()
        Me.menuItem9 = New System.Windows.Forms.MenuItem()
        Me.mnuFileExit = New System.Windows.Forms.MenuItem()
        Me.mnuEdit = New System.Windows.Forms.MenuItem()
        Me.mnuEditUndo = New System.Windows.Forms.MenuItem()
        Me.menuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuEditCopy = New System.Windows.Forms.MenuItem()
        Me.mnuEditPaste = New System.Windows.Forms.MenuItem()
        Me.mnuEditDelete = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuEditPasteClipboardImage = New System.Windows.Forms.MenuItem()
        Me.menuItem8 = New System.Windows.Forms.MenuItem()
        Me.mnuEditSelectAll = New System.Windows.Forms.MenuItem()
        Me.menuItem11 = New System.Windows.Forms.MenuItem()
        Me.mnuEditAddPage = New System.Windows.Forms.MenuItem()
        Me.mnuEditDeletePage = New System.Windows.Forms.MenuItem()
        Me.mnuView = New System.Windows.Forms.MenuItem()
        Me.mnuViewRulers = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuFormatAlignLeft = New System.Windows.Forms.MenuItem()
        Me.mnuFormatAlignCenter = New System.Windows.Forms.MenuItem()
        Me.mnuFormatAlignRight = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.mnuFormatAlignTop = New System.Windows.Forms.MenuItem()
        Me.mnuFormatAlignMiddle = New System.Windows.Forms.MenuItem()
        Me.mnuFormatAlignBottom = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuFormatBringToFront = New System.Windows.Forms.MenuItem()
        Me.mnuFormatSendToBack = New System.Windows.Forms.MenuItem()
        Me.mnuOptions = New System.Windows.Forms.MenuItem()
        Me.mnuOptPageSettings = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cboPage = New System.Windows.Forms.ComboBox()
        Me.cboZoom = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.lstObject = New System.Windows.Forms.ListBox()
        Me.Viewer1 = New SelvaNex.AceView.AceViewer()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.MenuItem1, Me.mnuOptions, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.menuItem4, Me.mnuFileSave, Me.mnuFileSaveAs, Me.menuItem7, Me.mnuFilePrint, Me.menuItem9, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Index = 0
        Me.mnuFileNew.Text = "&New"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = 1
        Me.mnuFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuFileOpen.Text = "&Open"
        '
        'menuItem4
        '
        Me.menuItem4.Index = 2
        Me.menuItem4.Text = "-"
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Index = 3
        Me.mnuFileSave.Text = "&Save"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Index = 4
        Me.mnuFileSaveAs.Text = "Save &As"
        '
        'menuItem7
        '
        Me.menuItem7.Index = 5
        Me.menuItem7.Text = "-"
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Index = 6
        Me.mnuFilePrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuFilePrint.Text = "&Print"
        '
        'menuItem9
        '
        Me.menuItem9.Index = 7
        Me.menuItem9.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 8
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditUndo, Me.menuItem3, Me.mnuEditCopy, Me.mnuEditPaste, Me.mnuEditDelete, Me.MenuItem5, Me.mnuEditPasteClipboardImage, Me.menuItem8, Me.mnuEditSelectAll, Me.menuItem11, Me.mnuEditAddPage, Me.mnuEditDeletePage})
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuEditUndo
        '
        Me.mnuEditUndo.Index = 0
        Me.mnuEditUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.mnuEditUndo.Text = "&Undo"
        '
        'menuItem3
        '
        Me.menuItem3.Index = 1
        Me.menuItem3.Text = "-"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Index = 2
        Me.mnuEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuEditCopy.Text = "&Copy"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Index = 3
        Me.mnuEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mnuEditPaste.Text = "&Paste"
        '
        'mnuEditDelete
        '
        Me.mnuEditDelete.Index = 4
        Me.mnuEditDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.mnuEditDelete.Text = "&Delete"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 5
        Me.MenuItem5.Text = "-"
        '
        'mnuEditPasteClipboardImage
        '
        Me.mnuEditPasteClipboardImage.Index = 6
        Me.mnuEditPasteClipboardImage.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.mnuEditPasteClipboardImage.Text = "Paste &Image from Clipboard"
        '
        'menuItem8
        '
        Me.menuItem8.Index = 7
        Me.menuItem8.Text = "-"
        '
        'mnuEditSelectAll
        '
        Me.mnuEditSelectAll.Index = 8
        Me.mnuEditSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mnuEditSelectAll.Text = "Select All"
        '
        'menuItem11
        '
        Me.menuItem11.Index = 9
        Me.menuItem11.Text = "-"
        '
        'mnuEditAddPage
        '
        Me.mnuEditAddPage.Index = 10
        Me.mnuEditAddPage.Text = "Add Page"
        '
        'mnuEditDeletePage
        '
        Me.mnuEditDeletePage.Index = 11
        Me.mnuEditDeletePage.Text = "De&lete Page"
        '
        'mnuView
        '
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewRulers})
        Me.mnuView.Text = "&View"
        '
        'mnuViewRulers
        '
        Me.mnuViewRulers.Index = 0
        Me.mnuViewRulers.Text = "&Rulers"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFormatAlignLeft, Me.mnuFormatAlignCenter, Me.mnuFormatAlignRight, Me.MenuItem13, Me.mnuFormatAlignTop, Me.mnuFormatAlignMiddle, Me.mnuFormatAlignBottom, Me.MenuItem2, Me.mnuFormatBringToFront, Me.mnuFormatSendToBack})
        Me.MenuItem1.Text = "For&mat"
        '
        'mnuFormatAlignLeft
        '
        Me.mnuFormatAlignLeft.Index = 0
        Me.mnuFormatAlignLeft.Text = "Align &Left"
        '
        'mnuFormatAlignCenter
        '
        Me.mnuFormatAlignCenter.Index = 1
        Me.mnuFormatAlignCenter.Text = "Align &Center"
        '
        'mnuFormatAlignRight
        '
        Me.mnuFormatAlignRight.Index = 2
        Me.mnuFormatAlignRight.Text = "Align &Right"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 3
        Me.MenuItem13.Text = "-"
        '
        'mnuFormatAlignTop
        '
        Me.mnuFormatAlignTop.Index = 4
        Me.mnuFormatAlignTop.Text = "Align &Top"
        '
        'mnuFormatAlignMiddle
        '
        Me.mnuFormatAlignMiddle.Index = 5
        Me.mnuFormatAlignMiddle.Text = "Align &Middle"
        '
        'mnuFormatAlignBottom
        '
        Me.mnuFormatAlignBottom.Index = 6
        Me.mnuFormatAlignBottom.Text = "Align &Bottom"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 7
        Me.MenuItem2.Text = "-"
        '
        'mnuFormatBringToFront
        '
        Me.mnuFormatBringToFront.Index = 8
        Me.mnuFormatBringToFront.Shortcut = System.Windows.Forms.Shortcut.CtrlJ
        Me.mnuFormatBringToFront.Text = "Bring to &Front"
        '
        'mnuFormatSendToBack
        '
        Me.mnuFormatSendToBack.Index = 9
        Me.mnuFormatSendToBack.Shortcut = System.Windows.Forms.Shortcut.CtrlK
        Me.mnuFormatSendToBack.Text = "&Send to Back"
        '
        'mnuOptions
        '
        Me.mnuOptions.Index = 4
        Me.mnuOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOptPageSettings})
        Me.mnuOptions.Text = "&Options"
        '
        'mnuOptPageSettings
        '
        Me.mnuOptPageSettings.Index = 0
        Me.mnuOptPageSettings.Text = "&Page Settings"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 5
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 0
        Me.mnuHelpAbout.Text = "&About Fabrikam Report Designer"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(0, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(31, 16)
        Me.label1.TabIndex = 5
        Me.label1.Text = "Page"
        '
        'cboPage
        '
        Me.cboPage.DropDownWidth = 48
        Me.cboPage.Location = New System.Drawing.Point(32, 8)
        Me.cboPage.Name = "cboPage"
        Me.cboPage.Size = New System.Drawing.Size(48, 21)
        Me.cboPage.TabIndex = 1
        Me.cboPage.Text = "cboPage"
        '
        'cboZoom
        '
        Me.cboZoom.DropDownWidth = 48
        Me.cboZoom.Location = New System.Drawing.Point(32, 32)
        Me.cboZoom.Name = "cboZoom"
        Me.cboZoom.Size = New System.Drawing.Size(48, 21)
        Me.cboZoom.TabIndex = 2
        Me.cboZoom.Text = "cboZoom"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(0, 32)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(33, 16)
        Me.label2.TabIndex = 6
        Me.label2.Text = "Zoom"
        '
        'lstObject
        '
        Me.lstObject.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.lstObject.Location = New System.Drawing.Point(0, 96)
        Me.lstObject.Name = "lstObject"
        Me.lstObject.Size = New System.Drawing.Size(80, 134)
        Me.lstObject.TabIndex = 3
        '
        'Viewer1
        '
        Me.Viewer1.AmbientColor = System.Drawing.Color.DarkGray
        Me.Viewer1.AmbientMarginHorz = 40
        Me.Viewer1.AmbientMarginVert = 40
        Me.Viewer1.HorzRulerVisible = False
        Me.Viewer1.InchUnitRuler = True
        Me.Viewer1.Location = New System.Drawing.Point(88, 0)
        Me.Viewer1.MouseScroll = True
        Me.Viewer1.Name = "Viewer1"
        Me.Viewer1.ObjectEdit = False
        Me.Viewer1.Size = New System.Drawing.Size(672, 472)
        Me.Viewer1.TabIndex = 0
        Me.Viewer1.VertRulerVisible = False
        Me.Viewer1.Zoom = 100
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(0, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 24)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Drag/Drop Objects:"
        '
        'frmDesigner
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 553)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Viewer1)
        Me.Controls.Add(Me.lstObject)
        Me.Controls.Add(Me.cboZoom)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cboPage)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmDesigner"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Designer"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
