' A Windows form that drives an AceView designer control to lay out a page as a bitmap, with a
' background image kept outside the document's editable objects. The background lives in
' m_wallpaperObj and is painted at the start of each page draw, beneath the document's own
' objects. Saving briefly adds it to the document under the name Wallpaper and removes it again
' afterwards. When a file is opened or saved, or the document draws an object with that name,
' m_wallpaperObj is taken from the document, and each finished page draw removes any Wallpaper
' object the document still holds.
Imports SelvaNex.AceView

Public Class frmBitmapDesigner

    Private Const PROGRAM_NAME = "Bitmap Designer"
    ''' <summary>
    ''' Each filter is a description and a pattern separated by a bar, and the first entry groups
    ''' every supported extension so one choice shows all picture files.
    ''' </summary>
    Private Const IMAGE_FILTER = "All Picture Files (*.bmp;*.jpg;*.gif;*.wmf;*.emf) | *.bmp;*.jpg;*.gif;*.wmf;*.emf;|BMP Files (*.bmp) | *.bmp;|JPG Files (*.jpg) | *.jpg;|GIF Files (*.gif) | *.gif;|WMF Files (*.wmf) | *.wmf;|EMF Files (*.emf) | *.emf"
    ''' <summary>
    ''' Name that marks the background object inside a saved file; AddWallpaperObject,
    ''' RemoveWallpaperObject, OnUpdateFileName and DrawObjectBegin all find it by this exact
    ''' string.
    ''' </summary>
    Private Const NAM_Wallpaper As String = "Wallpaper"

    ''' <summary>
    ''' Declared WithEvents so the Draw handlers below are hooked to whichever document is assigned
    ''' here.
    ''' </summary>
    Private WithEvents Document1 As SelvaNex.AceView.Document
    Private WithEvents Viewer1 As SelvaNex.AceView.AceViewer
    ''' <summary>
    ''' The background object, held outside the document between saves so it is drawn but not kept
    ''' as one of the page's objects; Nothing means the page has no background.
    ''' </summary>
    Dim m_wallpaperObj As CObject = Nothing

    Private Sub frmBitmapDesigner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MessageBox.Show("This Bitmap Designer itself is developed with AceView.")
        ' The wait cursor stays up through list filling and sample loading and is reset at the end
        ' of the method.
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        lstObject.Items.Add("String")
        lstObject.Items.Add("Text")
        lstObject.Items.Add("Table")
        lstObject.Items.Add("Image")
        lstObject.Items.Add("Horz Line")
        lstObject.Items.Add("Vert Line")
        lstObject.Items.Add("Rectangle")
        lstObject.Items.Add("Ellipse")
        lstObject.Items.Add("Custom")

        ' Leaves the first item unselected so the list starts with nothing chosen.
        lstObject.SetSelected(0, False)

        mnuViewToolbar.Checked = Designer1.TooolbarVisible
        mnuViewRulers.Checked = Designer1.RulerVisible

        Me.Text = PROGRAM_NAME
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

        ' Document1 and Viewer1 must be set before the check box and the sample load below, since
        ' both reach them.
        Document1 = Designer1.Document
        Viewer1 = Designer1.Viewer

        ' Setting Checked raises CheckedChanged if the value changes, and that handler calls
        ' Viewer1, so this must follow the assignment of Viewer1.
        chkEnableEdit.Checked = True
        lblEnableEdit.Visible = Not chkEnableEdit.Checked

        LoadSampleFile()

        Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub LoadSampleFile()
        ' Pixel mode is switched on before the script is read; btnBackground also switches it on
        ' before sizing the page from bitmap pixels.
        Document1.PixelMode = True
        ' The sample script is read from an images folder beside the startup folder, not from the
        ' startup folder itself.
        Dim fileName As String = Application.StartupPath + "\..\images\bitmap1.txt"
        Document1.LoadScript(fileName)
        Viewer1.Preview()
    End Sub

    Private Sub frmBitmapDesigner_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DoResize()
    End Sub

    Private Sub DoResize()
        ' The designer takes the form width less the list and a 20-unit margin; with a 1000-wide
        ' form and a 150-wide list it gets 830.
        Designer1.Width = Me.Width - lstObject.Width - 20
        Designer1.Height = Me.ClientSize.Height - 5
    End Sub

    Private Sub lstObject_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstObject.MouseDown
        ' The list is disabled while StartDragDrop runs and is enabled again once that call
        ' returns.
        lstObject.Enabled = False
        ' Choose is one-based, so SelectedIndex is shifted by one; selecting Table, at index 2,
        ' gives 3 and so CObject.Types.Table. With no selection the index is 0, Choose returns
        ' Nothing and objecttype becomes 0.
        Dim index As Double = lstObject.SelectedIndex + 1
        ' The order here must match the order of the items added in frmBitmapDesigner_Load.
        Dim objecttype As Integer = Choose(index, CObject.Types.[String], CObject.Types.Text, CObject.Types.Table, CObject.Types.Image, CObject.Types.HorzLine, CObject.Types.VertLine, CObject.Types.Rectangle, CObject.Types.Ellipse, CObject.Types.Custom)
        Designer1.StartDragDrop(objecttype)
        lstObject.Enabled = True
    End Sub

    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        Designer1.FileNew()
        ' A document New cleared (an empty single page) takes its background with it; New that
        ' was cancelled keeps both.
        If Document1.GetObjectCount() = 0 And Document1.PageCount = 1 Then
            m_wallpaperObj = Nothing
            Viewer1.Preview()
        End If
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Designer1.FileOpen()
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        ' The background is put into the document only for the length of the save, so the written
        ' file carries it as Wallpaper while the edited document does not.
        AddWallpaperObject()
        Designer1.FileSave()
        RemoveWallpaperObject()
    End Sub

    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        AddWallpaperObject()
        Designer1.FileSaveAs()
        RemoveWallpaperObject()
    End Sub

    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        Designer1.FilePrint(True)
    End Sub

    ''' <summary>
    ''' The Edit and Format handlers pass the command straight to the designer and keep no state on
    ''' the form.
    ''' </summary>
    Private Sub mnuEditDeletePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDeletePage.Click
        Designer1.EditDeletePage()
    End Sub

    Private Sub mnuEditAddPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditAddPage.Click
        Designer1.EditAddPage()
    End Sub

    Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
        Designer1.EditSelectAll()
    End Sub

    Private Sub mnuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDelete.Click
        Designer1.EditDelete()
    End Sub

    Private Sub mnuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click
        Designer1.EditUndo()
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Designer1.EditPaste()
    End Sub

    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        Designer1.EditCopy()
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Dim Msg As String
        Msg = "Bitmap Designer" + vbCrLf + vbCrLf
        Msg = Msg + "Developed with AceView." + vbCrLf + vbCrLf
        Msg = Msg + "Copyright (c), SelvaNex" + vbCrLf
        Msg = Msg + "All Rights Reserved" + vbCrLf
        MsgBox(Msg)
    End Sub

    Private Sub mnuFormatAlignLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignLeft.Click
        Designer1.FormatAlignLeft()
    End Sub

    Private Sub mnuFormatAlignCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignCenter.Click
        Designer1.FormatAlignCenter()
    End Sub

    Private Sub mnuFormatAlignRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignRight.Click
        Designer1.FormatAlignRight()
    End Sub

    Private Sub mnuFormatAlignTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignTop.Click
        Designer1.FormatAlignTop()
    End Sub

    Private Sub mnuFormatAlignMiddle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignMiddle.Click
        Designer1.FormatAlignMiddle()
    End Sub

    Private Sub mnuFormatAlignBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignBottom.Click
        Designer1.FormatAlignBottom()
    End Sub

    Private Sub mnuFormatBringToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatBringToFront.Click
        Designer1.FormatBringToFront()
    End Sub

    Private Sub mnuFormatSendToBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatSendToBack.Click
        Designer1.FormatSendToBack()
    End Sub

    Private Sub mnuEditPasteClipboardImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPasteClipboardImage.Click
        Designer1.EditPasteClipboardImage()
    End Sub

    Private Sub mnuOptPageSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptPageSettings.Click
        Designer1.OptPageSettings()
    End Sub

    Private Sub mnuViewRulers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRulers.Click
        ' The menu check is toggled first and then copied to the designer, so the check mark and
        ' the ruler setting stay in step.
        mnuViewRulers.Checked = Not mnuViewRulers.Checked
        Designer1.RulerVisible = mnuViewRulers.Checked
        Designer1.UpdateView()
    End Sub

    Private Sub mnuViewToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewToolbar.Click
        mnuViewToolbar.Checked = Not mnuViewToolbar.Checked
        ' Toolbar visibility changes the designer's layout, so this calls UpdateSize where the
        ' ruler toggle calls UpdateView.
        Designer1.TooolbarVisible = mnuViewToolbar.Checked
        Designer1.UpdateSize()
    End Sub

    Private Sub Designer1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Designer1_OnUpdateFileName(ByRef filename As String) Handles Designer1.OnUpdateFileName
        ' The title becomes the program name, a dash and the file name reported by the designer.
        Me.Text = PROGRAM_NAME + " - " + filename
        ' A file opened or saved: its own Wallpaper object, or none, is the background.
        m_wallpaperObj = Document1.GetObject(NAM_Wallpaper)
    End Sub

    Private Sub btnBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackground.Click
        ' An empty string means the dialog was cancelled, and the current document is left
        ' untouched.
        Dim fileName As String = GetFileFromDialog(IMAGE_FILTER, True)
        If fileName = "" Then
            Return
        End If
        Document1.PixelMode = True
        ' The existing page is cleared before the new background is set, so choosing a background
        ' starts a fresh page.
        Document1.Clear()
        ' Reads the designer's document again, so Document1 and its event handlers point at the
        ' document the designer now holds.
        Document1 = Designer1.Document

        ' The bitmap is opened only to read its size; the drawn image refers to the file through
        ' the FileName setting.
        Dim bmp As Bitmap = New Bitmap(fileName)
        Document1.PageIndex = 0
        ' The page takes the image's pixel size, so a 640 by 480 picture gives a 640 by 480 page.
        Document1.PageWidth = bmp.Width
        Document1.PageHeight = bmp.Height
        m_wallpaperObj = Document1.DrawImage(0, 0, bmp.Width, bmp.Height, "FileName=" + fileName, "")
        bmp.Dispose()
        ' The object was created in the document only to build it; removing it by name leaves
        ' m_wallpaperObj as the one reference, and DrawPageBegin paints it from there.
        Document1.RemoveObject(m_wallpaperObj.Name)

        ' The page is stored and then redrawn, and the redraw paints the new background.
        Document1.StorePage()
        Viewer1.Preview()
    End Sub

    Private Sub AddWallpaperObject()
        ' Skips the add when the document already holds a Wallpaper object, which avoids a
        ' duplicate, and when there is no background to add.
        If Not Document1.ObjectExists(NAM_Wallpaper) And Not m_wallpaperObj Is Nothing Then
            m_wallpaperObj.Name = NAM_Wallpaper
            Document1.AddObject(m_wallpaperObj)
            ' Sent to the back so the saved file draws the background behind every other object.
            Designer1.Viewer.SendToBack(NAM_Wallpaper)
        End If
    End Sub

    Private Sub RemoveWallpaperObject()
        ' Checked first so the call does nothing when no Wallpaper object is present.
        If Document1.ObjectExists(NAM_Wallpaper) Then
            Document1.RemoveObject(NAM_Wallpaper)
        End If
    End Sub

    Private Function GetFileFromDialog(ByVal strFilter As String, ByVal bOpen As Boolean) As String
        Dim Dlg As FileDialog
        If bOpen Then
            Dlg = New OpenFileDialog
        Else
            Dlg = New SaveFileDialog
        End If

        Dlg.Filter = strFilter
        Dlg.FilterIndex = 0
        ' RestoreDirectory puts the process's current directory back after the dialog closes.
        Dlg.RestoreDirectory = True
        If Dlg.ShowDialog() = DialogResult.OK Then
            GetFileFromDialog = Dlg.FileName
        Else
            GetFileFromDialog = ""
        End If

    End Function

    Private Sub Document1_DrawObjectBegin(ByVal g As System.Drawing.Graphics, ByVal objectIndex As Integer, ByVal obj As Object, ByVal print As Boolean, ByRef cancel As Boolean) Handles Document1.DrawObjectBegin
        ' When the document draws an object named Wallpaper, for instance one from a file just
        ' loaded, that object becomes the held background.
        Dim o As CObject = CType(obj, SelvaNex.AceView.CObject)
        If o.Name = NAM_Wallpaper Then
            m_wallpaperObj = o
        End If
    End Sub

    Private Sub Document1_DrawPageBegin(ByVal g As System.Drawing.Graphics, ByVal pageIndex As Integer, ByVal print As Boolean) Handles Document1.DrawPageBegin
        ' The background is painted before any object on the page, so every other object lands on
        ' top of it.
        If Not m_wallpaperObj Is Nothing Then
            Document1.RenderObject(g, m_wallpaperObj)
        End If
    End Sub

    Private Sub Document1_DrawPageEnd(ByVal g As System.Drawing.Graphics, ByVal pageIndex As Integer, ByVal print As Boolean) Handles Document1.DrawPageEnd
        ' After each page draw any Wallpaper object still in the document is taken out, leaving
        ' only the copy held in m_wallpaperObj.
        RemoveWallpaperObject()
    End Sub


    Private Sub chkEnableEdit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableEdit.CheckedChanged
        lblEnableEdit.Visible = Not chkEnableEdit.Checked
        ' Turning editing off also lets Viewer1_MouseEvent handle hover and click on objects.
        Viewer1.ObjectEdit = chkEnableEdit.Checked
        Viewer1.UpdateRepaint()
    End Sub

    Private Sub Viewer1_MouseEvent(ByVal sender As System.Object, ByVal mouseEventType As Integer, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Viewer1.MouseEvent
        ' While editing is on, mouse input is left to the viewer's own editing.
        If Viewer1.ObjectEdit Then Return
        Select Case mouseEventType
            Case AceViewer.MouseEvents.Move
                Dim index As Integer = Viewer1.GetObjectIndexFromPoint(e.X, e.Y)
                ' GetObjectIndexFromPoint gives a negative index when no object is under the
                ' pointer, so only a hit shows the hand cursor.
                If index >= 0 Then
                    sender.Cursor = Cursors.Hand
                Else
                    sender.Cursor = Cursors.Default
                End If
            Case AceViewer.MouseEvents.Click
                Dim index As Integer = Viewer1.GetObjectIndexFromPoint(e.X, e.Y)
                If index >= 0 Then
                    MsgBox("Click on object: " + Document1.GetObjectName(index))
                End If
        End Select

    End Sub

    Private Sub btnSaveBitmap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveBitmap.Click
        ' The bitmap's size argument is the page width, so the image comes out at the page's own
        ' pixel width.
        Dim bmp1 As System.Drawing.Bitmap = Document1.GetPageBitmap(CInt(Document1.PageWidth))

        Dim fileName As String = System.IO.Path.Combine(Application.StartupPath, "..", "bitmap1.bmp")
        ' The file sits in the folder above the startup path. Each save overwrites the same
        ' bitmap1.bmp. Bitmap.Save gets the name as it is, so it is built with the machine's
        ' directory separator.
        bmp1.Save(fileName, System.Drawing.Imaging.ImageFormat.Bmp)
        ' The bitmap is disposed right after writing, which frees its image resources before the
        ' message box appears.
        bmp1.Dispose()
        MsgBox("Bitmap saved to: " + fileName)
    End Sub

End Class
