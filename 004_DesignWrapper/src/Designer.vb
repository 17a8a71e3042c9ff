' Hosts a page-layout designer that pairs an AceView viewer with one document the form creates on
' load, and exposes file, page, print, clipboard and editing commands to a parent form's menu. New
' objects are placed by drag and drop: StartDragDrop records a type, and the drop handler builds
' default content for it and adds it at the drop point. The document's draw events paint a design
' grid on screen and draw custom objects. The document's current page has to be stored before
' switching, saving or printing, and the page combo box is rebuilt after any change in page count.
' The current file path is kept for FileSave, and its short name is reported through
' OnUpdateFileName.
Imports System.IO

Public Class Designer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Variables "

    Private Const INCH As Integer = 100
    ''' <summary>
    ''' When False, DrawPageBegin skips the design grid; OptPageSettings changes it.
    ''' </summary>
    Private m_bShowGrid As Boolean = True
    ''' <summary>
    ''' Declared WithEvents so DrawPageBegin and DrawObjectBegin receive this document's draw
    ''' events; it stays Nothing until Designer_Load runs.
    ''' </summary>
    Private WithEvents Document1 As SelvaNex.AceView.Document

    ''' <summary>
    ''' Full path of the current file; an empty string means untitled, which sends FileSave to the
    ''' Save As dialog and lets FileNew tell that a save was cancelled.
    ''' </summary>
    Private m_strReportFile As String = ""

    ''' <summary>
    ''' Raised by UpdateFileName with the name after the last directory separator, after each load
    ''' or save of a .txt or .avd file.
    ''' </summary>
    Public Event OnUpdateFileName(ByRef filename As String)

#End Region

#Region " Constants "

    Private Const DOCUMENT_FILTER As String = _
        "Script files (*.txt)|*.txt|" & _
        "AceView Document files (*.avd)|*.avd|" & _
        "All files (*.*)|*.*"

    Private Const IMAGE_FILTER As String = _
        "All Picture Files (*.bmp;*.jpg;*.gif;*.wmf;*.emf) | *.bmp;*.jpg;*.gif;*.wmf;*.emf;|" & _
        "BMP Files (*.bmp) | *.bmp;|" & _
        "JPG Files (*.jpg) | *.jpg;|" & _
        "GIF Files (*.gif) | *.gif;|" & _
        "WMF Files (*.wmf) | *.wmf;|" & _
        "EMF Files (*.emf) | *.emf"

#End Region

#Region " Constructor / Destructor "

    Private Sub pnlToolbar_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlToolbar.Paint

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Exposes the designer's viewer so a parent form can drive it directly.
    ''' </summary>
    Public ReadOnly Property Viewer() As SelvaNex.AceView.AceViewer
        Get
            Return Viewer1
        End Get
    End Property


    Public ReadOnly Property Document() As SelvaNex.AceView.Document
        Get
            Return Document1

        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub StartDragDrop(ByVal objectType As Integer)
        ' The viewer shows a cross cursor while dragging; the recorded type is read later by
        ' Viewer1_DragDropMouseUp, so this must run before a drop.
        Viewer1.StartDragDrop(Cursors.Cross)
        m_objectType = objectType
    End Sub

    Public Property TooolbarVisible() As Boolean
        Get
            Return Me.pnlToolbar.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.pnlToolbar.Visible = value
        End Set
    End Property

    Public Property RulerVisible() As Boolean
        Get
            ' Only the horizontal ruler is read, since the setter always keeps both rulers equal.
            Return Viewer1.HorzRulerVisible
        End Get
        Set(ByVal Value As Boolean)
            Viewer1.HorzRulerVisible = Value
            Viewer1.VertRulerVisible = Value
        End Set
    End Property

#End Region

