' Shows and prints a document built from a script file in a viewer control. The Load handler
' creates the document, attaches it to the viewer, fills the zoom list, then loads the script and
' previews it. Zoom reads the chosen percentage text, applies it to the viewer and previews again.
' The print button sends every page to CPrint.
Imports SelvaNex.AceView

Public Class frmUnicode

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Private WithEvents Document1 As SelvaNex.AceView.Document
	Const INCH As Double = 100.0# ' 100% zoom

	Private Sub frmUnicode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.Cursor = Cursors.WaitCursor

		'create Document
		Document1 = New SelvaNex.AceView.Document

		'set viewer
		Viewer1.SetDocument(Document1)

		'initialize UI
		InitializeUI()

		'now when document is ready, load and preview it
		Document1.LoadScript(Application.StartupPath & "\..\data_unicode.txt")
		Document1.PageIndex = 0

		' Moving from index 2 to index 0 raises SelectedIndexChanged, so Zoom runs here at 60% as
		' well as on the next line.
		cboZoom.SelectedIndex = 0
		Zoom()

		Me.Cursor = Cursors.Default
	End Sub

	'initialize the UI
	Private Sub InitializeUI()
		'zoom
		cboZoom.DropDownStyle = ComboBoxStyle.DropDownList
		cboZoom.Items.Clear()
		cboZoom.Items.Add("60")
		cboZoom.Items.Add("80")
		cboZoom.Items.Add("100")
		cboZoom.Items.Add("150")
		cboZoom.Items.Add("200")
		cboZoom.Items.Add("250")
		' Setting the index here also raises SelectedIndexChanged, so Zoom runs once before the
		' script is loaded.
		cboZoom.SelectedIndex = 2
	End Sub

	Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
		Dim pFromPage As Integer = 0
		' For a document with no pages this gives a range of 0 to -1.
		Dim pToPage As Integer = Document1.PageCount - 1
		CPrint.PrintPages(Document1, pFromPage, pToPage, True)
	End Sub

	Private Sub cboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
		Zoom()
	End Sub

	Private Sub Zoom()
		Dim pStr As String = CStr(cboZoom.SelectedItem)
		' Item text such as "150" becomes 150.0. The list is DropDownList, so only the listed
		' values can arrive here.
		Viewer1.Zoom = CDbl(pStr)
		Viewer1.Preview()
	End Sub

End Class
