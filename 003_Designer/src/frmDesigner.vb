Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports System.IO
Imports SelvaNex.AceView
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Main window: owns the one Document1 shown in Viewer1 and handles every menu, list and viewer
''' event.
''' </summary>
Public Class frmDesigner
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Declared WithEvents so DrawPageBegin and DrawObjectBegin are handled below. The instance
    ''' is created in frmDesigner_Load.
    ''' </summary>
    Private WithEvents Document1 As SelvaNex.AceView.Document
    Const INCH As Integer = 100

    ''' <summary>
    ''' Affects only screen drawing; DrawPageBegin skips the grid when printing.
    ''' </summary>
    Private m_bShowGrid As Boolean = True
    ''' <summary>
    ''' Empty means untitled, and Save then falls back to Save As.
    ''' </summary>
    Private m_strReportFile As String = "" 'the report file name

    Const PROGRAM_NAME As String = "Fabrikam Report Designer" ' program name

    Const DOCUMENT_FILTER As String = "Script files (*.txt)|*.txt|AceView Document files (*.avd)|*.avd|All files (*.*)|*.*"
    Const IMAGE_FILTER As String = "All Picture Files (*.bmp;*.jpg;*.gif;*.wmf;*.emf) | *.bmp;*.jpg;*.gif;*.wmf;*.emf;|BMP Files (*.bmp) | *.bmp;|JPG Files (*.jpg) | *.jpg;|GIF Files (*.gif) | *.gif;|WMF Files (*.wmf) | *.wmf;|EMF Files (*.emf) | *.emf"

    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmDesigner)
    End Sub

    ''' <summary>
    ''' Removes the last path segment once, e.g. "a\b\bin" gives "a\b". The path needs at least
    ''' one directory separator, since Substring rejects a length of -1.
    ''' </summary>
    Private Function GetDesignerPath(ByVal path As String) As String
        For c As Integer = 1 To 1
            Dim i As Integer = path.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
            path = path.Substring(0, i)
        Next
        Return path
    End Function

    Private Sub frmDesigner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim msg As String = "This Report Designer is developed with AceView." + vbCrLf + vbCrLf
        msg += "Its source code is in the directory: " + vbCrLf + GetDesignerPath(Application.StartupPath) + "."
        MessageBox.Show(msg)

        lstObject.Items.Add("String")
        lstObject.Items.Add("Text")
        lstObject.Items.Add("Table")
        lstObject.Items.Add("Image")
        lstObject.Items.Add("Horz Line")
        lstObject.Items.Add("Vert Line")
        lstObject.Items.Add("Rectangle")
        lstObject.Items.Add("Ellipse")
        lstObject.Items.Add("Custom")
        lstObject.SetSelected(0, False)

        InitializeUI()

        Viewer1.HorzRulerVisible = True
        Viewer1.VertRulerVisible = True

        mnuViewRulers.Checked = Viewer1.HorzRulerVisible
        Viewer1.ObjectEdit = True
        Document1 = New SelvaNex.AceView.Document
        Viewer1.SetDocument(Document1)
        ' Storing page 0 right away creates it, as in mnuEditAddPage_Click, so the page list
        ' has an entry.
        Document1.PageIndex = 0
        Document1.StorePage()
        UpdatePageCombox(0)
        Viewer1.Preview()

        Me.WindowState = Windows.Forms.FormWindowState.Maximized

    End Sub

    Private Sub frmDesigner_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DoResize()
    End Sub

    Private Sub DoResize()
        Viewer1.Width = Me.Width - lstObject.Width - 20
        Viewer1.Height = Me.ClientSize.Height - 5
    End Sub