#Region " Event Handlers "

    Private Sub Designer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The document and viewer are wired before the layout and zoom set-up, because setting the
        ' zoom selection triggers cboZoom_SelectedIndexChanged, which previews the viewer.
        Document1 = New SelvaNex.AceView.Document()
        Viewer1.SetDocument(Document1)

        UpdateSize()
        InitializeUI()
        Viewer1.HorzRulerVisible = True
        Viewer1.VertRulerVisible = True
        Viewer1.ObjectEdit = True


        ' Selecting page 0 and storing it gives a fresh form a stored first page, so the page
        ' combo has one entry to select.
        Document1.PageIndex = 0
        Document1.StorePage()
        UpdatePageCombox(0)
        Viewer1.Preview()

    End Sub

    ''' <summary>
    ''' Stacks the toolbar across the top at full width and gives the viewer the rest of the form; a
    ''' hidden toolbar gives the viewer the whole height starting at 0.
    ''' </summary>
    Public Sub UpdateSize()
        Dim w As Double = Me.Width
        Dim h As Double, toolbarHt As Double, baseTop As Double

        If Me.pnlToolbar.Visible Then
            pnlToolbar.Left = 0
            pnlToolbar.Top = 0
            pnlToolbar.Width = w
            toolbarHt = pnlToolbar.Height
            h = Me.Height - toolbarHt
            baseTop = toolbarHt

        Else
            h = Me.Height
            baseTop = 0
        End If

        Viewer1.Left = 0
        Viewer1.Top = baseTop
        Viewer1.Width = w
        Viewer1.Height = h

    End Sub

    Private Sub Designer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        UpdateSize()

    End Sub

#End Region

