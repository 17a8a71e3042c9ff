Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.ComponentModel

Imports SelvaNex.AceView

''' <exclude/>
Public Class frmTutor1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' One inch in drawing units.
    ''' </summary>
    Const INCH As Double = 100

    Private WithEvents Document1 As SelvaNex.AceView.Document

    Private Sub frmTutor1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor = Cursors.WaitCursor

        ' Initialize user interface
        InitializeUI()

        ' Create new document and pass to Viewer1 
        Document1 = New Document
        Viewer1.SetDocument(Document1)

        Dim y As Double, myObj As SelvaNex.AceView.CObject

        ' Draw on the first page
        Document1.PageIndex = 0
        y = INCH

        ' Draw a string
        myObj = Document1.DrawString(INCH, y, "Tutor 1: strings, lines and rectangles", "FontSize=16;TextColor=RGB(0,0,255)")
        y = y + myObj.H

        ' Draw a line below the string
        Document1.DrawLine(INCH, y, 6 * INCH, y, "PenWidth=3")
        y = y + INCH / 2

        ' Draw a rectangle, then a filled one, each with a string inside
        Document1.DrawRectangle(INCH, y, 2 * INCH, INCH, "")
        Document1.DrawString(INCH + 10, y + 10, "Rectangle", "FontSize=12")
        Document1.DrawRectangle(4 * INCH, y, 2 * INCH, INCH, "FillColor=RGB(255,255,0);FillOn=1")
        Document1.DrawString(4 * INCH + 10, y + 10, "Filled rectangle", "FontSize=12")

        Document1.StorePage()

        ' Set Viewer zoom and then preview at 70%
        Viewer1.Zoom = 70
        Viewer1.Preview()

        Cursor = Cursors.Default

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

    Private Sub cboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
        Dim zoomStr As String

        zoomStr = CType(cboZoom.SelectedItem, String)
        Viewer1.Zoom = CType(zoomStr, Double)
        Viewer1.Preview()
    End Sub
End Class
