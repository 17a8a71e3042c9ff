' Draws a text block that can run over several pages into an AceView document, shows it in
' Viewer1, and lets the user change zoom, jump between pages or print. The load handler draws a
' heading, the text block and an end line, and uses PageAdvance to store each page the block fills
' and move to the page where it ends. The shared Document1 must have StorePage called before
' PageIndex changes, so the load handler, PageAdvance and the page handler all store the current
' page first.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Imports SelvaNex.AceView

Imports Generic.Util

''' <exclude/>
Public Class frmMultiPageParagraph
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Serves as both the left x and the starting y for every drawn object.
    ''' </summary>
    Const INCH As Double = 100

    Private WithEvents Document1 As SelvaNex.AceView.Document

    Private Sub frmMultiPageParagraph_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor = Cursors.WaitCursor

        ' Initialize user interface
        InitializeUI()

        ' Create new document and pass to Viewer1 
        Document1 = New Document
        Viewer1.SetDocument(Document1)

        Dim y As Double, myObj As SelvaNex.AceView.CObject
        Dim strProperties As String
        Dim strText As String

        ' Load text to be drawn inside a Text Block
        strText = CIO.LoadText(Application.StartupPath + "\..\data_paragraph.txt")

        y = INCH

        ' Draw a centered Text Block
        Document1.PageIndex = 0
        myObj = Document1.DrawString(INCH, y, "Start of Text Block", "FontSize=16;TextColor=RGB(0,0,255)")
        y = y + myObj.H

        ' Draw a text block
        strProperties = "FontSize=16;LineSpace=1.5;BorderOn=1;ObjectAlign=0;PageAdvance=1"
        ' PageAdvance=1 lets the block continue onto later pages; its PageCount and EndY
        ' properties then report how many pages it used and where it stopped.
        myObj = Document1.DrawText(INCH, y, 600, strText, strProperties)

        ' After this call, y and PageIndex point to the page where the block ended.
        y = PageAdvance(Document1, myObj)

        myObj = Document1.DrawString(INCH, y, "End of Text Block", "FontSize=16;TextColor=RGB(0,0,255)")

        ' Stores the last page, which PageAdvance leaves open, before the pages are numbered.
        Document1.StorePage()

        AceViewLib.DrawTopCenterPageNumbering(Document1, 0)
        ' Setting the combo index raises cboPage_SelectedIndexChanged; PageIndex is still the last
        ' page here, so the handler stores it and moves to page 0.
        UpdatePageCombox(0)

        Document1.PageIndex = 0

        ' Set Viewer zoom and then preview at 70%
        Viewer1.Zoom = 70
        Viewer1.Preview()

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' For example, with PageCount=3 it stores page 0, moves to and stores page 1, then moves to
    ''' page 2 and returns EndY. With one page it returns Y2 and stays on the same page.
    ''' </summary>
    Private Function PageAdvance(ByVal doc As SelvaNex.AceView.Document, ByVal obj As SelvaNex.AceView.CObject) As Double
        Dim i As Integer

        Dim pc As Integer = CType(obj.GetProperty("PageCount", 1), Integer)
        If pc < 2 Then
            Return obj.Y2
        End If

        doc.StorePage()
        For i = 2 To pc - 1
            doc.PageIndex += 1
            doc.StorePage()
        Next

        doc.PageIndex += 1

        Return CType(obj.GetProperty("EndY", 0), Double)

    End Function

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

    Private Sub UpdatePageCombox(ByVal selectIndex As Integer)
        Dim i As Integer

        ' Add pages to the combox for jumping
        cboPage.Items.Clear()
        cboPage.DropDownStyle = ComboBoxStyle.DropDownList
        ' Items are 1-based page numbers, so a combo index equals a zero-based PageIndex.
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
        ' Skips storing and previewing again when the page is already shown.
        If cboPage.SelectedIndex = Document1.PageIndex Then Exit Sub
        Cursor = Cursors.WaitCursor
        Document1.StorePage()
        ' Set current page as combox page select index
        Document1.PageIndex = cboPage.SelectedIndex
        Viewer1.Preview()
        Cursor = Cursors.Default
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Prints every page, from 0 through PageCount-1.
        CPrint.PrintPages(Document1, 0, (Document1.PageCount - 1), True)
    End Sub
End Class