#Region " Viewer Event Handlers "

    Private Sub Viewer1_DragDropMouseUp(ByVal insidePage As Boolean, ByVal xp As Double, ByVal yp As Double, ByVal xc As Double, ByVal yc As Double) Handles Viewer1.DragDropMouseUp

        If (Not insidePage) Then
            'Do not add object if mouse up not in a page
            Return
        End If

        ' Clears the current selection so that only the new object ends up selected at the end.
        Viewer1.SelectObject("")

        ' Default 100 by 100 box; the cases below change it, so images get 200 by 200, horizontal
        ' lines zero height, vertical lines zero width and ellipses 200 wide.
        Dim w As Double = 100
        Dim h As Double = 100

        Dim parameters As String = ""
        Dim prop As String = ""
        ' Default style for every type except Table, which replaces it with a border setting.
        Dim style As String = "FontSize=10;FontBold=0;PenColor=RGB(0,0,0)"

        Dim objectType As Integer = m_objectType
        ' The name is chosen before the Select Case, so cancelling the image dialog just drops it
        ' unused.
        Dim name As String = GetUniqueObjectName(Document1, objectType)

        Select Case objectType
            Case SelvaNex.AceView.CObject.Types.[String]
                parameters = "Your string here"
            Case SelvaNex.AceView.CObject.Types.Text
                parameters = "Your text here"
            Case SelvaNex.AceView.CObject.Types.Table
                parameters = "Header1|Header2|Header3;col1|col2|col3"
                prop = "TableFormat=100|200|100"
                style = "BorderOn=true"
            Case SelvaNex.AceView.CObject.Types.Image
                w = 200
                h = 200

                Dim imageFile As String = GetFileFromDialog(IMAGE_FILTER, True)
                ' An empty path means the open dialog was cancelled, and nothing is added to the
                ' page.
                If (imageFile = "") Then
                    Return
                End If
                parameters = "FileName=" & imageFile
            Case SelvaNex.AceView.CObject.Types.HorzLine
                h = 0
            Case SelvaNex.AceView.CObject.Types.VertLine
                w = 0
            Case SelvaNex.AceView.CObject.Types.Ellipse
                w = 200
        End Select


        ' The drop point xp, yp in page coordinates becomes the new object's position.
        Document1.AddObject(name, objectType, xp, yp, w, h, parameters, prop, style)

        Cursor = Cursors.WaitCursor
        Viewer1.Preview()
        Viewer1.SelectObject(name)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds names like prefix, "Object", then a number, starting at the object count plus one and
    ''' counting up until GetObjectIndex returns -1. With 3 objects and "txtObject4" already used, a
    ''' Text object tries txtObject4 and then gets txtObject5. A type not listed leaves prefix
    ''' unset, and &amp; treats that as empty, so the name starts with "Object".
    ''' </summary>
    Private Function GetUniqueObjectName(ByVal doc As SelvaNex.AceView.Document, ByVal nType As Integer) As String
        Dim prefix As String

        Select Case nType
            Case SelvaNex.AceView.CObject.Types.[String]
                prefix = "str"
            Case SelvaNex.AceView.CObject.Types.Text
                prefix = "txt"
            Case SelvaNex.AceView.CObject.Types.Table
                prefix = "tbl"
            Case SelvaNex.AceView.CObject.Types.Image
                prefix = "pic"
            Case SelvaNex.AceView.CObject.Types.HorzLine
                prefix = "hln"
            Case SelvaNex.AceView.CObject.Types.VertLine
                prefix = "vln"
            Case SelvaNex.AceView.CObject.Types.Rectangle
                prefix = "rct"
            Case SelvaNex.AceView.CObject.Types.Ellipse
                prefix = "elp"
            Case SelvaNex.AceView.CObject.Types.Custom
                prefix = "cus"
        End Select

        Dim counter As Integer = doc.GetObjectCount() + 1
        Dim uniq As String = prefix & "Object" & CStr(counter)
        While doc.GetObjectIndex(uniq) <> -1
            counter = counter + 1
            uniq = prefix & "Object" & CStr(counter)
        End While
        Return uniq
    End Function

    ''' <summary>
    ''' Object type recorded by StartDragDrop and used by the next drop.
    ''' </summary>
    Private m_objectType As Integer


#End Region

#Region " Document Event Handlers "

    Private Sub Document1_DrawPageBegin(ByVal g As System.Drawing.Graphics, ByVal pageIndex As Integer, ByVal print As Boolean) Handles Document1.DrawPageBegin

        ' The grid is drawn only on screen, never when printing, and only while m_bShowGrid is
        ' set.
        If ((Not print) And m_bShowGrid) Then

            Dim gridObject As SelvaNex.AceView.CObject
            ' Portrait and landscape swap both the extent and the cell counts, so cells stay
            ' square: 750/15 and 1000/20 both give 50.
            If (Document1.Orientation = SelvaNex.AceView.PageOrientationEnum.Portrait) Then
                gridObject = Document1.DrawGrid(0, 0, 750, 1000, "Name=DesignGrid;HorzCells=15;VertCells=20;PenStyle=2;Excluded=true")
            Else
                gridObject = Document1.DrawGrid(0, 0, 1000, 750, "Name=DesignGrid;HorzCells=20;VertCells=15;PenStyle=2;Excluded=true")
            End If

            ' The grid object is rendered straight onto this page's Graphics and is not added to
            ' the document's object list.
            Document1.RenderObject(g, gridObject)
        End If

    End Sub

    ''' <summary>
    ''' Draws Custom objects as a face inside their box, taken from X, Y, W and H. For a 200 by 100
    ''' box at 0,0 the eyes are 20 by 20 at x 50 and x 150, y 35, and the mouth is a 90 degree arc
    ''' from 45 degrees inside a 140 by 50 box at 30,20. Other types are left untouched here.
    ''' </summary>
    Private Sub Document1_DrawObjectBegin(ByVal g As System.Drawing.Graphics, ByVal objectIndex As Integer, ByVal obj As Object, ByVal print As Boolean, ByRef cancel As Boolean) Handles Document1.DrawObjectBegin

        Dim _object As SelvaNex.AceView.CObject = CType(obj, SelvaNex.AceView.CObject)
        Dim [type] As SelvaNex.AceView.CObject.Types = CType(_object.Type, SelvaNex.AceView.CObject.Types)

        Select Case [type]
            Case SelvaNex.AceView.CObject.Types.Custom
                Dim x As Double, y As Double, w As Double, h As Double
                x = _object.X
                y = _object.Y
                w = _object.W
                h = _object.H

                Document1.DrawEllipse(g, x, y, w, h, "")             'draw face
                Document1.DrawEllipse(g, x + w / 4, y + 0.35 * h, _
                    (w / 10), (w / 10), "")  'draw left eye
                Document1.DrawEllipse(g, x + 3 * w / 4, y + 0.35 * h, _
                    (w / 10), (w / 10), "")   'draw right eye
                Document1.DrawArc(g, x + 0.15 * w, y + 0.2 * h, 0.7 * w, _
                    0.5 * h, "StartAngle=45;SweepAngle=90")

        End Select

    End Sub

#End Region

