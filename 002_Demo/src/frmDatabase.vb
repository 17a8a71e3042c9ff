Imports System.Data.OleDb

Public Class frmDatabase

    Const INCH As Double = 100

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        Document1 = New SelvaNex.AceView.Document
        Viewer1.SetDocument(Document1)

        Dim colData As Collection
        ' LoadData returns False only when the table could not be read; a table with no rows has
        ' nothing to draw either. The cursor is restored before leaving.
        If LoadData(colData) = False OrElse colData.Count = 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        DrawPages(colData)

#If ACEAGENTS Then
#Else
        Document1.PageIndex = 0
        Viewer1.Zoom = 70
        Viewer1.Preview()
#End If
        Me.Cursor = Cursors.Default
    End Sub

    Dim WithEvents Document1 As SelvaNex.AceView.Document

    Private Sub DrawPages(ByVal colData As Collection)
        '------------------------------------
        'draw pages
        '------------------------------------
        Dim y As Double
        Dim colWidth As Double
        Dim o As SelvaNex.AceView.CObject

        colWidth = INCH

        '------------------------
        'select page1
        '------------------------
        Document1.PageIndex = 0

        o = Document1.DrawString(Document1.EffectivePageWidth / 2, 0, "Page 1", "FontSize=10;Align=1")

        '------------------------
        'set top y
        y = INCH

        'table format to layout the columns
        'the first item is printed by itself as the header row
        Dim strFormat As String
        ' Column widths for the three fields; with INCH = 100 this gives "100|120|100".
        strFormat = "" & _
                colWidth * 1 & _
                "|" & colWidth * 1.2 & _
                "|" & colWidth * 1

        ' Collection is 1-based, so item 1 is the first table row; it is drawn alone as the yellow
        ' header.
        o = Document1.DrawTableRow(INCH, y, colData(1), _
                    "TableFormat=" & strFormat, "BorderOn=1;FontSize=12;FillOn=1;FillColor=RGB(255,255,0)")

        y = y + o.H

        '------------------------
        'print table row data from data object
        Dim strRowData As String
        Dim i As Integer

        'rest of the items are printed in the table, row by row
        strRowData = ""
        ' With fewer than two items the loop does not run and the table gets an empty string.
        For i = 2 To colData.Count '(if there is a second item)
            ' Rows are joined with ";" only between items, so there is no leading separator.
            If i <> 2 Then
                strRowData = strRowData & ";"
            End If
            strRowData = strRowData + colData(i)
        Next

        o = Document1.DrawTable(INCH, y, strRowData, _
                    "TableFormat=" & strFormat, "BorderOn=1;FontSize=12")

        Document1.StorePage()

    End Sub

    Private Function LoadData(ByRef outData As Collection) As Boolean
        Dim col As Collection
        Dim i As Integer
        Dim dr As DataRow
        Dim s As String
        Dim strConnection As String, strSQL As String
        Dim table As DataTable

        'your database path
        Dim strDBPath As String = Application.StartupPath + "\..\data_database.mdb"
        strConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + strDBPath

        'your sql here
        strSQL = "SELECT * FROM Table1"

        'Fill DataSet with associated Data
        If GetTable(strConnection, strSQL, table) = False Then
            ' Exiting here returns the default False and leaves outData unset.
            Exit Function
        End If

        col = New Collection

        '----------------------
        'add data to collection
        '----------------------
        s = ""

        'loop through table, add each row into collection
        For i = 0 To table.Rows.Count - 1
            dr = table.Rows(i)

            s = ""
            ' Fields are joined with "|" so each row splits into the three columns of strFormat.
            s += dr("InsCompanyName") + "|"
            s += dr("Address1") + "|"
            s += dr("City")
            col.Add(s)
        Next
        outData = col

        Return True
    End Function

    Private Function GetTable(ByVal strConnection As String, ByVal strSQL As String, ByRef out_table As DataTable) As Boolean
        Try
            Dim olecnn As OleDb.OleDbConnection
            Dim oleApt As OleDb.OleDbDataAdapter
            Dim table As DataTable
            olecnn = New OleDb.OleDbConnection(strConnection)
            table = New DataTable
            oleApt = New OleDb.OleDbDataAdapter(strSQL, olecnn)
            ' Fill opens and closes the connection itself; any failure is shown and returns False.
            oleApt.Fill(table)
            out_table = table

            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Prints from the first page through the last stored page.
        Call CPrint.PrintPages(Document1, 0, Document1.PageCount - 1, True)
    End Sub

End Class