#Region " Drag/Drop "
    '///////////////////////////////////////////////////////////////////
    'Object Drag & Drop

    'Drag objects from the object list into the Viewer.
    'When dragging and dropping from a list of type's in lstObject:
    ' if the user starts a drag from this control, then the property of 
    ' the control inhibits normal select functioning.
    ' So when the user releases the left button, the drop operation is
    ' triggered.
    '///////////////////////////////////////////////////////////////////

    Private Sub lstObject_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstObject.MouseDown
        'Begin a drag-and-drop which requires disabling the control to prevent
        'the selection feature in the control to be triggered. 
        'This is a rare instance (actualy a bug !?!) where VB lets a disabled
        'control do its job in MouseDown but VB prevents the MouseDown 
        'event from bubbling up to the form level.
        'If you let the control be enabled, then the normal select
        'functionality of the control is triggered in the MouseDown event.  
        lstObject.Enabled = False
        Viewer1.StartDragDrop(Cursors.Cross)
        lstObject.Enabled = True
    End Sub

    Private Sub Viewer1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Viewer1.Load

    End Sub

    Private Sub Viewer1_DragDropMouseUp(ByVal insidePage As Boolean, ByVal xp As Double, ByVal yp As Double, ByVal xc As Double, ByVal yc As Double) Handles Viewer1.DragDropMouseUp
        'Create a new CObject based on information from the list control

        If Not insidePage Then
            Exit Sub
        End If

        Viewer1.SelectObject("")
        ' SelectedIndex is zero-based and Choose is one-based, hence the +1. The Choose
        ' arguments must stay in the same order as the items added in frmDesigner_Load.
        Dim nType As Integer = lstObject.SelectedIndex + 1

        'Map the item index + 1 to an object type
        nType = CInt(Choose(nType, CObject.Types.[String], CObject.Types.Text, CObject.Types.Table, CObject.Types.Image, CObject.Types.HorzLine, CObject.Types.VertLine, CObject.Types.Rectangle, CObject.Types.Ellipse, CObject.Types.Custom))
        ' The name is taken before the image dialog; if that dialog is cancelled, the name is
        ' simply not used.
        Dim strObjName As String = GetUniqueObjectName(Document1, nType)

        ' The default box is 100 by 100. Pictures use 200 by 200, ellipses 200 by 100, and
        ' lines set one side to 0.
        Dim w As Double = 100
        Dim h As Double = 100
        Dim strText As String = "", strKey As String = ""
        Dim strAttr As String = "FontSize=10; FontBold=0; PenColor=RGB(0,0,0)"

        Select Case nType
            Case CObject.Types.[String] : strText = "Your string here"
            Case CObject.Types.Text : strText = "Your text here"
            Case CObject.Types.Table
                strText = "Header1|Header2|Header3;col1|col2|col3"
                ' One width per column: three values for the three cells in each ;-separated
                ' row of strText.
                strKey = "TableFormat=100|200|100"
                ' This replaces the default font and pen attributes rather than adding to
                ' them.
                strAttr = "BorderOn=true"
            Case CObject.Types.Image
                w = 200 : h = 200
                ' Cancelling the file dialog leaves the page unchanged.
                Dim fname As String = GetFileFromDialog(IMAGE_FILTER, True)
                If fname = "" Then Exit Sub
                strText = "FileName=" + fname
            Case CObject.Types.HorzLine : h = 0
            Case CObject.Types.VertLine : w = 0
            Case CObject.Types.Ellipse : w = 200
        End Select

        'Add this object to the document
        Document1.AddObject(strObjName, nType, xp, yp, w, h, strText, strKey, strAttr)

        'Need Cursor.Wait here to force VB to clear the cursor when user releases mouse.
        Me.Cursor = Cursors.WaitCursor
        Viewer1.Preview()
        Viewer1.SelectObject(strObjName)
        Me.Cursor = Cursors.Default

    End Sub