#Region " File Operations "

    Public Sub FileNew()
        ' Asks about saving only when the document has objects or more than one page; an empty
        ' single page is replaced without a prompt.
        If (Document1.GetObjectCount() > 0) Or (Document1.PageCount > 1) Then
            Dim sel As DialogResult
            sel = MessageBox.Show("Save Changes?", "Save Changes?", _
            MessageBoxButtons.YesNo)

            If (sel = DialogResult.Yes) Then
                FileSave()
                ' Still untitled, the document was not saved (Save As cancelled), so it stays.
                If (m_strReportFile = "") Then Return
            End If
        End If

        ' Reached after a No answer, after a save that set a file name, or when there was nothing
        ' to save.
        NewDocument()

    End Sub


    Public Sub FileOpen()
        ' An empty result means the open dialog was cancelled.
        Dim filename As String = GetFileFromDialog(DOCUMENT_FILTER, True)
        If (filename = "") Then
            Return
        End If

        Cursor = Cursors.WaitCursor

        ' Only .txt script files and .avd document files are loaded, and only they update the
        ' stored file name; other extensions leave the document as it was.
        If filename.EndsWith(".txt") Then
            Document1.LoadScript(filename)
            Me.UpdateFileName(filename)
        ElseIf filename.EndsWith(".avd") Then
            Document1.LoadDocument(filename)
            Me.UpdateFileName(filename)
        End If

        ' Each open shows page 1 and rebuilds the combo for the loaded page count.
        Document1.PageIndex = 0
        UpdatePageCombox(0)
        Viewer1.Preview()
        Cursor = Cursors.Default


    End Sub

    Public Sub FileSave()
        ' A file that already has a name is saved again in place; an untitled one goes through the
        ' Save As dialog.
        If Not m_strReportFile = "" Then
            SaveFile(m_strReportFile)
        Else
            FileSaveAs()
        End If
    End Sub

    Public Sub FileSaveAs()
        ' A cancelled dialog returns an empty string and leaves m_strReportFile unchanged, which
        ' is how FileNew tells that a save did not happen.
        Dim newFileName As String = GetFileFromDialog(DOCUMENT_FILTER, False)
        If (newFileName = "") Then
            Return
        End If

        SaveFile(newFileName)
    End Sub

    Public Sub SaveFile(ByVal filename As String)
        Cursor = Cursors.WaitCursor

        ' The current page is stored first, as before every page switch and print, so edits on the
        ' page being viewed go into the file.
        Document1.StorePage()
        ' The extension picks the format, .txt as a script and .avd as a document; a path with any
        ' other extension writes nothing and leaves the stored name unchanged.
        If filename.EndsWith(".txt") Then
            Document1.SaveScript(filename)
            Me.UpdateFileName(filename)
        ElseIf filename.EndsWith(".avd") Then
            Document1.SaveDocument(filename)
            Me.UpdateFileName(filename)

        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Keeps the full path for FileSave but reports only the part after the last directory
    ''' separator. "reports\a.avd" gives "a.avd", and a name without one is passed whole.
    ''' </summary>
    Private Sub UpdateFileName(ByVal filename As String)
        ' Kept before the short name is worked out, so FileSave reuses the whole path.
        m_strReportFile = filename
        Dim lastSlash As Integer = filename.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
        Dim shortName As String = filename.Substring(lastSlash + 1, filename.Length - _
        (lastSlash + 1))

        RaiseEvent OnUpdateFileName(shortName)

    End Sub


#End Region

#Region " Print "

    ''' <summary>
    ''' Prints every page from index 0 to PageCount - 1; printDialog is passed on to
    ''' CPrint.PrintPages.
    ''' </summary>
    Public Sub FilePrint(ByVal printDialog As Boolean)
        Document1.StorePage()
        Dim firstIndex As Integer = 0
        Dim lastIndex As Integer = Document1.PageCount - 1

        CPrint.PrintPages(Document1, firstIndex, lastIndex, printDialog)
    End Sub

#End Region

