' A Windows Forms shell for a report designer that hosts the Designer1 control beside a list of
' drawable object kinds. The menu handlers forward each command to Designer1. Dragging from the
' list starts a drop of the matching object type. The form's title and menu checkmarks are kept in
' step with the designer's state. Designer1 in turn reports file-name changes back through its
' OnUpdateFileName event.
Imports SelvaNex.AceView
Imports DesignWrapper

Partial Public Class frmDesigner

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private WithEvents Document1 As SelvaNex.AceView.Document

	Const PROGRAM_NAME As String = "Custom Report Designer"


	''' <summary>
	''' Sets up the object list and syncs the menus with the designer before the window is shown.
	''' </summary>
	Private Sub frmDesigner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim sMessage As String

		sMessage = "This Report Designer itself is developed with AceView."
		MessageBox.Show(sMessage)


		' The order of these items must match the argument order of Choose in lstObject_MouseDown,
		' because the list position alone picks the object type.
		lstObject.Items.Add("String")
		lstObject.Items.Add("Text")
		lstObject.Items.Add("Table")
		lstObject.Items.Add("Image")
		lstObject.Items.Add("Horz Line")
		lstObject.Items.Add("Vert Line")
		lstObject.Items.Add("Rectangle")
		lstObject.Items.Add("Ellipse")
		lstObject.Items.Add("Custom")

		' Clears any selection on the first item, so the list starts with nothing highlighted.
		lstObject.SetSelected(0, False)

		' The checkmarks are read from the designer rather than assumed, so the later toggle
		' handlers start from its real state.
		mnuViewToolbar.Checked = Designer1.TooolbarVisible
		mnuViewRulers.Checked = Designer1.RulerVisible

		Me.Text = PROGRAM_NAME
		' Maximizing changes the form's size, which raises Resize and lays out Designer1 through
		' DoResize.
		Me.WindowState = FormWindowState.Maximized

	End Sub

    Private Sub frmDesigner_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Call DoResize()
    End Sub

    ''' <summary>
    ''' Designer1 takes the width left over beside the list, less a 20-pixel margin. For example, a
    ''' form 1024 wide with a 150-wide list gives 1024 - 150 - 20 = 854. Its height follows the
    ''' client area less 5 pixels.
    ''' </summary>
    Private Sub DoResize()
        Designer1.Width = Me.Width - lstObject.Width - 20
        Designer1.Height = ClientSize.Height - 5
    End Sub

	Private Sub lstObject_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstObject.MouseDown
		' start dragging
		Dim Type As CObject.Types
		Dim Index As Integer

		lstObject.Enabled = False
		' Choose counts its choices from 1, while SelectedIndex counts from 0. For example,
		' "Table" at index 2 becomes 3 and picks CObject.Types.Table.
		Index = lstObject.SelectedIndex + 1

		Type = Choose(Index, _
			CObject.Types.[String], _
			CObject.Types.Text, _
			CObject.Types.Table, _
			CObject.Types.Image, _
			CObject.Types.HorzLine, _
			CObject.Types.VertLine, _
			CObject.Types.Rectangle, _
			CObject.Types.Ellipse, _
			CObject.Types.Custom)

		' The list stays disabled while this call runs and is enabled again only once
		' StartDragDrop returns.
		Designer1.StartDragDrop(Type)

		lstObject.Enabled = True

	End Sub

	''' <summary>
	''' This and the File, Edit, Format and Options handlers below do no work of their own. Each
	''' passes the command straight to Designer1.
	''' </summary>
	Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
		Call Designer1.FileNew()
	End Sub

	Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
		Call Designer1.FileOpen()
	End Sub

	Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
		Call Designer1.FileSave()
	End Sub

	Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
		Call Designer1.FileSaveAs()
	End Sub

	Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
		Call Designer1.FilePrint(True)
	End Sub

	Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
		Me.Close()
	End Sub

	Private Sub mnuEditDeletePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDeletePage.Click
		Call Designer1.EditDeletePage()
	End Sub

	Private Sub mnuEditAddPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditAddPage.Click
		Call Designer1.EditAddPage()
	End Sub

	Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
		Call Designer1.EditSelectAll()
	End Sub

	Private Sub mnuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDelete.Click
		Call Designer1.EditDelete()
	End Sub

	Private Sub mnuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click
		Call Designer1.EditUndo()
	End Sub

	Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
		Call Designer1.EditPaste()
	End Sub

	Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
		Call Designer1.EditCopy()
	End Sub

	''' <summary>
	''' Builds a multi-line text with a blank line after each heading and shows it in a plain
	''' message box.
	''' </summary>
	Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
		Dim MesgText As String

		MesgText = "Custom Report Designer" + vbCrLf + vbCrLf
		MesgText = MesgText + "Developed with AceView." + vbCrLf + vbCrLf
		MesgText = MesgText + "Copyright (c), Contoso" + vbCrLf
		MesgText = MesgText + "All Rights Reserved" + vbCrLf

		Call MsgBox(MesgText)

	End Sub

	Private Sub mnuFormatAlignLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignLeft.Click
		Call Designer1.FormatAlignLeft()
	End Sub

	Private Sub mnuFormatAlignCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignCenter.Click
		Call Designer1.FormatAlignCenter()
	End Sub

	Private Sub mnuFormatAlignRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignRight.Click
		Call Designer1.FormatAlignRight()
	End Sub

	Private Sub mnuFormatAlignTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignTop.Click
		Call Designer1.FormatAlignTop()
	End Sub

	Private Sub mnuFormatAlignMiddle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignMiddle.Click
		Call Designer1.FormatAlignMiddle()
	End Sub

	Private Sub mnuFormatAlignBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignBottom.Click
		Call Designer1.FormatAlignBottom()
	End Sub

	Private Sub mnuFormatBringToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatBringToFront.Click
		Call Designer1.FormatBringToFront()
	End Sub

	Private Sub mnuFormatSendToBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatSendToBack.Click
		Call Designer1.FormatSendToBack()
	End Sub

	Private Sub mnuEditPasteClipboardImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPasteClipboardImage.Click
		Call Designer1.EditPasteClipboardImage()
	End Sub

	Private Sub mnuOptPageSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptPageSettings.Click
		Call Designer1.OptPageSettings()
	End Sub

    ''' <summary>
    ''' The checkmark is flipped first, and the designer then copies it, so the menu and the
    ''' designer always agree. Rulers change only what is drawn, so UpdateView is enough here.
    ''' </summary>
    Private Sub mnuViewRulers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRulers.Click
        mnuViewRulers.Checked = Not mnuViewRulers.Checked
        Designer1.RulerVisible = mnuViewRulers.Checked
        Designer1.UpdateView()
    End Sub

    ''' <summary>
    ''' The toolbar case mirrors the rulers case but calls UpdateSize instead of UpdateView.
    ''' </summary>
    Private Sub mnuViewToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewToolbar.Click
        mnuViewToolbar.Checked = Not mnuViewToolbar.Checked
        Designer1.TooolbarVisible = mnuViewToolbar.Checked
        Designer1.UpdateSize()
    End Sub

    Private Sub Designer1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The title prefix repeats PROGRAM_NAME. For example, a file named report1 gives the title
    ''' "Custom Report Designer - report1".
    ''' </summary>
    Private Sub Designer1_OnUpdateFileName(ByRef filename As String) Handles Designer1.OnUpdateFileName
        Me.Text = "Custom Report Designer - " + filename
    End Sub
End Class
