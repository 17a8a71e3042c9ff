Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Imports SelvaNex.AceView

''' <exclude/>
Public Class frmMultiPageTable
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' One inch in drawing units; tables start one inch from the top and left.
    ''' </summary>
    Const INCH As Double = 100

    Private WithEvents Document1 As SelvaNex.AceView.Document

    Private Sub frmMultiPageTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor = Cursors.WaitCursor

        ' Initialize user interface
        InitializeUI()

        ' Create new document and pass to Viewer1 
        Document1 = New Document
        Viewer1.SetDocument(Document1)

        ' You can draw a table (width) which is 2.5 times longer than effective page
        ' width. That is you can draw inches which exceed 7.5 inch.
        ' AceView will take care the drawing and page break automatically

        ' *** Method 1
        ' Create a delimited string containing all the data for the table
        ' The CalcLayout method will calculate the actual height of the table
        ' If the height of table is bigger than the bottom boundary of effective page
        ' PageBreak method of Document object shall be called to do auto page break
        ' New page will be created, and Y value shall be adjusted to next page Y starting value
        DrawTableMethod1(Document1)

        ' Filled after the table is laid out, so the list matches the final PageCount.
        UpdatePageCombox(0)

        Document1.PageIndex = 0

        ' Set Viewer zoom and then preview at 70%
        Viewer1.Zoom = 70
        Viewer1.Preview()

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Moves the document to the page where a multi-page object ends and returns the y just below
    ''' it, storing each page before leaving it.
    ''' </summary>
    Private Function PageAdvance(ByVal doc As SelvaNex.AceView.Document, ByVal obj As SelvaNex.AceView.CObject) As Double
        Dim i As Integer

        ' An object without a PageCount counts as one page.
        Dim pc As Integer = CType(obj.GetProperty("PageCount", 1), Integer)
        If pc < 2 Then
            Return obj.Y2
        End If

        doc.StorePage()
        ' For pc = 3 this runs once, so PageIndex ends two pages past where it started.
        For i = 2 To pc - 1
            doc.PageIndex += 1
            doc.StorePage()
        Next

        doc.PageIndex += 1

        Return CType(obj.GetProperty("EndY", 0), Double)

    End Function

    ''' <summary>
    ''' Builds the whole table as one delimited string and lets DrawTable break it over pages.
    ''' </summary>
    Private Sub DrawTableMethod1(ByVal doc As SelvaNex.AceView.Document)
        Dim x, y As Double
        Dim i As Integer
        Dim obj As SelvaNex.AceView.CObject
        Dim tableProperties, textProperties, objectProperties As String

        x = INCH
        y = INCH

        ' Generate a string containing 100 rows of table data to draw 
        Dim TextTemplate As String = "Row @1 Col1|Col2 @1|Col3 @1"
        Dim TextTable As String = ""
        For i = 1 To 100
            ' Rows are split by ';' and columns by '|'. The separator goes only between rows, so
            ' no empty row follows the last one.
            If i <> 1 Then TextTable = TextTable & ";"
            ' Row 2 becomes "Row 2 Col1|Col2 2|Col3 2".
            TextTable = TextTable & TextTemplate.Replace("@1", i)
        Next

        ' There is one width per column, matching the three '|' fields in every row. Together they
        ' total 400, which is four inches.
        tableProperties = "TableFormat=100|200|100"
        ' '&' separates the column widths from TableAttribute, whose '|' parts give each header
        ' column its own color and alignment.
        textProperties = "TableFormat=100|200|100&TableAttribute=TextColor=RGB(255,0,0);Align=0|TextColor=RGB(0,255,0);Align=1|TextColor=RGB(0,0,255);Align=2"

        objectProperties = "BorderOn=1;FillOn=1;FillColor=RGB(255,255,,0);ObjectMarginLeft=12.5;ObjectMarginRight=12.5"

        ' Finally DrawTable method with PageAdvance set to 1
        Dim textDefaultProperties As String = "PageAdvance=1;LineSpace=1.5;BorderOn=1;Align=1;ObjectMarginLeft=12.5;ObjectMarginRight=12.5"

        doc.PageIndex = 0
        obj = doc.DrawString(x, y, "Start of Table (Method 1)", "FontSize=16;TextColor=RGB(0,0,255)")
        y = y + obj.H

        ' draw header
        Dim textHeader As String = "Header1|Header2|Header3"
        ' The table starts at the bottom edge of the header row.
        obj = doc.DrawTableRow(x, y, textHeader, textProperties, objectProperties)
        y = obj.Y2

        ' draw table
        obj = doc.DrawTable(x, y, TextTable, tableProperties, textDefaultProperties)
        ' The table was drawn with PageAdvance=1, so the end string goes at the y returned here.
        y = PageAdvance(Document1, obj)
        ' draw end
        obj = doc.DrawString(x, y, "End of Table", "FontSize=16;TextColor=RGB(0,0,255)")

        doc.StorePage()

        ' Numbering runs after the last page is stored, so every table page is numbered.
        AceViewLib.DrawTopCenterPageNumbering(doc, -12.5)

    End Sub

    ''' <summary>
    ''' Draws the table row by row and breaks pages itself by measuring each row before drawing it.
    ''' </summary>
    Private Sub DrawTableMethod2(ByVal doc As SelvaNex.AceView.Document)
        Dim x, y As Double
        Dim i As Integer
        Dim obj As SelvaNex.AceView.CObject
        Dim tableProperties, textProperties, objectProperties As String
        Dim table_row As String

        'Initialize values
        x = INCH
        y = INCH

        ' Generate a Collection containing 100 rows of table data to draw
        Dim TextTemplate As String = "Row @1 Col1|Col2 @1|Col3 @1"
        Dim Table_data As New Microsoft.VisualBasic.Collection
        For i = 1 To 100
            table_row = TextTemplate.Replace("@1", i)
            Table_data.Add(table_row)
        Next

        tableProperties = "TableFormat=100|200|100"
        textProperties = "TableFormat=100|200|100&TableAttribute=TextColor=RGB(255,0,0);Align=0|TextColor=RGB(0,255,0);Align=1|TextColor=RGB(0,0,255);Align=2"

        objectProperties = "BorderOn=1;FillOn=1;FillColor=RGB(255,255,,0);ObjectMarginLeft=12.5;ObjectMarginRight=12.5"

        ' Finally DrawTableRow method
        ' Notice the PageAdvance property is set to 1 for text property to separate different rows
        Dim textDefaultProperties As String = "PageAdvance=1;LineSpace=1.5;BorderOn=1;Align=1;ObjectMarginLeft=12.5;ObjectMarginRight=12.5"

        ' Move to the first page to draw
        doc.PageIndex = 0

        obj = doc.DrawString(x, y, "Start of Table (Method 2)", "FontSize=16;TextColor=RGB(0,0,255)")
        y = y + obj.H

        ' draw header
        Dim textHeader As String = "Header1|Header2|Header3"
        obj = doc.DrawTableRow(x, y, textHeader, textProperties, objectProperties)
        y = obj.Y2

        ' draw table
        Dim j As Integer
        Dim table_row_str As String
        ' Collection indices start at 1.
        For j = 1 To Table_data.Count
            table_row_str = Table_data.Item(j)
            ' Only the measured height H is used from this object.
            obj = doc.CalcObject(CObject.Types.TableRow, 0, table_row_str, tableProperties, textDefaultProperties)

            ' Test if the table row's height is bigger than the 
            ' effective page(doc) bottom boundary
            ' If the table needs more space than the effective page can offer
            ' A new page will be created and the table header has to be redrawn manually
            If (y + obj.H > doc.EffectivePageHeight) Then
                ' Example: y = 950, H = 60 and EffectivePageHeight = 1000 give 1010 > 1000, so the
                ' row goes to the next page and starts at y = 0. The current page is stored before
                ' PageIndex changes.
                doc.StorePage()
                ' open a new page
                doc.PageIndex += 1
                ' reset y coordinate
                y = 0

            End If

            obj = doc.DrawTableRow(x, y, table_row_str, tableProperties, textDefaultProperties)

            ' Rows are stacked directly, with no gap between them.
            y = y + obj.H
        Next

        ' draw end
        obj = doc.DrawString(INCH, y, "End of Table", "FontSize=16;TextColor=RGB(0,0,255)")

        doc.StorePage()

        AceViewLib.DrawTopCenterPageNumbering(doc, -12.5)

    End Sub

    Private Sub InitializeUI()
        ' Initialize zoom combox
        cboZoom.DropDownStyle = ComboBoxStyle.DropDownList
        cboZoom.Items.Clear()
        cboZoom.Items.Add("60")
        cboZoom.Items.Add("80")
        cboZoom.Items.Add("100")
        cboZoom.Items.Add("150")
        cboZoom.Items.Add("200")
        cboZoom.Items.Add("250")
        cboZoom.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Item i holds page number i + 1, so SelectedIndex is always a page index. An empty list is
    ''' left unselected, because setting SelectedIndex on it would throw.
    ''' </summary>
    Private Sub UpdatePageCombox(ByVal selectIndex As Integer)
        Dim i As Integer

        ' Add pages to the combox for jumping
        cboPage.Items.Clear()
        cboPage.DropDownStyle = ComboBoxStyle.DropDownList
        For i = 0 To Document1.PageCount - 1
            cboPage.Items.Add(i + 1)
        Next
        If cboPage.Items.Count > 0 Then
            cboPage.SelectedIndex = selectIndex
        End If
    End Sub

    Private Sub cboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
        Dim zoomStr As String

        zoomStr = CType(cboZoom.SelectedItem, String)
        Viewer1.Zoom = CType(zoomStr, Double)
        Viewer1.Preview()
    End Sub

    Private Sub cboPage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPage.SelectedIndexChanged
        ' Reselecting the current page does nothing.
        If cboPage.SelectedIndex = Document1.PageIndex Then Exit Sub
        Cursor = Cursors.WaitCursor
        ' Store the page being left before PageIndex changes.
        Document1.StorePage()
        ' Set current page as combox page select index
        Document1.PageIndex = cboPage.SelectedIndex
        Viewer1.Preview()
        Cursor = Cursors.Default
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Pages 0 to PageCount - 1 are every page.
        CPrint.PrintPages(Document1, 0, (Document1.PageCount - 1), True)
    End Sub
End Class