#Region " Helper Functions "

    ''' <summary>
    ''' Shows an open or save dialog with the given filter and returns the chosen path, or an empty
    ''' string when the user cancels, which every caller treats as a cancel.
    ''' </summary>
    Private Function GetFileFromDialog(ByVal strFilter As String, ByVal bOpen As Boolean) As String
        Dim dlg As FileDialog
        If (bOpen) Then
            dlg = New OpenFileDialog
        Else
            dlg = New SaveFileDialog
        End If

        dlg.Filter = strFilter
        dlg.FilterIndex = 0
        dlg.RestoreDirectory = True


        If (dlg.ShowDialog() = DialogResult.OK) Then
            Return dlg.FileName
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the page list with one-based labels, so page index i shows as i + 1. selectIndex
    ''' must be below PageCount. Setting SelectedIndex fires cboPage_SelectedIndexChanged, which
    ''' returns at once when it already matches PageIndex.
    ''' </summary>
    Private Sub UpdatePageCombox(ByVal selectIndex As Integer)
        cboPage.Items.Clear()
        cboPage.DropDownStyle = ComboBoxStyle.DropDownList
        Dim i As Integer
        For i = 0 To Document1.PageCount - 1
            cboPage.Items.Add(i + 1)
        Next

        If (cboPage.Items.Count > 0) Then
            cboPage.SelectedIndex = selectIndex
        End If
    End Sub

    ''' <summary>
    ''' Resets to a single stored empty page and clears the file name, so the next FileSave asks for
    ''' a name.
    ''' </summary>
    Private Sub NewDocument()
        Document1.Clear()
        Document1.PageIndex = 0
        Document1.StorePage()
        Viewer1.Preview()

        UpdatePageCombox(0)
        m_strReportFile = ""


    End Sub

#End Region

#Region " Zoom Control "

    Private Sub InitializeUI()
        cboZoom.DropDownStyle = ComboBoxStyle.DropDownList
        cboZoom.Items.Clear()
        ' Zoom choices are percentages held as strings and turned into numbers by
        ' cboZoom_SelectedIndexChanged.
        cboZoom.Items.Add("60")
        cboZoom.Items.Add("80")
        cboZoom.Items.Add("100")
        cboZoom.Items.Add("150")
        cboZoom.Items.Add("200")
        cboZoom.Items.Add("250")

        ' Index 2 is "100"; this selection fires the change handler, which sets the starting zoom
        ' and previews.
        cboZoom.SelectedIndex = 2

    End Sub


    Private Sub cboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
        Dim strZoom As String = CStr(cboZoom.SelectedItem)

        ' CDbl turns the selected string into a number, such as "150" into 150.
        Viewer1.Zoom = CDbl(strZoom)
        Viewer1.Preview()


    End Sub

#End Region

#Region " Page Control "

    Private Sub cboPage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPage.SelectedIndexChanged
        ' Ignores selections that match the current page, such as the ones UpdatePageCombox makes
        ' after loading or clearing, so the page is not stored again.
        If cboPage.SelectedIndex = Document1.PageIndex Then Return

        Cursor = Cursors.WaitCursor

        ' The page being left is stored before PageIndex moves, or its edits would not be kept.
        Document1.StorePage()
        Document1.PageIndex = cboPage.SelectedIndex
        Viewer1.Preview()
        Cursor = Cursors.Default

    End Sub

#End Region

#Region " Document Page Modification "

    'these methods are called from the menu in the parent form

    Public Sub EditDeletePage()
        ' Any answer other than No goes on to delete the page.
        If (MsgBox("Do you want to delete the page?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then Return

        ' The page removed is the one selected in the combo, which follows the viewed page.
        Dim index As Integer = cboPage.SelectedIndex
        Document1.RemovePage(index)

        ' Deleting the only page resets to a new empty document, which also clears the file name;
        ' otherwise page 1 is shown.
        If (Document1.PageCount = 0) Then
            NewDocument()
        Else
            Document1.PageIndex = 0


            UpdatePageCombox(0)
            Viewer1.Preview()
        End If
    End Sub

    Public Sub EditAddPage()
        Cursor = Cursors.WaitCursor

        ' Stores the current page, then moves to index PageCount and stores again to make a new
        ' last page. With 2 pages the index becomes 2, and once the store brings PageCount to 3
        ' the combo lists 1 to 3 and selects 3.
        Document1.StorePage()
        Document1.PageIndex = Document1.PageCount
        Document1.StorePage()
        UpdatePageCombox(Document1.PageIndex)
        Viewer1.Preview()
        Cursor = Cursors.Default

    End Sub

#End Region

#Region " Document Object Editing "

    'these methods are called from the menu in the parent form

    Public Sub EditSelectAll()
        Viewer1.SelectAll()

    End Sub

    Public Sub EditDelete()
        ' Only acts when something is selected; with nothing selected, neither the cursor nor the
        ' preview changes.
        Dim selected() As String = Me.Viewer1.GetSelectedObjects()
        If (selected.Length > 0) Then
            Cursor = Cursors.WaitCursor
            Viewer1.RemoveSelectedObjects()
            Viewer1.Preview()
            Cursor = Cursors.Default
        End If
    End Sub

    Public Sub EditUndo()
        Cursor = Cursors.WaitCursor
        Viewer1.Undo()
        Viewer1.UpdateRepaint()
        Cursor = Cursors.Default
    End Sub

    Public Sub EditPaste()
        Cursor = Cursors.WaitCursor
        Viewer1.Paste(10)
        Viewer1.UpdateRepaint()
        Cursor = Cursors.Default
    End Sub

    Public Sub EditCopy()
        Cursor = Cursors.WaitCursor
        Viewer1.CopySelectedObjects()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Guard shared by the six Align commands; it shows a message and returns False when fewer than
    ''' two objects are selected.
    ''' </summary>
    Private Function TwoOrMoreObjectsSelected() As Boolean

        Dim selected() As String = Viewer1.GetSelectedObjects()

        If (selected.Length >= 2) Then Return True

        MsgBox("Select two or more objects first")
        Return False

    End Function

    Public Sub FormatAlignLeft()
        If (Not TwoOrMoreObjectsSelected()) Then Return

        ' Repaints only when AlignLeft returns True; the same pattern is used by each Align
        ' command below.
        If Viewer1.AlignLeft() Then
            Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Cursor = Cursors.Default

        End If

    End Sub

    Public Sub FormatAlignCenter()

        If (Not TwoOrMoreObjectsSelected()) Then Return

        If Viewer1.AlignCenter() Then
            Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Cursor = Cursors.Default

        End If

    End Sub

    Public Sub FormatAlignRight()

        If (Not TwoOrMoreObjectsSelected()) Then Return

        If Viewer1.AlignRight() Then
            Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Cursor = Cursors.Default

        End If

    End Sub

    Public Sub FormatAlignTop()

        If (Not TwoOrMoreObjectsSelected()) Then Return

        If Viewer1.AlignTop() Then
            Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Cursor = Cursors.Default

        End If

    End Sub

    Public Sub FormatAlignMiddle()

        If (Not TwoOrMoreObjectsSelected()) Then Return

        If Viewer1.AlignMiddle() Then
            Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Cursor = Cursors.Default

        End If

    End Sub

    Public Sub FormatAlignBottom()

        If (Not TwoOrMoreObjectsSelected()) Then Return

        If Viewer1.AlignBottom() Then
            Cursor = Cursors.WaitCursor
            Viewer1.UpdateRepaint()
            Cursor = Cursors.Default

        End If

    End Sub

    Public Sub FormatBringToFront()
        Dim selected() As String = Viewer1.GetSelectedObjects()
        ' Z-order changes need exactly one selected object; none or several makes this a no-op, as
        ' in FormatSendToBack.
        If (selected.Length <> 1) Then Return

        Cursor = Cursors.WaitCursor
        Viewer1.BringToFront(selected(0))
        Viewer1.Preview()
        Cursor = Cursors.Default
    End Sub

    Public Sub FormatSendToBack()
        Dim selected() As String = Viewer1.GetSelectedObjects()
        If (selected.Length <> 1) Then Return

        Cursor = Cursors.WaitCursor
        Viewer1.SendToBack(selected(0))
        Viewer1.Preview()
        Cursor = Cursors.Default

    End Sub

    Private Sub Viewer1_MouseEvent(ByVal sender As Object, ByVal mouseEventType As Integer, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Viewer1.MouseEvent

        Select Case CType(mouseEventType, SelvaNex.AceView.AceViewer.MouseEvents)

            'Bring up Edit dialog on DoubleClick
            Case SelvaNex.AceView.AceViewer.MouseEvents.DoubleClick

                ' A double-click opens the edit dialog only when exactly one object is selected.
                Dim selected() As String = Viewer1.GetSelectedObjects()
                If (selected.Length <> 1) Then Return
                EditObject(selected(0))

        End Select

    End Sub

    ''' <summary>
    ''' Shows frmEdit for the named object and applies its changes only when the dialog reports
    ''' Dirty.
    ''' </summary>
    Private Sub EditObject(ByVal name As String)
        Dim _object As SelvaNex.AceView.CObject
        _object = Document1.GetObject(name)

        Dim dlg As New frmEdit
        dlg.SetObject(_object)
        dlg.ShowDialog(Me)

        If dlg.Dirty Then
            Dim newname As String = dlg.txtName.Text
            If Not name = newname Then
                ' If the new name is already used, the method returns before UpdateObject, so none
                ' of the dialog's changes are applied.
                If (Document1.ObjectExists(newname)) Then Return
                ' The name is set on the object and also renamed in the document, so both hold
                ' newname before UpdateObject.
                _object.Name = newname
                Document1.SetObjectName(name, newname)

            End If
            Document1.UpdateObject(_object)


            'hide and show to force repaint
            Viewer1.SelectObject("")
            ' Selects by newname, which is the old name when no rename happened, so the edited
            ' object stays selected.
            Viewer1.SelectObject(newname)

            'force repaint
            Viewer1.UpdateRepaint()

        End If
    End Sub


#End Region

#Region " Clipboard Methods "

    Public Sub EditPasteClipboardImage()

        Dim idata As IDataObject = Clipboard.GetDataObject()
        ' Only bitmap clipboard data is accepted; anything else shows the message below.
        If (idata IsNot Nothing AndAlso idata.GetDataPresent(DataFormats.Bitmap)) Then

            Dim bmp As Bitmap = CType(idata.GetData(DataFormats.Bitmap), Bitmap)
            Dim name As String = GetUniqueObjectName(Document1, SelvaNex.AceView.CObject.Types.Image)
            ' The FileName parameter is built from the generated name and is not read from disk;
            ' the image data is supplied through the Buffer property below.
            Dim parameters As String = "FileName=" & name & ".jpg"

            ' Placed at 100,100 with a 200 by 100 size, whatever the bitmap's own dimensions.
            Dim _object As SelvaNex.AceView.CObject = Document1.NewObject(name, SelvaNex.AceView.CObject.Types.Image, 100, 100, 200, 100, parameters, "", "")

            Dim memStream As New MemoryStream()
            ' The bitmap is encoded as JPEG into memory, and the stream's buffer becomes the
            ' object's Buffer property.
            bmp.Save(memStream, System.Drawing.Imaging.ImageFormat.Jpeg)
            _object.SetMemProperty("Buffer", memStream.GetBuffer())
            Document1.UpdateObject(_object)

            Document1.AddObject(_object)
            Viewer1.Preview()
            Viewer1.SelectObject(name)
        Else

            MsgBox("Could not retrieve image from the clipboard.")

        End If
    End Sub


#End Region

#Region " Options Dialog "

    Public Sub OptPageSettings()
        Dim dlg As New frmOptions

        dlg.chkGrid.Checked = m_bShowGrid
        ' Page sizes are shown in document units by dividing by Unit and multiplied back on
        ' return, so a Unit of 100 with a PageWidth of 850 shows 8.5.
        dlg.txtPageWidth.Text = CStr(Document1.PageWidth / Document1.Unit)
        dlg.txtPageHeight.Text = CStr(Document1.PageHeight / Document1.Unit)
        If (Viewer1.InchUnitRuler) Then
            dlg.optInch.Checked = True
        Else
            dlg.optCM.Checked = True

        End If
        If Document1.Orientation = SelvaNex.AceView.PageOrientationEnum.Portrait Then
            dlg.optPortrait.Checked = True
        Else
            dlg.optLandscape.Checked = True
        End If

        dlg.ShowDialog(Me)

        If (dlg.Dirty) Then
            ' CDbl throws if the width or height text is not a number.
            Document1.PageWidth = (Document1.Unit * CDbl(dlg.txtPageWidth.Text))

            Document1.PageHeight = (Document1.Unit * CDbl(dlg.txtPageHeight.Text))

            m_bShowGrid = dlg.chkGrid.Checked
            ' Only the ruler's unit follows the Inch option; the page sizes are still read through
            ' Document1.Unit.
            Viewer1.InchUnitRuler = dlg.optInch.Checked

            If (dlg.optPortrait.Checked) Then

                Document1.Orientation = SelvaNex.AceView.PageOrientationEnum.Portrait
            Else
                Document1.Orientation = SelvaNex.AceView.PageOrientationEnum.Landscape

            End If


            ' A single preview shows the new size, grid and orientation together.
            Viewer1.Preview()

        End If


    End Sub

    ''' <summary>
    ''' Lets the parent form refresh the view after changing the document or viewer directly.
    ''' </summary>
    Public Sub UpdateView()
        Viewer1.Preview()
    End Sub

#End Region

    Private Sub Viewer1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Viewer1.Load

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Prints all pages and asks FilePrint to show a print dialog.
        FilePrint(True)
    End Sub
End Class
