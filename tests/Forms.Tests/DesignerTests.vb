''' <summary>
''' The report designers: the Designer program's window (003) and the Demo's samples 03 and 04,
''' which host DesignWrapper's Designer control. Each job goes through the window's own
''' handlers, as a person's clicks reach them; the modal dialogs they open are answered from a
''' queue of replies, as a person would answer them.
''' </summary>
Public Class DesignerTests

    ''' <summary>
    ''' Types name into a file dialog's file-name box and presses its Open or Save button.
    ''' </summary>
    Private Shared Function FileName(ByVal name As String) As Action(Of Form)
        Return Sub(o)
                   For Each c As Control In o.Controls
                       Dim box As ComboBox = TryCast(c, ComboBox)
                       If box IsNot Nothing AndAlso box.DropDownStyle = ComboBoxStyle.DropDown Then box.Text = name
                   Next
                   CType(o.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Presses the dialog's button captioned text, e.g. "No" in "Save Changes?".
    ''' </summary>
    Private Shared Function Press(ByVal text As String) As Action(Of Form)
        Return Sub(o)
                   For Each c As Control In o.Controls
                       If c.Text.Replace("&", "") = text Then CType(c, Button).PerformClick()
                   Next
               End Sub
    End Function

    ''' <summary>
    ''' Raises a mouse event on c at client point x, y, as the window system does.
    ''' </summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal x As Double, ByVal y As Double)
        Dim handler As Reflection.MethodInfo = GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        handler.Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, CInt(x), CInt(y), 0)})
    End Sub

    ''' <summary>
    ''' Raises a mouse event on the viewer's page at page point x, y.
    ''' </summary>
    Private Shared Sub OnPage(ByVal viewer As AceViewer, ByVal name As String, ByVal x As Double, ByVal y As Double)
        Dim xc, yc As Double
        viewer.PageToClient(x, y, xc, yc)
        Raise(CType(viewer.GetObject("PreviewPage"), Control), name, xc, yc)
    End Sub

    Private Shared Function Data(ByVal name As String) As String
        Return IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", name))
    End Function

    ''' <summary>
    ''' Drags each of the nine list items onto the page, one under the other: the list's mouse
    ''' down starts the drag and the page's mouse up drops. Image asks for graph09.bmp (200 x
    ''' 150, kept in proportion); Custom is drawn as a face by the DrawObjectBegin handler.
    ''' </summary>
    Private Shared Sub DropEachKind(ByVal lst As ListBox, ByVal viewer As AceViewer)
        Dim doc As Document = viewer.GetDocument()
        Dim kinds() As CObject.Types = {CObject.Types.String, CObject.Types.Text, CObject.Types.Table, CObject.Types.Image, CObject.Types.HorzLine, CObject.Types.VertLine, CObject.Types.Rectangle, CObject.Types.Ellipse, CObject.Types.Custom}
        Dim prefixes() As String = {"str", "txt", "tbl", "pic", "hln", "vln", "rct", "elp", "cus"}
        For i As Integer = 0 To 8
            If kinds(i) = CObject.Types.Image Then Replies.Enqueue(FileName(Data("graph09.bmp")))
            Dim item As Rectangle = lst.GetItemRectangle(i)
            lst.SelectedIndex = i
            Raise(lst, "OnMouseDown", item.X + 5, item.Y + item.Height / 2)
            OnPage(viewer, "OnMouseUp", 100, 25 + 100 * i)
            Assert.Equal(i + 1, doc.GetObjectCount())
            Dim o As CObject = doc.GetObject(i)
            Assert.Equal(kinds(i), CType(o.Type, CObject.Types))
            Assert.Equal(prefixes(i) & "Object" & (i + 1), o.Name)
            Assert.Equal(100, o.X, 6)
            Assert.Equal(25 + 100 * i, o.Y, 6)
            Assert.Equal({o.Name}, viewer.GetSelectedObjects())
        Next
        Assert.Equal(150, doc.GetObject(3).H, 6)

        ' The face's left eye: ink within a pixel of its rim's leftmost point.
        Dim face As CObject = doc.GetObject(8)
        Dim bmp As Bitmap = doc.GetPreviewBitmap(100)
        Dim xc, yc As Double, inked As Boolean = False
        doc.PageToClient(100, face.X + face.W / 4, face.Y + 0.35 * face.H + face.W / 20, xc, yc)
        For x As Integer = CInt(xc) - 1 To CInt(xc) + 1
            For y As Integer = CInt(yc) - 1 To CInt(yc) + 1
                inked = inked OrElse bmp.GetPixel(x, y).GetBrightness() < 0.5
            Next
        Next
        Assert.True(inked)
    End Sub

    <Fact>
    Public Sub DesignerProgramDropsEachKindWhereDropped()
        WithForm(Of Global.Designer.frmDesigner)(Sub(f) DropEachKind(f.lstObject, f.Viewer1))
    End Sub

    <Fact>
    Public Sub CustomReportDesignerDropsEachKindWhereDropped()
        WithForm(Of Demo.frmDesigner)(Sub(f) DropEachKind(f.lstObject, f.Designer1.Viewer))
    End Sub

    ''' <summary>
    ''' A double click on the selected object opens frmEdit; its OK applies the name, position,
    ''' data, format and attributes typed there. A position that is not a number is refused
    ''' with a message, the dialog open; Cancel then leaves the object as it was.
    ''' </summary>
    Private Shared Sub EditByDoubleClick(ByVal viewer As AceViewer)
        Dim doc As Document = viewer.GetDocument()
        Dim s As CObject = doc.AddObject("strObject1", CObject.Types.String, 100, 100, 100, 100, "Your string here", "", "FontSize=10")
        viewer.Preview()
        viewer.SelectObject("strObject1")
        Dim told As Boolean = False
        ' The presses are posted, so that the message they bring is answered like any dialog.
        Replies.Enqueue(Sub(o)
                            o.Controls("txtX").Text = "150"
                            o.Controls("txtY").Text = "top"
                            o.BeginInvoke(New Action(Sub()
                                                         CType(o.Controls("btnOK"), Button).PerformClick()
                                                         CType(o.Controls("btnCancel"), Button).PerformClick()
                                                     End Sub))
                        End Sub)
        Replies.Enqueue(Sub(o)
                            told = True
                            o.Close()
                        End Sub)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(viewer.GetObject("PreviewPage"), New Object() {EventArgs.Empty})
        Assert.True(told)
        Assert.Equal({100.0, 100.0}, {s.X, s.Y})

        Replies.Enqueue(Sub(o)
                            o.Controls("txtName").Text = "title"
                            o.Controls("txtX").Text = "150"
                            o.Controls("txtY").Text = "200"
                            o.Controls("txtData").Text = "Sales"
                            o.Controls("txtFormat").Text = "x"
                            o.Controls("txtAttributes").Text = "FontSize=20"
                            CType(o.Controls("btnOK"), Button).PerformClick()
                        End Sub)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(viewer.GetObject("PreviewPage"), New Object() {EventArgs.Empty})
        Dim t As CObject = doc.GetObject("title")
        Assert.Equal(1, doc.GetObjectCount())
        Assert.Equal({150.0, 200.0}, {t.X, t.Y})
        Assert.Equal({"title", "Sales", "x"}, {t.Name, t.Data, t.Format})
        Assert.Equal(20, CDbl(t.GetProperty("FontSize")), 6)
        Assert.Equal({"title"}, viewer.GetSelectedObjects())
    End Sub

    <Fact>
    Public Sub DesignerProgramEditsByDoubleClick()
        WithForm(Of Global.Designer.frmDesigner)(Sub(f) EditByDoubleClick(f.Viewer1))
    End Sub

    <Fact>
    Public Sub CustomReportDesignerEditsByDoubleClick()
        WithForm(Of Demo.frmDesigner)(Sub(f) EditByDoubleClick(f.Designer1.Viewer))
    End Sub

    ''' <summary>
    ''' Picks the window's menu item name, as a person's click does.
    ''' </summary>
    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        Dim item As Reflection.PropertyInfo = f.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        CType(item.GetValue(f), MenuItem).PerformClick()
    End Sub

    ''' <summary>
    ''' The six aligns move a to b, picked last, along one axis each; then a goes to the front
    ''' and to the back.
    ''' </summary>
    Private Shared Sub AlignAndRestack(ByVal f As Form, ByVal viewer As AceViewer)
        Dim doc As Document = viewer.GetDocument()
        Dim a As CObject = doc.AddObject("a", CObject.Types.Rectangle, 100, 100, 100, 50, "", "", "")
        Dim b As CObject = doc.AddObject("b", CObject.Types.Ellipse, 300, 300, 200, 100, "", "", "")
        viewer.Preview()
        viewer.SelectObject("a")
        viewer.SelectObject("b")
        Dim aligns() As String = {"Left", "Center", "Right", "Top", "Bottom", "Middle"}
        Dim expected() As Double = {300, 350, 400, 300, 350, 325}
        For i As Integer = 0 To 5
            Click(f, "mnuFormatAlign" & aligns(i))
            Assert.Equal(expected(i), If(i < 3, a.X, a.Y), 6)
        Next
        Assert.Equal({300.0, 300.0}, {b.X, b.Y})

        viewer.SelectObject("")
        viewer.SelectObject("a")
        Click(f, "mnuFormatBringToFront")
        Assert.Equal(1, doc.GetObjectIndex("a"))
        viewer.SelectObject("a")
        Click(f, "mnuFormatSendToBack")
        Assert.Equal(0, doc.GetObjectIndex("a"))
    End Sub

    <Fact>
    Public Sub DesignerProgramAlignsAndRestacks()
        WithForm(Of Global.Designer.frmDesigner)(Sub(f) AlignAndRestack(f, f.Viewer1))
    End Sub

    <Fact>
    Public Sub CustomReportDesignerAlignsAndRestacks()
        WithForm(Of Demo.frmDesigner)(Sub(f) AlignAndRestack(f, f.Designer1.Viewer))
    End Sub

    ''' <summary>
    ''' Copy and two pastes, then Select All, Delete and Undo; Paste Image from Clipboard with no
    ''' picture there says so and adds nothing.
    ''' </summary>
    Private Shared Sub CopyPasteDeleteUndo(ByVal f As Form, ByVal viewer As AceViewer)
        Dim doc As Document = viewer.GetDocument()
        doc.AddObject("a", CObject.Types.Rectangle, 100, 100, 100, 100, "", "", "")
        doc.AddObject("b", CObject.Types.Ellipse, 300, 300, 200, 100, "", "", "")
        viewer.Preview()
        viewer.SelectObject("a")
        Click(f, "mnuEditCopy")
        Click(f, "mnuEditPaste")
        Click(f, "mnuEditPaste")
        ' Each paste adds its own copy, 10 further on; the first copy stays where it was.
        Assert.Equal(4, doc.GetObjectCount())
        Dim second As CObject = doc.GetObject(3)
        Assert.Equal({100.0, 110.0, 120.0}, {doc.GetObject("a").X, doc.GetObject(2).X, second.X})
        Assert.Equal({second.Name}, viewer.GetSelectedObjects())

        Click(f, "mnuEditSelectAll")
        Assert.Equal(4, viewer.GetSelectedObjects().Length)
        Click(f, "mnuEditDelete")
        Assert.Equal(0, doc.GetObjectCount())
        Click(f, "mnuEditUndo")
        Assert.Equal(4, doc.GetObjectCount())
        Assert.Equal(300, doc.GetObject(1).Y, 6)
        Assert.Equal(4, viewer.GetSelectedObjects().Length)

        Clipboard.Clear()
        Dim told As Boolean = False
        Replies.Enqueue(Sub(o)
                            told = True
                            o.Close()
                        End Sub)
        Click(f, "mnuEditPasteClipboardImage")
        Assert.True(told)
        Assert.Equal(4, doc.GetObjectCount())
    End Sub

    <Fact>
    Public Sub DesignerProgramCopiesPastesDeletesAndUndoes()
        WithForm(Of Global.Designer.frmDesigner)(Sub(f) CopyPasteDeleteUndo(f, f.Viewer1))
    End Sub

    <Fact>
    Public Sub CustomReportDesignerCopiesPastesDeletesAndUndoes()
        WithForm(Of Demo.frmDesigner)(Sub(f) CopyPasteDeleteUndo(f, f.Designer1.Viewer))
    End Sub

    ''' <summary>
    ''' Add Page shows a new empty page, the page list moves between pages, and Delete Page,
    ''' answered Yes, takes the page picked there.
    ''' </summary>
    Private Shared Sub AddPickDeletePages(ByVal f As Form, ByVal viewer As AceViewer, ByVal cboPage As ComboBox)
        Dim doc As Document = viewer.GetDocument()
        doc.AddObject("a", CObject.Types.Rectangle, 100, 100, 100, 100, "", "", "")
        Click(f, "mnuEditAddPage")
        Assert.Equal({2, 2, 1, 0}, {doc.PageCount, cboPage.Items.Count, cboPage.SelectedIndex, doc.GetObjectCount()})
        doc.AddObject("b", CObject.Types.Ellipse, 300, 300, 200, 100, "", "", "")
        cboPage.SelectedIndex = 0
        Assert.True(doc.ObjectExists("a"))
        cboPage.SelectedIndex = 1
        Assert.True(doc.ObjectExists("b"))
        cboPage.SelectedIndex = 0
        Replies.Enqueue(Press("Yes"))
        Click(f, "mnuEditDeletePage")
        Assert.Equal({1, 1, 0}, {doc.PageCount, cboPage.Items.Count, doc.PageIndex})
        Assert.True(doc.ObjectExists("b"))
    End Sub

    <Fact>
    Public Sub DesignerProgramAddsPicksAndDeletesPages()
        WithForm(Of Global.Designer.frmDesigner)(Sub(f) AddPickDeletePages(f, f.Viewer1, f.cboPage))
    End Sub

    <Fact>
    Public Sub CustomReportDesignerAddsPicksAndDeletesPages()
        WithForm(Of Demo.frmDesigner)(Sub(f) AddPickDeletePages(f, f.Designer1.Viewer, f.Designer1.cboPage))
    End Sub

    ''' <summary>
    ''' Two pages saved through Save As, dropped by New and brought back through Open, as a
    ''' script and as a document; the title shows the file's name and the page list both pages.
    ''' New whose Save As is cancelled drops nothing.
    ''' </summary>
    Private Shared Sub SaveNewOpen(ByVal f As Form, ByVal viewer As AceViewer, ByVal cboPage As ComboBox)
        Dim doc As Document = viewer.GetDocument()
        doc.AddObject("a", CObject.Types.Rectangle, 100, 100, 100, 100, "", "", "")
        doc.StorePage()
        doc.PageIndex = 1
        doc.AddObject("b", CObject.Types.Ellipse, 300, 300, 200, 100, "", "", "")
        doc.StorePage()
        doc.PageIndex = 0
        ' New, answered Yes, with Save As cancelled keeps the untitled document.
        Replies.Enqueue(Press("Yes"))
        Replies.Enqueue(Press("Cancel"))
        Click(f, "mnuFileNew")
        Assert.Equal({2, 1}, {doc.PageCount, doc.GetObjectCount()})
        Assert.True(doc.ObjectExists("a"))
        For Each ext As String In {".txt", ".avd"}
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "designer" & ext)
            Try
                Replies.Enqueue(FileName(file))
                Click(f, "mnuFileSaveAs")
                Assert.EndsWith(" - designer" & ext, f.Text)
                Replies.Enqueue(Press("No"))
                Click(f, "mnuFileNew")
                Assert.Equal({1, 0, 1}, {doc.PageCount, doc.GetObjectCount(), cboPage.Items.Count})
                Replies.Enqueue(FileName(file))
                Click(f, "mnuFileOpen")
                Assert.Equal({2, 2}, {doc.PageCount, cboPage.Items.Count})
                Assert.Equal(100, doc.GetObject("a").X, 6)
                cboPage.SelectedIndex = 1
                Assert.Equal(200, doc.GetObject("b").W, 6)
                cboPage.SelectedIndex = 0
            Finally
                IO.File.Delete(file)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub DesignerProgramSavesAndReopensScriptsAndDocuments()
        WithForm(Of Global.Designer.frmDesigner)(Sub(f) SaveNewOpen(f, f.Viewer1, f.cboPage))
    End Sub

    <Fact>
    Public Sub CustomReportDesignerSavesAndReopensScriptsAndDocuments()
        WithForm(Of Demo.frmDesigner)(Sub(f) SaveNewOpen(f, f.Designer1.Viewer, f.Designer1.cboPage))
    End Sub

    <Fact>
    Public Sub DesignerProgramSaysWhyItCannotPrint()
        ' With no printer installed, as here, OK in the print dialog ends in a message saying
        ' why nothing was printed; with a printer the job prints and nothing is said.
        Dim told As Boolean = False
        WithForm(Of Global.Designer.frmDesigner)(
            Sub(f)
                Replies.Enqueue(Press("OK"))
                Replies.Enqueue(Sub(o)
                                    told = True
                                    o.Close()
                                End Sub)
                Click(f, "mnuFilePrint")
            End Sub)
        Assert.Equal(Printing.PrinterSettings.InstalledPrinters.Count = 0, told)
    End Sub

    <Fact>
    Public Sub CustomReportDesignerExitClosesTheSample()
        WithForm(Of Demo.frmDesigner)(
            Sub(f)
                Click(f, "mnuFileExit")
                Assert.True(f.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Public Sub BitmapDesignerKeepsItsWallpaperNamesObjectsAndSavesTheBitmap()
        WithForm(Of Demo.frmBitmapDesigner)(
            Sub(f)
                Dim viewer As AceViewer = f.Designer1.Viewer
                Dim doc As Document = f.Designer1.Document
                ' images\bitmap1.txt, in pixel mode.
                Assert.True(doc.PixelMode)
                Assert.Equal({400.0, 300.0, 3.0}, {doc.PageWidth, doc.PageHeight, CDbl(doc.GetObjectCount())})

                ' Background starts a page of the picture's size.
                Replies.Enqueue(FileName(Data("graph09.bmp")))
                f.btnBackground.PerformClick()
                Assert.Equal({200.0, 150.0, 0.0}, {doc.PageWidth, doc.PageHeight, CDbl(doc.GetObjectCount())})
                doc.AddObject("rctObject1", CObject.Types.Rectangle, 50, 50, 50, 50, "", "", "")
                viewer.Preview()

                ' Save writes the wallpaper with the objects and leaves it out of the page after.
                Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "bitmap.txt")
                Try
                    Replies.Enqueue(FileName(file))
                    f.mnuFileSave.PerformClick()
                    Assert.False(doc.ObjectExists("Wallpaper"))
                    Dim saved As New Document
                    Assert.True(saved.LoadScript(file))
                    Assert.Equal({"Wallpaper", "rctObject1"}, {saved.GetObjectName(0), saved.GetObjectName(1)})
                Finally
                    IO.File.Delete(file)
                End Try

                ' With editing off, the cursor is a hand over an object and a click names it, though
                ' the pointer crossed the page while editing.
                OnPage(viewer, "OnMouseMove", 75, 75)
                f.chkEnableEdit.Checked = False
                Dim page As Control = CType(viewer.GetObject("PreviewPage"), Control)
                OnPage(viewer, "OnMouseMove", 75, 75)
                Assert.Equal(Cursors.Hand, page.Cursor)
                OnPage(viewer, "OnMouseMove", 150, 120)
                Assert.Equal(Cursors.Default, page.Cursor)
                Dim told As Boolean = False
                Replies.Enqueue(Sub(o)
                                    told = True
                                    o.Close()
                                End Sub)
                OnPage(viewer, "OnClick", 75, 75)
                Assert.True(told)

                ' Save Bitmap writes the page as a picture beside the program's folder.
                Dim bmpFile As String = IO.Path.Combine(Application.StartupPath, "..", "bitmap1.bmp")
                Try
                    f.btnSaveBitmap.PerformClick()
                    Using bmp As New Bitmap(bmpFile)
                        Assert.Equal(200, bmp.Width)
                    End Using
                Finally
                    IO.File.Delete(bmpFile)
                End Try

                ' New drops the wallpaper with the document, and so does opening a file that has
                ' none: a file saved after either holds no wallpaper.
                Try
                    Replies.Enqueue(Press("No"))
                    f.mnuFileNew.PerformClick()
                    Replies.Enqueue(FileName(file))
                    f.mnuFileSaveAs.PerformClick()
                    Dim saved As New Document
                    Assert.True(saved.LoadScript(file))
                    Assert.False(saved.ObjectExists("Wallpaper"))
                    IO.File.Delete(file)

                    Replies.Enqueue(FileName(Data("graph09.bmp")))
                    f.btnBackground.PerformClick()
                    Replies.Enqueue(FileName(Data(IO.Path.Combine("images", "bitmap1.txt"))))
                    f.mnuFileOpen.PerformClick()
                    Assert.Equal(3, doc.GetObjectCount())
                    Replies.Enqueue(FileName(file))
                    f.mnuFileSaveAs.PerformClick()
                    saved = New Document
                    Assert.True(saved.LoadScript(file))
                    Assert.Equal(3, saved.GetObjectCount())
                    Assert.False(saved.ObjectExists("Wallpaper"))
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

End Class
