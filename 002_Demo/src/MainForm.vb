''' <summary>
''' Runs a sample launcher window. On load, it fills a list with numbered sample titles and selects
''' the first one. The Show button and a double-click on the list both call ShowSample. ShowSample
''' turns the list's selected position into a new form and shows it as a modal dialog, so the
''' launcher waits until that form closes.
''' </summary>
Public Class MainForm

	''' <summary>
	''' Entry point of the program: Application.Run keeps the message loop going until this main
	''' form closes.
	''' </summary>
	<STAThread()> Public Shared Sub Main()
		Application.Run(New MainForm)
	End Sub

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
		ShowSample()
	End Sub

	Private Sub ShowSample()
		' The Case values are list positions, not the numbers in the titles. The blank entry (5)
		' and the separator (6) have no case, and neither does "no selection" (-1), so choosing
		' them does nothing. A title's number matches its position only because those two entries
		' fill slots 5 and 6.
		Select Case lstSample.SelectedIndex
			Case 0
				Dim pReport As New frmReport
				pReport.ShowDialog()
			Case 1
				Dim pDoc As New frmTechDraw
				pDoc.ShowDialog()
			Case 2
				Dim pDoc As New frmUnicode
				pDoc.ShowDialog()
			Case 3
				Dim pDoc As New frmDesigner
				pDoc.ShowDialog()
			Case 4
				Dim pDoc As New frmBitmapDesigner
				pDoc.ShowDialog()
			Case 7
				Dim pDoc As New frmDatabase
				pDoc.ShowDialog()
			Case 8
				Dim pDoc As New frmMultiPageParagraph
				pDoc.ShowDialog()
			Case 9
				Dim pDoc As New frmMultiPageTable
				pDoc.ShowDialog()
			Case 10
				Dim pDoc As New frmTutor1
				pDoc.ShowDialog()
		End Select
	End Sub

	Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		lstSample.Items.Add("00 - Report")
		lstSample.Items.Add("01 - Tech Drawing")
		lstSample.Items.Add("02 - Unicode Document")
		lstSample.Items.Add("03 - Custom Report Designer")
		lstSample.Items.Add("04 - Bitmap Designer")
		' This blank entry and the separator after it hold indexes 5 and 6 so the tutorial entries
		' land on 7 to 10. Adding or removing an entry here shifts the mapping in ShowSample.
		lstSample.Items.Add("")
		lstSample.Items.Add("-----Tutorial Samples below:-----")
		lstSample.Items.Add("07 - Report Data from Database")
		lstSample.Items.Add("08 - Paragraph across Multi Pages")
		lstSample.Items.Add("09 - Table across Multi Pages")
		lstSample.Items.Add("10 - Tutor 1")
		lstSample.SetSelected(0, True)
	End Sub

	Private Sub lstSample_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSample.DoubleClick
		ShowSample()
	End Sub

End Class
