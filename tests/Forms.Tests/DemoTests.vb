''' <summary>
''' The Demo's samples 00, 01, 02, 07, 08, 09 and 10, each opened as MainForm opens it and read
''' through its viewer's document. The runner starts from bin/runner, so the forms' "..\data"
''' paths reach bin/, where the build copies the Demo's data files.
''' </summary>
Public Class DemoTests

    ''' <summary>
    ''' The first object of the current page whose data starts with text.
    ''' </summary>
    Private Shared Function Find(ByVal doc As Document, ByVal text As String) As CObject
        For i As Integer = 0 To doc.GetObjectCount() - 1
            If doc.GetObject(i).Data.StartsWith(text) Then Return doc.GetObject(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Whether the current page, previewed at 100 %, has dark pixels between y1 and y2 (page
    ''' units) over x 100 to 500.
    ''' </summary>
    Private Shared Function Inked(ByVal doc As Document, ByVal y1 As Double, ByVal y2 As Double) As Boolean
        Dim bmp As Bitmap = doc.GetPreviewBitmap(100)
        Dim x0, y0, x9, y9 As Double
        doc.PageToClient(100, 100, y1, x0, y0)
        doc.PageToClient(100, 500, y2, x9, y9)
        For y As Integer = CInt(y0) To CInt(y9)
            For x As Integer = CInt(x0) To CInt(x9)
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub ReportShowsItsPageAndZooms()
        WithForm(Of Demo.frmReport)(
            Sub(f)
                Dim doc As Document = f.Viewer1.GetDocument()
                Assert.Equal(1, doc.PageCount)
                Assert.Equal(66, doc.GetObjectCount())
                ' graph09.bmp, 200 x 150, kept in proportion in a 100 x 100 box.
                Dim img As CObject = Find(doc, "FileName=")
                Assert.Equal(75, img.H, 6)
                ' The label cell spans both header rows.
                Assert.Equal(Find(doc, "Copies|").Y2, Find(doc, "QUALIFIED CIRCULATION").Y2, 6)
                ' Region names end at the graph's tick marks, right-aligned.
                Dim region As CObject = Find(doc, "International")
                Assert.Equal(200 - 3.947, region.X + region.W, 6)
                f.cboZoom.SelectedIndex = 3
                Assert.Equal(150, f.Viewer1.Zoom)
            End Sub)
    End Sub

    <Fact>
    Public Sub ReportSaveWritesAScriptThatLoadsBackTheSamePage()
        Dim file As String = AppDomain.CurrentDomain.BaseDirectory & "\..\report1.txt"
        Try
            WithForm(Of Demo.frmReport)(
                Sub(f)
                    ' Save ends with a message box, which the runner closes as a person would.
                    f.btnSave.PerformClick()

                    Dim doc As Document = f.Viewer1.GetDocument()
                    Dim loaded As New Document
                    Assert.True(loaded.LoadScript(file))
                    Assert.Equal(doc.PageCount, loaded.PageCount)
                    Assert.Equal(doc.GetObjectCount(), loaded.GetObjectCount())
                    For i As Integer = 0 To doc.GetObjectCount() - 1
                        Dim a As CObject = doc.GetObject(i), b As CObject = loaded.GetObject(i)
                        Assert.Equal(a.Type, b.Type)
                        ' The script keeps line feeds only.
                        Assert.Equal(a.Data.Replace(vbCr, ""), b.Data)
                        Assert.Equal(a.X, b.X, 6)
                        Assert.Equal(a.Y, b.Y, 6)
                        Assert.Equal(a.W, b.W, 6)
                        Assert.Equal(a.H, b.H, 6)
                    Next
                End Sub)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub TechDrawingLinesUpLabelsAndArrowsOnTheReceiver()
        WithForm(Of Demo.frmTechDraw)(
            Sub(f)
                Dim doc As Document = f.Viewer1.GetDocument()
                Assert.Equal(1, doc.PageCount)
                Dim receiver As CObject = Find(doc, "Receiver G103")
                Assert.Equal(325, receiver.X + receiver.W / 2, 6)
                ' Input labels end at the receiver's right edge, x = 400, where the arrows point.
                Dim vcr As CObject = Find(doc, "VCR1")
                Assert.Equal(400, vcr.X + vcr.W, 6)
                Dim heads As New List(Of Double)
                For i As Integer = 0 To doc.GetObjectCount() - 1
                    Dim o As CObject = doc.GetObject(i)
                    If o.Type = CObject.Types.Arrow AndAlso Math.Abs(o.X + o.W - 400) < 0.000001 Then heads.Add(o.Y)
                Next
                ' One arrow on each input row: the two TV rows have one each.
                Assert.Equal(20, heads.Count)
                Assert.Equal(20, New HashSet(Of Double)(heads).Count)
                ' The legend sits 1/16 inch above the bottom of the effective area.
                Dim legend As CObject = Find(doc, "Project:")
                Assert.Equal(doc.EffectivePageHeight - 6.25, legend.Y2, 6)
                f.cboZoom.SelectedIndex = 3
                Assert.Equal(150, f.Viewer1.Zoom)
            End Sub)
    End Sub

    <Fact>
    Public Sub TechDrawingSaysWhyItCannotPrint()
        ' With no printer installed, as here, OK in the print dialog ends in a message saying
        ' why nothing was printed; with a printer the job prints and nothing is said.
        Dim told As Boolean = False
        WithForm(Of Demo.frmTechDraw)(
            Sub(f)
                Replies.Enqueue(Sub(o) CType(o.AcceptButton, Button).PerformClick())
                Replies.Enqueue(Sub(o)
                                    told = True
                                    o.Close()
                                End Sub)
                f.btnPrint.PerformClick()
            End Sub)
        Assert.Equal(Printing.PrinterSettings.InstalledPrinters.Count = 0, told)
    End Sub

    <Fact>
    Public Sub UnicodeDocumentLoadsItsScript()
        WithForm(Of Demo.frmUnicode)(
            Sub(f)
                Dim doc As Document = f.Viewer1.GetDocument()
                Assert.Equal(1, doc.PageCount)
                Assert.Equal(29, doc.GetObjectCount())
                For Each s As String In New String() {"Καλημέρα", "Здравствуй", "你好", "שלום"}
                    Dim o As CObject = Find(doc, s)
                    Assert.Equal(150, o.X, 6)
                    Assert.True(o.W > 0 AndAlso o.H > 0)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub ParagraphRunsOverNumberedPages()
        WithForm(Of Demo.frmMultiPageParagraph)(
            Sub(f)
                Dim doc As Document = f.Viewer1.GetDocument()
                Dim text As CObject = Find(doc, "The town of Westerby")
                Dim pages As Integer = CInt(text.GetProperty("PageCount"))
                Assert.True(pages > 2)
                Assert.Equal(pages, doc.PageCount)
                Assert.Equal(pages, f.cboPage.Items.Count)

                ' A continued page starts its lines at the top of the effective area (page 2 starts
                ' with the blank line between two paragraphs, page 3 with text).
                f.cboPage.SelectedIndex = 2
                Assert.Equal(2, doc.PageIndex)
                Assert.True(Inked(doc, 4, 20))

                ' The closing string follows the text's last line on the last page, with no gap.
                f.cboPage.SelectedIndex = pages - 1
                Assert.NotNull(Find(doc, "Page " & pages & " of " & pages))
                Dim y As Double = Find(doc, "End of Text Block").Y
                Assert.Equal(CDbl(text.GetProperty("EndY")), y, 6)
                Assert.True(Inked(doc, y - 25, y - 5))
            End Sub)
    End Sub

    <Fact>
    Public Sub TableRunsOverNumberedPages()
        WithForm(Of Demo.frmMultiPageTable)(
            Sub(f)
                Dim doc As Document = f.Viewer1.GetDocument()
                Dim table As CObject = Find(doc, "Row 1 Col1")
                Assert.Equal(Find(doc, "Header1").Y2, table.Y, 6)
                Dim pages As Integer = CInt(table.GetProperty("PageCount"))
                Assert.True(pages > 1)
                Assert.Equal(pages, doc.PageCount)
                Assert.Equal(pages, f.cboPage.Items.Count)
                f.cboPage.SelectedIndex = pages - 1
                Assert.Equal(pages - 1, doc.PageIndex)
                Assert.NotNull(Find(doc, "Page " & pages & " of " & pages))
                Assert.Equal(CDbl(table.GetProperty("EndY")), Find(doc, "End of Table").Y, 6)
            End Sub)
    End Sub

    <Fact>
    Public Sub DatabaseDrawsItsTableFromTheAccessFile()
        WithForm(Of Demo.frmDatabase)(
            Sub(f)
                Dim doc As Document = f.Viewer1.GetDocument()
                Assert.Equal(3, doc.GetObjectCount())
                Assert.NotNull(Find(doc, "Page 1"))
                ' data_database.mdb's Table1: its first row, the captions, is the header row; the
                ' ten companies after it make the table.
                Dim header As CObject = Find(doc, "Company|Address|City")
                Dim table As CObject = Find(doc, "Northfield Insurance|12 Harbour Road|Brampton;")
                Assert.Equal(10, table.Data.Split(";"c).Length)
                Assert.Equal(header.Y2, table.Y, 6)
            End Sub)

        ' With Table1 emptied (the row counts of its definition page, 4, and of its one data
        ' page, 5, set to 0) the sample opens on an empty page, its cursor back to the arrow.
        Dim file As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data_database.mdb")
        Dim full() As Byte = IO.File.ReadAllBytes(file)
        Try
            Dim empty() As Byte = CType(full.Clone(), Byte())
            empty(4 * 4096 + 16) = 0
            empty(5 * 4096 + 12) = 0
            IO.File.WriteAllBytes(file, empty)
            WithForm(Of Demo.frmDatabase)(
                Sub(f)
                    Assert.Equal(0, f.Viewer1.GetDocument().GetObjectCount())
                    Assert.Equal(Cursors.Default, f.Cursor)
                End Sub)
        Finally
            IO.File.WriteAllBytes(file, full)
        End Try
    End Sub

    <Fact>
    Public Sub TutorDrawsItsRectangles()
        WithForm(Of Demo.frmTutor1)(
            Sub(f)
                Dim doc As Document = f.Viewer1.GetDocument()
                Assert.Equal(1, doc.PageCount)
                Assert.Equal(6, doc.GetObjectCount())
                Dim title As CObject = Find(doc, "Tutor 1")
                Dim filled As CObject = Find(doc, "Filled rectangle")
                Assert.Equal(410, filled.X, 6)
                Assert.Equal(title.Y2 + 60, filled.Y, 6)
            End Sub)
    End Sub

End Class