#End Region

    ''' <summary>
    ''' Names are prefix + "Object" + number, e.g. tblObject4, and the prefix depends only on
    ''' the type.
    ''' </summary>
    Private Function GetUniqueObjectName(ByVal doc As SelvaNex.AceView.Document, ByVal nType As Integer) As String
        'Find an object name by returning an name of this form:
        'string object name: str< number >
        'text  object name: txt< number >
        'table object name: tbl< number >
        Dim strPrefix As String
        Select Case nType
            Case CObject.Types.[String] : strPrefix = "str"
            Case CObject.Types.Text : strPrefix = "txt"
            Case CObject.Types.Table : strPrefix = "tbl"
            Case CObject.Types.Image : strPrefix = "pic"
            Case CObject.Types.HorzLine : strPrefix = "hln"
            Case CObject.Types.VertLine : strPrefix = "vln"
            Case CObject.Types.Rectangle : strPrefix = "rct"
            Case CObject.Types.Ellipse : strPrefix = "elp"
            Case CObject.Types.Custom : strPrefix = "cus"
        End Select

        ' Start at count + 1 and step up until the name is free. Names can collide after
        ' deletes. For example, with strObject1 to strObject3 and strObject1 deleted, the
        ' count is 2 and strObject3 is taken, so strObject4 is returned.
        Dim nTotal As Integer = doc.GetObjectCount + 1
        Dim strName As String = strPrefix + "Object" + CStr(nTotal)

        While doc.GetObjectIndex(strName) <> -1
            nTotal = nTotal + 1
            strName = strPrefix + "Object" + CStr(nTotal)
        End While

        Return strName
    End Function
    '///////////////////////////////////////////////////////////////////
    'rendering
    '///////////////////////////////////////////////////////////////////
    Private Sub Document1_DrawPageBegin(ByVal g As Graphics, ByVal pageIndex As Integer, ByVal print As Boolean) Handles Document1.DrawPageBegin
        'Draw the design grid which is not printable
        If Not print And m_bShowGrid Then
            Dim grid As CObject 'This object will NOT be added to the document!
            ' Both layouts give square cells of 50 units, since 750 / 15 = 1000 / 20 = 50. The
            ' landscape call swaps the size and the cell counts together, so change them in
            ' pairs to keep cells square.
            If Document1.Orientation = PageOrientationEnum.Portrait Then
                'Must Use a temp name for the grid object: any name cannot exist in the doc
                'because the Document.GetObject() method will always fetch an object within
                'the doc.  We must pass a grid object to the Document.RenderObject method.
                grid = Document1.DrawGrid(0, 0, 750, 1000, "Name=DesignGrid;HorzCells=15;VertCells=20;PenStyle=2;Excluded=true")
            Else
                grid = Document1.DrawGrid(0, 0, 1000, 750, "Name=DesignGrid;HorzCells=20;VertCells=15;PenStyle=2;Excluded=true")
            End If
            Document1.RenderObject(g, grid)
        End If
    End Sub

    Private Sub Document1_DrawObjectBegin(ByVal g As Graphics, ByVal objectIndex As Integer, ByVal obj As Object, ByVal print As Boolean, ByRef cancel As Boolean) Handles Document1.DrawObjectBegin

        'Draw custom objects
        Dim o As CObject = CType(obj, CObject)
        ' Only Custom objects get extra drawing here, and cancel is left unchanged for every
        ' type.
        Dim nType As CObject.Types = CType(o.Type, CObject.Types)
        Dim w, h, x, y As Double
        Select Case nType
            Case CObject.Types.Custom
                x = o.X : y = o.Y : w = o.W : h = o.H
                Document1.DrawEllipse(g, x, y, w, h, "")
                ' The small circles use w / 10 for both width and height, so they stay round
                ' whatever h is. For an object at 0,0 sized 100 by 100, they sit at 25,35 and
                ' 75,35 and are 10 across, and the arc box is 15,20 sized 70 by 50.
                Document1.DrawEllipse(g, x + w / 4, y + 0.35 * h, w / 10, w / 10, "")
                Document1.DrawEllipse(g, x + 3 * w / 4, y + 0.35 * h, w / 10, w / 10, "")
                Document1.DrawArc(g, x + 0.15 * w, y + 0.2 * h, 0.7 * w, 0.5 * h, "StartAngle=45;SweepAngle=90")
        End Select
    End Sub
    '///////////////////////////////////////////////////////////////////
    'File Operations
    '///////////////////////////////////////////////////////////////////
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        ' Ask only when there is something to lose: at least one object or more than one page.
        ' An empty single page is cleared without asking.
        If Document1.GetObjectCount > 0 Or Document1.PageCount > 1 Then
            Dim res As DialogResult = MessageBox.Show("Save Changes?", "Save Changes?", System.Windows.Forms.MessageBoxButtons.YesNo)
            If res = System.Windows.Forms.DialogResult.Yes Then
                mnuFileSave_Click(Nothing, Nothing)
                ' Still untitled, the document was not saved (Save As cancelled), so it stays.
                If m_strReportFile = "" Then Exit Sub
            End If
        End If
        NewDocument()
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Dim fname As String = GetFileFromDialog(DOCUMENT_FILTER, True)
        If fname = "" Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        ' EndsWith here is case-sensitive, so only lowercase .txt and .avd names are loaded.
        ' Any other name leaves the document and file name as they were, though the view still
        ' returns to page 0.
        If fname.EndsWith(".txt") Then
            Document1.LoadScript(fname)
            UpdateFileName(fname)
        ElseIf fname.EndsWith(".avd") Then
            Document1.LoadDocument(fname)
            UpdateFileName(fname)
        End If

        Document1.PageIndex = 0
        UpdatePageCombox(0)
        Viewer1.Preview()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        If m_strReportFile <> "" Then
            SaveFile(m_strReportFile)
        Else
            'Save a report to another file
            mnuFileSaveAs_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        Dim filename As String = GetFileFromDialog(DOCUMENT_FILTER, False)
        If filename = "" Then Exit Sub
        SaveFile(filename)
    End Sub

    Private Sub SaveFile(ByVal filename As String)
        Me.Cursor = Cursors.WaitCursor

        ' StorePage is called before every save, print and page change, so the page in view is
        ' written into the document first.
        Document1.StorePage()

        If filename.EndsWith(".txt") Then
            Document1.SaveScript(filename)
            UpdateFileName(filename)
        ElseIf filename.EndsWith(".avd") Then
            Document1.SaveDocument(filename)
            UpdateFileName(filename)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub UpdateFileName(ByVal filename As String)
        m_strReportFile = filename
        Dim index As Integer = filename.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
        ' Takes the part after the last directory separator, e.g. "dir\report.avd" gives
        ' "report.avd". With no separator, LastIndexOf returns -1 and the whole name is kept.
        Dim strShortName As String = filename.Substring(index + 1, filename.Length - (index + 1))
        Me.Text = PROGRAM_NAME + " - " + strShortName
    End Sub

    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        Document1.StorePage()
        Dim startPage As Integer, endPage As Integer
        ' Both ends are inclusive, so every page from 0 to PageCount - 1 prints.
        startPage = 0 : endPage = Document1.PageCount - 1
        CPrint.PrintPages(Document1, startPage, endPage, True)
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        AppExit()
    End Sub

    '///////////////////////////////////////////////////////////////////
    'User Interface
    '///////////////////////////////////////////////////////////////////
    Public Function GetFileFromDialog(ByVal strFilter As String, ByVal bOpen As Boolean) As String
        Dim dlg As FileDialog
        If bOpen Then
            dlg = New OpenFileDialog()
        Else
            dlg = New SaveFileDialog()
        End If
        dlg.Filter = strFilter
        dlg.FilterIndex = 0
        dlg.RestoreDirectory = True
        If dlg.ShowDialog = DialogResult.OK Then Return dlg.FileName
        Return ""
    End Function

    ''' <summary>
    ''' Rebuilds the page list with one-based labels for zero-based pages. For example, three
    ''' pages show 1, 2 and 3 for indices 0 to 2. selectIndex must be below PageCount.
    ''' </summary>
    Private Sub UpdatePageCombox(ByVal selectIndex As Integer)
        cboPage.Items.Clear()
        cboPage.DropDownStyle = ComboBoxStyle.DropDownList
        Dim i As Integer
        For i = 0 To Document1.PageCount - 1
            cboPage.Items.Add(i + 1)
        Next
        If cboPage.Items.Count > 0 Then
            cboPage.SelectedIndex = selectIndex
        End If
    End Sub

    Private Sub NewDocument()
        Document1.Clear()
        Document1.PageIndex = 0
        Document1.StorePage()
        Viewer1.Preview()
        UpdatePageCombox(0)
        m_strReportFile = ""
        Me.Text = "Fabrikam Report Designer - [Untitled]"
    End Sub

    Private Sub InitializeUI()
        cboZoom.DropDownStyle = ComboBoxStyle.DropDownList
        cboZoom.Items.Clear()
        cboZoom.Items.Add("60")
        cboZoom.Items.Add("80")
        cboZoom.Items.Add("100")
        cboZoom.Items.Add("150")
        cboZoom.Items.Add("200")
        cboZoom.Items.Add("250")
        ' Index 2 is "100", the same zoom Viewer1 has from the designer.
        cboZoom.SelectedIndex = 2
    End Sub

    Private Sub cboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
        Dim strZoom As String = CStr(cboZoom.SelectedItem)
        Viewer1.Zoom = CDbl(strZoom)
        Viewer1.Preview()
    End Sub

    Private Sub cboPage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPage.SelectedIndexChanged
        ' Setting cboPage.SelectedIndex from code also raises this event. Returning when it
        ' already equals Document1.PageIndex keeps a refill of the list from storing and
        ' reloading a page, so callers set Document1.PageIndex before they call
        ' UpdatePageCombox.
        If cboPage.SelectedIndex = Document1.PageIndex Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        'Change pages in the viewer
        Document1.StorePage()
        Document1.PageIndex = cboPage.SelectedIndex
        Viewer1.Preview()

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuEditDeletePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDeletePage.Click
        If MsgBox("Do you want to delete the page?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' The page picked in cboPage is removed. Afterwards page 0 is shown, and removing the
        ' only page starts a new untitled document instead.
        Dim pg As Integer = cboPage.SelectedIndex
        Document1.RemovePage(pg)
        If Document1.PageCount = 0 Then
            NewDocument()
        Else
            ' PageIndex is set before the list is refilled so that
            ' cboPage_SelectedIndexChanged returns at once.
            Document1.PageIndex = 0
            UpdatePageCombox(0)
            Viewer1.Preview()
        End If
    End Sub


    Private Sub mnuEditAddPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditAddPage.Click
        Me.Cursor = Cursors.WaitCursor
        Document1.StorePage()
        ' PageCount is one past the last index, so with three pages (0 to 2) the new page gets
        ' index 3.
        Document1.PageIndex = Document1.PageCount
        Document1.StorePage() ' this step is necessary because the page will not be created unless the user draws on it
        UpdatePageCombox(Document1.PageIndex)
        Viewer1.Preview()
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub frmDesigner_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        AppExit()
    End Sub

    ''' <summary>
    ''' End stops the whole process at once, so code after an AppExit call never runs.
    ''' </summary>
    Private Sub AppExit()
        End
    End Sub


    '///////////////////////////////////////////////////////////////////////////
    'Editing
    '///////////////////////////////////////////////////////////////////////////

    Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
        Viewer1.SelectAll()
    End Sub

    Private Sub mnuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDelete.Click
        Dim selected() As String = Viewer1.GetSelectedObjects
        ' Does nothing when the selection is empty.
        If selected.Length > 0 Then
            'Prepare for updating the viewer
            Me.Cursor = Cursors.WaitCursor
            Viewer1.RemoveSelectedObjects()
            Viewer1.Preview()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click
        'Undo the last edit
        Me.Cursor = Cursors.WaitCursor
        Viewer1.Undo()
        Viewer1.UpdateRepaint()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        'Restore the objects on the clipboard to the viewer in the proper position

        'Prepare for updating the viewer
        Me.Cursor = Cursors.WaitCursor
        Viewer1.Paste(10)
        Viewer1.UpdateRepaint()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        'Copy the selected objects in some permanent place

        'Prepare for updating the viewer
        Me.Cursor = Cursors.WaitCursor
        Viewer1.CopySelectedObjects()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Dim strMsg As String = "Fabrikam Report Designer" + vbCrLf + vbCrLf
        strMsg += "Developed with AceView." + vbCrLf + vbCrLf
        strMsg += "Copyright (c) 2006, Fabrikam" + vbCrLf
        strMsg += "All Rights Reserved" + vbCrLf
        MsgBox(strMsg)
    End Sub

    '///////////////////////////////////////////////////////////////////
    'Format Operations
    '///////////////////////////////////////////////////////////////////

    Private Function TwoOrMoreObjectsSelected() As Boolean
        Dim names() As String = Viewer1.GetSelectedObjects
        If names.Length >= 2 Then Return True
        MsgBox("Select two or more objects first")
        Return False
    End Function

    ''' <summary>
    ''' Each align handler needs two or more selected objects and repaints only when its Align
    ''' call returns True.
    ''' </summary>
    Private Sub mnuFormatAlignLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignLeft.Click
        If Not TwoOrMoreObjectsSelected() Then Exit Sub

        If Viewer1.AlignLeft() Then
            Me.Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuFormatAlignCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignCenter.Click
        If Not TwoOrMoreObjectsSelected() Then Exit Sub

        If Viewer1.AlignCenter() Then
            Me.Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuFormatAlignRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignRight.Click
        If Not TwoOrMoreObjectsSelected() Then Exit Sub

        If Viewer1.AlignRight() Then
            Me.Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuFormatAlignTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignTop.Click
        If Not TwoOrMoreObjectsSelected() Then Exit Sub

        If Viewer1.AlignTop() Then
            Me.Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuFormatAlignMiddle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignMiddle.Click
        If Not TwoOrMoreObjectsSelected() Then Exit Sub

        If Viewer1.AlignMiddle() Then
            Me.Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuFormatAlignBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatAlignBottom.Click
        If Not TwoOrMoreObjectsSelected() Then Exit Sub

        If Viewer1.AlignBottom() Then
            Me.Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuFormatBringToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatBringToFront.Click
        Dim selected() As String = Viewer1.GetSelectedObjects()
        ' Works on exactly one selected object; with none or several selected, nothing
        ' happens.
        If selected.Length <> 1 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Viewer1.BringToFront(selected(0))
        Viewer1.Preview()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuFormatSendToBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatSendToBack.Click
        Dim selected() As String = Viewer1.GetSelectedObjects()
        If selected.Length <> 1 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Viewer1.SendToBack(selected(0))
        Viewer1.Preview()
        Me.Cursor = Cursors.Default
    End Sub

#Region " Mouse Events "
    Private Sub Viewer1_MouseEvent(ByVal sender As Object, ByVal mouseEventType As Integer, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Viewer1.MouseEvent

        Dim evt As SelvaNex.AceView.AceViewer.MouseEvents = CType(mouseEventType, SelvaNex.AceView.AceViewer.MouseEvents)
        Dim selected() As String
        Select Case evt
            Case SelvaNex.AceView.AceViewer.MouseEvents.DoubleClick
                selected = Viewer1.GetSelectedObjects
                ' The edit dialog opens only when exactly one object is selected.
                If selected.Length = 1 Then EditObject(selected(0))
        End Select

    End Sub

#End Region

    Private Sub EditObject(ByVal name As String)
        'Edit an object and update the viewer if changes were made

        Dim o As CObject = Document1.GetObject(name)

        'Display the current information in a dialog and allow the user to edit it
        Dim dlg As New frmEdit
        dlg.SetObject(o)
        dlg.ShowDialog(Me)

        If dlg.Dirty Then
            'Get the modified name and compare to the input name
            Dim strObjectName As String = dlg.txtName.Text
            ' When the new name already exists, the sub returns before UpdateObject, so the
            ' other changes made in the dialog are not applied either.
            If name <> strObjectName Then
                'If we come here then the user wants to update the name.
                'Note: the name must not already exist in the document.
                'Note: you must prevent a duplicate name.
                If Document1.ObjectExists(strObjectName) Then Exit Sub
                ' The name is changed on both the object and the document entry before
                ' UpdateObject is called with it.
                o.Name = strObjectName
                Document1.SetObjectName(name, strObjectName)
            End If

            Document1.UpdateObject(o)

            'Set properties of Viewer Control
            Viewer1.SelectObject("")
            Viewer1.SelectObject(strObjectName)
            Viewer1.UpdateRepaint()
        End If

    End Sub

    Private Sub mnuEditPasteClipboardImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPasteClipboardImage.Click
        'Create a CObject from the clipboard information

        'Get the image from the clipboard
        Dim data As IDataObject = Clipboard.GetDataObject()
        ' Only bitmap data is accepted; other content, or an empty clipboard (Nothing on Mono),
        ' gets the message below.
        If data IsNot Nothing AndAlso data.GetDataPresent(DataFormats.Bitmap) Then
            Dim BMP As Bitmap = CType(data.GetData(DataFormats.Bitmap), Bitmap)
            'Get the object name
            Dim strObj As String = GetUniqueObjectName(Document1, CObject.Types.Image)
            ' FileName is built from the object name; the image bytes are attached below
            ' through the Buffer property.
            Dim strText As String = "FileName=" + strObj + ".jpg"
            Dim obj As CObject = Document1.NewObject(strObj, CObject.Types.Image, 100, 100, 200, 100, strText, "", "")

            Dim ms As New MemoryStream
            BMP.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
            obj.SetMemProperty("Buffer", ms.GetBuffer())

            Document1.UpdateObject(obj)
            Document1.AddObject(obj)
            Viewer1.Preview()

            Viewer1.SelectObject(strObj)
        Else
            MsgBox("Could not retrieve image from the clipboard.")
        End If
    End Sub

    Private Sub mnuOptPageSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptPageSettings.Click

        Dim dlg As New frmOptions
        dlg.chkGrid.Checked = m_bShowGrid
        ' Sizes are shown divided by Document1.Unit and multiplied back on OK. If Unit were
        ' 100, a PageWidth of 850 would show as 8.5.
        dlg.txtPageWidth.Text = CStr(Document1.PageWidth / Document1.Unit)
        dlg.txtPageHeight.Text = CStr(Document1.PageHeight / Document1.Unit)
        If Viewer1.InchUnitRuler Then
            dlg.optInch.Checked = True
        Else
            dlg.optCM.Checked = True
        End If
        If Document1.Orientation = PageOrientationEnum.Portrait Then
            dlg.optPortrait.Checked = True
        Else
            dlg.optLandscape.Checked = True
        End If

        dlg.ShowDialog(Me)

        If dlg.Dirty Then
            ' CDbl throws InvalidCastException when the box holds text that is not a number.
            Document1.PageWidth = Document1.Unit * CDbl(dlg.txtPageWidth.Text)
            Document1.PageHeight = Document1.Unit * CDbl(dlg.txtPageHeight.Text)
            m_bShowGrid = dlg.chkGrid.Checked
            ' The inch or cm choice changes only the ruler; page sizes are still converted
            ' with Document1.Unit.
            Viewer1.InchUnitRuler = dlg.optInch.Checked
            If dlg.optPortrait.Checked Then
                Document1.Orientation = PageOrientationEnum.Portrait
            Else
                Document1.Orientation = PageOrientationEnum.Landscape
            End If
            Viewer1.Preview()
        End If

    End Sub

    Private Sub mnuViewRulers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRulers.Click
        ' The menu check drives both rulers, which always change together.
        mnuViewRulers.Checked = Not mnuViewRulers.Checked
        Dim b As Boolean = mnuViewRulers.Checked
        Viewer1.HorzRulerVisible = b
        Viewer1.VertRulerVisible = b
        Viewer1.Preview()
    End Sub

End Class
